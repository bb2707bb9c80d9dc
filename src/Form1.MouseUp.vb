' Handles mouse releases on the drawing box and advances the editing state machine held in
' ActionStage, in which most tools need several clicks. A left drag zooms to the dragged
' rectangle, and a short left click performs the current stage's step: aligning, adding or
' measuring dimensions, rotating, moving, perpendicular moves, deleting notes or selecting sets. A
' right drag toggles point selection inside a box, a short right click picks the nearest point,
' and otherwise the context menu opens. The MyMouseDown flag gates every release and is cleared at
' the end. A middle release starts a timer that opens a popup unless a double click cancels it
' first; the menu helper and checkbox redraws share the same form state.
Imports System.Math

Partial Public Class Form1
    Inherits Form

    Private Sub PictureBox1_Mouseup(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        Dim x1, y1, xr1, yr1, distx, disty, zoomfactor1, zoomfactor2, pointDist As Single
        Dim index As Integer
        Dim xc As Single
        Dim yc As Single
        Dim xcs As Integer
        Dim ycs As Integer
        Dim newDimension As StDimension
        Dim i, j As Integer
        Dim r1, r2, sub1 As Single
        Dim dy As Single
        Dim degrees As Double
        Dim dx As Single
        Dim degrees90 As Double
        Dim ReturnedPoint1 As MyPoint
        Dim found As Boolean
        Dim clientPoint As Point
        Dim mindist As Single
        Dim m, mindex, mset As Integer

        ' Only releases that follow a press the form recorded are processed; with no Sets loaded
        ' the press is cancelled and nothing else runs.
        If MyMouseDown = False Then Exit Sub
        If IsNothing(Sets) = True Then MyMouseDown = False : Exit Sub

        If e.Button = MouseButtons.Middle Then
            middlepressed = False
            millismiddleReleased = millis()

            ' The timer starts only when a middle click is already pending and the release lies
            ' within 5 pixels of the recorded press in both axes, so a middle drag never opens the
            ' popup.
            If pendingMiddleClick AndAlso Abs(MiddleClickPosition.X - LocalMousePosition.X) < 5 AndAlso Abs(MiddleClickPosition.Y - LocalMousePosition.Y) < 5 Then
                pendingMiddleClick = True
                middleClickTimer.Start()
            End If

        End If

        If e.Button = MouseButtons.Left Then

            ' Counts as a zoom drag only when the pointer moved more than 7 pixels in both X and Y
            ' (And, unlike the right-button test, which uses Or). A purely horizontal drag
            ' therefore falls through to the click handling. The -100000 value stored in
            ' MiddleClickPosition when the context menu opens also blocks zooming.
            If (Abs(leftclick.X - LocalMousePosition.X) > 7 And Abs(leftclick.Y - LocalMousePosition.Y) > 7) And Not (MiddleClickPosition.X = -100000) Then

                leftpressed = False

                If ActionStage <> CropArea Then
                    ' Centre of the zoom rectangle in screen pixels; assigning to Integer rounds
                    ' the half sizes.
                    xcs = RectForZoom.X + RectForZoom.Width / 2
                    ycs = RectForZoom.Y + RectForZoom.Height / 2
                    xc = transScrToRealX(xcs)
                    yc = transScrToRealy(ycs, 1)
                    ' Each axis gives the zoom that would make the rectangle fill the box, and the
                    ' smaller one is kept so the whole rectangle stays visible. For example, a box
                    ' of 800x600, a rectangle of 200x100 and zoom 1 give 4 and 6, so the new zoom
                    ' is 4.
                    zoomfactor1 = (PictureBox1.Width / RectForZoom.Width) * zoomfactor
                    zoomfactor2 = (PictureBox1.Height / RectForZoom.Height) * zoomfactor

                    If zoomfactor1 < zoomfactor2 Then
                        zoomfactor = zoomfactor1
                    Else
                        zoomfactor = zoomfactor2
                    End If

                    ' Chosen so that xc*zoomfactor + ax equals half the box width. For example,
                    ' width 800, xc 10 and zoom 4 give ax 360.
                    ax = (PictureBox1.Width / 2) - xc * zoomfactor
                    ' Same centring rule for the vertical offset, so the rectangle's centre lands
                    ' in the middle of the box.
                    ay = (PictureBox1.Height / 2) - yc * zoomfactor

                    DrawPicture(Nothing, 0, 0)
                End If
            Else


                leftpressed = False
                ' Converts the release point to drawing coordinates; the click stages below work
                ' in these units.
                x1 = transScrToRealX(LocalMousePosition.X)
                y1 = transScrToRealy(LocalMousePosition.Y, 2)

                If ActionStage = Align Then
                    ' The source point is taken only from points of the selected sets, and a
                    ' positive Signal is the test for a successful pick.
                    PointToMoveFrom = GetSelectedPointFromSelectedSets(x1, y1)
                    If PointToMoveFrom.Signal > 0 Then ActionStage = Align_1_fromSet_1 : Label6.Text = My.Resources.AlignSelect1stDestinationPoint

                ElseIf ActionStage = DimensionDelete Then
                    SaveForUndo(True)
                    ' The hit test uses screen pixels together with the current zoom and offsets.
                    ' The undo snapshot above is taken before the lookup, whatever index comes
                    ' back.
                    index = GetSelectedManualDimension(LocalMousePosition.X, LocalMousePosition.Y, zoomfactor, ax, ay)
                    DeleteManualDimension(index)
                    DrawPicture(Nothing, 0, 0)

                ElseIf ActionStage >= DimensionAddHor AndAlso ActionStage <= DimensionAddAli Then


                    ' The dimension tools take two clicks. A negative Signal on the first point
                    ' means it has not been confirmed yet, so this click confirms it with Signal
                    ' 1000 and clears the highlights left by the previous measurement.
                    If FirstPointOfDimension.selected = True Then
                        If FirstPointOfDimension.Signal < 0 Then
                            FirstPointOfDimension.Signal = 1000
                            PreviousSecondPointOfDimension.selected = False
                            PreviousFirstPointOfDimension.selected = False
                        Else
                            If SecondPointOfDimension.selected = True Then
                                SecondPointOfDimension.Signal = 1000

                                If ActionStage = DimensionAddHor Then
                                    ' Horizontal uses the first point's Y at both ends and
                                    ' vertical uses its X. For example, first (0,0) and second
                                    ' (5,3) give (0,0)-(5,0) when horizontal, (0,0)-(0,3) when
                                    ' vertical and (0,0)-(5,3) when aligned.
                                    BuildDimensionFromPoints(newDimension, FirstPointOfDimension.X, FirstPointOfDimension.Y, SecondPointOfDimension.X, FirstPointOfDimension.Y)
                                ElseIf ActionStage = DimensionAddVer Then
                                    BuildDimensionFromPoints(newDimension, FirstPointOfDimension.X, FirstPointOfDimension.Y, FirstPointOfDimension.X, SecondPointOfDimension.Y)
                                ElseIf ActionStage = DimensionAddAli Then
                                    BuildDimensionFromPoints(newDimension, FirstPointOfDimension.X, FirstPointOfDimension.Y, SecondPointOfDimension.X, SecondPointOfDimension.Y)
                                ElseIf ActionStage = DimensionMeasure Then
                                    PreviousFirstPointOfDimension.selected = False
                                    PreviousSecondPointOfDimension.selected = False
                                    ' Differences are scaled by gbUnitsDivision for display. For
                                    ' example, points 2 apart in X with a division of 10 show
                                    ' DX=20.
                                    r1 = Abs(SecondPointOfDimension.X - FirstPointOfDimension.X) * gbUnitsDivision
                                    r2 = Abs(SecondPointOfDimension.Y - FirstPointOfDimension.Y) * gbUnitsDivision
                                    sub1 = Distance(SecondPointOfDimension, FirstPointOfDimension) * gbUnitsDivision
                                    Label6.Text = "DX=" + MyCstr(r1) + "         DY=" + MyCstr(r2) + "           Distance=" + MyCstr(sub1)
                                End If

                                ' The snapshot is taken whenever a second point is confirmed,
                                ' including plain measurements that add no dimension.
                                SaveForUndo(True)
                                If ActionStage <> DimensionMeasure Then

                                    ' The array grows by one slot per dimension, starting from a
                                    ' single element when none exist.
                                    If IsNothing(ManualDimensions) Then
                                        ReDim ManualDimensions(0)
                                        ManualDimensions(0) = newDimension
                                    Else
                                        ReDim Preserve ManualDimensions(ManualDimensions.GetUpperBound(0) + 1)
                                        ManualDimensions(ManualDimensions.GetUpperBound(0)) = newDimension
                                    End If

                                End If
                            End If

                            ' Measuring repeats: the confirmed points are cloned into the Previous
                            ' pair so they can still be shown, and the current pair is deselected
                            ' with Signal -1000 so the next click starts a new first point. The
                            ' last result stays in the label below the instructions.
                            If ActionStage <> DimensionMeasure Then
                                ActionStage = Idle
                            Else
                                ActionStage = DimensionMeasure
                                PreviousFirstPointOfDimension = FirstPointOfDimension.Clone
                                FirstPointOfDimension.selected = False
                                FirstPointOfDimension.Signal = -1000
                                PreviousSecondPointOfDimension = SecondPointOfDimension.Clone
                                SecondPointOfDimension.selected = False
                                SecondPointOfDimension.Signal = -1000
                                Dim s = My.Resources.SelectTheFirstPointForTheDimension + vbNewLine + My.Resources.TheCursorWillSnapToNearbyPointsHoldShiftToPickAFreePointAnywhere + vbNewLine + Label6.Text
                                Label6.Text = s

                            End If
                            DrawPicture(Nothing, 0, 0)
                        End If
                    End If

                ElseIf ActionStage = LineToXAxis Then

                    ActionStage = Idle
                    Label6.Text = ""
                    dy = SelectedLine.y2 - SelectedLine.y1
                    dx = SelectedLine.x2 - SelectedLine.x1
                    ' Angle of the selected line in degrees, in the range -180 to 180. It is
                    ' folded into -90..90 so the rotation never exceeds a quarter turn. For
                    ' example, dx=-1 and dy=1 give 135, which folds to -45, so the selection is
                    ' rotated by +45 and the line becomes horizontal.
                    degrees = Atan2(dy, dx) * 180 / PI

                    If degrees > 90 Then
                        degrees = degrees - 180
                    ElseIf degrees < -90 Then
                        degrees = 180 + degrees
                    End If
                    RotateWithSelectionSupport(-degrees)
                    DrawPicture(Nothing, 0, 0)

                ElseIf ActionStage = LineToYAxis Then

                    ActionStage = Idle
                    Label6.Text = ""
                    dy = SelectedLine.y2 - SelectedLine.y1
                    dx = SelectedLine.x2 - SelectedLine.x1
                    ' Adding 90 before folding turns the line vertical instead. For example, dx=1
                    ' and dy=1 give 135, which folds to -45, and rotating by +45 leaves the line
                    ' at 90 degrees.
                    degrees90 = Atan2(dy, dx) * 180 / PI + 90

                    If degrees90 > 90 Then
                        degrees90 = degrees90 - 180
                    ElseIf degrees90 < -90 Then
                        degrees90 = 180 + degrees90
                    End If

                    RotateWithSelectionSupport(-degrees90)
                    DrawPicture(Nothing, 0, 0)


                ElseIf ActionStage = Align_1_fromSet_1 Then

                    pointToMoveTo = GetselectedPoint(x1, y1)

                    ' The first pair is applied as a pure translation. The destination then
                    ' becomes the base point, so the second pair rotates the sets about the point
                    ' that is already aligned.
                    If pointToMoveTo.Signal > 0 Then ActionStage = Align_1_fromSet_2 : Label6.Text = My.Resources.AlignSelect2ndSourcePoint : MoveSelectedSet(pointToMoveTo.x - PointToMoveFrom.x, pointToMoveTo.y - PointToMoveFrom.y, True) : Basepoint = pointToMoveTo.Clone : DrawPicture(Nothing, 0, 0)
                ElseIf ActionStage = Align_1_fromSet_2 Then
                    PointToMoveFrom = GetSelectedPointFromSelectedSets(x1, y1)
                    If PointToMoveFrom.Signal > 0 Then ActionStage = Align_2_fromSet_1 : Label6.Text = My.Resources.AlignSelect2ndDestinationPoint : DrawPicture(Nothing, 0, 0)
                ElseIf ActionStage = Align_2_fromSet_1 Then
                    pointToMoveTo = GetselectedPoint(x1, y1)
                    If pointToMoveTo.Signal > 0 Then

                        ActionStage = Selected_Set

                        If nselsets <> -1 Then

                            Label6.Text = My.Resources.YouSelected + getNamesOfSelectedsets() + "." + vbNewLine + My.Resources._1SpaceAlign2SpacesMove3SpacesRotate
                        End If

                        ' When nselsets is -1 the loop body never runs, so nothing rotates.
                        For j = 0 To nselsets
                            rotateset(SelectedSet(j), Basepoint, PointToMoveFrom, pointToMoveTo, True)
                        Next
                        DrawPicture(Nothing, 0, 0)
                        clearSelectedPoints()
                        clearFromToBase()
                    End If

                ElseIf ActionStage = Move_1 Then

                    ' Searches the selected sets for the point nearest the click, in pc when
                    ' CheckBox3 is ticked and in trpc when CheckBox5 is ticked. Every scanned
                    ' point is deselected along the way. mindex records which array won (1 for pc,
                    ' 2 for trpc). The trpc scan continues from the pc minimum, so a traced point
                    ' wins only when it is strictly closer.
                    mindist = 100000000.0F
                    mindex = -1
                    If CheckBox3.Checked = False And CheckBox5.Checked = False Then
                        MsgBox(My.Resources.NoPointsVisibleCheckPointsOrTracedLinesCheckbox)
                    Else
                        If CheckBox3.Checked = True Then

                            For j = 0 To nselsets
                                For i = 0 To Sets(SelectedSet(j)).pc.GetUpperBound(0)
                                    pointDist = Distance(x1, y1, Sets(SelectedSet(j)).pc(i).X, Sets(SelectedSet(j)).pc(i).Y)
                                    Sets(SelectedSet(j)).pc(i).selected = False
                                    If pointDist < mindist Then mindist = pointDist : m = i : mindex = 1 : mset = SelectedSet(j)
                                Next
                            Next
                        End If

                        If CheckBox5.Checked = True Then
                            For j = 0 To nselsets
                                For i = 0 To Sets(SelectedSet(j)).trpc.GetUpperBound(0)
                                    pointDist = Distance(x1, y1, Sets(SelectedSet(j)).trpc(i).X, Sets(SelectedSet(j)).trpc(i).Y)
                                    Sets(SelectedSet(j)).trpc(i).selected = False
                                    If pointDist < mindist Then mindist = pointDist : m = i : mindex = 2 : mset = SelectedSet(j)
                                Next
                            Next
                        End If

                        ' The winner is highlighted, and a copy gets Signal 100 so the stage check
                        ' below accepts it.
                        If mindex = 1 Then Sets(mset).pc(m).selected = True : PointToMoveFrom = Sets(mset).pc(m).Clone : PointToMoveFrom.Signal = 100
                        If mindex = 2 Then Sets(mset).trpc(m).selected = True : PointToMoveFrom = Sets(mset).trpc(m).Clone : PointToMoveFrom.Signal = 100
                        DrawPicture(Nothing, 0, 0)


                        If PointToMoveFrom.Signal > 0 Then ActionStage = Move_2 : Label6.Text = My.Resources.MoveSelectDestinationPoint
                    End If
                ElseIf ActionStage = Move_2 Then
                    pointToMoveTo = GetselectedPoint(x1, y1)
                    If pointToMoveTo.Signal > 0 Then

                        ActionStage = Selected_Set

                        If nselsets <> -1 Then

                            Label6.Text = My.Resources.YouSelected + getNamesOfSelectedsets() + "." + vbNewLine + My.Resources._1SpaceAlign2SpacesMove3SpacesRotate
                        End If

                        ' Translates every selected set by the vector from the source point to the
                        ' destination point.
                        MoveSelectedSet(pointToMoveTo.x - PointToMoveFrom.x, pointToMoveTo.y - PointToMoveFrom.y, True)
                        clearSelectedPoints()
                        clearFromToBase()
                        DrawPicture(Nothing, 0, 0)

                    End If

                ElseIf ActionStage = Rotate Then

                    ' Rotation takes three clicks: the base point here, then the start point and
                    ' the end point, with the last one applying rotateset to every selected set.
                    Basepoint = GetselectedPoint(x1, y1)

                    If Basepoint.Signal > 0 Then
                        Label6.Text = My.Resources.RotateChooseStartPointOfRotationOrUseCtrLeftOrRightArrow
                        clearSelectedPoints()
                        DrawPicture(Nothing, 0, 0)
                        ActionStage = Rotate_BasePoint
                    End If

                ElseIf ActionStage = Rotate_BasePoint Then
                    PointToMoveFrom = GetselectedPoint(x1, y1)
                    If PointToMoveFrom.Signal > 0 Then Label6.Text = My.Resources.RotateChooseEndPointOfRotation : clearSelectedPoints() : DrawPicture(Nothing, 0, 0) : ActionStage = Rotate_Start_i_Velakia
                ElseIf ActionStage = Rotate_Start_i_Velakia Then
                    pointToMoveTo = GetselectedPoint(x1, y1)
                    If pointToMoveTo.Signal > 0 Then

                        ActionStage = Selected_Set

                        For j = 0 To nselsets
                            rotateset(SelectedSet(j), Basepoint, PointToMoveFrom, pointToMoveTo, True)
                        Next

                        Label6.Text = My.Resources.YouSelected + getNamesOfSelectedsets() + "." + vbNewLine + My.Resources._1SpaceAlign2SpacesMove3SpacesRotate

                        clearSelectedPoints()
                        clearFromToBase()
                        DrawPicture(Nothing, 0, 0)
                    End If

                ElseIf ActionStage = MovePerpendicular And e.Button = MouseButtons.Left And Not (SelectedLine.inset = -1) Then

                    ' Requires a selected line (inset not -1). The undo snapshot is taken once
                    ' here, before any of the moves that follow.
                    ActionStage = MovePerpendicular_LineSelected
                    SaveForUndo(True)
                    ShowMovePerpendicularControlsAndLabel()
                    rightpressed = False
                    middlepressed = False

                ElseIf ActionStage = MovePerpendicular_LineSelected Then
                    Label6.Text = My.Resources.SelectThePointToMoveTooLeftClickWillMovePerpendicularRightClickWillMoveParallel
                    ' Uses the live cursor position converted to box pixels, and GetClosestPointXY
                    ' works in those pixels; its selected flag signals a hit.
                    clientPoint = PictureBox1.PointToClient(Cursor.Position)
                    ReturnedPoint1 = GetClosestPointXY(clientPoint.X, clientPoint.Y)
                    If ReturnedPoint1.selected Then

                        PointToMoveFrom = ReturnedPoint1.Clone
                        Label6.Text = My.Resources.NowPickTheDestinationPointLeftClickForPerpendicularMoveRightClickForParallelMove
                        ActionStage = MovePerpendicular_From
                        DrawPicture(Nothing, 0, 0)
                    End If

                ElseIf ActionStage = MovePerpendicular_From Then

                    clientPoint = PictureBox1.PointToClient(Cursor.Position)
                    ReturnedPoint1 = GetClosestPointXY(clientPoint.X, clientPoint.Y)

                    If ReturnedPoint1.selected Then

                        pointToMoveTo = ReturnedPoint1.Clone
                        ' Projects the source onto the line through the destination that is
                        ' perpendicular to SelectedLine. Moving by destination minus that
                        ' projection shifts the sets only at right angles to SelectedLine,
                        ' bringing the source onto the parallel through the destination.
                        Dim PerpLine As MyLine = GetPerpendicularLine(SelectedLine, pointToMoveTo)
                        Dim MyPoitFrom As MyPoint = ProjectPointToMyLine(PointToMoveFrom.X, PointToMoveFrom.Y, PerpLine)

                        Dim MyDistance As MyPoint
                        MyDistance.X = pointToMoveTo.X - MyPoitFrom.X
                        MyDistance.Y = pointToMoveTo.Y - MyPoitFrom.Y

                        MoveSelectedSet(MyDistance.X, MyDistance.Y, True)
                        Label6.Text = My.Resources.MovePerpendicularEnterDistance
                        ActionStage = MovePerpendicular_LineSelected
                        DrawPicture(Nothing, 0, 0)

                        ' After the move, stores a clone of each selected set with its index and
                        ' zeroes both numeric inputs; the stage returns to LineSelected, so
                        ' further moves can follow.
                        ReDim originalSetBefore(nselsets)
                        ReDim originalSelectedBefore(nselsets)

                        MyMouseDown = False
                        rightpressed = False
                        NumericUpDown1.Value = 0
                        NumericUpDown3.Value = 0

                        For i = 0 To nselsets
                            originalSetBefore(i) = Sets(SelectedSet(i)).Clone
                            originalSelectedBefore(i) = SelectedSet(i)
                        Next
                    End If

                ElseIf ActionStage = LineToXAxis Or ActionStage = DimensionStart Then


                    ' LineToXAxis is already caught by an earlier branch, so this branch is
                    ' reached for DimensionStart.
                    If ActionStage <> LineToXAxis And ActionStage <> LineToYAxis And ActionStage <> MovePerpendicular Then

                        ' Without Shift, the selection restarts; with Shift, the clicked set is
                        ' added unless it is already listed. A miss returns -1, and that slot is
                        ' taken back at once.
                        If My.Computer.Keyboard.ShiftKeyDown = False Then nselsets = -1
                        index = GetSelectedSet(x1, y1)
                        found = False

                        For j = 0 To nselsets
                            If SelectedSet(j) = index Then found = True
                        Next
                        If found = False Then
                            nselsets = nselsets + 1
                            SelectedSet(nselsets) = index
                            ListView1.Update()
                            If SelectedSet(nselsets) = -1 Then nselsets = nselsets - 1

                            listview1UpdateHighilight()
                            Label6.Text = My.Resources.YouSelected + getNamesOfSelectedsets()
                            DrawPicture(Nothing, 0, 0)
                        End If

                        Label6.Text = My.Resources.YouSelected + getNamesOfSelectedsets()
                        DrawPicture(Nothing, 0, 0)
                    End If
                ElseIf ActionStage = DeleteNotes Then
                    ' Finds the nearest note across visible sets, starting from set 1. distx holds
                    ' each distance and disty the best so far.
                    distx = 0
                    disty = 1000000.0!
                    Dim x As Integer = -1
                    Dim y As Integer = -1
                    Dim an As STNotes
                    For j = 1 To Sets.GetUpperBound(0)
                        If Sets(j).visible Then

                            For i = 0 To myub(Sets(j).notes)
                                distx = Distance(x1, y1, Sets(j).notes(i).px, Sets(j).notes(i).py)
                                If distx < disty Then
                                    disty = distx
                                    x = i
                                    y = j
                                    an = Sets(j).notes(i)
                                End If

                            Next
                        End If
                    Next

                    If x <> -1 Then
                        SaveForUndo(True)
                        ' A set with a single note simply loses its array.
                        If myub(Sets(y).notes) = 0 Then
                            Sets(y).notes = Nothing
                            DrawPicture(Nothing, 0, 0)
                        ElseIf myub(Sets(y).notes) > 0 Then
                            ' Keeps every note farther than 0.1 from the chosen one, so notes
                            ' lying on the same spot are removed together. The buffer starts at
                            ' full size and is trimmed to the survivors; if none remain, the array
                            ' is set to Nothing.
                            Dim a7 As STNotes() = New STNotes(myub(Sets(y).notes)) {}
                            Dim counter = -1

                            For i = 0 To myub(Sets(y).notes)

                                If Distance(an.px, an.py, Sets(y).notes(i).px, Sets(y).notes(i).py) > 0.1 Then
                                    counter += 1
                                    a7(counter) = Sets(y).notes(i).Clone
                                End If
                            Next

                            If counter = -1 Then
                                Sets(y).notes = Nothing
                            Else
                                ReDim Preserve a7(counter)
                                ReDim Sets(y).notes(counter)
                                For i = 0 To counter
                                    Sets(y).notes(i) = a7(i).Clone
                                Next
                            End If
                            DrawPicture(Nothing, 0, 0)
                        End If

                    End If

                ElseIf ActionStage <> LineToXAxis And ActionStage <> LineToYAxis And ActionStage <> MovePerpendicular Then

                    ' The default left click selects the set under the pointer with the same Shift
                    ' rule. The stage switches to Selected_Set only when a new set was actually
                    ' added.
                    If My.Computer.Keyboard.ShiftKeyDown = False Then nselsets = -1
                    Dim index2 = GetSelectedSet(x1, y1)
                    Dim found2 As Boolean = False

                    For j = 0 To nselsets
                        If SelectedSet(j) = index2 Then found2 = True
                    Next
                    If found2 = False Then
                        nselsets = nselsets + 1
                        SelectedSet(nselsets) = index2
                        If SelectedSet(nselsets) = -1 Then nselsets = nselsets - 1
                        listview1UpdateHighilight()

                        Label6.Text = My.Resources.YouSelected + getNamesOfSelectedsets()
                        ActionStage = Selected_Set
                        DrawPicture(Nothing, 0, 0)
                    End If
                End If

            End If
        End If

        If e.Button = MouseButtons.Right Then

            If ActionStage = MovePerpendicular_From Then

                clientPoint = PictureBox1.PointToClient(Cursor.Position)
                ReturnedPoint1 = GetClosestPointXY(clientPoint.X, clientPoint.Y)

                If ReturnedPoint1.selected Then


                    pointToMoveTo = ReturnedPoint1.Clone
                    ' A right click gives a parallel move: both points are projected onto
                    ' SelectedLine and the sets move by the difference. For example, with a line
                    ' along the X axis, from (1,5) and to (4,9), the projections are (1,0) and
                    ' (4,0), so the sets move by (3,0).
                    Dim MyPoitFrom = ProjectPointToMyLine(PointToMoveFrom.X, PointToMoveFrom.Y, SelectedLine)
                    Dim MyPoitTo = ProjectPointToMyLine(pointToMoveTo.X, pointToMoveTo.Y, SelectedLine)

                    Dim MyDistance As MyPoint
                    MyDistance.X = MyPoitTo.X - MyPoitFrom.X
                    MyDistance.Y = MyPoitTo.Y - MyPoitFrom.Y

                    MoveSelectedSet(MyDistance.X, MyDistance.Y, True)
                    Label6.Text = My.Resources.MovePerpendicularEnterDistance
                    ActionStage = MovePerpendicular_LineSelected
                    DrawPicture(Nothing, 0, 0)

                    ReDim originalSetBefore(nselsets)
                    ReDim originalSelectedBefore(nselsets)
                    For i = 0 To nselsets
                        originalSetBefore(i) = Sets(SelectedSet(i)).Clone
                        originalSelectedBefore(i) = SelectedSet(i)
                    Next

                    MyMouseDown = False
                    rightpressed = False

                End If

            ElseIf Abs(RightClick.X - LocalMousePosition.X) > 7 Or Abs(RightClick.Y - LocalMousePosition.Y) > 7 Then

                ' A right drag (more than 7 pixels in either axis) marks points inside the box.
                ' Corners are converted to drawing units and ordered with swap, so the tests can
                ' use strict bounds.
                rightpressed = False

                x1 = transScrToRealX(LocalMousePosition.X)
                y1 = transScrToRealy(LocalMousePosition.Y, 3)
                xr1 = transScrToRealX(RightClick.X)
                yr1 = transScrToRealy(RightClick.Y, 4)

                If x1 > xr1 Then swap(x1, xr1)
                If y1 > yr1 Then swap(y1, yr1)
                CheckBox3.Checked = True
                For j = 1 To Sets.GetUpperBound(0)

                    ' pc is read with pr's bounds, so each set's pc must hold at least as many
                    ' points as its pr. A visible hit in either array clears the set selection;
                    ' Shift unmarks the pair instead of marking it.
                    For i = 0 To Sets(j).pr.GetUpperBound(0)
                        Dim cond1 As Boolean = Sets(j).pr(i).X > x1 And Sets(j).pr(i).X < xr1 And Sets(j).pr(i).Y > y1 And Sets(j).pr(i).Y < yr1
                        Dim cond2 As Boolean = Sets(j).pc(i).X > x1 And Sets(j).pc(i).X < xr1 And Sets(j).pc(i).Y > y1 And Sets(j).pc(i).Y < yr1

                        If cond1 Or cond2 Then
                            If Sets(j).visible Then

                                nselsets = -1

                                If My.Computer.Keyboard.ShiftKeyDown = True Then

                                    Sets(j).pr(i).selected = False
                                    Sets(j).pc(i).selected = False
                                Else
                                    Sets(j).pr(i).selected = True
                                    Sets(j).pc(i).selected = True
                                End If
                            End If
                        End If
                    Next
                Next
                DrawPicture(Nothing, 0, 0)

            ElseIf nselsets = -1 Then
                ' A short right click with no set selected picks the single nearest point. Squared
                ' distances are compared, so 900 means within 30 drawing units. For example,
                ' offsets of 20 and 25 give 1025, which is too far to pick.
                rightpressed = False
                x1 = transScrToRealX(LocalMousePosition.X)
                y1 = transScrToRealy(LocalMousePosition.Y, 3)
                Dim distance2 As Single = 1000000.0F
                Dim index3, index4 As Integer

                If CheckBox1.Checked Then
                    For i = 1 To Sets.GetUpperBound(0)
                        If Sets(i).visible Then

                            For j = 0 To Sets(i).pr.GetUpperBound(0)
                                pointDist = (x1 - Sets(i).pr(j).X) ^ 2 + (y1 - Sets(i).pr(j).Y) ^ 2
                                If distance2 > pointDist Then distance2 = pointDist : index3 = j : index4 = i
                            Next
                        End If
                    Next
                    If distance2 < 900 Then
                        If My.Computer.Keyboard.ShiftKeyDown Then
                            Sets(index4).pr(index3).selected = False
                            DrawPicture(Nothing, 0, 0)
                        Else
                            Sets(index4).pr(index3).selected = True
                            DrawPicture(Nothing, 0, 0)
                        End If
                    End If
                End If

                If CheckBox2.Checked Then
                    Dim pcCloser As Boolean = False

                    ' This scan does not test visibility. It continues from the pr minimum, so a
                    ' pc point wins only if strictly closer, and pcCloser keeps a pr winner from
                    ' being applied to pc.
                    For i = 1 To Sets.GetUpperBound(0)

                        For j = 0 To Sets(i).pc.GetUpperBound(0)


                            pointDist = (x1 - Sets(i).pc(j).X) ^ 2 + (y1 - Sets(i).pc(j).Y) ^ 2


                            If distance2 > pointDist Then distance2 = pointDist : index3 = j : index4 = i : pcCloser = True
                        Next
                    Next

                    If pcCloser And distance2 < 900 Then
                        If My.Computer.Keyboard.ShiftKeyDown Then
                            Sets(index4).pc(index3).selected = False
                            DrawPicture(Nothing, 0, 0)
                        Else
                            Sets(index4).pc(index3).selected = True
                            DrawPicture(Nothing, 0, 0)
                        End If

                    End If
                End If

            Else
                ' A short right click while sets are selected opens the context menu at the click.
                ' All button flags are cleared, and the sentinel stored in MiddleClickPosition
                ' blocks the left-drag zoom test.
                MyMouseDown = False
                middlepressed = False
                leftpressed = False
                rightpressed = False
                MiddleClickPosition.X = -100000
                ContextMenuStrip1.Show(PictureBox1.PointToScreen(e.Location))
            End If
        End If

        ' Cleared on every path, so a later release without a new press returns at the top.
        MyMouseDown = False

    End Sub


    ''' <summary>
    ''' Exchanges the two values in place; the box selection uses it to order its corners.
    ''' </summary>
    Public Sub swap(ByRef f1 As Single, ByRef f2 As Single)
        Dim temp As Single
        temp = f1
        f1 = f2
        f2 = temp
    End Sub

    Private Sub LoadRecentFiles()
        ' Removes every item after the Exit entry, leaving the fixed menu entries and dropping the
        ' old recent list. If Exit were not found, IndexOf would give -1 and the whole menu would
        ' be emptied.
        Do While FileToolStripMenuItem.DropDownItems.Count > FileToolStripMenuItem.DropDownItems.IndexOf(ExitToolStripMenuItem) + 1
            FileToolStripMenuItem.DropDownItems.RemoveAt(FileToolStripMenuItem.DropDownItems.Count - 1)
        Loop

        ' An empty collection is created so Count works. The separator is added only when there
        ' are entries to list, and each entry's text is the stored path, handled by
        ' OpenRecentFile.
        If My.Settings.RecentFiles Is Nothing Then My.Settings.RecentFiles = New Specialized.StringCollection()
        If My.Settings.RecentFiles.Count > 0 Then FileToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator())

        For Each f In My.Settings.RecentFiles
            Dim item As New ToolStripMenuItem(f)
            AddHandler item.Click, AddressOf OpenRecentFile
            FileToolStripMenuItem.DropDownItems.Add(item)
        Next
    End Sub

    Private Sub PictureBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        If e.Button = MouseButtons.Middle Then
            ' A middle double click stops the timer and clears the pending flag, so the tick
            ' handler opens no popup.
            suppressNextMiddleClick = True
            middleClickTimer.Stop()
            pendingMiddleClick = False
        End If


    End Sub

    Private Sub middleClickTimer_Tick(sender As Object, e As EventArgs) Handles middleClickTimer.Tick
        ' The timer is stopped first so it fires once per click. Any open popup is closed before a
        ' new one is shown at the middle click position, converted to screen coordinates, so at
        ' most one popup from here is open at a time.
        middleClickTimer.Stop()

        If pendingMiddleClick Then
            pendingMiddleClick = False
            If openPopup IsNot Nothing AndAlso Not openPopup.IsDisposed Then openPopup.Close()
            openPopup = New PopUpMenu
            openPopup.StartPosition = FormStartPosition.Manual
            openPopup.Location = PictureBox1.PointToScreen(MiddleClickPosition)
            openPopup.Show(Me)
        End If
    End Sub

    ''' <summary>
    ''' Ticking or unticking any of these boxes only redraws the picture; CheckBox1, CheckBox2 and
    ''' CheckBox3 also decide which points the pick routines above search.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        DrawPicture(Nothing, 0, 0)
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        DrawPicture(Nothing, 0, 0)
    End Sub
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        DrawPicture(Nothing, 0, 0)
    End Sub
    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        DrawPicture(Nothing, 0, 0)
    End Sub

End Class
