' A property page that edits per-node lacing settings of a TalvedexLatticeBeam rule, with each
' setting held in a list indexed by the value of SelectPositionUpDown. Assigning CurrentRule
' restricts the profile list to four section classes, loads the joint data and sets the spinner
' range to 0..NumberOfNodes. Picking a position copies that node's stored values into the controls
' and colours the matching created objects red. Each edit handler writes one control's value into
' the list entry for the selected position. It then saves the rule to the joint, rebuilds the
' driven construction and calls UpdateDisplay, which resets every created object to colour index
' 256.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

''' <summary>
''' Property page that edits the per-node extra lacing settings of an TalvedexLatticeBeam; every
''' stored list is indexed by the node number chosen in SelectPositionUpDown.
''' </summary>
Public Class TalvedexLatticeBeamPage2
    Inherits ASPropertyPageBase

    Dim m_ThisRule As TalvedexLatticeBeam
    ''' <summary>
    ''' Set while controls are filled from code or the display is refreshed, so the change handlers
    ''' return at once instead of writing values back into the rule.
    ''' </summary>
    Dim m_IsInitialising As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Properties"

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal ThisRule As ASRuleBase)
            ' The outgoing rule gets one last UpdateDisplay before the field is replaced, which
            ' reloads its data and resets its created objects' colours.
            If Not (m_ThisRule Is Nothing) Then
                UpdateDisplay()
            End If

            m_ThisRule = ThisRule

            ' Assigning Nothing only clears the field and leaves the controls as they are.
            If m_ThisRule Is Nothing Then
                Exit Property
            End If

            ' Only sections from the accepted classes below are offered for the extra lacing.
            LacingProfileList.UseFilterClass = True
            LacingProfileList.ShowHideAllSections = True
            LacingProfileList.AppendAcceptedClass("Sections_square_cold BS EN10210-2 1990")
            LacingProfileList.AppendAcceptedClass("Sections_rectangular_cold BS EN10210-2 1990")
            LacingProfileList.AppendAcceptedClass("Sections_rectangular_cold BS EN10219-2 1997")
            LacingProfileList.AppendAcceptedClass("Sections_square_cold BS EN10219-2 1997")

            m_ThisRule.Joint.LoadData(m_ThisRule)
            SelectPositionUpDown.Minimum = 0
            ' Position 0 means no node is selected, so the valid node numbers run from 1 to
            ' NumberOfNodes.
            SelectPositionUpDown.Maximum = m_ThisRule.NumberOfNodes

            UpdateDisplay()
        End Set
    End Property

#End Region

#Region "UpdateDisplay"

    Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' The Finally clears the flag even if a joint call throws, so later edits are not silently
        ' ignored.
        Try

        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' At position 0 no node is selected, so the editors are disabled and no handler can write
        ' to list entry 0.
        If SelectPositionUpDown.Value = 0 Then
            CreateAdditionalLacingCheck.Enabled = False
            FreeEndDistanceEdit.Enabled = False
            LacingProfileList.Enabled = False
            RotateLacingsCheck.Enabled = False
        Else
            CreateAdditionalLacingCheck.Enabled = True
            FreeEndDistanceEdit.Enabled = True
            LacingProfileList.Enabled = True
            RotateLacingsCheck.Enabled = True
        End If

        Dim ThisObj As IAstObject
        Dim ThisCol As astColor
        ' Every created object gets colour index 256, which removes any red highlight set by
        ' SelectPositionUpDown_ValueChanged.
        ThisCol = m_ThisRule.Joint.CreateAstColor(eAstColorMethod.eAstColorMethodIndex)

        ThisCol.ColorIndex = 256

        For Each ThisObj In m_ThisRule.Joint.CreatedObjects
            ThisObj.Color = ThisCol
        Next

        m_ThisRule.Joint.FocusToAcad()
        Finally
            m_IsInitialising = False
        End Try
    End Sub

#End Region

