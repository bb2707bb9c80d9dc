Public Class ScanColorForm

    ''' <summary>
    ''' Entries pair by index with lineColors, where each line colour is the lighter partner of its
    ''' point colour.
    ''' </summary>
    Private pointColors() As Color = {
    Color.Black,      ' Black
    Color.Blue,       ' Blue
    Color.BlueViolet, ' BlueViolet
    Color.Green,      ' Green
    Color.DarkSlateGray, ' DarkSlateGray
    Color.DeepSkyBlue,   ' DeepSkyBlue
    Color.Magenta,       ' Magenta
    Color.Yellow,      ' Yellow
    Color.YellowGreen, ' YellowGreen
    Color.Sienna,    ' Sienna
    Color.FromArgb(60, 60, 200), ' brighter rusty blue
    Color.FromArgb(100, 100, 220)}

    ' brighter slate blue}

    Private lineColors() As Color = {
    Color.DimGray, ' DimGray
    Color.LightBlue, ' LightBlue
    Color.MediumPurple, ' MediumPurple
    Color.LightGreen, ' LightGreen
    Color.SlateGray, ' SlateGray
    Color.SkyBlue, ' SkyBlue
    Color.Orchid, ' Orchid
    Color.LightYellow, ' LightYellow
    Color.GreenYellow, ' GreenYellow
    Color.Peru, ' Peru
    Color.FromArgb(160, 160, 240), ' lighter rusty blue
    Color.FromArgb(200, 200, 255)} ' lighter slate blue}

    ''' <summary>
    ''' Keyed by set index; values are ARGB integers as stored in Form1.Sets.
    ''' </summary>
    Private originalColorPoints As New Dictionary(Of Integer, Integer)
    Private originalColorLines As New Dictionary(Of Integer, Integer)


    Private Sub ScanColorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set ListView properties programmatically
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.OwnerDraw = True

        ' Setting a different value here raises CheckedChanged, which saves the same value back.
        CheckBoxSame.Checked = My.Settings.AssignUniqueColorsEnabled 'Default assign unique colors

        ' Clear existing items
        Me.ListView1.Items.Clear()  ' Clear any existing items

        ' Lets the form see Escape and Enter even while the ListView has focus.
        Me.KeyPreview = True  'Detect KeyUp events

        ' Set indices start at 1, and each row's Tag keeps its set index, so rows are added in set
        ' order with row 0 being set 1.
        For i As Integer = 1 To Form1.Sets.GetUpperBound(0)
            'Keeping a copy for Escape
            originalColorPoints(i) = Form1.Sets(i).colorPoints
            originalColorLines(i) = Form1.Sets(i).colorLines

            ' Add a new item to the ListView with the name of the scan
            Dim item As ListViewItem = New ListViewItem(Form1.Sets(i).name.ToString())
            item.SubItems.Add("")
            item.SubItems.Add("")
            item.Tag = i  ' Store the index of the scan in the Tag property of the item

            ' Set color swatch for points and lines
            Dim colorPoint As System.Drawing.Color =
        If(Form1.Sets(i).colorPoints = 0, ' If 0, none assigned yet
           System.Drawing.Color.Blue,     ' Assign a color for the scan
           System.Drawing.Color.FromArgb(Form1.Sets(i).colorPoints))  ' Assign saved color from settings
            Dim noColor As System.Drawing.Color
            If colorPoint = noColor Then
                colorPoint = System.Drawing.Color.Blue ' Assign a color for the scan if not yet
                Form1.Sets(i).colorPoints = System.Drawing.Color.Blue.ToArgb
            End If
            item.SubItems(1).Tag = colorPoint

            Dim colorLine As System.Drawing.Color =
        If(Form1.Sets(i).colorLines = 0, ' If 0, none assigned yet
           System.Drawing.Color.Red,     ' Assign a color for the scan
           System.Drawing.Color.FromArgb(Form1.Sets(i).colorLines))  ' Assign saved color from settings
            If colorLine = noColor Then
                colorLine = System.Drawing.Color.Red ' Assign a color for the scan
                Form1.Sets(i).colorLines = System.Drawing.Color.Red.ToArgb

            End If
            item.SubItems(2).Tag = colorLine

            ' Add the ListViewItem to your ListView
            Me.ListView1.Items.Add(item)
        Next

    End Sub

    Private Sub ListView1_DrawSubItem(sender As Object, e As DrawListViewSubItemEventArgs) Handles ListView1.DrawSubItem
        If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then  ' Draw "Points" and "Lines" columns only
            Dim mySubItemColor As Color
            ' A sub-item with no colour yet shows grey.
            mySubItemColor = If(e.SubItem.Tag Is Nothing, Color.Gray, CType(e.SubItem.Tag, Color))
            Using br As SolidBrush = New SolidBrush(mySubItemColor)
                ' The square swatch is inset 4 px with a side of Height - 8, so a 17 px row gives
                ' a 9 px swatch.
                e.Graphics.FillRectangle(br, e.Bounds.Left + 4, e.Bounds.Top + 4, e.Bounds.Height - 8, e.Bounds.Height - 8)
            End Using
            e.Graphics.DrawRectangle(Pens.Black, e.Bounds.Left + 4, e.Bounds.Top + 4, e.Bounds.Height - 8, e.Bounds.Height - 8)
        Else
            ' With OwnerDraw on, the scan name column must draw its own text or it stays blank.
            e.DrawText()
        End If
    End Sub

    'Drawing Custom Column Headers:
    Private Sub ListView1_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles ListView1.DrawColumnHeader
        ' Set background color for the column header
        Using brush As New SolidBrush(SystemColors.Control)
            e.Graphics.FillRectangle(brush, e.Bounds)
        End Using

        ' Set text color and alignment for the column header
        Using brush As New SolidBrush(Color.Black), sf As New StringFormat()
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center

            ' Draw the column header text
            e.Graphics.DrawString(e.Header.Text, e.Font, brush, e.Bounds, sf)
        End Using

        ' Draw a border around the column header
        e.Graphics.DrawRectangle(Pens.DarkGray, e.Bounds)
    End Sub


    Private Sub ScanColorForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then 'User pressed Escape
            ' Restore the original colors
            For i As Integer = 1 To Form1.Sets.GetUpperBound(0)
                ' Only sets captured when the dialog loaded are restored.
                If originalColorPoints.ContainsKey(i) Then
                    Form1.Sets(i).colorPoints = originalColorPoints(i)
                End If
                If originalColorLines.ContainsKey(i) Then
                    Form1.Sets(i).colorLines = originalColorLines(i)
                End If
            Next

            ' Redraw after restoring so the main picture drops the trial colours before the dialog
            ' closes.
            Form1.DrawPicture(Nothing, 0, 0) 'Give up on the colors group and quit dialog
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then 'User pressed Enter
            ' Enter keeps the colours, which were already written to Form1.Sets as they were
            ' chosen.
            Me.Close()
        End If
    End Sub

    Private Sub btnAssignColors_Click(sender As Object, e As EventArgs) Handles btnAssignColors.Click

        For i As Integer = 0 To ListView1.Items.Count - 1
            Dim thisSet As ListViewItem = ListView1.Items(i)
            ' The palette wraps around, so with 12 entries the 13th scan (i = 12) gets
            ' pointColors(0) again.
            Dim thisColorPoint As Color = pointColors(i Mod pointColors.Length)
            Dim thisColorLine As Color = If(CheckBoxSame.Checked, thisColorPoint, lineColors(i Mod lineColors.Length))

            thisSet.SubItems(1).Tag = thisColorPoint
            thisSet.SubItems(2).Tag = thisColorLine

            ' Row i is set i + 1, which holds only while the rows stay in the order Load added
            ' them.
            Form1.Sets(i + 1).colorPoints = thisColorPoint.ToArgb
            Form1.Sets(i + 1).colorLines = thisColorLine.ToArgb
        Next
        ' The swatches are drawn from the Tags, so the list must repaint to show them.
        ListView1.Invalidate()
        Form1.DrawPicture(Nothing, 0, 0)
    End Sub

    Private Sub ListView1_MouseClick(sender As Object, e As MouseEventArgs) Handles ListView1.MouseClick

        If e.Button = MouseButtons.Left Then
            'Convert mouse coordinates to internal ListView coordinates
            Dim hti As ListViewHitTestInfo = ListView1.HitTest(e.Location)

            'Determine if Item and SubItem are toggled
            If Not hti.Item Is Nothing AndAlso Not hti.SubItem Is Nothing Then
                'Determine index of SubItem in ListView
                Dim colIndex As Integer = hti.Item.SubItems.IndexOf(hti.SubItem)

                'Assign Color to SubItem
                If colIndex = 1 OrElse colIndex = 2 Then ' Only trigger on a color change for AvailableColorPoints (1) and/or AvailableColorLine(2)
                    Dim dlg As ColorDialog = New ColorDialog()
                    dlg.AllowFullOpen = True
                    dlg.AnyColor = True
                    dlg.SolidColorOnly = False
                    ' ColorDialog takes 16 custom colours as OLE (BGR) integers; the first 8 of
                    ' each palette fill them.
                    Dim customColors As Integer() = New Integer(15) {}

                    For i As Integer = 0 To 7
                        customColors(i) = ColorTranslator.ToOle(pointColors(i))
                        customColors(i + 8) = ColorTranslator.ToOle(lineColors(i))
                    Next

                    dlg.CustomColors = customColors

                    ' Every swatch Tag is set to a Color in Load or by a pick, so this cast holds.
                    dlg.Color = CType(hti.SubItem.Tag, Color)
                    If dlg.ShowDialog() = DialogResult.OK Then

                        Dim customColor As Color = dlg.Color
                        Dim setThisIndex As Integer = CInt(hti.Item.Tag)

                        ' With the box ticked, the chosen colour goes to both points and lines
                        ' whichever column was clicked.
                        If CheckBoxSame.Checked Then 'Assign Color1 to both Color1 and Color2
                            hti.Item.SubItems(1).Tag = customColor
                            hti.Item.SubItems(2).Tag = customColor
                            Form1.Sets(setThisIndex).colorPoints = customColor.ToArgb
                            Form1.Sets(setThisIndex).colorLines = customColor.ToArgb
                        Else ' Assign different color to Color1 and Color2
                            hti.SubItem.Tag = customColor
                            If colIndex = 1 Then
                                Form1.Sets(setThisIndex).colorPoints = customColor.ToArgb
                            Else
                                Form1.Sets(setThisIndex).colorLines = customColor.ToArgb
                            End If
                        End If

                        ListView1.Invalidate()
                        Form1.DrawPicture(Nothing, 0, 0)
                    End If

                End If
            End If
        End If
    End Sub

    Private Sub CheckBoxSame_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSame.CheckedChanged
        ' Saved on every toggle so the choice survives a restart.
        My.Settings.AssignUniqueColorsEnabled = CheckBoxSame.Checked
        My.Settings.Save()
    End Sub

End Class
