''' <summary>
''' Property page for an ApexTieLanriLor rule. Each edit writes the rule value, saves it to
''' the joint and then rebuilds the driven construction.
''' </summary>
Public Class ApexTieDesignSystem
    Inherits ASBaseLibrary.ASPropertyPageBase


    Private m_ThisRule As ApexTieLanriLor

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get

        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Try
                ' A rule of another type makes CType throw, and the message is shown. A Nothing
                ' value leaves the page unfilled.
                m_ThisRule = CType(Value, ApexTieLanriLor)

                If m_ThisRule Is Nothing Then
                    Exit Property
                End If

                'get current values
                ' then set the display appropriately.
                TiePositionsList.stringKey = m_ThisRule.Item("ApexSystemType").Value
                Setout1_UDEdit.DoubleValue = m_ThisRule.Item("SettingOut1").Value
                Setout2_UDEdit.DoubleValue = m_ThisRule.Item("SettingOut2").Value
                ApexTiePlacementList.stringKey = m_ThisRule.Item("ApexTiePlacement").Value

                ' Runs after the controls are loaded because it reads Setout1_UDEdit to decide
                ' whether Setout2 is enabled.
                UpdateDisplay()

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Any failure, including a Nothing rule, is caught and shown in a message box. The control
    ''' states set before the failure are kept.
    ''' </summary>
    Public Overrides Sub UpdateDisplay()
        Try
            'allow all changes to the joint
            m_ThisRule.Joint.LoadData(m_ThisRule)

            'initially disable all fields, determine how the controls will be displayed
            TiePositionsList.Enabled = False
            Setout1_UDEdit.Enabled = False
            Setout2_UDEdit.Enabled = False
            Setout3_UDEdit.Enabled = False
            ' Setout3 has no change handler and is always disabled, so on this page it only shows
            ' the rule value, refreshed on every display.
            Setout3_UDEdit.DoubleValue = m_ThisRule.Item("SettingOut3").Value

            ' When a design system exists, the system type and setout fields all stay disabled.
            If m_ThisRule.Item("DesignSystemExist").Value = eDesignSystemExist.kDSNotExist Then
                TiePositionsList.Enabled = True
                If m_ThisRule.Item("ApexSystemType").Value = "UserDefined" Then
                    'show user defined settings
                    Setout1_UDEdit.Enabled = True
                    ' Setout2 needs a positive Setout1. A zero or negative value keeps it
                    ' disabled.
                    If Setout1_UDEdit.DoubleValue > 0 Then
                        'Setout2 only enabled if setout1 is also set
                        Setout2_UDEdit.Enabled = True
                    Else
                        'User needs to set setout1 first..
                        Setout2_UDEdit.Enabled = False
                    End If
                Else
                    'hide user defined settings
                    Setout1_UDEdit.Enabled = False
                    Setout2_UDEdit.Enabled = False
                End If
            End If
            ' Decided on its own, whether or not a design system exists.
            ApexTiePlacementList.Enabled = GetLeftRightRequired()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub TiePositionsList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TiePositionsList.SelChange
        Try
            ' The rule item is set before saving, so it keeps the new value even if SaveData or
            ' the rebuild throws. The error is cleared only when both succeed.
            m_ThisRule.Item("ApexSystemType").Value = TiePositionsList.stringKey

            m_ThisRule.Joint.SaveData(m_ThisRule)

            'update the dependant joints and the construction geometry
            m_ThisRule.Joint.UpdateDrivenConstruction()

            'User defined setout text value is validated in the rule
            'This logic disables the software from working for incorrect settings
            'clear any existing errors
            InvalidInputIndicator.SetError(TiePositionsList, "")

        Catch ex As Exception
            'inform the user that the value is now incorrect.
            InvalidInputIndicator.SetError(TiePositionsList, ex.Message)
        End Try
    End Sub

    Private Sub Setout1_UDEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Setout1_UDEdit.ValueChanged
        Try
            'Setout 1 and 2 values
            m_ThisRule.Item("SettingOut1").Value = Setout1_UDEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)

            'update the dependant joints and the construction geometry
            m_ThisRule.Joint.UpdateDrivenConstruction()

            'User defined setout text value is validated in the rule
            'This logic disables the software from working for incorrect settings
            'clear any existing errors
            InvalidInputIndicator.SetError(Setout1_UDEdit, "")

        Catch ex As Exception
            'inform the user that the value is now incorrect.
            InvalidInputIndicator.SetError(Setout1_UDEdit, ex.Message)
        End Try
    End Sub

    Private Sub Setout2_UDEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Setout2_UDEdit.ValueChanged
        Try
            'Setout 1 and 2 values
            m_ThisRule.Item("SettingOut2").Value = Setout2_UDEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)

            'update the dependant joints and the construction geometry
            m_ThisRule.Joint.UpdateDrivenConstruction()

            'User defined setout text value is validated in the rule
            'This logic disables the software from working for incorrect settings
            'clear any existing errors
            InvalidInputIndicator.SetError(Setout2_UDEdit, "")

        Catch ex As Exception
            'inform the user that the value is now incorrect.
            InvalidInputIndicator.SetError(Setout2_UDEdit, ex.Message)
        End Try
    End Sub

    Private Sub ApexTiePlacementList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApexTiePlacementList.SelChange
        Try
            m_ThisRule.Item("ApexTiePlacement").Value = ApexTiePlacementList.stringKey

            m_ThisRule.Joint.SaveData(m_ThisRule)

            'update the dependant joints and the construction geometry
            m_ThisRule.Joint.UpdateDrivenConstruction()

            'User defined setout text value is validated in the rule
            'This logic disables the software from working for incorrect settings
            'clear any existing errors
            InvalidInputIndicator.SetError(ApexTiePlacementList, "")

        Catch ex As Exception
            'inform the user that the value is now incorrect.
            InvalidInputIndicator.SetError(ApexTiePlacementList, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True only when the first input beam's section is found in the accessories table and column 8
    ''' of that row is zero. Exceptions reach the caller's handler.
    ''' </summary>
    Private Function GetLeftRightRequired() As Boolean
        'to find if plates required must determine if a labelling profile is a UC
        'if it is then labelling profile size must be known
        'A check must then be carried out to see if "LeftRightRequired" is set to 1 or 2

        Dim UDCADTable As New DSCODBCCOMLib.OdbcTable
        Dim ObjBeam As AstSTEELAUTOMATIONLib.IStraightBeam
        Dim ResultKey
        UDCADTable.SetCurrent("UK_SPT_CR_Accessories")
        ' The first input object is assumed to be a straight beam. Any other type fails here.
        ObjBeam = m_ThisRule.Joint.InputObjects.Item(0)
        UDCADTable.AddSearchCriteria(2, ObjBeam.getProfType.getSectionName)

        ResultKey = UDCADTable.Search

        ' ResultKey is untyped, so the no-match value -1 is compared as text.
        If ResultKey.ToString = "-1" Then
            'not found return false
            GetLeftRightRequired = False
            Exit Function
        End If
        'Label profile size from UDCAD
        UDCADTable.SetCurrentKey(ResultKey)

        'extract element 8 - does not need rotation
        If UDCADTable.GetAt(8) <> 0 Then
            'false
            GetLeftRightRequired = False
            Exit Function
        End If

        ' Reached only when column 8 of the matched row is zero.
        GetLeftRightRequired = True

    End Function

End Class
