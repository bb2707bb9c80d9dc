' Turns the lines of a scan text file into sets of readings and notes (ReadSets), and converts one
' set at a time into plan points (BuildDataSet) by turning each reading's polar angle and distance
' into X/Y, then applying the set's rotation th and offset mvx/mvy. The Sets array keeps its scans
' from index 1 up, with index 0 left empty. The verticalScan flag, written by ReadSets and read by
' BuildDataSet, decides whether distances are projected by the roll angle. Line, circle,
' least-squares and rotation helpers supply the geometry, and the form handlers load dropped
' files, rotate sets and redraw the picture.
Imports System.IO

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Rebuilds the plan points of the one set rset: note positions go into notes(...).px/py,
    ''' points from the measured distance go into pr, and roll-projected points go into pc. Each
    ''' list gets its own filter, so the two can differ in length. It ends by calling the line
    ''' definition and tracing steps, which work on the freshly built points.
    ''' </summary>
    Public Sub BuildDataSet(ByVal rset As Integer)
        Dim a As Single
        Dim p1 As MyPoint, p2 As MyPoint

        Me.Cursor = Cursors.WaitCursor

        ' The loop runs just once, for set rset, but keeps ws as the set index used by every
        ' statement below.
        For ws As Integer = rset To rset
            With Sets(ws)
                Dim ic As Integer = -1
                Dim ip As Integer = -1
                ' Both point lists start with 1001 empty slots; they are grown while filling and
                ' trimmed to the used length at the end.
                ReDim Sets(ws).pr(1000)
                ReDim Sets(ws).pc(1000)

                ' Notes keep angle and Distance relative to the set, so their plan position is
                ' recomputed here from those two values each time the set is rebuilt.
                For st As Integer = 0 To myub(Sets(ws).notes)
                    With Sets(ws).notes(st)
                        ' Polar to X/Y with the angle negated, so angles grow clockwise on the
                        ' plan; results are rounded to 2 decimals.
                        p1.X = Math.Round(Math.Cos(-.angle * 3.141592653589793 / 180) * .Distance, 2)
                        p1.Y = Math.Round(Math.Sin(-.angle * 3.141592653589793 / 180) * .Distance, 2)
                        ' With no offset and no rotation the polar point is already the plan
                        ' point; otherwise it is rotated about the origin by th and then shifted
                        ' by mvx/mvy.
                        If Sets(ws).mvx = 0 And Sets(ws).mvy = 0 And Sets(ws).th = 0 Then
                            .px = p1.X
                            .py = p1.Y
                        Else
                            Dim bp As New MyPoint, ep As MyPoint
                            bp.X = 0 : bp.Y = 0
                            ep = RotatePoint(p1, bp, Sets(ws).th)
                            .px = ep.X + Sets(ws).mvx
                            .py = ep.Y + Sets(ws).mvy
                        End If
                    End With
                Next

                For Periodd As Integer = 0 To myub(.R)
                    ' For a vertical scan the roll is not used, so a equals mm and both lists hold
                    ' the same geometry; otherwise a is the horizontal part of mm, e.g. mm 2000 at
                    ' roll 60 gives a = 1000.
                    If verticalScan Then
                        a = .R(Periodd).mm
                        a = .R(Periodd).mm
                    Else
                        a = Math.Cos(.R(Periodd).roll * 3.141592653589793 / 180) * .R(Periodd).mm
                    End If
                    ' p1 is placed at the measured distance mm, while p2 below uses the
                    ' roll-projected distance a along the same angle.
                    p1.X = Math.Round(Math.Cos(-.R(Periodd).Angle * 3.141592653589793 / 180) * .R(Periodd).mm, 2)
                    p1.Y = Math.Round(Math.Sin(-.R(Periodd).Angle * 3.141592653589793 / 180) * .R(Periodd).mm, 2)

                    p2.X = Math.Round(Math.Cos(-.R(Periodd).Angle * 3.141592653589793 / 180) * a, 2)
                    p2.Y = Math.Round(Math.Sin(-.R(Periodd).Angle * 3.141592653589793 / 180) * a, 2)

                    p1.Signal = .R(Periodd).signal
                    p2.Signal = .R(Periodd).signal
                    p1.pos = .R(Periodd).Pos
                    p2.pos = .R(Periodd).Pos
                    p1.dist = .R(Periodd).mm
                    p2.dist = a
                    ' inset is a Byte, so CByte throws an OverflowException for a set index above
                    ' 255.
                    p1.inset = CByte(ws)
                    p1.indPoint = Periodd
                    p2.inset = CByte(ws)
                    p2.indPoint = Periodd
                    p1.selected = False
                    p2.selected = False
                    Dim Addtoraw As Boolean = True
                    Dim Addtocorrected As Boolean = True
                    ' Readings flagged iswindow and readings with mm of 0 or less go into neither
                    ' list.
                    If Not .R(Periodd).iswindow And .R(Periodd).mm > 0 Then
                        ' When the low-signal option is ticked, a reading whose signal value is
                        ' above SignalLimit is dropped from both lists.
                        If CBOX_IgnoreLowSignal.Checked AndAlso p2.Signal > SignalLimit.Value Then
                            Addtoraw = False
                            Addtocorrected = False
                        End If
                        ' The long-shot limit is compared in the loaded units: pc is filtered on a
                        ' and pr on mm. Because a never exceeds mm, a reading can stay in pc and
                        ' leave pr, e.g. limit 5000 with gbUnitsDivision 1, mm 5100 and roll 20
                        ' gives a ≈ 4792, so it is kept in pc only.
                        If CBOX_LongShot.Checked Then
                            If a > LongShotLimit.Value / gbUnitsDivision Then
                                Addtoraw = False
                            End If
                            If .R(Periodd).mm > LongShotLimit.Value / gbUnitsDivision Then
                                Addtocorrected = False
                            End If
                        End If
                    Else
                        Addtoraw = False
                        Addtocorrected = False
                    End If
                    ' Both points get the same transform as the notes above, rotation about the
                    ' origin by th followed by the shift, so notes and readings line up.
                    If Sets(ws).mvx = 0 And Sets(ws).mvy = 0 And Sets(ws).th = 0 Then
                        p1 = p1.Clone
                        p2 = p2.Clone
                    Else
                        Dim bb As New MyPoint, bc As MyPoint, bd As MyPoint

                        bb.X = 0 : bb.Y = 0
                        bc = RotatePoint(p1, bb, Sets(ws).th)
                        bc.X = bc.X + Sets(ws).mvx
                        bc.Y = bc.Y + Sets(ws).mvy

                        bb.X = 0 : bb.Y = 0
                        bd = RotatePoint(p2, bb, Sets(ws).th)
                        bd.X = bd.X + Sets(ws).mvx
                        bd.Y = bd.Y + Sets(ws).mvy

                        p2 = bd
                        p1 = bc
                    End If

                    ' ic and ip start at -1, so after each list's first point is stored its index
                    ' equals its count minus one.
                    If Addtoraw Then
                        ic += 1
                        Sets(ws).pc(ic) = p2.Clone
                    End If
                    If Addtocorrected Then
                        ip += 1
                        Sets(ws).pr(ip) = p1.Clone
                    End If
                    ' This keeps each list's upper bound at the last used index plus 1000, so the
                    ' next write at ic+1 or ip+1 stays in range.
                    If ic - 100 < Sets(ws).pc.GetUpperBound(0) Then
                        ReDim Preserve Sets(ws).pc(ic + 1000)
                    End If
                    If ip - 100 < Sets(ws).pr.GetUpperBound(0) Then
                        ReDim Preserve Sets(ws).pr(ip + 1000)
                    End If
                Next
                ' Trims each list to the points actually stored; if none passed the filters, the
                ' index is still -1 and the list becomes empty.
                ReDim Preserve Sets(ws).pr(ip)
                ReDim Preserve Sets(ws).pc(ic)
            End With

        Next ' all sets

        DefineEndOfLine()
        TraceLinesLS()

        ' Sets starts at index 1, so an upper bound above 1 means there are at least two scans to
        ' merge.
        If Sets.GetUpperBound(0) > 1 Then
            BTN_Merge.Enabled = True
        End If
        TextHelp.Visible = False
        PictureBox1.Visible = True


        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Each MyLine holds a1·x + b1·y + c1 = 0, and the crossing is solved by Cramer's rule. For
    ''' example, a line through (0,0),(1,0) gives 0,1,0 and a line through (2,0),(2,1) gives -1,0,2;
    ''' the determinant is -1 and the result is (2,0).
    ''' </summary>
    Public Function IntersectionOfMylines(stline1 As MyLine, stline2 As MyLine) As MyPoint
        With stline1
            Dim a1 As Single = stline1.a1
            Dim b1 As Single = stline1.b1
            Dim c1 As Single = stline1.c1

            Dim a2 As Single = stline2.a1
            Dim b2 As Single = stline2.b1
            Dim c2 As Single = stline2.c1


            If b1 * a2 - a1 * b2 <> 0 Then
                IntersectionOfMylines.X = (c1 * b2 - b1 * c2) / (b1 * a2 - a1 * b2)
                IntersectionOfMylines.Y = (a1 * c2 - a2 * c1) / (b1 * a2 - a1 * b2)

            Else
                IntersectionOfMylines.X = 0
                IntersectionOfMylines.Y = 0
            End If

        End With

    End Function
    ''' <summary>
    ''' Builds both the implicit form a1·x + b1·y + c1 = 0 and the slope form y = a·x + b. For
    ''' example, (0,1) and (2,5) give a1 = -4, b1 = 2, c1 = -2, hence a = 2 and b = 1. first and
    ''' last are reset to 0.
    ''' </summary>
    Public Function BuildLineFrom2Points(p1 As MyPoint, p2 As MyPoint) As MyLine
        With BuildLineFrom2Points
            .first = 0
            .last = 0
            .x1 = p1.X
            .x2 = p2.X
            .y1 = p1.Y
            .y2 = p2.Y

            .a1 = .y1 - .y2
            .b1 = .x2 - .x1
            .c1 = .x1 * .y2 - .x2 * .y1

            ' When both points share an X, b1 is 0 and these Single divisions give an infinite or
            ' NaN slope instead of throwing; the implicit a1/b1/c1 form stays valid.
            .a = -.a1 / .b1
            .b = -.c1 / .b1
        End With

    End Function
    ''' <summary>
    ''' Same construction as BuildLineFrom2Points, taking the four coordinates directly instead of
    ''' two MyPoint values.
    ''' </summary>
    Public Function BuildLineFrom2PointsXY(x1 As Single, y1 As Single, x2 As Single, y2 As Single) As MyLine
        With BuildLineFrom2PointsXY
            .first = 0
            .last = 0
            .x1 = x1
            .x2 = x2
            .y1 = y1
            .y2 = y2

            .a1 = .y1 - .y2
            .b1 = .x2 - .x1
            .c1 = .x1 * .y2 - .x2 * .y1

            .a = -.a1 / .b1
            .b = -.c1 / .b1
        End With


    End Function
    Public Sub DebugWritePointsToFileForACAD(ByVal poi() As MyPoint, ByVal sf As String)
        Exit Sub


    End Sub
    Public Sub DebugWritePointCirclesToFileForACAD(ByVal poi() As MyPoint, ByVal sf As String)
        Exit Sub


    End Sub
    Public Sub DebugWriteSetsTRPCToFileForACAD(ByVal sf As String)
        Exit Sub


    End Sub
    Public Sub DebugWriteSetsToFileForACAD(ByVal sf As String)
        Exit Sub


    End Sub
    Public Sub DebugWriteLinesToText(ByVal sf As String)
        Exit Sub


    End Sub

    Public Sub DebugWriteLinesLLToText(ByVal ll() As MyLine, ByVal sf As String)
        Return
    End Sub
    ''' <summary>
    ''' Writes str to sf.txt in the user's desktop folder, replacing any existing file of that name.
    ''' </summary>
    Public Sub DebugWriteTextToFile(ByVal str As String, ByVal sf As String)
        My.Computer.FileSystem.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & sf & ".txt", str, False)

    End Sub
    ''' <summary>
    ''' Fits a straight line through q with the first and last points as its ends. The points are
    ''' first turned so that the chord from q(0) to q(n-1) lies along the X axis, then an ordinary
    ''' y-on-x regression is done in that frame and the endpoints are turned back. This keeps a
    ''' near-vertical run of points from giving a zero regression denominator. At least two distinct
    ''' end points are needed: an empty array fails on q(n-1), and a single point makes the slope
    ''' NaN.
    ''' </summary>
    Public Function GetLineOfLeastSquares(ByVal q() As MyPoint) As MyLine
        With GetLineOfLeastSquares

            Dim sumX As Double, sumY As Double, sumXY As Double, sumXsquared As Double, avex As Double, avey As Double
            Dim dx As Double, dy As Double
            Dim n As Integer
            'Calculate the means
            n = q.GetUpperBound(0) + 1

            Dim p(n - 1) As PointF

            Dim angle As Double
            ' angle is the direction of the chord from the first to the last point; rotating every
            ' point by -angle puts that chord on the X axis.
            angle = Math.Atan2(q(n - 1).Y - q(0).Y, q(n - 1).X - q(0).X)
            For i As Integer = 0 To n - 1
                dx = q(i).X
                dy = q(i).Y
                ' The rotated coordinates are stored in PointF, so they drop to Single precision
                ' before the Double sums.
                p(i).X = dx * Math.Cos(-angle) - dy * Math.Sin(-angle)
                p(i).Y = dx * Math.Sin(-angle) + dy * Math.Cos(-angle)
            Next


            sumX = 0.0 : sumY = 0.0 : sumXY = 0.0 : sumXsquared = 0.0 : avex = 0.0 : avey = 0.0
            With GetLineOfLeastSquares
                For i As Integer = 0 To n - 1
                    With p(i)
                        sumX += .X
                        sumY += .Y
                        sumXY += .Y * .X
                        sumXsquared += .X ^ 2
                        avex += .X
                        avey += .Y
                    End With
                Next
                ' avex and avey are the same sums as sumX and sumY divided by n, i.e. the centroid
                ' used for the intercept.
                avex = avex / n
                avey = avey / n
                'Calculate the slope (.a) and intercept (.b) of the line 
                .a = ((n * sumXY) - (sumX) * sumY) / (n * sumXsquared - (sumX) * sumX)
                .b = avey - .a * avex
                ' The endpoints are the first and last points projected onto the fitted line and
                ' turned back to plan coordinates.
                .x1 = p(0).X * Math.Cos(angle) - (.a * p(0).X + .b) * Math.Sin(angle)
                .y1 = p(0).X * Math.Sin(angle) + (.a * p(0).X + .b) * Math.Cos(angle)
                .x2 = p(n - 1).X * Math.Cos(angle) - (.a * p(n - 1).X + .b) * Math.Sin(angle)
                .y2 = p(n - 1).X * Math.Sin(angle) + (.a * p(n - 1).X + .b) * Math.Cos(angle)
                ' The slope and intercept are recomputed in plan coordinates from the two
                ' back-rotated endpoints, so the returned a/b no longer refer to the rotated
                ' frame; a vertical result gives an infinite slope.
                .a = (.y2 - .y1) / (.x2 - .x1)
                .b = .y1 - .a * .x1

            End With
        End With


    End Function
    ''' <summary>
    ''' Any resize redraws the whole picture at the new client size.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        DrawPicture(Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Only the first dropped file is opened, chosen by extension: .txt goes to openTXTfile and
    ''' .dat to openDATFile; any other extension is ignored. The mouse-button flags are cleared
    ''' first so no drag or pan remains active after loading.
    ''' </summary>
    Private Sub PictureBox1_DragDrop(sender As Object, e As DragEventArgs) Handles PictureBox1.DragDrop, TextHelp.DragDrop
        ' Transfer the files to the Files()
        Dim s As String

        Dim Files() As String = e.Data.GetData(DataFormats.FileDrop)
        s = Files(0)
        leftpressed = False
        rightpressed = False
        Dim Extension As String
        Extension = Path.GetExtension(s)
        If Extension = ".txt" Then
            openTXTfile(s)
            Return
        End If
        If Extension = ".dat" Then
            openDATFile(s, True, True)

            Return
        End If

    End Sub

    ''' <summary>
    ''' Shows the copy cursor only for file drops, which is the only data the drop handler reads.
    ''' </summary>
    Private Sub PictureBox1_DragEnter(sender As Object, e As DragEventArgs) Handles PictureBox1.DragEnter, TextHelp.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Rotates by degrees, either every set about the origin or just the selected sets about their
    ''' mean offset. The previous state is saved for undo first, and the picture is redrawn
    ''' afterwards.
    ''' </summary>
    Public Sub RotateWithSelectionSupport(degrees As Double)
        If IsNothing(Sets) Then Exit Sub
        ' we save previous array to avoid rotate sets more than once
        SaveForUndo(True)
        Dim pp As New MyPoint
        pp.X = 0 : pp.Y = 0
        ' The selection is captured here and put back at the end, so the caller's SelectedSet and
        ' nselsets survive whatever the rotation and redraw calls do to them.
        Dim obsa() As Integer = SelectedSet
        Dim onset As Integer = nselsets

        If nselsets = -1 Then ' all sets selected
            Dim radians As Double
            radians = -degrees * Math.PI / 180

            ' Turning each set's offset about the origin by the same angle and adding degrees to
            ' th rotates the whole layout as one rigid body.
            For ws As Integer = 1 To Sets.GetUpperBound(0)
                Dim bp As New MyPoint, ep As MyPoint
                bp.X = Sets(ws).mvx
                bp.Y = Sets(ws).mvy
                ep = RotatePoint(bp, pp, -radians)
                Sets(ws).mvx = ep.X
                Sets(ws).mvy = ep.Y
                Sets(ws).th += degrees
            Next

            BuildData(False) ' we need to recalculate angles of mm's (we are working polar->xy)
        Else ' if some sets are selected. Only selected sets are rotated
            ' nselsets is the last index into SelectedSet: 0 means one set, which then turns about
            ' its own offset, and higher values use the mean offset of all selected sets.
            If nselsets = 0 Then
                pp.X = Sets(SelectedSet(0)).mvx
                pp.Y = Sets(SelectedSet(0)).mvy
            Else
                Dim sumX As Double = 0
                Dim sumY As Double = 0
                For st As Integer = 0 To nselsets
                    sumX += Sets(SelectedSet(st)).mvx
                    sumY += Sets(SelectedSet(st)).mvy
                Next
                ' For example, two selected sets at offsets (0,0) and (100,200) turn about
                ' (50,100).
                pp.X = sumX / (nselsets + 1)
                pp.Y = sumY / (nselsets + 1)
            End If
            RotateSelectedSetsDegrees(pp, degrees, True)
        End If
        DrawPicture(Nothing, 0, 0)
        SelectedSet = obsa
        nselsets = onset

    End Sub

    Private Sub CheckBoxDimensionsShow_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDimensionsShow.CheckedChanged
        DrawPicture(Nothing, 0, 0)
    End Sub

    Private Sub NumericUpDown2_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown2.ValueChanged
        ' Each step of the up-down control adds 20 to the text height used when drawing.
        lettersheight = NumericUpDown2.Value * 20
        DrawPicture(Nothing, 0, 0)
    End Sub


    ''' <summary>
    ''' Puts the form into the stage where the next left click picks the reference line, and the
    ''' prompt tells whether all sets or only the selected ones will be rotated.
    ''' </summary>
    Private Sub LineXaxis_Click(sender As Object, e As EventArgs) Handles LineXaxis.Click
        ActionStage = LineToXAxis
        If nselsets = -1 Then
            Label6.Text = My.Resources.Resources.SelectTheReferenceLineUsingLeftClickAllSetsWillBeRotated
            Exit Sub
        End If
        Label6.Text = My.Resources.Resources.SelectTheReferenceLineUsingLeftClickOnlySelectedSetsWillBeRotated
    End Sub

    ''' <summary>
    ''' True when every point from l.first to l.last inclusive lies within TraceMaxDist of line l;
    ''' the loop stops at the first point outside. If first is greater than last, no point is
    ''' checked and the result is True.
    ''' </summary>
    Public Function AllpointsinLine(ByVal points() As MyPoint, ByVal l As MyLine) As Boolean
        AllpointsinLine = True
        Dim st As Integer = l.first
        Do While st <= l.last And AllpointsinLine
            If GetDistanceOfpointFromMyLine(points(st), l) > TraceMaxDist Then
                AllpointsinLine = False
            End If
            st += 1
        Loop

    End Function
    ''' <summary>
    ''' Puts the line P = P1 + t·(P2 − P1) into the circle equation and solves A·t² + B·t + C = 0. t
    ''' is not limited to 0..1, so the crossings are those of the infinite line through the two
    ''' points. The return value is the number of crossings, and ix2/iy2 (and ix1/iy1 for zero
    ''' crossings) are left unchanged when fewer are found.
    ''' </summary>
    Private Function FindLineCircleIntersections(ByVal cx As Single, ByVal cy As Single, ByVal radius As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByRef ix1 As Single, ByRef iy1 As Single, ByRef ix2 As Single, ByRef iy2 As Single) As Integer

        ' Find the points of intersection.
        Dim dx As Single, dy As Single, A As Single, B As Single, C As Single
        Dim det As Single, t As Single

        dx = x2 - x1
        dy = y2 - y1

        A = dx * dx + dy * dy
        B = 2 * (dx * (x1 - cx) + dy * (y1 - cy))
        C = (x1 - cx) * (x1 - cx) + (y1 - cy) * (y1 - cy) - radius * radius

        det = B * B - 4 * A * C
        ' A near zero means the two points coincide, so there is no direction to intersect with.
        If (A <= 0.0000001) Or (det < 0) Then
            ' No real solutions.
            FindLineCircleIntersections = 0
            Return FindLineCircleIntersections
        ElseIf det = 0 Then
            ' One solution.
            t = -B / (2 * A)
            ix1 = x1 + t * dx
            iy1 = y1 + t * dy
            FindLineCircleIntersections = 1
        Else
            ' Two solutions.
            t = CSng((-B + Math.Sqrt(det)) / (2 * A))
            ix1 = x1 + t * dx
            iy1 = y1 + t * dy
            t = CSng((-B - Math.Sqrt(det)) / (2 * A))
            ix2 = x1 + t * dx
            iy2 = y1 + t * dy
            FindLineCircleIntersections = 2
        End If
    End Function
    ''' <summary>
    ''' Only shows a resource message and returns; no log file is read.
    ''' </summary>
    Private Sub ReadLogfilesReceivedtxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReadLogfilesReceivedtxtToolStripMenuItem.Click
        MsgBox(My.Resources.Resources.ThisFunctionIsNotDevelopedYetSendUsAtAdminrallerioComYourLogFilesAndWeWillRescueIt)
        Exit Sub

    End Sub

    Private Sub ReadLogfilesTemptxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReadLogfilesTemptxtToolStripMenuItem.Click
        MsgBox(My.Resources.Resources.ThisFunctionIsNotYetDevelopedPleaseSendAnEmailAtAdminrallerioComWithYourTempTxtAndWeWillSendYourTheResults)
        Exit Sub

    End Sub
    Public Function ReadSets(ByVal sf() As String, ByVal Optional displaymessageVertical As Boolean = True) As SetsOfData()


        Dim wuseful As Integer, ws As Integer, wr As Integer
        ws = 0
        Dim rset(0) As SetsOfData
        Dim wnotes As Integer = -1

        Dim spl() As String
        Dim spl1() As String
        Dim checknotes As Boolean = True
        ' Set 0 collects the readings that come before any NEW SCAN line; its reading array has
        ' one slot per line after the header.
        ReDim rset(ws).R(sf.GetUpperBound(0) - 1)

        ' The stored extremes and the maximum roll are reset to values that any loaded point will
        ' replace.
        pmin.X = 100000
        pmin.Y = 100000
        pmax.X = -100000
        pmax.Y = -100000
        MaxRollOfLoadedFile = -100
        Dim TimeLoad As String = Date.Now.ToString("HHmmss")

        verticalScan = False
        wuseful = 0
        ws = 0
        wr = -1
        rset(ws).mvx = 0
        rset(ws).mvy = 0
        rset(ws).th = 0

        rset(ws).visible = True
        rset(ws).colorPoints = Drawing.Color.Blue.ToArgb
        rset(ws).colorLines = Drawing.Color.Red.ToArgb
        ' A header with exactly three "-" parts takes its units from the text after ":" in the
        ' third part, e.g. "A-B-units:cm" selects cm. Any other shape, or a missing ":", falls
        ' back to mm.
        spl = Split(sf(0), "-")
        Try
            If spl.GetUpperBound(0) = 2 Then
                Dim spl3() As String
                spl3 = Split(spl(2), ":")
                changeUnits(spl3(1))
            Else
                changeUnits("mm")
            End If
        Catch ex As Exception
            changeUnits("mm")
        End Try

        ActionStage = Idle
        Label6.Text = ""

        Do While wuseful < sf.GetUpperBound(0)
            wuseful += 1
            If sf(wuseful) <> "" Then

                ' Closes the current set by trimming its readings to the count read so far, then
                ' opens a new one sized for the worst case. For example, "NEW SCAN=1.5,2,90" gives
                ' mvx 1.5, mvy 2 and th 90.
                If sf(wuseful).StartsWith("NEW SCAN") Then
                    ReDim Preserve rset(ws).R(wr)
                    ws = ws + 1
                    ReDim Preserve rset(ws)
                    ReDim rset(ws).R(sf.GetUpperBound(0))
                    ReDim rset(ws).pr(sf.GetUpperBound(0))
                    ReDim rset(ws).pc(sf.GetUpperBound(0))

                    wr = -1
                    wnotes = -1
                    spl = Split(sf(wuseful), "=")
                    spl1 = Split(spl(1), ",")
                    rset(ws).mvx = Val(spl1(0))
                    rset(ws).mvy = Val(spl1(1))
                    rset(ws).th = Val(spl1(2))

                    rset(ws).colorPoints = Drawing.Color.Blue.ToArgb
                    rset(ws).colorLines = Drawing.Color.Red.ToArgb
                ElseIf sf(wuseful).StartsWith("NOTE") Then
                    ' Notes are converted with the current set's offset and th, so a NEW SCAN line
                    ' must come before its notes.
                    wnotes += 1
                    ReDim Preserve rset(ws).notes(wnotes)
                    spl = sf(wuseful).Split(","c)
                    With rset(ws).notes(wnotes)
                        .Pos = Val(spl(1)) / 16
                        .px = Val(spl(2))
                        .py = Val(spl(3))
                        .Distance = Distance(.px, .py, rset(ws).mvx, rset(ws).mvy)
                        ' The plan direction from the set's offset is normalised to 0..360, and
                        ' angle is stored relative to th, which is how BuildDataSet's polar step
                        ' reads it back.
                        Dim angledeg As Double = Math.Atan2(.py - rset(ws).mvy, .px - rset(ws).mvx) * 180 / Math.PI
                        If angledeg < 0 Then angledeg += 360.0
                        .angle = rset(ws).th - angledeg
                        .t = ""
                        .oppoint = False
                        ' With exactly five fields the fifth is the text. With more, the fields
                        ' between the fourth and the last are joined without their commas, and a
                        ' positive last field sets oppoint; e.g. "NOTE,32,1.2,3.4,door,1" gives
                        ' text "door" with oppoint True.
                        If spl.GetUpperBound(0) = 4 Then
                            .t += spl(4)
                            .oppoint = False
                        Else
                            For st As Integer = 4 To spl.GetUpperBound(0) - 1
                                .t += spl(st)
                            Next
                            If Val(spl(spl.GetUpperBound(0))) > 0 Then .oppoint = True
                        End If
                    End With
                Else

                    ' Reading fields are pos, angle, distance, then the optional roll, read value
                    ' and signal. Pos is divided by 16, and CDbl throws on a non-numeric pos where
                    ' Val would give 0.
                    wr = wr + 1
                    spl = sf(wuseful).Split(","c)

                    With rset(ws).R(wr)
                        .Pos = CDbl(spl(0)) / 16
                        .Angle = Val(spl(1))
                        .mm = Val(spl(2))
                        ' One distance above 100 anywhere in the file turns off the ×1000 scaling
                        ' applied at the end.
                        If .mm > 100 Then checknotes = False

                        If spl.GetUpperBound(0) > 2 Then
                            .roll = Val(spl(3))
                        Else
                            .roll = 0
                        End If
                        ' The first roll above 15 degrees marks the whole file as a vertical scan;
                        ' the message shows at most once, and only when displaymessageVertical is
                        ' True.
                        If .roll > 15 AndAlso verticalScan = False Then
                            If displaymessageVertical Then MsgBox(My.Resources.Resources.ThisIsAVerticalScanBothRawAndCorrectedWillBeTheSame)
                            verticalScan = True
                        End If

                        If spl.GetUpperBound(0) > 3 Then
                            If spl(4) = "" Then spl(4) = "0"
                            .readed = spl(4)
                            Dim spl2() As String = Split(spl(4), ":")
                            ' A read value containing "Er" marks the reading as iswindow with
                            ' signal 10, so BuildDataSet leaves it out of both point lists.
                            If spl2(0).Contains("Er") Then
                                .readed = ""
                                .Dread = .mm
                                .signal = 10
                                .iswindow = True
                            Else
                                .Dread = Val(spl2(0))
                                If myub(spl) > 4 Then
                                    .signal = CInt(spl(5))
                                Else
                                    .signal = 0
                                End If
                            End If
                        End If

                    End With
                End If
            End If

        Loop


        ' The last open set is trimmed, and set 0 (the readings before the first NEW SCAN) is
        ' moved to a new last index, leaving index 0 empty. The file's first block therefore
        ' becomes the highest-numbered scan.
        ReDim Preserve rset(ws).R(wr)
        ws = ws + 1
        ReDim Preserve rset(ws)
        rset(ws) = rset(0).Clone
        rset(0) = Nothing

        If ws > 0 Then

            For wset As Integer = 1 To ws


                Dim winfirstperiod As Boolean = False
                ' startangle takes the first reading's Pos rounded to a whole number.
                Dim startangle As Long = rset(wset).R(0).Pos
                For wuseful = 1 To rset(wset).R.GetUpperBound(0)
                    With rset(wset).R(wuseful)
                        ' Each step of 2000 in Pos is paired with 360 in Angle. Readings more than
                        ' 2000 past the start are brought back into the first span, e.g. start 100
                        ' with Pos 4150 becomes 150 and its Angle drops by 720.
                        If .Pos + 2000 > startangle Then
                            winfirstperiod = True
                            Do While .Pos - 2000 > startangle
                                .Pos = .Pos - 2000
                                .Angle -= 360
                            Loop
                        End If
                    End With

                Next
                If winfirstperiod Then
                    Dim rezx As ScannerReading
                    'sort/order
                    For wuseful = 0 To rset(wset).R.GetUpperBound(0) - 1
                        For wr = wuseful + 1 To rset(wset).R.GetUpperBound(0)
                            If rset(wset).R(wuseful).Pos > rset(wset).R(wr).Pos Then
                                rezx = rset(wset).R(wuseful).Clone
                                rset(wset).R(wuseful) = rset(wset).R(wr).Clone
                                rset(wset).R(wr) = rezx.Clone
                            End If
                        Next
                    Next

                    wuseful = 0
                    Dim rpos As Double
                    Dim nra As Integer
                    Dim lp As Long
                    ' When a reading's Pos equals the one before it, the later Pos is set to 0 so
                    ' the copy below drops it, and the earlier one keeps the average of the equal
                    ' values.
                    Do While wuseful < rset(wset).R.GetUpperBound(0)
                        wuseful = wuseful + 1

                        rpos = rset(wset).R(wuseful - 1).Pos
                        nra = 1
                        Do While rset(wset).R(wuseful).Pos = rset(wset).R(wuseful - 1).Pos And wuseful < rset(wset).R.GetUpperBound(0)
                            rpos = rpos + rset(wset).R(wuseful).Pos
                            rset(wset).R(wuseful).Pos = 0
                            lp = wuseful - 1
                            nra = nra + 1
                            wuseful = wuseful + 1
                        Loop
                        If nra > 1 Then
                            rset(wset).R(lp).Pos = rpos / nra
                        End If
                    Loop

                    ' Only readings with a non-zero Pos are kept, whether they were zeroed above
                    ' or read as 0. If none remain, wr stays -1 and the set ends with no readings.
                    Dim rz(rset(wset).R.GetUpperBound(0)) As ScannerReading
                    wr = -1
                    For wuseful = 0 To rset(wset).R.GetUpperBound(0)
                        If rset(wset).R(wuseful).Pos <> 0 Then
                            wr = wr + 1

                            rz(wr) = rset(wset).R(wuseful).Clone

                        End If
                    Next
                    For wuseful = 0 To wr
                        rset(wset).R(wuseful) = rz(wuseful).Clone
                    Next
                    ReDim Preserve rset(wset).R(wr)
                End If
            Next

        End If

        For wset As Integer = 1 To rset.GetUpperBound(0)
            rset(wset).name = "Scan " & wset
            rset(wset).timeRead = TimeLoad
            rset(wset).merged = False
            rset(wset).visible = True
        Next

        ' Offsets, reading distances and note coordinates are all multiplied by 1000 together,
        ' e.g. a distance of 2.35 becomes 2350; note x/y are filled from the scaled values.
        If checknotes Then
            For wset As Integer = 1 To rset.GetUpperBound(0)
                rset(wset).mvx = rset(wset).mvx * 1000
                rset(wset).mvy = rset(wset).mvy * 1000
                For wr = 0 To myub(rset(wset).R)
                    rset(wset).R(wr).mm = rset(wset).R(wr).mm * 1000
                Next
                For wr = 0 To myub(rset(wset).notes)
                    With rset(wset).notes(wr)
                        .x = .px * 1000
                        .y = .py * 1000
                        .py = .py * 1000
                        .px = .px * 1000
                        .Distance = .Distance * 1000
                    End With
                Next
            Next


        End If

        Return rset
    End Function
    ''' <summary>
    ''' Rotates PointToRotate about BasePoint by angle through MySin/MyCos, using the standard
    ''' counter-clockwise rotation matrix. The angle is passed straight to those two functions. The
    ''' point is cloned first, so every field other than X and Y carries over to the result.
    ''' </summary>
    Public Function RotatePoint(PointToRotate As MyPoint, BasePoint As MyPoint, angle As Single) As MyPoint

        Dim prez As MyPoint
        Dim sa As Single, ca As Single
        Dim xdif As Single, ydif As Single, xx As Single, yy As Single
        prez = PointToRotate.Clone
        sa = CSng(MySin(angle))
        ca = CSng(MyCos(angle))
        xdif = PointToRotate.X - BasePoint.X
        ydif = PointToRotate.Y - BasePoint.Y
        xx = xdif * ca - ydif * sa
        yy = xdif * sa + ydif * ca
        prez.X = xx + BasePoint.X
        prez.Y = yy + BasePoint.Y

        Return prez

    End Function
End Class
