Imports System.Drawing.Imaging

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Async Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' PrepareLettersAndTempFolder runs on a pool thread so the form stays responsive; the await
        ' resumes on the UI thread, so drawing starts only after it finishes. An exception from it
        ' surfaces here unhandled.
        Await Task.Run(AddressOf PrepareLettersAndTempFolder)
        DrawPicture(Nothing, 0, 0)


    End Sub

    <Serializable>
    Public Structure AppSettings
        Public languageSelected As String
        Public raw As Boolean
        Public cor As Boolean
        Public Points As Boolean
        Public Signal As Boolean
        Public traced As Boolean
        Public maxdev As Boolean
        Public dimensions As Boolean
        Public scannerPos As Boolean
        Public dimscale As Single
        Public tracelinemaxdist As Single
        Public ignorelongCheck As Boolean
        Public longlimit As Single
        Public ignorelowSignal As Boolean
        Public lowSignal As Single
        Public succesfulRead As Boolean
        Public Notes As Boolean
        Public Units As String

    End Structure

    ''' <summary>
    ''' Lets the settings and project files name only this program's own types, so a file that was
    ''' replaced can't make BinaryFormatter build any other class.
    ''' </summary>
    Public Class OwnTypesBinder
        Inherits Runtime.Serialization.SerializationBinder
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim t = Type.GetType(typeName & ", " & assemblyName)
            If t Is Nothing OrElse t.Assembly IsNot GetType(Form1).Assembly Then
                Throw New Runtime.Serialization.SerializationException("Not a type of this program: " & typeName)
            End If
            Return t
        End Function
    End Class

    ' Holds a pair of beginning and end line
    Public Structure LinePair
        Public L1 As Integer
        Public L2 As Integer
    End Structure

End Class
