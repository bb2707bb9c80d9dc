Imports System.Globalization

''' <summary>
''' Scan files (open, drop, recent files, import, thumbnails) and the view and filter
''' controls, through the handlers the window wires.
''' </summary>
<Collection("Form1")>
Public Class ScanFileTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own fresh folder under the
    ''' temp path, and Dispose removes it.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ScanFileTests", Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>
    ''' A test that leaves no scan loaded (thumbnails, CAL0) loads the example again: the drawing
    ''' stays shown, and other tests expect a hidden drawing when no scan is loaded.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
        If MainForm().Sets Is Nothing Then LoadedRoom()
    End Sub

    ''' <summary>
    ''' A one-scan file of a rectangular room 2 halfW x 2 halfH mm, 200 readings a turn, each
    ''' off the wall by up to noise mm.
    ''' </summary>
    Private Shared Function WriteScan(folder As String, name As String, halfW As Double, halfH As Double, Optional noise As Integer = 0) As String
        Dim lines As New List(Of String) From {"Sample 2d Scanner file-1-units:mm"}
        For i = 0 To 199
            Dim a As Double = i * 1.8
            Dim r As Double = a * Math.PI / 180
            ' This is the distance from the centre to the rectangle's wall along angle r: the
            ' nearer of the side and the top hits. The 0.000001 floor avoids dividing by zero. At
            ' 0° this gives min(halfW, halfH / 0.000001) = halfW, for example 2000.
            Dim d As Double = Math.Min(halfW / Math.Max(Math.Abs(Math.Cos(r)), 0.000001), halfH / Math.Max(Math.Abs(Math.Sin(r)), 0.000001))
            ' The noise is fixed rather than random: (i*37) Mod (2*noise+1) - noise falls in
            ' -noise..noise. For noise 4 and i = 1, 37 Mod 9 = 1, so the offset is -3.
            If noise > 0 Then d += (i * 37) Mod (2 * noise + 1) - noise
            ' The first field grows by 160 for each reading. The distance appears in mm with one
            ' decimal and again in metres after "D:". The invariant culture keeps "." as the
            ' decimal point in both.
            lines.Add(String.Format(CultureInfo.InvariantCulture, "{0},{1:0.000},{2:0.0},0.0,D:{3:0.000}m,195", i * 160, a, d, d / 1000))
        Next
        Dim p = Path.Combine(folder, name)
        File.WriteAllLines(p, lines)
        Return p
    End Function

    Private Shared Function Recent() As Specialized.StringCollection
        Return Global._ralleRio.My.Settings.RecentFiles
    End Function

    Private Shared Function Drop(f As _ralleRio.Form1, fileName As String) As List(Of String)
        Dim data As New DataObject(DataFormats.FileDrop, New String() {fileName})
        ' This builds the FileDrop data a drag from a file manager carries and calls the private
        ' drop handler. It returns the texts of any boxes the drop opened.
        Return AnswerDialogs(Sub() CallPrivate(f, "PictureBox1_DragDrop", f.PictureBox1, New DragEventArgs(data, 0, 10, 10, DragDropEffects.Copy, DragDropEffects.Copy)))
    End Function

    ''' <summary>
    ''' Runs action while a timer answers the file dialog it opens as a user does (fileName typed
    ''' in the name box, then Open) and every other dialog with OK; returns the other dialogs' texts.
    ''' </summary>
    Private Shared Function PickFile(fileName As String, action As Action) As List(Of String)
        Dim shown As New List(Of String)
        WhileAnswering(action, Sub(frm)
                                   ' The dialog's controls are nested, so the search runs over
                                   ' every descendant. The Open button and the "File name:" label
                                   ' are matched by their English texts.
                                   Dim all = Descendants(frm)
                                   Dim open = all.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Open")
                                   Dim label = all.OfType(Of Label).FirstOrDefault(Function(l) l.Text = "File name:")
                                   If open IsNot Nothing AndAlso label IsNot Nothing Then
                                       ' The name box is taken to be the ComboBox whose top is
                                       ' closest to the label's top.
                                       Dim nameBox = all.OfType(Of ComboBox).OrderBy(Function(c) Math.Abs(c.Top - label.Top)).First()
                                       nameBox.Text = fileName
                                       open.PerformClick()
                                   Else
                                       ' Anything that is not the file dialog is recorded and
                                       ' closed with OK.
                                       shown.Add(DialogText(frm))
                                       frm.DialogResult = DialogResult.OK
                                   End If
                               End Sub)
        Return shown
    End Function

    Private Shared Function Descendants(c As Control) As List(Of Control)
        Dim result As New List(Of Control)
        ' This is a pre-order walk: each child comes before its own descendants, and the recursion
        ' ends at controls with no children.
        For Each child As Control In c.Controls
            result.Add(child)
            result.AddRange(Descendants(child))
        Next
        Return result
    End Function

    Private Shared Function Thumbnails(f As _ralleRio.Form1, pick As String) As List(Of String)
        Return PickFile(pick, Sub() CallPrivate(f, "GenerateThmubnailImagesInAFolderToolStripMenuItem_Click", f.GenerateThmubnailImagesInAFolderToolStripMenuItem, EventArgs.Empty))
    End Function

    <Fact>
    Public Sub DroppingAScanShowsItNamesItAndPutsItOnTopOfTheRecentFiles()
        Dim f = MainForm()
        Dim a = WriteScan(folder, "a.txt", 2000, 1500)
        Dim b = WriteScan(folder, "b.txt", 1000, 2500)
        ' The drops go a, b, a, each without any message. Only one set is loaded afterwards, so a
        ' drop replaces the scan. Recent has a on top once and b below it, and the File menu keeps
        ' the same order.
        Assert.Empty(Drop(f, a))
        Assert.Empty(Drop(f, b))
        Assert.Empty(Drop(f, a))
        Assert.Equal(1, f.Sets.GetUpperBound(0))
        Assert.True(f.Sets(1).pc.Length > 100)
        Assert.Equal(1, f.ListView1.Items.Count)
        Assert.True(f.PictureBox1.Visible)
        Assert.EndsWith(a, f.Text)
        Assert.Equal(a, Recent()(0))
        Assert.Equal(b, Recent()(1))
        Assert.Equal(1, Recent().Cast(Of String).Count(Function(s) s = a))
        Dim entries = f.FileToolStripMenuItem.DropDownItems.OfType(Of ToolStripMenuItem).Select(Function(i) i.Text).ToList()
        Assert.True(entries.IndexOf(a) >= 0 AndAlso entries.IndexOf(a) < entries.IndexOf(b))
    End Sub

    <Fact>
    Public Sub ARecentEntryThatIsNoLongerAScanIsRefusedAndLeavesTheList()
        Dim f = MainForm()
        Dim p = WriteScan(folder, "changed.txt", 2000, 1500)
        OpenScan(f, p)
        Dim loaded = f.Sets
        ' The file still exists but is no longer a scan. Clicking its recent entry must show one
        ' message, remove it from the settings and the menu, and keep the same Sets array
        ' instance.
        File.WriteAllText(p, "shopping list" & Environment.NewLine & "milk")
        Dim entry = f.FileToolStripMenuItem.DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = p)
        Dim shown = AnswerDialogs(Sub() entry.PerformClick())
        Assert.Single(shown)
        Assert.DoesNotContain(p, Recent().Cast(Of String))
        Assert.DoesNotContain(p, f.FileToolStripMenuItem.DropDownItems.OfType(Of ToolStripMenuItem).Select(Function(i) i.Text))
        Assert.Same(loaded, f.Sets)
    End Sub

    <Fact>
    Public Sub ImportingASecondFileAddsItsSetsToTheLoadedOnes()
        Dim f = LoadedRoom()
        Dim p = WriteScan(folder, "more.txt", 2000, 1500)
        ' The example has two sets, so importing one more file makes Sets(3). Its list item (index
        ' 2) carries the same name.
        Dim shown = PickFile(p, Sub() CallPrivate(f, "ImportToolStripMenuItem_Click", f.ImportToolStripMenuItem, EventArgs.Empty))
        Assert.Empty(shown)
        Assert.Equal(3, f.Sets.GetUpperBound(0))
        Assert.True(f.Sets(3).pc.Length > 100)
        Assert.Equal(3, f.ListView1.Items.Count)
        Assert.Equal(f.Sets(3).name, f.ListView1.Items(2).Text)
    End Sub

    <Fact>
    Public Sub ThumbnailsGiveOneJpegBesideEachScanOfTheFolder()
        Dim f = MainForm()
        ' No scan is loaded. With one loaded, the handler only gives a message (see the next
        ' test). Picking a.txt makes a .jpg for both scans in the folder, while the non-scan
        ' readme.txt gets none.
        f.Sets = Nothing
        Dim a = WriteScan(folder, "a.txt", 2000, 1500)
        WriteScan(folder, "b.txt", 1000, 2500)
        File.WriteAllText(Path.Combine(folder, "readme.txt"), "not a scan")
        Dim shown = Thumbnails(f, a)
        Assert.Single(shown)
        Assert.Equal({"a.jpg", "b.jpg"}, Directory.GetFiles(folder, "*.jpg").Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x))
        Using img = Drawing.Image.FromFile(Path.Combine(folder, "a.jpg"))
            Assert.Equal(1000, img.Width)
        End Using
        ' The tall room fills the height: lines lie near both the top and the bottom margin.
        Using img As New Drawing.Bitmap(Path.Combine(folder, "b.jpg"))
            ' inked checks 15 rows from y0 for any pixel darker than brightness 0.6. Rows 0–14 and
            ' 985–999 are the top and bottom bands of the thumbnail.
            Dim inked = Function(y0 As Integer) Enumerable.Range(y0, 15).Any(Function(y) Enumerable.Range(0, 1000).Any(Function(x) img.GetPixel(x, y).GetBrightness() < 0.6))
            Assert.True(inked(0), "top")
            Assert.True(inked(985), "bottom")
        End Using
        ' Making thumbnails leaves no scan loaded and the list empty; Dispose reloads the example
        ' afterwards.
        Assert.Null(f.Sets)
        Assert.Equal(0, f.ListView1.Items.Count)
    End Sub

    <Fact>
    Public Sub ThumbnailsWithAScanLoadedGiveTheMessageAndKeepTheScan()
        Dim f = LoadedRoom()
        Dim shown = AnswerDialogs(Sub() CallPrivate(f, "GenerateThmubnailImagesInAFolderToolStripMenuItem_Click", f.GenerateThmubnailImagesInAFolderToolStripMenuItem, EventArgs.Empty))
        Assert.Single(shown)
        Assert.NotNull(f.Sets)
        Assert.Equal(2, f.Sets.GetUpperBound(0))
    End Sub

    <Fact>
    Public Sub ASmallerTraceDistanceGivesMoreTracedLines()
        Dim f = MainForm()
        Dim old = f.TraceLinesMaxDistNUP.Value
        OpenScan(f, WriteScan(folder, "noisy.txt", 2000, 1500, 4))
        Try
            ' The traced lines are rebuilt from this control, so LinesC is read right after each
            ' change.
            f.TraceLinesMaxDistNUP.Value = 15
            Dim wide = f.Sets(1).LinesC.Length
            ' A tolerance of 1 mm against noise of up to ±4 mm must split the walls into more
            ' lines than 15 mm does.
            f.TraceLinesMaxDistNUP.Value = 1
            Application.DoEvents()
            Assert.Equal(1.0F, f.TraceMaxDist)
            Assert.True(f.Sets(1).LinesC.Length > wide, wide & " -> " & f.Sets(1).LinesC.Length)
        Finally
            f.TraceLinesMaxDistNUP.Value = old
        End Try
    End Sub

    <Fact>
    Public Sub TheLongShotFilterWithALowLimitLeavesFewerPoints()
        Dim f = LoadedRoom()
        Dim old = f.LongShotLimit.Value
        Dim before = f.Sets(1).pc.Length + f.Sets(2).pc.Length
        Try
            f.LongShotLimit.Value = 2500
            f.CBOX_LongShot.Checked = True
            Application.DoEvents()
            Dim after = f.Sets(1).pc.Length + f.Sets(2).pc.Length
            ' There must be fewer points, but more than 10, so the filter did not simply empty the
            ' sets. Every remaining reading in Sets(1) lies within 2500.
            Assert.True(after < before AndAlso after > 10, before & " -> " & after)
            Assert.True(f.Sets(1).pc.All(Function(p) p.dist <= 2500))
        Finally
            f.CBOX_LongShot.Checked = False
            f.LongShotLimit.Value = old
        End Try
    End Sub

    <Fact>
    Public Sub ReadingsAfterANewScanLineFoldOntoTheirOwnFirstReading()
        Dim room = File.ReadAllLines(WriteScan(folder, "one.txt", 2000, 1500))
        ' The same readings again as a second scan that starts a turn and a quarter later.
        Dim later = room.Skip(1).Select(Function(l) CStr(CLng(l.Split(","c)(0)) + 40000) & l.Substring(l.IndexOf(","c)))
        Dim name = Path.Combine(folder, "two.txt")
        File.WriteAllLines(name, room.Concat({"NEW SCAN=0,0,0"}).Concat(later))
        Dim f = MainForm()
        OpenScan(f, name)

        ' Set 1 still holds 200 readings, starting at Pos 2500 and in ascending Pos order.
        Dim r = f.Sets(1).R
        Assert.Equal(200, r.Length)
        Assert.Equal(2500, r(0).Pos)
        Assert.Equal(r.OrderBy(Function(x) x.Pos).Select(Function(x) x.Pos), r.Select(Function(x) x.Pos))
    End Sub

    <Fact>
    Public Sub EachLengthOfEachScanIsThatOfOneOfItsOwnLines()
        Dim big = File.ReadAllLines(WriteScan(folder, "noisy.txt", 2000, 1500, 4))
        Dim small = File.ReadAllLines(WriteScan(folder, "small.txt", 900, 700, 4)).Skip(1)
        Dim name = Path.Combine(folder, "both.txt")
        ' The small room is placed 6000 along x by its NEW SCAN line, so the file loads as two
        ' sets.
        File.WriteAllLines(name, big.Concat({"NEW SCAN=6000,0,0"}).Concat(small))
        Dim f = MainForm()
        OpenScan(f, name)
        For i = 1 To 2
            ' Both the R and the C results are checked. Each dimension distance must be within 0.5
            ' of the length of some traced line of the same set.
            For Each pass In {(f.Sets(i).LinesR, f.Sets(i).DimR), (f.Sets(i).LinesC, f.Sets(i).DimC)}
                Dim lengths = pass.Item1.Select(Function(l) f.Distance(l.x1, l.y1, l.x2, l.y2)).ToList()
                Assert.NotEmpty(pass.Item2)
                Assert.All(pass.Item2, Sub(d) Assert.Contains(lengths, Function(len) Math.Abs(len - d.distance) < 0.5))
            Next
        Next
    End Sub

    <Fact>
    Public Sub BuildDataLocalPlacesThePointsOfTheSetsItIsGiven()
        Dim f = LoadedRoom()
        ' The clone is moved 1000 along x and rebuilt on its own. Its maximum X grows by 1000
        ' (compared to one decimal place), while the window's own Sets stay unchanged.
        Dim copy = f.Sets.Select(Function(x) x.Clone()).ToArray()
        Dim globalMax = f.Sets(1).pc.Max(Function(p) p.X)
        copy(1).mvx += 1000
        f.BuildDataLocal(copy)
        Assert.Equal(globalMax + 1000, copy(1).pc.Max(Function(p) p.X), 1)
        Assert.Equal(globalMax, f.Sets(1).pc.Max(Function(p) p.X), 1)
    End Sub

    ''' <summary>
    ''' n points from (x, y), 20 apart at the given heading in degrees.
    ''' </summary>
    Private Shared Function Run(x As Single, y As Single, degrees As Double, n As Integer) As _ralleRio.Form1.MyPoint()
        ' Point i lies 20*i from (x, y), so the run starts one step past the origin: Run(0, 0, 0,
        ' 2) gives (20, 0) and (40, 0).
        Return Enumerable.Range(1, n).Select(Function(i) New _ralleRio.Form1.MyPoint With {
            .X = CSng(x + 20 * i * Math.Cos(degrees * Math.PI / 180)), .Y = CSng(y + 20 * i * Math.Sin(degrees * Math.PI / 180))}).ToArray()
    End Function

    <Fact>
    Public Sub TracingPointsGivesOneLineOverASlightBendAndThePointsWhenNoLineFits()
        Dim f = LoadedRoom()
        Dim first = Run(0, 0, 29, 40)
        ' The second run starts at the last point of the first and turns by only 2° (29° to 31°).
        ' Tracing must still give a single line.
        Dim bent = first.Concat(Run(first(39).X, first(39).Y, 31, 40)).ToArray()
        Dim traced = f.TraceLinesLSPoints(New _ralleRio.Form1.SetsOfData, bent)
        Assert.Single(traced.LinesC)

        Dim two = Run(5000, 5000, 0, 2)
        traced = f.TraceLinesLSPoints(New _ralleRio.Form1.SetsOfData, two)
        ' Two points give no line, so trpc must return the points themselves, with X values 5020
        ' and 5040.
        Assert.Equal(two.Select(Function(p) p.X), traced.trpc.Select(Function(p) p.X))
    End Sub

    <Fact>
    Public Sub TurningAListWithNoPointsToItsCornerLeavesItEmpty()
        Dim f = LoadedRoom()
        Dim none As _ralleRio.Form1.MyPoint() = Nothing
        ' A Nothing list must not throw, and it stays Nothing.
        f.TransposePointsToCornerStart(none)
        Assert.Null(none)
    End Sub

    <Fact>
    Public Sub TheLeastSquaresLineIsTheFitOfAllPointsNotTheirEnds()
        Dim f = MainForm()
        ' The points are (0,0), (10,0.6), (20,0.6), (30,0.6), (40,0). The mean y is 1.8/5 = 0.36.
        ' The deviations from mean x are -20, -10, 0, 10, 20, and the cross sum is 7.2 - 2.4 + 0 +
        ' 2.4 - 7.2 = 0, so the slope is 0. The fitted line runs at y 0.36 from x 0 to 40, not at
        ' the ends' y of 0.
        Dim q = {0, 0.6, 0.6, 0.6, 0}.Select(Function(y, i) New _ralleRio.Form1.MyPoint With {.X = 10 * i, .Y = CSng(y)}).ToArray()
        Dim l = f.GetLineOfLeastSquares(q)
        Assert.Equal(0.0, l.a, 3)
        Assert.Equal(0.36, l.b, 3)
        Assert.Equal(0.36, l.y1, 3)
        Assert.Equal(40.0, l.x2, 3)
    End Sub

    <Fact>
    Public Sub ChangingCal0BeforeAScanIsLoadedDoesNotFail()
        Dim f = MainForm()
        f.Sets = Nothing
        Dim old = f.NumericCAL0.Value
        Try
            ' Sets is Nothing here, so the test passes only if the CAL0 change handler does not
            ' throw without a scan loaded.
            f.NumericCAL0.Value = old + 1
        Finally
            f.NumericCAL0.Value = old
        End Try
    End Sub

End Class
