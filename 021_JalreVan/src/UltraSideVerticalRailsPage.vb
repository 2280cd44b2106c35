' Binds an UltraSideRailAntiSag rule to a property page of lists and check boxes, copying values
' both ways. Setting CurrentRule stores the rule and fills the controls through UpdateDisplay.
' Each control's change handler writes the new value back to the rule, saves it through the rule's
' Joint, updates the driven construction and then redisplays. The m_IsInitialising flag keeps
' handlers from acting while UpdateDisplay is writing to the controls.
Option Strict Off
Imports ASBaseLibrary

Public Class UltraSideVerticalRailsPage
    Inherits ASPropertyPageBase

    Private m_ThisRule As UltraSideRailAntiSag
    ''' <summary>
    ''' True only while UpdateDisplay runs, so control events raised by its own assignments are
    ''' ignored.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            ' A Nothing value passes the cast and leaves the page unchanged; a rule of another
            ' type throws InvalidCastException.
            m_ThisRule = CType(Value, UltraSideRailAntiSag)

            If m_ThisRule Is Nothing Then Exit Property

            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' Finally clears the flag even if loading throws, so later user edits are not silently
        ' ignored.
        Try

        m_ThisRule.Joint.LoadData(m_ThisRule)

        Me.VerticalRailFixingFaceList.stringKey = m_ThisRule.VerticalRailFixingFace
        Me.PCRSectionList.stringKey = m_ThisRule.VerticalRailPCRSection
        Me.SwapFirstTypeCheck.Value = m_ThisRule.SwapFirstType
        Me.FactoryAssembledCheck.Value = m_ThisRule.FactoryAssembledVRCleats

        ' The fixing face list and factory-assembled check can only be edited when the strut type
        ' is exactly "VerticalRail".
        If m_ThisRule.SideRailStrutType = "VerticalRail" Then
            Me.VerticalRailFixingFaceList.Enabled = True
            Me.FactoryAssembledCheck.Enabled = True
        Else
            Me.VerticalRailFixingFaceList.Enabled = False
            Me.FactoryAssembledCheck.Enabled = False
        End If

        ' A drawn PCR enables the section list and flags it with an error message; otherwise any
        ' earlier flag is cleared.
        If m_ThisRule.IsPCRdrawn Then
            Me.PCRSectionList.Enabled = True

            Me.InvalidInputIndicator.Clear()
            Me.InvalidInputIndicator.SetError(PCRSectionList, _
                            GeneralHelpers.DatabaseUtilities.GetGUIString(83617))
        Else
            Me.PCRSectionList.Enabled = False

            Me.InvalidInputIndicator.Clear()
        End If

        ' Swapping the first type needs both conditions, so a "VerticalRail" strut with any face
        ' other than "Alternate" keeps the check disabled.
        If m_ThisRule.SideRailStrutType = "VerticalRail" AndAlso _
            m_ThisRule.VerticalRailFixingFace = "Alternate" Then
            Me.SwapFirstTypeCheck.Enabled = True
        Else
            Me.SwapFirstTypeCheck.Enabled = False
        End If

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub VerticalRailFixingFaceList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerticalRailFixingFaceList.SelChange
        If m_IsInitialising Then Exit Sub

        ' An unchanged selection returns early, avoiding a needless save and construction update.
        If m_ThisRule.VerticalRailFixingFace = Me.VerticalRailFixingFaceList.stringKey Then Exit Sub

        m_ThisRule.VerticalRailFixingFace = Me.VerticalRailFixingFaceList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        ' Redisplay follows the save because enabled states depend on the new value, for example
        ' choosing "Alternate" enables the swap check.
        UpdateDisplay()
    End Sub

    Private Sub PCRSectionList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PCRSectionList.SelChange
        If m_IsInitialising Then Exit Sub

        ' Same early return as the fixing face handler when the section is unchanged.
        If m_ThisRule.VerticalRailPCRSection = Me.PCRSectionList.stringKey Then Exit Sub

        m_ThisRule.VerticalRailPCRSection = Me.PCRSectionList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

    Private Sub SwapFirstTypeCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwapFirstTypeCheck.ClickEvent
        If m_IsInitialising Then Exit Sub

        ' Only a real change of the check value is saved.
        If m_ThisRule.SwapFirstType = Me.SwapFirstTypeCheck.Value Then Exit Sub

        m_ThisRule.SwapFirstType = Me.SwapFirstTypeCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

    Private Sub FactoryAssembledCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles FactoryAssembledCheck.ClickEvent
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.FactoryAssembledVRCleats = Me.FactoryAssembledCheck.Value Then Exit Sub

        m_ThisRule.FactoryAssembledVRCleats = Me.FactoryAssembledCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

End Class
