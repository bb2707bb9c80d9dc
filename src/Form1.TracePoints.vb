' Turns lists of scanned points into straight-line geometry and sets up the view for drawing it.
' DefineEndOfLine sets endofline flags on the pr and pc points of every set.
' TransposePointsToCornerStart rotates a point list so that it starts at a break between lines,
' and TraceLinesLSPoints splits a list into least-square line runs, resolves their corners, and
' fills TracedLinePoints plus angle and dimension records in a copy of the given set.
' defineBoundaries and DefineBoundariesFromLines compute a bounding box from points or from long
' lines, then zoomfactor, ax and ay for PictureBox1. Where both are handled, CheckBox1 checked
' with CheckBox2 unchecked selects the pr points or LinesR; every other combination selects pc or
' LinesC.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marks which points end a line in every set from Sets(1) on, first on pr and then on pc with
    ''' identical rules. A point gets its flag from three tests: a jump in dist or pos, a long step
    ''' compared with the limit maxc, or a bend away from the line through the two points before it.
    ''' A later iteration can set or clear the flag of the previous point again, so a flag is final
    ''' only once i has moved two places past it.
    ''' </summary>
    Public Sub DefineEndOfLine()

        Dim d1, d2, e As Single
        Dim start, i As Integer
        Dim checkline As MyLine
        ' Sets(0) is never visited, here or in the pc pass below.
        For startsetofdata = 1 To Sets.GetUpperBound(0)
            With Sets(startsetofdata)
                start = Sets(startsetofdata).pr.GetUpperBound(0)
                ' i starts at 1, so pr(0) keeps whatever endofline value it already had.
                i = 1
                While i <= start
                    d1 = .pr(i - 1).dist
                    d2 = .pr(i).dist
                    ' e is taken from the dist values before d1 and d2 are reused for segment
                    ' lengths further down.
                    e = Math.Abs(d1 - d2)
                    If i > 1 Then
                        ' The reference line runs through the two points before pr(i), so the test
                        ' needs i of at least 2.
                        checkline = BuildLineFrom2Points(.pr(i - 1), .pr(i - 2))
                        If GetDistanceOfpointFromMyLine(.pr(i), checkline) > TraceMaxDist * 2 Then
                            ' A dist jump counts when it exceeds a quarter of the smaller dist:
                            ' for dist 100 and 130, e = 30 > 25, so pr(i) is flagged.
                            If (e > Math.Min(d1, d2) * 1 / 4) Or (.pr(i).pos - .pr(i - 1).pos) > 1600 Then
                                .pr(i).endofline = True
                            End If
                            Dim maxc As Single
                            ' The pos gap is scaled so that a gap of 2000 becomes 360, then MySin
                            ' of that is multiplied by the previous dist and by 7. A gap of 500
                            ' passes 90 to MySin.
                            maxc = Math.Abs((MySin((Math.Abs(.pr(i).pos - .pr(i - 1).pos)) / 2000 * 360) * .pr(i - 1).dist) * 7)
                            ' d1 and d2 now hold the lengths of the steps pr(i-2)→pr(i-1) and
                            ' pr(i-1)→pr(i), each tested against maxc.
                            d1 = Distance(.pr(i - 2).X, .pr(i - 2).Y, .pr(i - 1).X, .pr(i - 1).Y)
                            d2 = Distance(.pr(i - 1).X, .pr(i - 1).Y, .pr(i).X, .pr(i).Y)

                            If d2 > maxc Then
                                .pr(i).endofline = True
                            End If
                            If d1 > maxc Then
                                .pr(i - 1).endofline = True
                            End If
                        Else
                            ' A point on the reference line is first flagged, then cleared
                            ' together with pr(i-1) when the two steps have similar lengths. Only
                            ' this branch ever sets a flag to False.
                            .pr(i).endofline = True

                            d1 = Distance(.pr(i - 2).X, .pr(i - 2).Y, .pr(i - 1).X, .pr(i - 1).Y)
                            d2 = Distance(.pr(i - 1).X, .pr(i - 1).Y, .pr(i).X, .pr(i).Y)
                            ' Steps count as similar when the shorter one times 5 exceeds the
                            ' longer. For 10 and 40, 50 > 40 clears both flags. For 10 and 60, the
                            ' flags stay set.
                            If Math.Min(d2, d1) * 5 > Math.Max(d2, d1) Then
                                .pr(i).endofline = False
                                .pr(i - 1).endofline = False
                            End If
                            Dim maxc As Single
                            maxc = Math.Abs((MySin((Math.Abs(.pr(i).pos - .pr(i - 1).pos)) / 2000 * 360) * .pr(i - 1).dist) * 7)

                            If d2 > maxc Then
                                .pr(i).endofline = True
                            End If
                            If d1 > maxc Then
                                .pr(i - 1).endofline = True
                            End If
                        End If

                    Else
                        ' pr(1) always starts flagged, because there is no line of two earlier
                        ' points to test it against.
                        .pr(i).endofline = True
                    End If

                    i = i + 1
                End While
            End With
        Next
        ' Same rules as the pr pass above, applied to the pc points of each set.
        For startsetofdata = 1 To Sets.GetUpperBound(0)
            With Sets(startsetofdata)
                start = Sets(startsetofdata).pc.GetUpperBound(0)
                i = 1
                While i <= start
                    d1 = .pc(i - 1).dist
                    d2 = .pc(i).dist
                    e = Math.Abs(d1 - d2)

                    If i > 1 Then
                        checkline = BuildLineFrom2Points(.pc(i - 1), .pc(i - 2))
                        If GetDistanceOfpointFromMyLine(.pc(i), checkline) > TraceMaxDist * 2 Then
                            If (e > Math.Min(d1, d2) * 1 / 4) Or (.pc(i).pos - .pc(i - 1).pos) > 1600 Then
                                .pc(i).endofline = True
                            End If
                            Dim maxc As Single
                            maxc = Math.Abs((MySin((Math.Abs(.pc(i).pos - .pc(i - 1).pos)) / 2000 * 360) * .pc(i - 1).dist) * 7)
                            d1 = Distance(.pc(i - 2).X, .pc(i - 2).Y, .pc(i - 1).X, .pc(i - 1).Y)
                            d2 = Distance(.pc(i - 1).X, .pc(i - 1).Y, .pc(i).X, .pc(i).Y)

                            If d2 > maxc Then
                                .pc(i).endofline = True
                            End If
                            If d1 > maxc Then
                                .pc(i - 1).endofline = True
                            End If
                        Else
                            .pc(i).endofline = True

                            d1 = Distance(.pc(i - 2).X, .pc(i - 2).Y, .pc(i - 1).X, .pc(i - 1).Y)
                            d2 = Distance(.pc(i - 1).X, .pc(i - 1).Y, .pc(i).X, .pc(i).Y)
                            If Math.Min(d2, d1) * 5 > Math.Max(d2, d1) Then
                                .pc(i).endofline = False
                                .pc(i - 1).endofline = False
                            End If
                            Dim maxc As Single
                            maxc = Math.Abs((MySin((Math.Abs(.pc(i).pos - .pc(i - 1).pos)) / 2000 * 360) * .pc(i - 1).dist) * 7)

                            If d2 > maxc Then
                                .pc(i).endofline = True
                            End If
                            If d1 > maxc Then
                                .pc(i - 1).endofline = True
                            End If
                        End If

                    Else
                        .pc(i).endofline = True
                    End If
                    i = i + 1
                End While
            End With
        Next

    End Sub
    ''' <summary>
    ''' Rotates the point list in place so that it starts where a straight run ends. The code fits
    ''' the first run of at least three points, then walks backward from the end while trailing
    ''' points still lie on that run. The trailing points are then moved to the front.
    ''' </summary>
    Public Sub TransposePointsToCornerStart(ByRef qoriginal() As MyPoint)
        Dim q() As MyPoint
        ' All work happens on a copy. A Nothing list stays Nothing, because q?.Clone passes
        ' Nothing through.
        q = qoriginal?.Clone
        If Not q Is Nothing Then
            If q.GetUpperBound(0) > 1 Then

                Dim lastpoinofline As Integer
                Dim dd As Single
                Dim Gline, FirstLine As MyLine

                Dim B_ As Integer
                Dim A_ As Integer
                Dim B2 As Integer

                B2 = q.GetUpperBound(0)

                Dim Lines() As MyLine
                ReDim Lines(0)
                Dim nol As Integer = -1

                If B2 >= 2 Then
                    B_ = 1
                    A_ = 0
                    Dim done As Boolean = False
                    ' Grows a window A_..B_ one point at a time until a point falls off its fitted
                    ' line, or until the end of the list is reached.
                    While B_ < B2 And Not done
                        Gline = GetLeastSquareLine(q, A_, B_)
                        B_ = B_ + 1
                        dd = GetDistanceOfpointFromMyLine(q(B_), Gline)
                        ' While the new point fits, the window start is dropped if it no longer
                        ' lies within TraceMaxDist of the fit. This keeps the window on one
                        ' straight stretch.
                        If dd < TraceMaxDist Then
                            dd = GetDistanceOfpointFromMyLine(q(A_), Gline)
                            If dd > TraceMaxDist Then A_ = A_ + 1
                        Else

                            ' A break only ends the search when the run covers at least three
                            ' index steps. A shorter run is discarded, and the window restarts at
                            ' the point before the break.
                            If B_ - A_ >= 3 Then
                                Gline = GetLeastSquareLine(q, A_, B_ - 1)
                                done = True
                                lastpoinofline = B_ - 1
                                nol = nol + 1
                                ReDim Preserve Lines(nol)
                                Lines(nol) = Gline

                            End If
                            A_ = B_ - 1
                        End If
                    End While
                    done = False
                    B_ = -1
                    ' Walks backward from the last point, q(B2), while the points still lie within
                    ' TraceMaxDist of the first run, and stops at the start of the list.
                    While Not done And B2 + 1 + B_ > 0
                        dd = GetDistanceOfpointFromMyLine(q(B2 + 1 + B_), Gline)
                        If dd < TraceMaxDist Then
                            B_ = B_ - 1
                            Gline = GetLeastSquareLine(q, B_, lastpoinofline)
                        Else
                            done = True
                            B_ = B_ + 1
                        End If
                    End While

                    ' B_ < 0 means at least one point at the end of the list lies on the first run
                    ' and belongs before q(0).
                    If B_ < 0 Then
                        'we need to go back to check which line is close to next point
                        'firstline=least square from B2+1+b_-3 to B2+b_
                        FirstLine = GetLeastSquareLine(q, B2 + 1 + B_ - 3, B2 + B_)
                        Dim d1, d2 As Single
                        ' The boundary point q(B2+1+B_) is compared against the four points before
                        ' it and against the first run. If it fits the four points better, it
                        ' stays at the end of the list.
                        d1 = GetDistanceOfpointFromMyLine(q(B2 + 1 + B_), FirstLine)
                        d2 = GetDistanceOfpointFromMyLine(q(B2 + 1 + B_), Gline)
                        If d1 < d2 Then B_ = B_ + 1
                        ' ReDim without Preserve empties q before it is refilled from qoriginal.
                        ReDim q(qoriginal.GetUpperBound(0))

                        If B_ <= -1 Then
                            nol = 0
                            ' The trailing points go first, then the list from qoriginal(0). For
                            ' B2 = 9 and B_ = -2 the order becomes q(0)=qoriginal(8),
                            ' q(1)=qoriginal(9), q(2..9)=qoriginal(0..7).
                            While B_ < 0
                                q(nol) = qoriginal(B2 + B_ + 1)
                                B_ = B_ + 1
                                nol = nol + 1
                            End While
                            While nol <= B2
                                q(nol) = qoriginal(B_)
                                nol = nol + 1
                                B_ = B_ + 1
                            End While

                        End If
                    End If

                End If
            End If
        End If
        ' Writes the copy back, so the caller's array is replaced even when it was not rotated.
        qoriginal = q?.Clone
    End Sub


    ''' <summary>
    ''' Sets pmin and pmax to the bounding box of the displayed point kind over Sets(1) onward. With
    ''' setzoom it then fits that box into PictureBox1.
    ''' </summary>
    Public Sub defineBoundaries(Optional setzoom As Boolean = True)
        If IsNothing(Sets) = False Then
            ' Sentinels of ±100000 are replaced by the first point. With no points at all, pmin
            ' stays above pmax, and the zoom step below is skipped.
            pmin.X = 100000
            pmin.Y = 100000
            pmax.X = (-100000)
            pmax.Y = (-100000)

            If CheckBox1.Checked And CheckBox2.Checked = False Then
                For k = 1 To Sets.GetUpperBound(0)
                    For l = 0 To Sets(k).pr.GetUpperBound(0)
                        With Sets(k).pr(l)
                            If pmin.X > .X Then pmin.X = .X
                            If pmin.Y > .Y Then pmin.Y = .Y
                            If pmax.X < .X Then pmax.X = .X
                            If pmax.Y < .Y Then pmax.Y = .Y
                        End With
                    Next
                Next
            Else
                For k = 1 To Sets.GetUpperBound(0)
                    For l = 0 To Sets(k).pc.GetUpperBound(0)
                        With Sets(k).pc(l)
                            If pmin.X > .X Then pmin.X = .X
                            If pmin.Y > .Y Then pmin.Y = .Y
                            If pmax.X < .X Then pmax.X = .X
                            If pmax.Y < .Y Then pmax.Y = .Y
                        End With
                    Next
                Next


            End If
        End If
        If setzoom Then
            FactorForCircleRadius = 0.4
            ' When Sets is Nothing, pmin and pmax keep their previous values but are still used
            ' here. A box 0.1 or less wide or tall leaves the zoom unchanged.
            If pmax.X - pmin.X > 0.1 And pmax.Y - pmin.Y > 0.1 Then
                ' The smaller of the two scales is used, with 20 pixels of margin in total. For a
                ' 820×620 box and points spanning 400×200 the scales are 2 and 3, so zoomfactor =
                ' 2 and ax = 410 - 400 = 10, which centres the box.
                zoomfactor = (PictureBox1.Width - 20) / (pmax.X - pmin.X)
                Dim b As Single
                b = (PictureBox1.Height - 20) / (pmax.Y - pmin.Y)
                If b < zoomfactor Then zoomfactor = b
                ax = PictureBox1.Width / 2 - (pmax.X + pmin.X) * zoomfactor / 2
                ay = PictureBox1.Height / 2 - (pmax.Y + pmin.Y) * zoomfactor / 2
            End If
        End If
    End Sub
    ''' <summary>
    ''' Computes a padded bounding box from the long traced lines of every set and always stores it
    ''' in cropx1..cropy2. With setzoom it also fits PictureBox1 to that box.
    ''' </summary>
    Public Sub DefineBoundariesFromLines(Optional setzoom As Boolean = False)
        Dim x1, y1, x2, y2 As Single
        x1 = 100000
        y1 = 100000
        x2 = (-100000)
        y2 = (-100000)
        If IsNothing(Sets) = False Then
            For k = 0 To Sets.GetUpperBound(0)
                If CheckBox1.Checked And CheckBox2.Checked = False Then
                    If IsNothing(Sets(k).LinesR) = False Then
                        For Each l In Sets(k).LinesR
                            ' Only lines spanning more than 7 point indices whose endpoints lie
                            ' more than 600 apart count. Both endpoints of such a line widen the
                            ' box.
                            If l.last - l.first > 7 And Distance(l.x1, l.y1, l.x2, l.y2) > 600 Then
                                If l.x1 < x1 Then x1 = l.x1
                                If l.x2 < x1 Then x1 = l.x2
                                If l.y1 < y1 Then y1 = l.y1
                                If l.y2 < y1 Then y1 = l.y2
                                If l.x1 > x2 Then x2 = l.x1
                                If l.x2 > x2 Then x2 = l.x2
                                If l.y2 > y2 Then y2 = l.y2
                                If l.y1 > y2 Then y2 = l.y1
                            End If
                        Next
                    End If
                Else
                    If IsNothing(Sets(k).LinesC) = False Then
                        For Each l In Sets(k).LinesC
                            If l.last - l.first > 7 And Distance(l.x1, l.y1, l.x2, l.y2) > 600 Then
                                If l.x1 < x1 Then x1 = l.x1

                                If l.x2 < x1 Then x1 = l.x2
                                If l.y1 < y1 Then y1 = l.y1
                                If l.y2 < y1 Then y1 = l.y2
                                If l.x1 > x2 Then x2 = l.x1
                                If l.x2 > x2 Then x2 = l.x2
                                If l.y2 > y2 Then y2 = l.y2
                                If l.y1 > y2 Then y2 = l.y1
                            End If
                        Next
                    End If
                End If
            Next
        End If
        ' Pads by 200 on each side: a line from x 1000 to 3000 gives crop x 800..3200. With no
        ' qualifying line, x1 ends above x2, so the zoom is skipped but the crop values are still
        ' written.
        x1 = x1 - 200
        y1 = y1 - 200
        x2 = x2 + 200
        y2 = y2 + 200

        If setzoom Then
            FactorForCircleRadius = 0.4
            If x2 - x1 > 0.1 AndAlso y2 - y1 > 0.1 Then
                zoomfactor = Math.Min((PictureBox1.Width - 20) / (x2 - x1), (PictureBox1.Height - 20) / (y2 - y1))
                ax = PictureBox1.Width / 2 - (x2 + x1) * zoomfactor / 2
                ay = PictureBox1.Height / 2 - (y2 + y1) * zoomfactor / 2
            End If
        End If
        cropx1 = x1
        cropy1 = y1
        cropx2 = x2
        cropy2 = y2

    End Sub


    ''' <summary>
    ''' Builds a copy of initial whose pc, trpc, LinesC, angC and DimC describe q as least-square
    ''' lines. A first walk cuts q into runs at corners. A few passes then move shared points
    ''' between neighbouring lines. Corners become intersection points in TracedLinePoints, and
    ''' angle and dimension records come from lines whose ends meet exactly.
    ''' </summary>
    Public Function TraceLinesLSPoints(ByVal initial As SetsOfData, ByVal q() As MyPoint) As SetsOfData
        '------ from set of points q create corresponding lines, angles and dimensions
        Dim L2, Gline, FirstLine As MyLine
        Dim Lines() As MyLine
        ReDim Lines(0)
        Dim lastpoinofline As Integer
        Dim d1, d2 As Single
        Dim lp, dt As Single
        Dim Dimensions(0) As StDimension
        Dim Angledim(0) As StAngleDimension
        Dim CenterPoint, ExpectedCenter As Drawing.PointF
        Dim dfl, dmaxl As Single
        Dim B, B_, B2 As Integer
        Dim A_, A, A2, c As Integer
        Dim starla, endangle As Single
        Dim corinpairedline As Boolean
        ' Fields not assigned at the end of this function come unchanged from the clone of
        ' initial.
        TraceLinesLSPoints = initial.Clone

        If IsNothing(q) = False Then '--- quality control to avoid errors in scanning//---

            ' lastpoinofline counts stored lines minus one, so -1 means none yet. It decides both
            ' the later stages and what ends up in trpc.
            lastpoinofline = -1

            A = 1
            A_ = 0
            B2 = q.GetUpperBound(0)
            Dim done As Boolean
            done = False
            If B2 >= 2 Then '----------- We have enough points (at least 3 points!//--------

                ' A_ is the start of the current run and A its candidate end. Each step tests q(A)
                ' against the fit over A_..A and against the same fit without its first point.
                While A < B2
                    Dim checkline As Boolean
                    checkline = False

                    Gline = GetLeastSquareLine(q, A_, A)
                    L2 = GetLeastSquareLine(q, A_ + 1, A)
                    A = A + 1
                    ' The look-ahead line over the next five points q(A+1..A+5) is only built when
                    ' enough points remain.
                    If A < B2 - 5 Then
                        FirstLine = GetLeastSquareLine(q, A + 1, A + 5)
                        checkline = True
                    End If
                    ' Entering a different nonzero inPairedLineSet group counts as a corner.
                    If Not q(A).inPairedLineSet = q(A - 1).inPairedLineSet And q(A).inPairedLineSet <> 0 Then
                        corinpairedline = True
                    Else
                        corinpairedline = False
                    End If

                    Dim dnf1, dnf2, dnext As Single
                    d1 = GetDistanceOfpointFromMyLine(q(A), Gline)
                    d2 = GetDistanceOfpointFromMyLine(q(A_), Gline)
                    dnf1 = GetDistanceOfpointFromMyLine(q(A), L2)

                    dnf2 = GetDistanceOfpointFromMyLine(q(A_), L2)
                    dnext = GetDistanceOfpointFromMyLine(q(A), FirstLine)
                    If checkline And dnext < TraceMaxDist * 2 And dnext < d1 Then
                        ' Comparing unit vectors instead of raw angles avoids the 0/2π wrap of
                        ' MyAtan2Rads: headings of 359° and 1° give vectors only about 0.035
                        ' apart.
                        starla = MyAtan2Rads(q(Gline.first), q(Gline.last))
                        endangle = MyAtan2Rads(q(A + 1), q(A + 4))

                        ' The two unit directions lie 0.68 apart when they differ by about 40 degrees.
                        ExpectedCenter.X = Math.Cos(starla)
                        ExpectedCenter.Y = Math.Sin(starla)
                        CenterPoint.X = Math.Cos(endangle)
                        CenterPoint.Y = Math.Sin(endangle)
                        If Distance(ExpectedCenter.X, ExpectedCenter.Y, CenterPoint.X, CenterPoint.Y) > 0.68 Then
                            corinpairedline = True
                        End If
                    End If

                    ' A point far from both fits is a corner. If it only fits once the run's first
                    ' point is dropped, that point is discarded, and later tests use the L2
                    ' distances.
                    If dnf1 > TraceMaxDist * 2 And d1 > TraceMaxDist * 2 And corinpairedline = False Then
                        corinpairedline = True
                    ElseIf dnf1 < TraceMaxDist * 2 And dnf2 > TraceMaxDist * 2 Then
                        A_ = A_ + 1
                        d1 = dnf1
                        d2 = GetDistanceOfpointFromMyLine(q(A_), L2)
                    End If
                    If corinpairedline = False Then
                        ' A fitting point extends the run, and the run start is shed once it sits
                        ' more than TraceMaxDist off the fit. A point beyond twice TraceMaxDist is
                        ' a corner.
                        If d1 < TraceMaxDist * 2 Then

                            If d2 > TraceMaxDist Then
                                A_ = A_ + 1

                            End If
                        Else

                            corinpairedline = True
                        End If
                    End If

                    ' Points of one nonzero paired group are never split between lines, whichever
                    ' test called the corner.
                    If corinpairedline And q(A).inPairedLineSet = q(A - 1).inPairedLineSet And q(A).inPairedLineSet <> 0 Then
                        corinpairedline = False

                    End If
                    If corinpairedline Then
                        ' A corner closes the run A_..A-1 only when it holds at least three
                        ' points. Otherwise A_ stays, and the short run keeps growing past the
                        ' corner.
                        If A - A_ > 2 Then
                            lastpoinofline = lastpoinofline + 1

                            ReDim Preserve Lines(lastpoinofline)
                            Gline = GetLeastSquareLine(q, A_, A - 1)
                            Lines(lastpoinofline) = Gline
                            A_ = A
                        End If
                    End If

                End While

                ' The last open run, which ends at q(B2), is stored only with at least four
                ' points.
                If A - A_ >= 3 Then

                    Gline = GetLeastSquareLine(q, A_, A)


                    lastpoinofline = lastpoinofline + 1

                    ReDim Preserve Lines(lastpoinofline)
                    Lines(lastpoinofline) = Gline
                End If


            End If
            If lastpoinofline >= 1 Then

                ' Nine passes, each moving at most one shared point per pair of lines. Pairs are
                ' taken from Lines(0) and Lines(1) onwards.
                For c = 1 To 9
                    A = -1
                    While A < lastpoinofline - 1
                        A = A + 1
                        B = Lines(A).first
                        B2 = Lines(A).last
                        B_ = Lines(A + 1).first
                        A2 = Lines(A + 1).last
                        ' Only neighbours that share their boundary index are refined, and only
                        ' while the later line keeps at least three steps beyond it.
                        If B2 = B_ And A2 - B_ >= 3 And A2 - B_ >= 3 Then
                            Dim line1, line2 As MyLine
                            line1 = GetLeastSquareLine(q, B, B2 - 1)
                            line2 = GetLeastSquareLine(q, B_ + 1, A2)
                            d1 = GetDistanceOfpointFromMyLine(q(Lines(A).last), line1)
                            d2 = GetDistanceOfpointFromMyLine(q(Lines(A).last), line2)
                            ' The shared point goes to the line whose fit without it lies closer.
                            ' Each line is then refitted over its new range.
                            If d2 < d1 Then
                                Lines(A).last = Lines(A).last - 1
                                ' A line left spanning one index or fewer is removed and later
                                ' lines shift down, which also shortens the loop bound.
                                If Lines(A).last - Lines(A).first > 1 Then
                                    Gline = GetLeastSquareLine(q, Lines(A).first, Lines(A).last)
                                    Lines(A) = Gline
                                Else
                                    'remove line
                                    For ri = A To lastpoinofline - 1
                                        Lines(ri) = Lines(ri + 1)
                                    Next
                                    lastpoinofline = lastpoinofline - 1
                                    ReDim Preserve Lines(lastpoinofline)
                                End If
                            Else


                                Lines(A + 1).first = Lines(A + 1).first + 1
                                Gline = GetLeastSquareLine(q, Lines(A + 1).first, Lines(A + 1).last)
                                Lines(A + 1) = Gline
                            End If
                        End If
                    End While


                Next


            End If

            If lastpoinofline > -1 Then

                'Build Tracedpoints
                ReDim TracedLinePoints(q.GetUpperBound(0) + 2)
                Dim Li As Integer
                Li = 0
                B2 = Lines.GetUpperBound(0)
                B_ = q.GetUpperBound(0)
                Dim lastpointofline As Boolean
                lastpointofline = False
                Dim OverwriteNodeValue As Boolean
                Dim C2, C_, BB As Integer
                Dim newpoint, IP As MyPoint

                ' Points before the first line are copied unchanged. Li then indexes the last
                ' written entry.
                Li = Lines(0).first - 1

                For n = 0 To Li
                    TracedLinePoints(n) = q(n).Clone
                Next

                For n = 0 To B2 - 1
                    C2 = n
                    C_ = n + 1
                    If C_ > B2 Then C_ = 0
                    ' The first point of a line is only added when the previous step did not
                    ' already end with this line's start.
                    If lastpointofline = False Then
                        Li = Li + 1
                        TracedLinePoints(Li) = q(Lines(C2).first).Clone

                    End If

                    ' Consecutive lines, or a last line that wraps to q(0), get a candidate corner
                    ' at their intersection IP.
                    If Lines(C2).last = Lines(C_).first - 1 Or (Lines(C2).last = B_ And Lines(C_).first = 0) Then
                        lastpointofline = False
                        IP = IntersectionOfMylines(Lines(C2), Lines(C_))
                        ' The candidate is checked against the ray from the set's mvx, mvy through
                        ' IP, crossed with the chord between the two boundary points.
                        newpoint.X = Sets(q(Lines(C2).last).inset).mvx
                        newpoint.Y = Sets(q(Lines(C2).last).inset).mvy

                        Gline = BuildLineFrom2Points(newpoint, IP)
                        L2 = BuildLineFrom2Points(q(Lines(C2).last), q(Lines(C_).first))

                        Dim ipnf As MyPoint
                        ipnf = IntersectionOfMylines(L2, Gline)
                        lp = Distance(ipnf, q(Lines(C2).last))
                        dfl = Distance(ipnf, q(Lines(C_).first))
                        dmaxl = Distance(q(Lines(C2).last), q(Lines(C_).first))
                        dt = Distance(IP, ipnf)
                        OverwriteNodeValue = False
                        ' IP is accepted when the ray meets the chord between its ends, lp + dfl ≈
                        ' dmaxl, and IP lies within twice the chord length of that crossing. For a
                        ' chord of 10, hits at 4 and 6 pass, but 12 and 2 give 14, which is
                        ' rejected.
                        If Math.Abs(dmaxl - dfl - lp) < 0.5 And dt < dmaxl * 2 Then
                            OverwriteNodeValue = True

                        End If

                        If OverwriteNodeValue Then
                            lastpointofline = True
                            Li = Li + 1
                            Lines(C2).x2 = IP.X
                            Lines(C2).y2 = IP.Y
                            Lines(C_).x1 = IP.X
                            Lines(C_).y1 = IP.Y

                            TracedLinePoints(Li) = IP
                            If C_ = 0 Then TracedLinePoints(0) = IP : Lines(0).x1 = IP.X : Lines(0).y1 = IP.Y
                        Else
                            ' A rejected corner keeps both lines' own endpoints, with the next
                            ' line's start taking the endofline flag of its first raw point.
                            Li = Li + 1
                            TracedLinePoints(Li).X = Lines(C2).x2
                            TracedLinePoints(Li).Y = Lines(C2).y2

                            Li = Li + 1
                            TracedLinePoints(Li).X = Lines(C_).x1
                            TracedLinePoints(Li).Y = Lines(C_).y1
                            TracedLinePoints(Li).endofline = q(Lines(C_).first).endofline
                            lastpointofline = True

                        End If


                    Else

                        ' Lines sharing a point always meet at their intersection. The shared
                        ' point then stays only with the line it lies closer to.
                        If Lines(C2).last = Lines(C_).first Then
                            lastpointofline = True
                            IP = IntersectionOfMylines(Lines(C2), Lines(C_))
                            Li = Li + 1
                            Lines(C2).x2 = IP.X
                            Lines(C2).y2 = IP.Y
                            Lines(C_).x1 = IP.X
                            Lines(C_).y1 = IP.Y
                            TracedLinePoints(Li) = IP

                            Dim r1, r2 As Single
                            r1 = GetDistanceOfpointFromMyLine(q(Lines(C2).last), Lines(C2))
                            r2 = GetDistanceOfpointFromMyLine(q(Lines(C2).last), Lines(C_))
                            If r1 < r2 Then
                                Lines(C_).first = Lines(C_).first + 1
                            Else
                                Lines(C2).last = Lines(C2).last - 1
                            End If

                        Else

                            Li = Li + 1
                            TracedLinePoints(Li).X = Lines(C2).x2
                            TracedLinePoints(Li).Y = Lines(C2).y2


                            ' A gap between lines is kept as raw points between the two fitted
                            ' endpoints.
                            For BB = Lines(C2).last + 1 To Lines(C_).first - 1
                                Li = Li + 1
                                TracedLinePoints(Li) = q(BB).Clone

                            Next


                            Li = Li + 1
                            TracedLinePoints(Li).X = Lines(C_).x1
                            TracedLinePoints(Li).Y = Lines(C_).y1
                            TracedLinePoints(Li).endofline = q(Lines(C_).first).endofline
                            lastpointofline = True

                        End If

                    End If

                Next

                ' Raw points from the last line's end index through the end of q close the traced
                ' list.
                For n = Lines(B2).last To B_
                    Li = Li + 1
                    TracedLinePoints(Li) = q(n).Clone

                Next

                ' The array was sized with spare room, and this trims it to the entries actually
                ' written.
                ReDim Preserve TracedLinePoints(Li)

                'reset min and max before we check if linepoint lies on a line or is spurious point
                For A = 0 To B2
                    ' Starting at -1000 makes the first distance always replace it.
                    With Lines(A)
                        .maxDeviation = -1000
                    End With

                    ' Records for each line its worst-fitting point: the distance, the point
                    ' projected onto the line, and its index in q.
                    For B = Lines(A).first To Lines(A).last
                        Dim dc As Double
                        dc = GetDistanceOfpointFromMyLine(q(B), Lines(A))
                        If dc > Lines(A).maxDeviation Then
                            Lines(A).maxDeviation = dc
                            Lines(A).maxdevPoint = ProjectPointToLine(q(B).X, q(B).Y, Lines(A).a, Lines(A).b, B)
                            Lines(A).PindexMaxDev = B
                        End If
                    Next
                Next

                '----------------------------------- build ANG and ENDS from lines

                If IsNothing(Dimensions) Then ReDim Dimensions(100)
                If IsNothing(Angledim) Then ReDim Angledim(100)
                Dim nod, noa, Ad, Dd As Integer
                ' Dimensions and Angledim start with one element each, so the IsNothing checks do
                ' not fire and nod, noa start at 0. Ad and Dd count the used entries.
                nod = Dimensions.GetUpperBound(0)
                noa = Angledim.GetUpperBound(0)
                Ad = -1
                Dd = -1
                For Ai = 0 To Lines.GetUpperBound(0) - 1
                    With Lines(Ai)
                        ' Exact equality only holds where a corner was written to both lines, so
                        ' only joined lines get an angle record.
                        If .x2 = Lines(Ai + 1).x1 And .y2 = Lines(Ai + 1).y1 Then
                            Ad = Ad + 1
                            ' Angledim grows in blocks of 50 once it comes within 10 of its end,
                            ' while Dimensions grows one entry at a time.
                            If Ad + 10 > Angledim.GetUpperBound(0) Then ReDim Preserve Angledim(Ad + 49)
                            With Angledim(Ad)
                                .line1 = Ai
                                .line2 = Ai + 1
                                .xc = Lines(Ai).x2
                                .yc = Lines(Ai).y2

                            End With
                            ' A line gets a dimension when both its ends are joined corners, or,
                            ' for the first line, when it starts at q(0).
                            If Ai > 0 Then
                                If Lines(Ai).x1 = Lines(Ai - 1).x2 And Lines(Ai).y1 = Lines(Ai - 1).y2 Then
                                    Dd = Dd + 1
                                    If nod < Dd Then ReDim Preserve Dimensions(Dd)

                                    Call BuildDimensionFromPoints(Dimensions(Dd), Lines(Ai).x1, Lines(Ai).y1, Lines(Ai).x2, Lines(Ai).y2)

                                End If
                            ElseIf Ai = 0 And Lines(Ai).first = 0 Then
                                Dd = Dd + 1
                                If nod < Dd Then ReDim Preserve Dimensions(Dd)
                                Call BuildDimensionFromPoints(Dimensions(Dd), Lines(Ai).x1, Lines(Ai).y1, Lines(Ai).x2, Lines(Ai).y2)

                            End If
                        End If



                    End With
                Next
                ' The last line is dimensioned whenever it ends at the last point of q, whether or
                ' not its start is a corner.
                If Lines(B2).last = q.GetUpperBound(0) Then
                    Dd = Dd + 1
                    If nod < Dd Then ReDim Preserve Dimensions(Dd)
                    Call BuildDimensionFromPoints(Dimensions(Dd), Lines(B2).x1, Lines(B2).y1, Lines(B2).x2, Lines(B2).y2)

                End If
                If Lines(B2).x2 = Lines(0).x1 And Lines(B2).y2 = Lines(0).y1 Then
                    Ad = Ad + 1
                    If noa < Ad Then ReDim Preserve Angledim(Ad)
                    With Angledim(Ad)
                        .line1 = B2
                        .line2 = 0
                        .xc = Lines(0).x1
                        .yc = Lines(0).y1
                    End With
                End If
                ' Trims both arrays to the used counts. With nothing found they keep one entry, or
                ' none when the counter is still -1.
                ReDim Preserve Angledim(Ad)
                ReDim Preserve Dimensions(Dd)

            End If
        End If
        ' When no line was found, TracedLinePoints is not rebuilt, so trpc gets the points
        ' themselves.
        TraceLinesLSPoints.pc = q
        TraceLinesLSPoints.mvx = 0.00!
        TraceLinesLSPoints.mvy = 0!
        TraceLinesLSPoints.angC = Angledim
        TraceLinesLSPoints.trpc = If(lastpoinofline > -1 And Not IsNothing(q), TracedLinePoints, q?.Clone)
        ' When no line was found, LinesC gets the single default element that Lines was created
        ' with.
        TraceLinesLSPoints.LinesC = Lines
        TraceLinesLSPoints.DimC = Dimensions

    End Function
    ''' <summary>
    ''' Direction from p1 to p2 in radians, shifted into 0..2π: a step of (0,-1) gives 3π/2 instead
    ''' of -π/2.
    ''' </summary>
    Public Function MyAtan2Rads(p1 As MyPoint, p2 As MyPoint) As Double

        MyAtan2Rads = Math.Atan2(p2.Y - p1.Y, p2.X - p1.X)
        If MyAtan2Rads < 0 Then MyAtan2Rads = Math.PI * 2 + MyAtan2Rads

    End Function
    ''' <summary>
    ''' Same direction as MyAtan2Rads but in degrees 0..360: a step of (1,-1) gives 315.
    ''' </summary>
    Public Function MyAtan2Degrees(p1 As MyPoint, p2 As MyPoint) As Double

        MyAtan2Degrees = Math.Atan2(p2.Y - p1.Y, p2.X - p1.X)
        If MyAtan2Degrees < 0 Then MyAtan2Degrees = Math.PI * 2 + MyAtan2Degrees
        MyAtan2Degrees = MyAtan2Degrees * 180 / Math.PI

    End Function
    ''' <summary>
    ''' Coordinate form of the degree version, with the same 0..360 range.
    ''' </summary>
    Public Function MyAtan2Degrees(p1x As Double, p1y As Double, p2x As Double, p2y As Double) As Double

        MyAtan2Degrees = Math.Atan2(p2y - p1y, p2x - p1x)
        If MyAtan2Degrees < 0 Then MyAtan2Degrees = Math.PI * 2 + MyAtan2Degrees
        MyAtan2Degrees = MyAtan2Degrees * 180 / Math.PI

    End Function


End Class
