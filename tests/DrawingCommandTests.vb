Imports _ralleRio

''' <summary>
''' Commands on the drawing, driven as the user drives them: the menu or key handler sets the stage,
''' the pointer is put on a real point (Cursor.Position, read by PictureBox1_MouseMove) and the
''' press and release go to PictureBox1_MouseDown and PictureBox1_Mouseup.
''' </summary>
<Collection("Form1")>
Public Class DrawingCommandTests
    Implements IDisposable

    ' The pointer stays on this pixel of the drawing; the view is panned (ax, ay) at zoom 1 so that
    ' the point wanted lies under it, as a user pans to a spot.
    Private Const Cx As Integer = 200
    Private Const Cy As Integer = 150

    ' The pointer leaves the window after each test, so no later test gets moves or enters from it.
    Public Sub Dispose() Implements IDisposable.Dispose
        Cursor.Position = New Drawing.Point(0, 0)
        ' DoEvents lets the window handle the pointer leaving it before the next test begins.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Loads the example room and clears any command stage with HandleEscapeFromAnywhere, so each
    ''' test starts its command from the beginning.
    ''' </summary>
    Private Shared Function Room() As Form1
        Dim f = LoadedRoom()
        f.HandleEscapeFromAnywhere()
        Return f
    End Function

    ''' <summary>
    ''' Zooms to 1 and pans so that drawing point (x, y) falls under pixel (Cx, Cy). It then puts
    ''' the real cursor there and runs the move handler, which reads Cursor.Position.
    ''' </summary>
    Private Shared Sub PointAt(f As Form1, x As Single, y As Single)
        f.zoomfactor = 1
        ' Drawing x grows leftwards, hence width minus Cx minus x. With a width of 800 and the
        ' point (1000, 500), ax = 800 - 200 - 1000 = -400 and ay = 150 - 500 = -350.
        f.ax = CInt(Math.Round(f.PictureBox1.Width - Cx - x))
        f.ay = CInt(Math.Round(Cy - y))
        Cursor.Position = f.PictureBox1.PointToScreen(New Drawing.Point(Cx, Cy))
        CallPrivate(f, "PictureBox1_MouseMove", f.PictureBox1, New MouseEventArgs(MouseButtons.None, 0, Cx, Cy, 0))
    End Sub

    Private Shared Sub ClickAt(f As Form1, x As Single, y As Single, Optional button As MouseButtons = MouseButtons.Left)
        PointAt(f, x, y)
        Dim e As New MouseEventArgs(button, 1, Cx, Cy, 0)
        CallPrivate(f, "PictureBox1_MouseDown", f.PictureBox1, e)
        CallPrivate(f, "PictureBox1_Mouseup", f.PictureBox1, e)
    End Sub

    Private Shared Sub ClickAt(f As Form1, p As Form1.MyPoint)
        ClickAt(f, p.X, p.Y)
    End Sub

    ''' <summary>Selects scans in the list as a click on the list does.</summary>
    Private Shared Sub SelectScans(f As Form1, ParamArray scans() As Integer)
        For Each s In scans
            ' List items count from 0 and scans from 1, so scan s is item s - 1.
            f.ListView1.Items(s - 1).Selected = True
        Next
        ' Changing Selected raises no mouse event, so the list's MouseUp handler is run as a real
        ' click would run it.
        CallPrivate(f, "ListView1_MouseUp", f.ListView1, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    ''' <summary>
    ''' The room's first scan with a copy placed at 500,300 and turned 10 degrees (Sets(1)).
    ''' </summary>
    Private Shared Function RoomScanAndMovedCopy() As Form1
        ' The string gives the copy's offset and turn; later tests read 500 back from mvx and find
        ' a 10 degree difference between the two th values.
        Return RoomScanAndCopy("500,300,10")
    End Function

    Private Shared Sub Wait(ms As Integer)
        ' Messages are pumped during the wait so timers and deferred windows on this thread can
        ' run; a bare Sleep would hold them back.
        Dim sw = Stopwatch.StartNew()
        Do While sw.ElapsedMilliseconds < ms
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Function PointCount(f As Form1) As Integer
        Return Enumerable.Range(1, f.Sets.GetUpperBound(0)).Sum(Function(i) f.Sets(i).pc.Length)
    End Function

    Private Shared Function Degrees(dy As Double, dx As Double) As Double
        ' Returns -180 to 180 degrees: dy = 1, dx = 1 gives 45, and dy = 1, dx = -1 gives 135.
        Return Math.Atan2(dy, dx) * 180 / Math.PI
    End Function

    <Fact>
    Public Sub MiddleClickOpensThePopupAtThePointerAndADoubleClickFitsAllInstead()
        Dim f = Room()
        Dim popups = Function() Application.OpenForms.OfType(Of PopUpMenu).Where(Function(p) p.Visible).ToList()
        Dim middle As New MouseEventArgs(MouseButtons.Middle, 1, Cx, Cy, 0)
        Try
            PointAt(f, 1000, 500)
            CallPrivate(f, "PictureBox1_MouseDown", f.PictureBox1, middle)
            CallPrivate(f, "PictureBox1_Mouseup", f.PictureBox1, middle)
            ' No popup is visible right after a single middle click; one appears only after the
            ' wait.
            Assert.Empty(popups())
            Wait(500)
            ' After half a second exactly one visible popup exists, owned by the form and placed
            ' at the pointer's screen point.
            Dim popup = popups().Single()
            Assert.Same(f, popup.Owner)
            Assert.Equal(f.PictureBox1.PointToScreen(New Drawing.Point(Cx, Cy)), popup.Location)
            popup.Close()

            ' The pause keeps the next presses from being counted with the earlier click.
            Wait(300)
            PointAt(f, 1000, 500)
            ' Two press-release pairs in quick succession make a double click, which fits the
            ' whole drawing and opens no popup.
            For i = 1 To 2
                CallPrivate(f, "PictureBox1_MouseDown", f.PictureBox1, middle)
                CallPrivate(f, "PictureBox1_Mouseup", f.PictureBox1, middle)
            Next
            Wait(500)
            Assert.Empty(popups())
            Assert.True(f.zoomfactor < 1) ' ZoomAll: the room (4 m) fits in the drawing again
        Finally
            popups().ForEach(Sub(p) p.Close())
        End Try
    End Sub

    <Fact>
    Public Sub MovePicksSourceAndDestinationAndShiftsTheSelectedScanByTheirVector()
        Dim f = Room()
        SelectScans(f, 1)
        Dim src = f.Sets(1).pc(50)
        Dim dst = f.Sets(2).pc(200)
        Dim mv1 = New Single() {f.Sets(1).mvx, f.Sets(1).mvy}
        Dim mv2 = New Single() {f.Sets(2).mvx, f.Sets(2).mvy}

        ' The menu starts Move. The first click takes the source point and sets stage Move_2; the
        ' second takes the destination.
        f.MoveToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        ClickAt(f, src)
        Assert.Equal(Form1.Move_2, CInt(f.ActionStage))
        ClickAt(f, dst)

        ' Only the selected scan moves, by destination minus source: source (100, 200) and
        ' destination (400, 250) add 300 to mvx and 50 to mvy.
        Assert.Equal(mv1(0) + dst.X - src.X, f.Sets(1).mvx, 0.01)
        Assert.Equal(mv1(1) + dst.Y - src.Y, f.Sets(1).mvy, 0.01)
        Assert.Equal(mv2(0), f.Sets(2).mvx)
        Assert.Equal(mv2(1), f.Sets(2).mvy)
        Assert.Equal(Form1.Selected_Set, CInt(f.ActionStage))
    End Sub

    <Fact>
    Public Sub RotateByBaseStartAndEndPointsTurnsTheSelectedScanByTheAngleBetween()
        Dim f = Room()
        SelectScans(f, 1)
        Dim bas = f.Sets(2).pc(100)
        Dim from = f.Sets(1).pc(20)
        Dim [to] = f.Sets(1).pc(300)
        Dim th0 = f.Sets(1).th
        ' The turn is the angle of the end point about the base minus that of the start point.
        ' Base (0, 0), start (1000, 0) at 0 degrees and end (0, 1000) at 90 degrees give 90.
        Dim expected = Degrees([to].Y - bas.Y, [to].X - bas.X) - Degrees(from.Y - bas.Y, from.X - bas.X)

        f.RotateToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        ' Three clicks give base, start and end. The coordinates were read before any turn, so
        ' each click lands on the points as first drawn.
        ClickAt(f, bas)
        ClickAt(f, from)
        ClickAt(f, [to])

        Assert.Equal(expected, f.Sets(1).th - th0, 0.01)
        Assert.Equal(0.0, f.Sets(2).th, 0.0)
        Assert.Equal(Form1.Selected_Set, CInt(f.ActionStage))
    End Sub

    <Fact>
    Public Sub CtrlArrowKeysMoveTheSelectedScanInMoveAndTurnItAfterTheRotateBasePoint()
        Dim f = Room()
        SelectScans(f, 1)
        Dim mvx = f.Sets(1).mvx
        f.MoveToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        ' The pointer entering the drawing focuses it (PictureBox1_MouseEnter).
        f.PictureBox1.Focus()
        ' Each ctrl+Left adds 1 to mvx, so three presses add 3.
        PressKeys(f, "ctrl+Left ctrl+Left ctrl+Left")
        Assert.Equal(mvx + 3, f.Sets(1).mvx, 0.01)

        Dim th = f.Sets(1).th
        f.RotateToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        ' After the base point is picked, each ctrl+Right adds 0.3 degrees to th, so two presses
        ' add 0.6.
        ClickAt(f, f.Sets(2).pc(100))
        PressKeys(f, "ctrl+Right ctrl+Right")
        Assert.Equal(th + 0.6, f.Sets(1).th, 0.01)
    End Sub

    <Fact>
    Public Sub AlignOfACopyOntoItsScanBringsItsOffsetBack()
        Dim f = RoomScanAndMovedCopy()
        Assert.Equal(500.0, f.Sets(1).mvx, 0.0)
        SelectScans(f, 1)

        f.AlignToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        ' Two pairs of clicks, each a point on the copy then the same point on the scan, fix both
        ' offset and turn. The copy therefore returns to 0, 0 with no turn.
        ClickAt(f, f.Sets(1).pc(50))
        ClickAt(f, f.Sets(2).pc(50))
        ClickAt(f, f.Sets(1).pc(250))
        ClickAt(f, f.Sets(2).pc(250))

        Assert.Equal(0.0, f.Sets(1).mvx, 0.05)
        Assert.Equal(0.0, f.Sets(1).mvy, 0.05)
        ' IEEERemainder by 360 maps a full turn such as 359.995 to -0.005, so any whole number of
        ' turns counts as none.
        Assert.Equal(0.0, Math.IEEERemainder(f.Sets(1).th, 360), 0.01)
        Assert.Equal(Form1.Selected_Set, CInt(f.ActionStage))
    End Sub

    <Fact>
    Public Sub TypedPerpendicularDistanceMovesAcrossTheLineEnterKeepsItEscapePutsBack()
        Dim f = Room()
        SelectScans(f, 1)
        f.MovePerpToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Assert.Equal(Form1.MovePerpendicular, CInt(f.ActionStage))
        ClickAt(f, 1000, -1000) ' on the bottom wall: the move over it picks it, the click takes it
        Assert.Equal(Form1.MovePerpendicular_LineSelected, CInt(f.ActionStage))
        Assert.True(f.NumericUpDown1.Visible)
        Dim l = f.SelectedLine
        Assert.True(Math.Abs(l.y2 - l.y1) < 1 AndAlso Math.Abs(l.x2 - l.x1) > 1000)
        Dim side = Math.Sign(l.x2 - l.x1) ' the normal (-uy, ux) of a horizontal line is (0, ±1)
        Dim x0 = f.Sets(1).mvx
        Dim y0 = f.Sets(1).mvy

        ' Setting the value moves the scan at once by that distance along the line's normal,
        ' leaving mvx unchanged for a horizontal line.
        f.NumericUpDown1.Value = 100
        Assert.Equal(x0, f.Sets(1).mvx, 0.05)
        Assert.Equal(y0 + 100 * side, f.Sets(1).mvy, 0.05)

        Dim enter As New KeyEventArgs(Keys.Enter)
        ' Enter keeps the move and resets the field to 0, so a new value counts from the kept
        ' position.
        CallPrivate(f, "NumericUpDown1_KeyDown", f.NumericUpDown1, enter)
        Assert.True(enter.SuppressKeyPress)
        Assert.Equal(0D, f.NumericUpDown1.Value)
        Assert.Equal(y0 + 100 * side, f.Sets(1).mvy, 0.05)

        f.NumericUpDown1.Value = 50
        ' After Enter the 100 is kept, so 50 more gives 150 in all.
        Assert.Equal(y0 + 150 * side, f.Sets(1).mvy, 0.05)
        Dim escape As New KeyEventArgs(Keys.Escape)
        ' Escape undoes only the 50 typed since Enter, ends the command and hides the field.
        CallPrivate(f, "NumericUpDown1_KeyDown", f.NumericUpDown1, escape)
        Assert.True(escape.SuppressKeyPress)
        Assert.Equal(y0 + 100 * side, f.Sets(1).mvy, 0.05)
        Assert.Equal(Form1.Idle, CInt(f.ActionStage))
        Assert.False(f.NumericUpDown1.Visible)
    End Sub

    <Fact>
    Public Sub LineToXAxisMakesThePickedSlantedLineHorizontal()
        Dim f = RoomScanAndMovedCopy()
        ' The longest line of the first scan is looked up again after the turn, since the lines
        ' follow the scan.
        Dim longest = Function() f.Sets(1).LinesR.OrderByDescending(Function(x) f.Distance(x.x1, x.y1, x.x2, x.y2)).First()
        Dim l = longest()
        Dim slant = Degrees(l.y2 - l.y1, l.x2 - l.x1)
        ' The slant must lie at least 5 degrees from any multiple of 90; for example, 100 degrees
        ' leaves a remainder of 10.
        Assert.True(Math.Abs(Math.IEEERemainder(slant, 90)) > 5)

        CallPrivate(f, "LineXaxis_Click", f.LineXaxis, EventArgs.Empty)
        ClickAt(f, (l.x1 + l.x2) / 2, (l.y1 + l.y2) / 2)

        l = longest()
        ' Remainder by 180 accepts the line pointing either way along the x axis.
        Assert.Equal(0.0, Math.IEEERemainder(Degrees(l.y2 - l.y1, l.x2 - l.x1), 180), 0.05)
        ' Both scans turn by the same angle, so their 10 degree difference stays.
        Assert.Equal(f.Sets(1).th - 10, f.Sets(2).th, 0.01) ' all scans turned together
        Assert.Equal(Form1.Idle, CInt(f.ActionStage))
    End Sub

    <Fact>
    Public Sub SpaceInLineToYAxisTurnsTheSelectedScansMinus90()
        Dim f = Room()
        SelectScans(f, 1)
        CallPrivate(f, "BTN_LineToYaxis_Click", f.BTN_LineToYaxis, EventArgs.Empty)
        Assert.Equal(Form1.LineToYAxis, CInt(f.ActionStage))
        f.PictureBox1.Focus()

        ' Space turns the selected scans by -90 degrees with no line picked, while the unselected
        ' second scan keeps 0.
        CallPrivate(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.Space))

        Assert.Equal(-90.0, f.Sets(1).th, 0.001)
        Assert.Equal(0.0, f.Sets(2).th, 0.0)
        Assert.Equal(Form1.Idle, CInt(f.ActionStage))
    End Sub

    <Fact>
    Public Sub RightClickNearAPointSelectsItAndDeleteRemovesItAfterConfirmation()
        Dim f = Room()
        Dim p = f.Sets(2).pr(120)
        Dim before = f.Sets(2).pr.Length

        ' A right click selects the nearest point, here raw point 120 of the second scan.
        ClickAt(f, p.X, p.Y, MouseButtons.Right)
        Assert.True(f.Sets(2).pr(120).selected)
        Assert.DoesNotContain(f.Sets(2).pc, Function(q) q.selected) ' no corrected point is nearer
        f.PictureBox1.Focus()
        ' AnswerDialogs answers Yes to each dialog and returns what they showed; one confirmation
        ' is expected.
        Dim shown = AnswerDialogs(Sub() CallPrivate(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.Delete)), DialogResult.Yes)

        Assert.Single(shown)
        Assert.Equal(before - 1, f.Sets(2).pr.Length)
        Assert.DoesNotContain(f.Sets(2).pr, Function(q) f.Distance(q, p) < 0.5)
    End Sub

    <Fact>
    Public Sub HoveringWithOnlyRawShownGivesTheRawPointsPropertiesAndRedrawsIntoANewImage()
        ' The room read with a roll of 10 degrees, so raw and corrected points differ.
        Dim name = Path.Combine(Path.GetTempPath(), "roll" & Guid.NewGuid().ToString("N") & ".txt")
        ' The first line and lines starting with N are kept. On every other line ",0.0,D" becomes
        ' ",10.0,D", giving the roll of 10 degrees.
        File.WriteAllLines(name, File.ReadAllLines(ExampleRoom).Select(Function(l, i) If(i = 0 OrElse l.StartsWith("N"), l, l.Replace(",0.0,D", ",10.0,D"))))
        Dim f = MainForm()
        OpenScan(f, name)
        File.Delete(name)
        f.HandleEscapeFromAnywhere()
        Try
            ' With CheckBox2 off, the hover reports the raw point's number and coordinates.
            f.CheckBox2.Checked = False
            Dim old = f.PictureBox1.Image
            Dim p = f.Sets(2).pr(100)
            ' The raw and corrected points lie more than 10 apart, so the properties can match
            ' only one of them.
            Assert.True(f.Distance(p, f.Sets(2).pc(100)) > 10)
            PointAt(f, p.X, p.Y)
            f.DrawPicture(Nothing, 0, 0)

            Assert.Contains("No=100" & vbCrLf & "X=" & p.X & vbCrLf & "Y=" & p.Y & vbCrLf, f.TextBoxProperties.Text)
            ' Reading Width of a disposed Bitmap throws ArgumentException, which shows that the
            ' redraw replaced and disposed the old image.
            Assert.Throws(Of ArgumentException)(Function() old.Width)
        Finally
            f.CheckBox2.Checked = True
            LoadedRoom()
        End Try
    End Sub

    <Fact>
    Public Sub DeletingEveryPointIsRefusedAndDeletingAllOfOneScanDropsIt()
        Dim f = Room()
        Dim selectAll = Sub(scans As Integer())
                            For Each i In scans
                                For j = 0 To f.Sets(i).pr.GetUpperBound(0)
                                    f.Sets(i).pr(j).selected = True
                                    f.Sets(i).pc(j).selected = True
                                Next
                            Next
                        End Sub
        Dim before = PointCount(f)
        f.PictureBox1.Focus()

        selectAll({1, 2})
        Dim shown = AnswerDialogs(Sub() CallPrivate(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.Delete)), DialogResult.Yes)
        ' Two dialogs appear: the confirmation, then the refusal, because no points would remain.
        ' The point count stays the same.
        Assert.Equal(2, shown.Count)
        Assert.Contains(_ralleRio.My.Resources.YouNeedToLeaveAtLeast2PointsActionCancelledDeselectSomePointsShiftKeyRightMouseButtonAndTryDeletingAgain, shown(1))
        Assert.Equal(before, PointCount(f))

        f.HandleEscapeFromAnywhere()
        Dim kept = f.Sets(2).name
        selectAll({1})
        ' Deleting every point of scan 1 drops that scan, so the former Sets(2) becomes Sets(1)
        ' and the list shows only its name.
        AnswerDialogs(Sub() CallPrivate(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.Delete)), DialogResult.Yes)
        Assert.Equal(1, f.Sets.GetUpperBound(0))
        Assert.Equal(kept, f.Sets(1).name)
        Assert.Equal({kept}, f.ListView1.Items.Cast(Of ListViewItem).Select(Function(it) it.Text).ToArray())
    End Sub

    <Fact>
    Public Sub CropVisibleAtHalfTheRoomDeletesThePointsOutsideAndUndoBringsThemBack()
        Dim f = Room()
        Dim before = PointCount(f)
        ' Zoomed to fit, then panned so the right edge of the drawing (x grows leftwards on screen)
        ' is at x = 1000, the middle of the room (-1000 to 3000).
        f.ZoomAll()
        ' With ax = 1 - 1000 * zoomfactor, the drawing's right edge falls at x = 1000; the redraw
        ' applies the pan before cropping.
        f.ax = CInt(1 - 1000 * f.zoomfactor)
        f.DrawPicture(Nothing, 0, 0)
        Dim shown = AnswerDialogs(Sub() f.CropVisibleToolStripMenuItem_Click(Nothing, EventArgs.Empty))

        Assert.Single(shown)
        Dim after = PointCount(f)
        Assert.InRange(after, 1, before - 1)
        For i = 1 To 2
            ' The 10 unit margin allows for points lying on the edge.
            Assert.All(f.Sets(i).pc, Sub(p) Assert.True(p.X > 1000 - 10, "kept a point at x = " & p.X))
        Next

        AnswerDialogs(Sub() f.UndoToolStripMenuItem_Click(Nothing, EventArgs.Empty))
        Assert.Equal(before, PointCount(f))
    End Sub

    <Fact>
    Public Sub DeleteNoteRemovesOnlyTheNoteNearestTheClick()
        Dim f = Room()
        Try
            Dim door = f.Sets(1).notes.Single()
            ' A copy of the door named Window is placed at (0, -500), and the click at (300, -200)
            ' must delete the window alone.
            Dim window = door.Clone
            window.t = "Window"
            window.px = 0
            window.py = -500
            f.Sets(1).notes = {door, window}

            f.DeleteNoteToolStripMenuItem_Click(Nothing, EventArgs.Empty)
            ClickAt(f, 300, -200)

            Assert.Equal({"Door"}, f.Sets(1).notes.Select(Function(n) n.t).ToArray())
        Finally
            f.CheckBox8.Checked = False
        End Try
    End Sub

    <Fact>
    Public Sub AlignedDimensionFromThePopupShowsTheDistanceInTheUnitAndFollowsAChangeOfUnit()
        Dim f = Room()
        Try
            f.changeUnits("cm")
            Dim a = f.Sets(2).pc(30)
            Dim b = f.Sets(2).pc(250)
            Dim d = f.Distance(a, b)
            Using popup As New PopUpMenu
                ' The popup's button starts the aligned dimension, and Using disposes the popup
                ' after the click.
                CallPrivate(popup, "Button16_Click", popup.Button16, EventArgs.Empty)
            End Using
            Assert.Equal(Form1.DimensionAddAli, CInt(f.ActionStage))

            ClickAt(f, a)
            ClickAt(f, b)

            Dim dimension = f.ManualDimensions.Single()
            Assert.Equal(d, dimension.distance, 0.01)
            ' The distance stays in drawing units while the text follows the unit. In cm, d =
            ' 1234.56 gives 123.5; after the change to mm it gives 1235.
            Assert.Equal(Math.Round(d / 10, 1).ToString(Globalization.CultureInfo.InvariantCulture), dimension.text)
            f.changeUnits("mm")
            Assert.Equal(Math.Round(d).ToString(Globalization.CultureInfo.InvariantCulture), f.ManualDimensions(0).text)
        Finally
            ' The unit goes back to mm so later tests read millimetres.
            f.changeUnits("mm")
        End Try
    End Sub

End Class
