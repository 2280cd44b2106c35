' A property page that shows and edits the vertical rail settings of an UltraVRatColumn rule.
' Assigning CurrentRule stores the rule and calls UpdateDisplay, which reloads the rule from its
' joint, copies the fixing face, PCR section and factory-assembled flag into the controls, and
' enables them by fixing face and method. Each control handler writes its value to the rule, saves
' it to the joint, updates driven construction and then redisplays. The shared m_IsInitialising
' flag makes the handlers ignore events raised while UpdateDisplay fills the controls.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports System.Windows.Forms
Public Class UltraVRatColumnVerticalRailsPage
    Inherits ASPropertyPageBase

    Private m_ThisRule As UltraVRatColumn

    ''' <summary>
    ''' True only inside UpdateDisplay; the Finally block clears it even if loading throws, so later
    ''' user edits are not ignored.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASRuleBase)
            ' A rule of another type makes CType throw, while Nothing passes through and leaves
            ' the controls unchanged.
            m_ThisRule = CType(value, UltraVRatColumn)
            If m_ThisRule Is Nothing Then
                Exit Property
            End If
            UpdateDisplay()
        End Set
    End Property
    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Reloading from the joint first makes the controls show the stored values, not stale
        ' ones.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        VerticalRailFixingFaceList.stringKey = m_ThisRule.VRatColumnFixingFace
        PCRSectionList.stringKey = m_ThisRule.VerticalRailPCRSection
        FactoryAssembledCheck.Value = m_ThisRule.FactoryAssembledVRCleats
        ' For example, face "Wide" with method "RailCleat" enables the section list, but "Wide"
        ' with any other method disables it.
        If m_ThisRule.VRatColumnFixingFace = "Wide" AndAlso m_ThisRule.VRatColumnFixingMethod = "RailCleat" Then
            PCRSectionList.Enabled = True
        Else
            PCRSectionList.Enabled = False
        End If
        If m_ThisRule.VRatColumnFixingMethod = "RailCleat" Then
            FactoryAssembledCheck.Enabled = True
        Else
            FactoryAssembledCheck.Enabled = False
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub
    Private Sub VerticalRailFixingFaceList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalRailFixingFaceList.SelChange
        If m_IsInitialising Then
            Exit Sub
        End If
        ' Returning on an unchanged value avoids a needless save and rebuild of driven
        ' construction.
        If m_ThisRule.VRatColumnFixingFace = VerticalRailFixingFaceList.stringKey Then
            Exit Sub
        End If
        m_ThisRule.VRatColumnFixingFace = VerticalRailFixingFaceList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' Redisplaying is needed because the new face decides whether the PCR section list is
        ' enabled.
        UpdateDisplay()
    End Sub

    Private Sub PCRSectionList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles PCRSectionList.SelChange
        If m_IsInitialising Then
            Exit Sub
        End If
        If m_ThisRule.VerticalRailPCRSection = PCRSectionList.stringKey Then
            Exit Sub
        End If
        m_ThisRule.VerticalRailPCRSection = PCRSectionList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub


    Private Sub FactoryAssembledCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles FactoryAssembledCheck.ClickEvent
        If m_IsInitialising Then
            Exit Sub
        End If
        If m_ThisRule.FactoryAssembledVRCleats = FactoryAssembledCheck.Value Then
            Exit Sub
        End If
        m_ThisRule.FactoryAssembledVRCleats = FactoryAssembledCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub


End Class