#Region "Events"

    Private Sub CreateAdditionalLacingCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateAdditionalLacingCheck.ClickEvent
        If m_IsInitialising Then
            Exit Sub
        End If

        ' An unchanged value returns early, which avoids a needless save and rebuild.
        If m_ThisRule.m_LacingInserted.Item(SelectPositionUpDown.Value).Value = CreateAdditionalLacingCheck.Value Then
            Exit Sub
        End If

        m_ThisRule.m_LacingInserted.Item(SelectPositionUpDown.Value).Value = CreateAdditionalLacingCheck.Value

        ' The rule is saved to the joint before the rebuild, so the construction is rebuilt from
        ' the new value. The UpdateDisplay that follows also clears the node highlight.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()

        CreateAdditionalLacingCheck.Focus()
    End Sub

    Private Sub FreeEndDistanceEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FreeEndDistanceEdit.ValueChanged
        If m_IsInitialising Then
            Exit Sub
        End If

        If m_ThisRule.m_FreeEdnDistances.Item(SelectPositionUpDown.Value).Value = FreeEndDistanceEdit.DoubleValue Then
            Exit Sub
        End If

        m_ThisRule.m_FreeEdnDistances.Item(SelectPositionUpDown.Value).Value = FreeEndDistanceEdit.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()

        FreeEndDistanceEdit.Focus()
    End Sub

    Private Sub TalvedexLatticeBeamPage2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If m_ThisRule Is Nothing Then
            Exit Sub
        End If

        ' Each show or hide starts again at position 0. When shown, the handler is called directly
        ' because setting the same value may not raise ValueChanged.
        SelectPositionUpDown.Value = 0

        If Visible Then
            SelectPositionUpDown_ValueChanged(SelectPositionUpDown, New System.EventArgs())
        Else
            ' When hidden, the refresh resets the created objects' colours, so no red highlight is
            ' left behind.
            UpdateDisplay()
        End If
    End Sub

    Private Sub LacingProfileList_ProfileChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LacingProfileList.ProfileChanged
        If m_IsInitialising Then
            Exit Sub
        End If

        ' The handler returns early only when both class and section already match, because a new
        ' section in the same class still has to be saved.
        If _
                m_ThisRule.m_AdditionalLaceClassNames.Item(SelectPositionUpDown.Value).Value = LacingProfileList.CurrentClass _
                AndAlso _
                    m_ThisRule.m_AdditionalLaceSectionNames.Item(SelectPositionUpDown.Value).Value = LacingProfileList.CurrentSection _
                    Then
            Exit Sub
        End If

        m_ThisRule.m_AdditionalLaceClassNames.Item(SelectPositionUpDown.Value).Value = LacingProfileList.CurrentClass
        m_ThisRule.m_AdditionalLaceSectionNames.Item(SelectPositionUpDown.Value).Value = LacingProfileList.CurrentSection

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()

        LacingProfileList.Focus()
    End Sub

    Private Sub SelectPositionUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectPositionUpDown.ValueChanged
        ' The refresh runs first, so the enabled state follows the new position and the earlier
        ' highlight is cleared before the flag is raised.
        UpdateDisplay()

        m_IsInitialising = True

        If SelectPositionUpDown.Value > 0 Then

            Dim ThisNo As Integer = SelectPositionUpDown.Value

            CreateAdditionalLacingCheck.Value = m_ThisRule.m_LacingInserted.Item(ThisNo).Value
            FreeEndDistanceEdit.DoubleValue = m_ThisRule.m_FreeEdnDistances.Item(ThisNo).Value
            LacingProfileList.CurrentClass = m_ThisRule.m_AdditionalLaceClassNames.Item(ThisNo).Value
            LacingProfileList.CurrentSection = m_ThisRule.m_AdditionalLaceSectionNames.Item(ThisNo).Value
            RotateLacingsCheck.Value = m_ThisRule.m_RotateAdditionalLacings.Item(ThisNo).Value

            Dim TheseNodes As AstObjectsArr
            Dim ThisColor As astColor
            TheseNodes = m_ThisRule.Joint.CreatedObjects
            ThisColor = m_ThisRule.Joint.CreateAstColor(eAstColorMethod.eAstColorMethodRGB)
            ThisColor.setRGBColor(255, 0, 0)

            ' The created objects are indexed from 0, and node n marks objects n-1 and n-2 where
            ' they exist. For example, with 5 nodes, node 1 marks object 0, node 5 marks object 3,
            ' and node 3 marks objects 2 and 1.
            If ThisNo = 1 Then
                TheseNodes(ThisNo - 1).Color = ThisColor
            ElseIf ThisNo = m_ThisRule.NumberOfNodes Then
                TheseNodes(ThisNo - 2).Color = ThisColor
            Else
                TheseNodes(ThisNo - 1).Color = ThisColor
                TheseNodes(ThisNo - 2).Color = ThisColor
            End If

            m_ThisRule.Joint.FocusToAcad()
        Else
            ' Position 0 shows neutral values, and the profile list keeps whatever it last
            ' displayed.
            CreateAdditionalLacingCheck.Value = False
            FreeEndDistanceEdit.DoubleValue = 0
            RotateLacingsCheck.Value = False
        End If

        SelectPositionUpDown.Focus()
        m_IsInitialising = False

    End Sub

    Private Sub RotateLacingsCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotateLacingsCheck.ClickEvent
        If m_IsInitialising Then
            Exit Sub
        End If

        ' Same pattern as the other editors: return if unchanged, store the value for the selected
        ' node, save, rebuild and refresh.
        If m_ThisRule.m_RotateAdditionalLacings.Item(SelectPositionUpDown.Value).Value = RotateLacingsCheck.Value Then
            Exit Sub
        End If

        m_ThisRule.m_RotateAdditionalLacings.Item(SelectPositionUpDown.Value).Value = RotateLacingsCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        UpdateDisplay()

        RotateLacingsCheck.Focus()
    End Sub

#End Region

End Class
