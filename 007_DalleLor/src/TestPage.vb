''' <summary>
''' The page adds no controls or behaviour beyond the base property page.
''' </summary>
Public Class TestPage

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
