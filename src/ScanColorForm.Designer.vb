<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScanColorForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScanColorForm))
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Scan = New System.Windows.Forms.ColumnHeader()
        Me.Points = New System.Windows.Forms.ColumnHeader()
        Me.Lines = New System.Windows.Forms.ColumnHeader()
        Me.btnAssignColors = New System.Windows.Forms.Button()
        Me.CheckBoxSame = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ListView1
        '
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Scan, Me.Points, Me.Lines})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.OwnerDraw = True
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Scan
        '
        resources.ApplyResources(Me.Scan, "Scan")
        '
        'Points
        '
        resources.ApplyResources(Me.Points, "Points")
        '
        'Lines
        '
        resources.ApplyResources(Me.Lines, "Lines")
        '
        'btnAssignColors
        '
        resources.ApplyResources(Me.btnAssignColors, "btnAssignColors")
        Me.btnAssignColors.Name = "btnAssignColors"
        Me.btnAssignColors.UseVisualStyleBackColor = True
        '
        'CheckBoxSame
        '
        resources.ApplyResources(Me.CheckBoxSame, "CheckBoxSame")
        Me.CheckBoxSame.Name = "CheckBoxSame"
        Me.CheckBoxSame.UseVisualStyleBackColor = True
        '
        'ScanColorForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CheckBoxSame)
        Me.Controls.Add(Me.btnAssignColors)
        Me.Controls.Add(Me.ListView1)
        Me.Name = "ScanColorForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListView1 As ListView
    Friend WithEvents Scan As ColumnHeader
    Friend WithEvents Points As ColumnHeader
    Friend WithEvents Lines As ColumnHeader
    Friend WithEvents btnAssignColors As Button
    Friend WithEvents CheckBoxSame As CheckBox
End Class
