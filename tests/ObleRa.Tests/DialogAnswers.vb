Imports System.Windows.Forms

''' <summary>
''' The user's answer to the message boxes a rule shows while a test runs it: the button at Choice
''' (counted from 1, as the rule's message box numbers them; the only one when a box has one).
''' </summary>
Friend Class DialogAnswers
    Implements IDisposable

    Private WithEvents m_Timer As New Timer
    Private m_Choice As Integer
    Friend ReadOnly Captions As New List(Of String)

    Friend Sub New(ByVal Choice As Integer)
        m_Choice = Choice
        m_Timer.Interval = 100
        m_Timer.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not Box.Modal Then Continue For
            Captions.Add(Box.Text)
            Dim Buttons As List(Of Button) = AllButtons(Box)
            If Buttons.Count = 1 Then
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
        m_Timer.Dispose()
    End Sub
End Class
