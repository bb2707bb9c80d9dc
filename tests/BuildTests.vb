''' <summary>
''' Builds the main window and opens the example room. It checks the layout and designer resource
''' values, then checks that the room gives two scans in the list, each with traced points. The
''' Form1 collection keeps these tests from running alongside others that drive the same form.
''' </summary>
<Collection("Form1")>
Public Class BuildTests

    <Fact>
    Public Sub MainWindowBuildsFromItsResources()
        Dim f = MainForm()
        Assert.True(f.ClientSize.Width >= 1000 AndAlso f.ClientSize.Height >= 600)
        Assert.False(String.IsNullOrEmpty(f.FileToolStripMenuItem.Text))
        Assert.Equal("Raw", f.CheckBox1.Text)
        Assert.True(f.ListView1.Width > 0 AndAlso f.ListView1.Height > 0)
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(_ralleRio.Form1))
        Assert.Equal(False, resources.GetObject("PictureBox1.Visible"))
        Assert.NotEqual(False, resources.GetObject("TextHelp.Visible"))
        Assert.Contains("File > Open", resources.GetString("TextHelp.Text"))
        Assert.True(f.PictureBox1.Width > f.ListView1.Width)
    End Sub

    <Fact>
    Public Sub OpeningTheExampleGivesTwoTracedScansInTheList()
        Dim f = LoadedRoom()
        ' Sets is used from index 1, so an upper bound of 2 means two scans.
        Assert.Equal(2, f.Sets.GetUpperBound(0))
        Assert.Equal(2, f.ListView1.Items.Count)
        For i = 1 To 2
            Assert.True(f.Sets(i).trpc IsNot Nothing AndAlso f.Sets(i).trpc.Length > 0)
        Next
        Assert.True(f.PictureBox1.Visible)
        Assert.Contains("room.txt", f.Text)
    End Sub

End Class
