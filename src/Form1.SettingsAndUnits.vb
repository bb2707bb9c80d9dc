' Moves settings between the form's controls and an AppSettings value, switches the display unit,
' crops the drawing to the visible area, and handles menus for renaming sets, colors, DXF options
' and saving. GetFormSettings reads the controls into AppSettings, and SetFormSettings writes them
' back, ending with changeUnits. The shared factor gbUnitsDivision turns stored distances into the
' shown unit (mm 1, cm 1/10, inch 1/25.4, m 1/1000), so stored values are in millimetres. Sets is
' used from index 1, and ListView1 item k stands for set k+1.
Imports System.Drawing.Drawing2D
Imports System.IO


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function GetFormSettings() As AppSettings
        ' Setting fields right after assigning Nothing only works if AppSettings is a value type,
        ' where Nothing is a zeroed instance.
        Dim forms As AppSettings = Nothing
        ' The language is copied from InitialSettings rather than from a control, so it passes
        ' through unchanged.
        forms.languageSelected = InitialSettings.languageSelected
        forms.raw = CheckBox1.Checked
        forms.cor = CheckBox2.Checked
        forms.Points = CheckBox3.Checked
        forms.Signal = CheckBox4.Checked
        forms.traced = CheckBox5.Checked
        forms.maxdev = CheckBox6.Checked
        forms.dimensions = CheckBoxDimensionsShow.Checked
        forms.scannerPos = CheckBox7.Checked
        forms.dimscale = CSng(NumericUpDown2.Value)
        forms.tracelinemaxdist = CSng(TraceLinesMaxDistNUP.Value)
        forms.ignorelongCheck = CBOX_LongShot.Checked
        forms.longlimit = CSng(LongShotLimit.Value)
        forms.ignorelowSignal = CBOX_IgnoreLowSignal.Checked
        forms.lowSignal = CSng(SignalLimit.Value)
        forms.Notes = CheckBox8.Checked
        ' The numeric values above are captured in this unit's scale, so the unit must be saved
        ' with them.
        forms.Units = UnitsUsed
        Return forms
    End Function

    Public Sub SetFormSettings(forms As AppSettings)
        ' A failed read leaves every control as it is.
        If forms.succesfulRead = False Then Exit Sub

        ' Assigning a NumericUpDown value outside its Minimum/Maximum throws
        ' ArgumentOutOfRangeException, and only the trace distance below is range-checked.
        LongShotLimit.Value = forms.longlimit
        SignalLimit.Value = forms.lowSignal

        CheckBox1.Checked = forms.raw
        CheckBox2.Checked = forms.cor
        CheckBox3.Checked = forms.Points
        CheckBox4.Checked = forms.Signal
        CheckBox5.Checked = forms.traced
        CheckBox6.Checked = forms.maxdev
        CheckBox8.Checked = forms.Notes
        CheckBoxDimensionsShow.Checked = forms.dimensions
        CheckBox7.Checked = forms.scannerPos
        NumericUpDown2.Value = forms.dimscale

        ' A value at or above the control's Maximum falls back to 15 mm in the current unit, for
        ' example 15/25.4 ≈ 0.59 in inches.
        If forms.tracelinemaxdist < TraceLinesMaxDistNUP.Maximum Then
            TraceLinesMaxDistNUP.Value = forms.tracelinemaxdist
        Else
            TraceLinesMaxDistNUP.Value = 15 * gbUnitsDivision
        End If
        ' A zero distance, as in a settings record without this value, is reset to the 15 mm
        ' default.
        If forms.tracelinemaxdist = 0 Then
            TraceMaxDist = 15
            TraceLinesMaxDistNUP.Value = TraceMaxDist * gbUnitsDivision
        End If
        ' TraceMaxDist is kept in millimetres, for example 0.6 inch / (1/25.4) = 15.24.
        TraceMaxDist = CSng(TraceLinesMaxDistNUP.Value) / gbUnitsDivision

        CBOX_LongShot.Checked = forms.ignorelongCheck
        CBOX_IgnoreLowSignal.Checked = forms.ignorelowSignal
        ' This runs last. Callers switch to the saved unit first, so the values above, already in
        ' that unit, are not rescaled here.
        changeUnits(forms.Units)
    End Sub

    Public Sub CropVisibleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CropVisibleToolStripMenuItem.Click
        Dim xc1, xc2, yc1, yc2 As Single
        Dim flag, flag2 As Boolean
        ' Pixels 1 and Width-1 / Height-1 are taken as the visible corners and converted to
        ' drawing coordinates.
        xc1 = transScrToRealX(1)
        xc2 = transScrToRealX(PictureBox1.Width - 1)
        yc1 = transScrToRealy(1, 0)
        yc2 = transScrToRealy(PictureBox1.Height - 1, 0)

        ' The undo snapshot is taken before any selection flag changes, so the whole crop can be
        ' undone.
        SaveForUndo(True)

        ' Min/Max puts the box in order whichever way the screen-to-drawing transform runs.
        cropx1 = Math.Min(xc1, xc2)
        cropx2 = Math.Max(xc1, xc2)
        cropy1 = Math.Min(yc1, yc2)
        cropy2 = Math.Max(yc1, yc2)

        ' Index 0 of Sets is skipped, as everywhere else.
        For iset = 1 To Sets.GetUpperBound(0)
            CheckBox3.Checked = True
            'actual points are used. So the scannerpos is irrelevant
            For i = 0 To myub(Sets(iset).pc)

                ' A point counts as outside if either its pr or its pc coordinate is outside the
                ' box.
                flag = Sets(iset).pr(i).X < cropx1 OrElse Sets(iset).pr(i).X > cropx2 OrElse Sets(iset).pr(i).Y < cropy1 OrElse Sets(iset).pr(i).Y > cropy2
                flag2 = Sets(iset).pc(i).X < cropx1 OrElse Sets(iset).pc(i).X > cropx2 OrElse Sets(iset).pc(i).Y < cropy1 OrElse Sets(iset).pc(i).Y > cropy2
                ' Points of hidden sets are deselected, so the deletion leaves them untouched.
                If (flag Or flag2) And Sets(iset).visible Then
                    Sets(iset).pr(i).selected = True
                    Sets(iset).pc(i).selected = True
                Else
                    Sets(iset).pr(i).selected = False
                    Sets(iset).pc(i).selected = False
                End If
            Next
        Next
        DrawPicture(Nothing, 0, 0)
        ' Deletion acts on the selected flags set in the loop above.
        DeleteSelectedPoints()
        MsgBox(My.Resources.PointsOutsideTheScreenAreaAreDeleted)
    End Sub

    Private Sub DebButton6_Click(sender As Object, e As EventArgs) Handles DebButton6.Click

        For isets = 0 To Sets.GetUpperBound(0)

            DebugWriteSetsTRPCToFileForACAD("Traced")
        Next
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        My.Forms.FormReleasesOverview.ShowDialog()
    End Sub

    ''' <summary>
    ''' One handler serves both the DXF settings and the Options menu items. Using disposes the
    ''' dialog when it closes.
    ''' </summary>
    Private Sub DXFSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DXFSettingsToolStripMenuItem.Click, OptionsToolStripMenuItem.Click

        Using f As New DXFSettings
            f.ShowInTaskbar = False
            f.TopMost = True
            f.ShowDialog(Me)
        End Using

    End Sub

    Private Sub SaveProjectAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveProjectAsToolStripMenuItem.Click

        SaveFileDialog1.Filter = "DAT Files (*.dat)|*.dat"

        ' Falls back to the Documents folder when the remembered folder no longer exists.
        If Not Directory.Exists(My.Settings.LastUsedPath) Then
            SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Else
            SaveFileDialog1.InitialDirectory = My.Settings.LastUsedPath
        End If

        SaveFileDialog1.Title = My.Resources.SelectSettingsFileName

        ' Offers the current project's base name with a .dat extension.
        SaveFileDialog1.FileName = Path.GetFileNameWithoutExtension(SavedFileName) & ".dat"

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            SavedFileName = SaveFileDialog1.FileName
            ' Only a confirmed dialog updates the remembered folder and the recent-files list, and
            ' then the project is written.
            My.Settings.LastUsedPath = Path.GetDirectoryName(SaveFileDialog1.FileName)
            AddRecentFile(SavedFileName)
            SaveFullProjectToFile(SavedFileName, True)

        End If

    End Sub

    Private Sub NumericCAL0_ValueChanged(sender As Object, e As EventArgs) Handles NumericCAL0.ValueChanged

        ' Before any data is loaded Sets is Nothing, so nothing is rebuilt or drawn.
        If Not IsNothing(Sets) Then
            BuildData(True)
            DrawPicture(Nothing, 0, 0)
        End If
    End Sub

    Private Sub NumIncrementMove_ValueChanged(sender As Object, e As EventArgs) Handles NumIncrementMove.ValueChanged
        ' Keeps the step size of both move spinners equal to the chosen move increment.
        NumericUpDown1.Increment = NumIncrementMove.Value
        NumericUpDown3.Increment = NumIncrementMove.Value
    End Sub

    Private Sub RenameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem.Click
        Dim lvit As ListViewItem

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' When several items are selected, the last one in the selection is renamed.
        lvit = ListView1.SelectedItems(ListView1.SelectedItems.Count - 1)
        Dim frmRename As New RenameForm
        frmRename.Label2.Text = lvit.Text
        ' The item's own name is left out, so the form compares the new name only against the
        ' other sets.
        frmRename.ExistingNames = ListView1.Items _
        .Cast(Of ListViewItem) _
        .Select(Function(it) it.Text) _
        .Where(Function(t As String) t <> lvit.Text) _
        .ToList

        If frmRename.ShowDialog() = DialogResult.OK Then
            Dim newname As String = frmRename.TextBox1.Text.Trim
            Dim index As Integer = lvit.Index
            ' The list index is 0-based and Sets starts at 1, hence index + 1.
            Sets(index + 1).name = newname
            ListView1.Items(index).Text = newname
        End If
        frmRename.Dispose()
    End Sub

    ''' <summary>
    ''' Same steps as the handler above, for the second rename menu item.
    ''' </summary>
    Private Sub RenameToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem1.Click
        Dim lvit As ListViewItem

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        lvit = ListView1.SelectedItems(ListView1.SelectedItems.Count - 1)
        Dim frmRename As New RenameForm
        frmRename.Label2.Text = lvit.Text
        frmRename.ExistingNames = ListView1.Items _
        .Cast(Of ListViewItem) _
        .Select(Function(it) it.Text) _
        .Where(Function(t As String) t <> lvit.Text) _
        .ToList

        If frmRename.ShowDialog() = DialogResult.OK Then
            Dim newname As String = frmRename.TextBox1.Text.Trim
            Dim index As Integer = lvit.Index
            Sets(index + 1).name = newname
            ListView1.Items(index).Text = newname
        End If
        frmRename.Dispose()
    End Sub

    Private Sub ColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ColorToolStripMenuItem.Click
        Dim f As New ScanColorForm
        f.ShowDialog()
        f.Dispose()
    End Sub

    Private Sub ColorsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ColorsToolStripMenuItem.Click
        Dim f As New ScanColorForm
        f.ShowDialog()
        f.Dispose()
    End Sub

    Public Function isSelected(iset As Integer) As Boolean
        ' nselsets is the last used index of SelectedSet and is -1 when nothing is selected, so
        ' the loop is then skipped.
        For i = 0 To nselsets
            If SelectedSet(i) = iset Then Return True
        Next
        Return False
    End Function

    Public Sub CropDrawingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CropDrawingToolStripMenuItem.Click
        ' myub returns the upper bound, so a result above 0 means at least one set past the unused
        ' index 0.
        If myub(Sets) > 0 Then
            ' Only switches to crop mode and prompts. The label asks the user to mark the area
            ' with left clicks and press space.
            ActionStage = CropArea
            SaveForUndo(True)

            Label6.Text = My.Resources.SelectCropAreaUsingLeftClickAndPressSpaceWhenReady
            DefineBoundariesFromLines(False)
            DrawPicture(Nothing, 0, 0)
        Else
            MsgBox(My.Resources.LoadAFileFirst)
        End If
    End Sub

    Public Sub changeUnits(unitsnew As String)
        ' factorChange holds the old factor. It is 0 before any unit has been set, which marks the
        ' first call.
        Dim factorChange As Single = Me.gbUnitsDivision
        ' Cancels any interactive action in progress and hides the move controls before the
        ' controls are reconfigured.
        ResetActionStage()
        Select Case unitsnew
            Case "mm"
                gbUnitsDivision = 1

                LongShotLimit.Increment = 500
                TraceLinesMaxDistNUP.Increment = 1
                TraceLinesMaxDistNUP.DecimalPlaces = 0

                NumIncrementMove.Increment = 1
                NumIncrementMove.DecimalPlaces = 0
                ' On the first call the increment is only defaulted if it rounds to 0. Otherwise
                ' it is rescaled, for example 0.2 inch × 1 / (1/25.4) ≈ 5.08 mm.
                If factorChange = 0 Then
                    If Math.Round(NumIncrementMove.Value) = 0 Then
                        NumIncrementMove.Value = 5
                    End If
                Else
                    NumIncrementMove.Value = CSng(NumIncrementMove.Value) * gbUnitsDivision / factorChange
                End If

                NumericUpDown1.DecimalPlaces = 1
                NumericUpDown3.DecimalPlaces = 1
                NumericUpDown1.Increment = NumIncrementMove.Value
                NumericUpDown3.Increment = NumIncrementMove.Value

                DecimalPlaces = 0
                UnitsUsed = "mm"
            Case "inch"
                gbUnitsDivision = 1 / 25.4
                LongShotLimit.Increment = 20
                TraceLinesMaxDistNUP.Increment = 0.05
                TraceLinesMaxDistNUP.DecimalPlaces = 3

                UnitsUsed = "inch"
                Me.NumIncrementMove.Increment = 0.05
                NumIncrementMove.DecimalPlaces = 2
                If factorChange = 0 Then
                    If Math.Round(NumIncrementMove.Value) = 0 Then
                        NumIncrementMove.Value = 5 * gbUnitsDivision
                    End If
                Else
                    ' Example mm to inch: 5 × (1/25.4) / 1 ≈ 0.197 inch.
                    NumIncrementMove.Value = CSng(NumIncrementMove.Value) * gbUnitsDivision / factorChange
                End If

                NumericUpDown1.Increment = NumIncrementMove.Value
                NumericUpDown1.DecimalPlaces = 3
                DecimalPlaces = 3
                NumericUpDown3.Increment = NumIncrementMove.Value
                NumericUpDown3.DecimalPlaces = 3
            Case "cm"
                gbUnitsDivision = 1 / 10
                LongShotLimit.Increment = 50
                TraceLinesMaxDistNUP.Increment = 0.1
                TraceLinesMaxDistNUP.DecimalPlaces = 1

                UnitsUsed = "cm"
                DecimalPlaces = 1
                Me.NumIncrementMove.Increment = 0.1
                NumIncrementMove.DecimalPlaces = 1
                If factorChange = 0 Then
                    If Math.Round(NumIncrementMove.Value) = 0 Then
                        ' 0.1 cm equals the 1 mm step used by the other defaults for small values.
                        NumIncrementMove.Value = 0.1
                    End If
                Else
                    NumIncrementMove.Value = CSng(NumIncrementMove.Value) * gbUnitsDivision / factorChange
                End If

                NumericUpDown1.Increment = NumIncrementMove.Value
                NumericUpDown1.DecimalPlaces = 1
                NumericUpDown3.Increment = NumIncrementMove.Value
                NumericUpDown3.DecimalPlaces = 1
            Case "m"
                gbUnitsDivision = 1 / 1000
                LongShotLimit.Increment = 1
                TraceLinesMaxDistNUP.Increment = 0.001
                TraceLinesMaxDistNUP.DecimalPlaces = 3
                DecimalPlaces = 3
                UnitsUsed = "m"
                Me.NumIncrementMove.Increment = 0.001
                NumIncrementMove.DecimalPlaces = 3
                If factorChange = 0 Then
                    If Math.Round(NumIncrementMove.Value) = 0 Then
                        ' 10 × 0.001 gives a 0.01 m default.
                        NumIncrementMove.Value = 10 * gbUnitsDivision
                    End If
                Else
                    NumIncrementMove.Value = CSng(NumIncrementMove.Value) * gbUnitsDivision / factorChange
                End If

                NumericUpDown1.Increment = NumIncrementMove.Value
                NumericUpDown1.DecimalPlaces = 3
                NumericUpDown3.Increment = NumIncrementMove.Value
                NumericUpDown3.DecimalPlaces = 3

            ' Any unrecognised unit string falls back to millimetres, and UnitsUsed records "mm".
            Case Else
                gbUnitsDivision = 1
                LongShotLimit.Increment = 500
                TraceLinesMaxDistNUP.Increment = 1
                TraceLinesMaxDistNUP.DecimalPlaces = 0
                NumIncrementMove.Increment = 1
                NumIncrementMove.DecimalPlaces = 0
                If factorChange = 0 Then
                    If Math.Round(NumIncrementMove.Value) = 0 Then
                        NumIncrementMove.Value = 5
                    End If
                Else
                    NumIncrementMove.Value = CSng(NumIncrementMove.Value) * gbUnitsDivision / factorChange
                End If

                NumericUpDown1.DecimalPlaces = 1
                NumericUpDown3.DecimalPlaces = 1
                NumericUpDown1.Increment = NumIncrementMove.Value
                NumericUpDown3.Increment = NumIncrementMove.Value

                DecimalPlaces = 0
                UnitsUsed = "mm"

        End Select

        LabelUnits.Text = My.Resources.Units & " " & UnitsUsed
        Label8.Text = UnitsUsed
        Dim newtr As Single
        ' The threshold sits just below the metre factor 0.001, so every real unit passes and only
        ' the first call, with factor 0, skips rescaling.
        If factorChange > 0.0009 Then

            ' Rescaling goes through millimetres, value / old × new, for example 15 mm to cm gives
            ' 15 / 1 × 0.1 = 1.5.
            newtr = CSng(TraceLinesMaxDistNUP.Value) / factorChange * gbUnitsDivision
            If newtr < TraceLinesMaxDistNUP.Maximum Then
                TraceLinesMaxDistNUP.Value = newtr
            Else
                TraceLinesMaxDistNUP.Value = 15 * gbUnitsDivision
            End If

            ' CLng rounds to a whole number, so 10000 mm becomes 10 m, and going back gives 10 /
            ' 0.001 = 10000 mm. The result is capped at 15000.
            Dim newull As Long = CLng(CSng(LongShotLimit.Value) / factorChange * gbUnitsDivision)
            If newull < 15000 Then
                LongShotLimit.Value = newull

            Else
                LongShotLimit.Value = 15000
            End If

        End If

        ' Dimension labels are rebuilt only when the factor really changed. Each text is distance
        ' × factor rounded to DecimalPlaces, for example 1234.5 mm in inches is 48.6024, shown as
        ' 48.602.
        If factorChange <> gbUnitsDivision Then
            If Not IsNothing(ManualDimensions) Then
                For i = 0 To ManualDimensions.GetUpperBound(0)
                    ManualDimensions(i).text = MyCstr(Math.Round(ManualDimensions(i).distance * gbUnitsDivision, DecimalPlaces))

                Next


            End If
            If Not IsNothing(Sets) Then
                'recalculate all distances
                For iset As Integer = 1 To Sets.GetUpperBound(0)

                    If Not IsNothing(Sets(iset).DimR) Then
                        For Each st As StDimension In Sets(iset).DimR
                            st.text = MyCstr(Math.Round(st.distance * gbUnitsDivision, DecimalPlaces))

                        Next
                        For Each st As StDimension In Sets(iset).DimC
                            st.text = MyCstr(Math.Round(st.distance * gbUnitsDivision, DecimalPlaces))

                        Next
                    End If
                Next
            End If
            ' Redraws so the new dimension texts appear.
            DrawPicture(Nothing, 0, 0)

        End If
    End Sub

    ''' <summary>
    ''' Returns -1 for Nothing or an empty array, so "For i = 0 To myub(x)" then runs zero times.
    ''' </summary>
    Public Function myub(Of T)(arr() As T) As Integer
        If arr Is Nothing OrElse arr.Length = 0 Then Return -1
        Return arr.GetUpperBound(0)
    End Function

    Public Function getNamesOfSelectedsets() As String
        ' Names are joined with commas and no spaces. "No set" is returned when the selection is
        ' empty.
        If nselsets = -1 Then Return "No set"

        Dim strr As String = Sets(SelectedSet(0)).name
        For i = 1 To nselsets
            strr &= "," & Sets(SelectedSet(i)).name
        Next
        Return strr

    End Function

    ''' <summary>
    ''' The line is a1·x + b1·y + c1 = 0, and each point's perpendicular distance is |a·x + b·y + c|
    ''' / √(a² + b²). For example, a=3, b=4, c=0 and the point (3,4) give 25/5 = 5. The point range
    ''' comes from tlin.first and tlin.last.
    ''' </summary>
    Public Function AverDistanceFromLine(tlin As MyLine, GlobG() As MyPoint, iend As Integer, istart As Integer) As Single
        'calculates the average of the distances of all points to the linear fit

        Dim GlobGX As Single
        Dim GlobGY As Single
        Dim di As Single
        Dim ilast, ifirst As Integer
        Dim a, b, c As Single

        a = tlin.a1
        b = tlin.b1
        c = tlin.c1

        di = Math.Sqrt(a * a + b * b)
        ifirst = tlin.first
        ilast = tlin.last
        AverDistanceFromLine = 0
        For i = ifirst To ilast
            GlobGX = GlobG(i).X
            GlobGY = GlobG(i).Y
            AverDistanceFromLine = AverDistanceFromLine + Math.Abs(a * GlobGX + b * GlobGY + c) / di

        Next

        ' Dividing by last − first + 1 averages over the points actually summed.
        AverDistanceFromLine = AverDistanceFromLine / (tlin.last - tlin.first + 1)

    End Function

    Public Sub listview1UpdateHighilight()
        ' SelectedSet holds set indices, and list item k stands for set k+1. The method returns
        ' when nothing is selected or when the first selected set has no list item.
        If nselsets < 0 OrElse SelectedSet(0) - 1 > ListView1.Items.Count - 1 Then Exit Sub
        ' The flag is raised while items are toggled, so code that checks it can ignore the
        ' resulting selection events. It is lowered again afterwards.
        dontDoSelectionChangeEvent = True
        For it = 0 To ListView1.Items.Count - 1

            ListView1.Items(it).Selected = False
        Next
        For isel = 0 To nselsets

            ListView1.Items(SelectedSet(isel) - 1).Selected = True
        Next
        dontDoSelectionChangeEvent = False
        ListView1.Update()
    End Sub

    Public Sub CleanTempFolder()
        If Directory.Exists(undofolder) Then
            Dim filetodelete As String
            ' Only files matching Undo*.dat are removed. A file that cannot be deleted is skipped
            ' silently and stays behind.
            Dim allTempFiles() As String = Directory.GetFiles(undofolder, "Undo*.dat")
            For Each filetodelete In allTempFiles
                Try
                    If File.Exists(filetodelete) Then
                        File.Delete(filetodelete)
                    End If
                Catch ex As Exception

                End Try

            Next

        Else
            ' Without the folder there is nothing to clean, so it is created for later undo files.
            Directory.CreateDirectory(undofolder)

        End If
    End Sub

    Public Sub ShowMovePerpendicularControlsAndLabel()
        PictureBox2.Visible = True
        PictureBox3.Visible = True
        NumericUpDown1.Visible = True
        NumericUpDown3.Visible = True
        ' Both move distances start at 0 each time the controls are shown.
        NumericUpDown3.Value = 0
        NumericUpDown1.Value = 0
        Label2.Visible = True
        NumIncrementMove.Visible = True
        Label6.Text = My.Resources.MovePerpendicularEnterDistance
    End Sub

    ''' <summary>
    ''' Passing False keeps the current prompt in Label6.
    ''' </summary>
    Public Sub HideMovePerpendicularControlsAndLabel(Optional cleanLabel6 As Boolean = True)
        PictureBox2.Visible = False
        PictureBox3.Visible = False
        NumericUpDown1.Visible = False
        NumericUpDown3.Visible = False
        If cleanLabel6 Then
            Label6.Text = ""
        End If
        Label2.Visible = False
        NumIncrementMove.Visible = False
    End Sub


    ''' <summary>
    ''' Sets the idle state, hides the move-perpendicular controls and clears the prompt.
    ''' </summary>
    Public Sub ResetActionStage()
        ActionStage = Idle
        HideMovePerpendicularControlsAndLabel(True)
        Label6.Text = ""
    End Sub

    Private Sub BTN_Merge_Click(sender As Object, e As EventArgs) Handles BTN_Merge.Click
        MergeVisibleSets()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
