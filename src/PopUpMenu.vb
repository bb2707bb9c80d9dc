' Acts as a small command popup for the main form: each button runs one command on the main form,
' then closes the popup. The Owner-based buttons call that form's menu handlers, while the zoom
' and dimension buttons work on the default Form1 instance and set its command stage, prompt text
' and picked points. On load the popup installs an application-wide mouse filter that closes it
' when a button is pressed outside its bounds, and closing removes that filter. Escape also closes
' it. Handlers that use the Owner need the popup to be shown with a Form1 instance as its owner.
Imports System.Drawing
Imports System.Windows.Forms

Public Class PopUpMenu
    ''' <summary>
    ''' Kept so that OnFormClosed can remove the same filter object it added. It stays Nothing if
    ''' Load never ran.
    ''' </summary>
    Private clickFilter As ClickOutsideFilter

    Private Sub PopUpMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        clickFilter = New ClickOutsideFilter(Me)
        ' The filter sees mouse messages for every window on this message loop, not just this
        ' popup's.
        Application.AddMessageFilter(clickFilter)
    End Sub
    ''' <summary>
    ''' ProcessCmdKey runs before the focused button handles the key, so Escape closes the popup
    ''' even when a child control has focus. Returning True marks the key as handled.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        If keyData = Keys.Escape Then
            Me.Close()
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub ButtonMove_Click(sender As Object, e As EventArgs) Handles ButtonMove.Click
        ' DirectCast throws if Owner is Nothing or is not a Form1. Passing Nothing and
        ' EventArgs.Empty calls the menu item's click handler as if the item itself had been
        ' clicked.
        DirectCast(Me.Owner, Form1).MoveToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub
    ''' <summary>
    ''' The Nothing check covers a popup that closes before Load has run. If the filter were not
    ''' removed, it would keep a reference to this closed form and keep calling Close on it for
    ''' later clicks.
    ''' </summary>
    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        If clickFilter IsNot Nothing Then
            Application.RemoveMessageFilter(clickFilter)
        End If
        MyBase.OnFormClosed(e)
    End Sub

    Private Sub ButtonRotate_Click(sender As Object, e As EventArgs) Handles ButtonRotate.Click
        DirectCast(Me.Owner, Form1).RotateToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DirectCast(Me.Owner, Form1).AlignToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        DirectCast(Me.Owner, Form1).MovePerpToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        DirectCast(Me.Owner, Form1).SaveProjectToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        DirectCast(Me.Owner, Form1).ExportDXF_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        DirectCast(Me.Owner, Form1).OpenToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        DirectCast(Me.Owner, Form1).LoadProjectToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        DirectCast(Me.Owner, Form1).ImportToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        DirectCast(Me.Owner, Form1).UndoToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        DirectCast(Me.Owner, Form1).RedoToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        DirectCast(Me.Owner, Form1).CropDrawingToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        DirectCast(Me.Owner, Form1).CropVisibleToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        DirectCast(Me.Owner, Form1).DeleteNoteToolStripMenuItem_Click(Nothing, EventArgs.Empty)
        Me.Close()
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' Works on the default Form1 instance, not on Owner.
        Form1.ZoomAll()
        Me.Close()
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        ' Puts the main form into horizontal-dimension picking. Both endpoints are cleared
        ' (selected False, Signal -1000) so that the next click starts a fresh first point.
        Form1.ActionStage = Form1.DimensionAddHor
        Form1.Label6.Text = My.Resources.SelectTheFirstPointForTheDimension + vbCrLf + My.Resources.TheCursorWillSnapToNearbyPointsHoldShiftToPickAFreePointAnywhere
        Form1.FirstPointOfDimension.selected = False
        Form1.FirstPointOfDimension.Signal = -1000
        Form1.SecondPointOfDimension.selected = False
        Form1.SecondPointOfDimension.Signal = -1000
        Me.Close()
    End Sub

    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        Form1.ActionStage = Form1.DimensionAddVer
        Form1.Label6.Text = My.Resources.SelectTheFirstPointForTheDimension + vbCrLf + My.Resources.TheCursorWillSnapToNearbyPointsHoldShiftToPickAFreePointAnywhere
        Form1.FirstPointOfDimension.selected = False
        Form1.FirstPointOfDimension.Signal = -1000
        Form1.SecondPointOfDimension.selected = False
        Form1.SecondPointOfDimension.Signal = -1000
        Me.Close()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Form1.ActionStage = Form1.DimensionAddAli
        Form1.Label6.Text = My.Resources.SelectTheFirstPointForTheDimension + vbCrLf + My.Resources.TheCursorWillSnapToNearbyPointsHoldShiftToPickAFreePointAnywhere
        Form1.FirstPointOfDimension.selected = False
        Form1.FirstPointOfDimension.Signal = -1000
        Form1.SecondPointOfDimension.selected = False
        Form1.SecondPointOfDimension.Signal = -1000
        Me.Close()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' Measuring also clears the selection flags of the previous point pair, so the old pick no
        ' longer counts as selected.
        Form1.ActionStage = Form1.DimensionMeasure
        Form1.Label6.Text = My.Resources.SelectTheFirstPointForTheDimension + vbCrLf + My.Resources.TheCursorWillSnapToNearbyPointsHoldShiftToPickAFreePointAnywhere
        Form1.FirstPointOfDimension.selected = False
        Form1.FirstPointOfDimension.Signal = -1000
        Form1.SecondPointOfDimension.selected = False
        Form1.SecondPointOfDimension.Signal = -1000
        Form1.PreviousFirstPointOfDimension.selected = False
        Form1.PreviousSecondPointOfDimension.selected = False
        Me.Close()
    End Sub

    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        ' Deleting needs no picked points, so only the stage and the prompt change.
        Form1.ActionStage = Form1.DimensionDelete
        Form1.Label6.Text = My.Resources.SelectADimensionToDeletePressEscToExitCommand
        Me.Close()
    End Sub

    ''' <summary>
    ''' Watches mouse-down messages before they are dispatched and closes the popup on any press
    ''' outside it.
    ''' </summary>
    Private Class ClickOutsideFilter
        Implements IMessageFilter
        Private ReadOnly popupForm As Form

        Public Sub New(form As Form)
            popupForm = form
        End Sub

        Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            ' WM_LBUTTONDOWN = 0x0201
            ' WM_RBUTTONDOWN = 0x0204
            ' WM_MBUTTONDOWN = 0x0207
            If m.Msg = &H201 OrElse m.Msg = &H204 OrElse m.Msg = &H207 Then
                ' Both Control.MousePosition and a top-level form's Bounds use screen coordinates.
                ' For example, with Bounds at (100,100) and size 200x300, a press at (350,150) has
                ' x ≥ 300, so it lies outside and the popup closes.
                Dim screenPoint As Point = Control.MousePosition
                If Not popupForm.Bounds.Contains(screenPoint) Then
                    popupForm.Close()
                End If
            End If
            ' Returning False lets the message go on to its target, so an outside click still
            ' reaches the control that was clicked.
            Return False
        End Function
    End Class

End Class
