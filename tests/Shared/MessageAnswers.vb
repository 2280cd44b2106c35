Imports System.Windows.Forms

''' <summary>
''' The user at the message boxes a rule shows while a test runs it: while it lives, it presses a
''' button of every box that opens, and keeps the caption and the text each one showed. Linked into
''' the test projects of the VB rule folders.
''' </summary>
Friend Class MessageAnswers
    Implements IDisposable

    Private WithEvents Clock As New Timer
    Private ReadOnly m_Choice As Integer
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Captions As New List(Of String)

    ''' <summary>
    ''' Choice: the button to press, counted from 1 as the rule's message box numbers them (the only
    ''' one when a box has one); 0 presses the first button.
    ''' </summary>
    Public Sub New(Optional ByVal Choice As Integer = 0)
        m_Choice = Choice
        Clock.Interval = 50
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each Box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not Box.Modal OrElse Not Box.Visible Then Continue For
            Captions.Add(Box.Text)
            ' The framework's message box draws its text itself and keeps it in a field.
            Dim TextField As Reflection.FieldInfo = Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Messages.Add(If(TextField Is Nothing, Box.Text, CStr(TextField.GetValue(Box))))
            Dim Buttons As List(Of Button) = AllButtons(Box)
            If Buttons.Count = 0 Then
                Box.Close()
            ElseIf m_Choice = 0 OrElse Buttons.Count = 1 Then
                Buttons(0).PerformClick()
            Else
                Buttons.First(Function(b) CInt(b.Tag) = m_Choice).PerformClick()
            End If
        Next
    End Sub

    Private Shared Function AllButtons(ByVal Parent As Control) As List(Of Button)
        Dim Found As New List(Of Button)
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is Button Then Found.Add(CType(Child, Button))
            Found.AddRange(AllButtons(Child))
        Next
        Return Found
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Dispose()
    End Sub
End Class
