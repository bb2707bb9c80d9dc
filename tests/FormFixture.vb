<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's own window (the My.Forms default instance), shown once without a modal dialog,
''' and helpers that feed it scan files.
''' </summary>
Public Module FormFixture

    Public ReadOnly ExampleRoom As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "room.txt")

    Public Function MainForm() As _ralleRio.Form1
        Dim f = Global._ralleRio.My.MyProject.Forms.Form1
        If Not f.Visible Then
            f.Show()
            Application.DoEvents()
        End If
        Return f
    End Function

    ''' <summary>
    ''' Calls a Private member of the window, such as a handler the designer wires.
    ''' </summary>
    Public Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Dim m = target.GetType().GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).
            First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Dim result = m.Invoke(target, args)
        Application.DoEvents()
        Return result
    End Function

    Public Function GetPrivate(target As Object, name As String) As Object
        Return target.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(target)
    End Function

    Public Sub OpenScan(f As _ralleRio.Form1, fileName As String)
        CallPrivate(f, "openTXTfile", fileName)
    End Sub

    Public Function LoadedRoom() As _ralleRio.Form1
        Dim f = MainForm()
        OpenScan(f, ExampleRoom)
        Return f
    End Function

    ''' <summary>
    ''' The room's first scan (the one at 0,0,0) twice, nothing selected: first as a copy placed by
    ''' placement, "x,y,th" of a NEW SCAN line (Sets(1)), then as itself (Sets(2)).
    ''' </summary>
    Public Function RoomScanAndCopy(placement As String) As _ralleRio.Form1
        Dim lines = File.ReadAllLines(ExampleRoom)
        Dim scan = lines.Skip(1).TakeWhile(Function(l) Not l.StartsWith("NEW SCAN")).ToList()
        Dim name = Path.Combine(Path.GetTempPath(), "copy" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(name, {lines(0)}.Concat(scan).Concat({"NEW SCAN=" & placement}).Concat(scan))
        Dim f = MainForm()
        OpenScan(f, name)
        f.HandleEscapeFromAnywhere()
        File.Delete(name)
        Return f
    End Function

    ''' <summary>
    ''' Presses keys on the X display with xdotool, as a user types them, and runs a message loop
    ''' until they are handled: Application.DoEvents skips the key preprocessing (ProcessDialogKey)
    ''' under Mono.
    ''' </summary>
    Public Sub PressKeys(f As Form, keys As String)
        Dim p = Process.Start(New ProcessStartInfo("xdotool", "windowfocus " & f.Handle.ToInt64() & " key --delay 30 " & keys) With {.UseShellExecute = False})
        Dim untilHandled As New ApplicationContext
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub() If p.HasExited Then untilHandled.ExitThread()
        t.Start()
        Application.Run(untilHandled)
        t.Dispose()
    End Sub

    ''' <summary>
    ''' Runs action while a timer hands every modal window it opens, other than the main one, to
    ''' answer, which closes it.
    ''' </summary>
    Public Sub WhileAnswering(action As Action, answer As Action(Of Form))
        Dim main = MainForm()
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If frm IsNot main AndAlso frm.Modal Then answer(frm)
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs action while every message box or dialog it opens is answered with answer, and
    ''' returns the texts those boxes showed.
    ''' </summary>
    Public Function AnswerDialogs(action As Action, Optional answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim shown As New List(Of String)
        WhileAnswering(action, Sub(frm)
                                   shown.Add(DialogText(frm))
                                   frm.DialogResult = answer
                               End Sub)
        Return shown
    End Function

    ''' <summary>
    ''' The texts of a dialog's controls and title, and the message of a Mono message box, which
    ''' draws it rather than putting it in a control.
    ''' </summary>
    Public Function DialogText(frm As Form) As String
        Dim message = frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Return String.Join(" ", frm.Controls.Cast(Of Control).Select(Function(c) c.Text)) & " " & frm.Text & " " & message?.GetValue(frm)
    End Function

End Module
