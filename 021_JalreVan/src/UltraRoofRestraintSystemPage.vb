Imports System
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports Microsoft.VisualBasic

''' <summary>
''' Property page for an UltraRoofAntiSag rule. Every handler follows one order: copy the control
''' value into the rule, save the rule to its joint, rebuild the driven construction, then reload
''' the whole page so values and enabled states follow the rule after the rebuild.
''' </summary>
Public Class UltraRoofRestraintSystemPage
    Inherits ASPropertyPageBase

#Region "Local variables"
    Private m_ThisRule As UltraRoofAntiSag
    ''' <summary>
    ''' True only while UpdateDisplay writes to the controls, so the SelChange, ValueChanged and
    ''' ClickEvent handlers it raises return at once instead of saving half-loaded values.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
#End Region

#Region "Initialisation"

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call

    End Sub
#End Region

#Region "Property Page IASPropertyPage implementation"
    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASRuleBase)
            ' A rule of any other type makes this cast throw; Nothing passes through and is
            ' handled below.
            m_ThisRule = CType(value, UltraRoofAntiSag)

            ' With no rule the controls keep whatever they last showed.
            If m_ThisRule Is Nothing Then Exit Property

            UpdateDisplay()

        End Set
    End Property

    ''' <summary>
    ''' Rereads every value from the rule, then decides which controls may be edited from the rule
    ''' state, so it must run after each save for the page to match the new data.
    ''' </summary>
    Public Overrides Sub UpdateDisplay()
        ' Initialistation flag - used to prevent the combo boxes from processing selchange events
        m_IsInitialising = True
        Try

        ' First load the joint in the AstControls object
        '**Standard code for almost every single rule (Line 1 of 3)
        m_ThisRule.Joint.LoadData(m_ThisRule)

        TypeList.stringKey = m_ThisRule.RoofSystemType
        SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        SettingOut5Edit.DoubleValue = m_ThisRule.SettingOut5
        DecreaseNumberOfRowsCheck.Value = m_ThisRule.DecreaseNoOfStandardRows
        RoofConditionList.stringKey = m_ThisRule.RoofCondition
        SagBarTypeAdjToSRSList.stringKey = m_ThisRule.SagbarTypeAdjacentToSRS
        CladdingTypeList.stringKey = m_ThisRule.CladdingType
        CladdingFixingList.stringKey = m_ThisRule.CladdingFixing

        ' SettingOut5 is display-only in every case; the page has no handler for its changes.
        SettingOut5Edit.Enabled = False
        ' The row reduction choice is offered only when the rule reports two row options.
        If m_ThisRule.HaveTwoOptionsForRows = True Then
            DecreaseNumberOfRowsCheck.Enabled = True
        Else
            DecreaseNumberOfRowsCheck.Enabled = False
        End If

        ' Setting-out distances 1 to 4 can be typed only for the "UserDefined" system; for other
        ' types they are shown read-only.
        If TypeList.stringKey = "UserDefined" Then
            SettingOut1Edit.Enabled = True
            SettingOut2Edit.Enabled = True
            SettingOut3Edit.Enabled = True
            SettingOut4Edit.Enabled = True
            TypeList.Enabled = True
        Else
            SettingOut1Edit.Enabled = False
            SettingOut2Edit.Enabled = False
            SettingOut3Edit.Enabled = False
            SettingOut4Edit.Enabled = False
        End If

        ' Sag bar type and cladding fixing can be edited only for the "ROOF_PURLINTIE" main strut;
        ' cladding type is never enabled or disabled here.
        If m_ThisRule.MainStrutType = "ROOF_PURLINTIE" Then
            SagBarTypeAdjToSRSList.Enabled = True

            CladdingFixingList.Enabled = True
        Else
            SagBarTypeAdjToSRSList.Enabled = False

            CladdingFixingList.Enabled = False
        End If

        'All data has been loaded so turn the initialising flag off again
        Finally
            m_IsInitialising = False
        End Try
    End Sub

#End Region

#Region "Event handlers"

#Region "Private Sub TypeList_SelChange"
    ''' <summary>
    ''' The handlers below share this shape. The early exit on an equal value keeps a repeated event
    ''' from causing a save and a construction rebuild.
    ''' </summary>
    Private Sub TypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeList.SelChange
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        ' Skips the save and rebuild when the selection did not change.
        If m_ThisRule.RoofSystemType = TypeList.stringKey Then
            Exit Sub
        End If

        m_ThisRule.RoofSystemType = TypeList.stringKey

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        ' Must follow SaveData so the construction is rebuilt from the values just stored.
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        ' Reloads the page so the enabled states reflect the rule after the rebuild.
        UpdateDisplay()
        ' Returns focus to the control the user just changed.
        TypeList.Focus()
    End Sub
