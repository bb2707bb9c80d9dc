' Drives mouse interaction on the drawing picture box: hover highlighting and snapping, panning
' with the middle button, wheel zoom about the cursor, fit-to-extents, and picking or deleting
' manual dimensions. MouseDown records which button is held and saves the pan anchor. MouseMove
' then branches on those flags and on ActionStage: it pans, selects the nearest visible line,
' places dimension points, or highlights the nearest point, and it redraws through DrawPicture.
' The handlers share form state (ax, ay, zoomfactor, Sets, the pressed flags and
' LocalMousePosition), and MouseMove keeps LocalMousePosition current for the wheel and MouseDown
' handlers. Sets are scanned from index 1 upward, only the visible ones are searched, and the
' checkboxes decide which point or line lists take part.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks run in a fixed order. Panning comes first and exits, then any held left or right
    ''' button only redraws and exits, and only then do the ActionStage modes run. Hover logic
    ''' therefore never runs while a button is held.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As EventArgs) Handles PictureBox1.MouseMove
        ' Cursor.Position is in screen coordinates and PointToClient turns it into picture-box
        ' coordinates. The result is stored in a shared field so the wheel and MouseDown handlers
        ' use the latest position.
        LocalMousePosition = PictureBox1.PointToClient(Cursor.Position)
        Dim pnt = transScrToReal(LocalMousePosition, 5)

        If middlepressed Then
            ' The offsets are always recomputed from the values saved at MouseDown rather than
            ' added step by step, so a long drag does not drift. Example: initialax=100,
            ' initialay=50 and a drag 30 right and 10 down gives ax=70, ay=60; x and y move in
            ' opposite senses.
            Dim dx = LocalMousePosition.X - MiddleClickPosition.X
            Dim dy = LocalMousePosition.Y - MiddleClickPosition.Y
            ax = initialax - dx
            ay = initialay + dy
            DrawPicture(Nothing, 0, 0)
            Exit Sub
        ElseIf leftpressed Or rightpressed Then
            DrawPicture(Nothing, 0, 0)
            Exit Sub
        End If
        ' In these modes the cursor selects the nearest line from the visible sets, not a point.
        If ActionStage = LineToYAxis Or ActionStage = LineToXAxis Or ActionStage = MovePerpendicular Then
            If Not IsNothing(Sets) Then

                Dim i, j, c, ff As Integer
                Dim Fd As Single = 10000000.0F
                Dim distancefromline, d1, d2, lineDist As Single
                Dim ll() As MyLine

                ' CheckBox1 picks the LinesR lists and otherwise the LinesC lists are used. Both
                ' branches count first so that ll is sized once before it is filled.
                If CheckBox1.Checked Then
                    '' r~ αποτελεσματα
                    For s = 1 To Sets.GetUpperBound(0)
                        If Sets(s).visible Then
                            ff += Sets(s).LinesR.Length
                        End If
                    Next
                    ' ff starts from the Integer default 0, so this allocates one slot more than
                    ' counted. It is reused as a fill index from -1, and the Preserve below trims
                    ' ll to the last filled slot, leaving a zero-length array when nothing is
                    ' visible.
                    ReDim ll(ff)
                    ff = -1
                    For s = 1 To Sets.GetUpperBound(0)
                        If Sets(s).visible Then
                            For j = 0 To Sets(s).LinesR.GetUpperBound(0)
                                ff += 1
                                ll(ff) = Sets(s).LinesR(j)
                                ' Each copied line is tagged with its owning set index so the
                                ' selection can be traced back to its set.
                                ll(ff).inset = s
                            Next
                        End If
                    Next
                    ReDim Preserve ll(ff)
                Else
                    ''rc
                    For s = 1 To Sets.GetUpperBound(0)
                        If Sets(s).visible Then
                            c += Sets(s).LinesC.Length
                        End If
                    Next
                    ReDim ll(c)
                    c = -1
                    For s = 1 To Sets.GetUpperBound(0)
                        If Sets(s).visible Then
                            For j = 0 To Sets(s).LinesC.GetUpperBound(0)
                                c += 1
                                ll(c) = Sets(s).LinesC(j)
                                ll(c).inset = s
                            Next
                        End If
                    Next
                    ReDim Preserve ll(c)
                End If

                '' bres thn Aposish

                j = -1
                ' The line with the smallest distance from the cursor wins, with no upper limit on
                ' that distance. j stays -1 only when no line passes the endpoint test.
                For i = 0 To ll.GetUpperBound(0)
                    distancefromline = GetDistanceOfpointFromMyLine(pnt, ll(i))

                    d1 = Distance(pnt.X, pnt.Y, ll(i).x1, ll(i).y1)
                    d2 = Distance(pnt.X, pnt.Y, ll(i).x2, ll(i).y2)
                    lineDist = Distance(ll(i).x2, ll(i).y2, ll(i).x1, ll(i).y1)

                    ' The sum-of-endpoint-distances test keeps only cursors inside an ellipse
                    ' around the segment. Example: a line of length 1000 with the cursor 300 past
                    ' one end on its extension gives d1+d2=1300+300=1600, which is over 1000+400,
                    ' so that line is skipped.
                    If Fd > distancefromline And d1 + d2 < lineDist + 400 Then
                        Fd = (distancefromline)
                        j = i
                    End If

                Next

                ' inset=-1 marks "nothing selected" whenever no candidate qualifies; the old
                ' coordinates stay in SelectedLine.
                SelectedLine.inset = -1
                If j >= 0 Then
                    SelectedLine = ll(j)
                    SelectedLine.inset = ll(j).inset
                End If
                DrawPicture(Nothing, 0, 0)

            End If

        ElseIf ActionStage >= DimensionAddHor And ActionStage <= DimensionAddAli Then

            ' Holding Shift places a free point exactly at the cursor and skips snapping.
            If My.Computer.Keyboard.ShiftKeyDown Then
                ' While Signal is negative the first point follows the cursor. Setting it to -1000
                ' keeps it negative, so later moves keep updating the first point and only a
                ' non-negative Signal moves input on to the second point.
                If FirstPointOfDimension.Signal < 0 Then
                    FirstPointOfDimension = transScrToReal(LocalMousePosition, 0)
                    FirstPointOfDimension.selected = True
                    FirstPointOfDimension.Signal = -1000
                Else
                    SecondPointOfDimension = transScrToReal(LocalMousePosition, 0)
                    SecondPointOfDimension.selected = True
                    ' In measure mode the label shows the absolute X and Y differences and the
                    ' distance, each multiplied by gbUnitsDivision. Example: points (0,0) and
                    ' (3,4) with gbUnitsDivision=10 give DX=30, DY=40.
                    If ActionStage = DimensionMeasure And SecondPointOfDimension.selected Then
                        Dim st1 As String = My.Resources.SelectTheFirstPointForTheDimension & vbCrLf & My.Resources.TheCursorWillSnapToNearbyPointsHoldShiftToPickAFreePointAnywhere & vbCrLf
                        Dim dx = Math.Abs(SecondPointOfDimension.X - FirstPointOfDimension.X) * gbUnitsDivision
                        Dim dy = Math.Abs(SecondPointOfDimension.Y - FirstPointOfDimension.Y) * gbUnitsDivision
                        Dim dl As Single = Distance(SecondPointOfDimension, FirstPointOfDimension) * gbUnitsDivision
                        Label6.Text = st1 & "DX=" & MyCstr(dx) & "         DY=" & MyCstr(dy) & "           Distance=" & MyCstr(dl)
                    End If
                End If
                DrawPicture(Nothing, 0, 0)
            Else
                ' Without Shift the cursor snaps to the nearest searchable point and does nothing
                ' when none is within the snap threshold.
                Dim p = GetClosestPointXY(LocalMousePosition.X, LocalMousePosition.Y)
                If p.selected Then
                    ' oldp holds the first point's coordinates from before this move. Redraw and
                    ' the label update happen only when the snapped point differs from them, which
                    ' avoids redrawing on every pixel of movement.
                    Dim oldp = FirstPointOfDimension.Clone
                    Dim newp = p.Clone
                    If FirstPointOfDimension.Signal < 0 Then
                        FirstPointOfDimension.X = newp.X
                        FirstPointOfDimension.Y = newp.Y
                        FirstPointOfDimension.selected = True
                    Else
                        SecondPointOfDimension.X = newp.X
                        SecondPointOfDimension.Y = newp.Y
                        SecondPointOfDimension.selected = True
                    End If
                    If newp.selected Then
                        If newp.X <> oldp.X OrElse newp.Y <> oldp.Y Then
                            If ActionStage = DimensionMeasure And SecondPointOfDimension.selected Then
                                Dim st1 As String = My.Resources.SelectTheFirstPointForTheDimension & vbCrLf & My.Resources.TheCursorWillSnapToNearbyPointsHoldShiftToPickAFreePointAnywhere & vbCrLf
                                Dim dx = Math.Abs(SecondPointOfDimension.X - FirstPointOfDimension.X) * gbUnitsDivision
                                Dim dy = Math.Abs(SecondPointOfDimension.Y - FirstPointOfDimension.Y) * gbUnitsDivision
                                Dim dl As Single = Distance(SecondPointOfDimension, FirstPointOfDimension) * gbUnitsDivision
                                Label6.Text = st1 & "DX=" & MyCstr(dx) & "         DY=" & MyCstr(dy) & "           Distance=" & MyCstr(dl)
                            End If
                            DrawPicture(Nothing, 0, 0)
                        End If
                    End If
                End If
            End If
        Else
            ' Default hover mode marks the nearest point of the visible sets and shows its
            ' properties.
            Dim changed As Boolean = False
            If Not IsNothing(Sets) Then
                Dim i, j, c As Integer
                Dim Fd As Single = 10000000.0F
                Dim d1 As Single
                ' The pr lists are searched only when CheckBox1 is on and CheckBox2 is off,
                ' otherwise the pc lists are. The pc scan starts at index 1, so pc element 0 is
                ' never a candidate here.
                If CheckBox1.Checked And Not CheckBox2.Checked Then
                    For s = 1 To Sets.GetUpperBound(0)
                        If Sets(s).visible Then
                            For i = 0 To Sets(s).pr.GetUpperBound(0)
                                d1 = Distance(pnt.X, pnt.Y, Sets(s).pr(i).X, Sets(s).pr(i).Y)
                                If Fd > d1 Then
                                    Fd = d1
                                    j = i
                                    c = s
                                End If
                            Next
                        End If
                    Next
                Else
                    For s = 1 To Sets.GetUpperBound(0)
                        If Sets(s).visible Then
                            For i = 1 To Sets(s).pc.GetUpperBound(0)
                                d1 = Distance(pnt.X, pnt.Y, Sets(s).pc(i).X, Sets(s).pc(i).Y)
                                If Fd > d1 Then
                                    Fd = d1
                                    j = i
                                    c = s
                                End If
                            Next
                        End If
                    Next
                End If
                ' 70 screen units are converted into real distance by dividing by the zoom; at
                ' zoomfactor 2 the cursor must be within 35 real units.
                If Fd < 70 / zoomfactor Then
                    ' changed is set only when the highlighted point or set differs from before,
                    ' so staying on one point does not trigger repeated redraws.
                    If j <> highlightedPoint Or c <> highlightedset Then
                        changed = True
                    End If
                    highlightedPoint = j
                    highlightedset = c
                Else
                    highlightedPoint = -1
                    highlightedset = -1
                End If
                ' Both indices must be above 0, so a highlight at index 0 is stored but shows no
                ' properties and causes no redraw.
                If highlightedPoint > 0 And highlightedset > 0 Then
                    If Sets(highlightedset).visible Then
                        ' The point comes from the list that was searched above.
                        Dim hp As MyPoint = If(CheckBox1.Checked And Not CheckBox2.Checked, Sets(highlightedset).pr(highlightedPoint), Sets(highlightedset).pc(highlightedPoint))
                        ' The text lists the set, the index, the coordinates and the point's
                        ' Signal value.
                        Dim st As String = My.Resources.PointProperties & vbCrLf
                        st = st & "Scan=" & highlightedset & ":No=" & highlightedPoint & vbCrLf
                        st = st & "X=" & hp.X & vbCrLf & "Y=" & hp.Y & vbCrLf & My.Resources.Signal & hp.Signal & vbCrLf
                        TextBoxProperties.Text = st
                    End If
                    If changed Then DrawPicture(Nothing, 0, 0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the nearest point over every visible set and every enabled list, because Fd is
    ''' shared across all lists and sets. CheckBox1 adds the pr lists and CheckBox2 adds the pc
    ''' lists. With CheckBox5 on, the trpr or trpc lists follow the same choice, and trpc is
    ''' searched when neither is checked. The coordinates of the nearest point are returned even
    ''' when it is outside the threshold; only selected then reports whether it counts as a snap.
    ''' </summary>
    Public Function GetClosestPointXY(xclick, yclick) As MyPoint
        Dim p As MyPoint

        GetClosestPointXY.selected = False
        Dim loc As Point = New Point()
        loc.X = xclick
        loc.Y = yclick
        ' The untyped arguments are converted into a Point, which is then turned into real
        ' coordinates before the distance comparisons.
        p = transScrToReal(loc, 6)
        If Not IsNothing(Sets) Then
            Dim Fd As Single = 10000000.0F
            Dim d1 As Single
            For s = 1 To Sets.GetUpperBound(0)
                If Sets(s).visible Then
                    If CheckBox1.Checked Then
                        For i = 0 To Sets(s).pr.GetUpperBound(0)
                            d1 = Distance(p.X, p.Y, Sets(s).pr(i).X, Sets(s).pr(i).Y)
                            If Fd > d1 Then
                                Fd = d1
                                GetClosestPointXY = Sets(s).pr(i).Clone
                                GetClosestPointXY.selected = True
                            End If
                        Next
                    End If


                    If CheckBox2.Checked Then
                        For i = 0 To Sets(s).pc.GetUpperBound(0)
                            d1 = Distance(p.X, p.Y, Sets(s).pc(i).X, Sets(s).pc(i).Y)
                            If Fd > d1 Then
                                Fd = d1
                                GetClosestPointXY = Sets(s).pc(i).Clone
                                GetClosestPointXY.selected = True
                            End If
                        Next
                    End If

                    If CheckBox5.Checked Then

                        ' With both boxes checked both transformed lists are searched, with one
                        ' checked only its matching list is searched, and with neither checked
                        ' trpc is searched.
                        If CheckBox1.Checked And CheckBox2.Checked Then
                            For i = 0 To Sets(s).trpr.GetUpperBound(0)
                                d1 = Distance(p.X, p.Y, Sets(s).trpr(i).X, Sets(s).trpr(i).Y)
                                If Fd > d1 Then
                                    Fd = d1
                                    GetClosestPointXY = Sets(s).trpr(i).Clone
                                    GetClosestPointXY.selected = True
                                End If
                            Next

                            For i = 0 To Sets(s).trpc.GetUpperBound(0)
                                d1 = Distance(p.X, p.Y, Sets(s).trpc(i).X, Sets(s).trpc(i).Y)
                                If Fd > d1 Then
                                    Fd = d1
                                    GetClosestPointXY = Sets(s).trpc(i).Clone
                                    GetClosestPointXY.selected = True
                                End If
                            Next
                        ElseIf CheckBox2.Checked Then

                            For i = 0 To Sets(s).trpc.GetUpperBound(0)
                                d1 = Distance(p.X, p.Y, Sets(s).trpc(i).X, Sets(s).trpc(i).Y)
                                If Fd > d1 Then
                                    Fd = d1
                                    GetClosestPointXY = Sets(s).trpc(i).Clone
                                    GetClosestPointXY.selected = True
                                End If
                            Next
                        ElseIf CheckBox1.Checked Then
                            For i = 0 To Sets(s).trpr.GetUpperBound(0)
                                d1 = Distance(p.X, p.Y, Sets(s).trpr(i).X, Sets(s).trpr(i).Y)
                                If Fd > d1 Then
                                    Fd = d1
                                    GetClosestPointXY = Sets(s).trpr(i).Clone
                                    GetClosestPointXY.selected = True
                                End If
                            Next
                        Else
                            For i = 0 To Sets(s).trpc.GetUpperBound(0)
                                d1 = Distance(p.X, p.Y, Sets(s).trpc(i).X, Sets(s).trpc(i).Y)
                                If Fd > d1 Then
                                    Fd = d1
                                    GetClosestPointXY = Sets(s).trpc(i).Clone
                                    GetClosestPointXY.selected = True
                                End If
                            Next

                        End If
                    End If
                End If
            Next
            ' The same 70/zoomfactor threshold as hover highlighting decides whether the result
            ' counts as snapped.
            If Fd < 70 / zoomfactor Then
                GetClosestPointXY.selected = True
            Else
                GetClosestPointXY.selected = False
            End If
        Else
            ' With no sets loaded the result carries default coordinates and is not selected.
            GetClosestPointXY.selected = False
        End If
    End Function
    ''' <summary>
    ''' Zooms by a fixed factor of 1.3 per wheel event, whatever the size of Delta, and a Delta of 0
    ''' does nothing. Example: zoomfactor 1 becomes 1.3 on a forward notch and about 0.769 on a
    ''' backward one.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel
        If Not IsNothing(Sets) Then
            ' The real point under the cursor is taken before zoomfactor changes, so the offsets
            ' below can keep that same point under the cursor at the new scale.
            Dim xclick = transScrToRealX(LocalMousePosition.X)
            Dim yclick = transScrToRealy(LocalMousePosition.Y, 5)
            If e.Delta < 0 Then
                zoomfactor /= 1.3
                ' Solves for the offsets that map the saved real point back to the cursor
                ' position, so zoom centres on the mouse instead of on a corner.
                ax = -LocalMousePosition.X + PictureBox1.Width - xclick * zoomfactor
                ay = LocalMousePosition.Y - yclick * zoomfactor
                DrawPicture(Nothing, 0, 0)
            ElseIf e.Delta > 0 Then
                zoomfactor *= 1.3
                ax = -LocalMousePosition.X + PictureBox1.Width - xclick * zoomfactor
                ay = LocalMousePosition.Y - yclick * zoomfactor
                DrawPicture(Nothing, 0, 0)
            End If
        End If
    End Sub

    Public Sub ZoomAll()
        ' The smaller of the two axis ratios is kept so that both extents fit, with 20 units of
        ' total margin. Example: an 820x620 box and extents 400x200 from the origin give ratios 2
        ' and 3, so zoomfactor=2, ax=10, ay=110.
        zoomfactor = (PictureBox1.Width - 20) / (pmax.X - pmin.X)
        Dim zf1 = (PictureBox1.Height - 20) / (pmax.Y - pmin.Y)
        If zf1 < zoomfactor Then zoomfactor = zf1
        ax = PictureBox1.Width / 2 - (pmax.X + pmin.X) * zoomfactor / 2
        ay = PictureBox1.Height / 2 - (pmax.Y + pmin.Y) * zoomfactor / 2
        DrawPicture(Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' A second middle press within 250 ms of the last recorded middle release counts as a double
    ''' click and fits the drawing. Otherwise the press starts a pan. Left and right presses only
    ''' record their position and set their flags.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        MyMouseDown = True
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            millisMiddlePressed = millis()
            ' Αν η τελευταία εμφάνιση ήταν προσφάτως
            If (millisMiddlePressed - millismiddleReleased) < 250 Then
                ' Δύο σύντομες κλικ - διπλό click
                pendingMiddleClick = False
                middleClickTimer.Stop() ' Σταματάμε το timer αν υπάρχει
                ' Κλείνει το popup αν είναι ανοιχτό
                If openPopup IsNot Nothing AndAlso Not openPopup.IsDisposed Then
                    openPopup.Close()
                    openPopup = Nothing ' Μηδενίζει το popup
                End If
                ' Δηλαδή, διπλό κλικ μεσαίου
                ZoomAll()
            Else
                ' Μονό κλικ μεσαίου mouse (δεν έγινε διπλό)
                pendingMiddleClick = True ' Αν αργότερα λείψει το 2o click θα ανοίξει με καθυστέρηση το popupenu...
                ' works with e.Button so it's better than just getting down the mouse button
                MiddleClickPosition = LocalMousePosition
                middlepressed = True
                ' MouseMove computes pan offsets from these saved values for as long as the button
                ' is held.
                initialax = ax
                initialay = ay
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            leftclick = LocalMousePosition
            leftpressed = True
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RightClick = LocalMousePosition
            rightpressed = True
        End If
    End Sub

    ''' <summary>
    ''' Despite their names, the click arguments are compared in screen space: every dimension is
    ''' projected with the given scale and offsets. For each dimension the two extension lines and
    ''' the arrow line are rebuilt from p1 and p2, using the l1, l2 and arrow(4)/arrow(5) vectors
    ''' scaled by lettersheight. The x offsets are subtracted and the y offsets are added. The
    ''' dimension closest to any of its three lines is kept, and a tie keeps the earlier index
    ''' because the comparison is strict.
    ''' </summary>
    Public Function GetSelectedManualDimension(realXClicked As Integer, realYClicked As Integer, nscale As Single, nax As Single, nay As Single) As Integer
        Dim minDist As Single = Single.MaxValue
        Dim selectedIndex As Integer = -1
        Dim mousePos As New PointF(realXClicked, realYClicked)
        Dim lSize As Single = lettersheight

        If ManualDimensions Is Nothing Then
            Return -1
        End If

        For i As Integer = 0 To ManualDimensions.GetUpperBound(0)
            Dim dim1 = ManualDimensions(i)

            ' Screen coordinates of the two reference points
            Dim p1X As Single = transformX(dim1.p1.X, nscale, nax, 2)
            ' Each dimension needs arrow entries at indices 4 and 5 for the tip lookup below.
            Dim p1Y As Single = transformY(dim1.p1.Y, nscale, nay)
            Dim p2X As Single = transformX(dim1.p2.X, nscale, nax, 3)
            Dim p2Y As Single = transformY(dim1.p2.Y, nscale, nay)

            ' Calculate the screen coordinates for the first letter block (l1)
            Dim first1 As New PointF(p1X - dim1.l1.X * lSize, p1Y + dim1.l1.Y * lSize)
            ' Calculate the screen coordinates for the second letter block (l2)
            Dim first2 As New PointF(p1X - dim1.l2.X * lSize, p1Y + dim1.l2.Y * lSize)

            ' These are the endpoints for the second extension line
            Dim sec1 As New PointF(p2X - dim1.l1.X * lSize, p2Y + dim1.l1.Y * lSize)
            Dim sec2 As New PointF(p2X - dim1.l2.X * lSize, p2Y + dim1.l2.Y * lSize)

            ' The arrowhead tips are stored in arrow(4) and arrow(5)
            Dim PointTip1 As New PointF(p1X - dim1.arrow(4).X * lSize, p1Y + dim1.arrow(4).Y * lSize)
            Dim PointTip2 As New PointF(p2X - dim1.arrow(5).X * lSize, p2Y + dim1.arrow(5).Y * lSize)

            ' Distances from the extension lines and the dimension line
            Dim distDim1Line As Single = GetDistanceOfPointFromLineOfPoints(mousePos, first1, first2)
            Dim distDim2Line As Single = GetDistanceOfPointFromLineOfPoints(mousePos, sec1, sec2)
            Dim distArrowLine As Single = GetDistanceOfPointFromLineOfPoints(mousePos, PointTip1, PointTip2)

            ' Consider the smallest distance for this dimension
            Dim currentMin As Single = Math.Min(distDim1Line, Math.Min(distDim2Line, distArrowLine))
            ' Only the best dimension's index is kept; its distance is compared against the
            ' threshold after the loop.
            If currentMin < minDist Then
                minDist = currentMin
                selectedIndex = i
            End If
        Next

        ' If the smallest distance is within a threshold (say 100 pixels), return the index.
        If minDist < 100.0 Then
            Return selectedIndex
        End If

        Return -1
    End Function

    ''' <summary>
    ''' An index out of range, or no dimensions at all, leaves everything unchanged.
    ''' </summary>
    Public Sub DeleteManualDimension(index As Integer)
        If ManualDimensions IsNot Nothing AndAlso index >= 0 AndAlso index <= ManualDimensions.GetUpperBound(0) Then
            ' If the array has a single element, set it to Nothing and stop
            If ManualDimensions.Length = 1 Then
                ' The last dimension is removed by setting the array to Nothing instead of an
                ' empty array, which matches the Nothing check in GetSelectedManualDimension; the
                ' action stage is also reset to Idle.
                ManualDimensions = Nothing
                ActionStage = Idle
                Label6.Text = "" ' Clear the label text
                Exit Sub
            Else
                ' Otherwise rebuild the array without the element so that ManualDimensions.GetUpperBound(0) stays correct
                ManualDimensions = ManualDimensions.Where(Function(val, idx) idx <> index).ToArray()
            End If
        End If
    End Sub


End Class
