' Geometry helpers, DXF export, a file-based undo/redo ring, point and set picking, set
' visibility, rotation and language switching for the main form, all working on the shared Sets
' array. Most loops treat Sets as 1-based: index 0 is skipped, and ListView item i stands for
' Sets(i + 1). SelectedSet(0..nselsets) lists the chosen set indices, and nselsets = -1 means
' nothing is selected. Editing actions call SaveForUndo before they change Sets, so each undo slot
' holds the state from just before that edit. Afterwards BuildDataSet or BuildData recomputes the
' derived points, and DrawPicture repaints.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Permissions
Imports System.Globalization
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.Drawing.Imaging


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the area of the quadrilateral between two segments where each overlaps the other's
    ''' span, or 0 when the four endpoint tests do not find exactly two endpoints. For example, with
    ''' l2 from (0,0) to (10,0), l1 from (2,3) to (6,3), and perpendicular feet as projections, both
    ''' ends of l1 are found and neither end of l2 is, so the area is 12.
    ''' </summary>
    Function EmbadoEpikalipsis(l1 As MyLine, l2 As MyLine) As Single

        ' mylines is indexed 1 and 2 so that a found point's Signal (1 or 2) directly names the
        ' line it was projected onto.
        Dim mylines(2) As MyLine
        mylines(1) = l1
        mylines(2) = l2
        Dim g(3) As MyPoint
        Dim gindex As Integer = -1
        Dim pr1 As MyPoint
        Dim pr2 As MyPoint


        pr1 = ProjectPointToMyLine(l1.x1, l1.y1, l2)
        pr2 = ProjectPointToMyLine(l1.x2, l1.y2, l2)
        Dim ldis As Single
        Dim l1pr As Single
        Dim l2pr As Single

        l1pr = Distance(pr1.X, pr1.Y, l2.x1, l2.y1)
        l2pr = Distance(pr1.X, pr1.Y, l2.x2, l2.y2)
        ldis = Distance(l2.x1, l2.y1, l2.x2, l2.y2)

        ' An endpoint counts as lying over the other segment when its projection is closer than
        ' the segment's length to both ends of that segment. Because the test is strict, a
        ' projection that lands exactly on an end is not counted.
        If l1pr < ldis And l2pr < ldis Then
            gindex += 1
            g(gindex).X = l1.x1
            g(gindex).Y = l1.y1
            ' Signal 2 records that this l1 endpoint lies over l2, so mylines(2) is the line to
            ' project it back onto later.
            g(gindex).Signal = 2
        End If

        l1pr = Distance(pr2.X, pr2.Y, l2.x1, l2.y1)
        l2pr = Distance(pr2.X, pr2.Y, l2.x2, l2.y2)


        If l1pr < ldis And l2pr < ldis Then
            gindex += 1
            g(gindex).X = l1.x2
            g(gindex).Y = l1.y2
            g(gindex).Signal = 2
        End If


        ' The same test is repeated the other way: l2's endpoints are checked against l1 and
        ' tagged with Signal 1.
        pr1 = ProjectPointToMyLine(l2.x1, l2.y1, l1)
        pr2 = ProjectPointToMyLine(l2.x2, l2.y2, l1)

        l1pr = Distance(pr1.X, pr1.Y, l1.x1, l1.y1)
        l2pr = Distance(pr1.X, pr1.Y, l1.x2, l1.y2)
        ldis = Distance(l1.x1, l1.y1, l1.x2, l1.y2)


        If l1pr < ldis And l2pr < ldis Then
            gindex += 1
            g(gindex).X = l2.x1
            g(gindex).Y = l2.y1
            g(gindex).Signal = 1
        End If

        l1pr = Distance(pr2.X, pr2.Y, l1.x1, l1.y1)
        l2pr = Distance(pr2.X, pr2.Y, l1.x2, l1.y2)

        If l1pr < ldis And l2pr < ldis Then
            gindex += 1
            g(gindex).X = l2.x2
            g(gindex).Y = l2.y2
            g(gindex).Signal = 1
        End If



        ' gindex = 1 means exactly two endpoints were found. With one, three or four found, the
        ' result is 0.
        If gindex = 1 Then
            ' When both found points come from the same segment, that segment lies within the
            ' other. The polygon is then both points followed by their projections in reverse
            ' order, so the quadrilateral does not cross itself.
            If g(0).Signal = g(1).Signal Then
                g(2) = ProjectPointToMyLine(g(1).X, g(1).Y, mylines(g(1).Signal))
                g(3) = ProjectPointToMyLine(g(0).X, g(0).Y, mylines(g(0).Signal))

            Else
                g(2) = g(1).Clone
                g(1) = ProjectPointToMyLine(g(0).X, g(0).Y, mylines(g(0).Signal))
                g(3) = ProjectPointToMyLine(g(2).X, g(2).Y, mylines(g(2).Signal))
            End If


            ' In the example the points are (2,3), (6,3), (6,0), (2,0), and the only non-zero
            ' trapezoid term is (6-2)*(3+3)/2 = 12.
            EmbadoEpikalipsis = SignedPolygonArea(g)
        Else
            EmbadoEpikalipsis = 0
        End If

    End Function


    ''' <summary>
    ''' Computes the polygon area with the trapezoid (shoelace) sum and returns its absolute value,
    ''' so the vertex winding does not matter.
    ''' </summary>
    Function SignedPolygonArea(points As MyPoint()) As Single
        ' Add the first point to the end.
        Dim num_points As Integer = points.Length
        ' The array reference is passed ByVal, and ReDim Preserve gives the parameter a new array
        ' one element longer. The caller's array keeps its original length.
        ReDim Preserve points(num_points)
        points(num_points) = points(0)

        ' Get the areas.
        Dim area As Single = 0
        For i As Integer = 0 To num_points - 1
            area +=
                (points(i + 1).X - points(i).X) *
                (points(i + 1).Y + points(i).Y) / 2
        Next i

        ' Return the result.
        Return Math.Abs(area)
    End Function

    ''' <summary>
    ''' Builds the lines of a command-line text script: the text command with the justify option set
    ''' to middle, the insertion point, height 55, rotation 0, and then the string itself.
    ''' </summary>
    Public Function DebugWriteTextACAD(ByVal str As String, ByVal x As Single, ByVal y As Single) As String

        Dim str1 As String

        str1 = "-text" + Environment.NewLine
        str1 = str1 + "j" + Environment.NewLine
        str1 = str1 + "m" + Environment.NewLine
        ' The coordinates are formatted with the current culture, so the decimal separator follows
        ' the user's regional settings.
        str1 = str1 + x.ToString + "," + y.ToString + Environment.NewLine
        str1 = str1 + "55" + Environment.NewLine
        str1 = str1 + "0" + Environment.NewLine
        str1 = str1 + str + Environment.NewLine

        Return str1

    End Function
    ''' <summary>
    ''' Builds the command lines that draw a circle from a centre point and a radius.
    ''' </summary>
    Public Function DebugWriteCircleToACAD(ByVal x As Single, ByVal y As Single, ByVal r As Single) As String

        Dim str1 As String

        str1 = "circle" + Environment.NewLine
        str1 = str1 + x.ToString + "," + y.ToString + Environment.NewLine
        str1 = str1 + r.ToString + Environment.NewLine

        Return str1

    End Function
    ''' <summary>
    ''' Decides whether two segments from different sets run side by side. They must have similar
    ''' directions, lie close to one line, and each must overlap the other's span at exactly two
    ''' endpoints.
    ''' </summary>
    Function LinesAreAdjacent(l1 As MyLine, l2 As MyLine) As Boolean

        Dim pt As MyPoint
        Dim a1 As Single, a2 As Single
        Dim Ax As Single
        Dim mylines(2) As MyLine
        Dim lineadjacent As Boolean = False
        Dim g(3) As MyPoint
        Dim gindex As Integer = -1
        Dim pr1 As MyPoint
        Dim pr2 As MyPoint
        mylines(1) = l1
        mylines(2) = l2

        ' Segments that belong to the same set are never reported as adjacent.
        If mylines(1).inset <> mylines(2).inset Then

            ' The angles come from Atan2, so direction matters. Two segments drawn in opposite
            ' directions differ by about pi and do not pass the tolerance test below.
            a1 = Math.Atan2(mylines(1).y2 - mylines(1).y1, mylines(1).x2 - mylines(1).x1)
            a2 = Math.Atan2(mylines(2).y2 - mylines(2).y1, mylines(2).x2 - mylines(2).x1)

            ' Ax is the angle from l1's start to l2's end. It must also be close to l1's angle,
            ' which keeps l2 roughly in line with l1.
            Ax = Math.Atan2(mylines(2).y2 - mylines(1).y1, mylines(2).x2 - mylines(1).x1)

            'paneretis an eiani idies oi gonies twn grammwn kai i mesi pou tous enwnei einai idia toute
            If Math.Abs(a1 - a2) < 0.087 And Math.Abs(Ax - a1) < 0.174 Then
                'second check if the lines lie on the same pencils 
                pt = ProjectPointToMyLine(mylines(2).x1, mylines(2).y1, mylines(1))
                ' l2's start must lie within 40 units, measured perpendicularly through the
                ' projection, of l1's line.
                If Distance(pt.X, pt.Y, mylines(2).x1, mylines(2).y1) < 40 Then

                    ' This uses the same endpoint-over-segment test as EmbadoEpikalipsis. The
                    ' segments count as adjacent only when the count of found endpoints is exactly
                    ' two.
                    pr1 = ProjectPointToMyLine(l1.x1, l1.y1, l2)
                    pr2 = ProjectPointToMyLine(l1.x2, l1.y2, l2)
                    Dim ldis As Single
                    Dim l1pr As Single
                    Dim l2pr As Single

                    l1pr = Distance(pr1.X, pr1.Y, l2.x1, l2.y1)
                    l2pr = Distance(pr1.X, pr1.Y, l2.x2, l2.y2)
                    ldis = Distance(l2.x1, l2.y1, l2.x2, l2.y2)

                    If l1pr < ldis And l2pr < ldis Then
                        gindex += 1
                        g(gindex).X = l1.x1
                        g(gindex).Y = l1.y1
                        g(gindex).Signal = 2
                    End If

                    l1pr = Distance(pr2.X, pr2.Y, l2.x1, l2.y1)
                    l2pr = Distance(pr2.X, pr2.Y, l2.x2, l2.y2)


                    If l1pr < ldis And l2pr < ldis Then
                        gindex += 1
                        g(gindex).X = l1.x2
                        g(gindex).Y = l1.y2
                        g(gindex).Signal = 2
                    End If


                    pr1 = ProjectPointToMyLine(l2.x1, l2.y1, l1)
                    pr2 = ProjectPointToMyLine(l2.x2, l2.y2, l1)

                    l1pr = Distance(pr1.X, pr1.Y, l1.x1, l1.y1)
                    l2pr = Distance(pr1.X, pr1.Y, l1.x2, l1.y2)
                    ldis = Distance(l1.x1, l1.y1, l1.x2, l1.y2)


                    If l1pr < ldis And l2pr < ldis Then
                        gindex += 1
                        g(gindex).X = l2.x1
                        g(gindex).Y = l2.y1
                        g(gindex).Signal = 1
                    End If

                    l1pr = Distance(pr2.X, pr2.Y, l1.x1, l1.y1)
                    l2pr = Distance(pr2.X, pr2.Y, l1.x2, l1.y2)

                    If l1pr < ldis And l2pr < ldis Then
                        gindex += 1
                        g(gindex).X = l1.x2
                        g(gindex).Y = l1.y2
                        g(gindex).Signal = 1
                    End If


                    ' Two hits is the same condition under which EmbadoEpikalipsis returns a
                    ' non-zero overlap area.
                    If gindex = 1 Then

                        lineadjacent = True

                    End If
                End If

            End If


        End If
        LinesAreAdjacent = lineadjacent

    End Function


    Public Sub ExportDXF_Click(sender As Object, e As EventArgs) Handles ExportDXF.Click

        ' The suggested name comes from the last opened project file. The extension is removed
        ' again below, and the dialog filter supplies .dxf.
        Dim defaultFileName = Path.GetFileNameWithoutExtension(pathLast) & ".dxf"

        SaveFileDialog1.FileName = Path.GetFileNameWithoutExtension(defaultFileName)
        SaveFileDialog1.Title = My.Resources.ChooseDXFName

        ' The last folder is used only if it still exists. Otherwise the dialog falls back to the
        ' user's Documents folder.
        If Not Directory.Exists(My.Settings.LastUsedPath) Then
            SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Else
            SaveFileDialog1.InitialDirectory = My.Settings.LastUsedPath
        End If

        SaveFileDialog1.Filter = "DXF Files (*.dxf)|*.dxf"

        If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
            ' The chosen folder is remembered before the export runs, so it is kept even if the
            ' write is then refused because the file is locked.
            My.Settings.LastUsedPath = Path.GetDirectoryName(SaveFileDialog1.FileName)
            ExportDXFToFile(SaveFileDialog1.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Writes the visible sets to fileName, as File > Export DXF... does once its dialog is
    ''' answered.
    ''' </summary>
    Public Sub ExportDXFToFile(fileName As String)

        Dim txt As String
        Dim utf8WithoutBomNoEmitter As UTF8Encoding = New UTF8Encoding(False)
        ' Element 0 is left unset so the included sets start at index 1, the same convention Sets
        ' uses. Hidden sets are left out of the file.
        Dim IncludedSets(0) As SetsOfData
        Dim setIndex As Integer = 0
        For ind = 1 To myub(Sets)
            If Sets(ind).visible Then
                setIndex += 1
                ReDim Preserve IncludedSets(setIndex)
                IncludedSets(setIndex) = Sets(ind).Clone
            End If
        Next
        ' The drawing extents pmin and pmax are passed along with the sets. They are not
        ' recomputed for the visible subset.
        txt = GenerateDXF(pmin.X, pmax.X, pmin.Y, pmax.Y, IncludedSets)
        If Not IsFileInUse(fileName) Then
            ' The file is written as UTF-8 without a byte order mark. The False argument
            ' overwrites an existing file rather than appending to it.
            My.Computer.FileSystem.WriteAllText(fileName, txt, False, utf8WithoutBomNoEmitter)
        Else
            MsgBox(fileName & My.Resources.IsLockedByAnotherApplication)
        End If

    End Sub

    Function IsFileInUse(ByVal sFile As String) As Boolean

        '/ Returns True if File is in use or is read only, False if write access is available.
        '/ Useful to check before attempting to overwrite a file which may be in use.
        '/ Note - don't use to check before attempting to open a file, just attempt to open
        '/ the file and process the exception if it is in use.

        If My.Computer.FileSystem.FileExists(sFile) Then

            Try
                ' Opening with FileShare.None and ReadWrite fails if any other handle is open or
                ' if the file is read-only. The stream is closed immediately because it is used
                ' only as a probe.
                Using f As New FileStream(sFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using

            Catch ex As Exception
                Return True    '/ File is read only or is in use by another application
            End Try

            Return False     '/ Read/Write access is available to this file

        Else
            Return False     '/ File does not yet exist
        End If

    End Function


    Private Sub CBOX_LongShot_CheckedChanged(sender As Object, e As EventArgs) Handles CBOX_LongShot.CheckedChanged

        ' Sets is Nothing until a project is loaded, so changing the option before that does
        ' nothing.
        If Not IsNothing(Sets) Then
            BuildData(True)
            DrawPicture(Nothing, 0, 0)
        End If

    End Sub

    ''' <summary>
    ''' A new limit value triggers the same full rebuild and redraw as toggling the option.
    ''' </summary>
    Private Sub LongShotLimit_ValueChanged(sender As Object, e As EventArgs) Handles LongShotLimit.ValueChanged

        If Not IsNothing(Sets) Then
            BuildData(True)
            DrawPicture(Nothing, 0, 0)
        End If

    End Sub

    Private Sub BTN_LineToYaxis_Click(sender As Object, e As EventArgs) Handles BTN_LineToYaxis.Click

        ' Sets the click mode. The label tells the user whether the rotation will apply to every
        ' set or only to the selected ones.
        ActionStage = LineToYAxis
        If nselsets = -1 Then
            Label6.Text = My.Resources.SelectTheReferenceLineUsingLeftClickAllSetsWillBeRotated
        Else
            Label6.Text = My.Resources.SelectTheReferenceLineUsingLeftClickOnlySelectedSetsWillBeRotated
        End If

    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        MsgBox("ralleRio Editor App For Windows." & Environment.NewLine &
               "Copyright ralleRio LP" & Environment.NewLine &
               "Version: " & MyAppVersion.ToString() & Environment.NewLine, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "About")

    End Sub

    Private Sub ContentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim websiteURL As String
        ' The help page is chosen by the prefix of the UI culture name, such as "de" from "de-DE".
        ' Any other culture gets the default page.
        Dim cult As String = System.Globalization.CultureInfo.CurrentUICulture.Name

        If cult.StartsWith("it") Then
            websiteURL = "https://help.editorapp.example/it/documentation/applicazione-windows-editor/"
        ElseIf cult.StartsWith("de") Then
            websiteURL = "https://help.editorapp.example/de/documentation/windows-editor-anwendung/"
        ElseIf cult.StartsWith("el") Then
            websiteURL = "https://help.editorapp.example/el/documentation/%ce%b5%cf%86%ce%b1%cf%81%ce%bc%ce%bf%ce%b3%ce%ae-%ce%b5%cf%80%ce%b5%ce%be%ce%b5%cf%81%ce%b3%ce%b1%cf%83%ce%af%ce%b1%cf%82-%cf%84%cf%89%ce%bd-windows/"
        ElseIf cult.StartsWith("fr") Then
            websiteURL = "https://help.editorapp.example/fr/documentation/application-de-lediteur-windows/"
        Else
            websiteURL = "https://help.editorapp.example/documentation/windows-editor-application/"
        End If

        ' Process.Start with a web address opens it in the default browser.
        Process.Start(websiteURL)
    End Sub

    Public Sub UndoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.Click
        ' Passing False means undo steps back one slot and stores the current state in the slot it
        ' leaves.
        LoadForUndo(False)
        ' Idle cancels any pending multi-click action after undo.
        ActionStage = Idle
        HideMovePerpendicularControlsAndLabel(False)
    End Sub


    ''' <summary>
    ''' Writes the whole project to slot file UndoN.dat, where N is UndoIndex, in undofolder. The
    ''' slots form a ring of 300, so after Undo300 the next save overwrites Undo1.
    ''' </summary>
    Public Sub SaveForUndo(Optional ByVal AddIncrement As Boolean = True)

        GetFormSettings()
        ' Nothing is saved before a project exists, and UndoIndex is not advanced in that case.
        If Sets IsNot Nothing Then
            Dim localfilename = Path.Combine(undofolder, "Undo" & UndoIndex.ToString & ".dat")
            If Not Directory.Exists(undofolder) Then
                Directory.CreateDirectory(undofolder)
            End If
            SaveFullProjectToFile(localfilename, False)
            ' AddIncrement False overwrites the current slot without advancing. LoadForUndo relies
            ' on this to keep the undone state where Redo can load it.
            If AddIncrement Then
                UndoIndex += 1
                If UndoIndex > 300 Then UndoIndex = 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restores the previous slot. For example, with UndoIndex 5 it saves the current state into
    ''' Undo5, loads Undo4 and sets UndoIndex to 4. From UndoIndex 1 it wraps to slot 300.
    ''' </summary>
    Public Sub LoadForUndo(Optional ByVal JustLoadWithoutDecrementForSpecialCase As Boolean = False)
        Dim LoadIndex As Integer = UndoIndex
        ' In the special case the current slot is reloaded as is, without stepping back and
        ' without saving.
        If Not JustLoadWithoutDecrementForSpecialCase Then
            LoadIndex -= 1
            If LoadIndex = 0 Then LoadIndex = 300
        End If
        Dim localfilename = Path.Combine(undofolder, "Undo" & LoadIndex.ToString & ".dat")
        If File.Exists(localfilename) Then
            ' The state being undone goes into the current slot, where Redo finds it.
            If Not JustLoadWithoutDecrementForSpecialCase Then SaveForUndo(False)
            openDATFile(localfilename, False, False)
            ' UndoIndex is updated only after a successful load. When the slot file is missing,
            ' the index stays the same and the user is told there is nothing to undo.
            UndoIndex = LoadIndex
            Label6.Text = My.Resources.UndoDoneUndoIndex & UndoIndex
        Else
            MsgBox(My.Resources.NothingToUndo)
        End If
    End Sub


    ''' <summary>
    ''' Loads the slot after UndoIndex, wrapping 300 to 1. It succeeds whenever that slot's file
    ''' exists.
    ''' </summary>
    Public Sub RedoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RedoToolStripMenuItem.Click
        Dim LoadIndex As Integer = UndoIndex
        LoadIndex = LoadIndex + 1
        If LoadIndex > 300 Then LoadIndex = 1
        Dim localfilename = Path.Combine(undofolder, "Undo" & LoadIndex.ToString & ".dat")
        If My.Computer.FileSystem.FileExists(localfilename) Then
            ' A failed load is ignored. UndoIndex and the label are changed only after openDATFile
            ' returns, so on failure they keep their old values.
            Try
                openDATFile(localfilename, False, True)
                UndoIndex = LoadIndex
                DrawPicture(Nothing, 0, 0)
                Label6.Text = My.Resources.RedoDoneIndex & UndoIndex
            Catch ex As Exception

            End Try

        Else
            MsgBox(My.Resources.NothingToRedo)
        End If

    End Sub

    ''' <summary>
    ''' Returns the visible set with the point nearest to (x, y), or -1 if no set is visible. Each
    ''' set's move point (mvx, mvy) is always a candidate. Its pc points count only inside a
    ''' 600-unit box around the click.
    ''' </summary>
    Function GetSelectedSet(ByVal x As Single, ByVal y As Single) As Integer
        Dim bigxmax As Single, bigxmin As Single, bigymin As Single, bigymax As Single
        Dim dis As Single
        Dim disSmallest As Single
        Dim whichstartline As Integer
        Dim set2 As Integer
        bigxmax = x + 600
        bigxmin = x - 600
        bigymax = y + 600
        bigymin = y - 600
        disSmallest = 100000000
        GetSelectedSet = -1

        ' The loop starts at 1, so Sets(0) is never picked.
        For set2 = 1 To Sets.GetUpperBound(0)
            If Sets(set2).visible Then

                'first look for movingpoint ,there areas are big and in this case we consider them as a point
                dis = Distance(Sets(set2).mvx, Sets(set2).mvy, x, y)
                If dis < disSmallest Then
                    disSmallest = dis
                    GetSelectedSet = set2
                End If

                ' The box test rejects far points cheaply before the distance is computed. A point
                ' in a farther set can still win if it is closer than every move point.
                For whichstartline = 0 To Sets(set2).pc.GetUpperBound(0)
                    With Sets(set2).pc(whichstartline)

                        If .X < bigxmax And .X > bigxmin And .Y < bigymax And .Y > bigymin Then

                            dis = Distance(.X, .Y, x, y)
                            If dis < disSmallest Then
                                disSmallest = dis
                                GetSelectedSet = set2
                            End If
                        End If
                    End With
                Next
            End If
        Next

    End Function

    ''' <summary>
    ''' Moves every selected set by (x, y). With nselsets = -1 the loop body does not run, but an
    ''' undo slot is still saved when SaveForUndo1 is True.
    ''' </summary>
    Public Sub MoveSelectedSet(ByVal x As Single, ByVal y As Single, Optional SaveForUndo1 As Boolean = True)

        Dim i As Integer
        If SaveForUndo1 Then SaveForUndo(True)
        For i = 0 To nselsets
            MoveData(Sets(SelectedSet(i)), x, y)
        Next
    End Sub

    Sub clearFromToBase()
        ' Signal -100 marks a point as unset, the same marker the point pickers return when
        ' nothing is found.
        PointToMoveFrom.Signal = -100
        pointToMoveTo.Signal = -100
        Basepoint.Signal = -100

    End Sub

    ''' <summary>
    ''' Clears the selected flag on every pc, pr, trpc and trpr point of every set from index 1 up.
    ''' </summary>
    Sub clearSelectedPoints()

        ' clear and unselect  points

        For ii = 1 To myub(Sets)
            For i = 0 To myub(Sets(ii).trpc)
                Sets(ii).trpc(i).selected = False
            Next
            For i = 0 To myub(Sets(ii).trpr)
                Sets(ii).trpr(i).selected = False
            Next
        Next
        For ii = 1 To myub(Sets)
            For i = 0 To myub(Sets(ii).pc)
                Sets(ii).pc(i).selected = False
            Next
            For i = 0 To Sets(ii).pr.GetUpperBound(0)
                Sets(ii).pr(i).selected = False
            Next

        Next

    End Sub

    ''' <summary>
    ''' Finds the nearest pc point (when CheckBox3 is ticked) or trpc point (when CheckBox5 is
    ''' ticked) among the selected sets only. It marks that point as selected and returns a copy of
    ''' it.
    ''' </summary>
    Function GetSelectedPointFromSelectedSets(ByVal x As Single, ByVal y As Single) As MyPoint

        Dim dis As Single
        Dim dismin As Single
        Dim whichstartline As Integer
        Dim set2 As Integer
        Dim minpoint As MyPoint
        Dim whichpoint1 As Integer, whichsignal As Integer
        Dim nset As Integer
        Dim p1x As Single, p1y As Single

        ' Points outside a 600-unit box around the click are ignored, so a click far from every
        ' point returns Signal -100.
        Dim bignumber As Integer = 600
        dismin = 100000000000.0
        ' Signal -100 in the result means no point was found. A found point is returned with
        ' Signal 100, its set in inset and its array index in indPoint.
        minpoint.Signal = -100

        If CheckBox3.Checked Then

            For set2 = 0 To nselsets


                nset = SelectedSet(set2)
                For whichstartline = 0 To Sets(nset).pc.GetUpperBound(0)
                    p1x = Sets(nset).pc(whichstartline).X
                    p1y = Sets(nset).pc(whichstartline).Y
                    If (x < p1x + bignumber And x > p1x - bignumber) AndAlso (y < p1y + bignumber And y > p1y - bignumber) Then


                        dis = Distance(x, y, Sets(nset).pc(whichstartline).X, Sets(nset).pc(whichstartline).Y)
                        ' Every candidate inside the box is first deselected. Only the final
                        ' winner is marked again below, so at most one point ends up selected by
                        ' this search.
                        Sets(nset).pc(whichstartline).selected = False
                        If dis < dismin Then
                            dismin = dis
                            whichpoint1 = whichstartline
                            whichsignal = 1
                            minpoint = Sets(nset).pc(whichstartline).Clone
                            ' inset is a Byte, so CByte throws an OverflowException for a set
                            ' index above 255.
                            minpoint.inset = CByte(nset)
                            minpoint.indPoint = whichstartline
                            minpoint.Signal = 100
                        End If

                    End If

                Next
            Next
        End If

        ' The trpc search keeps the running minimum from the pc search. When both boxes are
        ' ticked, the nearer point of either kind wins.
        If CheckBox5.Checked Then
            For set2 = 0 To nselsets
                nset = SelectedSet(set2)
                For whichstartline = 0 To Sets(nset).trpc.GetUpperBound(0)
                    p1x = Sets(nset).trpc(whichstartline).X
                    p1y = Sets(nset).trpc(whichstartline).Y
                    If (x < p1x + bignumber And x > p1x - bignumber) AndAlso (y < p1y + bignumber And y > p1y - bignumber) Then


                        dis = Distance(x, y, Sets(nset).trpc(whichstartline).X, Sets(nset).trpc(whichstartline).Y)
                        Sets(nset).trpc(whichstartline).selected = False
                        If dis < dismin Then
                            dismin = dis
                            whichpoint1 = whichstartline
                            whichsignal = 2
                            minpoint = Sets(nset).trpc(whichstartline).Clone
                            minpoint.inset = CByte(nset)
                            minpoint.Signal = 100
                            minpoint.indPoint = whichstartline
                        End If
                    End If

                Next
            Next
        End If


        ' whichsignal tells which array the winner came from. It stays 0 when nothing was found,
        ' and then no flag is set.
        If whichsignal = 1 Then
            Sets(minpoint.inset).pc(whichpoint1).selected = True
        ElseIf whichsignal = 2 Then
            Sets(minpoint.inset).trpc(whichpoint1).selected = True

        End If


        GetSelectedPointFromSelectedSets = minpoint
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

    End Sub

    ''' <summary>
    ''' Works the same way as GetSelectedPointFromSelectedSets but searches every set from index 1.
    ''' Set visibility is not checked.
    ''' </summary>
    Function GetselectedPoint(ByVal x As Single, ByVal y As Single) As MyPoint

        Dim dis As Single
        Dim dismin As Single
        Dim whichstartline As Integer
        Dim set2 As Integer
        Dim minpoint As MyPoint
        Dim whichpoint1 As Integer, whichsignal As Integer
        Dim p1x As Single, p1y As Single

        Dim bignumber As Integer = 600
        dismin = 100000000000.0
        minpoint.Signal = -100

        If CheckBox3.Checked Then

            For set2 = 1 To Sets.GetUpperBound(0)


                For whichstartline = 0 To Sets(set2).pc.GetUpperBound(0)
                    p1x = Sets(set2).pc(whichstartline).X
                    p1y = Sets(set2).pc(whichstartline).Y
                    If (x < p1x + bignumber And x > p1x - bignumber) AndAlso (y < p1y + bignumber And y > p1y - bignumber) Then


                        dis = Distance(x, y, Sets(set2).pc(whichstartline).X, Sets(set2).pc(whichstartline).Y)
                        Sets(set2).pc(whichstartline).selected = False
                        If dis < dismin Then
                            dismin = dis
                            whichpoint1 = whichstartline
                            whichsignal = 1
                            minpoint = Sets(set2).pc(whichstartline).Clone
                            minpoint.inset = CByte(set2)
                            minpoint.indPoint = whichstartline
                            minpoint.Signal = 100
                        End If

                    End If

                Next
            Next
        End If

        ' As above, a trpc point replaces the pc winner only if it is strictly nearer.
        If CheckBox5.Checked Then
            For set2 = 1 To Sets.GetUpperBound(0)


                For whichstartline = 0 To Sets(set2).trpc.GetUpperBound(0)
                    p1x = Sets(set2).trpc(whichstartline).X
                    p1y = Sets(set2).trpc(whichstartline).Y
                    If (x < p1x + bignumber And x > p1x - bignumber) AndAlso (y < p1y + bignumber And y > p1y - bignumber) Then


                        dis = Distance(x, y, Sets(set2).trpc(whichstartline).X, Sets(set2).trpc(whichstartline).Y)
                        Sets(set2).trpc(whichstartline).selected = False
                        If dis < dismin Then
                            dismin = dis
                            whichpoint1 = whichstartline
                            whichsignal = 2
                            minpoint = Sets(set2).trpc(whichstartline).Clone
                            minpoint.inset = CByte(set2)
                            minpoint.Signal = 100
                            minpoint.indPoint = whichstartline
                        End If
                    End If

                Next
            Next
        End If

        If whichsignal = 1 Then
            Sets(minpoint.inset).pc(whichpoint1).selected = True
        ElseIf whichsignal = 2 Then
            Sets(minpoint.inset).trpc(whichpoint1).selected = True

        End If


        GetselectedPoint = minpoint
    End Function

    ''' <summary>
    ''' Removes the selected sets by copying the unselected ones, in order, into a new array. For
    ''' example, if Sets 0..4 has 2 and 4 selected, the new Sets 0..2 holds old sets 0, 1 and 3.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem1.Click, DeleteToolStripMenuItem.Click
        ' The undo slot is written before the check, so it is saved even when nothing is selected.
        SaveForUndo(True)

        If nselsets <> -1 Then
            ' tmpsets is typed Object, so the .clone call below is late-bound.
            Dim tmpsets(Sets.GetUpperBound(0)) As Object
            Dim tindex As Integer = -1
            Dim notfound As Boolean

            For i = 0 To Sets.GetUpperBound(0)
                notfound = True
                For j = 0 To nselsets
                    If SelectedSet(j) = i Then
                        notfound = False
                    End If
                Next
                If notfound = True Then
                    tindex += 1
                    tmpsets(tindex) = Sets(i).Clone
                End If
            Next

            ReDim Sets(tindex)

            For i = 0 To tindex
                Sets(i) = tmpsets(i).clone
            Next

            ' Set indices have shifted, so the selection is cleared and the show/hide list is
            ' rebuilt to match the new order.
            nselsets = -1
            ResetChecklistboxShowHide()
        End If
        DrawPicture(Nothing, 0, 0)
        Label6.Text = ""
    End Sub

    Private Sub HIDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HIDToolStripMenuItem.Click
        ' removehandleListview1 is raised while the list's checkboxes are changed in code and is
        ' lowered once the changes are done.
        removehandleListview1 = True
        For i = 0 To nselsets
            ' ListView item i stands for Sets(i + 1), so the list index is the set index minus 1.
            ListView1.Items(SelectedSet(i) - 1).Checked = False
            Sets(SelectedSet(i)).visible = False
        Next
        ListView1.Refresh()
        removehandleListview1 = False
        DrawPicture(Nothing, 0, 0)
    End Sub

    Private Sub ShowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowToolStripMenuItem.Click
        removehandleListview1 = True

        ' Sets whose list items are selected become visible. The other sets keep their current
        ' visibility.
        For i = 0 To ListView1.Items.Count - 1

            If ListView1.Items(i).Selected Then
                Sets(i + 1).visible = True
            End If
        Next

        ResetChecklistboxShowHide()
        removehandleListview1 = False

        DrawPicture(Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Sets whose list items are selected become visible, and every other set is hidden.
    ''' </summary>
    Private Sub ExclusivelyVisibleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExclusivelyVisibleToolStripMenuItem.Click
        removehandleListview1 = True
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Selected Then
                Sets(i + 1).visible = True
            Else
                Sets(i + 1).visible = False
            End If
        Next
        ResetChecklistboxShowHide()
        removehandleListview1 = False
        DrawPicture(Nothing, 0, 0)
    End Sub

    Private Sub ShowAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowAllToolStripMenuItem.Click
        removehandleListview1 = True
        ' Makes every set from index 1 up visible and rebuilds the checklist to match.
        For i = 1 To myub(Sets)
            Sets(i).visible = True
        Next
        ResetChecklistboxShowHide()
        removehandleListview1 = False
        DrawPicture(Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Rotates one set about rbase by the angle that turns the direction from rbase to rfrom into
    ''' the direction from rbase to rto. For example, with base (0,0), from (1,0) and to (0,1),
    ''' Delta is 90 degrees.
    ''' </summary>
    Public Sub rotateset(ByVal rset As Integer, ByVal rbase As MyPoint, ByVal rfrom As MyPoint, ByVal rto As MyPoint, Optional AddIncrementinUndo As Boolean = True)
        SaveForUndo(AddIncrementinUndo)
        Dim Delta As Single
        Dim Zero As Single
        Dim p1 As MyPoint, p2 As MyPoint
        p1.X = Sets(rset).mvx
        p1.Y = Sets(rset).mvy
        Zero = Math.Atan2(rto.Y - rbase.Y, rto.X - rbase.X)
        Delta = Math.Atan2(rfrom.Y - rbase.Y, rfrom.X - rbase.X)
        ' The difference is converted from radians to degrees. Both RotatePoint and the set's th
        ' angle are given this degree value.
        Delta = (Zero - Delta) * 180 / Math.PI
        p2 = RotatePoint(p1, rbase, Delta)
        Sets(rset).mvx = p2.X
        Sets(rset).mvy = p2.Y
        ' Only the move point and the angle th are changed. BuildDataSet then recomputes the set's
        ' points from them.
        Sets(rset).th = Sets(rset).th + Delta
        defineBoundaries(False)
        BuildDataSet(rset)
    End Sub

    Public Sub RotateSelectedSetsDegrees(ByVal rbase As MyPoint, ByVal th As Single, Optional ByVal AddIncrementinUndo As Boolean = True)

        ' One undo slot covers the whole group, so a single undo restores every rotated set.
        SaveForUndo(AddIncrementinUndo)

        Dim np1 As MyPoint, np2 As MyPoint
        For i = 0 To nselsets

            np1.X = Sets(SelectedSet(i)).mvx
            np1.Y = Sets(SelectedSet(i)).mvy
            np2 = RotatePoint(np1, rbase, th)
            Sets(SelectedSet(i)).mvx = np2.X
            Sets(SelectedSet(i)).mvy = np2.Y
            ' Each selected set is moved around the common base point and turned by the same
            ' angle, so the group keeps its layout.
            Sets(SelectedSet(i)).th = Sets(SelectedSet(i)).th + th
            BuildDataSet(SelectedSet(i))
            defineBoundaries(False)
        Next
    End Sub

    ''' <summary>
    ''' Rotates a single set by th degrees about rbase, then rebuilds its data and updates the
    ''' boundaries.
    ''' </summary>
    Public Sub RotateSetDegrees(ByVal iset As Integer, ByVal rbase As MyPoint, ByVal th As Single, Optional ByVal AddIncrementinUndo As Boolean = True)
        SaveForUndo(AddIncrementinUndo)
        Dim pa1 As MyPoint, pa2 As MyPoint
        pa1.X = Sets(iset).mvx
        pa1.Y = Sets(iset).mvy
        pa2 = RotatePoint(pa1, rbase, th)
        Sets(iset).mvy = pa2.Y
        Sets(iset).mvx = pa2.X
        Sets(iset).th = Sets(iset).th + th
        BuildDataSet(iset)
        defineBoundaries(True)
    End Sub

    Private Sub GreekToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles GreekToolStripMenuItem.Click
        Dim ApplicationSettings As AppSettings
        ' The current form settings are collected so that only the language changes in the saved
        ' file.
        ApplicationSettings = GetFormSettings()
        ApplicationSettings.languageSelected = "el-GR"
        InitialSettings.languageSelected = ApplicationSettings.languageSelected
        ' FileMode.Create truncates any existing settings file before the BinaryFormatter writes
        ' the settings object.
        Using fileStream As New FileStream(settingsPath, FileMode.Create)
            Dim formatter = New BinaryFormatter()
            formatter.Serialize(fileStream, ApplicationSettings)
        End Using
        ' The settings are written before Application.Restart closes and relaunches the app.
        Application.Restart()

    End Sub

    ''' <summary>
    ''' Same steps as the Greek item, using the en-US culture name.
    ''' </summary>
    Private Sub EnglishToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnglishToolStripMenuItem.Click
        Dim ApplicationSettings As AppSettings
        ApplicationSettings = GetFormSettings()
        ApplicationSettings.languageSelected = "en-US"
        InitialSettings.languageSelected = ApplicationSettings.languageSelected
        Using fileStream As New FileStream(settingsPath, FileMode.Create)
            Dim formatter = New BinaryFormatter()
            formatter.Serialize(fileStream, ApplicationSettings)
        End Using
        Application.Restart()
    End Sub

    ''' <summary>
    ''' Same steps as the Greek item, using the it-IT culture name.
    ''' </summary>
    Private Sub ItalianToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ItalianToolStripMenuItem.Click
        Dim ApplicationSettings As AppSettings
        ApplicationSettings = GetFormSettings()
        ApplicationSettings.languageSelected = "it-IT"
        InitialSettings.languageSelected = ApplicationSettings.languageSelected
        Using fileStream As New FileStream(settingsPath, FileMode.Create)
            Dim formatter = New BinaryFormatter()
            formatter.Serialize(fileStream, ApplicationSettings)
        End Using
        Application.Restart()
    End Sub


    ''' <summary>
    ''' Starts the perpendicular-move action, which needs at least one selected set. Otherwise only
    ''' a prompt is shown.
    ''' </summary>
    Public Sub MovePerpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MovePerpToolStripMenuItem.Click

        If nselsets > -1 Then
            ActionStage = MovePerpendicular
            Label6.Text = My.Resources.MovePerpendicularToLineSelectLine
            SaveForUndo(True)
            ' Clones of the selected sets are taken before any clicks. Each clone is kept at the
            ' same position as its set index in originalSelectedBefore.
            ReDim originalSetBefore(nselsets)
            ReDim originalSelectedBefore(nselsets)
            For i = 0 To nselsets
                originalSetBefore(i) = Sets(SelectedSet(i)).Clone
                originalSelectedBefore(i) = SelectedSet(i)
            Next
        Else
            Label6.Text = My.Resources.SelectSetsFirst

        End If
    End Sub

End Class
