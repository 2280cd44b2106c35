' Shows and edits a roof anti-sag rule's diagonal brace settings: a design-rule checkbox and a
' list of purlin levels. Assigning CurrentRule fills the level list and calls UpdateDisplay, which
' loads joint data and copies rule values into the controls. Each change handler writes the new
' value to the rule, saves it through the joint, updates driven construction, then reloads the
' display.
Option Explicit On 

Imports ASBaseLibrary

Partial Public Class TalvedexRoofDiagonalsPage

    Dim m_ThisRule As TalvedexRoofAntiSag
    ''' <summary>
    ''' Set only during UpdateDisplay, so control events raised while values are loaded are ignored
    ''' by both handlers.
    ''' </summary>
    Dim m_IsInitialising As Boolean = False

    Public Sub New()
        MyBase.new()
        InitializeComponent()
    End Sub

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_CurrentRule = Value
            m_ThisRule = CType(Value, TalvedexRoofAntiSag)
            If (m_CurrentRule Is Nothing) Then Exit Property
            Dim i As Integer
            ' With NumberOfPurlins 5 this adds items numbered 1 to 4; with 1 or fewer nothing is
            ' added.
            For i = 1 To m_ThisRule.NumberOfPurlins - 1
                DbPurlinLevelsList.AddItems(GeneralHelpers.DatabaseUtilities.GetUPSString(83905) & " " & i)
            Next

            UpdateDisplay()

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        ' Finally clears the flag even if loading throws, so later user edits still reach the
        ' handlers.
        Try
        m_ThisRule.Joint.LoadData(m_ThisRule)
        DbDesignRuleCheck.Value = m_ThisRule.DiagonaBraceDesingRule
        DbPurlinLevelsList.Levels = m_ThisRule.DiagonalBracePurlinLevels
        ' While the design rule is on, the levels list is disabled and only the stored levels are
        ' shown.
        If DbDesignRuleCheck.Value = True Then
            DbPurlinLevelsList.Enabled = False
        Else
            DbPurlinLevelsList.Enabled = True
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub TalvedexRoofDiagonalsPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Clicking the page background collapses the level list's dropdown.
        DbPurlinLevelsList.ListVisible = False
    End Sub

    Private Sub DbPurlinLevelsList_ChangeCompleted() Handles DbPurlinLevelsList.ChangeCompleted
        If Me.CurrentRule Is Nothing Then Exit Sub
        If Me.DbPurlinLevelsList Is Nothing Then Exit Sub
        If m_IsInitialising Then Exit Sub
        ' Skips saving and rebuilding when the levels are unchanged.
        If m_ThisRule.DiagonalBracePurlinLevels = DbPurlinLevelsList.Levels Then Exit Sub

        m_ThisRule.DiagonalBracePurlinLevels = DbPurlinLevelsList.Levels
        m_ThisRule.Joint.SaveData(m_ThisRule)

        ' Rebuilds after saving; UpdateDisplay then reloads the controls from the saved rule.
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub DbDesignRuleCheck_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DbDesignRuleCheck.ClickEvent
        If m_IsInitialising Then Exit Sub
        If m_ThisRule.DiagonaBraceDesingRule = DbDesignRuleCheck.Value Then Exit Sub

        m_ThisRule.DiagonaBraceDesingRule = DbDesignRuleCheck.Value
        m_ThisRule.Joint.SaveData(m_ThisRule)

        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

End Class
