Partial Public Class RoofApexTieBase1

    ''' <summary>
    ''' The rows of a standard apex system across the roof width, as setting-outs from the first
    ''' rafter: one row at mid-span, or two at the thirds. A user-defined system keeps its own.
    ''' </summary>
    Private Sub SetStandardSettingOuts()
        Dim Rows As Integer
        Select Case ApexSystemType
            Case "MidSpan"
                Rows = 2
            Case "ThirdSpan"
                Rows = 3
            Case Else
                Exit Sub
        End Select
        SettingOut1 = RoofWidth / Rows
        SettingOut2 = RoofWidth / Rows
        SettingOut3 = IIf(Rows = 3, RoofWidth / Rows, 0.0)
        SettingOut4 = 0.0
    End Sub
End Class
