' A property page that shows and edits the side diagonal brace settings of an UltraSideRailAntiSag
' rule. Assigning CurrentRule fills the rail level list and calls UpdateDisplay. UpdateDisplay
' loads the joint's data, copies the rule's values into the controls and sets which controls are
' enabled from the design-rule flag, the rail levels and the chosen top fixings. Each control
' handler writes one value back to the rule, saves it through the joint, rebuilds driven
' construction and redisplays. m_IsInitialising is raised while UpdateDisplay runs, so handlers
' ignore any change events raised while the page writes to its own controls.
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Public Class UltraSideDiagonalBracesPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' The rule being edited, which stays Nothing until CurrentRule is assigned. Only the rail
    ''' level handler checks for Nothing, so a rule must be assigned before the other controls are
    ''' used.
    ''' </summary>
    Private m_ThisRule As UltraSideRailAntiSag
    ''' <summary>
    ''' Reentrancy guard. While it is True, every handler exits at once, so filling the controls
    ''' never writes back to the rule.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASBaseLibrary.ASRuleBase)

            ' CType throws if the value is a different rule type. Nothing passes the cast, and the
            ' next check then leaves without touching the display.
            m_ThisRule = CType(value, UltraSideRailAntiSag)
            If m_ThisRule Is Nothing Then
                Exit Property
            End If

            'add in values for lists
            For i As Integer = 1 To m_ThisRule.NumberOfRails - 1
                ' Adds one entry for each gap between rails. For example, NumberOfRails = 4 runs i
                ' over 1 to 3 and adds three items, each being the looked-up text followed by its
                ' number. With one rail or none, nothing is added.
                DbRailLevelsList.AddItems(DatabaseUtilities.GetUPSString(83905) & " " & i)
            Next

            'update the display
            UpdateDisplay()

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True
        ' The flag is set before any control is written. The Finally block clears it even if
        ' LoadData or a property access throws; otherwise every handler would keep exiting early.
        Try

        'load in the database for the joint
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' Control values come from the rule only after LoadData has run on the joint for this
        ' rule.
        DbDesignRuleCheck.Value = m_ThisRule.DiagonalBraceUseDesingRule
        DbRailLevelsList.Levels = m_ThisRule.DiagonalBraceRailLevels

        TopFixingLeftList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingLeft
        BoltPositionXLeftEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXLeft
        SettingOutXLeftEdit.DoubleValue = m_ThisRule.SideDiagonalBraceSettingOutXLeft
        SettingOutYLeftEdit.DoubleValue = m_ThisRule.SideDiagonalBraceSettingOutYLeft

        TopFixingEqualBothSidesCheck.Value = m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides
        TopFixingRightList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingRight
        BoltPositionXRightEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXRight
        SettingOutXRightEdit.DoubleValue = m_ThisRule.SideDiagonalBraceSettingOutXRight
        SettingOutYRightEdit.DoubleValue = m_ThisRule.SideDiagonalBraceSettingOutYRight

        ' When the design rule is used, the rail level list is locked. It can only be edited when
        ' the design rule is off.
        If m_ThisRule.DiagonalBraceUseDesingRule Then
            DbRailLevelsList.Enabled = False

        Else
            DbRailLevelsList.Enabled = True

        End If
        ' The top-fixing controls are usable only once at least one rail level is set. If the
        ' levels are Nothing or an empty string, the Else branch disables all nine of them, the
        ' equal-both-sides check included.
        If (Not (m_ThisRule.DiagonalBraceRailLevels Is Nothing)) AndAlso (m_ThisRule.DiagonalBraceRailLevels <> "") Then

            TopFixingEqualBothSidesCheck.Enabled = True
            TopFixingLeftList.Enabled = True
            TopFixingRightList.Enabled = True

            ' With equal-both-sides ticked, the right fixing list is disabled and only the left
            ' choice can be edited.
            If TopFixingEqualBothSidesCheck.Value Then
                TopFixingRightList.Enabled = False
            Else
                TopFixingRightList.Enabled = True
            End If


            ' The left fixing key chooses which left edits are live. "RailCleatNonStandard"
            ' enables only bolt position X, "ColumnFixing" enables setting-out X and Y, and any
            ' other key disables all three.
            If TopFixingLeftList.stringKey = "RailCleatNonStandard" Then
                BoltPositionXLeftEdit.Enabled = True
                SettingOutXLeftEdit.Enabled = False
                SettingOutYLeftEdit.Enabled = False
            ElseIf TopFixingLeftList.stringKey = "ColumnFixing" Then
                BoltPositionXLeftEdit.Enabled = False
                SettingOutXLeftEdit.Enabled = True
                SettingOutYLeftEdit.Enabled = True
            Else
                BoltPositionXLeftEdit.Enabled = False
                SettingOutXLeftEdit.Enabled = False
                SettingOutYLeftEdit.Enabled = False
            End If

            ' The right side uses the same key mapping but also needs equal-both-sides to be off.
            ' For example, "ColumnFixing" with the check ticked falls to the Else branch, and all
            ' three right edits are disabled.
            If TopFixingRightList.stringKey = "RailCleatNonStandard" AndAlso TopFixingEqualBothSidesCheck.Value = False Then
                BoltPositionXRightEdit.Enabled = True
                SettingOutXRightEdit.Enabled = False
                SettingOutYRightEdit.Enabled = False
            ElseIf TopFixingRightList.stringKey = "ColumnFixing" AndAlso TopFixingEqualBothSidesCheck.Value = False Then
                BoltPositionXRightEdit.Enabled = False
                SettingOutXRightEdit.Enabled = True
                SettingOutYRightEdit.Enabled = True
            Else
                BoltPositionXRightEdit.Enabled = False
                SettingOutXRightEdit.Enabled = False
                SettingOutYRightEdit.Enabled = False
            End If
        Else
            ' No rail levels: every top-fixing control is disabled, whatever values they hold.
            TopFixingLeftList.Enabled = False
            BoltPositionXLeftEdit.Enabled = False
            SettingOutXLeftEdit.Enabled = False
            SettingOutYLeftEdit.Enabled = False

            TopFixingRightList.Enabled = False
            BoltPositionXRightEdit.Enabled = False
            SettingOutXRightEdit.Enabled = False
            SettingOutYRightEdit.Enabled = False
            TopFixingEqualBothSidesCheck.Enabled = False

        End If
        Finally
            ' Handlers respond to user edits again once the controls are filled.
            m_IsInitialising = False
        End Try

    End Sub

    ''' <summary>
    ''' Every handler below follows the same steps: guard, skip if unchanged, store on the rule,
    ''' SaveData, UpdateDrivenConstruction, UpdateDisplay, then focus.
    ''' </summary>
    Private Sub DbDesignRuleCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles DbDesignRuleCheck.ClickEvent

        If m_IsInitialising Then Exit Sub
        ' Clicks that leave the value as stored are ignored, so no save or rebuild happens for a
        ' no-op.
        If m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value Then Exit Sub

        'save the changes
        m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value

        ' The rule is saved through its joint before driven construction is updated.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()

        ' Focus goes back to the check box after the redisplay.
        DbDesignRuleCheck.Focus()

    End Sub

    ''' <summary>
    ''' Clicking the page background closes the rail levels drop-down.
    ''' </summary>
    Private Sub UltraSideDiagonalBracesPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

        'close the list if open
        DbRailLevelsList.ListVisible = False

    End Sub

    ''' <summary>
    ''' This is the only handler that also checks for a missing rule or list before reading them.
    ''' </summary>
    Private Sub DbRailLevelsList_ChangeCompleted() Handles DbRailLevelsList.ChangeCompleted

        If (CurrentRule Is Nothing) Then Exit Sub
        If (DbRailLevelsList Is Nothing) Then Exit Sub
        If m_IsInitialising Then Exit Sub
        ' The levels are compared as strings, and only a different string is saved.
        If m_ThisRule.DiagonalBraceRailLevels = DbRailLevelsList.Levels Then Exit Sub

        'save the changes
        m_ThisRule.DiagonalBraceRailLevels = DbRailLevelsList.Levels

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()

        ' Redisplay matters here: going from empty to non-empty levels enables the top-fixing
        ' controls, and the reverse disables them.
        DbRailLevelsList.Focus()

    End Sub

    ''' <summary>
    ''' The left key decides which left edits are enabled, so the redisplay re-applies that mapping.
    ''' </summary>
    Private Sub TopFixingLeftList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopFixingLeftList.SelChange

        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceTopFixingLeft = TopFixingLeftList.stringKey Then Exit Sub

        'save the changes
        m_ThisRule.SideDiagonalBraceTopFixingLeft = TopFixingLeftList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()
        ' Focus is called on an Object, which relies on late binding.
        sender.Focus()

    End Sub

    ''' <summary>
    ''' Doubles are compared exactly, so any change at all is saved and triggers a rebuild.
    ''' </summary>
    Private Sub BoltPositionXLeftEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoltPositionXLeftEdit.ValueChanged

        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceBoltPositionXLeft = BoltPositionXLeftEdit.DoubleValue Then Exit Sub

        'save the changes
        m_ThisRule.SideDiagonalBraceBoltPositionXLeft = BoltPositionXLeftEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()
        sender.Focus()

    End Sub

    ''' <summary>
    ''' Left setting-out X; this edit is enabled only while the left key is "ColumnFixing".
    ''' </summary>
    Private Sub SettingOutXLeftEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutXLeftEdit.ValueChanged

        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceSettingOutXLeft = SettingOutXLeftEdit.DoubleValue Then Exit Sub

        'save the changes
        m_ThisRule.SideDiagonalBraceSettingOutXLeft = SettingOutXLeftEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()
        sender.Focus()

    End Sub

    ''' <summary>
    ''' Left setting-out Y; this edit is enabled under the same condition as setting-out X.
    ''' </summary>
    Private Sub SettingOutYLeftEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutYLeftEdit.ValueChanged

        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceSettingOutYLeft = SettingOutYLeftEdit.DoubleValue Then Exit Sub

        'save the changes
        m_ThisRule.SideDiagonalBraceSettingOutYLeft = SettingOutYLeftEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()
        sender.Focus()

    End Sub

    ''' <summary>
    ''' Right bolt position X; this edit is enabled only for "RailCleatNonStandard" with
    ''' equal-both-sides off.
    ''' </summary>
    Private Sub BoltPositionXRightEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoltPositionXRightEdit.ValueChanged

        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceBoltPositionXRight = BoltPositionXRightEdit.DoubleValue Then Exit Sub

        'save the changes
        m_ThisRule.SideDiagonalBraceBoltPositionXRight = BoltPositionXRightEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()
        sender.Focus()

    End Sub

    ''' <summary>
    ''' Right setting-out X; this edit is enabled only for "ColumnFixing" with equal-both-sides off.
    ''' </summary>
    Private Sub SettingOutXRightEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutXRightEdit.ValueChanged

        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceSettingOutXRight = SettingOutXRightEdit.DoubleValue Then Exit Sub

        'save the changes
        m_ThisRule.SideDiagonalBraceSettingOutXRight = SettingOutXRightEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()
        sender.Focus()

    End Sub

    ''' <summary>
    ''' Right setting-out Y; this edit is enabled under the same condition as right setting-out X.
    ''' </summary>
    Private Sub SettingOutYRightEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingOutYRightEdit.ValueChanged


        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceSettingOutYRight = SettingOutYRightEdit.DoubleValue Then Exit Sub

        'save the changes
        m_ThisRule.SideDiagonalBraceSettingOutYRight = SettingOutYRightEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()
        sender.Focus()

    End Sub

    ''' <summary>
    ''' The right key takes effect on the display only while equal-both-sides is unticked.
    ''' </summary>
    Private Sub TopFixingRightList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopFixingRightList.SelChange

        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceTopFixingRight = TopFixingRightList.stringKey Then Exit Sub

        'save the changes
        m_ThisRule.SideDiagonalBraceTopFixingRight = TopFixingRightList.stringKey

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()
        sender.Focus()

    End Sub

    ''' <summary>
    ''' Toggling equal-both-sides switches the right fixing list and the right edits between enabled
    ''' and disabled on the redisplay.
    ''' </summary>
    Private Sub TopFixingEqualBothSidesCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopFixingEqualBothSidesCheck.ClickEvent


        If m_IsInitialising Then Exit Sub
        If m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = TopFixingEqualBothSidesCheck.Value Then Exit Sub

        'save the changes
        m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = TopFixingEqualBothSidesCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'update the property page
        UpdateDisplay()
        sender.Focus()

    End Sub

End Class
