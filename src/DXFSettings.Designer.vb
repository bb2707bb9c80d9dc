<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DXFSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CheckBoxTracedByBlock = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPointsByBlock = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNoSignal = New System.Windows.Forms.CheckBox()
        Me.LabelUnits = New System.Windows.Forms.Label()
        Me.ComboBoxUnits = New System.Windows.Forms.ComboBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CheckBoxTracedByBlock
        '
        Me.CheckBoxTracedByBlock.AutoSize = True
        Me.CheckBoxTracedByBlock.Location = New System.Drawing.Point(12, 12)
        Me.CheckBoxTracedByBlock.Name = "CheckBoxTracedByBlock"
        Me.CheckBoxTracedByBlock.Size = New System.Drawing.Size(180, 17)
        Me.CheckBoxTracedByBlock.TabIndex = 0
        Me.CheckBoxTracedByBlock.Text = "Traced lines colour ByBlock"
        Me.CheckBoxTracedByBlock.UseVisualStyleBackColor = True
        '
        'CheckBoxPointsByBlock
        '
        Me.CheckBoxPointsByBlock.AutoSize = True
        Me.CheckBoxPointsByBlock.Location = New System.Drawing.Point(12, 37)
        Me.CheckBoxPointsByBlock.Name = "CheckBoxPointsByBlock"
        Me.CheckBoxPointsByBlock.Size = New System.Drawing.Size(160, 17)
        Me.CheckBoxPointsByBlock.TabIndex = 1
        Me.CheckBoxPointsByBlock.Text = "Points colour ByBlock"
        Me.CheckBoxPointsByBlock.UseVisualStyleBackColor = True
        '
        'CheckBoxNoSignal
        '
        Me.CheckBoxNoSignal.AutoSize = True
        Me.CheckBoxNoSignal.Location = New System.Drawing.Point(12, 62)
        Me.CheckBoxNoSignal.Name = "CheckBoxNoSignal"
        Me.CheckBoxNoSignal.Size = New System.Drawing.Size(160, 17)
        Me.CheckBoxNoSignal.TabIndex = 2
        Me.CheckBoxNoSignal.Text = "No signal circles"
        Me.CheckBoxNoSignal.UseVisualStyleBackColor = True
        '
        'LabelUnits
        '
        Me.LabelUnits.AutoSize = True
        Me.LabelUnits.Location = New System.Drawing.Point(12, 93)
        Me.LabelUnits.Name = "LabelUnits"
        Me.LabelUnits.Size = New System.Drawing.Size(34, 13)
        Me.LabelUnits.TabIndex = 3
        Me.LabelUnits.Text = "Units:"
        '
        'ComboBoxUnits
        '
        Me.ComboBoxUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUnits.FormattingEnabled = True
        Me.ComboBoxUnits.Items.AddRange(New Object() {"App", "mm", "cm", "m", "inch"})
        Me.ComboBoxUnits.Location = New System.Drawing.Point(80, 90)
        Me.ComboBoxUnits.Name = "ComboBoxUnits"
        Me.ComboBoxUnits.Size = New System.Drawing.Size(100, 21)
        Me.ComboBoxUnits.TabIndex = 4
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(116, 126)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 5
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(197, 126)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 6
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'DXFSettings
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(284, 161)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ComboBoxUnits)
        Me.Controls.Add(Me.LabelUnits)
        Me.Controls.Add(Me.CheckBoxNoSignal)
        Me.Controls.Add(Me.CheckBoxPointsByBlock)
        Me.Controls.Add(Me.CheckBoxTracedByBlock)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DXFSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DXF settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CheckBoxTracedByBlock As CheckBox
    Friend WithEvents CheckBoxPointsByBlock As CheckBox
    Friend WithEvents CheckBoxNoSignal As CheckBox
    Friend WithEvents LabelUnits As Label
    Friend WithEvents ComboBoxUnits As ComboBox
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonCancel As Button
End Class
