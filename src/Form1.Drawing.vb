' Renders the point sets held in Sets onto a new bitmap for PictureBox1. It draws raw, connected
' and thinned polylines, point markers, weight circles, deviation labels, dimensions, set labels,
' notes and interaction overlays, each chosen by a check box and by the current ActionStage.
' Screen placement in DrawPicture goes through transformX/transformY using the shared zoomfactor,
' ax and ay, so pan and zoom set elsewhere decide where things appear. DrawPictureToImg overwrites
' those same three fields to fit the pmin..pmax extent into a caller's bitmap, which changes later
' DrawPicture output. Set loops start at index 1, and the statistics-line loop starts at 2.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Redraws the whole view. When ll is given, its lines whose inset equals set1 are drawn over
    ''' everything in redpen5, and those whose inset equals set2 in yellowpen5; a line matching both
    ''' gets yellow on top because that test comes second.
    ''' </summary>
    Sub DrawPicture(Optional ll() As MyLine = Nothing, Optional set1 As Integer = 0, Optional set2 As Integer = 0)
        If IsNothing(PictureBox1) Then Exit Sub 'something is wrong, there is no picture box!

        Dim pn As Pen, _pp() As MyPoint
        Dim x1, y1, x2, y2 As Integer

        Dim wid As Integer = PictureBox1.Width
        Dim hei As Integer = PictureBox1.Height
        ' Uses Or rather than OrElse, so both sides are evaluated; either size being zero or
        ' negative ends the redraw and leaves the current image as it is.
        If wid <= 0 Or hei <= 0 Then Exit Sub 'sth wrong
        If IsNothing(Sets) Then Exit Sub
        ' The bitmap is two pixels narrower and shorter than the box, and PictureBox1.Image is
        ' replaced by it only at the very end.
        Dim bm As New Bitmap(wid - 2, hei - 2)
        Dim g As Graphics = Graphics.FromImage(bm)

        g.Clear(Color.White)    'clear the drawing screen

        Dim xp, yp, wr, hr As Integer

        ' In the crop stage, a left-button drag sizes the rectangle from the mouse and stores the
        ' crop bounds in real coordinates. After release, the rectangle is rebuilt from those
        ' stored bounds, so it follows later zooming or panning.
        If ActionStage = [CropArea] Then   'actionstage is to crop an area in the drawing
            If leftpressed Then 'while left button pressed
                ' Normalises the drag into a top-left corner plus a positive size. For example, a
                ' click at (100,50) and mouse at (40,80) give xp=40, yp=50, wr=60, hr=30.
                If leftclick.X < LocalMousePosition.X Then
                    xp = leftclick.X
                Else
                    xp = LocalMousePosition.X
                End If
                If leftclick.Y < LocalMousePosition.Y Then
                    yp = leftclick.Y
                Else
                    yp = LocalMousePosition.Y
                End If
                wr = Math.Abs(LocalMousePosition.X - leftclick.X)
                hr = Math.Abs(LocalMousePosition.Y - leftclick.Y)
                RectForZoom = New Rectangle(xp, yp, wr, hr)
                Dim crx1 As Single = transScrToRealX(xp)
                Dim crx2 As Single = transScrToRealX(xp + wr)
                Dim cry1 As Single = transScrToRealy(yp, 0)
                Dim cry2 As Single = transScrToRealy(yp + hr, 0)
                ' Sorting with Min/Max keeps cropx1 <= cropx2 and cropy1 <= cropy2 whatever the
                ' drag direction or the orientation of the real axes.
                cropx1 = Math.Min(crx1, crx2)
                cropx2 = Math.Max(crx1, crx2)
                cropy1 = Math.Min(cry1, cry2)
                cropy2 = Math.Max(cry1, cry2)

                g.DrawRectangle(redpen5, RectForZoom)
            Else   'after left button pressed
                ' Here wr and hr hold the screen coordinates of the opposite crop corner, not a
                ' width and height; the lines below turn the two corners into a normalised
                ' Rectangle.
                xp = transformX(cropx1, zoomfactor, ax)
                yp = transformY(cropy1, zoomfactor, ay)
                wr = transformX(cropx2, zoomfactor, ax)
                hr = transformY(cropy2, zoomfactor, ay)

                Dim xx As Integer = Math.Min(xp, wr)
                Dim yy As Integer = Math.Min(yp, hr)
                Dim ww As Integer = Math.Abs(wr - xp)
                Dim hh As Integer = Math.Abs(hr - yp)
                RectForZoom = New Rectangle(xx, yy, ww, hh)

                '--------------------------

                g.DrawRectangle(redpen5, RectForZoom)

                '--------------------------
            End If
        Else   'any other actionstage
            ' Outside cropping, either button's drag shows a black rectangle. If both buttons are
            ' held, RectForZoom keeps the right-button rectangle because that assignment comes
            ' last.
            If leftpressed Then 'while left button pressed
                'zoom into an area
                If leftclick.X < LocalMousePosition.X Then
                    xp = leftclick.X
                Else
                    xp = LocalMousePosition.X
                End If
                If leftclick.Y < LocalMousePosition.Y Then
                    yp = leftclick.Y
                Else
                    yp = LocalMousePosition.Y
                End If
                wr = Math.Abs(LocalMousePosition.X - leftclick.X)
                hr = Math.Abs(LocalMousePosition.Y - leftclick.Y)
                RectForZoom = New Rectangle(xp, yp, wr, hr)


                g.DrawRectangle(blackpen, RectForZoom)
            End If

            If rightpressed Then 'while right button pressed
                If RightClick.X < LocalMousePosition.X Then
                    xp = RightClick.X
                Else
                    xp = LocalMousePosition.X
                End If
                If RightClick.Y < LocalMousePosition.Y Then
                    yp = RightClick.Y
                Else
                    yp = LocalMousePosition.Y
                End If
                wr = Math.Abs(LocalMousePosition.X - RightClick.X)
                hr = Math.Abs(LocalMousePosition.Y - RightClick.Y)
                RectForZoom = New Rectangle(xp, yp, wr, hr)

                g.DrawRectangle(blackpen, RectForZoom)
            End If
        End If

        'raw lines checked
        If CheckBox1.Checked = True Then
            ' Draws each visible raw polyline by joining every point to the previous one. A point
            ' flagged endofline suppresses only the segment leading to it, and x1/y1 still move
            ' on, so the polyline breaks without losing the point.
            For a = 1 To Sets.GetUpperBound(0)    'to ena sthn arxh
                If Sets(a).visible Then
                    If Not IsNothing(Sets(a).pr) Then
                        x1 = transformX(Sets(a).pr(0).X, zoomfactor, ax)
                        y1 = transformY(Sets(a).pr(0).Y, zoomfactor, ay)

                        If isSelected(a) Then
                            pn = redpen5
                        Else
                            ' redpen5 and anthrPen are shared pens, so this pass disposes neither.
                            pn = anthrPen
                        End If
                        For i = 1 To Sets(a).pr.GetUpperBound(0)
                            x2 = transformX(Sets(a).pr(i).X, zoomfactor, ax)
                            y2 = transformY(Sets(a).pr(i).Y, zoomfactor, ay)
                            If Not Sets(a).pr(i).endofline Then
                                g.DrawLine(pn, x1, y1, x2, y2)
                            End If

                            x1 = x2
                            y1 = y2
                        Next i
                    End If
                End If
            Next a
        End If


        'connected lines checked pc
        If CheckBox2.Checked = True Then
            For a = 1 To Sets.GetUpperBound(0)
                If Sets(a).visible Then
                    ' Requires an upper bound above zero, meaning at least two connected points,
                    ' and skips sets flagged noPointsPassed.
                    If Not Sets(a).noPointsPassed AndAlso Sets(a).pc.GetUpperBound(0) > 0 Then
                        x1 = transformX(Sets(a).pc(0).X, zoomfactor, ax)
                        y1 = transformY(Sets(a).pc(0).Y, zoomfactor, ay)

                        '-----------------
                        If isSelected(a) Then
                            pn = redpen5
                        Else
                            ' A pen is created per unselected set in its stored ARGB colour and
                            ' disposed after the set; the shared redpen5 must not be disposed,
                            ' hence the isSelected test at the end.
                            pn = New Pen(Color.FromArgb(Sets(a).colorPoints))
                        End If
                        '-------------------

                        For i = 0 To Sets(a).pc.GetUpperBound(0)
                            x2 = transformX(Sets(a).pc(i).X, zoomfactor, ax)
                            y2 = transformY(Sets(a).pc(i).Y, zoomfactor, ay)

                            If Not Sets(a).pc(i).endofline Then
                                g.DrawLine(pn, x1, y1, x2, y2)
                            End If
                            x1 = x2
                            y1 = y2
                        Next i
                        If Not isSelected(a) Then pn.Dispose()
                    End If
                End If
            Next a
        End If
        'connected lines checked

        'thinned lines checked Check Box 5
        If CheckBox5.Checked = True Then
            For a = 1 To Sets.GetUpperBound(0)
                If Sets(a).visible AndAlso Not Sets(a).noPointsPassed Then
                    ' myub gives the upper bound of the thinned points, and n > 0 needs at least
                    ' two points before any segment is drawn.
                    Dim n As Integer = myub(Sets(a).trpc)
                    If n > 0 Then
                        '----------------------
                        If isSelected(a) Then
                            pn = redpen5
                        Else
                            pn = New Pen(Color.FromArgb(Sets(a).colorLines))
                        End If
                        '---------------------

                        x1 = transformX(Sets(a).trpc(0).X, zoomfactor, ax)
                        y1 = transformY(Sets(a).trpc(0).Y, zoomfactor, ay)
                        For i = 1 To n
                            x2 = transformX(Sets(a).trpc(i).X, zoomfactor, ax)
                            y2 = transformY(Sets(a).trpc(i).Y, zoomfactor, ay)
                            If Not Sets(a).trpc(i).endofline Then
                                g.DrawLine(pn, x1, y1, x2, y2)

                                ' When points are shown, each drawn vertex inside the box bounds
                                ' gets a marker: an 8-pixel red filled circle if selected,
                                ' otherwise a 6-pixel outline in the set's line pen, both centred
                                ' on the vertex.
                                If CheckBox3.Checked = True Then
                                    'draw points in red same as pen? 
                                    If x2 >= 0 AndAlso x2 <= PictureBox1.Width AndAlso y2 >= 0 AndAlso y2 <= PictureBox1.Height Then
                                        If Sets(a).trpc(i).selected Then
                                            g.FillEllipse(RedBrush, x2 - 4, y2 - 4, 8, 8)
                                        Else
                                            g.DrawEllipse(pn, x2 - 3, y2 - 3, 6, 6)
                                        End If
                                    End If
                                End If
                            End If
                            x1 = x2
                            y1 = y2
                        Next i
                        If Not isSelected(a) Then pn.Dispose()
                    End If
                End If
            Next a
        End If
        'thinned lines checked

        'magnified if from raw and not touched by set & magnify checked
        If CheckBox1.Checked And CheckBox5.Checked Then
            For a = 1 To Sets.GetUpperBound(0)
                If Sets(a).visible AndAlso Not IsNothing(Sets(a).trpr) Then
                    x1 = transformX(Sets(a).trpr(0).X, zoomfactor, ax)
                    y1 = transformY(Sets(a).trpr(0).Y, zoomfactor, ay)
                    If isSelected(a) Then
                        pn = magpen5
                    Else
                        pn = magpen
                    End If
                    For i = 1 To Sets(a).trpr.GetUpperBound(0)
                        x2 = transformX(Sets(a).trpr(i).X, zoomfactor, ax)
                        y2 = transformY(Sets(a).trpr(i).Y, zoomfactor, ay)
                        If Not Sets(a).trpr(i).endofline Then
                            g.DrawLine(pn, x1, y1, x2, y2)

                            If CheckBox3.Checked = True Then
                                'draw points in red same as pen? 
                                If x2 >= 0 And x2 <= PictureBox1.Width And y2 >= 0 And y2 <= PictureBox1.Height Then
                                    g.DrawEllipse(Pens.Red, x2 - 3, y2 - 3, 6, 6)
                                End If
                            End If
                        End If
                        x1 = x2
                        y1 = y2
                    Next i
                End If
            Next a
        End If
        'magnified

        'dim max devs
        If CheckBox6.Checked = True Then
            Dim x, y As Integer
            For a = 1 To Sets.GetUpperBound(0)
                If Sets(a).visible Then
                    For i = 1 To Me.myub(Of MyLine)(Sets(a).LinesC)
                        With Sets(a).LinesC(i)
                            x = transformX(.maxdevPoint.X, zoomfactor, ax)
                            y = transformY(.maxdevPoint.Y, zoomfactor, ay)
                            ' Labels a line's maximum deviation only above 2.0, rounded to one
                            ' decimal, so 3.46 shows as 3.5 at the screen position of maxdevPoint.
                            If .maxDeviation > 2.0! Then g.DrawString(Math.Round(.maxDeviation, 1), StringFont, MyBrush, x, y)
                        End With
                    Next i
                End If
            Next
        End If

        'show points
        If CheckBox3.Checked Then
            'show points connected
            If CheckBox2.Checked Then
                ' Marks every connected point with a 6-pixel outline in the set colour, or with an
                ' 8-pixel orange filled circle if the point is selected; points outside the box
                ' are skipped.
                For a = 1 To Sets.GetUpperBound(0)
                    If Sets(a).visible Then
                        If Not IsNothing(Sets(a).pc) Then
                            If isSelected(a) Then
                                pn = redpen5
                            Else
                                pn = New Pen(Color.FromArgb(Sets(a).colorPoints))
                            End If
                            _pp = Sets(a).pc
                            For i = 0 To _pp.GetUpperBound(0)
                                x1 = transformX(_pp(i).X, zoomfactor, ax)
                                y1 = transformY(_pp(i).Y, zoomfactor, ay)
                                If Not _pp(i).selected Then
                                    If x1 >= 0 And x1 <= PictureBox1.Width And y1 >= 0 And y1 <= PictureBox1.Height Then g.DrawEllipse(pn, x1 - 3, y1 - 3, 6, 6)
                                Else
                                    If x1 >= 0 And x1 <= PictureBox1.Width And y1 >= 0 And y1 <= PictureBox1.Height Then g.FillEllipse(Brushes.Orange, x1 - 4, y1 - 4, 8, 8)
                                End If
                            Next i
                            If Not isSelected(a) Then pn.Dispose()
                        End If
                    End If
                Next a
            End If

            'show points versions
            If CheckBox1.Checked Then
                For a = 1 To myub(Sets)
                    If Sets(a).visible Then
                        If Not IsNothing(Sets(a).pr) Then

                            ' Pen choice here is the reverse of the raw line pass: selected sets
                            ' get anthrPen and others the shared Pens.Red, and neither is
                            ' disposed.
                            If isSelected(a) Then
                                pn = anthrPen
                            Else
                                pn = Pens.Red
                            End If

                            _pp = Sets(a).pr
                            For i = 0 To myub(_pp) 'to ena sthn arxh
                                x1 = transformX(_pp(i).X, zoomfactor, ax)
                                y1 = transformY(_pp(i).Y, zoomfactor, ay)

                                If Not _pp(i).selected Then
                                    If x1 >= 0 And x1 <= PictureBox1.Width And y1 >= 0 And y1 <= PictureBox1.Height Then g.DrawEllipse(pn, x1 - 3, y1 - 3, 6, 6)
                                Else
                                    If x1 >= 0 And x1 <= PictureBox1.Width And y1 >= 0 And y1 <= PictureBox1.Height Then g.FillEllipse(Brushes.Orange, x1 - 4, y1 - 4, 8, 8)
                                End If
                            Next i
                        End If
                    End If
                Next a
            End If
        End If
        'show points

        If CheckBox4.Checked Then
            'show weight for each point
            If CheckBox1.Checked Then
                For a = 1 To Sets.GetUpperBound(0)
                    If Sets(a).visible AndAlso Not IsNothing(Sets(a).pr) Then
                        _pp = Sets(a).pr
                        For i = 0 To _pp.GetUpperBound(0)
                            ' The weight circle's diameter is Signal * 0.2 * zoomfactor, stored as
                            ' an Integer. For example, Signal 50 at zoomfactor 2 gives a 20-pixel
                            ' circle whose box starts at (x2-10, y2-10), centred on the point.
                            x1 = _pp(i).Signal * 0.2 * zoomfactor
                            x2 = transformX(_pp(i).X, zoomfactor, ax)
                            y2 = transformY(_pp(i).Y, zoomfactor, ay)
                            g.DrawEllipse(yellowpen, CSng(x2 - x1 / 2), CSng(y2 - x1 / 2), x1, x1)
                        Next i
                    End If
                Next a
            End If

            If CheckBox2.Checked Then
                For a = 1 To Sets.GetUpperBound(0)
                    If Sets(a).visible AndAlso Not IsNothing(Sets(a).pc) Then
                        _pp = Sets(a).pc
                        For i = 0 To _pp.GetUpperBound(0)
                            x1 = _pp(i).Signal * 0.2 * zoomfactor
                            x2 = transformX(_pp(i).X, zoomfactor, ax)
                            y2 = transformY(_pp(i).Y, zoomfactor, ay)
                            g.DrawEllipse(yellowpen, CSng(x2 - x1 / 2), CSng(y2 - x1 / 2), x1, x1)
                        Next i
                    End If
                Next a
            End If
        End If
        'show points


        If ActionStage = LineToXAxis Or ActionStage = LineToYAxis Or ActionStage = MovePerpendicular Then
            If Not SelectedLine.inset = -1 Then
                If isSelected(SelectedLine.inset) Then
                    pn = yellowpen5
                Else
                    pn = redpen5
                End If

                With SelectedLine
                    x2 = transformX(.x2, zoomfactor, ax, 5)
                    y2 = transformY(.y2, zoomfactor, ay)
                    x1 = transformX(.x1, zoomfactor, ax, 6)
                    y1 = transformY(.y1, zoomfactor, ay)
                    g.DrawLine(pn, x1, y1, x2, y2)
                End With
            End If
        End If

        'dimensions
        If CheckBoxDimensionsShow.Checked = True Then
            For a = 1 To Sets.GetUpperBound(0)
                If Sets(a).visible Then
                    ' Raw dimensions (DimR/angR) are used only when raw is checked and connected
                    ' is not; every other combination, including neither checked, uses DimC/angC.
                    If CheckBox1.Checked And Not CheckBox2.Checked Then
                        For i = 0 To myub(Sets(a).DimR)
                            drawdimension(Sets(a).DimR(i), g, wid, hei, zoomfactor, ax, ay)
                        Next
                        For i = 0 To myub(Sets(a).angR)
                            DrawAngleDimension(Sets(a).LinesR, Sets(a).angR(i), g, wid, hei, zoomfactor, ax, ay, a, i)
                        Next
                    Else
                        For i = 0 To myub(Sets(a).DimC)
                            drawdimension(Sets(a).DimC(i), g, wid, hei, zoomfactor, ax, ay)
                        Next
                        For i = 0 To myub(Sets(a).angC)
                            DrawAngleDimension(Sets(a).LinesC, Sets(a).angC(i), g, wid, hei, zoomfactor, ax, ay, a, i)
                        Next
                    End If
                End If
            Next
        End If

        If CheckBox7.Checked = True Then
            For a = 1 To Sets.GetUpperBound(0)
                If Sets(a).visible Then
                    ' Each visible set gets a 35-pixel circle centred on (mvx, mvy), with the set
                    ' index centred inside it through the centred StringFormat.
                    Dim r As Integer = 35
                    x1 = transformX(Sets(a).mvx, zoomfactor, ax, 5)
                    y1 = transformY(Sets(a).mvy, zoomfactor, ay)
                    Dim rec As New Rectangle(CSng(x1 - r / 2), CSng(y1 - r / 2), r, r)
                    Dim sf As New StringFormat
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                    g.DrawEllipse(greenPen, CSng(x1 - r / 2), CSng(y1 - r / 2), r, r)
                    g.DrawString(CStr(a).Trim, MSFont, Brushes.Black, rec, sf)
                End If
            Next a
        End If

        If CheckBox8.Checked = True Then
            For a = 1 To Sets.GetUpperBound(0)
                If Sets(a).visible Then
                    If Not IsNothing(Sets(a).notes) Then
                        For i = 0 To Me.myub(Of STNotes)(Sets(a).notes)
                            With Sets(a).notes(i)
                                x1 = transformX(.px, zoomfactor, ax, 6)
                                y1 = transformY(.py, zoomfactor, ay)
                                ' Note kinds are tested in order. A "STICKER" prefix gives a green
                                ' dot plus text. The oppoint flag gives text with a blue dot
                                ' painted over it. An "OpPoint" prefix without the flag gives only
                                ' the blue dot, and anything else gives only the text.
                                If .t.StartsWith("STICKER") Then
                                    g.FillEllipse(Brushes.Green, x1 - 6, y1 - 6, 12, 12)
                                    g.DrawString(.t, MSFont, Brushes.Black, x1, y1)
                                ElseIf .oppoint Then
                                    g.DrawString(.t, MSFont, Brushes.Black, x1, y1)
                                    g.FillEllipse(Brushes.Blue, x1 - 6, y1 - 6, 12, 12)
                                ElseIf .t.StartsWith("OpPoint") Then
                                    g.FillEllipse(Brushes.Blue, x1 - 6, y1 - 6, 12, 12)
                                Else
                                    g.DrawString(.t, MSFont, Brushes.Black, x1, y1)
                                End If
                            End With
                        Next
                    End If
                End If
            Next
        End If

        ' Drawn whatever the check boxes show, starting from set 2. Each pointsForStatsA(i) is
        ' joined to pointsForStatsB(i) by index, so B must hold at least as many entries as A.
        For a = 2 To myub(Sets)
            If Sets(a).visible Then
                For i = 0 To Me.myub(Of MyPoint)(Sets(a).pointsForStatsA)
                    x1 = transformX(Sets(a).pointsForStatsA(i).X, zoomfactor, ax, 5)
                    y1 = transformY(Sets(a).pointsForStatsA(i).Y, zoomfactor, ay)
                    x2 = transformX(Sets(a).pointsForStatsB(i).X, zoomfactor, ax, 5)
                    y2 = transformY(Sets(a).pointsForStatsB(i).Y, zoomfactor, ay)
                    g.DrawLine(redpen, x1, y1, x2, y2)
                Next
            End If
        Next

        ' Marks the chosen starting point of a perpendicular move with an 18-pixel red dot.
        If ActionStage = MovePerpendicular_From Then
            x1 = transformX(PointToMoveFrom.X, zoomfactor, ax, 6)
            y1 = transformY(PointToMoveFrom.Y, zoomfactor, ay)

            g.FillEllipse(Brushes.Red, x1 - 9, y1 - 9, 18, 18)

        ElseIf ActionStage >= DimensionAddHor Then
            If ActionStage <= DimensionAddAli Then 'is manual in general

                If FirstPointOfDimension.selected Then
                    x1 = transformX(FirstPointOfDimension.X, zoomfactor, ax, 6)
                    y1 = transformY(FirstPointOfDimension.Y, zoomfactor, ay)
                    g.FillEllipse(Brushes.Red, x1 - 6, y1 - 6, 12, 12)
                End If
                If SecondPointOfDimension.selected Then
                    x1 = transformX(SecondPointOfDimension.X, zoomfactor, ax, 6)
                    y1 = transformY(SecondPointOfDimension.Y, zoomfactor, ay)
                    g.FillEllipse(Brushes.Red, x1 - 6, y1 - 6, 12, 12)
                End If
                If PreviousSecondPointOfDimension.selected Then
                    x1 = transformX(PreviousSecondPointOfDimension.X, zoomfactor, ax, 6)
                    y1 = transformY(PreviousSecondPointOfDimension.Y, zoomfactor, ay)
                    g.FillEllipse(Brushes.Red, x1 - 6, y1 - 6, 12, 12)
                End If
                If PreviousFirstPointOfDimension.selected Then
                    x1 = transformX(PreviousFirstPointOfDimension.X, zoomfactor, ax, 6)
                    y1 = transformY(PreviousFirstPointOfDimension.Y, zoomfactor, ay)
                    g.FillEllipse(Brushes.Red, x1 - 6, y1 - 6, 12, 12)
                End If
            End If
        End If

        ' Manual dimensions are drawn on every redraw, with no check box controlling them.
        If Not IsNothing(ManualDimensions) Then
            For i = 0 To myub(ManualDimensions)
                drawdimension(ManualDimensions(i), g, wid, hei, zoomfactor, ax, ay)
            Next i
        End If

        If Not IsNothing(ll) Then
            For Each l In ll
                If l.inset = set1 Then

                    x1 = transformX(l.x1, zoomfactor, ax, 5)
                    y1 = transformY(l.y1, zoomfactor, ay)
                    x2 = transformX(l.x2, zoomfactor, ax, 5)
                    y2 = transformY(l.y2, zoomfactor, ay)

                    g.DrawLine(redpen5, x1, y1, x2, y2)
                End If

                If l.inset = set2 Then
                    x1 = transformX(l.x1, zoomfactor, ax, 5)
                    y1 = transformY(l.y1, zoomfactor, ay)
                    x2 = transformX(l.x2, zoomfactor, ax, 5)
                    y2 = transformY(l.y2, zoomfactor, ay)

                    g.DrawLine(yellowpen5, x1, y1, x2, y2)
                End If
            Next
        End If

        'end of process
        g.Dispose()
        ' The old image is kept until the box holds the new bitmap and only then disposed, so the
        ' control never holds a disposed image.
        Dim oldImage = PictureBox1.Image
        PictureBox1.Image = bm
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub

    ''' <summary>
    ''' Draws all sets into the caller's bitmap, fitted to its size, ignoring visibility and check
    ''' boxes. Connected lines are black and raw lines red, with no markers or overlays.
    ''' </summary>
    Sub DrawPictureToImg(ByRef img As Bitmap)
        Dim wid As Integer = img.Width
        Dim hei As Integer = img.Height

        If wid <= 0 Or hei <= 0 Then Exit Sub 'sth wrong

        ' Skips drawing when the pmin-pmax extent is 10 units or shorter, leaving the bitmap
        ' untouched.
        If Distance(pmax, pmin) <= 10 Then Exit Sub
        If IsNothing(Sets) Then Exit Sub

        ' Scale is the smaller of the two axis fits, keeping 10 pixels of margin on each side. For
        ' a 520x320 image and an extent of 100x50, the scales are 500/100 = 5 and 300/50 = 6, so
        ' zoomfactor becomes 5.
        zoomfactor = (wid - 20) / (pmax.X - pmin.X)
        Dim zf As Single = (hei - 20) / (pmax.Y - pmin.Y)
        If zf < zoomfactor Then
            zoomfactor = zf
        End If

        ' Offsets centre the extent. With pmin (0,0), pmax (100,50) and zoomfactor 5, ax = 260 -
        ' 250 = 10 and ay = 160 - 125 = 35. These overwrite the shared view fields that
        ' DrawPicture uses.
        ax = wid / 2 - (pmax.X + pmin.X) * zoomfactor / 2
        ay = hei / 2 - (pmax.Y + pmin.Y) * zoomfactor / 2
        Dim g As Graphics = Graphics.FromImage(img)
        Dim x1, y1, x2, y2 As Integer
        Dim pblack As New Pen(Color.Black)
        Dim pRed As New Pen(Color.Red)

        g.Clear(Color.White)

        'connected lines
        For a = 1 To Sets.GetUpperBound(0)
            If Not IsNothing(Sets(a).pc) Then
                ' Transforms inline: x = zoomfactor*X + ax and y = hei - zoomfactor*Y - ay, so Y
                ' grows upward. In the example, Y=0 maps to row 285 and Y=50 to row 35.
                x1 = zoomfactor * Sets(a).pc(0).X + ax
                y1 = hei - zoomfactor * Sets(a).pc(0).Y - ay
                ' Starts at 0, so the first pass draws pc(0) to itself; the raw loop below starts
                ' at 1.
                For i = 0 To Sets(a).pc.GetUpperBound(0)
                    x2 = zoomfactor * Sets(a).pc(i).X + ax
                    y2 = hei - zoomfactor * Sets(a).pc(i).Y - ay
                    If Not Sets(a).pc(i).endofline Then g.DrawLine(pblack, x1, y1, x2, y2)
                    x1 = x2
                    y1 = y2
                Next i
            End If
        Next a

        For a = 1 To Sets.GetUpperBound(0)
            If Not IsNothing(Sets(a).pr) Then
                x1 = zoomfactor * Sets(a).pr(0).X + ax
                y1 = hei - zoomfactor * Sets(a).pr(0).Y - ay
                For i = 1 To Sets(a).pr.GetUpperBound(0)
                    x2 = zoomfactor * Sets(a).pr(i).X + ax
                    y2 = hei - zoomfactor * Sets(a).pr(i).Y - ay
                    If Not Sets(a).pr(i).endofline Then g.DrawLine(pRed, x1, y1, x2, y2)
                    x1 = x2
                    y1 = y2
                Next i
            End If
        Next a
        ' The Graphics and both pens are created here and disposed here; the bitmap stays owned by
        ' the caller.
        g.Dispose()
        pblack.Dispose()
        pRed.Dispose()
    End Sub

    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        ' Focusing the box on mouse entry lets it receive keyboard and mouse-wheel input without a
        ' click.
        PictureBox1.Focus()
    End Sub
End Class
