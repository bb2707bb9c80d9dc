' Shared helpers for a drawing of scanned measurement sets. They shift a set's geometry, draw
' linear and angle dimensions on a GDI+ Graphics with a built-in stroke font, and convert between
' model and screen coordinates. They also parse comma-separated scanner lines into points and
' write the sets out as DXF text. Screen drawing goes through transformX/transformY, which mirror
' X against the picture box width, and the transScrToReal functions undo that mapping with Form1's
' current pan and zoom. DXF export is driven by GenerateDXF, which loads the options, sets the
' module-wide DXFUnitsDivision and DXFDecimalPlaces, and joins header, layer, block and entity
' fragments from the Dxf builders in the order the format needs; those builders read the two
' fields, so they give export-ready values only after GenerateDXF has set them.
Imports System.IO
Imports System.Globalization

Module Module1
    ''' <summary>
    ''' Scale factor applied to every DXF coordinate and size. GenerateDXF sets it from the chosen
    ''' export unit, and the cases convert from millimetres: "cm" sets 0.1, so a model value of 1250
    ''' is written as 125. The default of 1.0 writes values unchanged.
    ''' </summary>
    Public DXFUnitsDivision As Double = 1.0
    ''' <summary>
    ''' Rounding places used by DxfCstr, chosen per unit by GenerateDXF alongside DXFUnitsDivision.
    ''' Math.Round accepts at most 15 places, so a larger value here would make every DxfCstr call
    ''' throw.
    ''' </summary>
    Public DXFDecimalPlaces As Byte = 1

    ''' <summary>
    ''' Export switches that LoadDXFSettingsFromFile fills from four text lines, one per field in
    ''' declaration order, and that GenerateDXF reads once per export.
    ''' </summary>
    Public Structure DXFExportOptions
        Public UseByBlockTraced As Boolean
        Public UseByBlockPoints As Boolean
        Public SkipSignalExport As Boolean
        ''' <summary>
        ''' Compared exactly and case-sensitively in GenerateDXF against "App", "inch", "cm" and
        ''' "m". Any other text, or Nothing when the settings file is absent, exports in model units
        ''' with 0 decimal places.
        ''' </summary>
        Public DefaultUnit As String
    End Structure

    ''' <summary>
    ''' Translates one data set in place by (dx, dy) in model units. Every positional member is
    ''' shifted. For the two line arrays, the equation coefficients are then recomputed from the
    ''' moved endpoints, because the members that depend on absolute position (b and c1) would
    ''' otherwise still describe the old line. ByRef makes the caller's variable receive the
    ''' changes, including the mvx/mvy totals at the end.
    ''' </summary>
    Public Sub MoveData(ByRef newdata As Form1.SetsOfData, dx As Single, dy As Single)
        ' Each array is optional: a Nothing array is skipped rather than treated as an error, so a
        ' set holding only some kinds of data can still be moved.
        If Not newdata.pr Is Nothing Then
            For i = 0 To newdata.pr.GetUpperBound(0)
                newdata.pr(i).X += dx
                newdata.pr(i).Y += dy
            Next
        End If
        If Not newdata.pc Is Nothing Then
            For i = 0 To newdata.pc.GetUpperBound(0)
                newdata.pc(i).X += dx
                newdata.pc(i).Y += dy
            Next
        End If
        If Not newdata.trpr Is Nothing Then
            For i = 0 To newdata.trpr.GetUpperBound(0)
                newdata.trpr(i).X += dx
                newdata.trpr(i).Y += dy
            Next
        End If
        If Not newdata.trpc Is Nothing Then
            For i = 0 To newdata.trpc.GetUpperBound(0)
                newdata.trpc(i).X += dx
                newdata.trpc(i).Y += dy
            Next
        End If
        ' a and b are the slope-intercept form y = a*x + b. Example: the line (0,0)-(10,5) moved
        ' by (2,3) becomes (2,3)-(12,8), giving a = 5/10 = 0.5 and b = 3 - 0.5*2 = 2.
        If Not newdata.LinesR Is Nothing Then
            For j = 0 To newdata.LinesR.GetUpperBound(0)
                With newdata.LinesR(j)
                    .maxdevPoint.X += dx
                    .maxdevPoint.Y += dy
                    .x1 += dx
                    .y1 += dy
                    .x2 += dx
                    .y2 += dy
                    ' A zero X span would divide by zero, so vertical lines are marked with a =
                    ' +Infinity and keep their X position in b instead of an intercept. Code that
                    ' reads a and b has to test for the infinity before using them as a slope.
                    If .x2 - .x1 <> 0 Then
                        .a = (.y2 - .y1) / (.x2 - .x1)
                        .b = .y1 - .a * .x1
                    Else
                        .a = Single.PositiveInfinity
                        .b = .x1
                    End If
                    ' Normal form a1*x + b1*y + c1 = 0, which also covers vertical lines. For the
                    ' moved example: a1 = 3 - 8 = -5, b1 = 12 - 2 = 10, c1 = 2*8 - 12*3 = -20, and
                    ' the point (2,3) gives -10 + 30 - 20 = 0. A translation leaves a1 and b1 as
                    ' they were; only c1 changes.
                    .a1 = .y1 - .y2
                    .b1 = .x2 - .x1
                    .c1 = .x1 * .y2 - .x2 * .y1
                End With
            Next
        End If
        ' The same update as for LinesR, applied field for field; any change to one block has to
        ' be made in the other as well.
        If Not newdata.LinesC Is Nothing Then
            For j = 0 To newdata.LinesC.GetUpperBound(0)
                With newdata.LinesC(j)
                    .maxdevPoint.X += dx
                    .maxdevPoint.Y += dy
                    .x1 += dx
                    .y1 += dy
                    .x2 += dx
                    .y2 += dy
                    If .x2 - .x1 <> 0 Then
                        .a = (.y2 - .y1) / (.x2 - .x1)
                        .b = .y1 - .a * .x1
                    Else
                        .a = Single.PositiveInfinity
                        .b = .x1
                    End If
                    .a1 = .y1 - .y2
                    .b1 = .x2 - .x1
                    .c1 = .x1 * .y2 - .x2 * .y1
                End With
            Next
        End If
        ' Only the two measured points move. The l1, l2 and arrow members are offsets relative to
        ' these points, as BuildDimensionFromPoints builds them, so they stay valid without
        ' change.
        If Not newdata.DimR Is Nothing Then
            For i = 0 To newdata.DimR.GetUpperBound(0)
                newdata.DimR(i).p1.X += dx
                newdata.DimR(i).p1.Y += dy
                newdata.DimR(i).p2.X += dx
                newdata.DimR(i).p2.Y += dy
            Next
        End If
        If Not newdata.DimC Is Nothing Then
            For i = 0 To newdata.DimC.GetUpperBound(0)
                newdata.DimC(i).p1.X += dx
                newdata.DimC(i).p1.Y += dy
                newdata.DimC(i).p2.X += dx
                newdata.DimC(i).p2.Y += dy
            Next
        End If
        ' The vertex and the label position move. The two sides of the angle are looked up by line
        ' index when the angle is drawn, so they follow the moved lines on their own.
        If Not newdata.angR Is Nothing Then
            For i = 0 To newdata.angR.GetUpperBound(0)
                newdata.angR(i).xc += dx
                newdata.angR(i).yc += dy
                newdata.angR(i).textxy.X += dx
                newdata.angR(i).textxy.Y += dy
            Next
        End If
        If Not newdata.angC Is Nothing Then
            For i = 0 To newdata.angC.GetUpperBound(0)
                newdata.angC(i).xc += dx
                newdata.angC(i).yc += dy
                newdata.angC(i).textxy.X += dx
                newdata.angC(i).textxy.Y += dy
            Next
        End If
        ' Notes are anchored by a single point (px, py).
        If Not newdata.notes Is Nothing Then
            For i = 0 To newdata.notes.GetUpperBound(0)
                newdata.notes(i).px += dx
                newdata.notes(i).py += dy
            Next
        End If
        ' mvx/mvy add up the total shift of the set, so the origin marker that GenerateDXF draws
        ' at (mvx, mvy) moves with the data. Two calls with dx = 5 and then dx = 3 leave mvx 8
        ' larger.
        newdata.mvx += dx
        newdata.mvy += dy
    End Sub
    ''' <summary>
    ''' Draws an angle dimension between two lines from ll in screen space: a circle mark at each
    ''' end of an arc centred on the vertex, the arc itself, and the angle in degrees along the
    ''' bisector. The sizes follow Form1.lettersheight, so the marks keep their screen size whatever
    ''' nscale is; only the vertex position goes through the zoom. The width, height, indset and
    ''' indangr parameters do not affect the drawing.
    ''' </summary>
    Sub DrawAngleDimension(ll As Form1.MyLine(), dima As Form1.StAngleDimension, ByRef img As Graphics, width As Integer, height As Integer, nscale As Single, nax As Integer, nay As Integer, Optional indset As Integer = -1, Optional indangr As Integer = -1)
        ' Nothing is drawn when Form1.myub reports a bound below 0 for the line array, or when the
        ' first line's start X is exactly 0.
        If Form1.myub(ll) < 0 Then Exit Sub
        If ll(0).x1 = 0 Then Exit Sub
        Dim pen As Pen = New Pen(Color.Black)

        ' transformX takes a fourth argument, but its result depends only on the first three.
        Dim centerX As Single = transformX(dima.xc, nscale, nax, 1)         ' Vertex of the angle
        Dim centerY As Single = transformY(dima.yc, nscale, nay)         ' Vertex of the angle
        ' The mark radius is 0.2 and the arc radius 2.5 letter heights; with lettersheight 20 that
        ' gives 4 and 50 pixels.
        Dim arrow_radius As Single = Form1.lettersheight * 0.2 ' Radius of arrow circles
        Dim arc_radius As Single = Form1.lettersheight * 2.5   ' Radius of the arc

        ' Calculate points on the circle using trigonometry
        Dim x1 As Single = ll(dima.line1).x1, y1 As Single = ll(dima.line1).y1
        ' The vertex is line1's end point (x2, y2). Only line2's end point is read, so the angle
        ' is measured at line1's end wherever line2 starts.
        Dim x2 As Single = ll(dima.line1).x2, y2 As Single = ll(dima.line1).y2
        Dim x3 As Single = ll(dima.line2).x2, y3 As Single = ll(dima.line2).y2

        ' Both directions point away from the vertex in model coordinates: angle1 toward line1's
        ' start and angle2 toward line2's end. Their difference, lifted by 2π when it is negative,
        ' is the swing in the range 0 to 2π, measured from line1 to line2 counter-clockwise in
        ' model terms.
        Dim angle1 As Single = Math.Atan2(y1 - y2, x1 - x2)
        Dim angle2 As Single = Math.Atan2(y3 - y2, x3 - x2)
        ' Calculate the angle between the two lines
        Dim swingAngle As Single = angle2 - angle1
        ' Normalize the swing angle to be within [0, 2π]
        If swingAngle < 0 Then swingAngle += 2 * Math.PI

        ' Step 3: Calculate points on the arc for the arrows
        Dim startX As Single = centerX + arc_radius * Math.Cos(angle1 + Math.PI)
        ' Adding π to the angle and subtracting the sine maps a model direction θ to the screen
        ' offset (-cos θ, sin θ). That is the same mirroring transformX applies to X, while screen
        ' Y keeps the sign of model Y, so the marks sit on the two drawn lines. Example: θ = 0
        ' puts the mark arc_radius pixels to the left of the vertex.
        Dim startY As Single = centerY - arc_radius * Math.Sin(angle1 + Math.PI)
        Dim endX As Single = centerX + arc_radius * Math.Cos(angle2 + Math.PI)
        Dim endY As Single = centerY - arc_radius * Math.Sin(angle2 + Math.PI)

        ' Step 4: Draw arrows at the points where the lines start
        ' Draw small circles to represent the arrows
        img.DrawEllipse(pen, startX - arrow_radius, startY - arrow_radius, arrow_radius * 2, arrow_radius * 2)
        img.DrawEllipse(pen, endX - arrow_radius, endY - arrow_radius, arrow_radius * 2, arrow_radius * 2)

        ' Step 5: Draw the arc to indicate the angle
        Dim rect As New RectangleF(centerX - arc_radius, centerY - arc_radius, arc_radius * 2, arc_radius * 2)
        ' GDI+ takes arc angles in degrees, clockwise from the screen +X axis, so the model angle
        ' is converted here. The start is 90 - angle1 in degrees when the swing is below 180°, and
        ' -90 - angle1 otherwise. Example: angle1 = 0 with a 90° swing starts the arc at 90° and
        ' sweeps 90° clockwise.
        Dim sweepAngle As Single
        If swingAngle < Math.PI Then
            ' Draw arc from start to end angles
            sweepAngle = -(angle1 * 180.0 / Math.PI + 90) + 180
        Else
            sweepAngle = -(angle1 * 180.0 / Math.PI + 90)
        End If
        ' The sweep is the full swing converted to degrees; because it is positive, the arc always
        ' runs clockwise from the start angle.
        img.DrawArc(pen, rect, sweepAngle, swingAngle * 180.0 / Math.PI)

        ' Rounded to 2 places first and then again by MyCstr to Form1.DecimalPlaces, so the label
        ' shows the smaller of the two precisions.
        Dim numberString As String = MyCstr(Math.Round(swingAngle * 180.0 / Math.PI, 2))
        ' The label is turned to the bisector direction angle1 + swing/2; DrawText treats an angle
        ' of π/2 as horizontal text.
        Dim textangle As Single = angle1 + swingAngle / 2
        ' The label centre lies on the bisector, one letter height outside the arc, using the same
        ' mirrored mapping as the marks.
        startX = centerX + (arc_radius + Form1.lettersheight) * Math.Cos(swingAngle / 2 + angle1 + Math.PI)
        startY = centerY - (arc_radius + Form1.lettersheight) * Math.Sin(swingAngle / 2 + angle1 + Math.PI)
        Dim textxy As New Form1.MyPoint
        textxy.X = startX
        textxy.Y = startY
        DrawText(img, textxy, Form1.lettersheight, textangle, numberString)
    End Sub

    ''' <summary>
    ''' Draws the string s centred on xy in the program's own stroke font, with letter height h in
    ''' pixels, rotated by angleoriginal. Only the digits 0-9, "." and "-" are drawn; any other
    ''' character is skipped without moving the pen, which shifts the centring. A thick white stroke
    ''' is drawn first through the middle of the text so that lines under the label are partly
    ''' blanked out.
    ''' </summary>
    Sub DrawText(im As Graphics, xy As Form1.MyPoint, h As Single, angleoriginal As Single, s As String)
        Dim pen2 As Pen = New Pen(Color.Black)
        Dim pen3 As Pen = New Pen(Color.White)
        ' The angle is converted so that angleoriginal = π/2 gives angle 0, cn = 1 and sn = 0,
        ' that is text running left to right with no rotation; other values turn it around xy.
        Dim angle As Single = -angleoriginal + Math.PI / 2
        Dim cn As Single = Math.Cos(angle)
        Dim sn As Single = Math.Sin(angle)

        ' Each glyph cell is 0.67h wide and followed by a 0.2h gap, which matches the unit-square
        ' coordinates in Initialize_letters, where glyphs reach at most X = 0.67.
        Dim x_letters As Single = h * 0.67
        Dim x_space As Single = h * 0.2
        Dim mkos As Integer = s.Length
        ' Total width of n glyphs and n - 1 gaps. Example: "12.5" with h = 10 gives 4*6.7 + 3*2 =
        ' 32.8.
        Dim textlenght As Single = mkos * x_letters + (mkos - 1) * x_space
        ' A dot advances the pen by less than a full cell, so the centring width is reduced by
        ' 0.67 * 0.4477... = 0.3h. The reduction is made once, however many dots the string holds.
        ' For the example above, 32.8 - 3 = 29.8.
        If s.Contains(".") Then
            textlenght = textlenght - x_letters * 0.4477611940298507
        End If
        ' The top-left corner of the unrotated text box, relative to its centre: half the width to
        ' the left and half the height down, since glyph Y runs from 0 at the baseline to -1 at
        ' the top.
        Dim cornerx As Single = -textlenght / 2
        Dim cornery As Single = h / 2
        ' Standard 2D rotation by angle (x*cn - y*sn, y*cn + x*sn), then a shift to the screen
        ' position. All later points are built from this corner with the same rotation.
        Dim cornerx1 As Single = cornerx * cn - cornery * sn
        Dim cornery1 As Single = cornery * cn + cornerx * sn
        cornerx1 = xy.X + cornerx1
        cornery1 = xy.Y + cornery1
        ' Pen advance per glyph, split into its screen X and Y components so each glyph start
        ' simply adds (dxp, dyp).
        Dim dx As Single = x_letters + x_space
        Dim ofsetx, ofsety As Single
        Dim dxp As Single = dx * cn
        Dim dyp As Single = dx * sn
        ' The 3-pixel white pen forms the background stroke; the glyphs themselves use the 1-pixel
        ' black pen2.
        pen3.Width = 3.0
        ' These are Integers, so each rotated point is rounded to whole pixels as it is assigned.
        Dim x1, x2, y1, y2, number As Integer

        ' The background stroke runs at half height (-h/2 from the baseline corner) from one gap
        ' before the first glyph to one gap past the end of the text, and is drawn before the
        ' glyphs so that they stay on top.
        x1 = (-x_space * cn - (-h / 2) * sn) + cornerx1
        y1 = (-h / 2 * cn + (-x_space * sn)) + cornery1
        x2 = ((textlenght + x_space) * cn - (-h / 2) * sn) + cornerx1
        y2 = (-h / 2 * cn + ((textlenght + x_space) * sn)) + cornery1
        im.DrawLine(pen3, x1, y1, x2, y2)

        ofsetx = cornerx1
        ofsety = cornery1
        ' Characters are read one at a time; an empty string draws only the background stroke.
        For i = 0 To mkos - 1
            Select Case s(i)
                Case "0"c To "9"c
                    ' Val of a single digit gives its value, which is also its row in garrletters
                    ' and length_letters.
                    number = Val(s(i))
                    x1 = (Form1.garrletters(number, 0).X * cn - Form1.garrletters(number, 0).Y * sn) * h + ofsetx
                    y1 = (Form1.garrletters(number, 0).Y * cn + Form1.garrletters(number, 0).X * sn) * h + ofsety
                    ' Each glyph is an open polyline: points 0 to length_letters(number) of its
                    ' row, joined in order, scaled by h and rotated by the same (cn, sn) as the
                    ' corner.
                    For j = 1 To Form1.length_letters(number)
                        x2 = (Form1.garrletters(number, j).X * cn - Form1.garrletters(number, j).Y * sn) * h + ofsetx
                        y2 = (Form1.garrletters(number, j).Y * cn + Form1.garrletters(number, j).X * sn) * h + ofsety
                        im.DrawLine(pen2, x1, y1, x2, y2)
                        x1 = x2
                        y1 = y2
                    Next
                    ' A full cell is advanced after each digit.
                    ofsetx = ofsetx + dxp
                    ofsety = ofsety + dyp
                ' The dot is row 10 of the glyph table, a single short stroke from its point 0 to
                ' point 1.
                Case "."c
                    number = 10
                    x1 = (Form1.garrletters(number, 0).X * cn - Form1.garrletters(number, 0).Y * sn) * h + ofsetx
                    y1 = (Form1.garrletters(number, 0).Y * cn + Form1.garrletters(number, 0).X * sn) * h + ofsety
                    x2 = (Form1.garrletters(number, 1).X * cn - Form1.garrletters(number, 1).Y * sn) * h + ofsetx
                    y2 = (Form1.garrletters(number, 1).Y * cn + Form1.garrletters(number, 1).X * sn) * h + ofsety
                    im.DrawLine(pen2, x1, y1, x2, y2)
                    ' A dot moves the pen only 0.7 of a cell, which is why the centring width was
                    ' reduced when the string holds a dot.
                    ofsetx = ofsetx + dxp * 0.7
                    ofsety = ofsety + dyp * 0.7
                ' The minus sign has no table entry; it is a fixed stroke at half height from X =
                ' 0.17 to X = 0.5 of the cell.
                Case "-"c
                    x1 = (0.17 * cn - (-0.5) * sn) * h + ofsetx
                    y1 = (-0.5 * cn + (0.17 * sn)) * h + ofsety
                    x2 = (0.5 * cn - (-0.5) * sn) * h + ofsetx
                    y2 = (-0.5 * cn + (0.5 * sn)) * h + ofsety
                    im.DrawLine(pen2, x1, y1, x2, y2)
                    ofsetx = ofsetx + dxp
                    ofsety = ofsety + dyp


            End Select
        Next
        ' Only the two pens are disposed; the Graphics belongs to the caller.
        pen2.Dispose()
        pen3.Dispose()

    End Sub

    ''' <summary>
    ''' Returns a line through point at right angles to inputLine, given both as normal-form
    ''' coefficients (a1, b1, c1) and as two endpoints. Only a1 and b1 of the input are read. The
    ''' other fields of the result (a, b, maxdevPoint) keep their defaults. The second endpoint
    ''' always lies 10 model units from point, counted along X or along Y.
    ''' </summary>
    Function GetPerpendicularLine(inputLine As Form1.MyLine, point As Form1.MyPoint) As Form1.MyLine
        GetPerpendicularLine = New Form1.MyLine()
        With inputLine
            Dim A, B As Single
            Dim x1, y1 As Single
            A = .a1
            B = .b1
            x1 = point.X
            y1 = point.Y

            ' a1 = y1 - y2 is 0 when the input is horizontal, so the answer is the vertical line x
            ' = point.X, written as 1*x + 0*y - x1 = 0, with endpoints 10 units below and above
            ' the point.
            If A = 0 Then
                ' If the slope is undefined (a1 = 0), it's a vertical line
                GetPerpendicularLine.a1 = 1
                GetPerpendicularLine.b1 = 0
                GetPerpendicularLine.c1 = -x1
                GetPerpendicularLine.x1 = x1
                GetPerpendicularLine.y1 = y1 - 10
                GetPerpendicularLine.x2 = x1
                GetPerpendicularLine.y2 = y1 + 10
            ElseIf B = 0 Then
                ' If the slope is zero (b1 = 0), it's a horizontal line
                GetPerpendicularLine.a1 = 0
                ' Reached when b1 = x2 - x1 is 0, that is for a vertical input, so the result is
                ' the horizontal line y = point.Y, with endpoints 10 units either side.
                GetPerpendicularLine.b1 = 1
                GetPerpendicularLine.c1 = -y1
                GetPerpendicularLine.x1 = x1 - 10
                GetPerpendicularLine.y1 = y1
                GetPerpendicularLine.x2 = x1 + 10
                GetPerpendicularLine.y2 = y1
            Else
                ' General case: find the equation of the perpendicular line
                Dim Aperp, Cperp As Single
                ' Swapping the normal components, (a1, b1) becomes (b1, -a1), turns the normal by
                ' 90°. Example: the input (0,0)-(10,10) has a1 = -10 and b1 = 10, so the
                ' perpendicular has a1 = 10 and b1 = 10; through (5,5) that gives c1 = -100.
                Aperp = B
                Cperp = -A
                GetPerpendicularLine.a1 = Aperp
                GetPerpendicularLine.b1 = Cperp
                GetPerpendicularLine.c1 = -(GetPerpendicularLine.a1 * x1 + GetPerpendicularLine.b1 * y1)
                ' Find two points on the perpendicular line
                Dim x2, y2 As Single
                ' The second endpoint is 10 units further in X, with Y solved from the equation.
                ' Continuing the example: x2 = 15 and y2 = (-150 + 100)/10 = -5, so the segment
                ' (5,5)-(15,-5) runs at right angles to (0,0)-(10,10). b1 cannot be 0 here,
                ' because that case was handled above.
                x2 = x1 + 10
                y2 = (-GetPerpendicularLine.a1 * x2 - GetPerpendicularLine.c1) / GetPerpendicularLine.b1
                GetPerpendicularLine.x1 = x1
                GetPerpendicularLine.y1 = y1
                GetPerpendicularLine.x2 = x2
                GetPerpendicularLine.y2 = y2
            End If
        End With
    End Function

    ''' <summary>
    ''' Draws a linear dimension prepared by BuildDimensionFromPoints: two extension lines, a
    ''' dimension line with circle marks at both ends, and the text at its midpoint. The measured
    ''' points go through the zoom, while every offset (l1, l2, arrow) is multiplied by
    ''' Form1.lettersheight. The decoration therefore keeps a constant pixel size as the view zooms.
    ''' </summary>
    Sub drawdimension(dime As Form1.StDimension, im As Graphics, imwidth As Integer, imheight As Integer, nscale As Single, nax As Single, nay As Single)
        Dim pen As Pen = New Pen(Color.Black)
        Dim xx1, yy1, xx2, yy2 As Single
        ' Both measured points are converted to screen pixels; the last transformX argument does
        ' not change the result.
        xx1 = transformX(dime.p1.X, nscale, nax, 2)
        yy1 = transformY(dime.p1.Y, nscale, nay)
        xx2 = transformX(dime.p2.X, nscale, nax, 3)
        yy2 = transformY(dime.p2.Y, nscale, nay)
        Dim textp As Form1.MyPoint
        ' Offsets are stored in model orientation. X is subtracted and Y added to match the
        ' mirrored X axis of transformX, so each extension line runs from l1 to l2 letter heights
        ' away from its measured point on the side BuildDimensionFromPoints picked.
        Dim x1 As Integer = Math.Round(Math.Round(xx1 - dime.l1.X * Form1.lettersheight, 0))
        Dim y1 As Integer = Math.Round(Math.Round(yy1 + dime.l1.Y * Form1.lettersheight, 0))
        Dim x2 As Integer = Math.Round(Math.Round(xx1 - dime.l2.X * Form1.lettersheight, 0))
        Dim y2 As Integer = Math.Round(Math.Round(yy1 + dime.l2.Y * Form1.lettersheight, 0))
        im.DrawLine(pen, x1, y1, x2, y2)

        x1 = Math.Round(Math.Round(xx2 - dime.l1.X * Form1.lettersheight, 0))
        y1 = Math.Round(Math.Round(yy2 + dime.l1.Y * Form1.lettersheight, 0))
        x2 = Math.Round(Math.Round(xx2 - dime.l2.X * Form1.lettersheight, 0))
        y2 = Math.Round(Math.Round(yy2 + dime.l2.Y * Form1.lettersheight, 0))
        im.DrawLine(pen, x1, y1, x2, y2)

        ' arrow(4) and arrow(5) hold the same offset, so the dimension line runs parallel to
        ' p1-p2, at L2 letter heights from it.
        x1 = Math.Round(Math.Round(xx1 - dime.arrow(4).X * Form1.lettersheight, 0))
        y1 = Math.Round(Math.Round(yy1 + dime.arrow(4).Y * Form1.lettersheight, 0))
        x2 = Math.Round(Math.Round(xx2 - dime.arrow(5).X * Form1.lettersheight, 0))
        y2 = Math.Round(Math.Round(yy2 + dime.arrow(5).Y * Form1.lettersheight, 0))
        ' The text is centred on the dimension line; the averages of the rounded pixel ends go
        ' into a Single point, so an odd sum keeps its .5.
        textp.X = (x1 + x2) / 2
        textp.Y = (y1 + y2) / 2

        ' The end marks are circles of 0.2 letter heights, the same size as in DrawAngleDimension.
        Dim cir_r As Single = Form1.lettersheight * 0.2

        im.DrawEllipse(pen, x1 - cir_r, y1 - cir_r, cir_r * 2, cir_r * 2)
        im.DrawEllipse(pen, x2 - cir_r, y2 - cir_r, cir_r * 2, cir_r * 2)

        im.DrawLine(pen, x1, y1, x2, y2)
        ' The text is turned by the stored textangle, which for a horizontal dimension is π/2 and
        ' so prints horizontally in DrawText.
        DrawText(im, textp, Form1.lettersheight, dime.textangle, dime.text)
    End Sub

    ''' <summary>
    ''' Model X to screen pixel X. The result is mirrored against the picture box width, so larger
    ''' model X appears further left. Example: width 800, scale 0.5, ax 100 and X = 200 give 800 -
    ''' round(200) = 600. Math.Round uses round-half-to-even. The last parameter does not enter the
    ''' result.
    ''' </summary>
    Function transformX(X As Single, gscale As Single, ax As Single, Optional debug As Integer = 0) As Integer
        transformX = Form1.PictureBox1.Width - Math.Round(gscale * X + ax, 0)
    End Function
    ''' <summary>
    ''' Model Y to screen pixel Y without mirroring, so larger model Y appears lower on screen.
    ''' Example: scale 0.5, ay 50 and y = 200 give 150.
    ''' </summary>
    Function transformY(y As Single, gscale As Single, ay As Single) As Integer
        transformY = Math.Round(gscale * y + ay, 0)
    End Function

    ''' <summary>
    ''' Inverse of transformX, using Form1.ax and Form1.zoomfactor; these must be the pan and scale
    ''' the picture was drawn with. Example: width 800, ax 100, zoom 0.5 and screen X 600 give -(600
    ''' - 800 + 100)/0.5 = 200. The Integer return rounds the result to whole model units.
    ''' </summary>
    Function transScrToRealX(x_screen As Single) As Integer
        transScrToRealX = -(x_screen - Form1.PictureBox1.Width + Form1.ax) / Form1.zoomfactor
    End Function

    ''' <summary>
    ''' Inverse of transformY with Form1.ay and Form1.zoomfactor; as above, the Integer result loses
    ''' fractions of a model unit. callid does not affect the result.
    ''' </summary>
    Function transScrToRealy(y_screen As Single, Optional callid As Integer = 0) As Integer
        transScrToRealy = (y_screen - Form1.ay) / Form1.zoomfactor
    End Function
    ''' <summary>
    ''' Converts a mouse point to model coordinates with the two inverse functions; callid is not
    ''' used.
    ''' </summary>
    Function transScrToReal(ScreenPoint As Point, Optional callid As Integer = 0) As Form1.MyPoint
        transScrToReal.Y = transScrToRealy(ScreenPoint.Y, 8)
        transScrToReal.X = transScrToRealX(ScreenPoint.X)
    End Function

    ''' <summary>
    ''' Fills a dimension from two model points. It stores the points, picks which side of the
    ''' measured segment the dimension is drawn on, and records relative offsets for the extension
    ''' lines and arrows, in letter-height units, for drawdimension to scale. It also stores the
    ''' rounded, unit-scaled length as text. The arrow array is reallocated to indices 0-8 on every
    ''' call.
    ''' </summary>
    Public Sub BuildDimensionFromPoints(ByRef dimension As Form1.StDimension, x1 As Single, y1 As Single, x2 As Single, y2 As Single)
        ' Sizes in letter heights: L1 is where the extension lines end, t1 the gap before they
        ' start, L2 the distance of the dimension line, t2 the arrow length and d half the arrow
        ' width.
        Dim L1 As Single = 2.9
        Dim t1 As Single = 0.6
        Dim L2 As Single = 2.5
        Dim t2 As Single = 1
        Dim d As Single = 0.2
        dimension.p1.X = x1
        dimension.p1.Y = y1
        dimension.p2.X = x2
        dimension.p2.Y = y2

        ' a1 is the direction from p1 to p2; a2 and a3 are its two normals, turned 90° either way.
        Dim a1 As Single = Math.Atan2(y2 - y1, x2 - x1)
        Dim a2, a3 As Single
        a2 = a1 - Math.PI / 2
        a3 = a1 + Math.PI / 2
        ' Temporary use of l1 and l2: they hold the points L1 units along each normal from p1 so
        ' that the two sides can be compared. They are overwritten with relative offsets below.
        dimension.l1.X = x1 + L1 * Math.Cos(a2)
        dimension.l1.Y = y1 + L1 * Math.Sin(a2)
        dimension.l2.X = x1 + L1 * Math.Cos(a3)
        dimension.l2.Y = y1 + L1 * Math.Sin(a3)

        Dim textangle As Single
        ' The side whose test point lies farther from the model origin (0,0) wins, so the
        ' dimension sits away from the origin. Example: p1 = (0,100) and p2 = (100,100) give the
        ' test points (0,97.1) and (0,102.9); the second is farther, so textangle = a3 = π/2. On a
        ' tie, a3 is chosen.
        If Form1.Distance(dimension.l1.X, dimension.l1.Y, 0, 0) > Form1.Distance(dimension.l2.X, dimension.l2.Y, 0, 0) Then
            textangle = a2
        Else
            textangle = a3
        End If
        ' From here on, l1 and l2 are offsets relative to a measured point along the chosen
        ' normal: l1 at the 0.6 gap and l2 at the 2.9 end. In the example, l1 = (0,0.6) and l2 =
        ' (0,2.9).
        dimension.l1.X = t1 * Math.Cos(textangle)
        dimension.l1.Y = t1 * Math.Sin(textangle)
        dimension.l2.X = L1 * Math.Cos(textangle)
        dimension.l2.Y = L1 * Math.Sin(textangle)
        Dim p, p1 As Form1.MyPoint
        ' Index 0 is never filled here. Indices 1-4 describe the end at p1 and 5-8 the end at p2.
        ReDim dimension.arrow(8)
        ' arrow(1) is the tip at the first end, L2 along the normal from the measured point, with
        ' the origin standing in for that point.
        p = offsetpoint(0, 0, L2, textangle)
        dimension.arrow(1) = p
        ' The arrow base is t2 further along the segment direction. Its two corners lie d either
        ' side, across the segment, and arrow(4) repeats the tip, so that indices 1-4 trace a
        ' closed triangle.
        p1 = offsetpoint(p.X, p.Y, t2, a1)
        dimension.arrow(2) = offsetpoint(p1.X, p1.Y, d, textangle)
        dimension.arrow(3) = offsetpoint(p1.X, p1.Y, d, textangle + Math.PI)
        dimension.arrow(4) = dimension.arrow(1)

        ' The second end uses the same tip offset but points its arrow the other way (a1 - π).
        ' drawdimension adds this offset to p2's screen position.
        dimension.arrow(5) = offsetpoint(0, 0, L2, textangle)
        p1 = offsetpoint(dimension.arrow(5).X, dimension.arrow(5).Y, t2, a1 - Math.PI)
        dimension.arrow(6) = offsetpoint(p1.X, p1.Y, d, textangle)
        dimension.arrow(7) = offsetpoint(p1.X, p1.Y, d, textangle + Math.PI)
        dimension.arrow(8) = dimension.arrow(5)

        ' textangle doubles as the normal direction and as the text rotation handed to DrawText.
        dimension.textangle = textangle
        dimension.distance = Form1.Distance(x1, y1, x2, y2)
        ' The length is multiplied by the application's unit factor and rounded to
        ' Form1.DecimalPlaces. Example: distance 1234.5 with factor 0.001 and 2 places gives
        ' "1.23".
        dimension.text = MyCstr(Math.Round(dimension.distance * Form1.gbUnitsDivision, Form1.DecimalPlaces))

    End Sub

    ''' <summary>
    ''' The parameters are Object, so any numeric type is accepted and the arithmetic is resolved at
    ''' run time. Example: (0, 0, 2.5, π/2) gives X close to 0 (cos leaves a tiny residue) and Y =
    ''' 2.5.
    ''' </summary>
    Function offsetpoint(px As Object, py As Object, ofsset As Object, angle As Object) As Form1.MyPoint ' Παίρνει σημείο και επιστρέφει μετατπίσμένο ως προς angle κατά ofsset
        offsetpoint.X = px + ofsset * Math.Cos(angle)
        offsetpoint.Y = py + ofsset * Math.Sin(angle)
    End Function

    ''' <summary>
    ''' Fills the stroke-font table DrawText uses. garr(n, j) is point j of glyph n in a unit cell,
    ''' with X running right and Y running from 0 at the baseline to -1 at the top, and ll(n) is the
    ''' index of the last point. Rows 0-9 are the digits by value and row 10 is the dot. The
    ''' caller's arrays must allow at least garr(10, 15) and ll(10), since glyph 8 uses points 0 to
    ''' 15.
    ''' </summary>
    Sub Initialize_letters(garr(,) As Form1.MyPoint, ll() As Integer)
        ' Each row is drawn as one open polyline in this point order, so reordering points changes
        ' the shape; ll must always equal the last index written for that row.
        garr(1, 0).X = 0.187 : garr(1, 0).Y = 0
        garr(1, 1).X = 0.517 : garr(1, 1).Y = 0
        garr(1, 2).X = 0.357 : garr(1, 2).Y = 0
        garr(1, 3).X = 0.357 : garr(1, 3).Y = -1
        garr(1, 4).X = 0.187 : garr(1, 4).Y = -0.83
        ll(1) = 4

        garr(2, 0).X = 0 : garr(2, 0).Y = -0.83
        garr(2, 1).X = 0.16 : garr(2, 1).Y = -1
        garr(2, 2).X = 0.5 : garr(2, 2).Y = -1
        garr(2, 3).X = 0.67 : garr(2, 3).Y = -0.83
        garr(2, 4).X = 0.67 : garr(2, 4).Y = -0.67
        garr(2, 5).X = 0.5 : garr(2, 5).Y = -0.5
        garr(2, 6).X = 0.16 : garr(2, 6).Y = -0.5
        garr(2, 7).X = 0 : garr(2, 7).Y = -0.33
        garr(2, 8).X = 0 : garr(2, 8).Y = 0
        garr(2, 9).X = 0.67 : garr(2, 9).Y = 0
        ll(2) = 9

        garr(3, 0).X = 0 : garr(3, 0).Y = -0.83
        garr(3, 1).X = 0.17 : garr(3, 1).Y = -1
        garr(3, 2).X = 0.5 : garr(3, 2).Y = -1
        garr(3, 3).X = 0.67 : garr(3, 3).Y = -0.83
        garr(3, 4).X = 0.67 : garr(3, 4).Y = -0.67
        garr(3, 5).X = 0.5 : garr(3, 5).Y = -0.5
        garr(3, 6).X = 0.33 : garr(3, 6).Y = -0.5
        garr(3, 7).X = 0.5 : garr(3, 7).Y = -0.5
        garr(3, 8).X = 0.67 : garr(3, 8).Y = -0.33
        garr(3, 9).X = 0.67 : garr(3, 9).Y = -0.17
        garr(3, 10).X = 0.5 : garr(3, 10).Y = 0
        garr(3, 11).X = 0.17 : garr(3, 11).Y = 0
        garr(3, 12).X = 0 : garr(3, 12).Y = -0.17
        ll(3) = 12

        garr(4, 0).X = 0.5 : garr(4, 0).Y = 0
        garr(4, 1).X = 0.5 : garr(4, 1).Y = -1
        garr(4, 2).X = 0 : garr(4, 2).Y = -0.33
        garr(4, 3).X = 0.67 : garr(4, 3).Y = -0.33
        ll(4) = 3

        garr(5, 0).X = 0 : garr(5, 0).Y = -0.17
        garr(5, 1).X = 0.17 : garr(5, 1).Y = 0
        garr(5, 2).X = 0.5 : garr(5, 2).Y = 0
        garr(5, 3).X = 0.67 : garr(5, 3).Y = -0.17
        garr(5, 4).X = 0.67 : garr(5, 4).Y = -0.5
        garr(5, 5).X = 0.5 : garr(5, 5).Y = -0.67
        garr(5, 6).X = 0 : garr(5, 6).Y = -0.67
        garr(5, 7).X = 0 : garr(5, 7).Y = -1
        garr(5, 8).X = 0.67 : garr(5, 8).Y = -1
        ll(5) = 8

        garr(6, 0).X = 0 : garr(6, 0).Y = -0.5
        garr(6, 1).X = 0.5 : garr(6, 1).Y = -0.5
        garr(6, 2).X = 0.67 : garr(6, 2).Y = -0.33
        garr(6, 3).X = 0.67 : garr(6, 3).Y = -0.17
        garr(6, 4).X = 0.5 : garr(6, 4).Y = 0
        garr(6, 5).X = 0.17 : garr(6, 5).Y = 0
        garr(6, 6).X = 0 : garr(6, 6).Y = -0.17
        garr(6, 7).X = 0 : garr(6, 7).Y = -0.67
        garr(6, 8).X = 0.34 : garr(6, 8).Y = -1
        garr(6, 9).X = 0.5 : garr(6, 9).Y = -1
        ll(6) = 9

        garr(7, 0).X = 0 : garr(7, 0).Y = -1
        garr(7, 1).X = 0.67 : garr(7, 1).Y = -1
        garr(7, 2).X = 0 : garr(7, 2).Y = 0
        ll(7) = 2

        garr(8, 0).X = 0.5 : garr(8, 0).Y = -0.5
        garr(8, 1).X = 0.66 : garr(8, 1).Y = -0.33
        garr(8, 2).X = 0.66 : garr(8, 2).Y = -0.17
        garr(8, 3).X = 0.5 : garr(8, 3).Y = 0
        garr(8, 4).X = 0.16 : garr(8, 4).Y = 0
        garr(8, 5).X = 0 : garr(8, 5).Y = -0.17
        garr(8, 6).X = 0 : garr(8, 6).Y = -0.33
        garr(8, 7).X = 0.16 : garr(8, 7).Y = -0.5
        garr(8, 8).X = 0.5 : garr(8, 8).Y = -0.5
        garr(8, 9).X = 0.66 : garr(8, 9).Y = -0.67
        garr(8, 10).X = 0.66 : garr(8, 10).Y = -0.83
        garr(8, 11).X = 0.5 : garr(8, 11).Y = -1
        garr(8, 12).X = 0.16 : garr(8, 12).Y = -1
        garr(8, 13).X = 0 : garr(8, 13).Y = -0.83
        garr(8, 14).X = 0 : garr(8, 14).Y = -0.67
        garr(8, 15).X = 0.16 : garr(8, 15).Y = -0.5
        ll(8) = 15
        garr(9, 0).X = 0.11 : garr(9, 0).Y = 0
        garr(9, 1).X = 0.33 : garr(9, 1).Y = 0
        garr(9, 2).X = 0.66 : garr(9, 2).Y = -0.33
        garr(9, 3).X = 0.66 : garr(9, 3).Y = -0.83
        garr(9, 4).X = 0.5 : garr(9, 4).Y = -1
        garr(9, 5).X = 0.16 : garr(9, 5).Y = -1
        garr(9, 6).X = 0 : garr(9, 6).Y = -0.83
        garr(9, 7).X = 0 : garr(9, 7).Y = -0.67
        garr(9, 8).X = 0.16 : garr(9, 8).Y = -0.5
        garr(9, 9).X = 0.66 : garr(9, 9).Y = -0.5
        ll(9) = 9
        garr(0, 0).X = 0.255 : garr(0, 0).Y = 0
        garr(0, 1).X = 0.085 : garr(0, 1).Y = -0.17
        garr(0, 2).X = 0.085 : garr(0, 2).Y = -0.83
        garr(0, 3).X = 0.255 : garr(0, 3).Y = -1
        garr(0, 4).X = 0.415 : garr(0, 4).Y = -1
        garr(0, 5).X = 0.585 : garr(0, 5).Y = -0.83
        garr(0, 6).X = 0.585 : garr(0, 6).Y = -0.17
        garr(0, 7).X = 0.415 : garr(0, 7).Y = 0
        garr(0, 8).X = 0.255 : garr(0, 8).Y = 0
        ll(0) = 8

        ' The dot is a single short vertical stroke from the baseline, which is why DrawText reads
        ' only points 0 and 1 for it.
        garr(10, 0).X = 0.335 : garr(10, 0).Y = 0
        garr(10, 1).X = 0.335 : garr(10, 1).Y = -0.189

        ll(10) = 1
    End Sub

    ''' <summary>
    ''' Parses scanner lines into two point lists. q holds each reading as a polar point, and q1
    ''' holds the same direction with the distance shortened by the roll angle. qmin/qmax receive
    ''' the bounding box of q only. sf(0) is never parsed; lines without a comma are skipped and
    ''' leave no gap in q and q1. Both arrays keep one slot per line after the first, so when lines
    ''' are skipped the trailing slots stay at (0,0).
    ''' </summary>
    Sub ReadPointsFromString(sf() As String, ByRef q() As Form1.MyPoint, ByRef q1() As Form1.MyPoint, ByRef qmin As Form1.MyPoint, ByRef qmax As Form1.MyPoint)
        ' One slot per line after sf(0); for a single-element sf the bound is -1 and both arrays
        ' come back empty.
        ReDim q(sf.GetUpperBound(0) - 1)
        ReDim q1(sf.GetUpperBound(0) - 1)
        ' The bounds start at ±100000, so the box only covers points that lie inside that range.
        qmin.X = 100000
        qmin.Y = 100000
        qmax.X = -100000
        qmax.Y = -100000
        Dim s1(), s2() As String
        Dim j As Integer = 0
        Dim tempReading As Form1.ScannerReading
        Dim Dtemp As Single
        ' The index runs over sf(1) to sf(last), while j counts only the lines that were parsed.
        For iii = 0 To sf.GetUpperBound(0) - 1
            ' Only lines containing a comma are readings; anything else is ignored without error.
            If sf(iii + 1).Contains(",") Then
                s1 = Split(sf(iii + 1), ",") ' distance,angle,mm
                ' Field order: 0 position, 1 angle in degrees, 2 distance. Angle and roll go
                ' through Val, so bad text reads as 0; the other fields use implicit conversion,
                ' which throws on bad text.
                tempReading.Pos = s1(0)
                tempReading.Angle = Val(s1(1))
                tempReading.mm = s1(2)
                ' The roll field is optional; when it is missing the roll is 0 and q1 equals q.
                If s1.GetUpperBound(0) > 2 Then
                    tempReading.roll = Val(s1(3))
                Else
                    tempReading.roll = 0
                End If
                ' A fifth field carries the sensor's own reading. When it is present and not an
                ' error, a sixth field for the signal must also exist, or s1(5) throws.
                If s1.GetUpperBound(0) > 3 Then
                    tempReading.readed = s1(4)
                    ' The text after the first colon and before any comma is kept, and the "m"
                    ' suffix is removed. For a field such as "D:1.234m", Dread is 1.234.
                    s2 = Split(s1(4), ":")
                    s2 = Split(s2(1), ",")
                    s2(0) = s2(0).Replace("m", "")
                    ' A reading containing "Er" counts as failed: the main distance stands in for
                    ' it and the signal is set to 10, the same value used when no reading field is
                    ' present.
                    If s2(0).Contains("Er") Then
                        tempReading.readed = ""
                        tempReading.Dread = tempReading.mm
                        tempReading.signal = 10
                    Else
                        ' MyCsng splits on the dot itself rather than relying on the locale's
                        ' decimal separator.
                        tempReading.Dread = MyCsng(s2(0))
                        tempReading.signal = s1(5)
                    End If
                Else
                    tempReading.readed = ""
                    tempReading.Dread = tempReading.mm
                    tempReading.signal = 10
                End If

                ' Dtemp is the distance projected by the roll: a roll of 60° halves it.
                Dtemp = Math.Cos(tempReading.roll * Math.PI / 180) * tempReading.mm
                ' The angle is negated before conversion, and both coordinates are rounded to 2
                ' places. Example: angle 90 and mm 1000 give q = (0, -1000), and with roll 60 q1 =
                ' (0, -500).
                q(j).X = Math.Round(Math.Cos(-tempReading.Angle * Math.PI / 180) * tempReading.mm, 2)
                q(j).Y = Math.Round(Math.Sin(-tempReading.Angle * Math.PI / 180) * tempReading.mm, 2)
                q1(j).X = Math.Round(Math.Cos(-tempReading.Angle * Math.PI / 180) * Dtemp, 2)
                q1(j).Y = Math.Round(Math.Sin(-tempReading.Angle * Math.PI / 180) * Dtemp, 2)
                ' The bounds track q only; q1 can lie outside them.
                If qmin.X > q(j).X Then qmin.X = q(j).X
                If qmin.Y > q(j).Y Then qmin.Y = q(j).Y
                If qmax.X < q(j).X Then qmax.X = q(j).X
                If qmax.Y < q(j).Y Then qmax.Y = q(j).Y
                j = j + 1
            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns the first part of a DXF file, from the HEADER section through the TABLES section. It
    ''' leaves the LAYER table open so that Dxf_Layer entries can follow, and
    ''' DxfEndHeader_And_LayersTable must then close it. The parameters are untyped, so any numeric
    ''' value passes to DxfCstr; GenerateDXF passes the view centre and height already scaled to the
    ''' export unit.
    ''' </summary>
    Function dxfheader(xmid, ymid, yview) As String ' Δώσε τα στοιχεία από την οθόνη στο CAD
        ' Each DXF item is a pair of lines, a group code and then its value, so even indices hold
        ' codes and odd ones values; an insertion must add both lines of a pair.
        Dim s(151) As String
        Dim dummy As String = ""
        s(0) = "0"
        s(1) = "SECTION"
        s(2) = "2"
        s(3) = "HEADER"
        ' Header variables. The drawing extents are fixed from (-10,-10) to (100000,100000)
        ' whatever the data, and $HANDLING 0 states that the file carries no entity handles.
        s(4) = "9"
        s(5) = "$ACADVER"
        s(6) = "1"
        s(7) = "AC1009"
        s(8) = "9"
        s(9) = "$EXTMIN"
        s(10) = "10"
        s(11) = "-10"
        s(12) = "20"
        s(13) = "-10"
        s(14) = "30"
        s(15) = "0"
        s(16) = "9"
        s(17) = "$EXTMAX"
        s(18) = "10"
        s(19) = "100000"
        s(20) = "20"
        s(21) = "100000"
        s(22) = "30"
        s(23) = "0"
        s(24) = "9"
        s(25) = "$HANDLING"
        s(26) = "70"
        s(27) = "0"
        s(28) = "0"
        s(29) = "ENDSEC"
        ' TABLES section, starting with the viewport table and its one *ACTIVE entry.
        s(30) = "0"
        s(31) = "SECTION"
        s(32) = "2"
        s(33) = "TABLES"
        s(34) = "0"
        s(35) = "TABLE"
        s(36) = "2"
        s(37) = "VPORT"
        s(38) = "70"
        s(39) = "1"
        s(40) = "0"
        s(41) = "VPORT"
        s(42) = "2"
        s(43) = "*ACTIVE"
        s(44) = "70"
        s(45) = "0"
        s(46) = "10"
        s(47) = "0"
        s(48) = "20"
        s(49) = "0"
        s(50) = "11"
        s(51) = "1"
        s(52) = "21"
        s(53) = "1"
        ' Group 999 is a DXF comment, which readers skip; it does not change the viewport.
        s(54) = "999"
        s(55) = "12kai22einaitacenterxkaiygiareplace"
        ' Groups 12/22 give the view centre, in the negated and scaled coordinates the entities
        ' are written in.
        s(56) = "12"
        s(57) = DxfCstr(xmid)
        s(58) = "22"
        s(59) = DxfCstr(ymid)
        s(60) = "13"
        s(61) = "0"
        s(62) = "23"
        s(63) = "180"
        s(64) = "14"
        s(65) = "1"
        s(66) = "24"
        s(67) = "1"
        s(68) = "15"
        s(69) = "0"
        s(70) = "25"
        s(71) = "0"
        s(72) = "16"
        s(73) = "0"
        s(74) = "26"
        s(75) = "0"
        s(76) = "36"
        s(77) = "1"
        s(78) = "17"
        s(79) = "0"
        s(80) = "27"
        s(81) = "0"
        s(82) = "37"
        s(83) = "0"
        ' Group 40 is the view height, so the opening view fits the Y range of the data.
        s(84) = "40"
        s(85) = DxfCstr(yview)
        s(86) = "999"
        s(87) = "to40einaitoipsosgiareplace"
        s(88) = "41"
        s(89) = "2.39453125"
        s(90) = "42"
        s(91) = "50"
        s(92) = "43"
        s(93) = "0"
        s(94) = "44"
        s(95) = "0"
        s(96) = "50"
        s(97) = "0"
        s(98) = "51"
        s(99) = "0"
        s(100) = "71"
        s(101) = "0"
        s(102) = "72"
        s(103) = "100"
        s(104) = "73"
        s(105) = "1"
        s(106) = "74"
        s(107) = "1"
        s(108) = "75"
        s(109) = "0"
        s(110) = "76"
        s(111) = "0"
        s(112) = "77"
        s(113) = "0"
        s(114) = "78"
        s(115) = "0"
        s(116) = "0"
        s(117) = "ENDTAB"
        s(118) = "0"
        ' A single STANDARD text style, with text height 0 so that each TEXT entity sets its own
        ' height.
        s(119) = "TABLE"
        s(120) = "2"
        s(121) = "STYLE"
        s(122) = "70"
        s(123) = "1"
        s(124) = "0"
        s(125) = "STYLE"
        s(126) = "2"
        s(127) = "STANDARD"
        s(128) = "70"
        s(129) = "0"
        s(130) = "40"
        s(131) = "0"
        s(132) = "41"
        s(133) = "1"
        s(134) = "50"
        s(135) = "0"
        s(136) = "71"
        s(137) = "0"
        s(138) = "42"
        s(139) = "2.5"
        s(140) = "3"
        s(141) = "Arial.ttf"
        s(142) = "4"
        s(143) = ""
        s(144) = "0"
        s(145) = "ENDTAB"
        s(146) = "0"
        ' The LAYER table is opened here and left open; group 70 is its entry count. Layer entries
        ' follow from Dxf_Layer.
        s(147) = "TABLE"
        s(148) = "2"
        s(149) = "LAYER"
        s(150) = "70"
        s(151) = "2"

        ' Every line, the last included, ends with a newline, so the next fragment can be appended
        ' directly.
        For i = 0 To s.GetUpperBound(0)
            dummy = dummy + s(i) + Environment.NewLine
        Next

        Return dummy

    End Function

    ''' <summary>
    ''' Returns a fixed ending for a DXF file: an ENDSEC for the section the caller has left open,
    ''' an OBJECTS section of dictionaries, layouts, styles and records, and EOF. The objects refer
    ''' to one another by the handles in groups 5, 330, 340, 350 and 360, so editing one entry can
    ''' break the references of others. Since the text ends with EOF, nothing may be appended after
    ''' it.
    ''' </summary>
    Function dxfFooter() As String
        Dim s(2941) As String
        Dim f As String
        ' Index 0 stays unset and is skipped by the joining loop below, so the text starts with
        ' this ENDSEC.
        s(1) = "ENDSEC"
        s(2) = "  0"
        ' The OBJECTS section begins with the root dictionary, whose entries point at the
        ' dictionaries defined after it by handle.
        s(3) = "SECTION"
        s(4) = "  2"
        s(5) = "OBJECTS"
        s(6) = "  0"
        s(7) = "DICTIONARY"
        s(8) = "  5"
        s(9) = "C"
        s(10) = "330"
        s(11) = "0"
        s(12) = "100"
        s(13) = "AcDbDictionary"
        s(14) = "281"
        s(15) = "     1"
        s(16) = "  3"
        s(17) = "ACAD_COLOR"
        s(18) = "350"
        s(19) = "6B"
        s(20) = "  3"
        s(21) = "ACAD_GROUP"
        s(22) = "350"
        s(23) = "D"
        s(24) = "  3"
        s(25) = "ACAD_LAYOUT"
        s(26) = "350"
        s(27) = "1A"
        s(28) = "  3"
        s(29) = "ACAD_MATERIAL"
        s(30) = "350"
        s(31) = "6A"
        s(32) = "  3"
        s(33) = "ACAD_MLINESTYLE"
        s(34) = "350"
        s(35) = "17"
        s(36) = "  3"
        s(37) = "ACAD_PLOTSETTINGS"
        s(38) = "350"
        s(39) = "19"
        s(40) = "  3"
        s(41) = "ACAD_PLOTSTYLENAME"
        s(42) = "350"
        s(43) = "E"
        s(44) = "  3"
        s(45) = "ACAD_TABLESTYLE"
        s(46) = "350"
        s(47) = "7E"
        s(48) = "  3"
        s(49) = "ACAD_VISUALSTYLE"
        s(50) = "350"
        s(51) = "EF"
        s(52) = "  3"
        s(53) = "AcDbVariableDictionary"
        s(54) = "350"
        s(55) = "5E"
        s(56) = "  0"
        s(57) = "DICTIONARY"
        s(58) = "  5"
        s(59) = "19E"
        s(60) = "330"
        s(61) = "2"
        s(62) = "100"
        s(63) = "AcDbDictionary"
        s(64) = "280"
        s(65) = "     1"
        s(66) = "281"
        s(67) = "     1"
        s(68) = "  3"
        s(69) = "ACAD_LAYERFILTERS"
        s(70) = "360"
        s(71) = "1B5"
        s(72) = "  3"
        s(73) = "ACLYDICTIONARY"
        s(74) = "360"
        s(75) = "1B4"
        s(76) = "  0"
        s(77) = "DICTIONARY"
        s(78) = "  5"
        s(79) = "6B"
        s(80) = "102"
        s(81) = "{ACAD_REACTORS"
        s(82) = "330"
        s(83) = "C"
        s(84) = "102"
        s(85) = "}"
        s(86) = "330"
        s(87) = "C"
        s(88) = "100"
        s(89) = "AcDbDictionary"
        s(90) = "281"
        s(91) = "     1"
        s(92) = "  0"
        s(93) = "DICTIONARY"
        s(94) = "  5"
        s(95) = "D"
        s(96) = "102"
        s(97) = "{ACAD_REACTORS"
        s(98) = "330"
        s(99) = "C"
        s(100) = "102"
        s(101) = "}"
        s(102) = "330"
        s(103) = "C"
        s(104) = "100"
        s(105) = "AcDbDictionary"
        s(106) = "281"
        s(107) = "     1"
        s(108) = "  0"
        s(109) = "DICTIONARY"
        s(110) = "  5"
        s(111) = "1A"
        s(112) = "102"
        s(113) = "{ACAD_REACTORS"
        s(114) = "330"
        s(115) = "C"
        s(116) = "102"
        s(117) = "}"
        s(118) = "330"
        s(119) = "C"
        s(120) = "100"
        s(121) = "AcDbDictionary"
        s(122) = "281"
        s(123) = "     1"
        s(124) = "  3"
        s(125) = "Layout1"
        s(126) = "350"
        s(127) = "D3"
        s(128) = "  3"
        s(129) = "Layout2"
        s(130) = "350"
        s(131) = "D7"
        s(132) = "  3"
        s(133) = "Model"
        s(134) = "350"
        s(135) = "22"
        s(136) = "  0"
        s(137) = "DICTIONARY"
        s(138) = "  5"
        s(139) = "6A"
        s(140) = "102"
        s(141) = "{ACAD_REACTORS"
        s(142) = "330"
        s(143) = "C"
        s(144) = "102"
        s(145) = "}"
        s(146) = "330"
        s(147) = "C"
        s(148) = "100"
        s(149) = "AcDbDictionary"
        s(150) = "281"
        s(151) = "     1"
        s(152) = "  3"
        s(153) = "ByBlock"
        s(154) = "350"
        s(155) = "ED"
        s(156) = "  3"
        s(157) = "ByLayer"
        s(158) = "350"
        s(159) = "EC"
        s(160) = "  3"
        s(161) = "Global"
        s(162) = "350"
        s(163) = "EE"
        s(164) = "  0"
        s(165) = "DICTIONARY"
        s(166) = "  5"
        s(167) = "17"
        s(168) = "102"
        s(169) = "{ACAD_REACTORS"
        s(170) = "330"
        s(171) = "C"
        s(172) = "102"
        s(173) = "}"
        s(174) = "330"
        s(175) = "C"
        s(176) = "100"
        s(177) = "AcDbDictionary"
        s(178) = "281"
        s(179) = "     1"
        s(180) = "  3"
        s(181) = "Standard"
        s(182) = "350"
        s(183) = "18"
        s(184) = "  0"
        s(185) = "DICTIONARY"
        s(186) = "  5"
        s(187) = "19"
        s(188) = "102"
        s(189) = "{ACAD_REACTORS"
        s(190) = "330"
        s(191) = "C"
        s(192) = "102"
        s(193) = "}"
        s(194) = "330"
        s(195) = "C"
        s(196) = "100"
        s(197) = "AcDbDictionary"
        s(198) = "281"
        s(199) = "     1"
        s(200) = "  0"
        s(201) = "ACDBDICTIONARYWDFLT"
        s(202) = "  5"
        s(203) = "E"
        s(204) = "102"
        s(205) = "{ACAD_REACTORS"
        s(206) = "330"
        s(207) = "C"
        s(208) = "102"
        s(209) = "}"
        s(210) = "330"
        s(211) = "C"
        s(212) = "100"
        s(213) = "AcDbDictionary"
        s(214) = "281"
        s(215) = "     1"
        s(216) = "  3"
        s(217) = "Normal"
        s(218) = "350"
        s(219) = "F"
        s(220) = "100"
        s(221) = "AcDbDictionaryWithDefault"
        s(222) = "340"
        s(223) = "F"
        s(224) = "  0"
        s(225) = "DICTIONARY"
        s(226) = "  5"
        s(227) = "7E"
        s(228) = "102"
        s(229) = "{ACAD_REACTORS"
        s(230) = "330"
        s(231) = "C"
        s(232) = "102"
        s(233) = "}"
        s(234) = "330"
        s(235) = "C"
        s(236) = "100"
        s(237) = "AcDbDictionary"
        s(238) = "281"
        s(239) = "     1"
        s(240) = "  3"
        s(241) = "Standard"
        s(242) = "350"
        s(243) = "7F"
        s(244) = "  0"
        s(245) = "DICTIONARY"
        s(246) = "  5"
        s(247) = "EF"
        s(248) = "102"
        s(249) = "{ACAD_REACTORS"
        s(250) = "330"
        s(251) = "C"
        s(252) = "102"
        s(253) = "}"
        s(254) = "330"
        s(255) = "C"
        s(256) = "100"
        s(257) = "AcDbDictionary"
        s(258) = "281"
        s(259) = "     1"
        s(260) = "  3"
        s(261) = "2dWireframe"
        s(262) = "350"
        s(263) = "F5"
        s(264) = "  3"
        s(265) = "3D Hidden"
        s(266) = "350"
        s(267) = "F7"
        s(268) = "  3"
        s(269) = "3dWireframe"
        s(270) = "350"
        s(271) = "F6"
        s(272) = "  3"
        s(273) = "Basic"
        s(274) = "350"
        s(275) = "F4"
        s(276) = "  3"
        s(277) = "Brighten"
        s(278) = "350"
        s(279) = "FB"
        s(280) = "  3"
        s(281) = "ColorChange"
        s(282) = "350"
        s(283) = "FF"
        s(284) = "  3"
        s(285) = "Conceptual"
        s(286) = "350"
        s(287) = "F8"
        s(288) = "  3"
        s(289) = "Dim"
        s(290) = "350"
        s(291) = "FA"
        s(292) = "  3"
        s(293) = "Facepattern"
        s(294) = "350"
        s(295) = "FE"
        s(296) = "  3"
        s(297) = "Flat"
        s(298) = "350"
        s(299) = "F0"
        s(300) = "  3"
        s(301) = "FlatWithEdges"
        s(302) = "350"
        s(303) = "F1"
        s(304) = "  3"
        s(305) = "Gouraud"
        s(306) = "350"
        s(307) = "F2"
        s(308) = "  3"
        s(309) = "GouraudWithEdges"
        s(310) = "350"
        s(311) = "F3"
        s(312) = "  3"
        s(313) = "Linepattern"
        s(314) = "350"
        s(315) = "FD"
        s(316) = "  3"
        s(317) = "Realistic"
        s(318) = "350"
        s(319) = "F9"
        s(320) = "  3"
        s(321) = "Thicken"
        s(322) = "350"
        s(323) = "FC"
        s(324) = "  0"
        s(325) = "DICTIONARY"
        s(326) = "  5"
        s(327) = "5E"
        s(328) = "102"
        s(329) = "{ACAD_REACTORS"
        s(330) = "330"
        s(331) = "C"
        s(332) = "102"
        s(333) = "}"
        s(334) = "330"
        s(335) = "C"
        s(336) = "100"
        s(337) = "AcDbDictionary"
        s(338) = "281"
        s(339) = "     1"
        s(340) = "  3"
        s(341) = "CTABLESTYLE"
        s(342) = "350"
        s(343) = "84"
        s(344) = "  3"
        s(345) = "DIMASSOC"
        s(346) = "350"
        s(347) = "5F"
        s(348) = "  3"
        s(349) = "HIDETEXT"
        s(350) = "350"
        s(351) = "63"
        s(352) = "  3"
        s(353) = "INDEXCTL"
        s(354) = "350"
        s(355) = "142"
        s(356) = "  3"
        s(357) = "LOFTANG1"
        s(358) = "350"
        s(359) = "1C2"
        s(360) = "  3"
        s(361) = "LOFTANG2"
        s(362) = "350"
        s(363) = "1C3"
        s(364) = "  3"
        s(365) = "PSOLHEIGHT"
        s(366) = "350"
        s(367) = "1C1"
        s(368) = "  3"
        s(369) = "PSOLWIDTH"
        s(370) = "350"
        s(371) = "1C0"
        s(372) = "  3"
        s(373) = "SORTENTS"
        s(374) = "350"
        s(375) = "141"
        s(376) = "  0"
        s(377) = "DICTIONARY"
        s(378) = "  5"
        s(379) = "1B5"
        s(380) = "102"
        s(381) = "{ACAD_REACTORS"
        s(382) = "330"
        s(383) = "19E"
        s(384) = "102"
        s(385) = "}"
        s(386) = "330"
        s(387) = "19E"
        s(388) = "100"
        s(389) = "AcDbDictionary"
        s(390) = "281"
        s(391) = "     1"
        s(392) = "  0"
        s(393) = "DICTIONARY"
        s(394) = "  5"
        s(395) = "1B4"
        s(396) = "102"
        s(397) = "{ACAD_REACTORS"
        s(398) = "330"
        s(399) = "19E"
        s(400) = "102"
        s(401) = "}"
        s(402) = "330"
        s(403) = "19E"
        s(404) = "100"
        s(405) = "AcDbDictionary"
        s(406) = "281"
        s(407) = "     1"
        s(408) = "1001"
        s(409) = "ACAD"
        s(410) = "1000"
        s(411) = "<All"
        s(412) = "  0"
        ' Layout objects each carry plot settings (AcDbPlotSettings) followed by their layout data
        ' (AcDbLayout).
        s(413) = "LAYOUT"
        s(414) = "  5"
        s(415) = "D3"
        s(416) = "102"
        s(417) = "{ACAD_REACTORS"
        s(418) = "330"
        s(419) = "1A"
        s(420) = "102"
        s(421) = "}"
        s(422) = "330"
        s(423) = "1A"
        s(424) = "100"
        s(425) = "AcDbPlotSettings"
        s(426) = "  1"
        s(427) = ""
        s(428) = "  2"
        s(429) = "C:\Documents and Settings\welvovo\Application Data\Autodesk\AutoCAD 2005\R16.1\enu\plotters\Default Windows System Printer.pc3"
        s(430) = "  4"
        s(431) = ""
        s(432) = "  6"
        s(433) = ""
        s(434) = " 40"
        s(435) = "0.0"
        s(436) = " 41"
        s(437) = "0.0"
        s(438) = " 42"
        s(439) = "0.0"
        s(440) = " 43"
        s(441) = "0.0"
        s(442) = " 44"
        s(443) = "0.0"
        s(444) = " 45"
        s(445) = "0.0"
        s(446) = " 46"
        s(447) = "0.0"
        s(448) = " 47"
        s(449) = "0.0"
        s(450) = " 48"
        s(451) = "0.0"
        s(452) = " 49"
        s(453) = "0.0"
        s(454) = "140"
        s(455) = "0.0"
        s(456) = "141"
        s(457) = "0.0"
        s(458) = "142"
        s(459) = "1.0"
        s(460) = "143"
        s(461) = "1.0"
        s(462) = " 70"
        s(463) = "   688"
        s(464) = " 72"
        s(465) = "     0"
        s(466) = " 73"
        s(467) = "     0"
        s(468) = " 74"
        s(469) = "     5"
        s(470) = "  7"
        s(471) = ""
        s(472) = " 75"
        s(473) = "    16"
        s(474) = "147"
        s(475) = "1.0"
        s(476) = " 76"
        s(477) = "     0"
        s(478) = " 77"
        s(479) = "     2"
        s(480) = " 78"
        s(481) = "   300"
        s(482) = "148"
        s(483) = "0.0"
        s(484) = "149"
        s(485) = "0.0"
        s(486) = "100"
        s(487) = "AcDbLayout"
        s(488) = "  1"
        s(489) = "Layout1"
        s(490) = " 70"
        s(491) = "     1"
        s(492) = " 71"
        s(493) = "     1"
        s(494) = " 10"
        s(495) = "0.0"
        s(496) = " 20"
        s(497) = "0.0"
        s(498) = " 11"
        s(499) = "12.0"
        s(500) = " 21"
        s(501) = "9.0"
        s(502) = " 12"
        s(503) = "0.0"
        s(504) = " 22"
        s(505) = "0.0"
        s(506) = " 32"
        s(507) = "0.0"
        s(508) = " 14"
        s(509) = "0.0"
        s(510) = " 24"
        s(511) = "0.0"
        s(512) = " 34"
        s(513) = "0.0"
        s(514) = " 15"
        s(515) = "0.0"
        s(516) = " 25"
        s(517) = "0.0"
        s(518) = " 35"
        s(519) = "0.0"
        s(520) = "146"
        s(521) = "0.0"
        s(522) = " 13"
        s(523) = "0.0"
        s(524) = " 23"
        s(525) = "0.0"
        s(526) = " 33"
        s(527) = "0.0"
        s(528) = " 16"
        s(529) = "1.0"
        s(530) = " 26"
        s(531) = "0.0"
        s(532) = " 36"
        s(533) = "0.0"
        s(534) = " 17"
        s(535) = "0.0"
        s(536) = " 27"
        s(537) = "1.0"
        s(538) = " 37"
        s(539) = "0.0"
        s(540) = " 76"
        s(541) = "     0"
        s(542) = "330"
        s(543) = "D2"
        s(544) = "  0"
        s(545) = "LAYOUT"
        s(546) = "  5"
        s(547) = "D7"
        s(548) = "102"
        s(549) = "{ACAD_REACTORS"
        s(550) = "330"
        s(551) = "1A"
        s(552) = "102"
        s(553) = "}"
        s(554) = "330"
        s(555) = "1A"
        s(556) = "100"
        s(557) = "AcDbPlotSettings"
        s(558) = "  1"
        s(559) = ""
        s(560) = "  2"
        s(561) = "C:\Documents and Settings\welvovo\Application Data\Autodesk\AutoCAD 2005\R16.1\enu\plotters\Default Windows System Printer.pc3"
        s(562) = "  4"
        s(563) = ""
        s(564) = "  6"
        s(565) = ""
        s(566) = " 40"
        s(567) = "0.0"
        s(568) = " 41"
        s(569) = "0.0"
        s(570) = " 42"
        s(571) = "0.0"
        s(572) = " 43"
        s(573) = "0.0"
        s(574) = " 44"
        s(575) = "0.0"
        s(576) = " 45"
        s(577) = "0.0"
        s(578) = " 46"
        s(579) = "0.0"
        s(580) = " 47"
        s(581) = "0.0"
        s(582) = " 48"
        s(583) = "0.0"
        s(584) = " 49"
        s(585) = "0.0"
        s(586) = "140"
        s(587) = "0.0"
        s(588) = "141"
        s(589) = "0.0"
        s(590) = "142"
        s(591) = "1.0"
        s(592) = "143"
        s(593) = "1.0"
        s(594) = " 70"
        s(595) = "   688"
        s(596) = " 72"
        s(597) = "     0"
        s(598) = " 73"
        s(599) = "     0"
        s(600) = " 74"
        s(601) = "     5"
        s(602) = "  7"
        s(603) = ""
        s(604) = " 75"
        s(605) = "    16"
        s(606) = "147"
        s(607) = "1.0"
        s(608) = " 76"
        s(609) = "     0"
        s(610) = " 77"
        s(611) = "     2"
        s(612) = " 78"
        s(613) = "   300"
        s(614) = "148"
        s(615) = "0.0"
        s(616) = "149"
        s(617) = "0.0"
        s(618) = "100"
        s(619) = "AcDbLayout"
        s(620) = "  1"
        s(621) = "Layout2"
        s(622) = " 70"
        s(623) = "     1"
        s(624) = " 71"
        s(625) = "     2"
        s(626) = " 10"
        s(627) = "0.0"
        s(628) = " 20"
        s(629) = "0.0"
        s(630) = " 11"
        s(631) = "12.0"
        s(632) = " 21"
        s(633) = "9.0"
        s(634) = " 12"
        s(635) = "0.0"
        s(636) = " 22"
        s(637) = "0.0"
        s(638) = " 32"
        s(639) = "0.0"
        s(640) = " 14"
        s(641) = "0.0"
        s(642) = " 24"
        s(643) = "0.0"
        s(644) = " 34"
        s(645) = "0.0"
        s(646) = " 15"
        s(647) = "0.0"
        s(648) = " 25"
        s(649) = "0.0"
        s(650) = " 35"
        s(651) = "0.0"
        s(652) = "146"
        s(653) = "0.0"
        s(654) = " 13"
        s(655) = "0.0"
        s(656) = " 23"
        s(657) = "0.0"
        s(658) = " 33"
        s(659) = "0.0"
        s(660) = " 16"
        s(661) = "1.0"
        s(662) = " 26"
        s(663) = "0.0"
        s(664) = " 36"
        s(665) = "0.0"
        s(666) = " 17"
        s(667) = "0.0"
        s(668) = " 27"
        s(669) = "1.0"
        s(670) = " 37"
        s(671) = "0.0"
        s(672) = " 76"
        s(673) = "     0"
        s(674) = "330"
        s(675) = "D6"
        s(676) = "  0"
        s(677) = "LAYOUT"
        s(678) = "  5"
        s(679) = "22"
        s(680) = "102"
        s(681) = "{ACAD_REACTORS"
        s(682) = "330"
        s(683) = "1A"
        s(684) = "102"
        s(685) = "}"
        s(686) = "330"
        s(687) = "1A"
        s(688) = "100"
        s(689) = "AcDbPlotSettings"
        s(690) = "  1"
        s(691) = ""
        s(692) = "  2"
        s(693) = "none_device"
        s(694) = "  4"
        s(695) = "ISO_A4_(210.00_x_297.00_MM)"
        s(696) = "  6"
        s(697) = ""
        s(698) = " 40"
        s(699) = "7.5"
        s(700) = " 41"
        s(701) = "20.0"
        s(702) = " 42"
        s(703) = "7.5"
        s(704) = " 43"
        s(705) = "20.0"
        s(706) = " 44"
        s(707) = "210.0"
        s(708) = " 45"
        s(709) = "297.0"
        s(710) = " 46"
        s(711) = "11.54999923706054"
        s(712) = " 47"
        s(713) = "-13.65000009536743"
        s(714) = " 48"
        s(715) = "0.0"
        s(716) = " 49"
        s(717) = "0.0"
        s(718) = "140"
        s(719) = "0.0"
        s(720) = "141"
        s(721) = "0.0"
        s(722) = "142"
        s(723) = "1.0"
        s(724) = "143"
        s(725) = "8.704084754739808"
        s(726) = " 70"
        s(727) = " 11952"
        s(728) = " 72"
        s(729) = "     1"
        s(730) = " 73"
        s(731) = "     0"
        s(732) = " 74"
        s(733) = "     0"
        s(734) = "  7"
        s(735) = ""
        s(736) = " 75"
        s(737) = "     0"
        s(738) = "147"
        s(739) = "0.1148885871608098"
        s(740) = " 76"
        s(741) = "     0"
        s(742) = " 77"
        s(743) = "     2"
        s(744) = " 78"
        s(745) = "   300"
        s(746) = "148"
        s(747) = "0.0"
        s(748) = "149"
        s(749) = "0.0"
        s(750) = "100"
        s(751) = "AcDbLayout"
        s(752) = "  1"
        s(753) = "Model"
        s(754) = " 70"
        s(755) = "     1"
        s(756) = " 71"
        s(757) = "     0"
        s(758) = " 10"
        s(759) = "0.0"
        s(760) = " 20"
        s(761) = "0.0"
        s(762) = " 11"
        s(763) = "12.0"
        s(764) = " 21"
        s(765) = "9.0"
        s(766) = " 12"
        s(767) = "0.0"
        s(768) = " 22"
        s(769) = "0.0"
        s(770) = " 32"
        s(771) = "0.0"
        s(772) = " 14"
        s(773) = "0.0"
        s(774) = " 24"
        s(775) = "0.0"
        s(776) = " 34"
        s(777) = "0.0"
        s(778) = " 15"
        s(779) = "0.0"
        s(780) = " 25"
        s(781) = "0.0"
        s(782) = " 35"
        s(783) = "0.0"
        s(784) = "146"
        s(785) = "0.0"
        s(786) = " 13"
        s(787) = "0.0"
        s(788) = " 23"
        s(789) = "0.0"
        s(790) = " 33"
        s(791) = "0.0"
        s(792) = " 16"
        s(793) = "1.0"
        s(794) = " 26"
        s(795) = "0.0"
        s(796) = " 36"
        s(797) = "0.0"
        s(798) = " 17"
        s(799) = "0.0"
        s(800) = " 27"
        s(801) = "1.0"
        s(802) = " 37"
        s(803) = "0.0"
        s(804) = " 76"
        s(805) = "     0"
        s(806) = "330"
        s(807) = "1F"
        s(808) = "331"
        s(809) = "EA"
        s(810) = "1001"
        s(811) = "ACAD_PSEXT"
        s(812) = "1000"
        s(813) = "None"
        s(814) = "1000"
        s(815) = "None"
        s(816) = "1000"
        s(817) = "Not applicable"
        s(818) = "1000"
        s(819) = "The layout will not be plotted unless a new plotter configuration name is selected."
        s(820) = "1070"
        s(821) = "     0"
        s(822) = "  0"
        s(823) = "MATERIAL"
        s(824) = "  5"
        s(825) = "ED"
        s(826) = "102"
        s(827) = "{ACAD_XDICTIONARY"
        s(828) = "360"
        s(829) = "14E"
        s(830) = "102"
        s(831) = "}"
        s(832) = "102"
        s(833) = "{ACAD_REACTORS"
        s(834) = "330"
        s(835) = "6A"
        s(836) = "102"
        s(837) = "}"
        s(838) = "330"
        s(839) = "6A"
        s(840) = "100"
        s(841) = "AcDbMaterial"
        s(842) = "  1"
        s(843) = "ByBlock"
        s(844) = "  0"
        s(845) = "MATERIAL"
        s(846) = "  5"
        s(847) = "EC"
        s(848) = "102"
        s(849) = "{ACAD_XDICTIONARY"
        s(850) = "360"
        s(851) = "14C"
        s(852) = "102"
        s(853) = "}"
        s(854) = "102"
        s(855) = "{ACAD_REACTORS"
        s(856) = "330"
        s(857) = "6A"
        s(858) = "102"
        s(859) = "}"
        s(860) = "330"
        s(861) = "6A"
        s(862) = "100"
        s(863) = "AcDbMaterial"
        s(864) = "  1"
        s(865) = "ByLayer"
        s(866) = "  0"
        s(867) = "MATERIAL"
        s(868) = "  5"
        s(869) = "EE"
        s(870) = "102"
        s(871) = "{ACAD_XDICTIONARY"
        s(872) = "360"
        s(873) = "150"
        s(874) = "102"
        s(875) = "}"
        s(876) = "102"
        s(877) = "{ACAD_REACTORS"
        s(878) = "330"
        s(879) = "6A"
        s(880) = "102"
        s(881) = "}"
        s(882) = "330"
        s(883) = "6A"
        s(884) = "100"
        s(885) = "AcDbMaterial"
        s(886) = "  1"
        s(887) = "Global"
        s(888) = "  0"
        s(889) = "MLINESTYLE"
        s(890) = "  5"
        s(891) = "18"
        s(892) = "102"
        s(893) = "{ACAD_REACTORS"
        s(894) = "330"
        s(895) = "17"
        s(896) = "102"
        s(897) = "}"
        s(898) = "330"
        s(899) = "17"
        s(900) = "100"
        s(901) = "AcDbMlineStyle"
        s(902) = "  2"
        s(903) = "STANDARD"
        s(904) = " 70"
        s(905) = "     0"
        s(906) = "  3"
        s(907) = ""
        s(908) = " 62"
        s(909) = "   256"
        s(910) = " 51"
        s(911) = "90.0"
        s(912) = " 52"
        s(913) = "90.0"
        s(914) = " 71"
        s(915) = "     2"
        s(916) = " 49"
        s(917) = "0.5"
        s(918) = " 62"
        s(919) = "   256"
        s(920) = "  6"
        s(921) = "BYLAYER"
        s(922) = " 49"
        s(923) = "-0.5"
        s(924) = " 62"
        s(925) = "   256"
        s(926) = "  6"
        s(927) = "BYLAYER"
        s(928) = "  0"
        s(929) = "ACDBPLACEHOLDER"
        s(930) = "  5"
        s(931) = "F"
        s(932) = "102"
        s(933) = "{ACAD_REACTORS"
        s(934) = "330"
        s(935) = "E"
        s(936) = "102"
        s(937) = "}"
        s(938) = "330"
        s(939) = "E"
        s(940) = "  0"
        s(941) = "TABLESTYLE"
        s(942) = "  5"
        s(943) = "7F"
        s(944) = "102"
        s(945) = "{ACAD_REACTORS"
        s(946) = "330"
        s(947) = "7E"
        s(948) = "102"
        s(949) = "}"
        s(950) = "330"
        s(951) = "7E"
        s(952) = "100"
        s(953) = "AcDbTableStyle"
        s(954) = "  3"
        s(955) = "Standard"
        s(956) = " 70"
        s(957) = "     0"
        s(958) = " 71"
        s(959) = "     0"
        s(960) = " 40"
        s(961) = "1.5"
        s(962) = " 41"
        s(963) = "1.5"
        s(964) = "280"
        s(965) = "     0"
        s(966) = "281"
        s(967) = "     0"
        s(968) = "  7"
        s(969) = "Standard"
        s(970) = "140"
        s(971) = "4.5"
        s(972) = "170"
        s(973) = "     2"
        s(974) = " 62"
        s(975) = "     0"
        s(976) = " 63"
        s(977) = "     7"
        s(978) = "283"
        s(979) = "     0"
        s(980) = " 90"
        s(981) = "      512"
        s(982) = " 91"
        s(983) = "        0"
        s(984) = "  1"
        s(985) = ""
        s(986) = "274"
        s(987) = "    -2"
        s(988) = "284"
        s(989) = "     1"
        s(990) = " 64"
        s(991) = "     0"
        s(992) = "275"
        s(993) = "    -2"
        s(994) = "285"
        s(995) = "     1"
        s(996) = " 65"
        s(997) = "     0"
        s(998) = "276"
        s(999) = "    -2"
        s(1000) = "286"
        s(1001) = "     1"
        s(1002) = " 66"
        s(1003) = "     0"
        s(1004) = "277"
        s(1005) = "    -2"
        s(1006) = "287"
        s(1007) = "     1"
        s(1008) = " 67"
        s(1009) = "     0"
        s(1010) = "278"
        s(1011) = "    -2"
        s(1012) = "288"
        s(1013) = "     1"
        s(1014) = " 68"
        s(1015) = "     0"
        s(1016) = "279"
        s(1017) = "    -2"
        s(1018) = "289"
        s(1019) = "     1"
        s(1020) = " 69"
        s(1021) = "     0"
        s(1022) = "  7"
        s(1023) = "Standard"
        s(1024) = "140"
        s(1025) = "6.0"
        s(1026) = "170"
        s(1027) = "     5"
        s(1028) = " 62"
        s(1029) = "     0"
        s(1030) = " 63"
        s(1031) = "     7"
        s(1032) = "283"
        s(1033) = "     0"
        s(1034) = " 90"
        s(1035) = "      512"
        s(1036) = " 91"
        s(1037) = "        0"
        s(1038) = "  1"
        s(1039) = ""
        s(1040) = "274"
        s(1041) = "    -2"
        s(1042) = "284"
        s(1043) = "     1"
        s(1044) = " 64"
        s(1045) = "     0"
        s(1046) = "275"
        s(1047) = "    -2"
        s(1048) = "285"
        s(1049) = "     1"
        s(1050) = " 65"
        s(1051) = "     0"
        s(1052) = "276"
        s(1053) = "    -2"
        s(1054) = "286"
        s(1055) = "     1"
        s(1056) = " 66"
        s(1057) = "     0"
        s(1058) = "277"
        s(1059) = "    -2"
        s(1060) = "287"
        s(1061) = "     1"
        s(1062) = " 67"
        s(1063) = "     0"
        s(1064) = "278"
        s(1065) = "    -2"
        s(1066) = "288"
        s(1067) = "     1"
        s(1068) = " 68"
        s(1069) = "     0"
        s(1070) = "279"
        s(1071) = "    -2"
        s(1072) = "289"
        s(1073) = "     1"
        s(1074) = " 69"
        s(1075) = "     0"
        s(1076) = "  7"
        s(1077) = "Standard"
        s(1078) = "140"
        s(1079) = "4.5"
        s(1080) = "170"
        s(1081) = "     5"
        s(1082) = " 62"
        s(1083) = "     0"
        s(1084) = " 63"
        s(1085) = "     7"
        s(1086) = "283"
        s(1087) = "     0"
        s(1088) = " 90"
        s(1089) = "      512"
        s(1090) = " 91"
        s(1091) = "        0"
        s(1092) = "  1"
        s(1093) = ""
        s(1094) = "274"
        s(1095) = "    -2"
        s(1096) = "284"
        s(1097) = "     1"
        s(1098) = " 64"
        s(1099) = "     0"
        s(1100) = "275"
        s(1101) = "    -2"
        s(1102) = "285"
        s(1103) = "     1"
        s(1104) = " 65"
        s(1105) = "     0"
        s(1106) = "276"
        s(1107) = "    -2"
        s(1108) = "286"
        s(1109) = "     1"
        s(1110) = " 66"
        s(1111) = "     0"
        s(1112) = "277"
        s(1113) = "    -2"
        s(1114) = "287"
        s(1115) = "     1"
        s(1116) = " 67"
        s(1117) = "     0"
        s(1118) = "278"
        s(1119) = "    -2"
        s(1120) = "288"
        s(1121) = "     1"
        s(1122) = " 68"
        s(1123) = "     0"
        s(1124) = "279"
        s(1125) = "    -2"
        s(1126) = "289"
        s(1127) = "     1"
        s(1128) = " 69"
        s(1129) = "     0"
        s(1130) = "  0"
        ' Visual style objects; they all share one owner dictionary, handle EF, which lists them
        ' by name and handle further up.
        s(1131) = "VISUALSTYLE"
        s(1132) = "  5"
        s(1133) = "F5"
        s(1134) = "102"
        s(1135) = "{ACAD_REACTORS"
        s(1136) = "330"
        s(1137) = "EF"
        s(1138) = "102"
        s(1139) = "}"
        s(1140) = "330"
        s(1141) = "EF"
        s(1142) = "100"
        s(1143) = "AcDbVisualStyle"
        s(1144) = "  2"
        s(1145) = "2dWireframe"
        s(1146) = " 70"
        s(1147) = "     4"
        s(1148) = " 71"
        s(1149) = "     0"
        s(1150) = " 72"
        s(1151) = "     2"
        s(1152) = " 73"
        s(1153) = "     1"
        s(1154) = " 90"
        s(1155) = "        0"
        s(1156) = " 40"
        s(1157) = "-0.6"
        s(1158) = " 41"
        s(1159) = "-30.0"
        s(1160) = " 62"
        s(1161) = "     5"
        s(1162) = " 63"
        s(1163) = "     7"
        s(1164) = " 74"
        s(1165) = "     1"
        s(1166) = " 91"
        s(1167) = "        4"
        s(1168) = " 64"
        s(1169) = "     7"
        s(1170) = " 65"
        s(1171) = "   257"
        s(1172) = " 75"
        s(1173) = "     1"
        s(1174) = "175"
        s(1175) = "     1"
        s(1176) = " 42"
        s(1177) = "1.0"
        s(1178) = " 92"
        s(1179) = "        0"
        s(1180) = " 66"
        s(1181) = "   257"
        s(1182) = " 43"
        s(1183) = "1.0"
        s(1184) = " 76"
        s(1185) = "     1"
        s(1186) = " 77"
        s(1187) = "     6"
        s(1188) = " 78"
        s(1189) = "     2"
        s(1190) = " 67"
        s(1191) = "     7"
        s(1192) = " 79"
        s(1193) = "     5"
        s(1194) = "170"
        s(1195) = "     0"
        s(1196) = "171"
        s(1197) = "     0"
        s(1198) = "290"
        s(1199) = "     0"
        s(1200) = "174"
        s(1201) = "     0"
        s(1202) = " 93"
        s(1203) = "        1"
        s(1204) = " 44"
        s(1205) = "0.0"
        s(1206) = "173"
        s(1207) = "     0"
        s(1208) = "291"
        s(1209) = "     0"
        s(1210) = " 45"
        s(1211) = "0.0"
        s(1212) = "1001"
        s(1213) = "ACAD"
        s(1214) = "1000"
        s(1215) = "AcDbSavedByObjectVersion"
        s(1216) = "1070"
        s(1217) = "     0"
        s(1218) = "1000"
        s(1219) = "AcDbSavedByObjectVersion"
        s(1220) = "1070"
        s(1221) = "     0"
        s(1222) = "  0"
        s(1223) = "VISUALSTYLE"
        s(1224) = "  5"
        s(1225) = "F7"
        s(1226) = "102"
        s(1227) = "{ACAD_REACTORS"
        s(1228) = "330"
        s(1229) = "EF"
        s(1230) = "102"
        s(1231) = "}"
        s(1232) = "330"
        s(1233) = "EF"
        s(1234) = "100"
        s(1235) = "AcDbVisualStyle"
        s(1236) = "  2"
        s(1237) = "3D Hidden"
        s(1238) = " 70"
        s(1239) = "     6"
        s(1240) = " 71"
        s(1241) = "     1"
        s(1242) = " 72"
        s(1243) = "     2"
        s(1244) = " 73"
        s(1245) = "     2"
        s(1246) = " 90"
        s(1247) = "        0"
        s(1248) = " 40"
        s(1249) = "-0.6"
        s(1250) = " 41"
        s(1251) = "-30.0"
        s(1252) = " 62"
        s(1253) = "     5"
        s(1254) = " 63"
        s(1255) = "     7"
        s(1256) = " 74"
        s(1257) = "     2"
        s(1258) = " 91"
        s(1259) = "        2"
        s(1260) = " 64"
        s(1261) = "     7"
        s(1262) = " 65"
        s(1263) = "   257"
        s(1264) = " 75"
        s(1265) = "     2"
        s(1266) = "175"
        s(1267) = "     1"
        s(1268) = " 42"
        s(1269) = "40.0"
        s(1270) = " 92"
        s(1271) = "        0"
        s(1272) = " 66"
        s(1273) = "   257"
        s(1274) = " 43"
        s(1275) = "1.0"
        s(1276) = " 76"
        s(1277) = "     1"
        s(1278) = " 77"
        s(1279) = "     6"
        s(1280) = " 78"
        s(1281) = "     2"
        s(1282) = " 67"
        s(1283) = "     7"
        s(1284) = " 79"
        s(1285) = "     3"
        s(1286) = "170"
        s(1287) = "     0"
        s(1288) = "171"
        s(1289) = "     0"
        s(1290) = "290"
        s(1291) = "     0"
        s(1292) = "174"
        s(1293) = "     0"
        s(1294) = " 93"
        s(1295) = "        1"
        s(1296) = " 44"
        s(1297) = "0.0"
        s(1298) = "173"
        s(1299) = "     0"
        s(1300) = "291"
        s(1301) = "     0"
        s(1302) = " 45"
        s(1303) = "0.0"
        s(1304) = "1001"
        s(1305) = "ACAD"
        s(1306) = "1000"
        s(1307) = "AcDbSavedByObjectVersion"
        s(1308) = "1070"
        s(1309) = "     0"
        s(1310) = "1000"
        s(1311) = "AcDbSavedByObjectVersion"
        s(1312) = "1070"
        s(1313) = "     0"
        s(1314) = "  0"
        s(1315) = "VISUALSTYLE"
        s(1316) = "  5"
        s(1317) = "F6"
        s(1318) = "102"
        s(1319) = "{ACAD_REACTORS"
        s(1320) = "330"
        s(1321) = "EF"
        s(1322) = "102"
        s(1323) = "}"
        s(1324) = "330"
        s(1325) = "EF"
        s(1326) = "100"
        s(1327) = "AcDbVisualStyle"
        s(1328) = "  2"
        s(1329) = "3dWireframe"
        s(1330) = " 70"
        s(1331) = "     5"
        s(1332) = " 71"
        s(1333) = "     0"
        s(1334) = " 72"
        s(1335) = "     2"
        s(1336) = " 73"
        s(1337) = "     1"
        s(1338) = " 90"
        s(1339) = "        0"
        s(1340) = " 40"
        s(1341) = "-0.6"
        s(1342) = " 41"
        s(1343) = "-30.0"
        s(1344) = " 62"
        s(1345) = "     5"
        s(1346) = " 63"
        s(1347) = "     7"
        s(1348) = " 74"
        s(1349) = "     1"
        s(1350) = " 91"
        s(1351) = "        4"
        s(1352) = " 64"
        s(1353) = "     7"
        s(1354) = " 65"
        s(1355) = "   257"
        s(1356) = " 75"
        s(1357) = "     1"
        s(1358) = "175"
        s(1359) = "     1"
        s(1360) = " 42"
        s(1361) = "1.0"
        s(1362) = " 92"
        s(1363) = "        0"
        s(1364) = " 66"
        s(1365) = "   257"
        s(1366) = " 43"
        s(1367) = "1.0"
        s(1368) = " 76"
        s(1369) = "     1"
        s(1370) = " 77"
        s(1371) = "     6"
        s(1372) = " 78"
        s(1373) = "     2"
        s(1374) = " 67"
        s(1375) = "     7"
        s(1376) = " 79"
        s(1377) = "     5"
        s(1378) = "170"
        s(1379) = "     0"
        s(1380) = "171"
        s(1381) = "     0"
        s(1382) = "290"
        s(1383) = "     0"
        s(1384) = "174"
        s(1385) = "     0"
        s(1386) = " 93"
        s(1387) = "        1"
        s(1388) = " 44"
        s(1389) = "0.0"
        s(1390) = "173"
        s(1391) = "     0"
        s(1392) = "291"
        s(1393) = "     0"
        s(1394) = " 45"
        s(1395) = "0.0"
        s(1396) = "1001"
        s(1397) = "ACAD"
        s(1398) = "1000"
        s(1399) = "AcDbSavedByObjectVersion"
        s(1400) = "1070"
        s(1401) = "     0"
        s(1402) = "1000"
        s(1403) = "AcDbSavedByObjectVersion"
        s(1404) = "1070"
        s(1405) = "     0"
        s(1406) = "  0"
        s(1407) = "VISUALSTYLE"
        s(1408) = "  5"
        s(1409) = "F4"
        s(1410) = "102"
        s(1411) = "{ACAD_REACTORS"
        s(1412) = "330"
        s(1413) = "EF"
        s(1414) = "102"
        s(1415) = "}"
        s(1416) = "330"
        s(1417) = "EF"
        s(1418) = "100"
        s(1419) = "AcDbVisualStyle"
        s(1420) = "  2"
        s(1421) = "Basic"
        s(1422) = " 70"
        s(1423) = "     7"
        s(1424) = " 71"
        s(1425) = "     1"
        s(1426) = " 72"
        s(1427) = "     0"
        s(1428) = " 73"
        s(1429) = "     1"
        s(1430) = " 90"
        s(1431) = "        0"
        s(1432) = " 40"
        s(1433) = "-0.6"
        s(1434) = " 41"
        s(1435) = "-30.0"
        s(1436) = " 62"
        s(1437) = "     5"
        s(1438) = " 63"
        s(1439) = "     7"
        s(1440) = " 74"
        s(1441) = "     0"
        s(1442) = " 91"
        s(1443) = "        4"
        s(1444) = " 64"
        s(1445) = "     7"
        s(1446) = " 65"
        s(1447) = "   257"
        s(1448) = " 75"
        s(1449) = "     1"
        s(1450) = "175"
        s(1451) = "     1"
        s(1452) = " 42"
        s(1453) = "1.0"
        s(1454) = " 92"
        s(1455) = "        8"
        s(1456) = " 66"
        s(1457) = "     7"
        s(1458) = " 43"
        s(1459) = "1.0"
        s(1460) = " 76"
        s(1461) = "     1"
        s(1462) = " 77"
        s(1463) = "     6"
        s(1464) = " 78"
        s(1465) = "     2"
        s(1466) = " 67"
        s(1467) = "     7"
        s(1468) = " 79"
        s(1469) = "     5"
        s(1470) = "170"
        s(1471) = "     0"
        s(1472) = "171"
        s(1473) = "     0"
        s(1474) = "290"
        s(1475) = "     0"
        s(1476) = "174"
        s(1477) = "     0"
        s(1478) = " 93"
        s(1479) = "        1"
        s(1480) = " 44"
        s(1481) = "0.0"
        s(1482) = "173"
        s(1483) = "     0"
        s(1484) = "291"
        s(1485) = "     1"
        s(1486) = " 45"
        s(1487) = "0.0"
        s(1488) = "1001"
        s(1489) = "ACAD"
        s(1490) = "1000"
        s(1491) = "AcDbSavedByObjectVersion"
        s(1492) = "1070"
        s(1493) = "     0"
        s(1494) = "1000"
        s(1495) = "AcDbSavedByObjectVersion"
        s(1496) = "1070"
        s(1497) = "     0"
        s(1498) = "  0"
        s(1499) = "VISUALSTYLE"
        s(1500) = "  5"
        s(1501) = "FB"
        s(1502) = "102"
        s(1503) = "{ACAD_REACTORS"
        s(1504) = "330"
        s(1505) = "EF"
        s(1506) = "102"
        s(1507) = "}"
        s(1508) = "330"
        s(1509) = "EF"
        s(1510) = "100"
        s(1511) = "AcDbVisualStyle"
        s(1512) = "  2"
        s(1513) = "Brighten"
        s(1514) = " 70"
        s(1515) = "    12"
        s(1516) = " 71"
        s(1517) = "     2"
        s(1518) = " 72"
        s(1519) = "     2"
        s(1520) = " 73"
        s(1521) = "     1"
        s(1522) = " 90"
        s(1523) = "        0"
        s(1524) = " 40"
        s(1525) = "-0.6"
        s(1526) = " 41"
        s(1527) = "-30.0"
        s(1528) = " 62"
        s(1529) = "     5"
        s(1530) = " 63"
        s(1531) = "     7"
        s(1532) = " 74"
        s(1533) = "     1"
        s(1534) = " 91"
        s(1535) = "        4"
        s(1536) = " 64"
        s(1537) = "     7"
        s(1538) = " 65"
        s(1539) = "   257"
        s(1540) = " 75"
        s(1541) = "     1"
        s(1542) = "175"
        s(1543) = "     1"
        s(1544) = " 42"
        s(1545) = "1.0"
        s(1546) = " 92"
        s(1547) = "        8"
        s(1548) = " 66"
        s(1549) = "     7"
        s(1550) = " 43"
        s(1551) = "1.0"
        s(1552) = " 76"
        s(1553) = "     1"
        s(1554) = " 77"
        s(1555) = "     6"
        s(1556) = " 78"
        s(1557) = "     2"
        s(1558) = " 67"
        s(1559) = "     7"
        s(1560) = " 79"
        s(1561) = "     5"
        s(1562) = "170"
        s(1563) = "     0"
        s(1564) = "171"
        s(1565) = "     0"
        s(1566) = "290"
        s(1567) = "     0"
        s(1568) = "174"
        s(1569) = "     0"
        s(1570) = " 93"
        s(1571) = "        1"
        s(1572) = " 44"
        s(1573) = "50.0"
        s(1574) = "173"
        s(1575) = "     0"
        s(1576) = "291"
        s(1577) = "     1"
        s(1578) = " 45"
        s(1579) = "0.0"
        s(1580) = "1001"
        s(1581) = "ACAD"
        s(1582) = "1000"
        s(1583) = "AcDbSavedByObjectVersion"
        s(1584) = "1070"
        s(1585) = "     0"
        s(1586) = "1000"
        s(1587) = "AcDbSavedByObjectVersion"
        s(1588) = "1070"
        s(1589) = "     0"
        s(1590) = "  0"
        s(1591) = "VISUALSTYLE"
        s(1592) = "  5"
        s(1593) = "FF"
        s(1594) = "102"
        s(1595) = "{ACAD_REACTORS"
        s(1596) = "330"
        s(1597) = "EF"
        s(1598) = "102"
        s(1599) = "}"
        s(1600) = "330"
        s(1601) = "EF"
        s(1602) = "100"
        s(1603) = "AcDbVisualStyle"
        s(1604) = "  2"
        s(1605) = "ColorChange"
        s(1606) = " 70"
        s(1607) = "    16"
        s(1608) = " 71"
        s(1609) = "     2"
        s(1610) = " 72"
        s(1611) = "     2"
        s(1612) = " 73"
        s(1613) = "     3"
        s(1614) = " 90"
        s(1615) = "        0"
        s(1616) = " 40"
        s(1617) = "-0.6"
        s(1618) = " 41"
        s(1619) = "-30.0"
        s(1620) = " 62"
        s(1621) = "     5"
        s(1622) = " 63"
        s(1623) = "     8"
        s(1624) = " 74"
        s(1625) = "     1"
        s(1626) = " 91"
        s(1627) = "        4"
        s(1628) = " 64"
        s(1629) = "     7"
        s(1630) = " 65"
        s(1631) = "   257"
        s(1632) = " 75"
        s(1633) = "     1"
        s(1634) = "175"
        s(1635) = "     1"
        s(1636) = " 42"
        s(1637) = "1.0"
        s(1638) = " 92"
        s(1639) = "        8"
        s(1640) = " 66"
        s(1641) = "     8"
        s(1642) = " 43"
        s(1643) = "1.0"
        s(1644) = " 76"
        s(1645) = "     1"
        s(1646) = " 77"
        s(1647) = "     6"
        s(1648) = " 78"
        s(1649) = "     2"
        s(1650) = " 67"
        s(1651) = "     7"
        s(1652) = " 79"
        s(1653) = "     5"
        s(1654) = "170"
        s(1655) = "     0"
        s(1656) = "171"
        s(1657) = "     0"
        s(1658) = "290"
        s(1659) = "     0"
        s(1660) = "174"
        s(1661) = "     0"
        s(1662) = " 93"
        s(1663) = "        1"
        s(1664) = " 44"
        s(1665) = "0.0"
        s(1666) = "173"
        s(1667) = "     0"
        s(1668) = "291"
        s(1669) = "     1"
        s(1670) = " 45"
        s(1671) = "0.0"
        s(1672) = "1001"
        s(1673) = "ACAD"
        s(1674) = "1000"
        s(1675) = "AcDbSavedByObjectVersion"
        s(1676) = "1070"
        s(1677) = "     0"
        s(1678) = "1000"
        s(1679) = "AcDbSavedByObjectVersion"
        s(1680) = "1070"
        s(1681) = "     0"
        s(1682) = "  0"
        s(1683) = "VISUALSTYLE"
        s(1684) = "  5"
        s(1685) = "F8"
        s(1686) = "102"
        s(1687) = "{ACAD_REACTORS"
        s(1688) = "330"
        s(1689) = "EF"
        s(1690) = "102"
        s(1691) = "}"
        s(1692) = "330"
        s(1693) = "EF"
        s(1694) = "100"
        s(1695) = "AcDbVisualStyle"
        s(1696) = "  2"
        s(1697) = "Conceptual"
        s(1698) = " 70"
        s(1699) = "     9"
        s(1700) = " 71"
        s(1701) = "     3"
        s(1702) = " 72"
        s(1703) = "     2"
        s(1704) = " 73"
        s(1705) = "     1"
        s(1706) = " 90"
        s(1707) = "        0"
        s(1708) = " 40"
        s(1709) = "-0.6"
        s(1710) = " 41"
        s(1711) = "-30.0"
        s(1712) = " 62"
        s(1713) = "     5"
        s(1714) = " 63"
        s(1715) = "     7"
        s(1716) = " 74"
        s(1717) = "     2"
        s(1718) = " 91"
        s(1719) = "        2"
        s(1720) = " 64"
        s(1721) = "     7"
        s(1722) = " 65"
        s(1723) = "   257"
        s(1724) = " 75"
        s(1725) = "     1"
        s(1726) = "175"
        s(1727) = "     1"
        s(1728) = " 42"
        s(1729) = "40.0"
        s(1730) = " 92"
        s(1731) = "        8"
        s(1732) = " 66"
        s(1733) = "     7"
        s(1734) = " 43"
        s(1735) = "1.0"
        s(1736) = " 76"
        s(1737) = "     1"
        s(1738) = " 77"
        s(1739) = "     6"
        s(1740) = " 78"
        s(1741) = "     2"
        s(1742) = " 67"
        s(1743) = "     7"
        s(1744) = " 79"
        s(1745) = "     3"
        s(1746) = "170"
        s(1747) = "     0"
        s(1748) = "171"
        s(1749) = "     0"
        s(1750) = "290"
        s(1751) = "     0"
        s(1752) = "174"
        s(1753) = "     0"
        s(1754) = " 93"
        s(1755) = "        1"
        s(1756) = " 44"
        s(1757) = "0.0"
        s(1758) = "173"
        s(1759) = "     0"
        s(1760) = "291"
        s(1761) = "     0"
        s(1762) = " 45"
        s(1763) = "0.0"
        s(1764) = "1001"
        s(1765) = "ACAD"
        s(1766) = "1000"
        s(1767) = "AcDbSavedByObjectVersion"
        s(1768) = "1070"
        s(1769) = "     0"
        s(1770) = "1000"
        s(1771) = "AcDbSavedByObjectVersion"
        s(1772) = "1070"
        s(1773) = "     0"
        s(1774) = "  0"
        s(1775) = "VISUALSTYLE"
        s(1776) = "  5"
        s(1777) = "FA"
        s(1778) = "102"
        s(1779) = "{ACAD_REACTORS"
        s(1780) = "330"
        s(1781) = "EF"
        s(1782) = "102"
        s(1783) = "}"
        s(1784) = "330"
        s(1785) = "EF"
        s(1786) = "100"
        s(1787) = "AcDbVisualStyle"
        s(1788) = "  2"
        s(1789) = "Dim"
        s(1790) = " 70"
        s(1791) = "    11"
        s(1792) = " 71"
        s(1793) = "     2"
        s(1794) = " 72"
        s(1795) = "     2"
        s(1796) = " 73"
        s(1797) = "     1"
        s(1798) = " 90"
        s(1799) = "        0"
        s(1800) = " 40"
        s(1801) = "-0.6"
        s(1802) = " 41"
        s(1803) = "-30.0"
        s(1804) = " 62"
        s(1805) = "     5"
        s(1806) = " 63"
        s(1807) = "     7"
        s(1808) = " 74"
        s(1809) = "     1"
        s(1810) = " 91"
        s(1811) = "        4"
        s(1812) = " 64"
        s(1813) = "     7"
        s(1814) = " 65"
        s(1815) = "   257"
        s(1816) = " 75"
        s(1817) = "     1"
        s(1818) = "175"
        s(1819) = "     1"
        s(1820) = " 42"
        s(1821) = "1.0"
        s(1822) = " 92"
        s(1823) = "        8"
        s(1824) = " 66"
        s(1825) = "     7"
        s(1826) = " 43"
        s(1827) = "1.0"
        s(1828) = " 76"
        s(1829) = "     1"
        s(1830) = " 77"
        s(1831) = "     6"
        s(1832) = " 78"
        s(1833) = "     2"
        s(1834) = " 67"
        s(1835) = "     7"
        s(1836) = " 79"
        s(1837) = "     5"
        s(1838) = "170"
        s(1839) = "     0"
        s(1840) = "171"
        s(1841) = "     0"
        s(1842) = "290"
        s(1843) = "     0"
        s(1844) = "174"
        s(1845) = "     0"
        s(1846) = " 93"
        s(1847) = "        1"
        s(1848) = " 44"
        s(1849) = "-50.0"
        s(1850) = "173"
        s(1851) = "     0"
        s(1852) = "291"
        s(1853) = "     1"
        s(1854) = " 45"
        s(1855) = "0.0"
        s(1856) = "1001"
        s(1857) = "ACAD"
        s(1858) = "1000"
        s(1859) = "AcDbSavedByObjectVersion"
        s(1860) = "1070"
        s(1861) = "     0"
        s(1862) = "1000"
        s(1863) = "AcDbSavedByObjectVersion"
        s(1864) = "1070"
        s(1865) = "     0"
        s(1866) = "  0"
        s(1867) = "VISUALSTYLE"
        s(1868) = "  5"
        s(1869) = "FE"
        s(1870) = "102"
        s(1871) = "{ACAD_REACTORS"
        s(1872) = "330"
        s(1873) = "EF"
        s(1874) = "102"
        s(1875) = "}"
        s(1876) = "330"
        s(1877) = "EF"
        s(1878) = "100"
        s(1879) = "AcDbVisualStyle"
        s(1880) = "  2"
        s(1881) = "Facepattern"
        s(1882) = " 70"
        s(1883) = "    15"
        s(1884) = " 71"
        s(1885) = "     2"
        s(1886) = " 72"
        s(1887) = "     2"
        s(1888) = " 73"
        s(1889) = "     1"
        s(1890) = " 90"
        s(1891) = "        0"
        s(1892) = " 40"
        s(1893) = "-0.6"
        s(1894) = " 41"
        s(1895) = "-30.0"
        s(1896) = " 62"
        s(1897) = "     5"
        s(1898) = " 63"
        s(1899) = "     7"
        s(1900) = " 74"
        s(1901) = "     1"
        s(1902) = " 91"
        s(1903) = "        4"
        s(1904) = " 64"
        s(1905) = "     7"
        s(1906) = " 65"
        s(1907) = "   257"
        s(1908) = " 75"
        s(1909) = "     1"
        s(1910) = "175"
        s(1911) = "     1"
        s(1912) = " 42"
        s(1913) = "1.0"
        s(1914) = " 92"
        s(1915) = "        8"
        s(1916) = " 66"
        s(1917) = "     7"
        s(1918) = " 43"
        s(1919) = "1.0"
        s(1920) = " 76"
        s(1921) = "     1"
        s(1922) = " 77"
        s(1923) = "     6"
        s(1924) = " 78"
        s(1925) = "     2"
        s(1926) = " 67"
        s(1927) = "     7"
        s(1928) = " 79"
        s(1929) = "     5"
        s(1930) = "170"
        s(1931) = "     0"
        s(1932) = "171"
        s(1933) = "     0"
        s(1934) = "290"
        s(1935) = "     0"
        s(1936) = "174"
        s(1937) = "     0"
        s(1938) = " 93"
        s(1939) = "        1"
        s(1940) = " 44"
        s(1941) = "0.0"
        s(1942) = "173"
        s(1943) = "     0"
        s(1944) = "291"
        s(1945) = "     1"
        s(1946) = " 45"
        s(1947) = "0.0"
        s(1948) = "1001"
        s(1949) = "ACAD"
        s(1950) = "1000"
        s(1951) = "AcDbSavedByObjectVersion"
        s(1952) = "1070"
        s(1953) = "     0"
        s(1954) = "1000"
        s(1955) = "AcDbSavedByObjectVersion"
        s(1956) = "1070"
        s(1957) = "     0"
        s(1958) = "  0"
        s(1959) = "VISUALSTYLE"
        s(1960) = "  5"
        s(1961) = "F0"
        s(1962) = "102"
        s(1963) = "{ACAD_REACTORS"
        s(1964) = "330"
        s(1965) = "EF"
        s(1966) = "102"
        s(1967) = "}"
        s(1968) = "330"
        s(1969) = "EF"
        s(1970) = "100"
        s(1971) = "AcDbVisualStyle"
        s(1972) = "  2"
        s(1973) = "Flat"
        s(1974) = " 70"
        s(1975) = "     0"
        s(1976) = " 71"
        s(1977) = "     2"
        s(1978) = " 72"
        s(1979) = "     1"
        s(1980) = " 73"
        s(1981) = "     1"
        s(1982) = " 90"
        s(1983) = "        2"
        s(1984) = " 40"
        s(1985) = "-0.6"
        s(1986) = " 41"
        s(1987) = "30.0"
        s(1988) = " 62"
        s(1989) = "     5"
        s(1990) = " 63"
        s(1991) = "     7"
        s(1992) = " 74"
        s(1993) = "     0"
        s(1994) = " 91"
        s(1995) = "        4"
        s(1996) = " 64"
        s(1997) = "     7"
        s(1998) = " 65"
        s(1999) = "   257"
        s(2000) = " 75"
        s(2001) = "     1"
        s(2002) = "175"
        s(2003) = "     1"
        s(2004) = " 42"
        s(2005) = "1.0"
        s(2006) = " 92"
        s(2007) = "        8"
        s(2008) = " 66"
        s(2009) = "     7"
        s(2010) = " 43"
        s(2011) = "1.0"
        s(2012) = " 76"
        s(2013) = "     1"
        s(2014) = " 77"
        s(2015) = "     6"
        s(2016) = " 78"
        s(2017) = "     2"
        s(2018) = " 67"
        s(2019) = "     7"
        s(2020) = " 79"
        s(2021) = "     5"
        s(2022) = "170"
        s(2023) = "     0"
        s(2024) = "171"
        s(2025) = "     0"
        s(2026) = "290"
        s(2027) = "     0"
        s(2028) = "174"
        s(2029) = "     0"
        s(2030) = " 93"
        s(2031) = "        1"
        s(2032) = " 44"
        s(2033) = "0.0"
        s(2034) = "173"
        s(2035) = "     0"
        s(2036) = "291"
        s(2037) = "     1"
        s(2038) = " 45"
        s(2039) = "0.0"
        s(2040) = "1001"
        s(2041) = "ACAD"
        s(2042) = "1000"
        s(2043) = "AcDbSavedByObjectVersion"
        s(2044) = "1070"
        s(2045) = "     0"
        s(2046) = "1000"
        s(2047) = "AcDbSavedByObjectVersion"
        s(2048) = "1070"
        s(2049) = "     0"
        s(2050) = "  0"
        s(2051) = "VISUALSTYLE"
        s(2052) = "  5"
        s(2053) = "F1"
        s(2054) = "102"
        s(2055) = "{ACAD_REACTORS"
        s(2056) = "330"
        s(2057) = "EF"
        s(2058) = "102"
        s(2059) = "}"
        s(2060) = "330"
        s(2061) = "EF"
        s(2062) = "100"
        s(2063) = "AcDbVisualStyle"
        s(2064) = "  2"
        s(2065) = "FlatWithEdges"
        s(2066) = " 70"
        s(2067) = "     1"
        s(2068) = " 71"
        s(2069) = "     2"
        s(2070) = " 72"
        s(2071) = "     1"
        s(2072) = " 73"
        s(2073) = "     1"
        s(2074) = " 90"
        s(2075) = "        2"
        s(2076) = " 40"
        s(2077) = "-0.6"
        s(2078) = " 41"
        s(2079) = "30.0"
        s(2080) = " 62"
        s(2081) = "     5"
        s(2082) = " 63"
        s(2083) = "     7"
        s(2084) = " 74"
        s(2085) = "     1"
        s(2086) = " 91"
        s(2087) = "        4"
        s(2088) = " 64"
        s(2089) = "     7"
        s(2090) = " 65"
        s(2091) = "   257"
        s(2092) = " 75"
        s(2093) = "     1"
        s(2094) = "175"
        s(2095) = "     1"
        s(2096) = " 42"
        s(2097) = "1.0"
        s(2098) = " 92"
        s(2099) = "        0"
        s(2100) = " 66"
        s(2101) = "   257"
        s(2102) = " 43"
        s(2103) = "1.0"
        s(2104) = " 76"
        s(2105) = "     1"
        s(2106) = " 77"
        s(2107) = "     6"
        s(2108) = " 78"
        s(2109) = "     2"
        s(2110) = " 67"
        s(2111) = "     7"
        s(2112) = " 79"
        s(2113) = "     5"
        s(2114) = "170"
        s(2115) = "     0"
        s(2116) = "171"
        s(2117) = "     0"
        s(2118) = "290"
        s(2119) = "     0"
        s(2120) = "174"
        s(2121) = "     0"
        s(2122) = " 93"
        s(2123) = "        1"
        s(2124) = " 44"
        s(2125) = "0.0"
        s(2126) = "173"
        s(2127) = "     0"
        s(2128) = "291"
        s(2129) = "     1"
        s(2130) = " 45"
        s(2131) = "0.0"
        s(2132) = "1001"
        s(2133) = "ACAD"
        s(2134) = "1000"
        s(2135) = "AcDbSavedByObjectVersion"
        s(2136) = "1070"
        s(2137) = "     0"
        s(2138) = "1000"
        s(2139) = "AcDbSavedByObjectVersion"
        s(2140) = "1070"
        s(2141) = "     0"
        s(2142) = "  0"
        s(2143) = "VISUALSTYLE"
        s(2144) = "  5"
        s(2145) = "F2"
        s(2146) = "102"
        s(2147) = "{ACAD_REACTORS"
        s(2148) = "330"
        s(2149) = "EF"
        s(2150) = "102"
        s(2151) = "}"
        s(2152) = "330"
        s(2153) = "EF"
        s(2154) = "100"
        s(2155) = "AcDbVisualStyle"
        s(2156) = "  2"
        s(2157) = "Gouraud"
        s(2158) = " 70"
        s(2159) = "     2"
        s(2160) = " 71"
        s(2161) = "     2"
        s(2162) = " 72"
        s(2163) = "     2"
        s(2164) = " 73"
        s(2165) = "     1"
        s(2166) = " 90"
        s(2167) = "        2"
        s(2168) = " 40"
        s(2169) = "-0.6"
        s(2170) = " 41"
        s(2171) = "30.0"
        s(2172) = " 62"
        s(2173) = "     5"
        s(2174) = " 63"
        s(2175) = "     7"
        s(2176) = " 74"
        s(2177) = "     0"
        s(2178) = " 91"
        s(2179) = "        4"
        s(2180) = " 64"
        s(2181) = "     7"
        s(2182) = " 65"
        s(2183) = "   257"
        s(2184) = " 75"
        s(2185) = "     1"
        s(2186) = "175"
        s(2187) = "     1"
        s(2188) = " 42"
        s(2189) = "1.0"
        s(2190) = " 92"
        s(2191) = "        0"
        s(2192) = " 66"
        s(2193) = "     7"
        s(2194) = " 43"
        s(2195) = "1.0"
        s(2196) = " 76"
        s(2197) = "     1"
        s(2198) = " 77"
        s(2199) = "     6"
        s(2200) = " 78"
        s(2201) = "     2"
        s(2202) = " 67"
        s(2203) = "     7"
        s(2204) = " 79"
        s(2205) = "     5"
        s(2206) = "170"
        s(2207) = "     0"
        s(2208) = "171"
        s(2209) = "     0"
        s(2210) = "290"
        s(2211) = "     0"
        s(2212) = "174"
        s(2213) = "     0"
        s(2214) = " 93"
        s(2215) = "        1"
        s(2216) = " 44"
        s(2217) = "0.0"
        s(2218) = "173"
        s(2219) = "     0"
        s(2220) = "291"
        s(2221) = "     1"
        s(2222) = " 45"
        s(2223) = "0.0"
        s(2224) = "1001"
        s(2225) = "ACAD"
        s(2226) = "1000"
        s(2227) = "AcDbSavedByObjectVersion"
        s(2228) = "1070"
        s(2229) = "     0"
        s(2230) = "1000"
        s(2231) = "AcDbSavedByObjectVersion"
        s(2232) = "1070"
        s(2233) = "     0"
        s(2234) = "  0"
        s(2235) = "VISUALSTYLE"
        s(2236) = "  5"
        s(2237) = "F3"
        s(2238) = "102"
        s(2239) = "{ACAD_REACTORS"
        s(2240) = "330"
        s(2241) = "EF"
        s(2242) = "102"
        s(2243) = "}"
        s(2244) = "330"
        s(2245) = "EF"
        s(2246) = "100"
        s(2247) = "AcDbVisualStyle"
        s(2248) = "  2"
        s(2249) = "GouraudWithEdges"
        s(2250) = " 70"
        s(2251) = "     3"
        s(2252) = " 71"
        s(2253) = "     2"
        s(2254) = " 72"
        s(2255) = "     2"
        s(2256) = " 73"
        s(2257) = "     1"
        s(2258) = " 90"
        s(2259) = "        2"
        s(2260) = " 40"
        s(2261) = "-0.6"
        s(2262) = " 41"
        s(2263) = "30.0"
        s(2264) = " 62"
        s(2265) = "     5"
        s(2266) = " 63"
        s(2267) = "     7"
        s(2268) = " 74"
        s(2269) = "     1"
        s(2270) = " 91"
        s(2271) = "        4"
        s(2272) = " 64"
        s(2273) = "     7"
        s(2274) = " 65"
        s(2275) = "   257"
        s(2276) = " 75"
        s(2277) = "     1"
        s(2278) = "175"
        s(2279) = "     1"
        s(2280) = " 42"
        s(2281) = "1.0"
        s(2282) = " 92"
        s(2283) = "        0"
        s(2284) = " 66"
        s(2285) = "   257"
        s(2286) = " 43"
        s(2287) = "1.0"
        s(2288) = " 76"
        s(2289) = "     1"
        s(2290) = " 77"
        s(2291) = "     6"
        s(2292) = " 78"
        s(2293) = "     2"
        s(2294) = " 67"
        s(2295) = "     7"
        s(2296) = " 79"
        s(2297) = "     5"
        s(2298) = "170"
        s(2299) = "     0"
        s(2300) = "171"
        s(2301) = "     0"
        s(2302) = "290"
        s(2303) = "     0"
        s(2304) = "174"
        s(2305) = "     0"
        s(2306) = " 93"
        s(2307) = "        1"
        s(2308) = " 44"
        s(2309) = "0.0"
        s(2310) = "173"
        s(2311) = "     0"
        s(2312) = "291"
        s(2313) = "     1"
        s(2314) = " 45"
        s(2315) = "0.0"
        s(2316) = "1001"
        s(2317) = "ACAD"
        s(2318) = "1000"
        s(2319) = "AcDbSavedByObjectVersion"
        s(2320) = "1070"
        s(2321) = "     0"
        s(2322) = "1000"
        s(2323) = "AcDbSavedByObjectVersion"
        s(2324) = "1070"
        s(2325) = "     0"
        s(2326) = "  0"
        s(2327) = "VISUALSTYLE"
        s(2328) = "  5"
        s(2329) = "FD"
        s(2330) = "102"
        s(2331) = "{ACAD_REACTORS"
        s(2332) = "330"
        s(2333) = "EF"
        s(2334) = "102"
        s(2335) = "}"
        s(2336) = "330"
        s(2337) = "EF"
        s(2338) = "100"
        s(2339) = "AcDbVisualStyle"
        s(2340) = "  2"
        s(2341) = "Linepattern"
        s(2342) = " 70"
        s(2343) = "    14"
        s(2344) = " 71"
        s(2345) = "     2"
        s(2346) = " 72"
        s(2347) = "     2"
        s(2348) = " 73"
        s(2349) = "     1"
        s(2350) = " 90"
        s(2351) = "        0"
        s(2352) = " 40"
        s(2353) = "-0.6"
        s(2354) = " 41"
        s(2355) = "-30.0"
        s(2356) = " 62"
        s(2357) = "     5"
        s(2358) = " 63"
        s(2359) = "     7"
        s(2360) = " 74"
        s(2361) = "     1"
        s(2362) = " 91"
        s(2363) = "        4"
        s(2364) = " 64"
        s(2365) = "     7"
        s(2366) = " 65"
        s(2367) = "   257"
        s(2368) = " 75"
        s(2369) = "     7"
        s(2370) = "175"
        s(2371) = "     7"
        s(2372) = " 42"
        s(2373) = "1.0"
        s(2374) = " 92"
        s(2375) = "        8"
        s(2376) = " 66"
        s(2377) = "     7"
        s(2378) = " 43"
        s(2379) = "1.0"
        s(2380) = " 76"
        s(2381) = "     1"
        s(2382) = " 77"
        s(2383) = "     6"
        s(2384) = " 78"
        s(2385) = "     2"
        s(2386) = " 67"
        s(2387) = "     7"
        s(2388) = " 79"
        s(2389) = "     5"
        s(2390) = "170"
        s(2391) = "     0"
        s(2392) = "171"
        s(2393) = "     0"
        s(2394) = "290"
        s(2395) = "     0"
        s(2396) = "174"
        s(2397) = "     0"
        s(2398) = " 93"
        s(2399) = "        1"
        s(2400) = " 44"
        s(2401) = "0.0"
        s(2402) = "173"
        s(2403) = "     0"
        s(2404) = "291"
        s(2405) = "     1"
        s(2406) = " 45"
        s(2407) = "0.0"
        s(2408) = "1001"
        s(2409) = "ACAD"
        s(2410) = "1000"
        s(2411) = "AcDbSavedByObjectVersion"
        s(2412) = "1070"
        s(2413) = "     0"
        s(2414) = "1000"
        s(2415) = "AcDbSavedByObjectVersion"
        s(2416) = "1070"
        s(2417) = "     0"
        s(2418) = "  0"
        s(2419) = "VISUALSTYLE"
        s(2420) = "  5"
        s(2421) = "F9"
        s(2422) = "102"
        s(2423) = "{ACAD_REACTORS"
        s(2424) = "330"
        s(2425) = "EF"
        s(2426) = "102"
        s(2427) = "}"
        s(2428) = "330"
        s(2429) = "EF"
        s(2430) = "100"
        s(2431) = "AcDbVisualStyle"
        s(2432) = "  2"
        s(2433) = "Realistic"
        s(2434) = " 70"
        s(2435) = "     8"
        s(2436) = " 71"
        s(2437) = "     2"
        s(2438) = " 72"
        s(2439) = "     2"
        s(2440) = " 73"
        s(2441) = "     1"
        s(2442) = " 90"
        s(2443) = "        0"
        s(2444) = " 40"
        s(2445) = "-0.6"
        s(2446) = " 41"
        s(2447) = "-30.0"
        s(2448) = " 62"
        s(2449) = "     5"
        s(2450) = " 63"
        s(2451) = "     7"
        s(2452) = " 74"
        s(2453) = "     1"
        s(2454) = " 91"
        s(2455) = "        0"
        s(2456) = " 64"
        s(2457) = "     7"
        s(2458) = " 65"
        s(2459) = "   257"
        s(2460) = " 75"
        s(2461) = "     1"
        s(2462) = "175"
        s(2463) = "     1"
        s(2464) = " 42"
        s(2465) = "1.0"
        s(2466) = " 92"
        s(2467) = "        8"
        s(2468) = " 66"
        s(2469) = "     8"
        s(2470) = " 43"
        s(2471) = "1.0"
        s(2472) = " 76"
        s(2473) = "     1"
        s(2474) = " 77"
        s(2475) = "     6"
        s(2476) = " 78"
        s(2477) = "     2"
        s(2478) = " 67"
        s(2479) = "     7"
        s(2480) = " 79"
        s(2481) = "     5"
        s(2482) = "170"
        s(2483) = "     0"
        s(2484) = "171"
        s(2485) = "     0"
        s(2486) = "290"
        s(2487) = "     0"
        s(2488) = "174"
        s(2489) = "     0"
        s(2490) = " 93"
        s(2491) = "       13"
        s(2492) = " 44"
        s(2493) = "0.0"
        s(2494) = "173"
        s(2495) = "     0"
        s(2496) = "291"
        s(2497) = "     0"
        s(2498) = " 45"
        s(2499) = "0.0"
        s(2500) = "1001"
        s(2501) = "ACAD"
        s(2502) = "1000"
        s(2503) = "AcDbSavedByObjectVersion"
        s(2504) = "1070"
        s(2505) = "     0"
        s(2506) = "1000"
        s(2507) = "AcDbSavedByObjectVersion"
        s(2508) = "1070"
        s(2509) = "     0"
        s(2510) = "  0"
        s(2511) = "VISUALSTYLE"
        s(2512) = "  5"
        s(2513) = "FC"
        s(2514) = "102"
        s(2515) = "{ACAD_REACTORS"
        s(2516) = "330"
        s(2517) = "EF"
        s(2518) = "102"
        s(2519) = "}"
        s(2520) = "330"
        s(2521) = "EF"
        s(2522) = "100"
        s(2523) = "AcDbVisualStyle"
        s(2524) = "  2"
        s(2525) = "Thicken"
        s(2526) = " 70"
        s(2527) = "    13"
        s(2528) = " 71"
        s(2529) = "     2"
        s(2530) = " 72"
        s(2531) = "     2"
        s(2532) = " 73"
        s(2533) = "     1"
        s(2534) = " 90"
        s(2535) = "        0"
        s(2536) = " 40"
        s(2537) = "-0.6"
        s(2538) = " 41"
        s(2539) = "-30.0"
        s(2540) = " 62"
        s(2541) = "     5"
        s(2542) = " 63"
        s(2543) = "     7"
        s(2544) = " 74"
        s(2545) = "     1"
        s(2546) = " 91"
        s(2547) = "        4"
        s(2548) = " 64"
        s(2549) = "     7"
        s(2550) = " 65"
        s(2551) = "   257"
        s(2552) = " 75"
        s(2553) = "     1"
        s(2554) = "175"
        s(2555) = "     1"
        s(2556) = " 42"
        s(2557) = "1.0"
        s(2558) = " 92"
        s(2559) = "       12"
        s(2560) = " 66"
        s(2561) = "     7"
        s(2562) = " 43"
        s(2563) = "1.0"
        s(2564) = " 76"
        s(2565) = "     1"
        s(2566) = " 77"
        s(2567) = "     6"
        s(2568) = " 78"
        s(2569) = "     2"
        s(2570) = " 67"
        s(2571) = "     7"
        s(2572) = " 79"
        s(2573) = "     5"
        s(2574) = "170"
        s(2575) = "     0"
        s(2576) = "171"
        s(2577) = "     0"
        s(2578) = "290"
        s(2579) = "     0"
        s(2580) = "174"
        s(2581) = "     0"
        s(2582) = " 93"
        s(2583) = "        1"
        s(2584) = " 44"
        s(2585) = "0.0"
        s(2586) = "173"
        s(2587) = "     0"
        s(2588) = "291"
        s(2589) = "     1"
        s(2590) = " 45"
        s(2591) = "0.0"
        s(2592) = "1001"
        s(2593) = "ACAD"
        s(2594) = "1000"
        s(2595) = "AcDbSavedByObjectVersion"
        s(2596) = "1070"
        s(2597) = "     0"
        s(2598) = "1000"
        s(2599) = "AcDbSavedByObjectVersion"
        s(2600) = "1070"
        s(2601) = "     0"
        s(2602) = "  0"
        ' Named variables stored as DICTIONARYVAR objects, each keyed from the variable dictionary
        ' (handle 5E) above.
        s(2603) = "DICTIONARYVAR"
        s(2604) = "  5"
        s(2605) = "84"
        s(2606) = "102"
        s(2607) = "{ACAD_REACTORS"
        s(2608) = "330"
        s(2609) = "5E"
        s(2610) = "102"
        s(2611) = "}"
        s(2612) = "330"
        s(2613) = "5E"
        s(2614) = "100"
        s(2615) = "DictionaryVariables"
        s(2616) = "280"
        s(2617) = "     0"
        s(2618) = "  1"
        s(2619) = "STANDARD"
        s(2620) = "  0"
        s(2621) = "DICTIONARYVAR"
        s(2622) = "  5"
        s(2623) = "5F"
        s(2624) = "102"
        s(2625) = "{ACAD_REACTORS"
        s(2626) = "330"
        s(2627) = "5E"
        s(2628) = "102"
        s(2629) = "}"
        s(2630) = "330"
        s(2631) = "5E"
        s(2632) = "100"
        s(2633) = "DictionaryVariables"
        s(2634) = "280"
        s(2635) = "     0"
        s(2636) = "  1"
        s(2637) = "2"
        s(2638) = "  0"
        s(2639) = "DICTIONARYVAR"
        s(2640) = "  5"
        s(2641) = "63"
        s(2642) = "102"
        s(2643) = "{ACAD_REACTORS"
        s(2644) = "330"
        s(2645) = "5E"
        s(2646) = "102"
        s(2647) = "}"
        s(2648) = "330"
        s(2649) = "5E"
        s(2650) = "100"
        s(2651) = "DictionaryVariables"
        s(2652) = "280"
        s(2653) = "     0"
        s(2654) = "  1"
        s(2655) = "1"
        s(2656) = "  0"
        s(2657) = "DICTIONARYVAR"
        s(2658) = "  5"
        s(2659) = "142"
        s(2660) = "102"
        s(2661) = "{ACAD_REACTORS"
        s(2662) = "330"
        s(2663) = "5E"
        s(2664) = "102"
        s(2665) = "}"
        s(2666) = "330"
        s(2667) = "5E"
        s(2668) = "100"
        s(2669) = "DictionaryVariables"
        s(2670) = "280"
        s(2671) = "     0"
        s(2672) = "  1"
        s(2673) = "0"
        s(2674) = "  0"
        s(2675) = "DICTIONARYVAR"
        s(2676) = "  5"
        s(2677) = "1C2"
        s(2678) = "102"
        s(2679) = "{ACAD_REACTORS"
        s(2680) = "330"
        s(2681) = "5E"
        s(2682) = "102"
        s(2683) = "}"
        s(2684) = "330"
        s(2685) = "5E"
        s(2686) = "100"
        s(2687) = "DictionaryVariables"
        s(2688) = "280"
        s(2689) = "     0"
        s(2690) = "  1"
        s(2691) = "1.570796"
        s(2692) = "  0"
        s(2693) = "DICTIONARYVAR"
        s(2694) = "  5"
        s(2695) = "1C3"
        s(2696) = "102"
        s(2697) = "{ACAD_REACTORS"
        s(2698) = "330"
        s(2699) = "5E"
        s(2700) = "102"
        s(2701) = "}"
        s(2702) = "330"
        s(2703) = "5E"
        s(2704) = "100"
        s(2705) = "DictionaryVariables"
        s(2706) = "280"
        s(2707) = "     0"
        s(2708) = "  1"
        s(2709) = "1.570796"
        s(2710) = "  0"
        s(2711) = "DICTIONARYVAR"
        s(2712) = "  5"
        s(2713) = "1C1"
        s(2714) = "102"
        s(2715) = "{ACAD_REACTORS"
        s(2716) = "330"
        s(2717) = "5E"
        s(2718) = "102"
        s(2719) = "}"
        s(2720) = "330"
        s(2721) = "5E"
        s(2722) = "100"
        s(2723) = "DictionaryVariables"
        s(2724) = "280"
        s(2725) = "     0"
        s(2726) = "  1"
        s(2727) = "80.000000"
        s(2728) = "  0"
        s(2729) = "DICTIONARYVAR"
        s(2730) = "  5"
        s(2731) = "1C0"
        s(2732) = "102"
        s(2733) = "{ACAD_REACTORS"
        s(2734) = "330"
        s(2735) = "5E"
        s(2736) = "102"
        s(2737) = "}"
        s(2738) = "330"
        s(2739) = "5E"
        s(2740) = "100"
        s(2741) = "DictionaryVariables"
        s(2742) = "280"
        s(2743) = "     0"
        s(2744) = "  1"
        s(2745) = "5.000000"
        s(2746) = "  0"
        s(2747) = "DICTIONARYVAR"
        s(2748) = "  5"
        s(2749) = "141"
        s(2750) = "102"
        s(2751) = "{ACAD_REACTORS"
        s(2752) = "330"
        s(2753) = "5E"
        s(2754) = "102"
        s(2755) = "}"
        s(2756) = "330"
        s(2757) = "5E"
        s(2758) = "100"
        s(2759) = "DictionaryVariables"
        s(2760) = "280"
        s(2761) = "     0"
        s(2762) = "  1"
        s(2763) = "127"
        s(2764) = "  0"
        s(2765) = "DICTIONARY"
        s(2766) = "  5"
        s(2767) = "14E"
        s(2768) = "330"
        s(2769) = "ED"
        s(2770) = "100"
        s(2771) = "AcDbDictionary"
        s(2772) = "280"
        s(2773) = "     1"
        s(2774) = "281"
        s(2775) = "     1"
        s(2776) = "  3"
        s(2777) = "ACAD_XREC_ROUNDTRIP"
        s(2778) = "360"
        s(2779) = "14F"
        s(2780) = "  0"
        s(2781) = "DICTIONARY"
        s(2782) = "  5"
        s(2783) = "14C"
        s(2784) = "330"
        s(2785) = "EC"
        s(2786) = "100"
        s(2787) = "AcDbDictionary"
        s(2788) = "280"
        s(2789) = "     1"
        s(2790) = "281"
        s(2791) = "     1"
        s(2792) = "  3"
        s(2793) = "ACAD_XREC_ROUNDTRIP"
        s(2794) = "360"
        s(2795) = "14D"
        s(2796) = "  0"
        s(2797) = "DICTIONARY"
        s(2798) = "  5"
        s(2799) = "150"
        s(2800) = "330"
        s(2801) = "EE"
        s(2802) = "100"
        s(2803) = "AcDbDictionary"
        s(2804) = "280"
        s(2805) = "     1"
        s(2806) = "281"
        s(2807) = "     1"
        s(2808) = "  3"
        s(2809) = "ACAD_XREC_ROUNDTRIP"
        s(2810) = "360"
        s(2811) = "151"
        s(2812) = "  0"
        ' Extension records owned by the three material dictionaries; their handles close the 360
        ' references given there.
        s(2813) = "XRECORD"
        s(2814) = "  5"
        s(2815) = "14F"
        s(2816) = "102"
        s(2817) = "{ACAD_REACTORS"
        s(2818) = "330"
        s(2819) = "14E"
        s(2820) = "102"
        s(2821) = "}"
        s(2822) = "330"
        s(2823) = "14E"
        s(2824) = "100"
        s(2825) = "AcDbXrecord"
        s(2826) = "280"
        s(2827) = "     1"
        s(2828) = "102"
        s(2829) = "MATERIAL"
        s(2830) = "148"
        s(2831) = "0.0"
        s(2832) = "149"
        s(2833) = "0.0"
        s(2834) = "149"
        s(2835) = "0.0"
        s(2836) = " 93"
        s(2837) = "        0"
        s(2838) = " 94"
        s(2839) = "       63"
        s(2840) = "282"
        s(2841) = "     0"
        s(2842) = " 72"
        s(2843) = "     1"
        s(2844) = " 77"
        s(2845) = "     1"
        s(2846) = "171"
        s(2847) = "     1"
        s(2848) = "175"
        s(2849) = "     1"
        s(2850) = "179"
        s(2851) = "     1"
        s(2852) = "273"
        s(2853) = "     0"
        s(2854) = "  0"
        s(2855) = "XRECORD"
        s(2856) = "  5"
        s(2857) = "14D"
        s(2858) = "102"
        s(2859) = "{ACAD_REACTORS"
        s(2860) = "330"
        s(2861) = "14C"
        s(2862) = "102"
        s(2863) = "}"
        s(2864) = "330"
        s(2865) = "14C"
        s(2866) = "100"
        s(2867) = "AcDbXrecord"
        s(2868) = "280"
        s(2869) = "     1"
        s(2870) = "102"
        s(2871) = "MATERIAL"
        s(2872) = "148"
        s(2873) = "0.0"
        s(2874) = "149"
        s(2875) = "0.0"
        s(2876) = "149"
        s(2877) = "0.0"
        s(2878) = " 93"
        s(2879) = "        0"
        s(2880) = " 94"
        s(2881) = "       63"
        s(2882) = "282"
        s(2883) = "     0"
        s(2884) = " 72"
        s(2885) = "     1"
        s(2886) = " 77"
        s(2887) = "     1"
        s(2888) = "171"
        s(2889) = "     1"
        s(2890) = "175"
        s(2891) = "     1"
        s(2892) = "179"
        s(2893) = "     1"
        s(2894) = "273"
        s(2895) = "     0"
        s(2896) = "  0"
        s(2897) = "XRECORD"
        s(2898) = "  5"
        s(2899) = "151"
        s(2900) = "102"
        s(2901) = "{ACAD_REACTORS"
        s(2902) = "330"
        s(2903) = "150"
        s(2904) = "102"
        s(2905) = "}"
        s(2906) = "330"
        s(2907) = "150"
        s(2908) = "100"
        s(2909) = "AcDbXrecord"
        s(2910) = "280"
        s(2911) = "     1"
        s(2912) = "102"
        s(2913) = "MATERIAL"
        s(2914) = "148"
        s(2915) = "0.0"
        s(2916) = "149"
        s(2917) = "0.0"
        s(2918) = "149"
        s(2919) = "0.0"
        s(2920) = " 93"
        s(2921) = "        0"
        s(2922) = " 94"
        s(2923) = "       63"
        s(2924) = "282"
        s(2925) = "     0"
        s(2926) = " 72"
        s(2927) = "     1"
        s(2928) = " 77"
        s(2929) = "     1"
        s(2930) = "171"
        s(2931) = "     1"
        s(2932) = "175"
        s(2933) = "     1"
        s(2934) = "179"
        s(2935) = "     1"
        s(2936) = "273"
        s(2937) = "     0"
        s(2938) = "  0"
        ' Closes OBJECTS and ends the file.
        s(2939) = "ENDSEC"
        s(2940) = "  0"
        s(2941) = "EOF"

        f = ""
        ' Starting at 1 skips the unset index 0; every line gets a trailing newline.
        For i = 1 To s.GetUpperBound(0)
            f = f + s(i) + Environment.NewLine
        Next

        Return f

    End Function

    ''' <summary>
    ''' Converts a decimal string by splitting on the dot and reading the digits after it as
    ''' thousandths. "12.345" gives 12 + 345/1000 = 12.345, and the same holds for any reading with
    ''' three decimals. Neither part contains a separator, so the result does not depend on the
    ''' Windows decimal setting. A second dot adds nothing, since only the first two parts are read.
    ''' </summary>
    Public Function MyCsng(inp As String) As Single
        Dim s() As String
        Dim f As Single
        If inp.Contains(".") Then
            s = Split(inp, ".")
            f = CSng(s(0)) + CSng(s(1) / 1000)
        Else
            ' Without a dot the whole string goes through implicit conversion, which throws on
            ' text that is not a number.
            f = inp
        End If

        Return f
    End Function

    ''' <summary>
    ''' Sine of an angle in degrees: 30 gives 0.5.
    ''' </summary>
    Function MySin(angle As Single) As Double
        Return Math.Sin(angle * Math.PI / 180)
    End Function

    ''' <summary>
    ''' Cosine of an angle in degrees: 60 gives 0.5.
    ''' </summary>
    Function MyCos(angle As Single) As Double
        Return Math.Cos(angle * Math.PI / 180)
    End Function

    ''' <summary>
    ''' One entry of the LAYER table: the name, flags 0, colour index colorNo in group 62 and
    ''' linetype CONTINUOUS. It is valid only between dxfheader and DxfEndHeader_And_LayersTable,
    ''' while the table is open.
    ''' </summary>
    Public Function Dxf_Layer(layername As String, colorNo As Integer) As String
        Dim s As String
        s = ""
        s = s + "0" + Environment.NewLine
        s = s + "LAYER" + Environment.NewLine
        s = s + "2" + Environment.NewLine
        s = s + layername + Environment.NewLine
        s = s + "70" + Environment.NewLine
        s = s + "0" + Environment.NewLine
        s = s + "62" + Environment.NewLine
        ' MyCstr rounds to Form1.DecimalPlaces, which leaves a whole colour number unchanged.
        s = s + MyCstr(colorNo) + Environment.NewLine
        s = s + "6" + Environment.NewLine
        s = s + "CONTINUOUS" + Environment.NewLine
        Return s
    End Function

    ''' <summary>
    ''' Opens a section with the given name; a later DxfEndSection has to close it.
    ''' </summary>
    Public Function Dxf_StartSection(ENT As String) As String
        Dim s As String
        s = ""
        s = s & "0" & Environment.NewLine & "SECTION" & Environment.NewLine & "2" & Environment.NewLine & ENT & Environment.NewLine
        Return s
    End Function

    ''' <summary>
    ''' Builds a complete anonymous block definition named "*U" followed by u, holding one TEXT
    ''' entity per line of text. GenerateDXF inserts the same name later, with the same u formula,
    ''' to place the note. insertpoint must already be in export units, since only its sign is
    ''' changed here; text_height is written as given.
    ''' </summary>
    Public Function DxfBlockText(text As String, insertpoint As Form1.MyPoint, text_height As Single, layer As String, u As Integer) As String
        Dim s3() As String
        Dim s1 As String
        s1 = ""

        s3 = Split(text, Environment.NewLine)
        ' Start the block
        s1 += "0" + Environment.NewLine
        s1 += "BLOCK" + Environment.NewLine
        s1 += "8" + Environment.NewLine
        s1 += layer + Environment.NewLine
        s1 += "2" + Environment.NewLine
        ' The number is converted to text without spaces, so u = 204 gives the name "*U204".
        s1 += "*U" + Replace((u), " ", "") + Environment.NewLine
        ' Flag value 1 marks the block as anonymous, matching the "*U" name.
        s1 += "70" + Environment.NewLine
        s1 += "1" + Environment.NewLine
        s1 += "10" + Environment.NewLine
        s1 += "0.0" + Environment.NewLine
        s1 += "20" + Environment.NewLine
        s1 += "0.0" + Environment.NewLine
        s1 += "30" + Environment.NewLine
        s1 += "0.0" + Environment.NewLine
        s1 += "3" + Environment.NewLine
        s1 += "*U" + Replace((u), " ", "") + Environment.NewLine

        ' Group 1 with an empty value follows the block's name.
        s1 += "1" + Environment.NewLine
        s1 += Environment.NewLine

        For j = 0 To s3.GetUpperBound(0)
            ' Define the text properties
            s1 += "0" + Environment.NewLine
            s1 += "TEXT" + Environment.NewLine
            s1 += "8" + Environment.NewLine
            s1 += layer + Environment.NewLine
            s1 += "6" + Environment.NewLine
            s1 += "CONTINUOUS" + Environment.NewLine
            s1 += "10" + Environment.NewLine
            ' The point is negated like every other exported coordinate, but not multiplied by
            ' DXFUnitsDivision here; GenerateDXF scales it before the call.
            s1 += DxfCstr(-insertpoint.X) + Environment.NewLine
            s1 += "20" + Environment.NewLine
            s1 += DxfCstr(-insertpoint.Y + (j - 1) * 1.5 * text_height) + Environment.NewLine
            s1 += "30" + Environment.NewLine
            s1 += "0.0" + Environment.NewLine
            s1 += "40" + Environment.NewLine  ' Text height
            s1 += DxfCstr(text_height) + Environment.NewLine
            s1 += "1" + Environment.NewLine  ' Text string
            s1 += s3(j) + Environment.NewLine

        Next
        ' End the block definition
        s1 += "0" + Environment.NewLine
        s1 += "ENDBLK" + Environment.NewLine
        s1 += "8" + Environment.NewLine
        s1 += layer + Environment.NewLine
        Return s1
    End Function

    ''' <summary>
    ''' One TEXT entity centred on insertpoint, both across and up and down; the point is negated
    ''' and scaled here, unlike in DxfBlockText. text is written as a single value, so it should not
    ''' contain line breaks.
    ''' </summary>
    Public Function DxfTextCenterMiddle(text As String, insertpoint As Form1.MyPoint, text_height As Single, layer As String) As String
        Dim s3() As String
        Dim s1 As String
        s1 = ""

        s3 = Split(text, Environment.NewLine)

        s1 += "0" + Environment.NewLine
        s1 += "TEXT" + Environment.NewLine
        s1 += "8" + Environment.NewLine
        s1 += layer + Environment.NewLine
        s1 += "6" + Environment.NewLine
        s1 += "CONTINUOUS" + Environment.NewLine
        s1 += "10" + Environment.NewLine
        ' Groups 10/20 hold the start point; they repeat the alignment point given below.
        s1 += DxfCstr(-insertpoint.X * DXFUnitsDivision) + Environment.NewLine
        s1 += "20" + Environment.NewLine
        s1 += DxfCstr(-insertpoint.Y * DXFUnitsDivision) + Environment.NewLine
        s1 += "30" + Environment.NewLine
        s1 += "0.0" + Environment.NewLine
        s1 += "40" + Environment.NewLine  ' Text height
        s1 += DxfCstr(text_height) + Environment.NewLine
        s1 += "1" + Environment.NewLine  ' Text string
        s1 += text + Environment.NewLine

        ' 72 = 1 centres the text horizontally and 73 = 2 centres it vertically. With these set,
        ' readers place the text by the 11/21 alignment point, which is therefore the same as
        ' 10/20.
        s1 += "72" + Environment.NewLine
        s1 += "1" + Environment.NewLine
        s1 += "11" + Environment.NewLine
        s1 += DxfCstr(-insertpoint.X * DXFUnitsDivision) + Environment.NewLine
        s1 += "21" + Environment.NewLine
        s1 += DxfCstr(-insertpoint.Y * DXFUnitsDivision) + Environment.NewLine
        s1 += "31" + Environment.NewLine
        s1 += "0.0" + Environment.NewLine
        s1 += "73" + Environment.NewLine
        s1 += "2" + Environment.NewLine


        Return s1
    End Function

    ''' <summary>
    ''' Circle whose centre is negated and scaled and whose radius is scaled but not negated. A
    ''' colour of 256 writes no group 62, so the circle follows its layer's colour.
    ''' </summary>
    Function DxfCreateCircle(x As Single, y As Single, r As Single, layername As String, Optional color As Integer = 256) As String
        Dim s As String = ""
        s += "0" + Environment.NewLine
        s += "CIRCLE" + Environment.NewLine
        s += "8" + Environment.NewLine
        s += layername + Environment.NewLine
        If color <> 256 Then
            s += "62" + Environment.NewLine
            s += color.ToString + Environment.NewLine
        End If

        s += "10" + Environment.NewLine
        s += DxfCstr(-x * DXFUnitsDivision) + Environment.NewLine
        s += "20" + Environment.NewLine
        s += DxfCstr(-y * DXFUnitsDivision) + Environment.NewLine
        s += "30" + Environment.NewLine
        s += "0.0" + Environment.NewLine

        s += "40" + Environment.NewLine
        ' The radius is scaled but not negated. Example: r = 50 exported in "cm" gives 5.
        s += DxfCstr(r * DXFUnitsDivision) + Environment.NewLine

        Return s
    End Function

    ''' <summary>
    ''' Closes the LAYER table left open by dxfheader, then the TABLES section; it must follow the
    ''' last Dxf_Layer call.
    ''' </summary>
    Function DxfEndHeader_And_LayersTable()
        Dim s As String
        s = ""
        s = s + "0" + Environment.NewLine
        s = s + "ENDTAB" + Environment.NewLine
        s = s + "0" + Environment.NewLine
        s = s + "ENDSEC" + Environment.NewLine

        Return s
    End Function

    ''' <summary>
    ''' Closes whichever section was opened last.
    ''' </summary>
    Function DxfEndSection()
        Dim s As String
        s = ""
        s = s + "0" + Environment.NewLine
        s = s + "ENDSEC" + Environment.NewLine

        Return s
    End Function

    ''' <summary>
    ''' End-of-file marker; nothing is appended after it.
    ''' </summary>
    Function DxfEOF()
        Dim s As String
        s = ""
        s = s + "0" + Environment.NewLine
        s = s + "EOF" + Environment.NewLine

        Return s
    End Function

    ''' <summary>
    ''' An INSERT entity that places the named block at the given point on the given layer. A colour
    ''' of 256 writes no group 62, so the insert keeps its layer colour; any other value, such as 1
    ''' or 5, is what ByBlock (colour 0) entities inside the block take on. The point is written
    ''' with MyCstr, without negation or scaling, and every caller passes 0,0.
    ''' </summary>
    Function DxfInsertBlock(blockName As String, insertionPointx As Single, insertionpointy As Single, blockLayer As String, Optional colorindex As Integer = 256) As Object
        Dim s As String = ""
        s += "0" + Environment.NewLine
        s += "INSERT" + Environment.NewLine
        s += "8" + Environment.NewLine
        s += blockLayer + Environment.NewLine
        ' The group is left out for 256, which is the colour DXF uses for ByLayer.
        If colorindex <> 256 Then
            s += "62" + Environment.NewLine
            s += colorindex.ToString + Environment.NewLine

        End If
        s += "6" + Environment.NewLine
        s += "CONTINUOUS" + Environment.NewLine
        s += "2" + Environment.NewLine
        s += blockName + Environment.NewLine
        s += "10" + Environment.NewLine
        ' This uses MyCstr, so the rounding follows Form1.DecimalPlaces rather than the export
        ' unit.
        s += MyCstr(insertionPointx) + Environment.NewLine
        s += "20" + Environment.NewLine
        s += MyCstr(insertionpointy) + Environment.NewLine
        s += "30" + Environment.NewLine
        s += "0.0" + Environment.NewLine
        Return s
    End Function

    ''' <summary>
    ''' An old-style POLYLINE entity followed by one VERTEX per array element and a closing SEQEND.
    ''' p must hold at least one element; for a single point the result is a one-vertex polyline,
    ''' which is why GenerateDXF writes single points as circles instead.
    ''' </summary>
    Function DxfPolyline(p() As Form1.MyPoint, layer As String, Optional colorindex As Integer = 256) As String
        Dim s As String = ""
        ' k is the last index, so the loop writes all p.Length vertices.
        Dim k As Integer = p.GetUpperBound(0)
        s += "0" + Environment.NewLine
        s += "POLYLINE" + Environment.NewLine
        s += "8" + Environment.NewLine
        s += layer + Environment.NewLine
        If colorindex <> 256 Then
            s += "62" + Environment.NewLine
            s += colorindex.ToString + Environment.NewLine
        End If

        ' Group 66 = 1 states that VERTEX entities follow, which is what the SEQEND at the end
        ' closes.
        s += "66" + Environment.NewLine
        s += "1" + Environment.NewLine
        ' Define the polyline points
        s += "10" + Environment.NewLine
        ' The POLYLINE's own point is a placeholder at 0,0,0; the shape comes only from the VERTEX
        ' entities.
        s += "0.0" + Environment.NewLine
        s += "20" + Environment.NewLine
        s += "0.0" + Environment.NewLine
        s += "30" + Environment.NewLine
        s += "0.0" + Environment.NewLine

        For i = 0 To k
            s += "0" + Environment.NewLine
            s += "VERTEX" + Environment.NewLine
            s += "8" + Environment.NewLine
            s += layer + Environment.NewLine
            ' Each vertex repeats the polyline's layer and colour.
            If colorindex <> 256 Then
                s += "62" + Environment.NewLine
                s += colorindex.ToString + Environment.NewLine
            End If

            s += "10" + Environment.NewLine
            ' Both coordinates are negated and then scaled. On screen, transformX mirrors X and
            ' screen Y grows downward, while DXF Y grows upward, so negating X and Y makes the
            ' export look as it does on screen. X = 1250 with "m" selected becomes -1.25 before
            ' DxfCstr rounds it.
            s += DxfCstr(-p(i).X * DXFUnitsDivision) + Environment.NewLine
            s += "20" + Environment.NewLine
            s += DxfCstr(-p(i).Y * DXFUnitsDivision) + Environment.NewLine

            s += "30" + Environment.NewLine
            s += "0.0" + Environment.NewLine


        Next
        ' End the polyline definition
        s += "0" + Environment.NewLine
        ' SEQEND ends the vertex list; without it, readers would take the following entities as
        ' part of the polyline.
        s += "SEQEND" + Environment.NewLine
        s += "8" + Environment.NewLine
        s += layer + Environment.NewLine

        Return s
    End Function

    ''' <summary>
    ''' Closes a block started by StartBlockDxf or DxfBlockText. A non-empty blockname adds a 999
    ''' comment line naming it, which readers skip.
    ''' </summary>
    Function EndBlockDxf(layer As String, Optional blockname As String = "")
        Dim s As String
        s = ""
        s = s + "0" + Environment.NewLine
        s = s + "ENDBLK" + Environment.NewLine
        s = s + "8" + Environment.NewLine
        s = s + layer + Environment.NewLine
        If blockname <> "" Then
            s = s + "999" + Environment.NewLine
            s = s + "Comment: End of block " + blockname + Environment.NewLine
        End If
        Return s
    End Function

    ''' <summary>
    ''' Opens a block definition with flags 0 and base point (-originx, -originy). Entities until
    ''' EndBlockDxf belong to it. GenerateDXF passes 0,0, so inserting the block at 0,0 leaves its
    ''' entities where they were written.
    ''' </summary>
    Public Function StartBlockDxf(ByVal blockName As String, ByVal originx As Single, ByVal originy As Single, ByVal blockLayer As String) As String
        Dim s As String
        s = ""
        s = s & "0" & Environment.NewLine & "BLOCK" & Environment.NewLine & "8" & Environment.NewLine & blockLayer & Environment.NewLine
        s = s & "2" & Environment.NewLine & blockName & Environment.NewLine
        s = s & "70" & Environment.NewLine & "0" & Environment.NewLine

        ' The base point is negated like the entity coordinates, but written with MyCstr and not
        ' scaled by DXFUnitsDivision.
        s = s & "10" & Environment.NewLine & MyCstr(-originx) & Environment.NewLine    'origin x
        s = s & "20" & Environment.NewLine & MyCstr(-originy) & Environment.NewLine    'origin y
        s = s & "30" & Environment.NewLine & "0.0" & Environment.NewLine   'origin z
        s = s & "3" & Environment.NewLine & blockName & Environment.NewLine
        ' Group 1 carries a single space as its value.
        s = s & "1" & Environment.NewLine & " " & Environment.NewLine

        Return s
    End Function

    ' Function to load DXF export options from a settings file
    Public Function LoadDXFSettingsFromFile() As DXFExportOptions
        ' Reads four lines from ralleRioEditor\dxfsettings.txt under the user's application data
        ' folder. The three flags are true only when their line reads "true" in any letter case,
        ' and the unit name is kept as written. A missing file or fewer than four lines leaves all
        ' flags false and DefaultUnit Nothing, which GenerateDXF treats as the internal unit.
        ' Extra lines are ignored, and read errors are not caught here.
        Dim Options As New DXFExportOptions()
        Dim filePath As String = System.IO.Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
        "ralleRioEditor\dxfsettings.txt")

        If Not File.Exists(filePath) Then
            Return Options
        End If

        Dim lines As String() = File.ReadAllLines(filePath)
        If lines.Length < 4 Then
            Return Options
        End If

        Options.UseByBlockTraced = (lines(0).Trim().ToLower() = "true")
        Options.UseByBlockPoints = (lines(1).Trim().ToLower() = "true")
        Options.SkipSignalExport = (lines(2).Trim().ToLower() = "true")
        Options.DefaultUnit = lines(3).Trim()

        Return Options
    End Function

    ''' <summary>
    ''' Builds the whole DXF text for the sets in setsL: header and layers, a BLOCKS section with
    ''' one anonymous text block per note plus one named block per set, and an ENTITIES section that
    ''' inserts each set's block at 0,0. Index 0 of setsL is never exported. Form1's check boxes
    ''' choose which parts are written, and the settings file chooses the colour mode and the unit.
    ''' Because the method sets DXFUnitsDivision and DXFDecimalPlaces, the Dxf builders it calls
    ''' write coordinates in the chosen unit.
    ''' </summary>
    Public Function GenerateDXF(xxmin As Single, xxmax As Single, yymin As Single, yymax As Single, setsL() As Form1.SetsOfData) As String
        Dim s As String = ""
        Dim pollines() As Form1.MyPoint
        Dim h As Form1.MyPoint
        Dim numbersU As Integer = 0
        Dim xmin, xmax, ymin, ymax As Single
        ' All exported coordinates are negated, so the bounds are negated and swapped to stay
        ' ordered. Example: X from -500 to 2000 becomes -2000 to 500, centred on -750.
        xmin = -xxmax
        xmax = -xxmin
        ymin = -yymax
        ymax = -yymin
        ' 256 writes no colour group, so the entity follows its layer; 0 is ByBlock, where the
        ' entity takes the colour of the INSERT that places its block.
        Dim colorIndexTraced As Integer = 256
        Dim colorIndexPoints As Integer = 256
        Dim colorIndexBToutput As Integer = 256

        ' Load settings from file
        Dim opts = LoadDXFSettingsFromFile()

        ' With traced lines ByBlock, each set insert gets colour 1, and points also turn ByBlock
        ' when UseByBlockPoints is on. With only the points flag on, points are ByBlock and the
        ' insert gets colour 5. With neither flag, everything follows its layer.
        If opts.UseByBlockTraced Then
            colorIndexTraced = 0
            colorIndexBToutput = 1
            If opts.UseByBlockPoints Then
                colorIndexPoints = 0
            End If
        Else
            colorIndexTraced = 256
            colorIndexBToutput = 256
            If opts.UseByBlockPoints Then
                colorIndexPoints = 0
                colorIndexBToutput = 5
            End If
        End If

        ' Set unit scale and decimal places
        Select Case opts.DefaultUnit
            ' "App" reuses the application's own unit factor and places. The other cases convert
            ' from millimetres, as the factors show: 1/25.4 for "inch", 0.1 for "cm" and 0.001 for
            ' "m".
            Case "App"
                DXFUnitsDivision = Form1.gbUnitsDivision
                DXFDecimalPlaces = Form1.DecimalPlaces
            Case "inch"
                DXFUnitsDivision = 0.039370078740157
                DXFDecimalPlaces = 3
            Case "cm"
                DXFUnitsDivision = 0.1
                DXFDecimalPlaces = 1
            Case "m"
                DXFUnitsDivision = 0.001
                DXFDecimalPlaces = 3
            ' Nothing, an empty string or a spelling that differs from a case label in any way
            ' keeps model units with whole numbers.
            Case Else
                DXFUnitsDivision = 1.0
                DXFDecimalPlaces = 0
        End Select



        ' The view centre and height are taken from the negated bounds and scaled to the export
        ' unit, so the opening view frames the data.
        s = dxfheader(((xmax + xmin) / 2) * DXFUnitsDivision, ((ymax + ymin) / 2) * DXFUnitsDivision, (ymax - ymin) * DXFUnitsDivision)

        ' Layer names and colours must match the names the entities use below; an entity naming a
        ' layer that is not listed here is left to the reader to handle.
        s = s + Dxf_Layer("2DS_LINES", 1)
        s = s + Dxf_Layer("2DS_POINTS", 5)
        s = s + Dxf_Layer("2DS_NOTES", 7)
        ' The signal layer is declared only under the same condition that later writes signal
        ' circles.
        If Form1.CheckBox4.Checked And Not opts.SkipSignalExport Then s = s + Dxf_Layer("2DS_SIGNAL", 2)
        s = s + Dxf_Layer("2DS_ORIGIN", 3)
        s = s + Dxf_Layer("2DS_RAW_POINTS", 8)
        s = s + Dxf_Layer("2DS_RAW_LINES", 6)

        ' Closes the LAYER table and TABLES; blocks may only start after this.
        s += DxfEndHeader_And_LayersTable()

        ' Everything until the DxfEndSection call below is a block definition.
        s += Dxf_StartSection("BLOCKS")

        Dim osues, aa As Integer
        numbersU = -1
        ' Each note with non-empty text other than "OpPoint" gets its own text block named "*U" +
        ' (set index * 100 + note index + 1); for set 2, note 3 that is *U204. The per-set blocks
        ' below insert them by the same formula, so both loops must keep the same filter and
        ' numbering.
        If Form1.CheckBox8.Checked Then
            For k = 1 To Form1.myub(setsL)
                For nn = 0 To Form1.myub(setsL(k).notes)
                    If setsL(k).notes(nn).t <> "OpPoint" Then
                        ' Continue For moves to the next note; empty texts get no block and so no
                        ' insert later.
                        If setsL(k).notes(nn).t = "" Then Continue For
                        ' The position is scaled here because DxfBlockText only negates it.
                        h.X = setsL(k).notes(nn).px * DXFUnitsDivision
                        h.Y = setsL(k).notes(nn).py * DXFUnitsDivision
                        aa = k * 100 + nn + 1
                        s += DxfBlockText(setsL(k).notes(nn).t, h, 100 * DXFUnitsDivision, "2DS_NOTES", aa)
                    End If
                Next
            Next

        End If
        numbersU = -1
        ' One named block per set. Its contents depend on the check boxes, and a set may end up as
        ' an empty block when all of them are off.
        For k = 1 To setsL.GetUpperBound(0)
            numbersU = -1
            ' The block name is the set name with spaces turned into underscores, a hyphen, and
            ' the read time. EndBlockDxf and the ENTITIES insert build the same string, so two
            ' sets with equal name and time give one name twice.
            s = s & StartBlockDxf(setsL(k).name.Replace(" ", "_") + "-" & setsL(k).timeRead, 0, 0, "2DS_POINTS")

            ' The origin marker is a circle of radius 50 at the set's accumulated shift (mvx,
            ' mvy), labelled with the set's index at height 80, both scaled to the export unit.
            If Form1.CheckBox7.Checked Then
                s = s & DxfCreateCircle(setsL(k).mvx, setsL(k).mvy, 50, "2DS_ORIGIN")
                h.X = setsL(k).mvx
                h.Y = setsL(k).mvy
                ' The integer k is converted to text by the call, so the label reads "1", "2" and
                ' so on.
                s += DxfTextCenterMiddle(k, h, 80 * DXFUnitsDivision, "2DS_ORIGIN")
            End If

            ' Draw Traced Points
            If Not IsNothing(setsL(k).pc) Then
                ' Traced points are split into runs: a point whose endofline is set ends the
                ' current run and becomes the first point of the next one. A run of two or more
                ' points is written as a polyline, and a run of one point as a circle of radius
                ' 10.
                osues = setsL(k).pc.GetUpperBound(0)
                aa = 0
                ReDim pollines(setsL(k).pc.GetUpperBound(0))
                ' pointcount starts at -1, so when the very first point carries endofline, the
                ' first flush reduces pollines to an empty array and writes nothing.
                Dim pointcount = -1
                Do While aa <= osues
                    h = setsL(k).pc(aa).Clone
                    ' Clone copies the point, so pollines never shares an element with the set's
                    ' own array.
                    If Not h.endofline Then

                        pointcount += 1
                        pollines(pointcount) = h
                    Else
                        ' Trimming to pointcount makes the array hold exactly the finished run
                        ' before it is written.
                        ReDim Preserve pollines(pointcount)
                        ' Runs of several points are drawn as a polyline only when CheckBox2 is
                        ' ticked, while signal circles are written for every point whenever signal
                        ' export is on.
                        If pollines.GetUpperBound(0) > 0 Then

                            If Form1.CheckBox2.Checked Then s += DxfPolyline(pollines, "2DS_POINTS", colorIndexPoints)
                            For pli = 0 To pollines.GetUpperBound(0)
                                If Form1.CheckBox4.Checked And Not opts.SkipSignalExport Then
                                    ' The signal strength sets the circle radius at one fifth.
                                    ' Signal 10, which ReadPointsFromString uses for a missing or
                                    ' failed reading, gives radius 2 before unit scaling.
                                    s = s & DxfCreateCircle(pollines(pli).X, pollines(pli).Y, pollines(pli).Signal / 5, "2DS_SIGNAL")
                                End If
                            Next
                        ElseIf pollines.GetUpperBound(0) = 0 Then
                            ' A single-point run is drawn as a circle of radius 10, because a
                            ' one-vertex polyline would show nothing.
                            If Form1.CheckBox2.Checked Then
                                s = s & DxfCreateCircle(pollines(0).X, pollines(0).Y, 10, "2DS_POINTS", colorIndexPoints)
                            End If
                            If Form1.CheckBox4.Checked And Not opts.SkipSignalExport Then
                                s = s & DxfCreateCircle(pollines(0).X, pollines(0).Y, pollines(0).Signal / 5, "2DS_SIGNAL")
                            End If
                        End If
                        ' The buffer is reallocated at full length for the next run. The flagged
                        ' point starts it, so pointcount is set to 0 and not -1.
                        ReDim pollines(setsL(k).pc.GetUpperBound(0))
                        pointcount = 0
                        pollines(pointcount) = h
                    End If
                    aa += 1
                Loop
                ' The run still open when the points end is written the same way: several points
                ' as a polyline, one point as a circle.
                ReDim Preserve pollines(pointcount)
                If pointcount > 0 Then
                    If Form1.CheckBox2.Checked Then s += DxfPolyline(pollines, "2DS_POINTS", colorIndexPoints)
                    If Form1.CheckBox4.Checked And Not opts.SkipSignalExport Then
                        For pli As Integer = 0 To pollines.GetUpperBound(0)
                            s += DxfCreateCircle(pollines(pli).X, pollines(pli).Y, pollines(pli).Signal / 5, "2DS_SIGNAL")
                        Next pli
                    End If
                ElseIf pollines.GetUpperBound(0) = 0 Then
                    If Form1.CheckBox2.Checked Then s += DxfCreateCircle(pollines(0).X, pollines(0).Y, 10, "2DS_POINTS", colorIndexPoints)
                    If Form1.CheckBox4.Checked And Not opts.SkipSignalExport Then s += DxfCreateCircle(pollines(0).X, pollines(0).Y, pollines(0).Signal / 5, "2DS_SIGNAL")
                End If
            End If

            ' Draw raw 
            If Form1.CheckBox1.Checked Then
                ' Raw points follow the same run splitting as the traced points, but are always
                ' written, on 2DS_RAW_POINTS and without a colour override.
                If Not IsNothing(setsL(k).pr) Then
                    osues = setsL(k).pr.GetUpperBound(0)
                    aa = 0
                    Dim pointcount = -1
                    ReDim pollines(setsL(k).pr.GetUpperBound(0))
                    Do While aa <= osues
                        h = setsL(k).pr(aa).Clone
                        If Not h.endofline Then
                            pointcount += 1
                            pollines(pointcount) = h
                        Else
                            ReDim Preserve pollines(pointcount)
                            If pollines.GetUpperBound(0) > 0 Then
                                s += DxfPolyline(pollines, "2DS_RAW_POINTS")
                                If Form1.CheckBox4.Checked And Not opts.SkipSignalExport Then
                                    For pli = 0 To pollines.GetUpperBound(0)
                                        s += DxfCreateCircle(pollines(pli).X, pollines(pli).Y, pollines(pli).Signal / 5, "2DS_SIGNAL")
                                    Next
                                End If
                            ElseIf pollines.GetUpperBound(0) = 0 Then
                                s += DxfCreateCircle(pollines(0).X, pollines(0).Y, 10, "2DS_RAW_POINTS")
                                If Form1.CheckBox4.Checked And Not opts.SkipSignalExport Then
                                    s += DxfCreateCircle(pollines(0).X, pollines(0).Y, pollines(0).Signal / 5, "2DS_SIGNAL")
                                End If
                            End If
                            ReDim pollines(setsL(k).pr.GetUpperBound(0))
                            pointcount = 0
                            pollines(pointcount) = h
                        End If
                        aa += 1
                    Loop
                    ReDim Preserve pollines(pointcount)
                    If pointcount > 0 Then
                        s += DxfPolyline(pollines, "2DS_RAW_POINTS")
                        If Form1.CheckBox4.Checked And Not opts.SkipSignalExport Then
                            For pli = 0 To pollines.GetUpperBound(0)
                                s += DxfCreateCircle(pollines(pli).X, pollines(pli).Y, pollines(pli).Signal / 5, "2DS_SIGNAL")
                            Next pli
                        End If
                    ElseIf pollines.GetUpperBound(0) = 0 Then
                        s += DxfCreateCircle(pollines(0).X, pollines(0).Y, 10, "2DS_RAW_POINTS")
                        If Form1.CheckBox4.Checked And Not opts.SkipSignalExport Then
                            s += DxfCreateCircle(pollines(0).X, pollines(0).Y, pollines(0).Signal / 5, "2DS_SIGNAL")
                        End If
                    End If
                End If
                ' Raw lines use a different split: element 0 always opens the first run whatever
                ' its endofline flag, and each flagged later point closes the run before it and
                ' opens a new one. The array must therefore hold at least one element when it is
                ' not Nothing.
                If Form1.CheckBox5.Checked Then
                    If Not IsNothing(setsL(k).trpr) Then
                        osues = setsL(k).trpr.GetUpperBound(0)
                        aa = 0
                        Dim pointcount = 0
                        ReDim pollines(osues)
                        ' The first point is taken directly, so pointcount = 0 here means a run of
                        ' one point.
                        pollines(0) = setsL(k).trpr(0).Clone
                        For aa = 1 To osues
                            h = setsL(k).trpr(aa).Clone
                            If Not h.endofline Then
                                pointcount += 1
                                pollines(pointcount) = h
                            Else
                                ' A run that is still a single point when the next flag arrives is
                                ' written as a circle of radius 10.
                                If pointcount = 0 Then
                                    s += DxfCreateCircle(pollines(0).X, pollines(0).Y, 10, "2DS_RAW_LINES")
                                ElseIf pointcount > 0 Then
                                    ReDim Preserve pollines(pointcount)
                                    s += DxfPolyline(pollines, "2DS_RAW_LINES")
                                End If
                                ' The flagged point becomes element 0 of the next run.
                                pointcount = 0
                                ReDim pollines(osues)
                                pollines(0) = h
                            End If
                        Next
                        ' The final run is flushed in the same way; with a single-element array
                        ' this writes just one circle.
                        If pointcount = 0 Then
                            s += DxfCreateCircle(pollines(0).X, pollines(0).Y, 10, "2DS_RAW_LINES")
                        ElseIf pointcount > 0 Then
                            ReDim Preserve pollines(pointcount)
                            s += DxfPolyline(pollines, "2DS_RAW_LINES")
                        End If
                    End If
                End If
            End If
            ' Traced lines use the same split as raw lines but go to 2DS_LINES in the traced
            ' colour. They depend only on CheckBox5, not on CheckBox1.
            If Form1.CheckBox5.Checked Then
                If Not IsNothing(setsL(k).trpc) Then
                    osues = setsL(k).trpc.GetUpperBound(0)
                    aa = 0
                    Dim pointcount = 0
                    ReDim pollines(osues)
                    pollines(0) = setsL(k).trpc(0).Clone
                    For aa = 1 To osues
                        h = setsL(k).trpc(aa).Clone
                        If Not h.endofline Then
                            pointcount += 1
                            pollines(pointcount) = h
                        Else
                            If pointcount = 0 Then
                                s += DxfCreateCircle(pollines(0).X, pollines(0).Y, 10, "2DS_LINES", colorIndexTraced)
                            ElseIf pointcount > 0 Then
                                ReDim Preserve pollines(pointcount)
                                s += DxfPolyline(pollines, "2DS_LINES", colorIndexTraced)
                            End If
                            pointcount = 0
                            ReDim pollines(osues)
                            pollines(0) = h
                        End If
                    Next
                    If pointcount = 0 Then
                        s += DxfCreateCircle(pollines(0).X, pollines(0).Y, 10, "2DS_LINES", colorIndexTraced)
                    ElseIf pointcount > 0 Then
                        ReDim Preserve pollines(pointcount)
                        s += DxfPolyline(pollines, "2DS_LINES", colorIndexTraced)
                    End If
                End If
            End If
            If Form1.CheckBox8.Checked Then
                For jo = 0 To Form1.myub(setsL(k).notes)
                    ' Operation points, flagged by oppoint or by the text "OpPoint", get a circle
                    ' of radius 20. Text starting with "STICKER" colours it 3; any other text
                    ' passes 256, which DxfCreateCircle leaves out, so the circle follows the layer
                    ' colour. A text block is inserted only for texts that were given one above.
                    If setsL(k).notes(jo).oppoint Or setsL(k).notes(jo).t = "OpPoint" Then
                        Dim colind As Integer
                        If setsL(k).notes(jo).t.ToString.StartsWith("STICKER") Then
                            colind = 3
                        Else
                            colind = 256
                        End If
                        s += DxfCreateCircle(setsL(k).notes(jo).px, setsL(k).notes(jo).py, 20, "2DS_NOTES", colind)
                        numbersU = k * 100 + jo + 1
                        If setsL(k).notes(jo).t <> "OpPoint" And setsL(k).notes(jo).t <> "" Then
                            ' The note's text block already holds absolute, negated coordinates,
                            ' so it is inserted at 0,0 on layer 0.
                            s = s & DxfInsertBlock("*U" & Replace((k * 100 + jo + 1), " ", ""), 0, 0, "0")
                        End If
                    ElseIf setsL(k).notes(jo).t <> "" Then
                        ' Any other note with text is only the insert of its text block, with no
                        ' circle.
                        numbersU = k * 100 + jo + 1
                        s = s & DxfInsertBlock("*U" & Replace((k * 100 + jo + 1), " ", ""), 0, 0, "0")
                    End If
                Next
            End If
            ' The end marker repeats the block name as a comment so that the block can be found in
            ' the text.
            s = s & EndBlockDxf("2DS_POINTS", setsL(k).name.Replace(" ", "_") + "-" & setsL(k).timeRead)
        Next

        ' Closes BLOCKS; the notes' text blocks and all set blocks are now defined.
        s += DxfEndSection()

        ' start Entities
        s = s + Dxf_StartSection("ENTITIES")

        ' The ENTITIES section holds only inserts, one per set at 0,0, so all drawing data sits
        ' inside the blocks and each set can be moved or recoloured as one unit in a CAD program.
        For k = 1 To setsL.GetUpperBound(0)
            ' This must be the same name string as in StartBlockDxf above; the colour decides what
            ' the set's ByBlock entities show.
            Dim bl As String = DxfInsertBlock(setsL(k).name.Replace(" ", "_") + "-" & setsL(k).timeRead, 0, 0, "0", colorIndexBToutput)
            s = s + bl
        Next
        s += DxfEndSection()
        s += DxfEOF()
        ' End Entities

        Return s
    End Function

    ''' <summary>
    ''' Every number written to the screen passes through here (DXF coordinates use DxfCstr).
    ''' It is rounded to Form1.DecimalPlaces with midpoints going to even, and formatted with the
    ''' invariant culture so the decimal separator is always a dot whatever the Windows locale.
    ''' 1234.5678 at 2 places gives "1234.57", and 2.5 at 0 places gives "2".
    ''' </summary>
    Public Function MyCstr(value1 As Double) As String
        Return Math.Round(value1, Form1.DecimalPlaces).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' DXF coordinates and sizes: as MyCstr, but rounded to the DXFDecimalPlaces that GenerateDXF
    ''' chose for the export unit, so 1234 mm exported in m keeps 1.234.
    ''' </summary>
    Public Function DxfCstr(value1 As Double) As String
        Return Math.Round(value1, DXFDecimalPlaces).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Empties the given undo folder and then removes the folder itself. A missing folder is
    ''' created first, so the method ends in the same way whether or not it existed. The user sees
    ''' one message box: success, or the first error that escapes the per-file handler.
    ''' </summary>
    Public Sub DeleteUndoFiles(undoFolder1 As String)
        Try
            ' Ensure the folder exists
            If Not Directory.Exists(undoFolder1) Then
                ' Creating the folder first lets the listing and the later delete run without a
                ' missing-folder branch.
                Directory.CreateDirectory(undoFolder1)
                Console.WriteLine("Undo folder created: " & undoFolder1)
            End If

            ' Get all files in the folder
            Dim files As String() = Directory.GetFiles(undoFolder1)

            ' Delete each file
            For Each undoFile As String In files
                Try
                    ' A file that cannot be deleted is logged and skipped, so one locked file does
                    ' not stop the others.
                    File.Delete(undoFile)
                    Console.WriteLine("Deleted: " & undoFile)
                Catch ex As Exception
                    ' A file that failed to delete stays, so the folder is kept below and the
                    ' success message is still shown.
                    Console.WriteLine("Error deleting: " & undoFile & " - " & ex.Message)
                End Try
            Next

            ' Optionally delete the folder itself
            If Directory.GetFiles(undoFolder1).Length = 0 Then
                ' Only files are counted. Directory.Delete without recursion throws when
                ' subfolders remain; that error reaches the outer handler, which shows the error
                ' box instead of the success box.
                Directory.Delete(undoFolder1)
                Console.WriteLine("Undo folder deleted.")
            End If

            ' Reached even when some files could not be deleted, since those errors were caught
            ' per file.
            MessageBox.Show("All undo files deleted successfully!", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' Errors from creating, listing or removing the folder end up here.
            MessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module
