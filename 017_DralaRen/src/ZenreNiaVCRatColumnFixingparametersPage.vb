' A property page that shows six numeric fixing parameters of a rule and writes the user's edits
' back to the rule's joint. Assigning CurrentRule calls UpdateDisplay, which reloads the rule from
' its joint, fills the edits and enables them together. Each ValueChanged handler copies one edit
' into the rule, saves the rule to the joint, updates the driven construction and then redisplays.
' The shared m_IsInitialising flag stops those handlers from acting while UpdateDisplay itself
' sets control values.
Imports AstSTEELAUTOMATIONLib
Partial Public Class ZenreNiaVCRatColumnFixingparametersPage

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	''' <summary>
	''' True only while UpdateDisplay runs, so ValueChanged events raised by its own assignments
	''' return at once instead of saving and redisplaying recursively.
	''' </summary>
	Private m_IsInitialising As Boolean = False

	''' <summary>
	''' The handlers use this without a null check, so CurrentRule must be assigned before the user
	''' edits anything.
	''' </summary>
	Private m_ThisRule As ZenreNiaVCRatColumn

	''' <summary>
	''' Assigning Nothing clears the field but leaves the controls showing the previous rule's
	''' values.
	''' </summary>
	Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
		Get
			Return m_ThisRule
		End Get
		Set(ByVal Value As ASBaseLibrary.ASRuleBase)
			m_ThisRule = Value
			If m_ThisRule Is Nothing Then Exit Property
			Call UpdateDisplay()
		End Set
	End Property


	Public Overrides Sub UpdateDisplay()

		m_IsInitialising = True
		Try

		' LoadData runs first so the rule's properties match the joint before they are copied into
		' the edits.
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).LoadData(m_ThisRule)

		PlateThicknessEdit.DoubleValue = m_ThisRule.VCRatColumnPlateThickness
		PlateWidthEdit.DoubleValue = m_ThisRule.VCRatColumnPlateWidth
		PlateEndDistanceEdit.DoubleValue = m_ThisRule.VCRatColumnPlateEndDistance
		WeldSizeEdit.DoubleValue = m_ThisRule.FinPlateWeldSize
		VerticalRailGapEdit.DoubleValue = m_ThisRule.VCRatColumnGap
		VerticalRailEndDistanceEdit.DoubleValue = m_ThisRule.VCRatColumnEndDistance

		'Alow user control only if using fin plate
		If m_ThisRule.UseTopHat = False AndAlso m_ThisRule.VCRatColumnFixingMethodDummy = "FinPlate" Then
			PlateThicknessEdit.Enabled = True
			PlateWidthEdit.Enabled = True
			PlateEndDistanceEdit.Enabled = True
			WeldSizeEdit.Enabled = True
			VerticalRailGapEdit.Enabled = True
			VerticalRailEndDistanceEdit.Enabled = True
		Else
			PlateThicknessEdit.Enabled = False
			PlateWidthEdit.Enabled = False
			PlateEndDistanceEdit.Enabled = False
			WeldSizeEdit.Enabled = False
			VerticalRailGapEdit.Enabled = False
			VerticalRailEndDistanceEdit.Enabled = False
		End If

		Finally
		    ' Resetting the flag in Finally keeps later edits working even if LoadData or a
		    ' property read throws.
		    m_IsInitialising = False
		End Try

	End Sub

	''' <summary>
	''' Every handler follows the same steps: ignore the event during display, ignore it when the
	''' value is unchanged, store the value, save, rebuild, then redisplay. Because UpdateDisplay
	''' calls LoadData again, the edits end up showing whatever the joint holds after the rebuild.
	''' </summary>
	Private Sub PlateThicknessEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateThicknessEdit.ValueChanged
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.VCRatColumnPlateThickness = PlateThicknessEdit.DoubleValue Then Exit Sub
		m_ThisRule.VCRatColumnPlateThickness = PlateThicknessEdit.DoubleValue
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).SaveData(m_ThisRule)
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).UpdateDrivenConstruction()
		Call UpdateDisplay()
	End Sub

	Private Sub PlateWidthEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateWidthEdit.ValueChanged
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.VCRatColumnPlateWidth = PlateWidthEdit.DoubleValue Then Exit Sub
		m_ThisRule.VCRatColumnPlateWidth = PlateWidthEdit.DoubleValue
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).SaveData(m_ThisRule)
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).UpdateDrivenConstruction()
		Call UpdateDisplay()
	End Sub

	Private Sub PlateEndDistanceEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateEndDistanceEdit.ValueChanged
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.VCRatColumnPlateEndDistance = PlateEndDistanceEdit.DoubleValue Then Exit Sub
		m_ThisRule.VCRatColumnPlateEndDistance = PlateEndDistanceEdit.DoubleValue
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).SaveData(m_ThisRule)
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).UpdateDrivenConstruction()
		Call UpdateDisplay()
	End Sub

	''' <summary>
	''' Writes to FinPlateWeldSize, whose name differs from the VCRatColumn properties used by the
	''' other five edits.
	''' </summary>
	Private Sub WeldSizeEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WeldSizeEdit.ValueChanged
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.FinPlateWeldSize = WeldSizeEdit.DoubleValue Then Exit Sub
		m_ThisRule.FinPlateWeldSize = WeldSizeEdit.DoubleValue
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).SaveData(m_ThisRule)
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).UpdateDrivenConstruction()
		Call UpdateDisplay()
	End Sub

	''' <summary>
	''' Writes to VCRatColumnGap.
	''' </summary>
	Private Sub VerticalRailGapEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalRailGapEdit.ValueChanged
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.VCRatColumnGap = VerticalRailGapEdit.DoubleValue Then Exit Sub
		m_ThisRule.VCRatColumnGap = VerticalRailGapEdit.DoubleValue
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).SaveData(m_ThisRule)
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).UpdateDrivenConstruction()
		Call UpdateDisplay()
	End Sub

	''' <summary>
	''' Writes to VCRatColumnEndDistance, which is separate from the plate's
	''' VCRatColumnPlateEndDistance.
	''' </summary>
	Private Sub VerticalRailEndDistanceEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalRailEndDistanceEdit.ValueChanged
		If m_IsInitialising Then Exit Sub
		If m_ThisRule.VCRatColumnEndDistance = VerticalRailEndDistanceEdit.DoubleValue Then Exit Sub
		m_ThisRule.VCRatColumnEndDistance = VerticalRailEndDistanceEdit.DoubleValue
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).SaveData(m_ThisRule)
		CType(CType(m_ThisRule, ASBaseLibrary.ASRuleBase).Joint, IJoint).UpdateDrivenConstruction()
		Call UpdateDisplay()
	End Sub

End Class
