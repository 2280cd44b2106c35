Imports System.Windows.Forms

''' <summary>
''' The user at the message boxes a rule shows while a test runs it: while it lives, it closes every
''' modal box that opens with its first button and keeps the text each one showed.
''' </summary>
Friend Class MessageAnswers
    Implements IDisposable

    Private WithEvents Clock As New Timer
    Public ReadOnly Messages As New List(Of String)

    Public Sub New()
        Clock.Interval = 50
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each Box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not Box.Modal OrElse Not Box.Visible Then Continue For
            ' The framework's message box keeps its text in a field of its own.
            Dim TextField As Reflection.FieldInfo = Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Messages.Add(If(TextField Is Nothing, Box.Text, CStr(TextField.GetValue(Box))))
            Dim Button As Button = Box.Controls.OfType(Of Button)().FirstOrDefault()
            If Button Is Nothing Then Box.Close() Else Button.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Dispose()
    End Sub
End Class
