' A property page that shows a TrimmerConnection rule's auto-form direction and bolt settings in
' five selection lists, and writes each change back to the rule. Assigning CurrentRule copies the
' rule's string values into the lists and then calls UpdateDisplay. UpdateDisplay reloads the
' joint data and enables or disables the lists according to the secondary member type, the bolt
' arrangement and the countersunk-bolt flag. Each list's SelChange handler stores the new key on
' the rule, saves it through the rule's joint and updates the driven construction. If any of those
' steps throws, the handler shows the exception message beside that list through
' InvalidInputIndicator.
Option Explicit On 

Imports System.ComponentModel

Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib

Public Class AutoFormPage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay is running; its Finally block resets it even when that method
    ''' throws.
    ''' </summary>
    Private m_IsInitialising As Boolean = False

    ''' <summary>
    ''' The rule being edited; UpdateDisplay and every handler dereference it, so they expect
    ''' CurrentRule to have been set to a non-Nothing rule first.
    ''' </summary>
    Private m_ThisRule As TrimmerConnection

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            ' CType throws if the rule is not a TrimmerConnection; Nothing is let through and
            ' leaves the lists untouched.
            m_ThisRule = CType(Value, TrimmerConnection)
            If m_ThisRule Is Nothing Then
                Exit Property
            End If

            Me.AutoformDirList.stringKey = m_ThisRule.AutoFormDirection
            Me.BoltArrangementList.stringKey = m_ThisRule.BoltArrangement
            Me.TypePBoltDiaList.stringKey = m_ThisRule.TypePBoltDiameter
            Me.TypePBoltCenList.stringKey = m_ThisRule.TypePBoltCentres
            Me.TypeWNoOfBoltsList.stringKey = m_ThisRule.TypeWNumberOfBolts

            ' Called after the keys are set, so the enabled states match the newly assigned rule.
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        Dim IsMainJtype As Boolean

        ' Joint data is loaded into the rule before SecondaryMember is read from it.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        ' Only the first six characters decide the type: "MCON L" selects the main type, while
        ' "MCON P" or any other prefix leaves IsMainJtype False. A value shorter than six
        ' characters makes Substring throw.
        Select Case CStr(m_ThisRule("SecondaryMember").Value.Substring(0, 6))
            Case "MCON L"
                IsMainJtype = True
            Case "MCON P"
                IsMainJtype = False
        End Select

        ' First all five lists follow the member type; the checks below then narrow the three
        ' bolt-detail lists.
        If IsMainJtype = False Then
            Me.AutoformDirList.Enabled = False
            Me.TypePBoltCenList.Enabled = False
            Me.TypePBoltDiaList.Enabled = False
            Me.TypeWNoOfBoltsList.Enabled = False
            Me.BoltArrangementList.Enabled = False
        Else
            Me.AutoformDirList.Enabled = True
            Me.TypePBoltCenList.Enabled = True
            Me.TypePBoltDiaList.Enabled = True
            Me.TypeWNoOfBoltsList.Enabled = True
            Me.BoltArrangementList.Enabled = True
        End If
        ' Example: main type, "TypeP" and UseCSKBoltMain False give diameter and centres enabled
        ' and number of bolts disabled. With UseCSKBoltMain True, all three are disabled while
        ' direction and arrangement stay enabled.
        If IsMainJtype And m_ThisRule.BoltArrangement = "TypeP" And m_ThisRule.UseCSKBoltMain = False Then
            Me.TypePBoltDiaList.Enabled = True
        Else
            Me.TypePBoltDiaList.Enabled = False
        End If

        If IsMainJtype And m_ThisRule.BoltArrangement = "TypeP" And m_ThisRule.UseCSKBoltMain = False Then
            Me.TypePBoltCenList.Enabled = True
        Else
            Me.TypePBoltCenList.Enabled = False
        End If

        ' Number of bolts is offered only for the "TypeW" arrangement, under the same main-type
        ' and countersunk conditions.
        If IsMainJtype And m_ThisRule.BoltArrangement = "TypeW" And m_ThisRule.UseCSKBoltMain = False Then
            Me.TypeWNoOfBoltsList.Enabled = True
        Else
            Me.TypeWNoOfBoltsList.Enabled = False
        End If

        Finally
            m_IsInitialising = False
        End Try

    End Sub

#End Region

#Region " Auto Form Direction "

    ''' <summary>
    ''' Each SelChange handler follows the same order: set the rule value, save it to the joint,
    ''' update the driven construction, then clear the list's error.
    ''' </summary>
    Private Sub AutoformDirList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoformDirList.SelChange
        Try
            m_ThisRule.AutoFormDirection = Me.AutoformDirList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            ' An empty message removes any error left on this list by an earlier failed change.
            InvalidInputIndicator.SetError(Me.AutoformDirList, "")
        Catch ex As Exception
            ' A failure at any step leaves the error icon on this list; values already assigned to
            ' the rule are not rolled back.
            InvalidInputIndicator.SetError(Me.AutoformDirList, ex.Message)
        End Try
    End Sub

#End Region

#Region " Bolt Arrangement List "

    ''' <summary>
    ''' The chosen key is what UpdateDisplay compares with "TypeP" and "TypeW" when it next runs.
    ''' </summary>
    Private Sub BoltArrangementList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoltArrangementList.SelChange
        Try
            m_ThisRule.BoltArrangement = Me.BoltArrangementList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.BoltArrangementList, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.BoltArrangementList, ex.Message)
        End Try
    End Sub

#End Region

#Region " TypeP Bolt Diameter List "

    Private Sub TypePBoltDiaList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypePBoltDiaList.SelChange
        Try
            m_ThisRule.TypePBoltDiameter = Me.TypePBoltDiaList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.TypePBoltDiaList, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.TypePBoltDiaList, ex.Message)
        End Try
    End Sub

#End Region

#Region " TypeP Bolt Centres List "

    Private Sub TypePBoltCenList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypePBoltCenList.SelChange
        Try
            m_ThisRule.TypePBoltCentres = Me.TypePBoltCenList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.TypePBoltCenList, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.TypePBoltCenList, ex.Message)
        End Try
    End Sub

#End Region

#Region " TypeW Number Of Bolts List "

    Private Sub TypeWNoOfBoltsList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeWNoOfBoltsList.SelChange
        Try
            m_ThisRule.TypeWNumberOfBolts = Me.TypeWNoOfBoltsList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.TypeWNoOfBoltsList, "")
        Catch ex As Exception
            InvalidInputIndicator.SetError(Me.TypeWNoOfBoltsList, ex.Message)
        End Try
    End Sub

#End Region

End Class
