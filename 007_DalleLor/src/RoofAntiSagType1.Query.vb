Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary

Partial Public Class RoofAntiSagType1

    Private Const PROMPT_FIRST_RAFTER As Integer = 83036
    Private Const PROMPT_SECOND_RAFTER As Integer = 83037
    Private Const PROMPT_PURLINS As Integer = 83038
    Private Const PROMPT_EAVES_BEAM As Integer = 83039
    Private Const PROMPT_RIDGE_EAVES_BEAM As Integer = 83040

    ''' <summary>
    ''' Selects the first rafter, the second rafter (left out with Escape for a cantilever), the
    ''' purlins of this maker, then an eaves beam and a ridge eaves beam, each of which may be left
    ''' out. The inputs are kept in the order CreateMyObjects reads them - rafters, eaves beams,
    ''' purlins sorted up the roof, ridge eaves beams - with their counts, and the template row of
    ''' the selected sections gives the input properties.
    ''' </summary>
    Public Overrides Sub MyQuery(ByVal pAstUI As AstUI)
        Try
            Dim Rafters As AstObjectsArr = ThisJoint.CreateObjectsArray()
            Dim Picked As Object = Nothing
            SelectSingleObject(pAstUI, eClassType.kStraightBeamObject, Picked, PROMPT_FIRST_RAFTER, False)
            Rafters.Add(Picked)
            If SelectOptionalMember(pAstUI, PROMPT_SECOND_RAFTER, Picked) Then Rafters.Add(Picked)

            Dim Purlins As AstObjectsArr = Nothing
            SelectMultipleObjects(pAstUI, eClassType.kStraightBeamObject, Purlins, PROMPT_PURLINS, False)
            For Each Purlin As StraightBeam In Purlins
                CheckMember(Purlin, 11)
            Next
            SortingPurlins(Purlins)

            Dim EavesBeams As AstObjectsArr = ThisJoint.CreateObjectsArray()
            If SelectOptionalMember(pAstUI, PROMPT_EAVES_BEAM, Picked) Then
                CheckMember(Picked, 12)
                EavesBeams.Add(Picked)
            End If
            Dim RidgeBeams As AstObjectsArr = ThisJoint.CreateObjectsArray()
            If SelectOptionalMember(pAstUI, PROMPT_RIDGE_EAVES_BEAM, Picked) Then
                CheckMember(Picked, 12)
                RidgeBeams.Add(Picked)
            End If

            Dim Inputs As AstObjectsArr = ThisJoint.CreateObjectsArray()
            For Each Group As AstObjectsArr In New AstObjectsArr() {Rafters, EavesBeams, Purlins, RidgeBeams}
                For Each Member As Object In Group
                    Inputs.Add(Member)
                Next
            Next
            ThisJoint.InputObjects = Inputs

            Me(P_NUMBER_OF_RAFTERS).Value = Rafters.Count
            Me(P_NUMBER_OF_EAVESBEAMS).Value = EavesBeams.Count
            Me(P_NUMBER_OF_PURLINS).Value = Purlins.Count
            Me(P_NUMBER_OF_RIDGEBEAMS).Value = RidgeBeams.Count
            Me(P_IS_EAVES_BEAM).Value = IIf(EavesBeams.Count > 0, 1, 0)
            Me(P_IS_RIDGE_EAVES_BEAM).Value = IIf(RidgeBeams.Count > 0, 1, 0)
            Me(P_IS_CANTILEVER).Value = IIf(Rafters.Count = 1, 1, 0)

            Me(P_FIRST_RAFTER).Value = Rafters(0).getProfType().getKey()
            Me(P_SECOND_RAFTER).Value = Rafters(Rafters.Count - 1).getProfType().getKey()
            Me(P_PURLIN).Value = Purlins(0).getProfType().getKey()
            CheckTemplateTable()

            ' A single rafter carries cantilevered purlins: the side and offset of the restraint
            ' follow from the purlin ends.
            If Me(P_IS_CANTILEVER).Value = 1 Then CantileverValidations(Rafters(0), Purlins, True)
        Catch ex As COMException
            If ex.ErrorCode <> ASErrorCodes.InputAbortCode Then AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' A pick the user may leave out with Escape; False when he did.
    ''' </summary>
    Private Function SelectOptionalMember(ByVal pAstUI As AstUI, ByVal PromptId As Integer, ByRef Picked As Object) As Boolean
        Try
            SelectSingleObject(pAstUI, eClassType.kStraightBeamObject, Picked, PromptId, False)
            Return True
        Catch ex As COMException When ex.ErrorCode = ASErrorCodes.InputAbortCode OrElse ex.ErrorCode = ASErrorCodes.SelectionCancelCode
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rejects a member whose section this maker does not supply for the use (accessories table
    ''' column ExistColumn).
    ''' </summary>
    Private Sub CheckMember(ByVal Member As StraightBeam, ByVal ExistColumn As Integer)
        If Not ColdRolledMemberValidation(Member, ExistColumn) Then
            Throw New COMException(String.Format(DatabaseUtilities.GetGUIString(83550), Member.getProfType.getSectionName), ASErrorCodes.InputErrorCode)
        End If
    End Sub

End Class
