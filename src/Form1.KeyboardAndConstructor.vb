Imports System.ComponentModel
Imports System.Data.SqlTypes
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Globalization
Imports System.IO
Imports System.Net.Security
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Version parsed once from a fixed string when the form is constructed.
    ''' </summary>
    Public MyAppVersion As Version = Version.Parse("25.4.18")
    ''' <summary>
    ''' Drawing resources are created once per form instance as ReadOnly fields, so drawing code can
    ''' reuse them instead of building new GDI+ objects on each paint.
    ''' </summary>
    Private ReadOnly blackpen As New Pen(Color.Black)
    Private ReadOnly YellowBrush = New SolidBrush(Color.Yellow)
    Private ReadOnly RedBrush = New SolidBrush(Color.Red)
    Private ReadOnly yellowpen = New Pen(Color.YellowGreen)
    Private ReadOnly yellowpen5 = New Pen(Color.Yellow, 5)
    Private ReadOnly redpen As New Pen(Color.Red)
    Private ReadOnly redpen5 As New Pen(Color.Red, 4)
    Private ReadOnly magpen As New Pen(Color.Magenta)
    Private ReadOnly magpen5 As New Pen(Color.Magenta, 4)
    Private ReadOnly anthrPen As New Pen(Color.FromArgb(55, 55, 55))
    Private ReadOnly greenPen As New Pen(Color.Green, 2)
    Private middleDoubleClicked As Boolean = False
    Private WithEvents middleClickTimer As New Timer()
    Private pendingMiddleClick As Boolean = False
    Private suppressNextMiddleClick As Boolean = False
    ''' <summary>
    ''' Despite its name, this pen is red and 4 pixels wide, the same colour and width as redpen5.
    ''' </summary>
    Private ReadOnly OrangeThickPen As New Pen(Color.Red, 4)
    Private ReadOnly MyBrush As New SolidBrush(Color.Black)
    Private ReadOnly StringFont As New Font("Microsoft Sans Serif", 10)
    Public highlightedPoint As Integer = -1
    Public highlightedset As Integer = -1
    Public middlepressed As Boolean = False
    Public leftpressed As Boolean = False
    Public rightpressed As Boolean = False
    Private removehandleListview1 As Boolean = False
    Public Form1Loaded As Boolean = False

    ''' <summary>
    ''' VB array bounds are inclusive upper bounds, so this holds 11 × 16 MyPoint entries and
    ''' length_letters holds 11 integers.
    ''' </summary>
    Public garrletters(10, 15) As MyPoint
    Public length_letters(10) As Integer
    Public lettersheight As Integer = 15
    Dim MSFont As New Font("Microsoft Sans Serif", 15)

    Public PressedLineYaxis As Boolean = False
    ''' <summary>
    ''' 41 × 2000 Single values, indices 0..40 by 0..1999.
    ''' </summary>
    Public CalAnglesFromFile(40, 1999) As Single
    ''' <summary>
    ''' Slots 0..nselsets hold the indices into Sets of the chosen sets; the Delete handler scans
    ''' exactly that range.
    ''' </summary>
    Public SelectedSet(400) As Integer ' selected sets
    ''' <summary>
    ''' Used as an upper index rather than a count: loops run j = 0 To nselsets, so a value of 0
    ''' means one set, stored in SelectedSet(0).
    ''' </summary>
    Public nselsets As Integer = -1 ' if -1 none selected. if >=0 then it's the number of sets selected. Same as HighLightedset
    Public SavedFileName As String = ""
    Public dontDoSelectionChangeEvent As Boolean = False
    Private renameTextBox As New TextBox()

    ''' <summary>
    ''' Removes selected points in three passes: copy each set's R(j).mm into a mask, overwrite the
    ''' mask with -10 for selected points, then rebuild every set from the unmarked points. Pan (ax,
    ''' ay) and zoomfactor are captured first and written back after the rebuild, so the view
    ''' returns to the values captured here.
    ''' </summary>
    Private Sub DeleteSelectedPoints()
        Dim xz As Single, x, y As Integer
        xz = zoomfactor
        x = ax
        y = ay
        ' Buf receives the compacted sets; BufSelectPoints is used only as a per-point mask of mm
        ' values, parallel to each set's R array.
        Dim Buf(Sets.GetUpperBound(0)) As SetsOfData
        Dim BufSelectPoints(Sets.GetUpperBound(0)) As SetsOfData
        ' The undo snapshot is taken before any change, so it is also taken when the deletion is
        ' later cancelled.
        SaveForUndo(True)
        ' Sets are processed from index 1 upward; slot 0 is never read or marked in this method.
        For i As Integer = 1 To Sets.GetUpperBound(0)
            ReDim Preserve BufSelectPoints(i).R(Sets(i).R.GetUpperBound(0))

            For j As Integer = 0 To Sets(i).R.GetUpperBound(0)
                BufSelectPoints(i).R(j).mm = Sets(i).R(j).mm

            Next
        Next
        Dim indseg As Integer = -1
        For i As Integer = 1 To Sets.GetUpperBound(0)
            indseg = -1

            ' The loop runs over pr's indices but also reads pc(j) with the same j, so pc must be
            ' at least as long as pr.
            For j = 0 To Sets(i).pr.GetUpperBound(0)

                ' Points of hidden sets are never marked, so they always survive the deletion.
                If Sets(i).visible Then
                    If Sets(i).pr(j).selected Then
                        ' In a non-merged set, pr and pc point back into R through indPoint. In a
                        ' merged set, index j maps straight to R(j).
                        If Not Sets(i).merged Then
                            ' Survivors are later tested with mm > -9, and -10 falls below that
                            ' threshold. Any point whose original mm is already -9 or lower is
                            ' dropped as well.
                            BufSelectPoints(i).R(Sets(i).pr(j).indPoint).mm = -10
                        Else

                            BufSelectPoints(i).R(j).mm = -10
                        End If
                    End If
                    If Sets(i).pc(j).selected Then
                        If Not Sets(i).merged Then
                            BufSelectPoints(i).R(Sets(i).pc(j).indPoint).mm = -10
                        Else
                            BufSelectPoints(i).R(j).mm = -10

                        End If
                    End If
                End If
            Next

        Next

        ' check if only ione point left on set : if yes throw error
        Dim k As Integer = 0
        ' k counts sets left with no points, and writing to Buf(i - k) shifts later sets left over
        ' the gap. Example: with sets 1..3 and set 2 emptied, set 1 goes to Buf(1) and set 2 to
        ' Buf(2), then k becomes 1, so set 3 overwrites Buf(2).
        For i As Integer = 1 To Sets.GetUpperBound(0)
            indseg = -1
            ' Working on a clone leaves Sets untouched if the whole operation is abandoned below.
            Buf(i - k) = Sets(i).Clone
            If Not Buf(i - k).merged Then

                For j = 0 To Sets(i).R.GetUpperBound(0)

                    If BufSelectPoints(i).R(j).mm > -9 Then
                        indseg += 1

                        ' Survivors are packed to the front of the cloned R array; indseg ends as
                        ' the index of the last kept point.
                        Buf(i - k).R(indseg) = Sets(i).R(j).Clone
                    End If

                Next
                If indseg = -1 Then
                    k += 1
                Else
                    ' Trims R to indseg + 1 entries, dropping the stale tail left by the packing.
                    ReDim Preserve Buf(i - k).R(indseg)
                End If
            Else
                ' A merged set filters its pc array instead of R. The array is allocated fresh,
                ' and each pc(j) is kept or dropped by the mask entry R(j) at the same index.
                ReDim Buf(i - k).pc(Sets(i).pc.GetUpperBound(0))
                indseg = -1

                For j = 0 To Sets(i).pc.GetUpperBound(0)

                    If BufSelectPoints(i).R(j).mm > -9 Then
                        indseg += 1
                        Buf(i - k).pc(indseg) = Sets(i).pc(j).Clone
                    End If

                Next
                If indseg = -1 Then
                    k += 1
                Else
                    ' R, pr and pc are all cut to the surviving count before the set is handed to
                    ' TraceLinesLSPoints with its filtered pc points.
                    ReDim Preserve Buf(i - k).R(indseg)
                    ReDim Preserve Buf(i - k).pr(indseg)
                    ReDim Preserve Buf(i - k).pc(indseg)
                    Buf(i - k) = TraceLinesLSPoints(Buf(i - k), Buf(i - k).pc)
                End If
            End If

        Next
        ' This equality holds only when every set from 1 to the upper bound was emptied. Sets then
        ' stays unchanged and only the message is shown.
        If k = Sets.GetUpperBound(0) Then
            MsgBox(My.Resources.YouNeedToLeaveAtLeast2PointsActionCancelledDeselectSomePointsShiftKeyRightMouseButtonAndTryDeletingAgain)
        Else
            ' ReDim without Preserve clears the array; the loop refills from index 1, so slot 0
            ' keeps its default value.
            ReDim Sets(Buf.GetUpperBound(0) - k)

            For i As Integer = 1 To Buf.GetUpperBound(0) - k
                Sets(i) = Buf(i).Clone
            Next

            BuildData(True)
            ax = x
            ay = y
            zoomfactor = xz
            DrawPicture(Nothing, 0, 0)
        End If
        ' The action stage and status label are reset whether or not the deletion went through.
        ActionStage = Idle

        Label6.Text = ""
    End Sub

    ''' <summary>
    ''' Keys are ignored while a TextBox or NumericUpDown has focus, so typing Delete, Space or
    ''' arrows into those controls does not act on the drawing.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If TypeOf ActiveControl Is TextBox Then Exit Sub
        If TypeOf ActiveControl Is NumericUpDown Then Exit Sub
        ' Delete has two paths. With no set selected (nselsets = -1) it deletes selected points;
        ' otherwise it deletes the whole selected sets.
        If e.KeyCode = Keys.Delete Then
            If IsNothing(Sets) Then
                Exit Sub
            End If
            Dim ask As DialogResult
            If nselsets = -1 Then
                ' In crop mode, Delete first selects every point pair lying outside the crop
                ' rectangle, so the confirmation that follows removes everything outside the
                ' rectangle.
                If ActionStage = CropArea Then
                    For i As Integer = 1 To Sets.GetUpperBound(0)
                        CheckBox3.Checked = True
                        For j As Integer = 0 To myub(Sets(i).pc)

                            Dim a1, a2 As Boolean
                            ' A pair is selected when either end lies outside the rectangle.
                            ' Example: with cropx1 = 0 and cropx2 = 100, a pr point at X = 50 and
                            ' a pc point at X = 120 give a1 = False and a2 = True, so both ends
                            ' are selected. Hidden sets are always deselected.
                            a1 = (Sets(i).pr(j).X < cropx1 OrElse Sets(i).pr(j).X > cropx2 OrElse Sets(i).pr(j).Y < cropy1 OrElse Sets(i).pr(j).Y > cropy2)
                            a2 = (Sets(i).pc(j).X < cropx1 OrElse Sets(i).pc(j).X > cropx2 OrElse Sets(i).pc(j).Y < cropy1 OrElse Sets(i).pc(j).Y > cropy2)
                            If (a1 Or a2) And Sets(i).visible Then
                                Sets(i).pr(j).selected = True
                                Sets(i).pc(j).selected = True
                            Else
                                Sets(i).pr(j).selected = False
                                Sets(i).pc(j).selected = False
                            End If

                        Next
                    Next
                    DrawPicture(Nothing, 0, 0)
                End If

                ' The confirmation runs whether or not crop mode applied, deleting whatever points
                ' are currently selected.
                ask = MessageBox.Show(My.Resources.DeleteSelectedPoints, My.Resources.ConfirmationDialog, MessageBoxButtons.YesNo)

                If ask = DialogResult.No Then
                    Exit Sub
                ElseIf ask = DialogResult.Yes Then
                    ' Same three-pass rebuild as DeleteSelectedPoints, written inline. Unlike that
                    ' method, the marking loop here has no visibility check, so selected points of
                    ' hidden sets are deleted too.
                    Dim xz As Single, x, y As Integer
                    xz = zoomfactor
                    x = ax
                    y = ay
                    Dim Buf(Sets.GetUpperBound(0)) As SetsOfData
                    Dim BufSelectPoints(Sets.GetUpperBound(0)) As SetsOfData
                    SaveForUndo(True)
                    For i As Integer = 1 To Sets.GetUpperBound(0)
                        ReDim Preserve BufSelectPoints(i).R(Sets(i).R.GetUpperBound(0))
                        For j As Integer = 0 To Sets(i).R.GetUpperBound(0)
                            BufSelectPoints(i).R(j).mm = Sets(i).R(j).mm
                        Next
                    Next
                    Dim indseg As Integer = -1
                    For i As Integer = 1 To Sets.GetUpperBound(0)
                        indseg = -1
                        For j = 0 To Sets(i).pr.GetUpperBound(0)
                            If Sets(i).pr(j).selected Then
                                If Not Sets(i).merged Then
                                    BufSelectPoints(i).R(Sets(i).pr(j).indPoint).mm = -10
                                Else
                                    BufSelectPoints(i).R(j).mm = -10
                                End If
                            End If
                            If Sets(i).pc(j).selected Then
                                If Not Sets(i).merged Then
                                    BufSelectPoints(i).R(Sets(i).pc(j).indPoint).mm = -10
                                Else
                                    BufSelectPoints(i).R(j).mm = -10
                                End If
                            End If
                        Next
                    Next
                    Dim k As Integer = 0
                    For i As Integer = 1 To Sets.GetUpperBound(0)
                        indseg = -1
                        Buf(i - k) = Sets(i).Clone
                        If Not Buf(i - k).merged Then
                            For j = 0 To Sets(i).R.GetUpperBound(0)
                                If BufSelectPoints(i).R(j).mm > -9 Then
                                    indseg += 1
                                    Buf(i - k).R(indseg) = Sets(i).R(j).Clone
                                End If
                            Next
                            If indseg = -1 Then
                                k += 1
                            Else
                                ReDim Preserve Buf(i - k).R(indseg)
                            End If
                        Else
                            ReDim Buf(i - k).pc(Sets(i).pc.GetUpperBound(0))
                            indseg = -1
                            For j = 0 To Sets(i).pc.GetUpperBound(0)
                                If BufSelectPoints(i).R(j).mm > -9 Then
                                    indseg += 1
                                    Buf(i - k).pc(indseg) = Sets(i).pc(j).Clone
                                End If
                            Next
                            If indseg = -1 Then
                                k += 1
                            Else
                                ReDim Preserve Buf(i - k).R(indseg)
                                ReDim Preserve Buf(i - k).pr(indseg)
                                ReDim Preserve Buf(i - k).pc(indseg)
                                Buf(i - k) = TraceLinesLSPoints(Buf(i - k), Buf(i - k).pc)
                            End If
                        End If
                    Next
                    ' When every set would be emptied, Sets is left as it was and the user is told
                    ' to keep points.
                    If k = Sets.GetUpperBound(0) Then
                        MsgBox(My.Resources.YouNeedToLeaveAtLeast2PointsActionCancelledDeselectSomePointsShiftKeyRightMouseButtonAndTryDeletingAgain)
                    Else
                        ReDim Sets(Buf.GetUpperBound(0) - k)
                        For i As Integer = 1 To Buf.GetUpperBound(0) - k
                            Sets(i) = Buf(i).Clone
                        Next
                        BuildData(True)
                        ax = x
                        ay = y
                        zoomfactor = xz
                        DrawPicture(Nothing, 0, 0)
                    End If
                    ActionStage = Idle
                    Label6.Text = ""
                    Exit Sub
                End If
                Exit Sub
            End If

            'delete whole selected sets
            ask = MessageBox.Show(My.Resources.DeleteSelectedSet, My.Resources.ConfirmationDialog, MessageBoxButtons.YesNo)
            If ask = DialogResult.Yes Then
                SaveForUndo(True)
                If nselsets <> -1 Then
                    ' TempAr has no element type, so it holds Objects; the clone call on its items
                    ' is late-bound.
                    Dim TempAr(Sets.GetUpperBound(0))
                    Dim r As Boolean
                    Dim ind As Integer = -1
                    ' Unlike point deletion, this scan starts at index 0, so slot 0 is kept unless
                    ' its index is listed in SelectedSet.
                    For i = 0 To Sets.GetUpperBound(0)
                        r = True
                        For j As Integer = 0 To nselsets
                            ' r becomes False when i matches any of SelectedSet(0..nselsets).
                            ' Example: with nselsets = 1 and SelectedSet = {2, 4}, sets 2 and 4
                            ' are skipped and the rest are packed into TempAr in order.
                            If SelectedSet(j) = i Then r = False
                        Next
                        If r = True Then
                            ind += 1
                            TempAr(ind) = Sets(i).Clone
                        End If
                    Next

                    ' ind is the last kept index. If every set was selected, ind stays -1 and
                    ' ReDim produces an empty array.
                    ReDim Sets(ind)
                    For i = 0 To ind
                        Sets(i) = TempAr(i).clone
                    Next
                    ' The selection is cleared because the stored indices no longer match the
                    ' shrunken Sets array.
                    nselsets = -1
                    ResetChecklistboxShowHide()
                End If


                DrawPicture(Nothing, 0, 0)
                Label6.Text = ""

            End If

        ElseIf e.KeyCode = Keys.Space Then
            ' Focus moves to the picture box so later keys are not swallowed by the
            ' TextBox/NumericUpDown guard at the top of this handler.
            PictureBox1.Select()
            PictureBox1.Focus()
            If ActionStage = Selected_Set Or ActionStage = Rotate Then
                ActionStage = Align
                Label6.Text = My.Resources.AlignSelect1stSourcePoint
                If CheckBox3.Checked = False Then
                    CheckBox3.Checked = True
                    DrawPicture(Nothing, 0, 0)
                End If
                clearFromToBase()
                clearSelectedPoints()
            ElseIf ActionStage = Align Then
                ActionStage = Move_1
                Label6.Text = My.Resources.MoveSelectSourcePointOrUseCtrlArrows
                clearFromToBase()
                clearSelectedPoints()
            ElseIf ActionStage = Move_1 Then
                ActionStage = Rotate
                Label6.Text = My.Resources.RotateSelectBasePoint
                clearFromToBase()
                clearSelectedPoints()
            ElseIf ActionStage = LineToXAxis Then 'line to xaxis
                If nselsets >= 0 Then

                    Dim p As MyPoint
                    p.X = 0
                    p.Y = 0
                    RotateSelectedSetsDegrees(p, 90, True)
                    DrawPicture(Nothing, 0, 0)
                End If
                ActionStage = Idle
                Label6.Text = My.Resources.YouSelected & getNamesOfSelectedsets() & "." _
                 & Environment.NewLine & My.Resources._1SpaceAlign2SpacesMove3SpacesRotate
            ElseIf ActionStage = LineToYAxis Then
                If nselsets >= 0 Then
                    Dim p As MyPoint
                    p.X = 0
                    p.Y = 0
                    RotateSelectedSetsDegrees(p, -90, True)
                    DrawPicture(Nothing, 0, 0)
                End If
                ActionStage = Idle
                Label6.Text = My.Resources.YouSelected & getNamesOfSelectedsets() & "." _
                 & Environment.NewLine & My.Resources._1SpaceAlign2SpacesMove3SpacesRotate
            ElseIf ActionStage = CropArea Then
                ' In crop mode, Space only marks the points outside the rectangle and prompts; the
                ' actual removal waits for Delete.
                For i As Integer = 1 To Sets.GetUpperBound(0)
                    CheckBox3.Checked = True
                    For j As Integer = 0 To myub(Sets(i).pc)
                        Dim a1, a2 As Boolean
                        a1 = (Sets(i).pr(j).X < cropx1 OrElse Sets(i).pr(j).X > cropx2 OrElse Sets(i).pr(j).Y < cropy1 OrElse Sets(i).pr(j).Y > cropy2)
                        a2 = (Sets(i).pc(j).X < cropx1 OrElse Sets(i).pc(j).X > cropx2 OrElse Sets(i).pc(j).Y < cropy1 OrElse Sets(i).pc(j).Y > cropy2)
                        If (a1 Or a2) And Sets(i).visible Then
                            Sets(i).pr(j).selected = True
                            Sets(i).pc(j).selected = True
                        Else
                            Sets(i).pr(j).selected = False
                            Sets(i).pc(j).selected = False
                        End If
                    Next
                Next
                DrawPicture(Nothing, 0, 0)


                Label6.Text = My.Resources.PressDeleteToConfirmDeletionOfThePoints

            End If

        ElseIf e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Enter Then
            ' Escape and Enter are routed to the same handler.
            HandleEscapeFromAnywhere()
        ElseIf e.KeyCode = Keys.Down And My.Computer.Keyboard.CtrlKeyDown Then
            If nselsets <> -1 And (ActionStage = Move_1 Or ActionStage = Move_2) Then
                MoveSelectedSet(0, 1, False)
                DrawPicture(Nothing, 0, 0)
            End If
        ElseIf e.KeyCode = Keys.Left And My.Computer.Keyboard.CtrlKeyDown Then
            If nselsets <> -1 Then
                If ActionStage = Move_1 Or ActionStage = Move_2 Then
                    MoveSelectedSet(1, 0, False)
                    DrawPicture(Nothing, 0, 0)
                ElseIf ActionStage = Rotate_BasePoint Then
                    SaveForUndo(True)
                    Dim xb As Integer = ax
                    Dim yb As Integer = ay
                    Dim zb As Single = zoomfactor

                    RotateSelectedSetsDegrees(Basepoint, -0.3, False)
                    ax = xb
                    ay = yb
                    zoomfactor = zb
                    DrawPicture(Nothing, 0, 0)
                End If
            End If

        ElseIf e.KeyCode = Keys.Up And My.Computer.Keyboard.CtrlKeyDown Then
            If nselsets <> -1 And (ActionStage = Move_1 Or ActionStage = Move_2) Then
                MoveSelectedSet(0, -1, False)
                DrawPicture(Nothing, 0, 0)
            End If
        ElseIf e.KeyCode = Keys.Right And My.Computer.Keyboard.CtrlKeyDown Then
            If nselsets <> -1 Then
                If ActionStage = Move_1 Or ActionStage = Move_2 Then
                    MoveSelectedSet(-1, 0, False)
                    DrawPicture(Nothing, 0, 0)
                ElseIf ActionStage = Rotate_BasePoint Then
                    SaveForUndo(True)
                    Dim xb As Integer = ax
                    Dim yb As Integer = ay
                    Dim zb As Single = zoomfactor
                    RotateSelectedSetsDegrees(Basepoint, 0.3, False)
                    ax = xb
                    ay = yb
                    zoomfactor = zb
                    DrawPicture(Nothing, 0, 0)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' The order matters. Folders and settings are prepared first, then the thread culture is set
    ''' from the settings, and only then does InitializeComponent run, so localized resources loaded
    ''' while building the form use the chosen language.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Taking the directory of the log path gives the application's folder under the roaming
        ' AppData directory; settingsPath lies in that same folder.
        Dim debugDir As String = System.IO.Path.GetDirectoryName _
        (Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ralleRioEditor\debug.log")

        If Not Directory.Exists(debugDir) Then
            Directory.CreateDirectory(debugDir)
        End If
        settingsPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ralleRioEditor\settings.ini"
        Dim statSetDir As String = Path.GetDirectoryName(settingsPath)

        ' Create directory if it does not exist
        If Not Directory.Exists(statSetDir) Then
            Directory.CreateDirectory(statSetDir)
        End If
        ' Only a file with a non-zero length is deserialized; a missing or empty file falls
        ' through to the defaults.
        If My.Computer.FileSystem.FileExists(settingsPath) _
                   AndAlso New FileInfo(settingsPath).Length > 0 Then

            ' Open the file stream and create a BinaryFormatter instance. A file that can't be read
            ' leaves succesfulRead False, so the defaults below are used.
            Try
                Using fs = New System.IO.FileStream(settingsPath, IO.FileMode.Open)
                    ' The formatter uses an OwnTypesBinder instance as its binder to resolve type
                    ' names during deserialization.
                    Dim formatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter() With {.Binder = New OwnTypesBinder}
                    ' Deserialize the AppSettings instance from the file stream
                    Dim settings = DirectCast(formatter.Deserialize(fs), Form1.AppSettings)
                    settings.succesfulRead = True
                    InitialSettings = settings
                    ' In VB, comparing a String with Nothing using = is also true for an empty
                    ' string, so both a missing and a blank language fall back to en-US.
                    If InitialSettings.languageSelected = Nothing Then
                        InitialSettings.languageSelected = "en-US"
                    End If
                End Using
            Catch ex As Exception
            End Try
        End If
        ' Default settings used when nothing could be read. succesfulRead is set to True on this
        ' path too.
        If Not InitialSettings.succesfulRead Then
            Dim i As New AppSettings
            i.cor = True
            i.languageSelected = "en-US"
            i.raw = True
            i.Points = True
            i.Signal = False
            i.traced = True
            i.maxdev = False
            i.dimensions = False
            i.scannerPos = False
            i.dimscale = 0.5
            i.tracelinemaxdist = 15.0
            i.ignorelongCheck = False
            i.longlimit = 40000.0
            i.ignorelowSignal = False
            i.lowSignal = 500.0
            i.succesfulRead = True
            i.Notes = False
            i.Units = "mm"

            InitialSettings = i
        End If
        ' Both paths above set succesfulRead to True, so this culture block always runs.
        If InitialSettings.succesfulRead = True Then

            ' The second argument lets user overrides from the system settings apply. An unknown
            ' language name makes the constructor throw, and nothing here catches it.
            Dim ci As CultureInfo = New CultureInfo(InitialSettings.languageSelected, True)
            System.Threading.Thread.CurrentThread.CurrentUICulture = ci
            System.Threading.Thread.CurrentThread.CurrentCulture = ci

        End If
        InitializeComponent()
        ' The loaded or default settings are passed to SetFormSettings only after
        ' InitializeComponent has run.
        SetFormSettings(InitialSettings)
    End Sub

End Class
