''' <summary>
''' The user at the rule's message boxes: while it lives, it presses the given button (1 the first,
''' 2 the second) of every ASMessageBox that opens, and keeps the message each one showed.
''' </summary>
Friend Class MessageBoxAnswer
    Implements IDisposable

    Private WithEvents Clock As New Timer
    Private ReadOnly m_Button As Integer
    Public ReadOnly Messages As New List(Of String)

    Public Sub New(ByVal Button As Integer)
        m_Button = Button
        Clock.Interval = 50
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each Box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If TypeOf Box Is ASBaseLibrary.ASMessageBox AndAlso Box.Visible Then
                Messages.Add(String.Join(" ", Controls(Box).OfType(Of Label)().Select(Function(L) L.Text)))
                Controls(Box).OfType(Of Button)().First(Function(B) CInt(B.Tag) = m_Button).PerformClick()
            End If
        Next
    End Sub

    Private Shared Function Controls(ByVal Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control)().SelectMany(Function(C) New Control() {C}.Concat(Controls(C)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Dispose()
    End Sub
End Class
