' Shows five drop-down lists that hold string settings of a rule object and writes user changes
' back through the rule's joint. Setting CurrentRule stores the rule, copies its five values into
' the lists and then calls UpdateDisplay. The five SelChange handlers each write one list's key
' into the rule, save the rule through its joint, rebuild the driven construction and then show or
' clear an error beside that list. All members share m_ThisRule.
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary

Public Class AutoFormDoublePage
    Inherits ASBaseLibrary.ASPropertyPageBase


    ''' <summary>
    ''' True only while UpdateDisplay runs. The Finally block resets it, so an exception from
    ''' LoadData cannot leave it set.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TrimmerConnectionDouble

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule

        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)

            ' The rule is stored before the null check, so assigning Nothing clears the page's
            ' rule without touching the lists.
            m_ThisRule = Value

            If m_ThisRule Is Nothing Then Return
            ' The lists are filled from the rule's values before UpdateDisplay passes the rule to
            ' the joint's LoadData.
            AutoformDirDList.stringKey = m_ThisRule.AutoFormDirection
            BoltArrangementDList.stringKey = m_ThisRule.BoltArrangement
            TypePBoltDiaDList.stringKey = m_ThisRule.TypePBoltDiameter
            TypePBoltCenDList.stringKey = m_ThisRule.TypePBoltCentres
            TypeWNoOfBoltsDList.stringKey = m_ThisRule.TypeWNumberOfBolts

            UpdateDisplay()

        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True
        Try
        ' Throws if no rule has been assigned. The setter only reaches this call with a non-null
        ' rule.
        CType(m_ThisRule.Joint, IJoint).LoadData(CType(m_ThisRule, IRule))

        ' With every list disabled, the user cannot make a new selection on this page after a
        ' refresh.
        AutoformDirDList.Enabled = False
        BoltArrangementDList.Enabled = False
        TypePBoltDiaDList.Enabled = False
        TypePBoltCenDList.Enabled = False
        TypeWNoOfBoltsDList.Enabled = False

        AutoformDirDList.Enabled = False
        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub AutoformDirDList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoformDirDList.SelChange
        Try
            m_ThisRule.AutoFormDirection = AutoformDirDList.stringKey
            ' Saving comes before UpdateDrivenConstruction, so the rebuild works from the newly
            ' saved setting.
            CType(m_ThisRule.Joint, IJoint).SaveData(CType(m_ThisRule, IRule))
            CType(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
            ' An empty message clears any error shown beside this list by an earlier failed
            ' change.
            Me.InvalidInputIndicator.SetError(AutoformDirDList, "")
        Catch ex As Exception
            ' The rule property may already hold the new key even when the save or rebuild fails.
            Me.InvalidInputIndicator.SetError(AutoformDirDList, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same set, save, rebuild and error-report sequence as the direction handler.
    ''' </summary>
    Private Sub BoltArrangementDList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoltArrangementDList.SelChange
        Try
            m_ThisRule.BoltArrangement = BoltArrangementDList.stringKey
            CType(m_ThisRule.Joint, IJoint).SaveData(CType(m_ThisRule, IRule))
            CType(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(BoltArrangementDList, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(BoltArrangementDList, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence, applied to the bolt diameter setting.
    ''' </summary>
    Private Sub TypePBoltDiaDList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypePBoltDiaDList.SelChange
        Try
            m_ThisRule.TypePBoltDiameter = TypePBoltDiaDList.stringKey
            CType(m_ThisRule.Joint, IJoint).SaveData(CType(m_ThisRule, IRule))
            CType(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(TypePBoltDiaDList, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(TypePBoltDiaDList, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence, applied to the bolt centres setting.
    ''' </summary>
    Private Sub TypePBoltCenDList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypePBoltCenDList.SelChange
        Try
            m_ThisRule.TypePBoltCentres = TypePBoltCenDList.stringKey
            CType(m_ThisRule.Joint, IJoint).SaveData(CType(m_ThisRule, IRule))
            CType(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(TypePBoltCenDList, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(TypePBoltCenDList, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence, applied to the number-of-bolts setting.
    ''' </summary>
    Private Sub TypeWNoOfBoltsDList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeWNoOfBoltsDList.SelChange
        Try
            m_ThisRule.TypeWNumberOfBolts = TypeWNoOfBoltsDList.stringKey
            CType(m_ThisRule.Joint, IJoint).SaveData(CType(m_ThisRule, IRule))
            CType(m_ThisRule.Joint, IJoint).UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(TypeWNoOfBoltsDList, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(TypeWNoOfBoltsDList, ex.Message)
        End Try
    End Sub


End Class
