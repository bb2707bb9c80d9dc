Imports System.Text
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts every scan text file in a chosen folder into a JPEG beside it. It runs only while
    ''' no scan is loaded, because it reuses Sets for each file and clears it at the end.
    ''' </summary>
    Private Sub GenerateThmubnailImagesInAFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GenerateThmubnailImagesInAFolderToolStripMenuItem.Click
        Dim strarr() As String
        Dim toPass(0) As String
        Dim conv As Integer = 0 'This var is used just to show the messagebox of "Converted XXX files"

        Dim HexPoint(0), RealPoint(0) As MyPoint    'Creates two point variables to get Raw and corrected

        'Convert all ralleRio text file to thumbnail images

        If IsNothing(Sets) Then
            OpenFileDialog1.Title = My.Resources.ChooseAnyFileOfAnyTypeInTheFolderYouWantToCreateThumbnails
            OpenFileDialog1.FileName = My.Resources.ChooseAnyFileOfAnyType
            If Not System.IO.Directory.Exists(My.Settings.LastUsedPath) Then
                OpenFileDialog1.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
            Else
                OpenFileDialog1.InitialDirectory = My.Settings.LastUsedPath
            End If

            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

                Dim folder1 As String
                folder1 = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName)
                My.Settings.LastUsedPath = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName)

                If (My.Computer.FileSystem.DirectoryExists(folder1)) Then
                    Dim files1() As String = System.IO.Directory.GetFiles(folder1, "*.txt")
                    If files1.Length > 0 Then
                        CancelPressed = False
                        Progress.Label1.Text = My.Resources.Found & files1.Length & " txt files"
                        Progress.Label2.Text = My.Resources.GeneratingImages
                        ' The maximum is the last file index, so Value = b stays in range and
                        ' reaches the maximum on the last file.
                        Progress.ProgressBar1.Maximum = files1.GetUpperBound(0)
                        Progress.ProgressBar1.Value = 0
                        Progress.Show()

                        ' One 1000 x 1000 bitmap and one font serve every file. The bitmap is
                        ' drawn and saved once per converted file.
                        Dim bmp As New Bitmap(1000, 1000)
                        Dim drawFont As New Font("Microsoft Sans Serif", 15)
                        For b = 0 To files1.GetUpperBound(0)
                            Try
                                Dim fs As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(files1(b), System.Text.Encoding.Default)
                                toPass = System.IO.File.ReadAllLines(files1(b))
                                fs.Close()
                            Catch ex As Exception
                                ReDim toPass(0)
                            End Try

                            ' Only files with more than one line whose first line contains "2d
                            ' Scanner file" are converted and counted in conv.
                            If toPass.GetUpperBound(0) > 0 AndAlso toPass(0).Contains("2d Scanner file") Then
                                Progress.Label4.Text = My.Resources.Converting & files1(b)
                                ReDim Sets(0) 'This reset the ARRAY from the second file or the second time we are opening a file
                                Sets = ReadSets(toPass, False)
                                ' False is handed on to defineBoundaries, so the display zoom is
                                ' not reset while thumbnails are built.
                                BuildData(False)
                                DrawPictureToImg(bmp)
                                conv = conv + 1
                                Dim filesave As String = ""
                                strarr = Split(toPass(0), "--")
                                ' Only the text after the last dot is replaced, so dots in folder
                                ' or file names survive. For example "C:\scans\room.v2.txt"
                                ' becomes "C:\scans\room.v2.jpg".
                                strarr = Split(files1(b), ".")
                                For i = 0 To strarr.GetUpperBound(0) - 1
                                    filesave = filesave & strarr(i) & "."
                                Next
                                bmp.Save(filesave & "jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                            End If
                            Progress.ProgressBar1.Value = b

                        Next
                        Progress.Close()
                        bmp.Dispose()
                        drawFont.Dispose()
                        MsgBox("Converted " & conv)
                    End If
                Else
                    MsgBox(My.Resources.SomethingWentWrongDirectoryDoesNotExistChooseAgain)
                End If
            End If
            ' Leaves no scan loaded, which the check at the top needs before this can run again.
            Sets = Nothing '21Sep21
            ResetChecklistboxShowHide()
        Else
            MsgBox(My.Resources.RestartrallerioAppAndRunThisFunctionBeforeLoadingAFile)
        End If
    End Sub

    ''' <summary>
    ''' Settings are written to settingsPath with BinaryFormatter. FileMode.Create replaces any
    ''' earlier file. A failure only shows a message, so the form still closes and My.Settings, with
    ''' the recent files and last path, is still saved.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Write form settings to disk
        Try
            Using fs As New IO.FileStream(settingsPath, IO.FileMode.Create)
                Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                formatter.Serialize(fs, GetFormSettings())
            End Using
        Catch ex As Exception
            MessageBox.Show("Error saving settings: " & ex.Message)
        End Try
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Loads a scan text file and rebuilds the display. When the file is missing, unreadable or not
    ''' a scanner file, its path is removed from the recent files list.
    ''' </summary>
    Private Sub openTXTfile(path1 As String)
        Dim toPass(0) As String
        If System.IO.File.Exists(path1) Then
            ' A read failure is ignored. toPass then keeps its single Nothing element, and an
            ' empty file gives a zero-length array, so both end in the "File not found" branch
            ' below.
            Try
                Dim fs As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(path1, System.Text.Encoding.Unicode)
                toPass = System.IO.File.ReadAllLines(path1)
                fs.Close()
            Catch ex As Exception
            End Try
            If Not IsNothing(toPass) AndAlso toPass.Length > 0 AndAlso Not IsNothing(toPass(0)) Then
                If toPass(0).Contains("2d Scanner file") Then
                    ResetActionStage()
                    AddRecentFile(path1)
                    SavedFileName = "" 'Reset the save file name so that Save action will start the save file dialog. We set the name in the save file dialog
                    Me.Text = "rallerio Editor-" & path1
                    Sets = ReadSets(toPass)
                    ' Manual dimensions belong to the previous scan and are cleared before the new
                    ' sets are built and drawn.
                    ManualAngularDimensions = Nothing
                    ManualDimensions = Nothing
                    ' BuildData turns the readings into the pc and pr point arrays. It runs after
                    ' ReadSets and before DrawPicture.
                    BuildData()
                    DrawPicture()
                Else
                    MsgBox(My.Resources.ThisFileHasOnlyOnePointInvalidScanWasDone)
                    My.Settings.RecentFiles.Remove(path1)
                    LoadRecentFiles()
                End If
            Else
                'File could not be read
                Windows.Forms.MessageBox.Show("File not found: " & path1, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                My.Settings.RecentFiles.Remove(path1)
                My.Settings.Save()
                LoadRecentFiles()
            End If
        Else
            'File Name does not exist
            Windows.Forms.MessageBox.Show("File not found: " & path1, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            My.Settings.RecentFiles.Remove(path1)
            My.Settings.Save()
            LoadRecentFiles()
        End If
    End Sub

    ''' <summary>
    ''' The menu item text is the full path. The last used path and pathLast are updated before the
    ''' file is checked. Only ".txt" and ".dat" extensions open anything.
    ''' </summary>
    Private Sub OpenRecentFile(sender As Object, e As EventArgs)
        Dim Filew As String = CType(sender, ToolStripMenuItem).Text
        Dim ext As String = IO.Path.GetExtension(Filew)
        My.Settings.LastUsedPath = IO.Path.GetDirectoryName(Filew)
        pathLast = Filew

        Select Case ext
            Case ".txt"
                openTXTfile(Filew)
            Case ".dat"
                openDATFile(Filew)
        End Select
    End Sub

    ''' <summary>
    ''' Fits a straight line through pOriginal(sp) to pOriginal(ep). The result holds end points in
    ''' x1, y1, x2, y2 and the general form a1*x + b1*y + c1 = 0. It also holds y = a*x + b when b1
    ''' &lt;&gt; 0; for a vertical line a and b stay at their defaults. When ep = sp only first and
    ''' last are set.
    ''' </summary>
    Public Function GetLeastSquareLine(pOriginal() As MyPoint, sp As Integer, ep As Integer) As MyLine
        Dim result As MyLine

        ' ln is one less than the number of points, so p and interp hold ln + 1 points.
        Dim ln As Integer = (ep - sp), alm As Integer = pOriginal.GetUpperBound(0)
        Dim p(ln), interp(ln) As MyPoint 'Interpolation arrays used to pass trough the cycle of least square method
        Dim pd() As MyPoint 'p displaced. Points of the line we need to extract
        Dim start As Double, angle As Double, lastX As Double, lastY As Double, sumX As Double, sumY As Double, sumXY As Double, sumXquadro As Double
        Dim m As Double, c As Double, x As Double, y As Double, x_fin As Double, y_fin As Double
        Dim ret As MyLine
        Dim i As Integer, ie As Integer, k As Integer

        ' A negative sp wraps around the end of the scan. With 360 points (alm = 359), sp = -3 and
        ' ep = 4 give pOriginal(357..359) then pOriginal(0..4), eight points in all.
        If sp < 0 Then
            ReDim pd(ln)
            'We are using a trick to start a first point that is negative. I used to skip it, but since I add a i.First.Y = i.Last.Y  I dont anymore and
            'write the line
            k = 0
            For j = sp To -1
                pd(k) = pOriginal(alm + j + 1)
                k = k + 1
            Next
            For j = 0 To ep
                pd(k) = pOriginal(j)
                k = k + 1
            Next
            ' After the wrap, sp and ep index pd, so the returned first and last are 0 and ln, not
            ' positions in pOriginal.
            sp = 0
            ep = ln
        Else
            pd = pOriginal 'pd is the array from first to last point. We are using it here to get angles for least square line
        End If

        sumY = 0 : sumX = 0 : sumXY = 0 : sumXquadro = 0
        lastY = 0 : lastX = 0 : sumXquadro = 0 : sumXquadro = 0
        m = 0 : c = 0

        ret.first = sp : ret.last = ep

        ' With two points the line passes through both exactly and no fit is needed.
        If (ln = 1) Then
            ret.x1 = pd(sp).X : ret.x2 = pd(ep).X : ret.y1 = pd(sp).Y : ret.y2 = pd(ep).Y
            ret.a1 = ret.y1 - ret.y2 : ret.b1 = ret.x2 - ret.x1 : ret.c1 = ret.x1 * ret.y2 - ret.x2 * ret.y1
            If ret.b1 <> 0 Then
                ret.a = -ret.a1 / ret.b1
                ret.b = -ret.c1 / ret.b1
            End If
            result = ret
        Else
            If (ln > 1) Then
                'The preferred option would be to fit a parabolic curve, but this alternative is faster and easier to impement
                '---------------------------------------------------------------------------
                'Least square method image, in order to follow mathematicaly:
                'https://www.mathsisfun.com/data/least-squares-regression.html
                'https://www.youtube.com/watch?v=1v63TYh80mg
                ie = -1
                For i = sp To ep
                    ie = ie + 1
                    p(ie) = pd(i)
                Next

                ' Rotating all points by -angle lays the chord from first to last point along X.
                ' This keeps the fitted slope finite even for a vertical wall.
                angle = Math.Atan2(p(ln).Y - p(0).Y, p(ln).X - p(0).X) 'Angle between last and first point (in radiants!)

                For i = 0 To ln
                    x = p(i).X
                    y = p(i).Y
                    interp(i).X = x * Math.Cos(-angle) - y * Math.Sin(-angle)
                    interp(i).Y = x * Math.Sin(-angle) + y * Math.Cos(-angle)
                Next


                lastX = 0 : lastY = 0 : sumXY = 0 : sumXquadro = 0
                For i = 0 To ln
                    lastX = lastX + interp(i).X
                    lastY = lastY + interp(i).Y
                    sumXY = sumXY + (interp(i).X * interp(i).Y)
                    sumXquadro = sumXquadro + interp(i).X ^ 2
                Next

                Dim n As Integer = ln + 1

                ' The denominator is zero only when all rotated X values are equal. Double
                ' division then yields Infinity or NaN, not an exception.
                m = (n * sumXY - lastX * lastY) / (n * sumXquadro - lastX * lastX)
                c = (lastY - m * lastX) / n

                ' Evaluates the fitted line at the first and last rotated X. Example: (0,0),
                ' (1,1), (2,2) give an angle of 45°, rotated X of 0, 1.414 and 2.828 with Y 0, so
                ' m = 0 and c = 0. Rotating back returns (0,0) and (2,2).
                start = interp(0).X : y = m * start + c
                lastX = interp(ln).X : lastY = m * lastX + c

                'Init values of LINE transformed into coordinates Y=mx+c
                x = start * Math.Cos(angle) - y * Math.Sin(angle)  'first. X = first. X...
                y = start * Math.Sin(angle) + y * Math.Cos(angle)
                x_fin = lastX * Math.Cos(angle) - lastY * Math.Sin(angle) 'last.x
                y_fin = lastX * Math.Sin(angle) + lastY * Math.Cos(angle)

                ' From here, start and y are the first end point and lastX and y_fin the last, in
                ' original coordinates.
                start = x : lastX = x_fin

                ret.a1 = y - y_fin 'A= y1 - Y2
                ret.c1 = start * y_fin - lastX * y 'C= x1 * Y2  -  X2 * Y1
                ret.b1 = lastX - start 'B= X2 - X1

                ret.first = sp : ret.last = ep

                'Next lines are for non displaced lines, one for left and one of right
                sumY = start
                sumX = y
                'Calculates the least square orthogonal projection for(ret.x1 , ret.y1)
                sumXquadro = ((y_fin - y) * (sumY - start) - (lastX - start) * (sumX - y)) / (((y_fin - y) ^ 2) + ((lastX - start) ^ 2))
                ret.x1 = sumY - sumXquadro * (y_fin - y) 'OK this x1 is right and not orthogonal
                ret.y1 = sumX + (sumXquadro * (lastX - start))

                sumY = lastX
                sumX = y_fin
                'Calculates the least square orthogonal projection for(ret.x2 , ret.y2)
                sumXquadro = ((y_fin - y) * (sumY - start) - (lastX - start) * (sumX - y)) / ((y_fin - y) ^ 2 + (lastX - start) ^ 2)
                ret.x2 = sumY - sumXquadro * (y_fin - y)
                ret.y2 = sumX + (sumXquadro * (lastX - start))

                If ret.b1 <> 0 Then
                    ret.a = -ret.a1 / ret.b1
                    ret.b = -ret.c1 / ret.b1
                End If
            End If
            result = ret
        End If
        Return result
    End Function

    ''' <summary>
    ''' Builds the same pc and pr arrays as BuildData for every set from index 1. It does not skip
    ''' merged sets or place notes, and it always resets the zoom.
    ''' </summary>
    Public Sub BuildDataLocal(ByRef setsLocal As SetsOfData())
        Dim ipolr As Single, HexPoint, RealPoint As MyPoint    'Creates two point variables to get Raw and corrected
        Dim RotatedCorrectedPoint, RotatedHexPoint, Centrepoint As MyPoint
        Dim ip, index, p As Integer, passFilterNoCorrect As Boolean, passFilterCorrect As Boolean
        'Loop through loading points to HexPoint and RealPoint variables

        'Data variables are two, simple/simmetrical data and corrected data
        'Simple data are used to write the map of the scan (as if the hexagon is simmyetrical)
        'Corrected data are used to calculate the closest distance to walls in order to get the actual
        'size of the room. Can be used also to draw a "smoother" layout of the room

        For ip = 1 To setsLocal.GetUpperBound(0)
            With setsLocal(ip)
                index = -1
                p = -1
                ReDim setsLocal(ip).pr(1000) 'extending the array of points for better performance (resized in BuildData backward at the end)
                ReDim setsLocal(ip).pc(1000) 'extending the array of points for better performance (resized in BuildData backward at the end)
                For j = 0 To .R.GetUpperBound(0)

                    'Calculates the distance from the center of the rotating servo to every point or window scanned
                    If verticalScan Then
                        ipolr = .R(j).mm
                    Else
                        ipolr = Math.Cos(.R(j).roll * Math.PI / 180) * .R(j).mm
                    End If
                    'calculates the corrected Hexagon coordinates. The relative distance of each point is calculated from the
                    'cnetre of the servo and not from the side of the Hexagon (Reason of the bug of the rotating servo not at mid point)

                    'RealPoint and HexPoint can be one of the followings:
                    'a) The point of the image if rp and corrected points are used
                    'b) The average hexpoint if Avgpoints and simmetrical points are used
                    RealPoint.X = Math.Round(Math.Cos(-.R(j).Angle * Math.PI / 180) * .R(j).mm, 2)
                    RealPoint.Y = Math.Round(Math.Sin(-.R(j).Angle * Math.PI / 180) * .R(j).mm, 2)
                    HexPoint.X = Math.Round(Math.Cos(-.R(j).Angle * Math.PI / 180) * ipolr, 2)
                    HexPoint.Y = Math.Round(Math.Sin(-.R(j).Angle * Math.PI / 180) * ipolr, 2)

                    'HexPoint and RealPoint are only the results of coordinates
                    'pr-PR and pc-PC are used only to show the actual spread of raw and corrected data
                    RealPoint.Signal = .R(j).signal
                    HexPoint.Signal = .R(j).signal
                    RealPoint.pos = .R(j).Pos : HexPoint.pos = .R(j).Pos
                    RealPoint.dist = .R(j).mm : HexPoint.dist = ipolr
                    RealPoint.inset = ip : RealPoint.indPoint = j 'Records this point array index in General array (To identify the point in General array)
                    HexPoint.inset = ip : HexPoint.indPoint = j 'Records this point array index in General array (To identify the point in General array)
                    RealPoint.selected = Nothing : HexPoint.selected = Nothing
                    passFilterCorrect = True 'Assume that the point is to be shown (pass the filters)
                    passFilterNoCorrect = True

                    If Not .R(j).iswindow And .R(j).mm > 0 Then
                        If CBOX_IgnoreLowSignal.Checked = True Then
                            If HexPoint.Signal > SignalLimit.Value Then passFilterCorrect = False : passFilterNoCorrect = False
                        End If
                        If CBOX_LongShot.Checked = True Then
                            If ipolr > LongShotLimit.Value / gbUnitsDivision Then passFilterCorrect = False
                            If .R(j).mm > LongShotLimit.Value / gbUnitsDivision Then passFilterNoCorrect = False
                        End If
                    Else
                        passFilterCorrect = False : passFilterNoCorrect = False
                    End If

                    If setsLocal(ip).mvx <> 0 Or setsLocal(ip).mvy <> 0 Or setsLocal(ip).th <> 0 Then
                        Centrepoint.X = 0 : Centrepoint.Y = 0
                        RotatedCorrectedPoint = RotatePoint(RealPoint, Centrepoint, setsLocal(ip).th)

                        RotatedCorrectedPoint.X = RotatedCorrectedPoint.X + setsLocal(ip).mvx
                        RotatedCorrectedPoint.Y = RotatedCorrectedPoint.Y + setsLocal(ip).mvy

                        Centrepoint.X = 0 : Centrepoint.Y = 0
                        RotatedHexPoint = RotatePoint(HexPoint, Centrepoint, setsLocal(ip).th)

                        'Translates of the distance covered by the robot since it started
                        RotatedHexPoint.X = RotatedHexPoint.X + setsLocal(ip).mvx
                        RotatedHexPoint.Y = RotatedHexPoint.Y + setsLocal(ip).mvy
                    Else
                        'Not translated points to initial xy start at 0,0
                        RotatedHexPoint = HexPoint.Clone
                        RotatedCorrectedPoint = RealPoint.Clone
                    End If

                    If passFilterCorrect Then
                        index = index + 1
                        setsLocal(ip).pc(index) = RotatedHexPoint.Clone 'gives the coordinates to the points array (for most plotting activity)
                    End If
                    If passFilterNoCorrect Then
                        p = p + 1
                        setsLocal(ip).pr(p) = RotatedCorrectedPoint.Clone
                    End If

                    If index - 100 < setsLocal(ip).pc.GetUpperBound(0) Then ReDim Preserve setsLocal(ip).pc(index + 1000)
                    If p - 100 < setsLocal(ip).pr.GetUpperBound(0) Then ReDim Preserve setsLocal(ip).pr(p + 1000) '4Aug21
                Next
                ReDim Preserve setsLocal(ip).pr(p) 'Size the array to effective points loaded (Ungly way, needs improvement)
                ReDim Preserve setsLocal(ip).pc(index) 'Size the array to effective points loaded (Ungly way, needs improvement)
            End With
        Next

        For cntr = 1 To setsLocal.GetUpperBound(0)
            TransposePointsToCornerStart(setsLocal(cntr).pr)
            TransposePointsToCornerStart(setsLocal(cntr).pc)
        Next

        ResetChecklistboxShowHide()
        DefineEndOfLine()
        defineBoundaries(True) 'Reset the display zoom to the maximum possible
        TraceLinesLS()
        If Sets.GetUpperBound(0) > 1 Then BTN_Merge.Enabled = True
    End Sub

    ''' <summary>
    ''' Turns each set's readings into two filtered point arrays: pc from the roll-corrected
    ''' distance ipolr and pr from the raw mm. Sets start at index 1. Merged sets keep their current
    ''' points. setofzoom is passed to defineBoundaries.
    ''' </summary>
    Public Sub BuildData(Optional setofzoom As Boolean = True)
        Dim ipolr As Single, HexPoint, RealPoint As MyPoint    'Creates two point variables to get Raw and corrected
        Dim RotatedCorrectedPoint, RotatedHexPoint, Centrepoint As MyPoint
        Dim ip, index, p As Integer, passFilterNoCorrect As Boolean, passFilterCorrect As Boolean
        'Loop through loading points to HexPoint and RealPoint variables

        'Data variables are two, simple/simmetrical data and corrected data
        'Simple data are used to write the map of the scan (as if the hexagon is simmyetrical)
        'Corrected data are used to calculate the closest distance to walls in order to get the actual
        'size of the room. Can be used also to draw a "smoother" layout of the room

        For ip = 1 To Sets.GetUpperBound(0)
            Sets(ip).noPointsPassed = False
            If Sets(ip).merged = False Then
                With Sets(ip)
                    Dim vth As Object = .th
                    index = -1
                    p = -1
                    ReDim Sets(ip).pr(1000) 'extending the array of points for better performance (resized in BuildData backward at the end)
                    ReDim Sets(ip).pc(1000) 'extending the array of points for better performance (resized in BuildData backward at the end)
                    For n = 0 To myub(Of STNotes)(Sets(ip).notes) 'distances are not calculated for notes that have a setup from file 23mar21
                        With Sets(ip).notes(n)
                            ' Nothing compares as 0 here, so a note with Distance 0 is
                            ' recalculated from its px, py on every build. Other notes keep their
                            ' stored distance and angle.
                            If .Distance = Nothing Then
                                .Distance = Distance(.px, .py, Sets(ip).mvx, Sets(ip).mvy)
                                Dim theta As Double
                                theta = Math.Atan2(.py - Sets(ip).mvy, .px - Sets(ip).mvx) * 180 / Math.PI
                                ' theta is brought into 0..360 degrees before it is subtracted
                                ' from the set heading th.
                                If theta < 0 Then theta = theta + 360
                                .angle = Sets(ip).th - theta
                            End If
                            ' Round trip example: a note at (10, 10) on a set with no move and no
                            ' turn gets theta 45 and angle -45. inrad is then 45 and a distance of
                            ' 14.14 puts the note back at (10, 10).
                            Dim inrad As Double = -.angle
                            RealPoint.X = Math.Round(Math.Cos(inrad * Math.PI / 180) * .Distance, 2)
                            RealPoint.Y = Math.Round(Math.Sin(inrad * Math.PI / 180) * .Distance, 2)

                            If Sets(ip).mvx <> 0 Or Sets(ip).mvy <> 0 Or Sets(ip).th <> 0 Then
                                Centrepoint.X = 0 : Centrepoint.Y = 0
                                RotatedCorrectedPoint = RotatePoint(RealPoint, Centrepoint, vth)

                                'Translates of the distance covered by the robot since it started
                                .px = RotatedCorrectedPoint.X + Sets(ip).mvx
                                .py = RotatedCorrectedPoint.Y + Sets(ip).mvy
                            Else
                                .px = RealPoint.X
                                .py = RealPoint.Y
                            End If
                        End With
                    Next

                    For j = 0 To .R.GetUpperBound(0)

                        'Calculates the distance from the center of the rotating servo to every point or window scanned
                        If verticalScan Then
                            ipolr = .R(j).mm
                            ipolr = .R(j).mm
                        Else
                            ' Horizontal scans project the reading by the roll angle. A roll of
                            ' 60° and mm of 1000 give an ipolr of 500.
                            ipolr = Math.Cos(.R(j).roll * Math.PI / 180) * .R(j).mm
                        End If
                        'calculates the corrected Hexagon coordinates. The relative distance of each point is calculated from the
                        'cnetre of the servo and not from the side of the Hexagon (Reason of the bug of the rotating servo not at mid point)

                        'RealPoint and HexPoint can be one of the followings:
                        'a) The point of the image if rp and corrected points are used
                        'b) The average hexpoint if Avgpoints and simmetrical points are used
                        RealPoint.X = Math.Round(Math.Cos(-.R(j).Angle * Math.PI / 180) * .R(j).mm, 2)
                        RealPoint.Y = Math.Round(Math.Sin(-.R(j).Angle * Math.PI / 180) * .R(j).mm, 2)
                        HexPoint.X = Math.Round(Math.Cos(-.R(j).Angle * Math.PI / 180) * ipolr, 2)
                        HexPoint.Y = Math.Round(Math.Sin(-.R(j).Angle * Math.PI / 180) * ipolr, 2)

                        'HexPoint and RealPoint are only the results of coordinates
                        'pr-PR and pc-PC are used only to show the actual spread of raw and corrected data
                        RealPoint.Signal = .R(j).signal
                        HexPoint.Signal = .R(j).signal
                        RealPoint.pos = .R(j).Pos : HexPoint.pos = .R(j).Pos
                        RealPoint.dist = .R(j).mm : HexPoint.dist = ipolr
                        RealPoint.inset = ip : RealPoint.indPoint = j 'Records this point array index in General array (To identify the point in General array)
                        HexPoint.inset = ip : HexPoint.indPoint = j 'Records this point array index in General array (To identify the point in General array)
                        RealPoint.selected = Nothing : HexPoint.selected = Nothing
                        passFilterCorrect = True 'Assume that the point is to be shown (pass the filters)
                        passFilterNoCorrect = True

                        ' Windows and readings with mm <= 0 never pass. The signal filter drops a
                        ' point from both arrays when Signal exceeds SignalLimit. The long shot
                        ' filter tests pc by ipolr and pr by raw mm, so a point can survive in one
                        ' array only.
                        If Not .R(j).iswindow And .R(j).mm > 0 Then
                            If CBOX_IgnoreLowSignal.Checked = True Then
                                If HexPoint.Signal > SignalLimit.Value Then passFilterCorrect = False : passFilterNoCorrect = False
                            End If
                            If CBOX_LongShot.Checked = True Then
                                ' LongShotLimit is divided by gbUnitsDivision so it compares in
                                ' mm.
                                If ipolr > LongShotLimit.Value / gbUnitsDivision Then passFilterCorrect = False
                                If .R(j).mm > LongShotLimit.Value / gbUnitsDivision Then passFilterNoCorrect = False
                            End If
                        Else
                            passFilterCorrect = False : passFilterNoCorrect = False
                        End If

                        ' Nothing compares as 0 for these numbers. A set with no move and no turn
                        ' is copied without rotation.
                        If Sets(ip).mvx <> Nothing Or Sets(ip).mvy <> Nothing Or vth <> 0 Then
                            Centrepoint.X = 0 : Centrepoint.Y = 0
                            RotatedCorrectedPoint = RotatePoint(RealPoint, Centrepoint, vth)

                            'Translates of the distance covered by the robot since it started
                            RotatedCorrectedPoint.X = RotatedCorrectedPoint.X + Sets(ip).mvx
                            RotatedCorrectedPoint.Y = RotatedCorrectedPoint.Y + Sets(ip).mvy

                            Centrepoint.X = 0 : Centrepoint.Y = 0
                            RotatedHexPoint = RotatePoint(HexPoint, Centrepoint, vth)

                            'Translates of the distance covered by the robot since it started
                            RotatedHexPoint.X = RotatedHexPoint.X + Sets(ip).mvx
                            RotatedHexPoint.Y = RotatedHexPoint.Y + Sets(ip).mvy
                        Else
                            'Not translated points to initial xy start at 0,0
                            RotatedHexPoint = HexPoint.Clone
                            RotatedCorrectedPoint = RealPoint.Clone
                        End If

                        If passFilterCorrect Then
                            index = index + 1
                            Sets(ip).pc(index) = RotatedHexPoint.Clone 'gives the coordinates to the points array (for most plotting activity)
                        End If
                        If passFilterNoCorrect Then
                            p = p + 1
                            Sets(ip).pr(p) = RotatedCorrectedPoint.Clone
                        End If

                        ' Keeps at least about 900 free slots beyond the last stored point, so the
                        ' next store never runs past the end.
                        If index - 100 < Sets(ip).pc.GetUpperBound(0) Then ReDim Preserve Sets(ip).pc(index + 1000)
                        If p - 100 < Sets(ip).pr.GetUpperBound(0) Then ReDim Preserve Sets(ip).pr(p + 1000) '4Aug21
                    Next
                    ' Trims the arrays to the stored count. With no passing points p is -1 and the
                    ' array becomes empty.
                    ReDim Preserve Sets(ip).pr(p) 'Size the array to effective points loaded (Ungly way, needs improvement)
                    ReDim Preserve Sets(ip).pc(index) 'Size the array to effective points loaded (Ungly way, needs improvement)
                    ' index <= 1 means fewer than three corrected points passed. Both filters are
                    ' unchecked and a message is shown for each such set.
                    If index <= 1 Then
                        Sets(ip).noPointsPassed = True
                        CBOX_LongShot.Checked = False
                        CBOX_IgnoreLowSignal.Checked = False
                        MsgBox(My.Resources.NoPointsPassTheFiltersNothingToShowChangeTheFilterSettings)
                    End If
                End With
            End If
        Next

        For cntr = 1 To Sets.GetUpperBound(0)
        Next

        ' These steps run once, after every set has been built.
        ResetChecklistboxShowHide()
        DefineEndOfLine()
        defineBoundaries(setofzoom) 'Reset the display zoom to the maximum possible
        TraceLinesLS()
        ' Index 0 is not a set, so merging is offered only with two or more sets.
        If Sets.GetUpperBound(0) > 1 Then BTN_Merge.Enabled = True
        TextHelp.Visible = False
        PictureBox1.Visible = True
    End Sub

End Class