#End Region

#Region "Private Sub SettingOut1Edit_ValueChanged"
    Private Sub SettingOut1Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        ' The comparison is exact on doubles, so any difference at all triggers a save.
        If m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue Then
            Exit Sub
        End If

        m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        UpdateDisplay()
        SettingOut1Edit.Focus()

    End Sub
#End Region

#Region "Private Sub SettingOut2Edit_ValueChanged"
    Private Sub SettingOut2Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue Then
            Exit Sub
        End If

        m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        UpdateDisplay()
        SettingOut2Edit.Focus()

    End Sub
#End Region

#Region "Private Sub SettingOut3Edit_ValueChanged"
    Private Sub SettingOut3Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut3Edit.ValueChanged
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue Then
            Exit Sub
        End If

        m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        UpdateDisplay()
        SettingOut3Edit.Focus()

    End Sub
#End Region

#Region "Private Sub RoofConditionList_SelChange"
    Private Sub RoofConditionList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles RoofConditionList.SelChange
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.RoofCondition = RoofConditionList.stringKey Then
            Exit Sub
        End If

        m_ThisRule.RoofCondition = RoofConditionList.stringKey

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        UpdateDisplay()
        RoofConditionList.Focus()
    End Sub
#End Region

#Region "Private Sub SagBarTypeAdjToSRSList_SelChange"
    Private Sub SagBarTypeAdjToSRSList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles SagBarTypeAdjToSRSList.SelChange
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.SagbarTypeAdjacentToSRS = SagBarTypeAdjToSRSList.stringKey Then
            Exit Sub
        End If

        m_ThisRule.SagbarTypeAdjacentToSRS = SagBarTypeAdjToSRSList.stringKey

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        UpdateDisplay()
        SagBarTypeAdjToSRSList.Focus()
    End Sub
#End Region

#Region "Private Sub CladdingTypeList_SelChange"
    Private Sub CladdingTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingTypeList.SelChange
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.CladdingType = CladdingTypeList.stringKey Then
            Exit Sub
        End If

        m_ThisRule.CladdingType = CladdingTypeList.stringKey

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        UpdateDisplay()
        CladdingTypeList.Focus()

    End Sub
#End Region

#Region "Private Sub CladdingFixingList_SelChange"
    Private Sub CladdingFixingList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingFixingList.SelChange
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.CladdingFixing = CladdingFixingList.stringKey Then
            Exit Sub
        End If

        m_ThisRule.CladdingFixing = CladdingFixingList.stringKey

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        UpdateDisplay()
        CladdingFixingList.Focus()

    End Sub
#End Region

#Region "Private Sub DecreaseNumberOfRowsCheck_ClickEvent"
    Private Sub DecreaseNumberOfRowsCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles DecreaseNumberOfRowsCheck.ClickEvent
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        ' Only a change of the check value is saved; a click that leaves it equal to the rule does
        ' nothing.
        If m_ThisRule.DecreaseNoOfStandardRows = DecreaseNumberOfRowsCheck.Value Then
            Exit Sub
        End If

        m_ThisRule.DecreaseNoOfStandardRows = DecreaseNumberOfRowsCheck.Value

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        UpdateDisplay()
        DecreaseNumberOfRowsCheck.Focus()


    End Sub
#End Region

    ''' <summary>
    ''' Same order as the other setting-out handlers; SettingOut4 is editable only for the
    ''' "UserDefined" system.
    ''' </summary>
    Private Sub SettingOut4Edit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingOut4Edit.ValueChanged
        'If we are currently loading the interface then don't respond to the controls events
        If m_IsInitialising Then Exit Sub

        If m_ThisRule.SettingOut4 = SettingOut4Edit.DoubleValue Then
            Exit Sub
        End If

        m_ThisRule.SettingOut4 = SettingOut4Edit.DoubleValue

        'Following three lines are standard code for almost every single rule
        m_ThisRule.Joint.SaveData(m_ThisRule) '--> Save data On
        m_ThisRule.Joint.UpdateDrivenConstruction() '--> Save data Off
        UpdateDisplay()
        SettingOut4Edit.Focus()

    End Sub
#End Region


End Class
