''' <summary>
''' Property page that shows and edits three cantilever settings of a ZenreNiaRoofAntiSag rule:
''' position, restraint offset and restraint type. Setting CurrentRule stores the rule and calls
''' UpdateDisplay, which reloads the rule through its Joint and copies its values into the controls.
''' Each control handler writes a changed value back to the rule, saves it through the Joint,
''' rebuilds driven construction and redraws the page. Throughout, m_IsInitialising keeps the redraw
''' from re-triggering the handlers.
''' </summary>
Public Class ZenreNiaCantileverSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Set only while UpdateDisplay is copying rule values into controls, so the change events
    ''' those assignments fire return at once instead of saving.
    ''' </summary>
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
                ' A null rule leaves the page untouched, because UpdateDisplay dereferences
                ' CurrentRule.Joint.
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
        ' Loads the rule's data through its joint before the controls are filled from the rule's
        ' properties.
        CurrentRule.Joint.LoadData(CurrentRule)

        CantiLeverPositionList.stringKey = m_ThisRule.CantileverPosition
        CantiLeverRestraintOffsetEdit.DoubleValue = m_ThisRule.CantileverOffset
        CantiLeverRestraintType.stringKey = m_ThisRule.CantileverType

        ' The position list is enabled only when the rule reports both a left and a right stub; if
        ' either is False the list is disabled.
        If Not m_ThisRule.IsCantileverLeftStub OrElse Not m_ThisRule.IsCantileverRightStub Then
            CantiLeverPositionList.Enabled = False
        Else
            CantiLeverPositionList.Enabled = True
        End If


        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub CantiLeverPositionList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CantiLeverPositionList.SelChange
        If m_IsInitialising Then Exit Sub
        ' An unchanged key returns early, so re-selecting the same entry neither saves nor
        ' rebuilds construction.
        If m_ThisRule.CantileverPosition = CantiLeverPositionList.stringKey Then Exit Sub
        m_ThisRule.CantileverPosition = CantiLeverPositionList.stringKey
        ' Save the edited rule before rebuilding driven construction, then redisplay so the
        ' controls, including the position list's enabled state, match the reloaded data.
        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub CantiLeverRestraintOffsetEdit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CantiLeverRestraintOffsetEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.CantileverOffset = CantiLeverRestraintOffsetEdit.DoubleValue Then Exit Sub
        m_ThisRule.CantileverOffset = CantiLeverRestraintOffsetEdit.DoubleValue
        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub CantiLeverRestraintType_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CantiLeverRestraintType.SelChange
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.CantileverType = CantiLeverRestraintType.stringKey Then Exit Sub
        m_ThisRule.CantileverType = CantiLeverRestraintType.stringKey
        CurrentRule.Joint.SaveData(CurrentRule)
        CurrentRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
