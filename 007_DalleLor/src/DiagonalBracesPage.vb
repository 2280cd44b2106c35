''' <summary>
''' A property page that shows the diagonal brace settings of a rule and writes the user's edits
''' back to it. Assigning CurrentRule does several things: it chooses the property names and picture
''' keys from the name of the rule's base type, fills the level checklist, and calls UpdateDisplay
''' to copy rule values into the controls. Each edit handler works the same way: it ignores events
''' while m_IsInitialising is set, exits if the value is unchanged, stores the value, and then calls
''' Joint.SaveData and Joint.UpdateDrivenConstruction in that order. Brace levels are picked in a
''' checked list that pops up over a combo box. ItemCheck builds a comma-separated string in
''' m_Levels, and hiding the list commits that string to the rule.
''' </summary>
Public Class DiagonalBracesPage

    Inherits ASBaseLibrary.ASPropertyPageBase
    ''' <summary>
    ''' Stays True while controls are being filled from the rule, so the ValueChanged, SelChange and
    ''' VisibleChanged events raised by those assignments do not write back to the rule. It starts
    ''' True, so events raised before any rule is assigned are ignored.
    ''' </summary>
    Private m_IsInitialising As Boolean = True
    ''' <summary>
    ''' Names of the rule properties read by this page, set in the CurrentRule setter. They stay
    ''' Nothing when the rule's base type matches neither recognised name.
    ''' </summary>
    Private P_DIAGONAL_BRACE_LEVELS As String
    Private P_NUMBER_OF_MEMBERS As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Assigning a rule configures the page for it and refreshes every control. Assigning Nothing
    ''' only clears the stored rule.
    ''' </summary>
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)

            Try
                m_CurrentRule = Value
                If m_CurrentRule Is Nothing Then Exit Property
                ' The check uses the name of the base type, not the rule's own type, so it matches
                ' rules that derive directly from these types.
                If m_CurrentRule.GetType.BaseType.Name = "SideRailAntiSagType1" Then
                    FirstSetLowerRailLevelLabel.Text = ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetUPSString(83925)
                    P_DIAGONAL_BRACE_LEVELS = "DiagonalBraceRailLevels"
                    P_NUMBER_OF_MEMBERS = "NumberOfRails"
                    DiagonalBraceBitmapCommon.Key = 20964
                ElseIf m_CurrentRule.GetType.BaseType.Name = "RoofAntiSagType1" Then
                    FirstSetLowerRailLevelLabel.Text = ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetUPSString(83937)
                    P_DIAGONAL_BRACE_LEVELS = "DiagonalBracePurlinLevels"
                    P_NUMBER_OF_MEMBERS = "NumberOfPurlins"
                    ' Roof rules have no top fixing choice or DDB offset, so those controls are
                    ' hidden instead of disabled.
                    TopFixingLeftList.Visible = False
                    TopFixingRightList.Visible = False
                    DDBFixingOffsetEdit.Visible = False
                    DiagonalBraceBitmapCommon.Key = 20975
                End If

                ' SetResourceStrings has to run before UpdateDisplay, because UpdateDisplay checks
                ' items that SetResourceStrings adds to the level list.
                m_IsInitialising = True
                SetResourceStrings()
                UpdateDisplay()
                m_IsInitialising = False
            Catch ex As Exception
                Throw ex
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Copies every rule value into the controls and works out which controls are enabled or
    ''' visible from the fixing types and the rule kind.
    ''' </summary>
    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True
        Try
        ' Reloads the rule from its joint first, so the values read below are current.
        m_CurrentRule.Joint.LoadData(m_CurrentRule)
        Dim Temp As String
        Dim Index As Long
        Dim Index2 As Long
        ' Holds 1-based level numbers separated by commas, for example "1,3".
        Dim DiagonalBraceRailLevels As String = m_CurrentRule(P_DIAGONAL_BRACE_LEVELS).Value

        ' Clears every check first, so a level that is no longer in the string ends up unchecked.
        For Index = 0 To DiagonalBraceRailLevelsList.Items.Count - 1
            DiagonalBraceRailLevelsList.SetItemCheckState(Index, CheckState.Unchecked)
        Next Index
        ' Empty pieces are skipped, and so are numbers outside 1 to the item count. Example: "2,7"
        ' with 4 items checks only index 1.
        For Each Temp In DiagonalBraceRailLevels.Split(CType(",", Char))
            If Temp <> "" Then
                Index2 = CLng(Temp)
                If Index2 > 0 And Index2 <= DiagonalBraceRailLevelsList.Items.Count Then
                    DiagonalBraceRailLevelsList.SetItemCheckState(Index2 - 1, CheckState.Checked)
                End If
            End If
        Next
        ' The combo holds a single item, the raw level string, so when closed it simply displays
        ' the chosen levels.
        FirstSetLowerRailLevelList.Items.Clear()
        FirstSetLowerRailLevelList.Items.Add(m_CurrentRule(P_DIAGONAL_BRACE_LEVELS).Value)
        FirstSetLowerRailLevelList.SelectedIndex = 0

        ' A list type of 1 selects the first fixing table for that side; any other value selects
        ' the "_2" table.
        If m_CurrentRule("TopFixingListTypeLeft").Value = 1 Then
            TopFixingLeftList.tableName = "UK_CMB_TopFixing"
        Else
            TopFixingLeftList.tableName = "UK_CMB_TopFixing_2"
        End If
        If m_CurrentRule("TopFixingListTypeRight").Value = 1 Then
            TopFixingRightList.tableName = "UK_CMB_TopFixing"
        Else
            TopFixingRightList.tableName = "UK_CMB_TopFixing_2"
        End If
        TopFixingLeftList.stringKey = m_CurrentRule("TopFixingLeft").Value
        TopFixingRightList.stringKey = m_CurrentRule("TopFixingRight").Value

        SettingOutXLeftEdit.DoubleValue = m_CurrentRule("SettingOutXLeft").Value
        SettingOutYLeftEdit.DoubleValue = m_CurrentRule("SettingOutYLeft").Value
        SettingOutXRightEdit.DoubleValue = m_CurrentRule("SettingOutXRight").Value
        SettingOutYRightEdit.DoubleValue = m_CurrentRule("SettingOutYRight").Value
        DDBFixingOffsetEdit.DoubleValue = m_CurrentRule("DDBFixingOffset").Value
        ' Each left fixing type decides which setting-out edits are editable and which picture is
        ' shown. An unrecognised key enables both edits and leaves the picture unchanged. For
        ' example, "RigidFixCleat" allows only the Y offset.
        Select Case TopFixingLeftList.stringKey
            Case "RigidFix"
                SettingOutXLeftEdit.Enabled = True
                SettingOutYLeftEdit.Enabled = True
                DiagonalBraceBitmap1L.Key = 20956
            Case "RailCleat"
                SettingOutXLeftEdit.Enabled = False
                SettingOutYLeftEdit.Enabled = False
                DiagonalBraceBitmap1L.Key = 20958
            Case "RigidFixPlate"
                SettingOutXLeftEdit.Enabled = True
                SettingOutYLeftEdit.Enabled = True
                DiagonalBraceBitmap1L.Key = 20960
            Case "RigidFixCleat"
                SettingOutXLeftEdit.Enabled = False
                SettingOutYLeftEdit.Enabled = True
                DiagonalBraceBitmap1L.Key = 20962
            Case Else
                SettingOutXLeftEdit.Enabled = True
                SettingOutYLeftEdit.Enabled = True

        End Select
        ' Works the same way as the left side, with its own picture keys.
        Select Case TopFixingRightList.stringKey
            Case "RigidFix"
                SettingOutXRightEdit.Enabled = True
                SettingOutYRightEdit.Enabled = True
                DiagonalBraceBitmap1R.Key = 20957
            Case "RailCleat"
                SettingOutXRightEdit.Enabled = False
                SettingOutYRightEdit.Enabled = False
                DiagonalBraceBitmap1R.Key = 20959
            Case "RigidFixPlate"
                SettingOutXRightEdit.Enabled = True
                SettingOutYRightEdit.Enabled = True
                DiagonalBraceBitmap1R.Key = 20961
            Case "RigidFixCleat"
                SettingOutXRightEdit.Enabled = False
                SettingOutYRightEdit.Enabled = True
                DiagonalBraceBitmap1R.Key = 20963
            Case Else
                SettingOutXRightEdit.Enabled = True
                SettingOutYRightEdit.Enabled = True

        End Select
        ' When both sides are equal, the right setting-out edits are disabled, overriding whatever
        ' the right fixing type set above.
        If m_CurrentRule("TopFixingEqualBothSides").Value = 1 Then
            EqualSettingOutsCheck.Value = True
            SettingOutXRightEdit.Enabled = False
            SettingOutYRightEdit.Enabled = False
        Else
            EqualSettingOutsCheck.Value = False
        End If
        ' The right fixing list is locked only when sides are equal and both sides use the same
        ' table. If the tables differ, the right list stays editable.
        If m_CurrentRule("TopFixingEqualBothSides").Value = 1 Then
            If m_CurrentRule("TopFixingListTypeLeft").Value = m_CurrentRule("TopFixingListTypeRight").Value Then
                TopFixingRightList.Enabled = False
            Else
                TopFixingRightList.Enabled = True
            End If
        Else
            TopFixingRightList.Enabled = True
        End If
        ' The DDB offset can be edited only for side rail rules with exactly 3 rows and strut type
        ' "RS".
        If m_CurrentRule.GetType.BaseType.Name = "SideRailAntiSagType1" Then
            If m_CurrentRule("NumberOfRows").Value = 3 Then
                If m_CurrentRule("StrutType").Value = "RS" Then
                    DDBFixingOffsetEdit.Enabled = True
                Else
                    DDBFixingOffsetEdit.Enabled = False
                End If
            Else
                DDBFixingOffsetEdit.Enabled = False
            End If
        Else
            DDBFixingOffsetEdit.Enabled = False
        End If
        ' For a cantilever roof rule only one side's setting-out edits are shown. When the
        ' restraint position is "Left", the right edits are moved to the top positions of the left
        ' edits, so they appear in their place.
        If m_CurrentRule.GetType.BaseType.Name = "RoofAntiSagType1" Then
            If m_CurrentRule("IsCantilever").Value = 1 Then
                EqualSettingOutsCheck.Visible = False
                If m_CurrentRule("CantileverPurlinRestraintPosition").Value = "Left" Then
                    SettingOutXLeftEdit.Visible = False
                    SettingOutYLeftEdit.Visible = False
                    SettingOutXRightEdit.Visible = True
                    SettingOutYRightEdit.Visible = True
                    SettingOutXRightEdit.Enabled = True
                    SettingOutYRightEdit.Enabled = True
                    SettingOutXRightEdit.Top = SettingOutXLeftEdit.Top
                    SettingOutYRightEdit.Top = SettingOutYLeftEdit.Top
                Else
                    SettingOutXLeftEdit.Visible = True
                    SettingOutYLeftEdit.Visible = True
                    SettingOutXLeftEdit.Enabled = True
                    SettingOutYLeftEdit.Enabled = True
                    SettingOutXRightEdit.Visible = False
                    SettingOutYRightEdit.Visible = False
                End If
            End If
        End If
        Finally
            ' Runs even if a lookup throws, so the page never stays stuck ignoring user edits.
            m_IsInitialising = False
        End Try
    End Sub

    ''' <summary>
    ''' Fills the level checklist from the member count and sizes it as a popup.
    ''' </summary>
    Private Sub SetResourceStrings()
        Dim Index As Short
        Dim NumRailLevels As Integer

        NumRailLevels = m_CurrentRule.Item(P_NUMBER_OF_MEMBERS).Value
        ' Adds one fewer item than there are members, numbered from 1. For example, NumberOfRails
        ' = 5 gives items 1 to 4.
        For Index = 1 To NumRailLevels - 1
            DiagonalBraceRailLevelsList.Items.Add(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetUPSString(83905) & " " & Index, CheckState.Unchecked)
        Next Index
        ' The height allows for one more row than there are items and is capped at 182. For
        ' example, with an ItemHeight of 13, 5 members gives 65, while 20 members gives 260, which
        ' is capped at 182.
        DiagonalBraceRailLevelsList.Height = DiagonalBraceRailLevelsList.ItemHeight * NumRailLevels
        If DiagonalBraceRailLevelsList.Height > 182 Then
            DiagonalBraceRailLevelsList.Height = 182
        End If
        DiagonalBraceRailLevelsList.BringToFront()
        DiagonalBraceRailLevelsList.SetSelected(0, True)

    End Sub

    ''' <summary>
    ''' Like every edit handler below, it skips saving and rebuilding when the control already
    ''' matches the rule, which avoids rebuilding on echoed events.
    ''' </summary>
    Private Sub TopFixingLeftList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopFixingLeftList.SelChange
        If m_IsInitialising Then Exit Sub
        If TopFixingLeftList.stringKey = m_CurrentRule("TopFixingLeft").Value Then Exit Sub
        m_CurrentRule("TopFixingLeft").Value = TopFixingLeftList.stringKey
        ' Saves first so that UpdateDrivenConstruction rebuilds from the new value.
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    ''' <summary>
    ''' Stores the left X setting-out offset as a double.
    ''' </summary>
    Private Sub SettingOutXLeftEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutXLeftEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_CurrentRule("SettingOutXLeft").Value = SettingOutXLeftEdit.DoubleValue Then Exit Sub
        m_CurrentRule("SettingOutXLeft").Value = SettingOutXLeftEdit.DoubleValue
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    ''' <summary>
    ''' Stores the left Y setting-out offset.
    ''' </summary>
    Private Sub SettingOutYLeftEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutYLeftEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_CurrentRule("SettingOutYLeft").Value = SettingOutYLeftEdit.DoubleValue Then Exit Sub
        m_CurrentRule("SettingOutYLeft").Value = SettingOutYLeftEdit.DoubleValue
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    ''' <summary>
    ''' Stores the right fixing key.
    ''' </summary>
    Private Sub TopFixingRightList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopFixingRightList.SelChange
        If m_IsInitialising Then Exit Sub
        If TopFixingRightList.stringKey = m_CurrentRule("TopFixingRight").Value Then Exit Sub
        m_CurrentRule("TopFixingRight").Value = TopFixingRightList.stringKey
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    ''' <summary>
    ''' Stores the right X setting-out offset.
    ''' </summary>
    Private Sub SettingOutXRightEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutXRightEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_CurrentRule("SettingOutXRight").Value = SettingOutXRightEdit.DoubleValue Then Exit Sub
        m_CurrentRule("SettingOutXRight").Value = SettingOutXRightEdit.DoubleValue
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    ''' <summary>
    ''' Stores the right Y setting-out offset.
    ''' </summary>
    Private Sub SettingOutYRightEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutYRightEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_CurrentRule("SettingOutYRight").Value = SettingOutYRightEdit.DoubleValue Then Exit Sub
        m_CurrentRule("SettingOutYRight").Value = SettingOutYRightEdit.DoubleValue
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    ''' <summary>
    ''' Closes the popup when focus leaves it, unless focus went to the combo, whose MouseDown
    ''' handles the toggle. Hiding the list raises VisibleChanged, which commits the levels.
    ''' </summary>
    Private Sub DiagonalBraceRailLevelsList_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiagonalBraceRailLevelsList.LostFocus
        If FirstSetLowerRailLevelList.Focused Then
            DiagonalBraceRailLevelsList.Visible = True
        Else
            DiagonalBraceRailLevelsList.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Turns the combo into a toggle for the checklist popup. The native dropdown is cancelled, and
    ''' the list gets focus so that its LostFocus fires when the user clicks elsewhere.
    ''' </summary>
    Private Sub FirstSetLowerRailLevelList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FirstSetLowerRailLevelList.MouseDown
        FirstSetLowerRailLevelList.DroppedDown = False
        If Not DiagonalBraceRailLevelsList.Visible Then
            DiagonalBraceRailLevelsList.BringToFront()
            DiagonalBraceRailLevelsList.Visible = True
            DiagonalBraceRailLevelsList.Focus()
            DiagonalBraceRailLevelsList.Show()
            DiagonalBraceRailLevelsList.SetSelected(DiagonalBraceRailLevelsList.SelectedIndex, True)
        Else
            DiagonalBraceRailLevelsList.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Hiding the popup is the point at which checked levels are saved. m_Levels holds the string
    ''' last built by ItemCheck.
    ''' </summary>
    Private Sub DiagonalBraceRailLevelsList_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiagonalBraceRailLevelsList.VisibleChanged
        If m_IsInitialising Then Exit Sub
        If Not DiagonalBraceRailLevelsList.Visible Then
            FirstSetLowerRailLevelList.Focus()
            ' Skips saving when the level string is unchanged.
            If m_CurrentRule(P_DIAGONAL_BRACE_LEVELS).Value = m_Levels Then Exit Sub
            m_CurrentRule(P_DIAGONAL_BRACE_LEVELS).Value = m_Levels
            m_CurrentRule.Joint.SaveData(m_CurrentRule)
            CurrentRule.Joint.UpdateDrivenConstruction()
        End If
    End Sub

    ''' <summary>
    ''' Clicking the label closes the popup, which commits the levels through VisibleChanged.
    ''' </summary>
    Private Sub FirstSetLowerRailLevelLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FirstSetLowerRailLevelLabel.MouseDown
        DiagonalBraceRailLevelsList.Visible = False
    End Sub

    ''' <summary>
    ''' Clicking empty page space closes the popup in the same way.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        DiagonalBraceRailLevelsList.Visible = False
    End Sub

    ''' <summary>
    ''' Keeps the combo's own list closed, so only the checklist popup is ever shown.
    ''' </summary>
    Private Sub FirstSetLowerRailLevelList_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstSetLowerRailLevelList.DropDown
        sender.DroppedDown = False
    End Sub

    ''' <summary>
    ''' The level string most recently built by ItemCheck. It is also rebuilt by the checks
    ''' UpdateDisplay makes while loading.
    ''' </summary>
    Private m_Levels As String
    ''' <summary>
    ''' ItemCheck is raised before the item's state changes. So the item being changed contributes
    ''' e.NewValue, and every other item contributes its current state. Example: with item 1
    ''' checked, checking item 3 gives "1,3," and then "1,3".
    ''' </summary>
    Private Sub DiagonalBraceRailLevelsList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles DiagonalBraceRailLevelsList.ItemCheck
        Dim Index As Integer

        m_Levels = ""
        For Index = 0 To DiagonalBraceRailLevelsList.Items.Count - 1
            If e.Index = Index Then
                If e.NewValue = CheckState.Checked Then
                    m_Levels = m_Levels & CStr(Index + 1) & ","
                End If
            Else
                If DiagonalBraceRailLevelsList.GetItemCheckState(Index) = CheckState.Checked Then
                    m_Levels = m_Levels & CStr(Index + 1) & ","
                End If
            End If

        Next Index
        ' Removes the trailing comma. If nothing is checked the string stays empty.
        If m_Levels.Length <> 0 Then
            m_Levels = m_Levels.Substring(0, m_Levels.Length - 1)
        End If

        ' The combo text updates straight away, but the rule is changed only when the popup
        ' closes.
        FirstSetLowerRailLevelList.Items.Clear()
        FirstSetLowerRailLevelList.Items.Add(m_Levels)
        FirstSetLowerRailLevelList.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Stores the DDB fixing offset.
    ''' </summary>
    Private Sub DDBFixingOffsetEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDBFixingOffsetEdit.ValueChanged
        If m_IsInitialising Then Exit Sub
        If m_CurrentRule("DDBFixingOffset").Value = DDBFixingOffsetEdit.DoubleValue Then Exit Sub
        m_CurrentRule("DDBFixingOffset").Value = DDBFixingOffsetEdit.DoubleValue
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    ''' <summary>
    ''' Each picture click only hides the popup, which commits the levels through VisibleChanged.
    ''' </summary>
    Private Sub DiagonalBraceBitmapCommon_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DiagonalBraceRailLevelsList.Visible = False
    End Sub

    Private Sub DiagonalBraceBitmap1L_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DiagonalBraceRailLevelsList.Visible = False
    End Sub

    Private Sub DiagonalBraceBitmap1R_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DiagonalBraceRailLevelsList.Visible = False
    End Sub

    ''' <summary>
    ''' There is no initialising guard here. Each click stores 1 or 0 and then saves and rebuilds,
    ''' even if the value is unchanged.
    ''' </summary>
    Private Sub EqualSettingOutsCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EqualSettingOutsCheck.ClickEvent
        If EqualSettingOutsCheck.Value Then
            m_CurrentRule("TopFixingEqualBothSides").Value = 1
        Else
            m_CurrentRule("TopFixingEqualBothSides").Value = 0
        End If
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub
End Class
