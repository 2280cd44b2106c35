''' <summary>
''' Property page that lets the user pick the eaves tie type of a ZenreNiaRoofAntiSag rule and shows
''' a matching picture. UpdateDisplay reloads the rule through its Joint, sets the type list and
''' chooses the bitmap, guarded by m_IsInitialising so that the list's change event does not write
''' back. A real selection change stores the key, saves it through the Joint, rebuilds driven
''' construction and redisplays.
''' </summary>
Public Class ZenreNiaEavesTiePage
    Inherits ASBaseLibrary.ASPropertyPageBase

    Private m_IsInitialising As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private m_ThisRule As ZenreNiaRoofAntiSag

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Try
                m_CurrentRule = Value
                m_ThisRule = Value
                If m_CurrentRule Is Nothing Then
                    Exit Property
                End If
                UpdateDisplay()
            Catch ex As Exception
                Throw ex
            End Try
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        CurrentRule.Joint.LoadData(CurrentRule)

        EavesTieTypeList.stringKey = m_ThisRule.EavesTieType

        ' Only the exact key "Standard" selects the first bitmap; any other key selects the
        ' second.
        If EavesTieTypeList.stringKey = "Standard" Then
            Sheet2Bitmap.Key = 21038
        Else
            Sheet2Bitmap.Key = 21039
        End If

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub EavesTieTypeList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EavesTieTypeList.SelChange
        If m_IsInitialising Then Exit Sub
        If EavesTieTypeList.stringKey = m_ThisRule.EavesTieType Then Exit Sub
        m_ThisRule.EavesTieType = EavesTieTypeList.stringKey
        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
