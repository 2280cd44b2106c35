Partial Public Class MineliaRoofEavesTiePage
    ''' <summary>
    ''' True while UpdateDisplay fills the lists; both SelChange handlers exit then, so loading a
    ''' rule never saves or rebuilds.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Try
                m_CurrentRule = Value
                ' Nothing is stored but the lists keep their last values; errors go to a message
                ' box.
                If m_CurrentRule Is Nothing Then Exit Property

                UpdateDisplay()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set
    End Property


    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try

        m_CurrentRule.Joint.LoadData(m_CurrentRule)

        'Eaves Tie Position List
        EavesTiePositionList.stringKey = m_CurrentRule.Attributes("EavesTiePosition").Value
        'Eaves Tie Type List
        EavesTieTypeList.stringKey = m_CurrentRule.Attributes("EavesTieType").Value
        ' The picture follows the tie type; any other key leaves the previous picture in place.
        Select Case EavesTieTypeList.stringKey
            Case "EavesTieFB"
                EavesTiePicture.Key = 20973
            Case "EavesTieRB"
                EavesTiePicture.Key = 20972
            Case "EavesTieRBOnly"

                EavesTiePicture.Key = 20974
        End Select
        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub EavesTiePositionList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesTiePositionList.SelChange
        'This code is required for the StateChange to set the new Value (as a string) everything else is custom
        If m_IsInitialising = True Then Exit Sub
        If m_CurrentRule.Attributes("EavesTiePosition").Value = EavesTiePositionList.stringKey Then Exit Sub
        m_CurrentRule.Attributes("EavesTiePosition").Value = EavesTiePositionList.stringKey

        ' The restraint stagger goes on the side opposite the tie: "Left" gives "Right", any other
        ' position, empty included, gives "Left".
        If EavesTiePositionList.stringKey = "Left" Then
            m_CurrentRule.Attributes("RestraintStaggerPosition").Value = "Right"
        Else
            m_CurrentRule.Attributes("RestraintStaggerPosition").Value = "Left"
        End If

        ' Both attributes are saved together, before the rebuild.
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    Private Sub EavesTieTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesTieTypeList.SelChange
        'This code is required for the StateChange to set the new Value (as a string) everything else is custom
        If m_IsInitialising = True Then Exit Sub
        If m_CurrentRule.Attributes("EavesTieType").Value = EavesTieTypeList.stringKey Then Exit Sub
        m_CurrentRule.Attributes("EavesTieType").Value = EavesTieTypeList.stringKey

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub
End Class
