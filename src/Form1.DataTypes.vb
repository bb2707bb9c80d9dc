Option Explicit On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Types"

    ''' <summary>
    ''' Single reading with the scanner-->no roll used
    ''' </summary>
    <Serializable()>
    Structure ScannerReading
        ''' <summary>
        ''' position on the scanning path
        ''' </summary>
        Public Pos As Long
        ''' <summary>
        ''' angle at which is taken this reading
        ''' </summary>
        Public Angle As Single
        ''' <summary>
        ''' in mm with starting offset of the distance sensor
        ''' </summary>
        Public mm As Single
        ''' <summary>
        ''' Orientation of the sensor
        ''' </summary>
        Public roll As Single
        ''' <summary>
        ''' original text readed from the scanner
        ''' </summary>
        Public readed As String
        ''' <summary>
        ''' distance in scanner pointer insted of real space mm
        ''' </summary>
        Public Dread As Single
        ''' <summary>
        ''' Signal strenght of the sensor (30-45 probably means a window or something no solid)
        ''' </summary>
        Public signal As Integer
        ''' <summary>
        ''' Is the point not meaning detected object?
        ''' </summary>
        Public iswindow As Boolean
        ''' <summary>
        ''' All fields are value types except one string. Strings are immutable, so the copy and the
        ''' original cannot affect each other through readed.
        ''' </summary>
        Public Function Clone() As ScannerReading
            Clone.Pos = Pos
            Clone.Angle = Angle
            Clone.mm = mm
            Clone.roll = roll
            Clone.readed = readed
            Clone.Dread = Dread
            Clone.signal = signal
            Clone.iswindow = iswindow
        End Function

    End Structure

    ''' <summary>
    ''' Line and its properties
    ''' </summary>
    <Serializable()>
    Structure MyLine
        ''' <summary>
        ''' Line point 1 and 2
        ''' </summary>
        Public x1, y1, x2, y2 As Single
        ''' <summary>
        ''' Parameters of the equation of the line
        ''' </summary>
        Public a, b, c1 As Single
        ''' <summary>
        ''' Parameters of the line created in orthogonal transformation
        ''' </summary>
        Public a1, b1 As Single
        ''' <summary>
        ''' Deviation1
        ''' </summary>
        Public maxDeviation As Single
        Public maxdevPoint As MyPoint
        ''' <summary>
        ''' First signal index composing this line
        ''' </summary>
        Public first As Integer
        ''' <summary>
        ''' Last signal index composing this line
        ''' </summary>
        Public last As Integer
        ''' <summary>
        ''' Point index where the maximal deviation is
        ''' </summary>
        Public PindexMaxDev As Integer
        Public inset As Integer

        ''' <summary>
        ''' Built from a fresh MyLine, so a field added to the structure must also be copied here or
        ''' the copy gets its default value.
        ''' </summary>
        Public Function Clone() As MyLine
            Dim c As New MyLine
            c.x1 = x1
            c.y1 = y1
            c.x2 = x2
            c.y2 = y2

            c.a = a
            c.b = b
            c.c1 = c1

            c.a1 = a1
            c.b1 = b1

            c.maxDeviation = maxDeviation
            c.maxdevPoint = maxdevPoint
            c.first = first
            c.last = last
            c.PindexMaxDev = PindexMaxDev
            c.inset = inset
            c.FIntersWithNext = FIntersWithNext

            Return c
        End Function

        ''' <summary>
        ''' Bolean, if this line is intersecting the next line (determine the outer corner or inner)
        ''' </summary>
        Public FIntersWithNext As Boolean
    End Structure

    ''' <summary>
    ''' Stores information about the point coordinates, signal,pos on the scan path etc.
    ''' </summary>
    <Serializable()>
    Structure MyPoint

        ''' <summary>
        ''' Point coordinates
        ''' </summary>
        Public X, Y As Single


        ''' <summary>
        ''' signal readed from the scanner
        ''' </summary>
        Public Signal As Integer
        ''' <summary>
        ''' is the point composing the contour?
        ''' </summary>
        Public endofline As Boolean
        ''' <summary>
        ''' position on the scanning path
        ''' </summary>
        Public pos As Long
        ''' <summary>
        ''' distance from zero in scanning grid, indexes belongs here if starting from the 0 region, if different region, starts in its 1 for that region
        '''  
        ''' THIS IS NAME FROM TIMES WHEN THE SUPPORT OF NON PARALEL LINES AROUND WAS NOT HERE.
        ''' 
        ''' </summary>
        Public dist As Single
        Public selected As Boolean
        ''' <summary>
        ''' Will denote which side is the line inset
        ''' </summary>
        Public inset As Byte
        Public indPoint As Integer
        ''' <summary>
        ''' Number of the line set to which the point belong.
        ''' </summary>
        Public inPairedLineSet As Integer
        ''' <summary>
        ''' Every field is a value type, so this gives the same result as plain assignment. A new
        ''' field must be listed here or it comes back as zero or False.
        ''' </summary>
        Public Function Clone() As MyPoint
            Clone.X = X
            Clone.Y = Y
            Clone.Signal = Signal
            Clone.endofline = endofline
            Clone.pos = pos
            Clone.dist = dist
            Clone.inset = inset
            Clone.indPoint = indPoint
            Clone.selected = selected
            Clone.inPairedLineSet = inPairedLineSet
        End Function
    End Structure

    ''' <summary>
    ''' Stucture storing notes on the scan
    ''' </summary>
    <Serializable()>
    Structure STNotes
        ''' <summary>
        ''' position on the scanning path
        ''' </summary>
        Public Pos As Long
        ''' <summary>
        ''' angle at which the note was taken
        ''' </summary>
        Public angle As Single
        ''' <summary>
        ''' readed distance
        ''' </summary>
        Public Distance As Single
        ''' <summary>
        ''' coordinates of the note based on angle and distance
        ''' </summary>
        Public x, y As Single
        ''' <summary>
        ''' Note text
        ''' </summary>
        Public t As String
        ''' <summary>
        ''' Note position coordinates
        ''' </summary>
        Public px, py As Single
        ''' <summary>
        ''' is the point coinciding with a scan point?
        ''' </summary>
        Public oppoint As Boolean
        ''' <summary>
        ''' The implicit return value starts as a default note, so a field added to the structure
        ''' must be listed here or the copy gets zero, False or Nothing.
        ''' </summary>
        Public Function Clone() As STNotes
            Clone.angle = angle
            Clone.Distance = Distance
            Clone.x = x
            Clone.y = y
            Clone.Pos = Pos
            Clone.t = t
            Clone.px = px
            Clone.py = py
            Clone.oppoint = oppoint
        End Function
    End Structure

    ''' <summary>
    ''' Saved with the project through the sets and the manual angular dimensions, so the field
    ''' names here are part of the file format.
    ''' </summary>
    <Serializable()>
    Structure StAngleDimension
        ''' <summary>
        ''' Coordinates of the line intersection
        ''' </summary>
        Public xc, yc As Single
        ''' <summary>
        ''' Lines indexes which are intersecting
        ''' </summary>
        Public line1, line2 As Integer
        ''' <summary>
        ''' Value of the angle
        ''' </summary>
        Public text As String
        ''' <summary>
        ''' Coordinates of the text (MYPOINT designed for the points since it contains signal etc.)
        ''' </summary>
        Public textxy As MyPoint
        Public textangle As Single
        ''' <summary>
        ''' Textxy goes through MyPoint.Clone and the other fields are plain values. Fields not
        ''' listed here come back at their defaults.
        ''' </summary>
        Public Function Clone() As StAngleDimension
            Clone.xc = xc
            Clone.yc = yc
            Clone.line1 = line1
            Clone.line2 = line2
            Clone.text = text
            Clone.textxy = textxy.Clone
            Clone.textangle = textangle
        End Function
    End Structure

    ''' <summary>
    ''' Stucture for storing all needed for the real dimensions.
    ''' Their positions are drawn independing on the zoom nad position of the drawing.
    ''' They should be editable, shiftable, delatable etc.
    ''' </summary>
    <Serializable()>
    Structure StDimension
        ''' <summary>
        ''' point 1 and 2 on the dimension line
        ''' </summary>
        Public p1, p2 As MyPoint
        ''' <summary>
        ''' Points on witch one of the contour lines where this dimension is pointing
        ''' </summary>
        Public l1, l2 As MyPoint
        ''' <summary>
        ''' Text of the dimension
        ''' </summary>
        Public text As String
        ''' <summary>
        ''' Points of the arrow marks
        ''' </summary>
        Public arrow() As MyPoint
        Public textangle As Single
        ''' <summary>
        ''' Distance between the point pairs p1-p2 and l1-l2
        ''' </summary>
        Public distance As Single
        ''' <summary>
        ''' Arrow must be assigned before calling this, because its upper bound is read without a
        ''' Nothing check.
        ''' </summary>
        Public Function Clone() As StDimension

            Clone.p1 = p1.Clone
            Clone.p2 = p2.Clone
            Clone.l1 = l1.Clone
            Clone.l2 = l2.Clone
            Clone.text = text
            ReDim Clone.arrow(arrow.GetUpperBound(0))
            For i = 0 To arrow.GetUpperBound(0)
                Clone.arrow(i) = arrow(i).Clone
            Next
            Clone.textangle = textangle
            Clone.distance = distance
        End Function
    End Structure

    ''' <summary>
    ''' Stucture for storing cretain version(export) of the paired lines around the contours (not very important, added just to check it)
    ''' </summary>
    <Serializable()>
    Structure SetsOfData
        ''' <summary>
        ''' orig points made 
        ''' </summary>
        Public R() As ScannerReading
        ''' <summary>
        ''' paired points around contours
        ''' </summary>
        Public pr() As MyPoint
        ''' <summary>
        ''' paired points around contours
        ''' </summary>
        Public pc() As MyPoint
        ''' <summary>
        ''' paired points around contours transformed 
        ''' </summary>
        Public trpr() As MyPoint
        ''' <summary>
        ''' paired points around contours transformed 
        ''' </summary>
        Public trpc() As MyPoint
        ''' <summary>
        ''' contour lines RADIAL
        ''' </summary>
        Public LinesC() As MyLine
        ''' <summary>
        ''' contour lines RADIAL
        ''' </summary>
        Public LinesR() As MyLine
        ''' <summary>
        ''' Dimensions in the line R direction
        ''' </summary>
        Public DimR() As StDimension
        ''' <summary>
        ''' Dimensions in the line C direction
        ''' </summary>
        Public DimC() As StDimension
        Public angR() As StAngleDimension
        Public angC() As StAngleDimension
        ''' <summary>
        ''' Coordinates of the notes
        ''' </summary>
        Public notes() As STNotes
        Public pointsForStatsA() As MyPoint
        Public pointsForStatsB() As MyPoint

        Public colorPoints As Integer
        Public colorLines As Integer
        Public mvx, mvy, th As Single
        Public name As String
        Public merged As Boolean
        Public noPointsPassed As Boolean
        Public timeRead As String
        Public visible As Boolean
        ''' <summary>
        ''' clones the set of lines
        ''' </summary>
        Public Function Clone() As SetsOfData
            ' Starts from a default set, so any array that is Nothing in the source stays Nothing
            ' in the copy, and any field not assigned below is left at zero, False or Nothing.
            Clone = New SetsOfData
            If Not IsNothing(R) Then
                ' An empty source array has upper bound -1, so ReDim gives an empty copy and the
                ' loop does not run. With 5 readings the bound is 4 and the copy gets 5 slots.
                ReDim Clone.R(R.GetUpperBound(0))
                For I = 0 To R.GetUpperBound(0)
                    Clone.R(I) = R(I).Clone
                Next
            End If
            If Not IsNothing(pr) Then
                ReDim Clone.pr(pr.GetUpperBound(0))
                For I = 0 To pr.GetUpperBound(0)
                    Clone.pr(I) = pr(I).Clone
                Next
            End If
            If Not IsNothing(pc) Then
                ReDim Clone.pc(pc.GetUpperBound(0))
                For I = 0 To pc.GetUpperBound(0)
                    Clone.pc(I) = pc(I).Clone
                Next
            End If
            If Not IsNothing(pr) Then
                ReDim Clone.pr(pr.GetUpperBound(0))
                For I = 0 To pr.GetUpperBound(0)
                    Clone.pr(I) = pr(I).Clone
                Next
            End If
            If Not IsNothing(trpr) Then
                ReDim Clone.trpr(trpr.GetUpperBound(0))
                For I = 0 To trpr.GetUpperBound(0)
                    Clone.trpr(I) = trpr(I).Clone
                Next
            End If
            If Not IsNothing(trpc) Then
                ReDim Clone.trpc(trpc.GetUpperBound(0))
                For I = 0 To trpc.GetUpperBound(0)
                    Clone.trpc(I) = trpc(I).Clone
                Next
            End If
            If Not IsNothing(LinesR) Then
                ReDim Clone.LinesR(LinesR.GetUpperBound(0))
                For I = 0 To LinesR.GetUpperBound(0)
                    Clone.LinesR(I) = LinesR(I).Clone
                Next
            End If

            If Not IsNothing(LinesC) Then
                ReDim Clone.LinesC(LinesC.GetUpperBound(0))
                For I = 0 To LinesC.GetUpperBound(0)
                    Clone.LinesC(I) = LinesC(I).Clone
                Next
            End If

            If Not IsNothing(DimR) Then
                ReDim Clone.DimR(DimR.GetUpperBound(0))
                For I = 0 To DimR.GetUpperBound(0)
                    Clone.DimR(I) = DimR(I).Clone
                Next
            End If

            If Not IsNothing(DimC) Then
                ReDim Clone.DimC(DimC.GetUpperBound(0))
                For I = 0 To DimC.GetUpperBound(0)
                    Clone.DimC(I) = DimC(I).Clone
                Next
            End If

            If Not IsNothing(angR) Then
                ReDim Clone.angR(angR.GetUpperBound(0))
                For I = 0 To angR.GetUpperBound(0)
                    Clone.angR(I) = angR(I).Clone
                Next
            End If


            If Not IsNothing(angC) Then
                ReDim Clone.angC(angC.GetUpperBound(0))
                For I = 0 To angC.GetUpperBound(0)
                    Clone.angC(I) = angC(I).Clone
                Next
            End If

            If Not IsNothing(notes) Then
                ReDim Clone.notes(notes.GetUpperBound(0))
                For I = 0 To notes.GetUpperBound(0)
                    Clone.notes(I) = notes(I).Clone
                Next
            End If
            If Not IsNothing(pointsForStatsA) Then Clone.pointsForStatsA = pointsForStatsA.Clone
            If Not IsNothing(pointsForStatsB) Then Clone.pointsForStatsB = pointsForStatsB.Clone
            ' Scalars are copied by value and strings by reference to immutable text, so later
            ' changes to the clone do not reach the original.
            Clone.colorPoints = colorPoints
            Clone.colorLines = colorLines
            Clone.mvx = mvx
            Clone.th = th
            Clone.mvy = mvy
            Clone.name = name
            Clone.merged = merged
            Clone.timeRead = timeRead
            Clone.noPointsPassed = noPointsPassed
            Clone.visible = visible

        End Function

    End Structure

    ''' <summary>
    ''' This structure allows to store all usable data on the project and push them back easily.
    ''' </summary>
    <Serializable()>
    Class SavedProject
        ''' <summary>
        ''' BinaryFormatter writes these fields by name, here and in every nested structure.
        ''' Renaming or removing one stops older project files from loading. Every nested type,
        ''' AppSettings included, must be serializable or saving throws.
        ''' </summary>
        Public Sets() As SetsOfData
        Public Settings As AppSettings
        Public ManualDimensions() As StDimension
        Public ManualAngularDimensions() As StAngleDimension
        Public AX As Integer
        Public AY As Integer
        Public ZoomFactor As Single
    End Class

#End Region

End Class
