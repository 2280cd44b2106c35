' Shows and edits the diagonal brace settings of a ZenreNiaSideRailAntiSagNew rule on a property
' page. Assigning CurrentRule fills the rail level list and calls UpdateDisplay. UpdateDisplay
' reloads the rule from its joint, copies the values into the controls and enables or disables
' controls by the chosen options. Each control handler writes one changed value back to the rule,
' saves it through the joint, rebuilds driven construction and then refreshes the page. Every
' handler shares the m_IsInitialising flag so that events raised while UpdateDisplay fills the
' controls are not written back.
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib

Public Class ZenreNiaSideDiagonalsPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay runs. Without it, setting a control's value there could fire
    ''' its handler, which would save, rebuild and call UpdateDisplay again.
    ''' </summary>
    Dim m_IsInitialising As Boolean = False
    ''' <summary>
    ''' The rule this page edits. It is Nothing until CurrentRule is set, and every handler except
    ''' DbRailLevelsList_ChangeCompleted reads it without checking.
    ''' </summary>
    Dim m_ThisRule As ZenreNiaSideRailAntiSagNew

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)

            m_ThisRule = Value

            ' Assigning Nothing stores it and leaves the controls untouched.
            If m_ThisRule Is Nothing Then Return

            ' Adds one entry for each gap between rails, labelled with a looked-up string and the
            ' index. Four rails give entries 1 to 3, and one rail or fewer adds nothing.
            For I As Integer = 1 To m_ThisRule.NumberOfRails - 1
                DbRailLevelsList.AddItems(DatabaseUtilities.GetUPSString(83905) & " " & I)
            Next
            UpdateDisplay()

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' The Finally block resets the flag even if loading or a control assignment throws, so
        ' later user edits are not silently ignored.
        Try
        ' Reloads the rule from the joint first, so the controls show the last saved state.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        ' A stored "-" is treated as no rail levels and is turned into an empty string before it
        ' reaches the list and the check below.
        If m_ThisRule.DiagonalBraceRailLevels = "-" Then m_ThisRule.DiagonalBraceRailLevels = ""

        DbDesignRuleCheck.Value = m_ThisRule.DiagonalBraceUseDesingRule
        DbRailLevelsList.Levels = m_ThisRule.DiagonalBraceRailLevels
        DbProfileList.stringKey = m_ThisRule.DiagonalBraceProfile
        DbTypeList.stringKey = m_ThisRule.DiagonalBraceType

        TopFixingLeftList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingLeft
        BoltPositionXLeftEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXLeft
        TopFixingEqualBothSidesCheck.Value = m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides
        TopFixingRightList.stringKey = m_ThisRule.SideDiagonalBraceTopFixingRight
        BoltPositionXRightEdit.DoubleValue = m_ThisRule.SideDiagonalBraceBoltPositionXRight

        ' The rail level list is locked while the design rule check is on.
        If DbDesignRuleCheck.Value = True Then
            DbRailLevelsList.Enabled = False
        Else
            DbRailLevelsList.Enabled = True
        End If

        ' Top fixing controls apply only when at least one rail level is chosen; with Nothing or
        ' an empty string, all five are disabled.
        If m_ThisRule.DiagonalBraceRailLevels IsNot Nothing AndAlso m_ThisRule.DiagonalBraceRailLevels <> "" Then

            TopFixingLeftList.Enabled = True
            TopFixingRightList.Enabled = True
            TopFixingEqualBothSidesCheck.Enabled = True
            ' The left bolt X position can be edited only for the "RailCleatNonStandard" fixing.
            If m_ThisRule.SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard" Then
                BoltPositionXLeftEdit.Enabled = True
            Else
                BoltPositionXLeftEdit.Enabled = False
            End If

            ' With equal on both sides set, both right-side controls are disabled, whatever the
            ' right fixing value is.
            If m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = True Then
                TopFixingRightList.Enabled = False
                BoltPositionXRightEdit.Enabled = False
            Else
                If m_ThisRule.SideDiagonalBraceTopFixingRight = "RailCleatNonStandard" Then
                    BoltPositionXRightEdit.Enabled = True
                Else
                    BoltPositionXRightEdit.Enabled = False
                End If

            End If
        Else
            TopFixingLeftList.Enabled = False : TopFixingRightList.Enabled = False
            BoltPositionXLeftEdit.Enabled = False : BoltPositionXRightEdit.Enabled = False
            TopFixingEqualBothSidesCheck.Enabled = False
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub
    Private Sub ZenreNiaSideDiagonalsPage_Click( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click

        ' Clicking the page background closes the rail levels dropdown.
        DbRailLevelsList.ListVisible = False

    End Sub

    Private Sub DbDesignRuleCheck_ClickEvent( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DbDesignRuleCheck.ClickEvent

        If m_IsInitialising = True Then Return
        ' Exits when the value is unchanged, so a repeated event does not save and rebuild again.
        If m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value Then Exit Sub
        m_ThisRule.DiagonalBraceUseDesingRule = DbDesignRuleCheck.Value
        ' Order matters: save the rule to the joint, rebuild driven construction, then
        ' UpdateDisplay reloads from the joint and recomputes enabled states.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub
    Private Sub DbRailLevelsList_ChangeCompleted() Handles DbRailLevelsList.ChangeCompleted

        If m_IsInitialising = True Then Return
        ' Unlike the other handlers, this one also returns when no rule or list is present.
        If m_ThisRule Is Nothing Then Return
        If DbRailLevelsList Is Nothing Then Return

        ' Levels are compared as strings. Changing them from empty to non-empty, or back, switches
        ' the top fixing controls on or off in UpdateDisplay.
        If m_ThisRule.DiagonalBraceRailLevels = DbRailLevelsList.Levels Then Exit Sub
        m_ThisRule.DiagonalBraceRailLevels = DbRailLevelsList.Levels
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub
    Private Sub DbProfileList_SelChange( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DbProfileList.SelChange

        If m_IsInitialising = True Then Return
        ' Profile and type keys are stored as the lists' string keys, so a selection with the same
        ' key does nothing.
        If m_ThisRule.DiagonalBraceProfile = DbProfileList.stringKey Then Exit Sub
        m_ThisRule.DiagonalBraceProfile = DbProfileList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub
    Private Sub DbTypeList_SelChange( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DbTypeList.SelChange

        If m_IsInitialising = True Then Return
        If m_ThisRule.DiagonalBraceType = DbTypeList.stringKey Then Exit Sub
        m_ThisRule.DiagonalBraceType = DbTypeList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub
    Private Sub TopFixingLeftList_SelChange(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles TopFixingLeftList.SelChange

        If m_IsInitialising = True Then Return
        If m_ThisRule.SideDiagonalBraceTopFixingLeft = TopFixingLeftList.stringKey Then Exit Sub
        ' Choosing or leaving "RailCleatNonStandard" here toggles the left bolt X edit after the
        ' refresh.
        m_ThisRule.SideDiagonalBraceTopFixingLeft = TopFixingLeftList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

    Private Sub BoltPositionXLeftEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoltPositionXLeftEdit.ValueChanged
        If m_IsInitialising = True Then Return
        ' Doubles are compared exactly, so any difference, however small, counts as a change and
        ' triggers save and rebuild.
        If m_ThisRule.SideDiagonalBraceBoltPositionXLeft = BoltPositionXLeftEdit.DoubleValue Then Exit Sub
        m_ThisRule.SideDiagonalBraceBoltPositionXLeft = BoltPositionXLeftEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub TopFixingEqualBothSidesCheck_ClickEvent(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles TopFixingEqualBothSidesCheck.ClickEvent

        If m_IsInitialising = True Then Return
        If m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = TopFixingEqualBothSidesCheck.Value Then Exit Sub
        ' Toggling this changes whether UpdateDisplay enables the right fixing list and the right
        ' bolt X edit.
        m_ThisRule.SideDiagonalBraceTopFixingEqualBothSides = TopFixingEqualBothSidesCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub
    Private Sub TopFixingRightList_SelChange( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopFixingRightList.SelChange

        If m_IsInitialising = True Then Return
        ' The right fixing is still saved if equal on both sides is set, but its controls are
        ' disabled in that state, so user changes arrive only when the option is off.
        If m_ThisRule.SideDiagonalBraceTopFixingRight = TopFixingRightList.stringKey Then Exit Sub
        m_ThisRule.SideDiagonalBraceTopFixingRight = TopFixingRightList.stringKey
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub BoltPositionXRightEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoltPositionXRightEdit.ValueChanged
        If m_IsInitialising = True Then Return
        ' Same exact comparison and save, rebuild and refresh sequence as the left bolt position.
        If m_ThisRule.SideDiagonalBraceBoltPositionXRight = BoltPositionXRightEdit.DoubleValue Then Exit Sub
        m_ThisRule.SideDiagonalBraceBoltPositionXRight = BoltPositionXRightEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
