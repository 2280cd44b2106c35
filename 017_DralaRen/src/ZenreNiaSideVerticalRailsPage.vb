''' <summary>
''' A property page that shows and edits the vertical rail settings of the side rail rule in
''' m_ThisRule. Setting CurrentRule fills the controls from the rule. Each change handler writes the
''' control's value to the rule, saves it through the rule's Joint, rebuilds the driven
''' construction, then redisplays. A flag held during redisplay stops the handlers from saving
''' values the page itself writes.
''' </summary>
Public Class ZenreNiaSideVerticalRailsPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay fills the controls, so the change events this raises are
    ''' ignored rather than saved back.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As ZenreNiaSideRailAntiSagNew

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase

        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = Value

            ' With Nothing the field is cleared but the controls keep their last values.
            If m_ThisRule Is Nothing Then Exit Property

            UpdateDisplay()

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' The Finally clears the flag even if loading or a control throws; otherwise every handler
        ' would stay silent from then on.
        Try

        ' Reloads the rule from its joint before display, so after a handler's SaveData the
        ' controls show the stored state.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        VerticalRailFixingFaceList.stringKey = m_ThisRule.VerticalRailFixingFace
        SwapFirstTypeCheck.Value = m_ThisRule.SwapFirstType
        UseTopHatCheck.Value = m_ThisRule.UseTopHat
        TopHatLowerProjectionEdit.DoubleValue = m_ThisRule.TopHatLowerProjection
        TopHatUpperProjectionEdit.DoubleValue = m_ThisRule.TopHatUpperProjection

        ' Only the exact restraint type "Verticalrail" enables editing. Within it, the swap check
        ' needs the "Alternate" face and the projections need the top hat. For example, face
        ' "Alternate" with UseTopHat False enables the list, swap and top hat checks but disables
        ' both projection edits.
        If m_ThisRule.SideRailRestraintType = "Verticalrail" Then
            VerticalRailFixingFaceList.Enabled = True
            SwapFirstTypeCheck.Enabled = True
            UseTopHatCheck.Enabled = True
            TopHatLowerProjectionEdit.Enabled = True
            TopHatUpperProjectionEdit.Enabled = True
            If m_ThisRule.VerticalRailFixingFace <> "Alternate" Then
                SwapFirstTypeCheck.Enabled = False
            End If
            If m_ThisRule.UseTopHat = False Then
                TopHatLowerProjectionEdit.Enabled = False
                TopHatUpperProjectionEdit.Enabled = False
            End If
        Else
            VerticalRailFixingFaceList.Enabled = False
            SwapFirstTypeCheck.Enabled = False
            UseTopHatCheck.Enabled = False
            TopHatLowerProjectionEdit.Enabled = False
            TopHatUpperProjectionEdit.Enabled = False
        End If

        Finally
            m_IsInitialising = False
        End Try

    End Sub

    Private Sub VerticalRailFixingFaceList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalRailFixingFaceList.SelChange
        If m_IsInitialising Then Exit Sub
        ' An unchanged value skips the save and the rebuild.
        If m_ThisRule.VerticalRailFixingFace = VerticalRailFixingFaceList.stringKey Then Exit Sub

        m_ThisRule.VerticalRailFixingFace = VerticalRailFixingFaceList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' Redisplaying re-applies the enable rules, so picking "Alternate" makes the swap check
        ' editable.
        UpdateDisplay()
    End Sub

    Private Sub SwapFirstTypeCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwapFirstTypeCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SwapFirstType = SwapFirstTypeCheck.Value Then Exit Sub

        m_ThisRule.SwapFirstType = SwapFirstTypeCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
    Private Sub UseTopHatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseTopHatCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.UseTopHat = UseTopHatCheck.Value Then Exit Sub

        m_ThisRule.UseTopHat = UseTopHatCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' Turning the top hat on or off enables or disables both projection edits through this
        ' redisplay.
        UpdateDisplay()
    End Sub
    Private Sub TopHatLowerProjectionEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopHatLowerProjectionEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        ' Exact Double equality, so any difference at all triggers a save and rebuild.
        If m_ThisRule.TopHatLowerProjection = TopHatLowerProjectionEdit.DoubleValue Then Exit Sub
        m_ThisRule.TopHatLowerProjection = TopHatLowerProjectionEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub TopHatUpperProjectionEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopHatUpperProjectionEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        ' Same flow as the lower projection, for the upper value.
        If m_ThisRule.TopHatUpperProjection = TopHatUpperProjectionEdit.DoubleValue Then Exit Sub
        m_ThisRule.TopHatUpperProjection = TopHatUpperProjectionEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
