' Turns each set's ordered scan points into straight segments by incremental least-squares
' fitting, joins neighbouring segments at their intersections, and stores the resulting polyline,
' dimension records and corner records back on the set. TraceLinesLS runs once per set for the PR
' points and once for the PC points, using GetLeastSquareLine, GetDistanceOfpointFromMyLine and
' IntersectionOfMylines. It fills the form fields Dimensions and angleDim before handing them to
' the set. MergeVisibleSets gathers the LinesC segments of visible sets and pairs the adjacent
' ones. It averages their direction differences through ComputeOptimalRotationAngle and rotates
' set 2 by the result. The remaining helpers rotate points, normalise angles and measure lines,
' and the control handlers rebuild data or redraw.
Imports System.Collections.Concurrent
Imports System.Deployment.Internal
Imports System.Math
Imports System.Net.Mail


Partial Public Class Form1
    Inherits Form

#Region "Lines"

    ''' <summary>
    ''' Does nothing when Sets is Nothing or TraceMaxDist is not positive, since TraceMaxDist is the
    ''' tolerance for every fit test below. Each unmerged set is processed twice: pass 1 on PR
    ''' stores into LinesR, trpr, DimR and angR, and pass 2 on PC stores into LinesC, trpc, DimC and
    ''' angC.
    ''' </summary>
    Public Sub TraceLinesLS()

        If Not IsNothing(Sets) Then
            If TraceMaxDist > 0 Then
                ' Index 0 of Sets is skipped; processing starts at set 1.
                For C = 1 To Sets.GetUpperBound(0)
                    If Sets(C).merged = False Then 'merged data YET not determined

                        Dim th2 As Single
                        Dim cp5 As MyPoint
                        ' cp5 is the set's centre (mvx, mvy); the angle tests below measure
                        ' directions around it to decide whether an intersection lies between two
                        ' segment ends.
                        cp5.X = Sets(C).mvx
                        cp5.Y = Sets(C).mvy
                        For CC As Integer = 1 To 2

                            Dim pp() As MyPoint
                            If CC = 1 Then
                                pp = Sets(C).PR.Clone
                            Else
                                pp = Sets(C).PC.Clone
                            End If

                            ' ll collects the fitted segments and mm is its last used index, -1
                            ' while none is found. Because ll is created with one default element,
                            ' ll(0) exists even when no segment is fitted.
                            Dim ll(0) As MyLine
                            Dim llll As MyLine
                            Dim lllll As MyLine
                            Dim mm As Integer = -1
                            ' Pstart and i bound the candidate segment pp(Pstart..i); i is the
                            ' newest point being tested.
                            Dim i As Integer = 1, Pstart As Integer = 0
                            Dim Pend As Integer = pp.GetUpperBound(0)
                            Dim L1 As MyLine, L2 As MyLine

                            ' Fewer than three points cannot form a segment, so such lists leave
                            ' mm at -1.
                            If Pend >= 2 Then

                                Do While i < Pend

                                    ' At the very start, a pos gap above 45 between points 1 and 2
                                    ' drops point 0, so the first candidate begins at point 1 with
                                    ' i at 2.
                                    If Pstart = 0 And i = 1 Then
                                        If pp(2).pos - pp(1).pos > 45 Then
                                            Pstart = Pstart + 1
                                            i = i + 1
                                        End If
                                    End If


                                    ' On a fresh three-point candidate, a first step more than
                                    ' four times the latest step marks the first point as a stray
                                    ' when either of the first two points ends a line. For
                                    ' example, steps of 100 and 20 (100 > 80) drop pp(Pstart).
                                    If i - Pstart = 2 Then
                                        Dim d1, d2 As Single
                                        d1 = Distance(pp(Pstart), pp(Pstart + 1))
                                        d2 = Distance(pp(i), pp(i - 1))
                                        If d1 > d2 * 4 Then
                                            If pp(Pstart).endofline = True Or pp(Pstart + 1).endofline = True Then
                                                Pstart = Pstart + 1
                                            End If
                                        End If
                                    End If

                                    ' L1 fits the current candidate and L2 the same candidate
                                    ' extended by the next point, so each pass decides whether the
                                    ' new pp(i) may join.
                                    L1 = GetLeastSquareLine(pp, Pstart, i)
                                    i = i + 1
                                    L2 = GetLeastSquareLine(pp, Pstart, i)
                                    Dim CTEst As Boolean
                                    CTEst = False
                                    ' Cut test for candidates of at least three spans whose newest
                                    ' pos step is below 2. The segment ends when the average
                                    ' distance reported for L2 over Pstart..i exceeds four times
                                    ' that for L1, and L1's value is above 1.
                                    If (i - Pstart >= 3) AndAlso pp(i).pos - pp(i - 1).pos < 2 Then
                                        th2 = AverDistanceFromLine(L1, pp, i, Pstart)
                                        If (AverDistanceFromLine(L2, pp, i, Pstart) > 4 * th2) And (th2 > 1) Then CTEst = True
                                    End If
                                    If i > 1 Then
                                        If Distance(pp(i), pp(i - 1)) > 1200 Then   'line is cut because we had deletion
                                            CTEst = True
                                        End If
                                    End If

                                    ' dev1 and dev2 are the new point's distances from the fit
                                    ' without it and with it. dev3 checks whether the candidate's
                                    ' first point still fits L1.
                                    Dim dev1 As Single = GetDistanceOfpointFromMyLine(pp(i), L1)
                                    Dim dev2 As Single = GetDistanceOfpointFromMyLine(pp(i), L2)
                                    Dim dev3 As Single = GetDistanceOfpointFromMyLine(pp(Pstart), L1)
                                    Dim isAccepted As Boolean
                                    ' A point is accepted when it lies within TraceMaxDist of both
                                    ' fits. A three-point candidate must also not jump more than
                                    ' four times its first step, and its middle point must stay
                                    ' within TraceMaxDist of L2.
                                    If dev1 > TraceMaxDist Then
                                        isAccepted = False
                                    Else
                                        If dev2 < TraceMaxDist Then
                                            If (i - Pstart = 2) Then
                                                If Distance(pp(i), pp(i - 1)) < Distance(pp(Pstart + 1), pp(Pstart)) * 4 Then
                                                    If GetDistanceOfpointFromMyLine(pp(Pstart + 1), L2) < TraceMaxDist Then
                                                        isAccepted = True
                                                    End If
                                                End If
                                            Else
                                                isAccepted = True
                                            End If
                                        End If
                                    End If

                                    ' An accepted point extends the segment only if its pos step
                                    ' is below 250 and no cut was flagged; otherwise the candidate
                                    ' is closed or shrunk in the Else branch.
                                    If isAccepted = True And (pp(i).pos - pp(i - 1).pos < 250) And CTEst = False Then

                                        ' While the segment grows, its start point is dropped once
                                        ' it drifts from L1. A candidate longer than five points
                                        ' also tests the start point against a refit that leaves
                                        ' it out, so one poor first point cannot bend the line.
                                        If dev3 > TraceMaxDist Then
                                            'torch does not "see"
                                            Pstart = Pstart + 1
                                        Else
                                            'Torch "sees" but does not "last"
                                            If i - Pstart > 4 Then
                                                llll = GetLeastSquareLine(pp, Pstart + 1, i)
                                                If GetDistanceOfpointFromMyLine(pp(Pstart), llll) > TraceMaxDist Then
                                                    Pstart = Pstart + 1
                                                End If
                                            End If
                                        End If


                                    Else
                                        ' On rejection, a candidate of at least three points is
                                        ' stored as L1, which was fitted up to pp(i-1), and the
                                        ' rejected point starts the next candidate. Shorter
                                        ' candidates just lose their first point and restart one
                                        ' step later.
                                        If i - Pstart >= 3 Then
                                            mm = mm + 1
                                            ReDim Preserve ll(mm)
                                            ll(mm) = L1
                                            Pstart = i
                                            i = Pstart + 1
                                        Else
                                            Pstart = Pstart + 1
                                            i = Pstart + 1
                                        End If
                                    End If

                                Loop
                                ' The loop exits with the last candidate still open, so it is
                                ' fitted and stored here when it spans at least three points.
                                If i - Pstart >= 3 Then
                                    L1 = GetLeastSquareLine(pp, Pstart, i)
                                    mm = mm + 1
                                    ReDim Preserve ll(mm)
                                    ll(mm) = L1

                                End If

                            End If

                            ' Points inside a segment lose their endofline flag; each segment's
                            ' first point keeps its own flag.
                            For Each lllll In ll
                                Dim nextl As Integer
                                nextl = lllll.last
                                For p = lllll.first + 1 To nextl
                                    pp(p).endofline = False
                                Next
                            Next


                            ' With two or more segments, up to ten sweeps move a shared boundary
                            ' point to whichever neighbour fits it better.
                            If mm >= 1 Then
                                'fix for curves (usually part of the Dimensions) where some points are assigned "mid", thus not included in the angle_dimesion/line_Dimension.
                                For repeats = 1 To 10
                                    Dim mmm As Integer = -1
                                    While mmm < mm - 1
                                        mmm = mmm + 1
                                        Dim s5 As Integer
                                        Dim s6 As Integer
                                        Dim sp As Integer
                                        Dim ep As Integer
                                        s5 = ll(mmm).first
                                        s6 = ll(mmm).last
                                        sp = ll(mmm + 1).first
                                        ep = ll(mmm + 1).last
                                        ' Only touching neighbours (the next starts at most one
                                        ' index after the previous ends) with at least four point
                                        ' indices each are compared. dl1 and dl2 are fitted
                                        ' without the disputed point pp(s6), which moves to the
                                        ' next segment when it lies closer to dl2.
                                        If sp - s6 <= 1 And ep - sp >= 3 And s6 - s5 >= 3 Then
                                            Dim dl1 As MyLine
                                            Dim dl2 As MyLine
                                            Dim dev1 As Single
                                            dl1 = GetLeastSquareLine(pp, s5, s6 - 1)
                                            dl2 = GetLeastSquareLine(pp, sp + 1, ep)
                                            dev1 = GetDistanceOfpointFromMyLine(pp(ll(mmm).last), dl1)
                                            If GetDistanceOfpointFromMyLine(pp(ll(mmm).last), dl2) < dev1 Then
                                                ll(mmm).last = ll(mmm).last - 1
                                                ll(mmm + 1).first = ll(mmm + 1).first - 1
                                                ' Both segments are refitted after the move. A
                                                ' segment whose index span drops to one or less is
                                                ' removed by shifting later segments down and
                                                ' decreasing mm, which is also the While limit.
                                                If ll(mmm + 1).last - ll(mmm + 1).first > 1 Then
                                                    lllll = GetLeastSquareLine(pp, ll(mmm + 1).first, ll(mmm + 1).last)
                                                    ll(mmm + 1) = lllll
                                                Else
                                                    For s = mmm To mm - 1
                                                        ll(s) = ll(s + 1)
                                                    Next
                                                    mm = mm - 1
                                                End If

                                                If ll(mmm).last - ll(mmm).first > 1 Then
                                                    lllll = GetLeastSquareLine(pp, ll(mmm).first, ll(mmm).last)
                                                    ll(mmm) = lllll
                                                Else
                                                    For s = mmm To mm - 1
                                                        ll(s) = ll(s + 1)
                                                    Next
                                                    mm = mm - 1
                                                    ' Stepping mmm back makes the next pass compare the
                                                    ' index that now holds the following segment.
                                                    mmm = mmm - 1
                                                End If

                                            End If
                                        End If

                                    End While

                                Next

                            End If

                            'Set (* or**) as start and end points of line, per "Set" of lines.
                            'When (*) is zero, then the corresponding line end is the starting point (p(0)) or the end point (p(pUB)) (* ---  |).
                            'When (**) is -1 then the corresponding line end is the centre - mid point of the rotation series (---*--)

                            Dim ppUB As Integer
                            ' trp receives the traced polyline: raw points outside the segments
                            ' plus segment ends or intersections. It is sized two beyond pp and
                            ' trimmed once filled.
                            ppUB = pp.GetUpperBound(0)
                            Dim PNextIndex As Integer
                            Dim trllUB As Integer = ppUB + 2
                            Dim trp(trllUB) As MyPoint
                            ' Pend is reused from here on as the index of the last segment.
                            Pend = ll.GetUpperBound(0)

                            Dim InsetFirstLine As Boolean

                            InsetFirstLine = False

                            Dim lpUB As Integer = ll.GetUpperBound(0)

                            ' Closed-outline check: when the first segment starts at point 0, the
                            ' last ends within the final two points, and there are at least two
                            ' segments, the first and last segments may meet at their
                            ' intersection.
                            If ll(0).first = 0 And ll(lpUB).last > pp.GetUpperBound(0) - 2 And lpUB > 0 Then

                                Dim RotationMidpointInsertion As MyPoint
                                RotationMidpointInsertion = IntersectionOfMylines(ll(0), ll(lpUB))
                                Dim anrm As Single
                                ' Angles around cp5 are negated Atan2 values scaled by 2000/360
                                ' and made non-negative by adding 2000. ante2 is pushed past
                                ' ante1, so anrm lying between them places the intersection in the
                                ' span from the last segment's end to the first segment's start.
                                anrm = -Math.Atan2(RotationMidpointInsertion.Y - cp5.Y, RotationMidpointInsertion.X - cp5.X) / 360 * 2000
                                If anrm < 0 Then anrm = anrm + 2000

                                Dim ante1 As Single

                                ante1 = -Math.Atan2(pp(ll(lpUB).last).Y - cp5.Y, pp(ll(lpUB).last).X - cp5.X) / 360 * 2000
                                If ante1 < 0 Then ante1 = ante1 + 2000

                                Dim ante2 As Single

                                ante2 = -Math.Atan2(pp(ll(0).first).Y - cp5.Y, pp(ll(0).first).X - cp5.X) / 360 * 2000
                                If ante2 < 0 Then ante2 = ante2 + 2000
                                If ante2 < ante1 Then ante2 = ante2 + 2000
                                'check ... problemaths sta idia simeiax .
                                Dim CheckProblem As Boolean = False

                                Dim distLine1 As Single = Distance(RotationMidpointInsertion, pp(ll(lpUB).last))
                                Dim distLine2 As Single = Distance(RotationMidpointInsertion, pp(ll(0).first))

                                ' The join is considered when the intersection lies within twice
                                ' TraceMaxDist of either end. It is also considered when the
                                ' intersection falls in that angular span and within 60000 of the
                                ' origin.
                                If distLine1 < TraceMaxDist * 2 Or distLine2 < TraceMaxDist * 2 Then
                                    CheckProblem = True
                                End If
                                If CheckProblem = False Then
                                    If anrm > ante1 And anrm < ante2 AndAlso Distance(RotationMidpointInsertion.X, RotationMidpointInsertion.Y, 0, 0) < 60000 Then
                                        CheckProblem = True
                                    End If
                                End If

                                ' A considered join is dropped when the farther end distance
                                ' exceeds three times the larger end step of the two segments. For
                                ' example, end steps of 10 and 20 reject an intersection 61 away
                                ' from an end.
                                If CheckProblem = True Then
                                    'edo exama to malon akro
                                    Dim DistmallonAkro As Single
                                    Dim DistmallonAllos As Single

                                    DistmallonAkro = Distance(pp(ll(lpUB).last - 1), pp(ll(lpUB).last))
                                    DistmallonAllos = Distance(pp(ll(0).first), pp(ll(0).first + 1))
                                    Dim Maxmallonaks As Single = Math.Max(DistmallonAkro, DistmallonAllos)
                                    If Math.Max(distLine1, distLine2) > Maxmallonaks * 3 Then
                                        CheckProblem = False
                                    End If
                                End If
                                ' Accepting moves the first segment's start and the last segment's
                                ' end onto the intersection. InsetFirstLine later makes the
                                ' polyline end there instead of on the trailing raw points.
                                If CheckProblem = True Then
                                    ll(0).x1 = RotationMidpointInsertion.X
                                    ll(0).y1 = RotationMidpointInsertion.Y

                                    ll(lpUB).x2 = RotationMidpointInsertion.X
                                    ll(lpUB).y2 = RotationMidpointInsertion.Y
                                    InsetFirstLine = True

                                End If

                            End If

                            ' Records, per segment, the largest point distance from its line, that
                            ' point's projection onto the line and its index. Starting from -1000
                            ' ensures the first point examined sets all three.
                            For q = 0 To ll.GetUpperBound(0)
                                With ll(q)
                                    .maxDeviation = -1000
                                    For qq = .first To .last
                                        Dim d1 = GetDistanceOfpointFromMyLine(pp(qq), ll(q))
                                        If d1 > .maxDeviation Then
                                            .maxDeviation = d1
                                            .maxdevPoint = ProjectPointToLine(pp(qq).X, pp(qq).Y, .a, .b, qq)
                                            .PindexMaxDev = qq
                                        End If
                                    Next
                                End With
                            Next


                            ' Polyline and record building runs only when at least one segment was
                            ' found.
                            If mm > -1 Then
                                Dim IsTraceLinesAdded As Boolean = False

                                ' Raw points before the first segment are copied unchanged.
                                PNextIndex = ll(0).first - 1
                                For r = 0 To PNextIndex
                                    trp(r).X = pp(r).X
                                    trp(r).Y = pp(r).Y
                                    trp(r).endofline = pp(r).endofline
                                Next
                                ' With a single segment only its start is written here; its tail
                                ' comes from the raw-point copy after the pair loop.
                                If ll.GetUpperBound(0) = 0 Then
                                    PNextIndex = PNextIndex + 1
                                    trp(PNextIndex).X = ll(0).x1
                                    trp(PNextIndex).Y = ll(0).y1
                                    trp(PNextIndex).endofline = False

                                End If

                                ' For each neighbour pair the polyline gets ll(r)'s start, unless
                                ' the previous step already wrote it. It then gets either one
                                ' shared corner, or ll(r)'s end, the raw points between, and
                                ' ll(r+1)'s start.
                                For r = 0 To ll.GetUpperBound(0) - 1

                                    If Not IsTraceLinesAdded Then
                                        PNextIndex = PNextIndex + 1
                                        trp(PNextIndex).X = ll(r).x1
                                        trp(PNextIndex).Y = ll(r).y1
                                        trp(PNextIndex).endofline = pp(ll(r).first).endofline

                                    End If

                                    ll(r).FIntersWithNext = False

                                    ' Only segments whose index gap is at most five are tried as a
                                    ' join; farther ones keep the raw points between them.
                                    If ll(r + 1).first - ll(r).last <= 5 Then 'CONNECT lines

                                        Dim RotationMidpointInsertion As MyPoint
                                        IsTraceLinesAdded = False
                                        RotationMidpointInsertion = IntersectionOfMylines(ll(r), ll(r + 1))
                                        Dim anrm As Single
                                        ' Angles here are in degrees within 0 to 360. The join is
                                        ' also considered when the intersection's angle lies
                                        ' between ll(r)'s end and ll(r+1)'s start, and its summed
                                        ' distance to both ends is under four times
                                        ' distmidPrevLines.
                                        anrm = -Math.Atan2(RotationMidpointInsertion.Y - cp5.Y, RotationMidpointInsertion.X - cp5.X) * 180 / PI
                                        If anrm < 0 Then anrm = anrm + 360

                                        Dim ante1 As Single

                                        ante1 = -Math.Atan2(pp(ll(r).last).Y - cp5.Y, pp(ll(r).last).X - cp5.X) * 180 / PI
                                        If ante1 < 0 Then ante1 = ante1 + 360

                                        Dim ante2 As Single

                                        ante2 = -Math.Atan2(pp(ll(r + 1).first).Y - cp5.Y, pp(ll(r + 1).first).X - cp5.X) * 180 / PI
                                        If ante2 < 0 Then ante2 = ante2 + 360

                                        If ante2 < ante1 Then ante2 = ante2 + 360
                                        'check ... problemaths sta idia simeiax .
                                        Dim CheckProblem As Boolean = False

                                        Dim distLine1 As Single = Distance(RotationMidpointInsertion, pp(ll(r).last))
                                        Dim distLine2 As Single = Distance(RotationMidpointInsertion, pp(ll(r + 1).first))
                                        Dim distmidLine As Single
                                        Dim distPrevLines As Single
                                        distmidLine = Distance(pp(ll(r).last), pp(ll(r).last - 1))
                                        ' distmidPrevLines adds ll(r)'s last step to the distance
                                        ' from ll(r+1)'s first point back to ll(r)'s second point.
                                        distPrevLines = Distance(pp(ll(r + 1).first), pp(ll(r).first + 1))

                                        Dim distmidPrevLines As Single
                                        distmidPrevLines = distmidLine + distPrevLines
                                        Dim distLast As Single
                                        distLast = distLine1 + distLine2

                                        If distLine1 < TraceMaxDist * 2 Or distLine2 < TraceMaxDist * 2 Then
                                            CheckProblem = True
                                        End If

                                        If CheckProblem = False Then
                                            If anrm > ante1 And anrm < ante2 AndAlso distLast < 4 * distmidPrevLines Then
                                                CheckProblem = True
                                            End If
                                        End If

                                        ' The veto here uses five times the larger end step,
                                        ' looser than the factor three in the closed-outline
                                        ' check.
                                        If CheckProblem = True Then
                                            'edo exama to malon akro
                                            Dim DistmallonAkro As Single
                                            Dim DistmallonAllos As Single

                                            DistmallonAkro = Distance(pp(ll(r).last - 1), pp(ll(r).last))
                                            DistmallonAllos = Distance(pp(ll(r + 1).first), pp(ll(r + 1).first + 1))
                                            Dim Maxmallonaks As Single = Math.Max(DistmallonAkro, DistmallonAllos)
                                            If Math.Max(distLine1, distLine2) > Maxmallonaks * 5 Then
                                                CheckProblem = False

                                            End If
                                        End If
                                        ' A join writes the same intersection values into both
                                        ' segments' shared ends, so the exact equality tests that
                                        ' build angleDim and Dimensions below treat them as
                                        ' connected. The endofline flags of the two end points are
                                        ' cleared too.
                                        If CheckProblem = True Then
                                            IsTraceLinesAdded = True
                                            PNextIndex = PNextIndex + 1
                                            ll(r).x2 = RotationMidpointInsertion.X
                                            ll(r).y2 = RotationMidpointInsertion.Y
                                            ll(r + 1).x1 = RotationMidpointInsertion.X
                                            ll(r + 1).y1 = RotationMidpointInsertion.Y
                                            ll(r).FIntersWithNext = True
                                            trp(PNextIndex).X = RotationMidpointInsertion.X
                                            trp(PNextIndex).Y = RotationMidpointInsertion.Y
                                            trp(PNextIndex).endofline = False
                                            pp(ll(r).last).endofline = False
                                            pp(ll(r + 1).first).endofline = False
                                        Else
                                            ' Without a join, ll(r)'s end, the raw points between,
                                            ' and ll(r+1)'s start are written. IsTraceLinesAdded
                                            ' then stops the next step from writing that start a
                                            ' second time.
                                            PNextIndex = PNextIndex + 1
                                            trp(PNextIndex).X = ll(r).x2
                                            trp(PNextIndex).Y = ll(r).y2
                                            trp(PNextIndex).endofline = False
                                            ' copy some points between the real intersection of the lines
                                            For W = ll(r).last + 1 To ll(r + 1).first - 1
                                                PNextIndex = PNextIndex + 1
                                                trp(PNextIndex).X = pp(W).X
                                                trp(PNextIndex).Y = pp(W).Y
                                                trp(PNextIndex).endofline = pp(W).endofline
                                            Next
                                            PNextIndex = PNextIndex + 1
                                            trp(PNextIndex).X = ll(r + 1).x1
                                            trp(PNextIndex).Y = ll(r + 1).y1
                                            trp(PNextIndex).endofline = pp(ll(r + 1).first).endofline

                                            IsTraceLinesAdded = True
                                        End If

                                    Else

                                        ' Far-apart segments get the same end, gap and start fill,
                                        ' but IsTraceLinesAdded is left as it was.
                                        PNextIndex = PNextIndex + 1
                                        trp(PNextIndex).X = ll(r).x2
                                        trp(PNextIndex).Y = ll(r).y2
                                        trp(PNextIndex).endofline = False

                                        'copy what is betwen two trace lines that can not be connected
                                        For W = ll(r).last + 1 To ll(r + 1).first - 1
                                            PNextIndex = PNextIndex + 1
                                            trp(PNextIndex).X = pp(W).X
                                            trp(PNextIndex).Y = pp(W).Y
                                            trp(PNextIndex).endofline = pp(W).endofline
                                        Next
                                        PNextIndex = PNextIndex + 1
                                        trp(PNextIndex).X = ll(r + 1).x1
                                        trp(PNextIndex).Y = ll(r + 1).y1
                                        trp(PNextIndex).endofline = pp(ll(r + 1).first).endofline
                                    End If
                                Next
                                ' A closed outline ends on the last segment's end, which is the
                                ' shared intersection. Otherwise the raw points from the last
                                ' segment's final index to the end of pp are appended.
                                If InsetFirstLine Then
                                    PNextIndex = PNextIndex + 1
                                    trp(PNextIndex).X = ll(Pend).x2
                                    trp(PNextIndex).Y = ll(Pend).y2
                                    trp(PNextIndex).endofline = False
                                Else
                                    For r = ll(Pend).last To ppUB
                                        PNextIndex = PNextIndex + 1
                                        trp(PNextIndex).X = pp(r).X
                                        trp(PNextIndex).Y = pp(r).Y
                                        trp(PNextIndex).endofline = pp(r).endofline
                                    Next
                                End If
                                ' Trims trp to the points actually written.
                                ReDim Preserve trp(PNextIndex)
                                ' Dimensions and angleDim are form fields. They get 101 new
                                ' entries for every set and pass, so the arrays stored in a set
                                ' are never written again.
                                ReDim Dimensions(100)
                                ReDim angleDim(100)
                                ' Dimm and XD keep the starting upper bounds for the growth checks
                                ' below.
                                Dim Dimm As Integer = Dimensions.GetUpperBound(0)
                                Dim XD As Integer = angleDim.GetUpperBound(0)
                                Dim LD As Integer = -1
                                Dim AD As Integer = -1
                                For r = 0 To ll.GetUpperBound(0) - 1
                                    ' A corner record is added for every pair whose shared end
                                    ' matches exactly. angleDim keeps at least ten free slots and
                                    ' grows to AD+49 when fewer remain.
                                    If ll(r).x2 = ll(r + 1).x1 And (ll(r).y2 = ll(r + 1).y1) Then
                                        'll(r).line is connected to ll(r+1) .line
                                        AD = AD + 1
                                        If AD + 10 > angleDim.GetUpperBound(0) Then
                                            ReDim Preserve angleDim(AD + 49)
                                        End If
                                        With angleDim(AD)
                                            .line1 = r
                                            .line2 = r + 1
                                            .xc = ll(r).x2
                                            .yc = ll(r).y2
                                        End With
                                        ' A dimension is built for ll(r) when both of its ends are
                                        ' joined, or when it is the first segment and starts at
                                        ' point 0. For example, segments 0, 1 and 2 joined in a
                                        ' chain give two corners and a dimension for segment 1,
                                        ' plus one for segment 0 if it starts at point 0.
                                        If r > 0 Then
                                            If ll(r).x1 = ll(r - 1).x2 And (ll(r).y1 = ll(r - 1).y2) Then

                                                LD = LD + 1
                                                If Dimm < LD Then
                                                    ReDim Preserve Dimensions(LD)
                                                End If
                                                BuildDimensionFromPoints(Dimensions(LD), ll(r).x1, ll(r).y1, ll(r).x2, ll(r).y2)
                                            End If
                                        Else
                                            If r = 0 AndAlso ll(r).first = 0 Then
                                                LD = LD + 1
                                                If Dimm < LD Then
                                                    ReDim Preserve Dimensions(LD)
                                                End If
                                                BuildDimensionFromPoints(Dimensions(LD), ll(r).x1, ll(r).y1, ll(r).x2, ll(r).y2)
                                            End If
                                        End If
                                    End If

                                Next
                                ' The last segment gets a dimension when it ends on the final
                                ' point of pp.
                                If ll(Pend).last = pp.GetUpperBound(0) Then
                                    LD = LD + 1
                                    If Dimm < LD Then
                                        ReDim Preserve Dimensions(LD)
                                    End If
                                    BuildDimensionFromPoints(Dimensions(LD), ll(Pend).x1, ll(Pend).y1, ll(Pend).x2, ll(Pend).y2)
                                End If
                                ' When the closed-outline join placed the last end on the first
                                ' start, a closing corner between the last and first segments is
                                ' added.
                                If (ll(Pend).x2 = ll(0).x1) And (ll(Pend).y2 = ll(0).y1) Then
                                    'last line is connected to the first line
                                    AD = AD + 1
                                    If XD < AD Then
                                        ReDim Preserve angleDim(AD)
                                    End If
                                    With angleDim(AD)
                                        .line1 = Pend
                                        .line2 = 0
                                        .xc = ll(0).x1
                                        .yc = ll(0).y1
                                    End With

                                End If

                                ' Both arrays are cut to the records written; when none were
                                ' written, the upper bound becomes -1.
                                ReDim Preserve angleDim(AD)
                                ReDim Preserve Dimensions(LD)
                            Else
                                ' Without any segment, TracedLinePoints receives each point's
                                ' Clone, and trp is stored at its initial size with no points
                                ' written.
                                ReDim TracedLinePoints(pp.GetUpperBound(0))
                                For r = 0 To pp.GetUpperBound(0)
                                    TracedLinePoints(r) = pp(r).Clone
                                Next
                            End If

                            ' trp is stored as a clone, while ll, Dimensions and angleDim are
                            ' assigned as they are.
                            If CC = 1 Then
                                With Sets(C)
                                    .LinesR = ll
                                    .trpr = trp.Clone
                                    .DimR = Dimensions
                                    .angR = angleDim
                                End With
                            Else
                                With Sets(C)
                                    .LinesC = ll
                                    .trpc = trp.Clone
                                    .DimC = Dimensions
                                    .angC = angleDim
                                End With
                            End If

                        Next
                    End If

                Next

            End If
        End If
    End Sub
 
    ''' <summary>
    ''' Brings an angle into [-π, π] by whole turns. For example, 4 becomes about -2.283, and 7π
    ''' becomes π after three subtractions.
    ''' </summary>
    Public Function NormalizeAngleRad(angle As Double) As Double
        While angle < -Math.PI
            angle += 2 * Math.PI
        End While
        While angle > Math.PI
            angle -= 2 * Math.PI
        End While
        Return angle
    End Function

    ''' <summary>
    ''' Rotates p about basepoint with the standard rotation matrix; positive angles turn
    ''' counter-clockwise in a y-up frame. For example, (2,1) rotated about (1,1) by π/2 gives about
    ''' (1,2). The ByRef arguments are only read.
    ''' </summary>
    Public Function RotatePoint(ByRef p As MyPoint, ByRef basepoint As MyPoint, ByRef angleRad As Double) As MyPoint

        Dim radians As Double = angleRad
        Dim cosTheta As Double = Math.Cos(radians)
        Dim sinTheta As Double = Math.Sin(radians)

        ' center the rotated point to the basepoint
        Dim temp As MyPoint
        temp.X = p.X - basepoint.X
        temp.Y = p.Y - basepoint.Y
        RotatePoint.X = temp.X * cosTheta - temp.Y * sinTheta + basepoint.X
        RotatePoint.Y = temp.X * sinTheta + temp.Y * cosTheta + basepoint.Y

    End Function

    ''' <summary>
    ''' Applies the same rotation to scalar coordinates and stores the Double results into the
    ''' returned MyPoint.
    ''' </summary>
    Public Function RotatePoint(x As Single, y As Single, cx As Single, cy As Single, angleRad As Double) As MyPoint

        ' centre the point to the basepoint
        Dim xx As Single = x - cx
        Dim yy As Single = y - cy

        ' step 2: Rotate the point
        Dim radians As Double = angleRad
        Dim cosTheta As Double = Math.Cos(radians)
        Dim sinTheta As Double = Math.Sin(radians)
        Dim tempX As Double = xx * cosTheta - yy * sinTheta
        Dim tempY As Double = xx * sinTheta + yy * cosTheta

        ' step 3: Move back the rotated point
        RotatePoint.X = tempX + cx
        RotatePoint.Y = tempY + cy

    End Function


    ''' <summary>
    ''' SaveForUndo(True) runs before any check. Merging needs Sets to have an upper bound above 1
    ''' and at least two visible sets; otherwise a resource message is shown.
    ''' </summary>
    Private Sub MergeVisibleSets()
        'merge alignement

        Dim indxSet(Sets.GetUpperBound(0)) As Byte
        Dim indxUb As Integer = -1
        Dim strnm$ = "Merged"
        SaveForUndo(True)

        Dim LinesToMerge() As MyLine

        If Sets.GetUpperBound(0) > 1 Then
            ' LinesToMerge gathers clones of every visible set's LinesC, each tagged with its set
            ' number in inset. Growth keeps at least 50 free slots by extending the array to
            ' lloUB+150.
            ReDim LinesToMerge(200)
            Dim lloUB As Integer = -1
            For C = 1 To Sets.GetUpperBound(0)
                If Sets(C).visible = True Then
                    strnm = strnm & "-" & C
                    indxUb = indxUb + 1
                    indxSet(indxUb) = C

                    For repeats = 0 To Sets(C).LinesC.GetUpperBound(0)

                        lloUB = lloUB + 1
                        LinesToMerge(lloUB) = Sets(C).LinesC(repeats).Clone
                        LinesToMerge(lloUB).inset = C

                        If lloUB + 50 > LinesToMerge.GetUpperBound(0) Then
                            ReDim Preserve LinesToMerge(lloUB + 150)
                        End If

                    Next

                End If


            Next
            ReDim Preserve indxSet(indxUb)
            ReDim Preserve LinesToMerge(lloUB)

            Dim pairs = New List(Of LinePair)()
            If indxUb >= 1 Then

                ' Every unordered pair of gathered lines is tested with LinesAreAdjacent,
                ' including pairs from the same set. Matches are stored as index pairs into
                ' LinesToMerge.
                For i As Integer = 0 To LinesToMerge.GetUpperBound(0) - 1
                    For J As Integer = i + 1 To LinesToMerge.GetUpperBound(0)
                        If LinesAreAdjacent(LinesToMerge(i), LinesToMerge(J)) = True Then
                            Dim pair As LinePair
                            pair.L1 = i
                            pair.L2 = J
                            pairs.Add(pair)
                        End If
                    Next
                Next

                ' The rotation is always computed for set 2, against lines of set 1, the only
                ' lower set number gathered. It is shown in degrees to three decimals and then
                ' applied to set 2 about the origin.
                Dim bestRotation = ComputeOptimalRotationAngle(LinesToMerge, pairs, 2)
                MsgBox("Βέλτιστη περιστροφή για set 2: " & bestRotation.ToString("0.000") & "°")


                Dim rotationMidpoint As New MyPoint
                rotationMidpoint.X = 0
                rotationMidpoint.Y = 0
                RotateSetDegrees(2, rotationMidpoint, bestRotation, True)

                ' Redraws using the gathered lines and set numbers 1 and 2.
                DrawPicture(LinesToMerge, 1, 2)

            Else
                MsgBox(My.Resources.Resources.INeedAtLeast2SetsVisibleToMerge)

            End If
        Else
            MsgBox(My.Resources.Resources.ThisIsNotACombinedScanThereIsNoDataToMerge)
        End If

    End Sub
    ''' <summary>
    ''' Averages the wrapped difference between fixed and rotating line directions over pairs
    ''' linking a rotateSet line with a line from a lower-numbered set. Pairs within one set, or
    ''' with a higher set, are skipped. Returns degrees, or 0 when no pair qualifies.
    ''' </summary>
    Private Function ComputeOptimalRotationAngle(ByRef ll() As MyLine, ByRef pairs As List(Of LinePair), rotateSet As Integer) As Single
        Dim sum1 As Double = 0
        Dim count = 0

        For Each p In pairs
            Dim l4 = ll(p.L1)
            Dim l5 = ll(p.L2)

            If ((l4.inset = rotateSet And l5.inset < rotateSet) Or (l5.inset = rotateSet And l4.inset < rotateSet)) Then
                'determine roles: which is the rotating, which is the fixed?
                Dim angleRot As Double
                Dim angleFix As Double

                If l4.inset = rotateSet Then
                    angleRot = Math.Atan2(l4.y2 - l4.y1, l4.x2 - l4.x1)
                    angleFix = Math.Atan2(l5.y2 - l5.y1, l5.x2 - l5.x1)
                Else
                    angleRot = Math.Atan2(l5.y2 - l5.y1, l5.x2 - l5.x1)
                    angleFix = Math.Atan2(l4.y2 - l4.y1, l4.x2 - l4.x1)
                End If

                sum1 += NormalizeAngleRad(angleFix - angleRot)

                count += 1
            End If
        Next

        If count = 0 Then Return 0

        ' Each pair's difference is normalised before the average. Lines are directed from (x1,y1)
        ' to (x2,y2), so a pair running opposite ways contributes about ±π. Example: fixed 0.10
        ' and rotating 0.05 give 0.05 rad, about 2.865°.
        Dim rotationAngle = sum1 / count

        ' Normalize to [-π, π]
        If rotationAngle > Math.PI Then rotationAngle -= 2 * Math.PI
        If rotationAngle < -Math.PI Then rotationAngle += 2 * Math.PI

        Return rotationAngle * 180 / Math.PI 'Convert to degrees
    End Function
    ''' <summary>
    ''' Uses the same pair selection and averaging as ComputeOptimalRotationAngle, but in Single
    ''' precision with one wrap step per difference. The mean is returned in radians.
    ''' </summary>
    Private Function GetBestRotationFromSetToPreviousSets(ByRef ll() As MyLine, ByRef pairs As List(Of LinePair), rotateSet As Integer) As Single
        Dim sumAngle As Single = 0
        Dim count As Integer = 0

        For Each p In pairs
            Dim l4 = ll(p.L1)
            Dim l5 = ll(p.L2)

            If (l4.inset = rotateSet And l5.inset < rotateSet) Or (l5.inset = rotateSet And l4.inset < rotateSet) Then
                ' Calculate angles
                Dim angle1 As Single = Math.Atan2(l4.y2 - l4.y1, l4.x2 - l4.x1)
                Dim angle2 As Single = Math.Atan2(l5.y2 - l5.y1, l5.x2 - l5.x1)

                ' Assign moving and fixed
                Dim angleMoving As Single
                Dim angleFixed As Single
                If l4.inset = rotateSet Then
                    angleMoving = angle1
                    angleFixed = angle2
                Else
                    angleMoving = angle2
                    angleFixed = angle1
                End If

                ' Compute raw difference
                Dim deltaAngle As Single = angleFixed - angleMoving

                ' Normalize result to [-pi, pi]
                If deltaAngle > Math.PI Then deltaAngle -= 2 * Math.PI
                If deltaAngle < -Math.PI Then deltaAngle += 2 * Math.PI
                sumAngle += deltaAngle
                count += 1


            End If

        Next

        If count = 0 Then Return 0

        ' Average angle difference
        GetBestRotationFromSetToPreviousSets = sumAngle / count

    End Function


    ''' <summary>
    ''' Changing the signal limit rebuilds the data and redraws, but only once sets are loaded.
    ''' </summary>
    Private Sub SignalLimit_ValueChanged(sender As Object, e As EventArgs) Handles SignalLimit.ValueChanged

        If Not IsNothing(Sets) Then
            BuildData(True)
            DrawPicture(Nothing, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Toggling the low-signal option rebuilds and redraws in the same way, again only once sets
    ''' exist.
    ''' </summary>
    Private Sub CBOX_IgnoreLowSignal_CheckedChanged(sender As Object, e As EventArgs) Handles CBOX_IgnoreLowSignal.CheckedChanged
        If Not IsNothing(Sets) Then
            BuildData(True)
            DrawPicture(Nothing, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Sums EmbadoEpikalipsis over each pair in pairsUB, looking up both lines in ll by the pair's
    ''' indices; an empty list gives 0.
    ''' </summary>
    Public Function EmbadoOfAllLines(ll() As MyLine, pairs1() As Integer, pairs2() As Integer, pairsUB As Collections.Generic.List(Of LinePair)) As Double
        Dim TotalEmbado As Double = 0
        Dim oneEmbado As Double

        For counter = 0 To pairsUB.Count - 1
            oneEmbado = EmbadoEpikalipsis(ll(pairsUB(counter).L1), ll(pairsUB(counter).L2))
            TotalEmbado = TotalEmbado + oneEmbado
        Next
        EmbadoOfAllLines = TotalEmbado
    End Function

    ''' <summary>
    ''' Measures the distance of l1's midpoint from the line through l2's end points, so swapping
    ''' the arguments can change the result.
    ''' </summary>
    Public Function Distance2Lines(l1 As MyLine, l2 As MyLine) As Single
        Dim cp As MyPoint
        cp.X = (l1.x1 + l1.x2) / 2
        cp.Y = (l1.y1 + l1.y2) / 2
        Dim ls As MyPoint
        ls.X = l2.x1
        ls.Y = l2.y1
        Dim le As MyPoint
        le.X = l2.x2
        le.Y = l2.y2
        Distance2Lines = GetDistanceOfPointFromLineOfPoints(cp, ls, le)
    End Function


    Public Function MoveXYLines(se As Integer, dll() As MyLine, llUB As Integer, x As Integer, y As Integer) As MyLine()
        Dim lll(dll.GetUpperBound(0)) As MyLine
        For counter = 0 To llUB
            If se = dll(counter).inset Then
                lll(counter).x1 = dll(counter).x1 + x
                lll(counter).x2 = dll(counter).x2 + x
                lll(counter).y1 = dll(counter).y1 + y
                lll(counter).y2 = dll(counter).y2 + y
                lll(counter).inset = dll(counter).inset
            Else
                lll(counter).x1 = dll(counter).x1
                lll(counter).x2 = dll(counter).x2
                lll(counter).y1 = dll(counter).y1
                lll(counter).y2 = dll(counter).y2
                lll(counter).inset = dll(counter).inset
            End If
        Next
        Return lll

    End Function

    ''' <summary>
    ''' Toggling this option only redraws the picture.
    ''' </summary>
    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox7.CheckedChanged
        DrawPicture(Nothing, 0, 0)
    End Sub

#End Region
End Class
