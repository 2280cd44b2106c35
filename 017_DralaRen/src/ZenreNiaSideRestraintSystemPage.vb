''' <summary>
''' Property page that edits one ZenreNiaSideRailAntiSagNew rule. Every accepted change is saved to
''' the joint, the driven construction is rebuilt and the controls are reloaded.
''' </summary>
Public Class ZenreNiaSideRestraintSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Raised while UpdateDisplay writes to the controls, so the change handlers ignore those
    ''' programmatic changes instead of saving them, rebuilding and calling UpdateDisplay again.
    ''' </summary>
    Private m_IsInitialising As Boolean = False ' TRUE if initialising the dialog
    ''' <summary>
    ''' Nothing until CurrentRule is assigned; UpdateDisplay and every handler dereference it
    ''' without a check.
    ''' </summary>
    Private m_ThisRule As ZenreNiaSideRailAntiSagNew ' This is the rule that we are editing


    Public Sub New()
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        ' Get The Current rule
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASBaseLibrary.ASRuleBase)
            ' The value must be a ZenreNiaSideRailAntiSagNew or Nothing; any other rule type fails
            ' the implicit conversion with an InvalidCastException.
            m_ThisRule = value
            ' Assigning Nothing clears the rule but skips the refresh, so the controls keep
            ' showing the previous rule's values.
            If m_ThisRule Is Nothing Then
                Exit Property
            End If
            ' Update the display
            UpdateDisplay()
        End Set
    End Property


    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True
        ' The Finally clears the flag even if loading or a control assignment throws; otherwise
        ' every handler would stay silently disabled afterwards.
        Try

        ' The joint loads into the rule before any property is read, so the controls show whatever
        ' that load leaves in the rule.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        StrutTypeList.stringKey = m_ThisRule.SideRailRestraintType
        SystemTypeList.stringKey = m_ThisRule.SideRailSystemType
        SystemSettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
        SystemSettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
        SystemSettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
        SystemSettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
        CladdingTypeList.stringKey = m_ThisRule.SideRailCladdingType
        FlushWebList.stringKey = m_ThisRule.SideRailFlushWeb

        ' The fourth setting-out value is always display-only here. The first three are editable
        ' only for the "UserDefined" system type, so picking any other type disables them on the
        ' reload that follows the save.
        SystemSettingOut4Edit.Enabled = False
        If SystemTypeList.stringKey = "UserDefined" Then
            SystemSettingOut1Edit.Enabled = True
            SystemSettingOut2Edit.Enabled = True
            SystemSettingOut3Edit.Enabled = True
        Else
            SystemSettingOut1Edit.Enabled = False
            SystemSettingOut2Edit.Enabled = False
            SystemSettingOut3Edit.Enabled = False
        End If

        ' The flush-web choice is offered only when the rule reports a C section; a value stored
        ' earlier is still shown while the list is disabled.
        If m_ThisRule.IsCSection Then
            FlushWebList.Enabled = True
        Else
            FlushWebList.Enabled = False
        End If

        Finally
            m_IsInitialising = False
        End Try

    End Sub

    ''' <summary>
    ''' Every handler follows the same order: ignore loads, ignore unchanged values, set the
    ''' property, save, rebuild, reload. The unchanged check avoids a redundant save and rebuild
    ''' when a control reports its current value.
    ''' </summary>
    Private Sub StrutTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles StrutTypeList.SelChange

        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.SideRailRestraintType = StrutTypeList.stringKey Then
            Exit Sub
        End If

        ' now save the changes

        m_ThisRule.SideRailRestraintType = StrutTypeList.stringKey
        ' Saving comes before the rebuild so that the rebuild runs after the new value has been
        ' passed to the joint.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        ' Update the display
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' This is the change that switches the setting-out edits between enabled and disabled, through
    ''' the closing UpdateDisplay.
    ''' </summary>
    Private Sub SystemTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemTypeList.SelChange

        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.SideRailSystemType = SystemTypeList.stringKey Then
            Exit Sub
        End If

        ' now save the changes
        m_ThisRule.SideRailSystemType = SystemTypeList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()

    End Sub

    Private Sub SystemSettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemSettingOut1Edit.ValueChanged
        If m_IsInitialising Then
            Exit Sub
        End If

        ' The comparison is exact, so a change of 0.001 is saved and triggers a full rebuild.
        If m_ThisRule.SettingOut1 = SystemSettingOut1Edit.DoubleValue Then
            Exit Sub
        End If

        ' now save the changes
        m_ThisRule.SettingOut1 = SystemSettingOut1Edit.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        ' Update the display

        UpdateDisplay()
    End Sub

    Private Sub SystemSettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemSettingOut2Edit.ValueChanged
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.SettingOut2 = SystemSettingOut2Edit.DoubleValue Then
            Exit Sub
        End If

        ' now save the changes
        m_ThisRule.SettingOut2 = SystemSettingOut2Edit.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' Update the display

        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Same save and rebuild path as the first two setting-out edits; the fourth edit has no
    ''' handler because it is never enabled.
    ''' </summary>
    Private Sub SystemSettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemSettingOut3Edit.ValueChanged

        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.SettingOut3 = SystemSettingOut3Edit.DoubleValue Then
            Exit Sub
        End If

        ' now save the changes
        m_ThisRule.SettingOut3 = SystemSettingOut3Edit.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' The cladding type is stored like the other keys, and the reload shows the values the joint
    ''' gives back.
    ''' </summary>
    Private Sub CladdingTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingTypeList.SelChange
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.SideRailCladdingType = CladdingTypeList.stringKey Then
            Exit Sub
        End If

        ' now save the changes
        m_ThisRule.SideRailCladdingType = CladdingTypeList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        ' Update the display
        UpdateDisplay()
    End Sub


    ''' <summary>
    ''' This list can only fire while enabled, which UpdateDisplay allows only for C sections.
    ''' </summary>
    Private Sub FlushWebList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlushWebList.SelChange
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.SideRailFlushWeb = FlushWebList.stringKey Then
            Exit Sub
        End If

        ' now save the changes
        m_ThisRule.SideRailFlushWeb = FlushWebList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        ' Update the display
        UpdateDisplay()
    End Sub

End Class
