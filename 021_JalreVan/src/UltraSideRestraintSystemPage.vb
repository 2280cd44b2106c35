' Shows the settings of a side rail anti-sag rule on a property page and writes the user's edits
' back to that rule. Assigning CurrentRule casts the incoming rule and calls UpdateDisplay, which
' reloads the rule from its joint, fills every control, sets which controls are enabled and shows
' strut-type warnings. Each control's change handler follows the same order: write the new value
' to the rule, save it to the joint, update driven construction, then redisplay. The
' m_IsInitialising flag is shared between UpdateDisplay and the handlers, so that control events
' raised while the page is being filled are ignored.
Imports ASBaseLibrary
Public Class UltraSideRestraintSystemPage
	Inherits ASPropertyPageBase

	Dim m_ThisRule As UltraSideRailAntiSag
	''' <summary>
	''' True only while UpdateDisplay is filling controls; every handler checks it first, so
	''' programmatic value changes are not treated as user edits.
	''' </summary>
	Dim m_IsInitialising As Boolean = False
	Public Overrides Property CurrentRule() As ASRuleBase
		Get
			Return (m_ThisRule)
		End Get
		Set(ByVal Value As ASRuleBase)
			'Here you have to set the object m_ThisRule with the ASRuleBase you got
			m_ThisRule = CType(Value, UltraSideRailAntiSag)
			If m_ThisRule Is Nothing Then Exit Property
			UpdateDisplay()
		End Set
	End Property
	Public Overrides Sub UpdateDisplay()
		'Here you have to set all the controls on your page with values from m_ThisRule
		'Make sure you set the value m_IsInitialising to True during initialisation and False at the end
		m_IsInitialising = True
		Try
		' The joint's data is loaded into the rule before its properties are read, so the controls
		' reflect the joint's stored state.
		m_ThisRule.Joint.LoadData(m_ThisRule)
		StrutTypeList.stringKey = m_ThisRule.SideRailStrutType
		TypeList.stringKey = m_ThisRule.SideRailSystemType
		SettingOut1Edit.DoubleValue = m_ThisRule.SettingOut1
		SettingOut2Edit.DoubleValue = m_ThisRule.SettingOut2
		SettingOut3Edit.DoubleValue = m_ThisRule.SettingOut3
		SettingOut4Edit.DoubleValue = m_ThisRule.SettingOut4
		CladdingFixingList.stringKey = m_ThisRule.SideRailCladdingFixingType
		CladdingWtList.stringKey = m_ThisRule.SideRailCladdingWt
		FlushWebList.stringKey = m_ThisRule.SideRailFlushWeb
		' The fourth setting-out value is shown but is not editable here, whatever the system
		' type.
		SettingOut4Edit.Enabled = False
		' Only the "UserDefined" system type lets the user edit the first three setting-out
		' values.
		If TypeList.stringKey = "UserDefined" Then
			SettingOut1Edit.Enabled = True
			SettingOut2Edit.Enabled = True
			SettingOut3Edit.Enabled = True
			TypeList.Enabled = True
		Else
			SettingOut1Edit.Enabled = False
			SettingOut2Edit.Enabled = False
			SettingOut3Edit.Enabled = False
		End If
		' The cladding weight choice is enabled only when the fixing type is "ScrewFix".
		If CladdingFixingList.stringKey = "ScrewFix" Then
			CladdingWtList.Enabled = True
		Else
			CladdingWtList.Enabled = False
		End If
		If m_ThisRule.IsCSection Then
			FlushWebList.Enabled = True
		Else
			FlushWebList.Enabled = False
		End If
		' Cleared first, so that a warning from an earlier strut type disappears when the strut
		' type changes to a type that has none.
		InvalidInputIndicator.Clear()
		If StrutTypeList.stringKey = "SRS" Then
			' Three GUI strings are joined with carriage returns; the "Tubular" branch uses the
			' same second and third strings with a different first one.
			InvalidInputIndicator.SetError(StrutTypeList, CStr(GeneralHelpers.DatabaseUtilities.GetGUIString(83613)) + vbCr + CStr(GeneralHelpers.DatabaseUtilities.GetGUIString(83614)) + vbCr + CStr(GeneralHelpers.DatabaseUtilities.GetGUIString(83615)))
		ElseIf StrutTypeList.stringKey = "Tubular" Then
			InvalidInputIndicator.SetError(StrutTypeList, CStr(GeneralHelpers.DatabaseUtilities.GetGUIString(83616)) + vbCr + CStr(GeneralHelpers.DatabaseUtilities.GetGUIString(83614)) + vbCr + CStr(GeneralHelpers.DatabaseUtilities.GetGUIString(83615)))
		End If
		Finally
		    ' In Finally so that an exception while filling controls cannot leave every handler
		    ' permanently suppressed.
		    m_IsInitialising = False
		End Try
	End Sub
	Private Sub StrutTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles StrutTypeList.SelChange
		If m_IsInitialising Then Exit Sub
		' Skipping an unchanged value avoids a needless save, construction update and redisplay.
		If m_ThisRule.SideRailStrutType = StrutTypeList.stringKey Then Exit Sub ' No change
		m_ThisRule.SideRailStrutType = StrutTypeList.stringKey
		m_ThisRule.Joint.SaveData(m_ThisRule)
		' Saving comes before UpdateDrivenConstruction, and UpdateDisplay then reloads from the
		' joint, so the page shows what was stored.
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub
	Private Sub TypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeList.SelChange
		If m_IsInitialising Then Exit Sub
		If m_ThisRule Is Nothing Then Exit Sub
		If m_ThisRule.SideRailSystemType = TypeList.stringKey Then Exit Sub ' No change
		m_ThisRule.SideRailSystemType = TypeList.stringKey
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub

	Private Sub SettingOut1Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut1Edit.ValueChanged
		If m_IsInitialising Then Exit Sub
		' An exact Double comparison, so a value that differs only by a tiny amount still counts
		' as a change and triggers a save.
		If m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue Then Exit Sub ' No change
		m_ThisRule.SettingOut1 = SettingOut1Edit.DoubleValue
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub

	Private Sub SettingOut2Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut2Edit.ValueChanged
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue Then Exit Sub ' No change
		m_ThisRule.SettingOut2 = SettingOut2Edit.DoubleValue
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub

	Private Sub SettingOut3Edit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOut3Edit.ValueChanged
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue Then Exit Sub ' No change
		m_ThisRule.SettingOut3 = SettingOut3Edit.DoubleValue
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub

	Private Sub CladdingFixingList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingFixingList.SelChange
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.SideRailCladdingFixingType = CladdingFixingList.stringKey Then Exit Sub ' No change
		m_ThisRule.SideRailCladdingFixingType = CladdingFixingList.stringKey
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub
	Private Sub CladdingWtList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CladdingWtList.SelChange
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.SideRailCladdingWt = CladdingWtList.stringKey Then Exit Sub ' No change
		m_ThisRule.SideRailCladdingWt = CladdingWtList.stringKey
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub
	Private Sub FlushWebList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlushWebList.SelChange
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.SideRailFlushWeb = FlushWebList.stringKey Then Exit Sub ' No change
		m_ThisRule.SideRailFlushWeb = FlushWebList.stringKey
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub
End Class
