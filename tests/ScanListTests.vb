Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' Selecting scans on the drawing and in the sets list, the two menus, rename, colours,
''' hide/show, delete, merge and analyze. ListView item i stands for Sets(i + 1).
''' </summary>
<Collection("Form1")>
Public Class ScanListTests

    ''' <summary>
    ''' Tests start from a loaded room with no scan selected. Later checks depend on that: the
    ''' drawing menu is cancelled and nselsets is -1 once the only selected scan is deleted.
    ''' </summary>
    Private Shared Function RoomWithNothingSelected() As _ralleRio.Form1
        Dim f = LoadedRoom()
        f.HandleEscapeFromAnywhere()
        Return f
    End Function

    ''' <summary>
    ''' The field is looked up on the runtime type only. If no field of that name is declared or
    ''' inherited there, GetField returns Nothing and SetValue throws a NullReferenceException.
    ''' </summary>
    Private Shared Sub SetPrivate(target As Object, name As String, value As Object)
        target.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).SetValue(target, value)
    End Sub

    ''' <summary>
    ''' Samples every second pixel in both directions and counts those whose ARGB differs from
    ''' opaque white. A 100 by 100 bitmap gives 50 × 50 = 2500 samples. The count only serves to
    ''' compare the same picture before and after a redraw.
    ''' </summary>
    Private Shared Function InkedPixels(bm As Bitmap) As Integer
        Dim n As Integer = 0
        For x = 0 To bm.Width - 1 Step 2
            For y = 0 To bm.Height - 1 Step 2
                If bm.GetPixel(x, y).ToArgb <> Color.White.ToArgb Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>
    ''' Presses and releases a mouse button on an item of the sets list, as the user does. A left
    ''' press makes the item the only selected one, as the control itself does.
    ''' </summary>
    Private Shared Sub ClickListItem(f As _ralleRio.Form1, index As Integer, button As MouseButtons)
        ' The press lands at the centre of the item's bounds. For bounds X=0, Y=20, W=80, H=17
        ' that is (40, 28), since 17 \ 2 = 8.
        Dim r = f.ListView1.Items(index).Bounds
        Dim e As New MouseEventArgs(button, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        ' The handlers are called directly, so the control's own selection change is reproduced
        ' here. A right press leaves the selection to the handler, which the right-click test
        ' shows replacing it.
        If button = MouseButtons.Left Then
            f.ListView1.SelectedItems.Clear()
            f.ListView1.Items(index).Selected = True
        End If
        ' Down is sent before up, as a real click delivers them. Both use the same point.
        CallPrivate(f, "ListView1_MouseDown", f.ListView1, e)
        CallPrivate(f, "ListView1_MouseUp", f.ListView1, e)
    End Sub

    ''' <summary>
    ''' Runs action while a timer gives the first RenameForm it opens the name newName and OK.
    ''' </summary>
    Private Shared Sub AnswerRename(action As Action, newName As String)
        ' The callback sees every form the action opens and ignores anything that is not a
        ' RenameForm. Setting DialogResult to OK ends the modal rename dialog with the new name in
        ' its text box.
        WhileAnswering(action, Sub(frm)
                                   Dim rename = TryCast(frm, _ralleRio.RenameForm)
                                   If rename Is Nothing Then Exit Sub
                                   rename.TextBox1.Text = newName
                                   rename.DialogResult = DialogResult.OK
                               End Sub)
    End Sub

    <Fact>
    Public Sub UncheckingAScanInTheListHidesItFromTheDrawing()
        Dim f = RoomWithNothingSelected()
        Dim before = InkedPixels(CType(f.PictureBox1.Image, Bitmap))
        ' Item 1 is Sets(2). The MouseUp handler copies the check state to visible and redraws, so
        ' fewer pixels are inked afterwards.
        f.ListView1.Items(1).Checked = False
        CallPrivate(f, "ListView1_MouseUp", f.ListView1, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Assert.False(f.Sets(2).visible)
        Assert.True(f.Sets(1).visible)
        Assert.True(InkedPixels(CType(f.PictureBox1.Image, Bitmap)) < before)
    End Sub

    <Fact>
    Public Sub ARightClickInTheListSelectsThatScanAloneAndOpensTheListMenu()
        Dim f = RoomWithNothingSelected()
        ' The Finally presses Escape so the list menu opened by the right click does not stay open
        ' after the test.
        Try
            ClickListItem(f, 0, MouseButtons.Left)
            ' nselsets is the index of the last entry in SelectedSet, so 0 means one selection.
            ' SelectedSet holds set numbers, which start at 1.
            Assert.Equal(0, f.nselsets)
            Assert.Equal(1, f.SelectedSet(0))
            Assert.Equal(_ralleRio.Form1.Selected_Set, CInt(f.ActionStage))
            Assert.Contains("Scan 1", f.Label6.Text)

            ' A right press on item 1 replaces the earlier selection of Scan 1 with Scan 2 alone,
            ' both in SelectedSet and in the list.
            ClickListItem(f, 1, MouseButtons.Right)
            Assert.Equal(0, f.nselsets)
            Assert.Equal(2, f.SelectedSet(0))
            Assert.Equal(1, f.ListView1.SelectedItems.Count)
            Assert.True(f.ContextMenuStrip2.Visible)
        Finally
            PressKeys(f, "Escape")
        End Try
    End Sub

    <Fact>
    Public Sub ALeftClickOnTheDrawingPicksTheNearestScan()
        Dim f = RoomWithNothingSelected()
        ' Converts Scan 2's position (mvx, mvy) to picture coordinates with the current zoomfactor
        ' and ax/ay offsets, so the click falls on that scan.
        Dim p As New Point(_ralleRio.transformX(f.Sets(2).mvx, f.zoomfactor, f.ax), _ralleRio.transformY(f.Sets(2).mvy, f.zoomfactor, f.ay))
        ' The mouse position field is given the same point as the event arguments, so both report
        ' one location.
        SetPrivate(f, "LocalMousePosition", p)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)
        CallPrivate(f, "PictureBox1_MouseDown", f.PictureBox1, e)
        CallPrivate(f, "PictureBox1_Mouseup", f.PictureBox1, e)
        Assert.Equal(0, f.nselsets)
        Assert.Equal(2, f.SelectedSet(0))
        Assert.Equal(_ralleRio.Form1.Selected_Set, CInt(f.ActionStage))
        Assert.True(f.ListView1.Items(1).Selected)
        Assert.False(f.ListView1.Items(0).Selected)
        Assert.Contains("Scan 2", f.Label6.Text)
    End Sub

    <Fact>
    Public Sub TheDrawingMenuOpensOnlyWithAScanSelectedAndHighlightsIt()
        Dim f = RoomWithNothingSelected()
        Dim nothingSelected As New CancelEventArgs()
        ' With nothing selected, the Opening handler cancels the menu.
        CallPrivate(f, "ContextMenuStrip1_Opening", f.ContextMenuStrip1, nothingSelected)
        Assert.True(nothingSelected.Cancel)

        ' Sets one selection, Sets(2), directly through the fields. The handler then mirrors it
        ' onto list item 1.
        f.nselsets = 0
        f.SelectedSet(0) = 2
        Dim oneSelected As New CancelEventArgs()
        CallPrivate(f, "ContextMenuStrip1_Opening", f.ContextMenuStrip1, oneSelected)
        Assert.False(oneSelected.Cancel)
        Assert.True(f.ListView1.Items(1).Selected)
    End Sub

    <Fact>
    Public Sub DeleteFromTheDrawingMenuRemovesTheSelectedScanAndItsSelection()
        Dim f = RoomWithNothingSelected()
        ' Scan 1 is selected first. The delete confirmation is answered Yes.
        ClickListItem(f, 0, MouseButtons.Left)
        AnswerDialogs(Sub() f.DeleteToolStripMenuItem.PerformClick(), DialogResult.Yes)
        ' Sets is used from index 1, so an upper bound of 1 means one scan is left, and Scan 2 has
        ' moved down to index 1.
        Assert.Equal(1, f.Sets.GetUpperBound(0))
        Assert.Equal("Scan 2", f.Sets(1).name)
        Assert.Equal(1, f.ListView1.Items.Count)
        ' The scan that is left was never selected.
        Assert.Equal(-1, f.nselsets)
        Assert.Equal(0, f.ListView1.SelectedItems.Count)
    End Sub

    <Fact>
    Public Sub TheDeleteKeyRemovesTheSelectedScanAfterTheConfirmation()
        Dim f = RoomWithNothingSelected()
        ClickListItem(f, 0, MouseButtons.Left)
        ' The list is made the active control so the form's KeyDown handler acts on the Delete
        ' key. Exactly one dialog, the confirmation, is expected.
        f.ActiveControl = f.ListView1
        Dim shown = AnswerDialogs(Sub() CallPrivate(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.Delete)), DialogResult.Yes)
        Assert.Single(shown)
        Assert.Equal(1, f.Sets.GetUpperBound(0))
        Assert.Equal("Scan 2", f.Sets(1).name)
        Assert.Equal(1, f.ListView1.Items.Count)
        Assert.Equal(-1, f.nselsets)
    End Sub

    <Fact>
    Public Sub RenameFormRefusesANameAnotherScanHasAndAcceptsANewOne()
        ' The form is tested on its own. Label2 holds the current name and ExistingNames the names
        ' of the other scans.
        Using r As New _ralleRio.RenameForm
            r.Label2.Text = "Scan 1"
            r.ExistingNames = New List(Of String) From {"Scan 2"}
            r.TextBox1.Text = "Scan 2"
            ' A name another scan already has brings up one message and leaves DialogResult at
            ' None, so the dialog stays open.
            Dim shown = AnswerDialogs(Sub() CallPrivate(r, "ButtonOK_Click", r.ButtonOK, EventArgs.Empty))
            Assert.Single(shown)
            Assert.Equal(DialogResult.None, r.DialogResult)

            ' A name that appears in no list, padded with spaces, is accepted with no message and
            ' closes with OK.
            r.TextBox1.Text = " Kitchen "
            shown = AnswerDialogs(Sub() CallPrivate(r, "ButtonOK_Click", r.ButtonOK, EventArgs.Empty))
            Assert.Empty(shown)
            Assert.Equal(DialogResult.OK, r.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub RenameFromTheDrawingMenuRenamesTheScanTheFormNamed()
        Dim f = RoomWithNothingSelected()
        ' nselsets 1 means two selected scans, Sets(1) then Sets(2). Opening is run first, as it
        ' would be before a real menu click.
        f.nselsets = 1
        f.SelectedSet(0) = 1
        f.SelectedSet(1) = 2
        CallPrivate(f, "ContextMenuStrip1_Opening", f.ContextMenuStrip1, New CancelEventArgs())
        ' The form offers the last selected scan, Scan 2, and refuses only the other name.
        AnswerRename(Sub() f.RenameToolStripMenuItem1.PerformClick(), "Kitchen")
        ' The other selected scan keeps its name. Both the set and its list item carry the new
        ' one.
        Assert.Equal("Scan 1", f.Sets(1).name)
        Assert.Equal("Kitchen", f.Sets(2).name)
        Assert.Equal("Kitchen", f.ListView1.Items(1).Text)
    End Sub

    <Fact>
    Public Sub AssignColorsGivesThePaletteAndEscapeRestoresTheOldColours()
        Dim f = RoomWithNothingSelected()
        ' The old colours are kept as arrays. Assert.Equal compares them element by element after
        ' Escape.
        Dim oldPoints = {f.Sets(1).colorPoints, f.Sets(2).colorPoints}
        Dim oldLines = {f.Sets(1).colorLines, f.Sets(2).colorLines}
        Dim c As New _ralleRio.ScanColorForm
        Try
            ' The colour form is shown modeless with f as owner. DoEvents lets it finish loading
            ' before its button handler runs.
            c.Show(f)
            Application.DoEvents()
            CallPrivate(c, "btnAssignColors_Click", c.btnAssignColors, EventArgs.Empty)
            Assert.Equal(Color.Black.ToArgb, f.Sets(1).colorPoints)
            Assert.Equal(Color.Blue.ToArgb, f.Sets(2).colorPoints)
            ' Scan 2's line colour is blue when CheckBoxSame is checked and light blue otherwise.
            Assert.Equal(If(c.CheckBoxSame.Checked, Color.Blue, Color.LightBlue).ToArgb, f.Sets(2).colorLines)

            ' Escape puts both scans' point and line colours back and hides the form.
            CallPrivate(c, "ScanColorForm_KeyDown", c, New KeyEventArgs(Keys.Escape))
            Assert.Equal(oldPoints, {f.Sets(1).colorPoints, f.Sets(2).colorPoints})
            Assert.Equal(oldLines, {f.Sets(1).colorLines, f.Sets(2).colorLines})
            Assert.False(c.Visible)
        Finally
            ' Closes the form only if the Escape handling has not already disposed it.
            If Not c.IsDisposed Then c.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnalyzeGivesTheSecondScanAsManyProjectionsAsMidpointsAndReportsItsTurn()
        Dim f = RoomScanAndCopy("0,0,1.5")
        ' Analyze is expected to show exactly one message, which reports the turn.
        Dim shown = AnswerDialogs(Sub() CallPrivate(f, "BTN_Analyze_Click", f.BTN_Analyze, EventArgs.Empty))
        Assert.Single(shown)
        ' Captures the signed number after "<scan 2 name>: " and before the degree sign. The name
        ' is regex-escaped, and the number is parsed with the invariant culture so the dot is the
        ' decimal separator.
        Dim turn = System.Text.RegularExpressions.Regex.Match(shown(0), System.Text.RegularExpressions.Regex.Escape(f.Sets(2).name) & ": (-?[0-9.]+)°").Groups(1).Value
        ' Either sign is accepted, as long as the size of the turn lies between 1.3 and 1.7
        ' degrees.
        Assert.InRange(Math.Abs(Double.Parse(turn, Globalization.CultureInfo.InvariantCulture)), 1.3, 1.7)
        Assert.NotEmpty(f.Sets(2).pointsForStatsA)
        Assert.Equal(f.Sets(2).pointsForStatsA.Length, f.Sets(2).pointsForStatsB.Length)
        ' A clone keeps the same projection values as the scan it was made from. The first scan,
        ' the reference, gets none.
        Assert.Equal(f.Sets(2).pointsForStatsA, f.Sets(2).Clone().pointsForStatsA)
        Assert.Null(f.Sets(1).pointsForStatsA)
    End Sub

    <Fact>
    Public Sub TheMergeTurnIsTheMeanOfEachPairsTurnAlsoAcrossPlusOrMinusPi()
        Dim f = MainForm()
        ' Each line runs from the origin to a unit point at the given angle. inset marks the scan
        ' the line belongs to.
        Dim line = Function(degrees As Double, inset As Integer) New _ralleRio.Form1.MyLine With {
            .x2 = CSng(Math.Cos(degrees * Math.PI / 180)), .y2 = CSng(Math.Sin(degrees * Math.PI / 180)), .inset = inset}
        ' Scan 2's lines at 177 and 179 degrees lie 2 degrees short of scan 1's at 179 and -179.
        Dim lines = {line(179, 1), line(-179, 1), line(177, 2), line(179, 2)}
        ' The pair (0, 2) differs by 177 − 179 = −2 degrees, and the pair (1, 3) by 179 − (−179) =
        ' 358 degrees. Wrapped into ±180 the two pairs have the same size of turn, which is why
        ' the expected mean is 2 rather than the 180 an unwrapped average would give. The result
        ' is checked to three decimal places.
        Dim pairs As New List(Of _ralleRio.Form1.LinePair) From {
            New _ralleRio.Form1.LinePair With {.L1 = 0, .L2 = 2}, New _ralleRio.Form1.LinePair With {.L1 = 1, .L2 = 3}}
        Assert.Equal(2.0, CDbl(CallPrivate(f, "ComputeOptimalRotationAngle", lines, pairs, 2)), 3)
    End Sub

    <Fact>
    Public Sub MergeWithOneVisibleScanChangesNothing()
        Dim f = RoomWithNothingSelected()
        ' Hiding Scan 2 leaves one visible scan. Merge then shows one message and leaves th, mvx
        ' and mvy of both scans as they were.
        f.ListView1.Items(1).Checked = False
        CallPrivate(f, "ListView1_MouseUp", f.ListView1, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Dim before = Enumerable.Range(1, 2).Select(Function(i) {f.Sets(i).th, f.Sets(i).mvx, f.Sets(i).mvy}).ToList()
        Dim shown = AnswerDialogs(Sub() CallPrivate(f, "BTN_Merge_Click", f.BTN_Merge, EventArgs.Empty))
        Assert.Single(shown)
        Assert.Equal(before, Enumerable.Range(1, 2).Select(Function(i) {f.Sets(i).th, f.Sets(i).mvx, f.Sets(i).mvy}).ToList())
    End Sub

End Class
