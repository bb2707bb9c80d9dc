Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents BTN_Merge As Button
    Friend WithEvents CheckBox7 As CheckBox
    Friend WithEvents ExportDXF As ToolStripMenuItem
    Friend WithEvents BTN_LineToYaxis As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents AlignToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RotateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents HIDToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ShowToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExclusivelyVisibleToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ShowAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveSettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoadSettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnglishToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FrenchToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ItalianToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeutchToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GreekToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MovePerpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label8 As Label
    Friend WithEvents SaveProjectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoadProjectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CheckBox8 As CheckBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents NumericUpDown3 As NumericUpDown
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents UnitsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MmToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CmToolStripMenuItem As ToolStripMenuItem
End Class
