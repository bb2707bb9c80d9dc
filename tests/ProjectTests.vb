''' <summary>
''' Project files, the undo ring, DXF export and the DXF settings dialog.
''' </summary>
<Collection("Form1")>
Public Class ProjectTests

    Private Shared Function TempFile(ext As String) As String
        Return Path.Combine(Path.GetTempPath(), "ralleRioTest" & Guid.NewGuid().ToString("N") & ext)
    End Function

    ''' <summary>
    ''' Selects Sets(index) through the list, as a click on its item does.
    ''' </summary>
    Private Shared Sub SelectSet(f As _ralleRio.Form1, index As Integer)
        ' Escape clears any earlier selection first, so only the chosen set ends up selected.
        ' ListView items start at 0 while Sets starts at 1, so Sets(index) is item index - 1.
        f.HandleEscapeFromAnywhere()
        f.ListView1.Items(index - 1).Selected = True
        ' Setting Selected alone does not run the window's selection code, so the MouseUp handler
        ' is invoked directly. CallPrivate then pumps messages so its effects land before the
        ' caller checks anything.
        CallPrivate(f, "ListView1_MouseUp", f.ListView1, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    ''' <summary>
    ''' X values (group 10) of every VERTEX in a DXF text.
    ''' </summary>
    Private Shared Function VertexXs(dxf As String) As List(Of Double)
        ' DXF text is a run of line pairs: a group code, then its value. Removing CR lets CRLF and
        ' LF files split alike. The loop steps two lines at a time and stops at Length - 2 so that
        ' lines(i + 1) always exists.
        Dim lines = dxf.Replace(vbCr, "").Split(ChrW(10))
        Dim xs As New List(Of Double)
        Dim inVertex As Boolean = False
        For i = 0 To lines.Length - 2 Step 2
            ' A group 0 begins a new entity, so inVertex stays set until the next entity starts.
            ' For example, "0","VERTEX","10","12.5" adds 12.5, while a 10 inside a LINE is
            ' skipped.
            If lines(i) = "0" Then inVertex = (lines(i + 1) = "VERTEX")
            ' The invariant culture reads "12.5" with a point as the decimal separator whatever
            ' the machine's culture.
            If inVertex AndAlso lines(i) = "10" Then xs.Add(Double.Parse(lines(i + 1), Globalization.CultureInfo.InvariantCulture))
        Next
        Return xs
    End Function

    <Fact>
    Public Sub SavedProjectLoadsBackWithSetsNotesAndManualDimension()
        Dim f = LoadedRoom()
        Dim file = TempFile(".dat")
        Try
            f.Sets(1).name = "Kitchen"
            f.Sets(1).colorPoints = Drawing.Color.Orange.ToArgb()
            ' Moving Sets(2) gives it an offset (mvx, mvy) that the reloaded project must bring
            ' back unchanged.
            SelectSet(f, 2)
            f.MoveSelectedSet(250, -120)
            Dim dimension As _ralleRio.Form1.StDimension
            _ralleRio.BuildDimensionFromPoints(dimension, 0, 0, 1500, 800)
            f.ManualDimensions = {dimension}
            ' Each set's notes are flattened to one string (text@x,y joined by "|", or "" when a
            ' set has none), so whole arrays can be compared after loading. The Contains check
            ' makes sure the example actually has a note to carry through.
            Dim notesBefore = f.Sets.Select(Function(s) If(s.notes Is Nothing, "", String.Join("|", s.notes.Select(Function(n) n.t & "@" & n.px & "," & n.py)))).ToArray()
            Assert.Contains(notesBefore, Function(n) n.Contains("Door"))
            Dim mvx2 = f.Sets(2).mvx, mvy2 = f.Sets(2).mvy

            ' File > Save project with a name already chosen (as Save as leaves it).
            f.SavedFileName = file
            f.SaveProjectToolStripMenuItem_Click(Nothing, EventArgs.Empty)
            Assert.True(IO.File.Exists(file))

            ' Reloading the example clears ManualDimensions and replaces Sets, so the checks below
            ' can only pass on values read back from the project file.
            LoadedRoom()
            Assert.Null(f.ManualDimensions)
            ' File > Load project, once the file is chosen.
            f.openDATFile(file)

            Assert.Equal(notesBefore.Length, f.Sets.Length)
            Assert.Equal("Kitchen", f.Sets(1).name)
            Assert.Equal("Kitchen", f.ListView1.Items(0).Text)
            Assert.Equal(Drawing.Color.Orange.ToArgb(), f.Sets(1).colorPoints)
            Assert.Equal(mvx2, f.Sets(2).mvx)
            Assert.Equal(mvy2, f.Sets(2).mvy)
            Assert.Equal(notesBefore, f.Sets.Select(Function(s) If(s.notes Is Nothing, "", String.Join("|", s.notes.Select(Function(n) n.t & "@" & n.px & "," & n.py)))).ToArray())
            Assert.Single(f.ManualDimensions)
            Assert.Equal(1500.0F, f.ManualDimensions(0).p2.X)
            Assert.Equal(800.0F, f.ManualDimensions(0).p2.Y)
            Assert.Equal(dimension.text, f.ManualDimensions(0).text)
            ' Loading the project also puts its path at the head of the recent files and at the
            ' end of the window title.
            Assert.Equal(file, _ralleRio.My.Settings.RecentFiles(0))
            Assert.EndsWith(file, f.Text)
        Finally
            If IO.File.Exists(file) Then IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub CopiesOfADimensionAndALineStandAlone()
        Dim dimension As _ralleRio.Form1.StDimension
        _ralleRio.BuildDimensionFromPoints(dimension, 0, 0, 1500, 800)
        ' The clone must have its own arrow array: moving the copy's arrow by 100 leaves the
        ' original's X where it was.
        Dim copy = dimension.Clone()
        Dim x = dimension.arrow(0).X
        copy.arrow(0).X = x + 100
        Assert.Equal(x, dimension.arrow(0).X)

        Dim line As New _ralleRio.Form1.MyLine With {.FIntersWithNext = True}
        Assert.True(line.Clone().FIntersWithNext)
    End Sub

    <Fact>
    Public Sub UndoBringsTheOffsetBackAndRedoMovesAgain()
        Dim f = LoadedRoom()
        SelectSet(f, 1)
        Dim mvx0 = f.Sets(1).mvx, mvy0 = f.Sets(1).mvy
        f.MoveSelectedSet(400, 300)
        Dim mvx1 = f.Sets(1).mvx, mvy1 = f.Sets(1).mvy
        Assert.NotEqual(mvx0, mvx1)
        ' The view is panned after the move. Undo must restore the set offset but keep this pan,
        ' which is checked below.
        Dim pannedAx = f.ax + 40
        f.ax = pannedAx

        ' AnswerDialogs records any box that opens; an empty list means undo ran without asking
        ' anything.
        Dim shown = AnswerDialogs(Sub() f.UndoToolStripMenuItem_Click(Nothing, EventArgs.Empty))
        Assert.Empty(shown)
        Assert.Equal(mvx0, f.Sets(1).mvx)
        Assert.Equal(mvy0, f.Sets(1).mvy)
        ' Label6 ends with the current position in the undo ring, and it must follow both undo and
        ' redo.
        Assert.EndsWith(CStr(f.UndoIndex), f.Label6.Text)
        Assert.Equal(pannedAx, f.ax)

        shown = AnswerDialogs(Sub() f.RedoToolStripMenuItem_Click(Nothing, EventArgs.Empty))
        Assert.Empty(shown)
        Assert.Equal(mvx1, f.Sets(1).mvx)
        Assert.Equal(mvy1, f.Sets(1).mvy)
        Assert.EndsWith(CStr(f.UndoIndex), f.Label6.Text)
    End Sub

    <Fact>
    Public Sub ExportWritesVisibleSetsAsBlocksWithoutBom()
        Dim f = LoadedRoom()
        Dim file = TempFile(".dxf")
        Try
            ' Unchecking item 1 (Sets(2)) and running the MouseUp handler hides that set, so the
            ' export must leave it out.
            f.ListView1.Items(1).Checked = False
            CallPrivate(f, "ListView1_MouseUp", f.ListView1, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.False(f.Sets(2).visible)
            f.ExportDXFToFile(file)

            Dim bytes = IO.File.ReadAllBytes(file)
            ' A UTF-8 byte order mark would start with 0xEF, so any other first byte means the
            ' file has none.
            Assert.NotEqual(&HEF, CInt(bytes(0)))
            Dim dxf = System.Text.Encoding.UTF8.GetString(bytes)
            For Each layer In {"2DS_LINES", "2DS_POINTS", "2DS_NOTES", "2DS_ORIGIN"}
                Assert.Contains("LAYER" & Environment.NewLine & "2" & Environment.NewLine & layer & Environment.NewLine, dxf)
            Next
            ' A block is named after the set, with spaces turned into underscores, then "-" and
            ' its timeRead. The hidden set's name must not appear anywhere in the file.
            Dim block1 = f.Sets(1).name.Replace(" ", "_") & "-" & f.Sets(1).timeRead
            Dim block2 = f.Sets(2).name.Replace(" ", "_") & "-" & f.Sets(2).timeRead
            Assert.Contains("BLOCK" & Environment.NewLine & "8" & Environment.NewLine & "2DS_POINTS" & Environment.NewLine & "2" & Environment.NewLine & block1 & Environment.NewLine, dxf)
            Assert.DoesNotContain(block2, dxf)
            Assert.EndsWith("EOF" & Environment.NewLine, dxf)

            ' A file held open by another program is left as it is, with the existing message.
            Using lockedBy As New FileStream(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                Dim shown = AnswerDialogs(Sub() f.ExportDXFToFile(file))
                ' Exactly one message is shown, and the bytes check after the Using shows that the
                ' locked file was not rewritten.
                Assert.Single(shown)
            End Using
            Assert.Equal(bytes, IO.File.ReadAllBytes(file))

            ' With notes shown, a note without text is inserted as no block, since none is defined for it.
            Dim blank = f.Sets(1).notes(0).Clone
            blank.t = ""
            f.Sets(1).notes = {f.Sets(1).notes(0), blank}
            f.CheckBox8.Checked = True
            f.ExportDXFToFile(file)
            dxf = IO.File.ReadAllText(file)
            Dim nl = Environment.NewLine
            ' The regex collects the names of anonymous blocks (*U followed by digits) inserted on
            ' layer 0 with linetype CONTINUOUS. Only *U101 is found, so the note with no text gets
            ' no INSERT.
            Dim inserted = Text.RegularExpressions.Regex.Matches(dxf, "INSERT" & nl & "8" & nl & "0" & nl & "6" & nl & "CONTINUOUS" & nl & "2" & nl & "(\*U[0-9]+)" & nl).Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToList()
            Assert.Equal({"*U101"}, inserted)
            Assert.Contains("BLOCK" & nl & "8" & nl & "2DS_NOTES" & nl & "2" & nl & "*U101" & nl, dxf)
        Finally
            ' All tests share the one window, so the checkbox, the set's visibility and the list's
            ' checks are put back even when an assertion fails.
            f.CheckBox8.Checked = False
            f.Sets(2).visible = True
            f.ResetChecklistboxShowHide()
            If IO.File.Exists(file) Then IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub DxfSettingsInMetresScaleTheNextExportAndCancelKeepsTheFile()
        Dim f = LoadedRoom()
        Dim settingsFile = _ralleRio.DXFSettings.SettingsFilePath()
        ' The user's settings file is kept as bytes, or as Nothing when absent, so Finally can
        ' restore the exact earlier state.
        Dim original As Byte() = If(IO.File.Exists(settingsFile), IO.File.ReadAllBytes(settingsFile), Nothing)
        Dim fileMm = TempFile(".dxf"), fileM = TempFile(".dxf")
        Try
            ' With no settings file the dialog is expected to start at "mm", so the first export
            ' is the millimetre baseline.
            If IO.File.Exists(settingsFile) Then IO.File.Delete(settingsFile)
            f.ExportDXFToFile(fileMm)

            Using d As New _ralleRio.DXFSettings
                ' The Load handler is called directly instead of ShowDialog, so the combo box is
                ' filled from the settings with no modal loop.
                CallPrivate(d, "DXFSettings_Load", d, EventArgs.Empty)
                Assert.Equal("mm", d.ComboBoxUnits.SelectedItem)
                d.ComboBoxUnits.SelectedItem = "m"
                CallPrivate(d, "ButtonOK_Click", d.ButtonOK, EventArgs.Empty)
                Assert.Equal(DialogResult.OK, d.DialogResult)
            End Using
            f.ExportDXFToFile(fileM)

            Dim xsMm = VertexXs(IO.File.ReadAllText(fileMm))
            Dim xsM = VertexXs(IO.File.ReadAllText(fileM))
            Assert.NotEmpty(xsMm)
            Assert.Equal(xsMm.Count, xsM.Count)
            For i = 0 To xsMm.Count - 1
                ' Metres are millimetres times 0.001, with 0.0011 of slack for rounding. For
                ' example, a vertex at 1500 mm must lie between 1.4989 and 1.5011.
                Assert.InRange(xsM(i), xsMm(i) * 0.001 - 0.0011, xsMm(i) * 0.001 + 0.0011)
            Next

            ' Cancel after changing both the units and the checkbox must leave the settings file
            ' byte for byte as OK wrote it.
            Dim written = IO.File.ReadAllBytes(settingsFile)
            Using d As New _ralleRio.DXFSettings
                CallPrivate(d, "DXFSettings_Load", d, EventArgs.Empty)
                Assert.Equal("m", d.ComboBoxUnits.SelectedItem)
                d.ComboBoxUnits.SelectedItem = "cm"
                d.CheckBoxNoSignal.Checked = Not d.CheckBoxNoSignal.Checked
                CallPrivate(d, "ButtonCancel_Click", d.ButtonCancel, EventArgs.Empty)
                Assert.Equal(DialogResult.Cancel, d.DialogResult)
            End Using
            Assert.Equal(written, IO.File.ReadAllBytes(settingsFile))
        Finally
            If original Is Nothing Then
                If IO.File.Exists(settingsFile) Then IO.File.Delete(settingsFile)
            Else
                IO.File.WriteAllBytes(settingsFile, original)
            End If
            For Each file In {fileMm, fileM}
                If IO.File.Exists(file) Then IO.File.Delete(file)
            Next
        End Try
    End Sub

End Class
