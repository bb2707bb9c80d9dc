''' <summary>
''' Asks for a new set name. The caller puts the current name in Label2 and the names already in
''' use in ExistingNames, and reads the new name from TextBox1 after DialogResult.OK.
''' </summary>
Public Class RenameForm

    ''' <summary>
    ''' Names the new name must differ from. Nothing means no name is taken.
    ''' </summary>
    Public ExistingNames As List(Of String)

    Private Sub RenameForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts from the current name, selected so typing replaces it.
        If TextBox1.Text = "" Then
            TextBox1.Text = Label2.Text
            TextBox1.SelectAll()
        End If
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim newname As String = TextBox1.Text.Trim

        If newname = "" Then
            MsgBox("Enter a name.")
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If

        If ExistingNames IsNot Nothing AndAlso ExistingNames.Contains(newname) Then
            MsgBox("The name """ & newname & """ is already in use.")
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
