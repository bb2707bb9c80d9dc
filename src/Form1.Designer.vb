Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.TraceLinesMaxDistNUP = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDimensionsShow = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.LineXaxis = New System.Windows.Forms.Button()
        Me.SignalLimit = New System.Windows.Forms.NumericUpDown()
        Me.LongShotLimit = New System.Windows.Forms.NumericUpDown()
        Me.CBOX_IgnoreLowSignal = New System.Windows.Forms.CheckBox()
        Me.BTN_Merge = New System.Windows.Forms.Button()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.BTN_LineToYaxis = New System.Windows.Forms.Button()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CBOX_LongShot = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.NumIncrementMove = New System.Windows.Forms.NumericUpDown()
        Me.NumericCAL0 = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportDXF = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProjectAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateThmubnailImagesInAFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadLogfilesTemptxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadLogfilesReceivedtxtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteNoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CropDrawingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CropVisibleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnglishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrenchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItalianToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeutchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GreekToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnitsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MmToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DXFSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenSettingsFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.CheckForUpdayeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextHelp = New System.Windows.Forms.TextBox()
        Me.TextBoxProperties = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AlignToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RotateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MovePerpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExclusivelyVisibleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.LabelUnits = New System.Windows.Forms.Label()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.BTN_Analyze = New System.Windows.Forms.Button()
        Me.DebButton3 = New System.Windows.Forms.Button()
        Me.DebButton4 = New System.Windows.Forms.Button()
        Me.DebButton5 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DebButton6 = New System.Windows.Forms.Button()
        Me.LabelCAL0 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TraceLinesMaxDistNUP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SignalLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LongShotLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumIncrementMove, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericCAL0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.CheckBox1.Name = "CheckBox1"
        Me.ToolTip1.SetToolTip(Me.CheckBox1, resources.GetString("CheckBox1.ToolTip"))
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        resources.ApplyResources(Me.CheckBox2, "CheckBox2")
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.ForeColor = System.Drawing.Color.Blue
        Me.CheckBox2.Name = "CheckBox2"
        Me.ToolTip1.SetToolTip(Me.CheckBox2, resources.GetString("CheckBox2.ToolTip"))
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        resources.ApplyResources(Me.CheckBox3, "CheckBox3")
        Me.CheckBox3.Name = "CheckBox3"
        Me.ToolTip1.SetToolTip(Me.CheckBox3, resources.GetString("CheckBox3.ToolTip"))
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        resources.ApplyResources(Me.CheckBox4, "CheckBox4")
        Me.CheckBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CheckBox4.Name = "CheckBox4"
        Me.ToolTip1.SetToolTip(Me.CheckBox4, resources.GetString("CheckBox4.ToolTip"))
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'TraceLinesMaxDistNUP
        '
        Me.TraceLinesMaxDistNUP.DecimalPlaces = 4
        Me.TraceLinesMaxDistNUP.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.TraceLinesMaxDistNUP.InterceptArrowKeys = False
        resources.ApplyResources(Me.TraceLinesMaxDistNUP, "TraceLinesMaxDistNUP")
        Me.TraceLinesMaxDistNUP.Name = "TraceLinesMaxDistNUP"
        Me.ToolTip1.SetToolTip(Me.TraceLinesMaxDistNUP, resources.GetString("TraceLinesMaxDistNUP.ToolTip"))
        Me.TraceLinesMaxDistNUP.Value = New Decimal(New Integer() {27, 0, 0, 0})
        '
        'CheckBox5
        '
        resources.ApplyResources(Me.CheckBox5, "CheckBox5")
        Me.CheckBox5.ForeColor = System.Drawing.Color.Red
        Me.CheckBox5.Name = "CheckBox5"
        Me.ToolTip1.SetToolTip(Me.CheckBox5, resources.GetString("CheckBox5.ToolTip"))
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        resources.ApplyResources(Me.CheckBox6, "CheckBox6")
        Me.CheckBox6.Name = "CheckBox6"
        Me.ToolTip1.SetToolTip(Me.CheckBox6, resources.GetString("CheckBox6.ToolTip"))
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBoxDimensionsShow
        '
        resources.ApplyResources(Me.CheckBoxDimensionsShow, "CheckBoxDimensionsShow")
        Me.CheckBoxDimensionsShow.Name = "CheckBoxDimensionsShow"
        Me.ToolTip1.SetToolTip(Me.CheckBoxDimensionsShow, resources.GetString("CheckBoxDimensionsShow.ToolTip"))
        Me.CheckBoxDimensionsShow.UseVisualStyleBackColor = True
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.DecimalPlaces = 1
        Me.NumericUpDown2.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown2.InterceptArrowKeys = False
        resources.ApplyResources(Me.NumericUpDown2, "NumericUpDown2")
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown2.Minimum = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.ToolTip1.SetToolTip(Me.NumericUpDown2, resources.GetString("NumericUpDown2.ToolTip"))
        Me.NumericUpDown2.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'LineXaxis
        '
        resources.ApplyResources(Me.LineXaxis, "LineXaxis")
        Me.LineXaxis.Name = "LineXaxis"
        Me.ToolTip1.SetToolTip(Me.LineXaxis, resources.GetString("LineXaxis.ToolTip"))
        Me.LineXaxis.UseVisualStyleBackColor = True
        '
        'SignalLimit
        '
        Me.SignalLimit.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.SignalLimit.InterceptArrowKeys = False
        resources.ApplyResources(Me.SignalLimit, "SignalLimit")
        Me.SignalLimit.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.SignalLimit.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.SignalLimit.Name = "SignalLimit"
        Me.ToolTip1.SetToolTip(Me.SignalLimit, resources.GetString("SignalLimit.ToolTip"))
        Me.SignalLimit.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'LongShotLimit
        '
        Me.LongShotLimit.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.LongShotLimit.InterceptArrowKeys = False
        resources.ApplyResources(Me.LongShotLimit, "LongShotLimit")
        Me.LongShotLimit.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.LongShotLimit.Name = "LongShotLimit"
        Me.ToolTip1.SetToolTip(Me.LongShotLimit, resources.GetString("LongShotLimit.ToolTip"))
        Me.LongShotLimit.Value = New Decimal(New Integer() {30000, 0, 0, 0})
        '
        'CBOX_IgnoreLowSignal
        '
        resources.ApplyResources(Me.CBOX_IgnoreLowSignal, "CBOX_IgnoreLowSignal")
        Me.CBOX_IgnoreLowSignal.Name = "CBOX_IgnoreLowSignal"
        Me.ToolTip1.SetToolTip(Me.CBOX_IgnoreLowSignal, resources.GetString("CBOX_IgnoreLowSignal.ToolTip"))
        Me.CBOX_IgnoreLowSignal.UseVisualStyleBackColor = True
        '
        'BTN_Merge
        '
        resources.ApplyResources(Me.BTN_Merge, "BTN_Merge")
        Me.BTN_Merge.Name = "BTN_Merge"
        Me.ToolTip1.SetToolTip(Me.BTN_Merge, resources.GetString("BTN_Merge.ToolTip"))
        Me.BTN_Merge.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        resources.ApplyResources(Me.CheckBox7, "CheckBox7")
        Me.CheckBox7.Name = "CheckBox7"
        Me.ToolTip1.SetToolTip(Me.CheckBox7, resources.GetString("CheckBox7.ToolTip"))
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'BTN_LineToYaxis
        '
        resources.ApplyResources(Me.BTN_LineToYaxis, "BTN_LineToYaxis")
        Me.BTN_LineToYaxis.Name = "BTN_LineToYaxis"
        Me.ToolTip1.SetToolTip(Me.BTN_LineToYaxis, resources.GetString("BTN_LineToYaxis.ToolTip"))
        Me.BTN_LineToYaxis.UseVisualStyleBackColor = True
        '
        'NumericUpDown1
        '
        resources.ApplyResources(Me.NumericUpDown1, "NumericUpDown1")
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.ToolTip1.SetToolTip(Me.NumericUpDown1, resources.GetString("NumericUpDown1.ToolTip"))
        '
        'CheckBox8
        '
        resources.ApplyResources(Me.CheckBox8, "CheckBox8")
        Me.CheckBox8.Name = "CheckBox8"
        Me.ToolTip1.SetToolTip(Me.CheckBox8, resources.GetString("CheckBox8.ToolTip"))
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CBOX_LongShot
        '
        resources.ApplyResources(Me.CBOX_LongShot, "CBOX_LongShot")
        Me.CBOX_LongShot.Name = "CBOX_LongShot"
        Me.ToolTip1.SetToolTip(Me.CBOX_LongShot, resources.GetString("CBOX_LongShot.ToolTip"))
        Me.CBOX_LongShot.UseVisualStyleBackColor = True
        '
        'NumericUpDown3
        '
        resources.ApplyResources(Me.NumericUpDown3, "NumericUpDown3")
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown3.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.ToolTip1.SetToolTip(Me.NumericUpDown3, resources.GetString("NumericUpDown3.ToolTip"))
        '
        'ListView1
        '
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Scrollable = False
        Me.ToolTip1.SetToolTip(Me.ListView1, resources.GetString("ListView1.ToolTip"))
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'NumIncrementMove
        '
        resources.ApplyResources(Me.NumIncrementMove, "NumIncrementMove")
        Me.NumIncrementMove.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumIncrementMove.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.NumIncrementMove.Name = "NumIncrementMove"
        Me.ToolTip1.SetToolTip(Me.NumIncrementMove, resources.GetString("NumIncrementMove.ToolTip"))
        '
        'NumericCAL0
        '
        Me.NumericCAL0.InterceptArrowKeys = False
        resources.ApplyResources(Me.NumericCAL0, "NumericCAL0")
        Me.NumericCAL0.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumericCAL0.Minimum = New Decimal(New Integer() {20, 0, 0, -2147483648})
        Me.NumericCAL0.Name = "NumericCAL0"
        Me.ToolTip1.SetToolTip(Me.NumericCAL0, resources.GetString("NumericCAL0.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.EditToolStripMenuItem, Me.SettingsToolStripMenuItem, Me.HelpToolStripMenuItem})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.ImportToolStripMenuItem, Me.toolStripSeparator, Me.ExportDXF, Me.toolStripSeparator1, Me.SaveProjectToolStripMenuItem, Me.SaveProjectAsToolStripMenuItem, Me.LoadProjectToolStripMenuItem, Me.toolStripSeparator2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        '
        'OpenToolStripMenuItem
        '
        resources.ApplyResources(Me.OpenToolStripMenuItem, "OpenToolStripMenuItem")
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        resources.ApplyResources(Me.ImportToolStripMenuItem, "ImportToolStripMenuItem")
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        resources.ApplyResources(Me.toolStripSeparator, "toolStripSeparator")
        '
        'ExportDXF
        '
        resources.ApplyResources(Me.ExportDXF, "ExportDXF")
        Me.ExportDXF.Name = "ExportDXF"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        resources.ApplyResources(Me.toolStripSeparator1, "toolStripSeparator1")
        '
        'SaveProjectToolStripMenuItem
        '
        Me.SaveProjectToolStripMenuItem.Name = "SaveProjectToolStripMenuItem"
        resources.ApplyResources(Me.SaveProjectToolStripMenuItem, "SaveProjectToolStripMenuItem")
        '
        'SaveProjectAsToolStripMenuItem
        '
        Me.SaveProjectAsToolStripMenuItem.Name = "SaveProjectAsToolStripMenuItem"
        resources.ApplyResources(Me.SaveProjectAsToolStripMenuItem, "SaveProjectAsToolStripMenuItem")
        '
        'LoadProjectToolStripMenuItem
        '
        Me.LoadProjectToolStripMenuItem.Name = "LoadProjectToolStripMenuItem"
        resources.ApplyResources(Me.LoadProjectToolStripMenuItem, "LoadProjectToolStripMenuItem")
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        resources.ApplyResources(Me.toolStripSeparator2, "toolStripSeparator2")
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.GenerateThmubnailImagesInAFolderToolStripMenuItem, Me.ReadLogfilesTemptxtToolStripMenuItem, Me.ReadLogfilesReceivedtxtToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        resources.ApplyResources(Me.ToolsToolStripMenuItem, "ToolsToolStripMenuItem")
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        resources.ApplyResources(Me.OptionsToolStripMenuItem, "OptionsToolStripMenuItem")
        '
        'GenerateThmubnailImagesInAFolderToolStripMenuItem
        '
        Me.GenerateThmubnailImagesInAFolderToolStripMenuItem.Name = "GenerateThmubnailImagesInAFolderToolStripMenuItem"
        resources.ApplyResources(Me.GenerateThmubnailImagesInAFolderToolStripMenuItem, "GenerateThmubnailImagesInAFolderToolStripMenuItem")
        '
        'ReadLogfilesTemptxtToolStripMenuItem
        '
        Me.ReadLogfilesTemptxtToolStripMenuItem.Name = "ReadLogfilesTemptxtToolStripMenuItem"
        resources.ApplyResources(Me.ReadLogfilesTemptxtToolStripMenuItem, "ReadLogfilesTemptxtToolStripMenuItem")
        '
        'ReadLogfilesReceivedtxtToolStripMenuItem
        '
        Me.ReadLogfilesReceivedtxtToolStripMenuItem.Name = "ReadLogfilesReceivedtxtToolStripMenuItem"
        resources.ApplyResources(Me.ReadLogfilesReceivedtxtToolStripMenuItem, "ReadLogfilesReceivedtxtToolStripMenuItem")
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.toolStripSeparator3, Me.toolStripSeparator4, Me.DeleteNoteToolStripMenuItem, Me.CropDrawingToolStripMenuItem, Me.CropVisibleToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        resources.ApplyResources(Me.EditToolStripMenuItem, "EditToolStripMenuItem")
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        resources.ApplyResources(Me.UndoToolStripMenuItem, "UndoToolStripMenuItem")
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        resources.ApplyResources(Me.RedoToolStripMenuItem, "RedoToolStripMenuItem")
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        resources.ApplyResources(Me.toolStripSeparator3, "toolStripSeparator3")
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        resources.ApplyResources(Me.toolStripSeparator4, "toolStripSeparator4")
        '
        'DeleteNoteToolStripMenuItem
        '
        Me.DeleteNoteToolStripMenuItem.Name = "DeleteNoteToolStripMenuItem"
        resources.ApplyResources(Me.DeleteNoteToolStripMenuItem, "DeleteNoteToolStripMenuItem")
        '
        'CropDrawingToolStripMenuItem
        '
        Me.CropDrawingToolStripMenuItem.Name = "CropDrawingToolStripMenuItem"
        resources.ApplyResources(Me.CropDrawingToolStripMenuItem, "CropDrawingToolStripMenuItem")
        '
        'CropVisibleToolStripMenuItem
        '
        Me.CropVisibleToolStripMenuItem.Name = "CropVisibleToolStripMenuItem"
        resources.ApplyResources(Me.CropVisibleToolStripMenuItem, "CropVisibleToolStripMenuItem")
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveSettingsToolStripMenuItem, Me.LoadSettingsToolStripMenuItem, Me.LanguageToolStripMenuItem, Me.UnitsToolStripMenuItem, Me.DXFSettingsToolStripMenuItem, Me.OpenSettingsFolderToolStripMenuItem})
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        resources.ApplyResources(Me.SettingsToolStripMenuItem, "SettingsToolStripMenuItem")
        '
        'SaveSettingsToolStripMenuItem
        '
        Me.SaveSettingsToolStripMenuItem.Name = "SaveSettingsToolStripMenuItem"
        resources.ApplyResources(Me.SaveSettingsToolStripMenuItem, "SaveSettingsToolStripMenuItem")
        '
        'LoadSettingsToolStripMenuItem
        '
        Me.LoadSettingsToolStripMenuItem.Name = "LoadSettingsToolStripMenuItem"
        resources.ApplyResources(Me.LoadSettingsToolStripMenuItem, "LoadSettingsToolStripMenuItem")
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnglishToolStripMenuItem, Me.FrenchToolStripMenuItem, Me.ItalianToolStripMenuItem, Me.DeutchToolStripMenuItem, Me.GreekToolStripMenuItem})
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        resources.ApplyResources(Me.LanguageToolStripMenuItem, "LanguageToolStripMenuItem")
        '
        'EnglishToolStripMenuItem
        '
        Me.EnglishToolStripMenuItem.Name = "EnglishToolStripMenuItem"
        resources.ApplyResources(Me.EnglishToolStripMenuItem, "EnglishToolStripMenuItem")
        '
        'FrenchToolStripMenuItem
        '
        Me.FrenchToolStripMenuItem.Name = "FrenchToolStripMenuItem"
        resources.ApplyResources(Me.FrenchToolStripMenuItem, "FrenchToolStripMenuItem")
        '
        'ItalianToolStripMenuItem
        '
        Me.ItalianToolStripMenuItem.Name = "ItalianToolStripMenuItem"
        resources.ApplyResources(Me.ItalianToolStripMenuItem, "ItalianToolStripMenuItem")
        '
        'DeutchToolStripMenuItem
        '
        Me.DeutchToolStripMenuItem.Name = "DeutchToolStripMenuItem"
        resources.ApplyResources(Me.DeutchToolStripMenuItem, "DeutchToolStripMenuItem")
        '
        'GreekToolStripMenuItem
        '
        Me.GreekToolStripMenuItem.Name = "GreekToolStripMenuItem"
        resources.ApplyResources(Me.GreekToolStripMenuItem, "GreekToolStripMenuItem")
        '
        'UnitsToolStripMenuItem
        '
        Me.UnitsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MmToolStripMenuItem, Me.CmToolStripMenuItem, Me.MToolStripMenuItem, Me.InchToolStripMenuItem})
        Me.UnitsToolStripMenuItem.Name = "UnitsToolStripMenuItem"
        resources.ApplyResources(Me.UnitsToolStripMenuItem, "UnitsToolStripMenuItem")
        '
        'MmToolStripMenuItem
        '
        Me.MmToolStripMenuItem.Name = "MmToolStripMenuItem"
        resources.ApplyResources(Me.MmToolStripMenuItem, "MmToolStripMenuItem")
        '
        'CmToolStripMenuItem
        '
        Me.CmToolStripMenuItem.Name = "CmToolStripMenuItem"
        resources.ApplyResources(Me.CmToolStripMenuItem, "CmToolStripMenuItem")
        '
        'MToolStripMenuItem
        '
        Me.MToolStripMenuItem.Name = "MToolStripMenuItem"
        resources.ApplyResources(Me.MToolStripMenuItem, "MToolStripMenuItem")
        '
        'InchToolStripMenuItem
        '
        Me.InchToolStripMenuItem.Name = "InchToolStripMenuItem"
        resources.ApplyResources(Me.InchToolStripMenuItem, "InchToolStripMenuItem")
        '
        'DXFSettingsToolStripMenuItem
        '
        Me.DXFSettingsToolStripMenuItem.Name = "DXFSettingsToolStripMenuItem"
        resources.ApplyResources(Me.DXFSettingsToolStripMenuItem, "DXFSettingsToolStripMenuItem")
        '
        'OpenSettingsFolderToolStripMenuItem
        '
        Me.OpenSettingsFolderToolStripMenuItem.Name = "OpenSettingsFolderToolStripMenuItem"
        resources.ApplyResources(Me.OpenSettingsFolderToolStripMenuItem, "OpenSettingsFolderToolStripMenuItem")
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.toolStripSeparator5, Me.CheckForUpdayeToolStripMenuItem, Me.AboutToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        resources.ApplyResources(Me.HelpToolStripMenuItem, "HelpToolStripMenuItem")
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        resources.ApplyResources(Me.ContentsToolStripMenuItem, "ContentsToolStripMenuItem")
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        resources.ApplyResources(Me.toolStripSeparator5, "toolStripSeparator5")
        '
        'CheckForUpdayeToolStripMenuItem
        '
        Me.CheckForUpdayeToolStripMenuItem.Name = "CheckForUpdayeToolStripMenuItem"
        resources.ApplyResources(Me.CheckForUpdayeToolStripMenuItem, "CheckForUpdayeToolStripMenuItem")
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.CheckBox8)
        Me.GroupBox1.Controls.Add(Me.CheckBox7)
        Me.GroupBox1.Controls.Add(Me.CheckBox6)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown2)
        Me.GroupBox1.Controls.Add(Me.CheckBox5)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Controls.Add(Me.CheckBox2)
        Me.GroupBox1.Controls.Add(Me.CheckBoxDimensionsShow)
        Me.GroupBox1.Controls.Add(Me.CheckBox3)
        Me.GroupBox1.Controls.Add(Me.CheckBox4)
        Me.GroupBox1.Controls.Add(Me.TraceLinesMaxDistNUP)
        Me.GroupBox1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TextHelp
        '
        Me.TextHelp.AllowDrop = True
        resources.ApplyResources(Me.TextHelp, "TextHelp")
        Me.TextHelp.Name = "TextHelp"
        '
        'TextBoxProperties
        '
        resources.ApplyResources(Me.TextBoxProperties, "TextBoxProperties")
        Me.TextBoxProperties.Name = "TextBoxProperties"
        Me.TextBoxProperties.ReadOnly = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AlignToolStripMenuItem, Me.MoveToolStripMenuItem, Me.RotateToolStripMenuItem, Me.MovePerpToolStripMenuItem, Me.RenameToolStripMenuItem1, Me.ColorsToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'AlignToolStripMenuItem
        '
        Me.AlignToolStripMenuItem.Name = "AlignToolStripMenuItem"
        resources.ApplyResources(Me.AlignToolStripMenuItem, "AlignToolStripMenuItem")
        '
        'MoveToolStripMenuItem
        '
        Me.MoveToolStripMenuItem.Name = "MoveToolStripMenuItem"
        resources.ApplyResources(Me.MoveToolStripMenuItem, "MoveToolStripMenuItem")
        '
        'RotateToolStripMenuItem
        '
        Me.RotateToolStripMenuItem.Name = "RotateToolStripMenuItem"
        resources.ApplyResources(Me.RotateToolStripMenuItem, "RotateToolStripMenuItem")
        '
        'MovePerpToolStripMenuItem
        '
        Me.MovePerpToolStripMenuItem.Name = "MovePerpToolStripMenuItem"
        resources.ApplyResources(Me.MovePerpToolStripMenuItem, "MovePerpToolStripMenuItem")
        '
        'RenameToolStripMenuItem1
        '
        Me.RenameToolStripMenuItem1.Name = "RenameToolStripMenuItem1"
        resources.ApplyResources(Me.RenameToolStripMenuItem1, "RenameToolStripMenuItem1")
        '
        'ColorsToolStripMenuItem
        '
        Me.ColorsToolStripMenuItem.Name = "ColorsToolStripMenuItem"
        resources.ApplyResources(Me.ColorsToolStripMenuItem, "ColorsToolStripMenuItem")
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        resources.ApplyResources(Me.DeleteToolStripMenuItem, "DeleteToolStripMenuItem")
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HIDToolStripMenuItem, Me.ShowToolStripMenuItem, Me.ExclusivelyVisibleToolStripMenuItem, Me.ShowAllToolStripMenuItem, Me.ToolStripSeparator6, Me.RenameToolStripMenuItem, Me.ColorToolStripMenuItem, Me.ToolStripSeparator7, Me.DeleteToolStripMenuItem1})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        resources.ApplyResources(Me.ContextMenuStrip2, "ContextMenuStrip2")
        '
        'HIDToolStripMenuItem
        '
        Me.HIDToolStripMenuItem.Name = "HIDToolStripMenuItem"
        resources.ApplyResources(Me.HIDToolStripMenuItem, "HIDToolStripMenuItem")
        '
        'ShowToolStripMenuItem
        '
        Me.ShowToolStripMenuItem.Name = "ShowToolStripMenuItem"
        resources.ApplyResources(Me.ShowToolStripMenuItem, "ShowToolStripMenuItem")
        '
        'ExclusivelyVisibleToolStripMenuItem
        '
        Me.ExclusivelyVisibleToolStripMenuItem.Name = "ExclusivelyVisibleToolStripMenuItem"
        resources.ApplyResources(Me.ExclusivelyVisibleToolStripMenuItem, "ExclusivelyVisibleToolStripMenuItem")
        '
        'ShowAllToolStripMenuItem
        '
        Me.ShowAllToolStripMenuItem.Name = "ShowAllToolStripMenuItem"
        resources.ApplyResources(Me.ShowAllToolStripMenuItem, "ShowAllToolStripMenuItem")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        resources.ApplyResources(Me.RenameToolStripMenuItem, "RenameToolStripMenuItem")
        '
        'ColorToolStripMenuItem
        '
        Me.ColorToolStripMenuItem.Name = "ColorToolStripMenuItem"
        resources.ApplyResources(Me.ColorToolStripMenuItem, "ColorToolStripMenuItem")
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'DeleteToolStripMenuItem1
        '
        Me.DeleteToolStripMenuItem1.Name = "DeleteToolStripMenuItem1"
        resources.ApplyResources(Me.DeleteToolStripMenuItem1, "DeleteToolStripMenuItem1")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.CBOX_LongShot)
        Me.GroupBox2.Controls.Add(Me.LongShotLimit)
        Me.GroupBox2.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.Button1)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        '
        'LabelUnits
        '
        resources.ApplyResources(Me.LabelUnits, "LabelUnits")
        Me.LabelUnits.Name = "LabelUnits"
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.CheckFileExists = False
        Me.OpenFileDialog2.FileName = "Choose any file in the folder you want"
        Me.OpenFileDialog2.RestoreDirectory = True
        resources.ApplyResources(Me.OpenFileDialog2, "OpenFileDialog2")
        '
        'BTN_Analyze
        '
        resources.ApplyResources(Me.BTN_Analyze, "BTN_Analyze")
        Me.BTN_Analyze.Name = "BTN_Analyze"
        Me.BTN_Analyze.UseVisualStyleBackColor = True
        '
        'DebButton3
        '
        resources.ApplyResources(Me.DebButton3, "DebButton3")
        Me.DebButton3.Name = "DebButton3"
        Me.DebButton3.UseVisualStyleBackColor = True
        '
        'DebButton4
        '
        resources.ApplyResources(Me.DebButton4, "DebButton4")
        Me.DebButton4.Name = "DebButton4"
        Me.DebButton4.UseVisualStyleBackColor = True
        '
        'DebButton5
        '
        resources.ApplyResources(Me.DebButton5, "DebButton5")
        Me.DebButton5.Name = "DebButton5"
        Me.DebButton5.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'DebButton6
        '
        resources.ApplyResources(Me.DebButton6, "DebButton6")
        Me.DebButton6.Name = "DebButton6"
        Me.DebButton6.UseVisualStyleBackColor = True
        '
        'LabelCAL0
        '
        resources.ApplyResources(Me.LabelCAL0, "LabelCAL0")
        Me.LabelCAL0.Name = "LabelCAL0"
        '
        'Form1
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelCAL0)
        Me.Controls.Add(Me.NumericCAL0)
        Me.Controls.Add(Me.DebButton6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NumIncrementMove)
        Me.Controls.Add(Me.DebButton5)
        Me.Controls.Add(Me.DebButton4)
        Me.Controls.Add(Me.DebButton3)
        Me.Controls.Add(Me.BTN_Analyze)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.LabelUnits)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.NumericUpDown3)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.BTN_LineToYaxis)
        Me.Controls.Add(Me.BTN_Merge)
        Me.Controls.Add(Me.CBOX_IgnoreLowSignal)
        Me.Controls.Add(Me.SignalLimit)
        Me.Controls.Add(Me.TextBoxProperties)
        Me.Controls.Add(Me.TextHelp)
        Me.Controls.Add(Me.LineXaxis)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TraceLinesMaxDistNUP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SignalLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LongShotLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumIncrementMove, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericCAL0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
