Imports System.Runtime.InteropServices
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary

Partial Public Class SideRailAntiSagType1

    Private Const PROMPT_FIRST_COLUMN As Integer = 83043
    Private Const PROMPT_SECOND_COLUMN As Integer = 83044
    Private Const PROMPT_SIDE_RAILS As Integer = 83045

    ''' <summary>
    ''' Selects the two columns and the side rails of this maker between them. The inputs are kept
    ''' in the order CreateMyObjects reads them - first column, second column, rails sorted from the
    ''' bottom up - and the template row of the selected sections gives the input properties.
    ''' </summary>
    Public Overrides Sub MyQuery(ByVal pAstUI As AstUI)
        Try
            Dim FirstColumn As Object = Nothing
            Dim SecondColumn As Object = Nothing
            SelectSingleObject(pAstUI, eClassType.kStraightBeamObject, FirstColumn, PROMPT_FIRST_COLUMN, False)
            SelectSingleObject(pAstUI, eClassType.kStraightBeamObject, SecondColumn, PROMPT_SECOND_COLUMN, False)
            Dim Rails As AstObjectsArr = Nothing
            SelectMultipleObjects(pAstUI, eClassType.kStraightBeamObject, Rails, PROMPT_SIDE_RAILS, False)
            For Each Rail As StraightBeam In Rails
                If Not ColdRolledMemberValidation(Rail, 10) Then
                    Throw New COMException(String.Format(DatabaseUtilities.GetGUIString(83550), Rail.getProfType.getSectionName), ASErrorCodes.InputErrorCode)
                End If
            Next
            SortingRails(Rails)

            Dim Inputs As AstObjectsArr = ThisJoint.CreateObjectsArray()
            Inputs.Add(FirstColumn)
            Inputs.Add(SecondColumn)
            For Each Rail As Object In Rails
                Inputs.Add(Rail)
            Next
            ThisJoint.InputObjects = Inputs

            Me(P_FIRST_COLUMN).Value = FirstColumn.getProfType().getKey()
            Me(P_SECOND_COLUMN).Value = SecondColumn.getProfType().getKey()
            Me(P_RAIL).Value = Rails(0).getProfType().getKey()
            CheckTemplateTable()
        Catch ex As COMException
            If ex.ErrorCode <> ASErrorCodes.InputAbortCode Then AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

End Class
