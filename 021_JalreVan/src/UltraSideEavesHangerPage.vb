''' <summary>
''' A property page that shows four checkbox settings of the current rule and writes each change
''' back to it. Assigning CurrentRule stores the rule, attaches a two-line message to the handing
''' checkbox and calls UpdateDisplay, which fills the boxes from the rule and works out which boxes
''' are enabled. Each click handler copies its box's value into the rule, saves it through the
''' rule's Joint, updates driven construction and redraws the page. The m_IsInitialising flag keeps
''' the handlers from saving while UpdateDisplay is setting checkbox values itself.
''' </summary>
Public Class UltraSideEavesHangerPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    Private m_ThisRule As UltraSideRailAntiSag
    ''' <summary>
    ''' True only while UpdateDisplay runs; every click handler exits early while it is set.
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
            m_ThisRule = value
            ' A Nothing rule leaves the page as it was, with no message and no redraw.
            If m_ThisRule Is Nothing Then
                Exit Property
            End If

            ' Chr(13) puts the two GUI strings on separate lines of the message. It is set on
            ' every non-null assignment, whatever the rule's values are.
            InvalidInputIndicator.SetError(ChangeHandingCheck, ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83611) & Chr(13) & ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83612))


            UpdateDisplay()

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()


        m_IsInitialising = True
        Try

        ' Joint.LoadData runs before any value is read from the rule below.
        Me.m_ThisRule.Joint.LoadData(m_ThisRule)


        SideRailSupportHangerCheck.Value = m_ThisRule.SideRailSupportHanger


        EavesBraceCounterSunkBoltCheck.Value = m_ThisRule.CounterSunkBolts

        EavesBraceCleatCheck.Value = m_ThisRule.EavesBraceCleat
        ChangeHandingCheck.Value = m_ThisRule.EavesBraceCleatChangeHand


        ' The hanger box is enabled only for an eaves beam whose cladding fixing type is not
        ' "ClipFix". For example, an eaves beam with ClipFix leaves the box disabled.
        If m_ThisRule.IsEavesBeam Then
            SideRailSupportHangerCheck.Enabled = True
        Else
            SideRailSupportHangerCheck.Enabled = False
        End If

        If m_ThisRule.SideRailCladdingFixingType = "ClipFix" Then
            SideRailSupportHangerCheck.Enabled = False
        End If


        If SideRailSupportHangerCheck.Value = True AndAlso SideRailSupportHangerCheck.Enabled = True Then
            EavesBraceCounterSunkBoltCheck.Enabled = True
            EavesBraceCleatCheck.Enabled = True
            ChangeHandingCheck.Enabled = True
        Else
            EavesBraceCounterSunkBoltCheck.Enabled = False
            EavesBraceCleatCheck.Enabled = False
            ChangeHandingCheck.Enabled = False

        End If
        ' This overrides the block above: with the hanger ticked but the cleat unticked, the
        ' handing box ends up disabled.
        If EavesBraceCleatCheck.Enabled = True AndAlso EavesBraceCleatCheck.Value = True Then
            ChangeHandingCheck.Enabled = True
        Else
            ChangeHandingCheck.Enabled = False

        End If


        Finally
            ' Clears the flag even if an exception is thrown, so clicks are still handled
            ' afterwards.
            m_IsInitialising = False
        End Try
    End Sub


    Private Sub SideRailSupportHangerCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SideRailSupportHangerCheck.ClickEvent
        'Update database
        If m_IsInitialising = True Then Exit Sub
        ' When the value has not changed, the handler skips the save, the rebuild and the redraw.
        If m_ThisRule.SideRailSupportHanger = SideRailSupportHangerCheck.Value Then Exit Sub
        m_ThisRule.SideRailSupportHanger = SideRailSupportHangerCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)

        m_ThisRule.Joint.UpdateDrivenConstruction()
        ' The redraw re-applies the enabling rules to the dependent boxes.
        UpdateDisplay()

    End Sub
    ''' <summary>
    ''' Follows the same guard, save, update and redraw steps as the hanger handler.
    ''' </summary>
    Private Sub EavesBraceCounterSunkBoltCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesBraceCounterSunkBoltCheck.ClickEvent
        'Update database
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.CounterSunkBolts = EavesBraceCounterSunkBoltCheck.Value Then Exit Sub
        m_ThisRule.CounterSunkBolts = EavesBraceCounterSunkBoltCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)

        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

    ''' <summary>
    ''' Redrawing here also switches the handing box on or off.
    ''' </summary>
    Private Sub EavesBraceCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles EavesBraceCleatCheck.ClickEvent
        'Update database
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.EavesBraceCleat = EavesBraceCleatCheck.Value Then Exit Sub
        m_ThisRule.EavesBraceCleat = EavesBraceCleatCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)

        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub

    ''' <summary>
    ''' Follows the same guard, save, update and redraw steps as the other handlers.
    ''' </summary>
    Private Sub ChangeHandingCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeHandingCheck.ClickEvent
        'Update database
        If m_IsInitialising = True Then Exit Sub
        If m_ThisRule.EavesBraceCleatChangeHand = ChangeHandingCheck.Value Then Exit Sub
        m_ThisRule.EavesBraceCleatChangeHand = ChangeHandingCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)

        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()

    End Sub


End Class
