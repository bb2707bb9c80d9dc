Imports System.IO

''' <summary>
''' Edits the four lines of ralleRioEditor\dxfsettings.txt that LoadDXFSettingsFromFile reads:
''' traced lines ByBlock, points ByBlock, no signal circles and the DXF unit.
''' </summary>
Public Class DXFSettings

    ''' <summary>
    ''' The same path that LoadDXFSettingsFromFile reads.
    ''' </summary>
    Friend Shared Function SettingsFilePath() As String
        Return Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
        "ralleRioEditor\dxfsettings.txt")
    End Function

    Private Sub DXFSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim opts As DXFExportOptions = LoadDXFSettingsFromFile()
        CheckBoxTracedByBlock.Checked = opts.UseByBlockTraced
        CheckBoxPointsByBlock.Checked = opts.UseByBlockPoints
        CheckBoxNoSignal.Checked = opts.SkipSignalExport

        ' A missing or unknown unit exports in mm, so mm is shown for it.
        Dim index As Integer = ComboBoxUnits.Items.IndexOf(If(opts.DefaultUnit, ""))
        If index < 0 Then index = ComboBoxUnits.Items.IndexOf("mm")
        ComboBoxUnits.SelectedIndex = index
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim unit As String = If(ComboBoxUnits.SelectedItem Is Nothing, "mm", ComboBoxUnits.SelectedItem.ToString())
        ' LoadDXFSettingsFromFile takes a flag as set only when its line reads "true".
        Dim lines() As String = {
            If(CheckBoxTracedByBlock.Checked, "true", "false"),
            If(CheckBoxPointsByBlock.Checked, "true", "false"),
            If(CheckBoxNoSignal.Checked, "true", "false"),
            unit}

        Try
            Directory.CreateDirectory(Path.GetDirectoryName(SettingsFilePath()))
            File.WriteAllLines(SettingsFilePath(), lines)
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.DialogResult = DialogResult.None
            Exit Sub
        End Try

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
