' Shows a lattice beam rule's lacing settings in property page controls and writes each edit back
' to the rule. Setting CurrentRule stores the rule, limits the lacing profile list to four section
' classes, then calls UpdateDisplay, which reloads the rule through its joint and copies each
' value into a control. Each change handler copies one control's value into the rule, saves it
' through the joint, rebuilds the driven construction and redisplays. The shared m_IsInitialising
' flag makes the handlers ignore any change event raised while UpdateDisplay is filling the
' controls.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Public Class TalvedexLatticeBeamPage1
    Inherits ASBaseLibrary.ASPropertyPageBase
	Private m_ThisRule As TalvedexLatticeBeam
	''' <summary>
	''' True only while UpdateDisplay runs; handlers return early while it is set, so filling the
	''' controls never triggers another save, rebuild and redisplay.
	''' </summary>
	Private m_IsInitialising As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

	Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
		Get
			Return m_ThisRule
		End Get
		Set(ByVal Value As ASBaseLibrary.ASRuleBase)
			' Value must be an TalvedexLatticeBeam, or the conversion fails at run time. Nothing
			' leaves the controls as they are.
			m_ThisRule = Value
			If (m_ThisRule Is Nothing) Then
				Return
			End If
			' With class filtering on, the list offers sections only from the classes appended
			' below.
			Me.LacingProfileList.UseFilterClass = True
			Me.LacingProfileList.ShowHideAllSections = True

			Me.LacingProfileList.AppendAcceptedClass("Sections_square_cold BS EN10210-2 1990")
			Me.LacingProfileList.AppendAcceptedClass("Sections_rectangular_cold BS EN10210-2 1990")
			Me.LacingProfileList.AppendAcceptedClass("Sections_rectangular_cold BS EN10219-2 1997")
			Me.LacingProfileList.AppendAcceptedClass("Sections_square_cold BS EN10219-2 1997")


			UpdateDisplay()
		End Set
	End Property

	Public Overrides Sub UpdateDisplay()
		' The flag is raised before loading and cleared in Finally, so an exception from LoadData
		' or a control still leaves the handlers active afterwards.
		m_IsInitialising = True
		Try
		' Refreshes the rule from its joint first, so the controls show the stored values.
		m_ThisRule.Joint.LoadData(m_ThisRule)
		Me.LacingProfileList.CurrentClass = m_ThisRule.LacingProfileClassName
		Me.LacingProfileList.CurrentSection = m_ThisRule.LacingProfileSectionName
		Me.SwapLacingSlopeDirectionCheck.Value = m_ThisRule.SwapLacingSlopeDirection
		Me.RotateLacingsCheck.Value = m_ThisRule.RotateLacings
		Me.GapEdit.DoubleValue = m_ThisRule.GapBetweenLacings
		Me.FabricationToleranceEdit.DoubleValue = m_ThisRule.FabricationTolerance
		Me.TrimSystemLinesCheck.Value = m_ThisRule.TrimSystemLinesToChordFace

		Finally
		    m_IsInitialising = False
		End Try
	End Sub

	Private Sub LacingProfileList_ProfileChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LacingProfileList.ProfileChanged
		If (m_IsInitialising = True) Then
			Return
		End If

		' The rule is written only when the class or section differs; the save, rebuild and
		' redisplay below run either way.
		If (m_ThisRule.LacingProfileClassName = Me.LacingProfileList.CurrentClass) AndAlso (m_ThisRule.LacingProfileSectionName = Me.LacingProfileList.CurrentSection) Then
        Else
            m_ThisRule.LacingProfileClassName = Me.LacingProfileList.CurrentClass
            m_ThisRule.LacingProfileSectionName = Me.LacingProfileList.CurrentSection
        End If
        ' Order matters: the rule is saved before the rebuild, and UpdateDisplay then reloads it,
        ' so the controls end up showing what was stored.
        m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub

	Private Sub GapEdit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GapEdit.ValueChanged
		If (m_IsInitialising = True) Then
			Return
		End If

		' Exact Double comparison: any difference, however small, is written to the rule.
		If (m_ThisRule.GapBetweenLacings = Me.GapEdit.DoubleValue) Then
		Else
			m_ThisRule.GapBetweenLacings = Me.GapEdit.DoubleValue
		End If
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub

	Private Sub SwapLacingSlopeDirectionCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwapLacingSlopeDirectionCheck.ClickEvent
		If (m_IsInitialising = True) Then
			Return
		End If

		If (m_ThisRule.SwapLacingSlopeDirection = Me.SwapLacingSlopeDirectionCheck.Value) Then
		Else
			m_ThisRule.SwapLacingSlopeDirection = Me.SwapLacingSlopeDirectionCheck.Value
		End If
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub

	''' <summary>
	''' Same compare, save, rebuild and redisplay sequence as the other handlers.
	''' </summary>
	Private Sub RotateLacingsCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotateLacingsCheck.ClickEvent
		If (m_IsInitialising = True) Then
			Return
		End If

		If (m_ThisRule.RotateLacings = Me.RotateLacingsCheck.Value) Then
		Else
			m_ThisRule.RotateLacings = Me.RotateLacingsCheck.Value
		End If
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub

	Private Sub FabricationToleranceEdit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FabricationToleranceEdit.ValueChanged
		If (m_IsInitialising = True) Then
			Return
		End If

		If (m_ThisRule.FabricationTolerance = Me.FabricationToleranceEdit.DoubleValue) Then
		Else
			m_ThisRule.FabricationTolerance = Me.FabricationToleranceEdit.DoubleValue
		End If
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub

	''' <summary>
	''' As in every handler, a click with an unchanged value still saves and rebuilds.
	''' </summary>
	Private Sub TrimSystemLinesCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrimSystemLinesCheck.ClickEvent
		If (m_IsInitialising = True) Then
			Return
		End If

		If (m_ThisRule.TrimSystemLinesToChordFace = Me.TrimSystemLinesCheck.Value) Then
		Else
			m_ThisRule.TrimSystemLinesToChordFace = Me.TrimSystemLinesCheck.Value
		End If
		m_ThisRule.Joint.SaveData(m_ThisRule)
		m_ThisRule.Joint.UpdateDrivenConstruction()
		UpdateDisplay()
	End Sub
End Class
