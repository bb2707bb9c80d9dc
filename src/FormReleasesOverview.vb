''' <summary>
''' On load, fills RichTextBox1 with every release-notes resource in list order, the plain
''' ReleaseNotes resource last, separated by a blank line, so adding a resource means adding it to
''' that list.
''' </summary>
Public Class FormReleasesOverview
    Private Sub FormReleasesOverview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim releases As New List(Of String) From {My.Resources.ReleaseNotes250417, My.Resources.ReleaseNotes250415, My.Resources.ReleaseNotes250412, My.Resources.ReleaseNotes250411, My.Resources.ReleaseNotes250410, My.Resources.ReleaseNotes250408, My.Resources.ReleaseNotes}

        ' Join with Environment.NewLine for RichTextBox
        RichTextBox1.Text = String.Join(vbNewLine & vbNewLine, releases)
    End Sub

End Class
