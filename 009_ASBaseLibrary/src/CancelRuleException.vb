''' <summary>
''' Thrown from Query or CreateObjects to make the host drop the operation.
''' </summary>
Public Class CancelRuleException
    Inherits Exception

    Public Sub New()
        MyBase.New("")
    End Sub

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
End Class
