Imports d = DSCGEOMCOMLib
Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Base of the rules for vertical cold-rolled rails at a column (the rails of the walls on either
''' side of one column, fixed to it). Query selects the column, the rails on its left, the rails on
''' its right and the eaves beam on each side (Escape: none). CreateObjects sorts the rails from the
''' bottom up, reads the accessories data of the rail standard and of the eaves beam, and builds the
''' wall system: x along the rails, y up, z = x × y away from the column to the rails (the
''' outside of the wall), whichever side was picked as left; the origin on the column at the
''' lowest left rail's centre line.
''' </summary>
Public MustInherit Class VCRAtColumnBase1
    Inherits ASRuleBase

    Private Const PROMPT_COLUMN As Integer = 83046
    Private Const PROMPT_LEFT_RAILS As Integer = 83047
    Private Const PROMPT_RIGHT_RAILS As Integer = 83048
    Private Const PROMPT_LEFT_EAVES_BEAM As Integer = 83049
    Private Const PROMPT_RIGHT_EAVES_BEAM As Integer = 83050

    Private Const P_NUMBER_OF_LEFT_RAILS As String = "NumberOfLeftRails"
    Private Const P_NUMBER_OF_RIGHT_RAILS As String = "NumberOfRightRails"
    Private Const P_NUMBER_OF_LEFT_EAVES_BEAMS As String = "NumberOfLeftEavesBeams"
    Private Const P_NUMBER_OF_RIGHT_EAVES_BEAMS As String = "NumberOfRightEavesBeams"

#Region "What the base found, and the fields the derived rules fill"
    ''' <summary>
    ''' The manufacturer; the derived constructors set it.
    ''' </summary>
    Protected m_ManufacturerName As String = ""
    Protected m_SupportingColumn As a.StraightBeam
    Protected m_LeftSideRails As a.AstObjectsArr
    Protected m_RightSideRails As a.AstObjectsArr
    Protected m_LeftEavesBeam As a.StraightBeam
    Protected m_RightEavesBeam As a.StraightBeam
    Protected m_RailData As New ColdRolledSectionData
    Protected m_EavesBraceData As New EavesBrace
    Protected m_SystemCS As d.CS3d
    Protected m_ResultObjects As a.AstObjectsArr
    Protected m_RailCount As Integer
    Protected m_StrutFixingBolts() As a.Bolt
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Registers what Query selected and the rail's template key; the derived constructors call it.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add(P_NUMBER_OF_LEFT_RAILS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_RIGHT_RAILS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_LEFT_EAVES_BEAMS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_RIGHT_EAVES_BEAMS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add("Rail", "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.Table)
        End With
    End Sub

    Public ReadOnly Property NumberOfLeftRails() As Integer
        Get
            Return CInt(Me(P_NUMBER_OF_LEFT_RAILS).Value)
        End Get
    End Property

    Public ReadOnly Property NumberOfRightRails() As Integer
        Get
            Return CInt(Me(P_NUMBER_OF_RIGHT_RAILS).Value)
        End Get
    End Property

    ''' <summary>
    ''' An eaves beam was selected on either side.
    ''' </summary>
    Public ReadOnly Property IsEavesBeam() As Boolean
        Get
            Return CInt(Me(P_NUMBER_OF_LEFT_EAVES_BEAMS).Value) + CInt(Me(P_NUMBER_OF_RIGHT_EAVES_BEAMS).Value) > 0
        End Get
    End Property

    ''' <summary>
    ''' Selects the column, the left rails, the right rails (Escape: none) and the eaves beams.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As a.AstUI)
        MyBase.Query(pAstUI)
        Dim Inputs As a.AstObjectsArr = ThisJoint.CreateObjectsArray()
        Dim Picked As Object = Nothing
        GeneralHelpers.SelectSingleObject(pAstUI, a.eClassType.kStraightBeamObject, Picked, PROMPT_COLUMN, False)
        Inputs.Add(Picked)
        Dim Rails As a.AstObjectsArr = Nothing
        GeneralHelpers.SelectMultipleObjects(pAstUI, a.eClassType.kStraightBeamObject, Rails, PROMPT_LEFT_RAILS, False)
        For Each Rail As Object In Rails
            Inputs.Add(Rail)
        Next
        Me(P_NUMBER_OF_LEFT_RAILS).Value = Rails.Count
        Me("Rail").Value = CType(Rails(0), a.IBeam).getProfType().getKey()
        Dim RightRails As Integer = 0
        Try
            GeneralHelpers.SelectMultipleObjects(pAstUI, a.eClassType.kStraightBeamObject, Rails, PROMPT_RIGHT_RAILS, False)
            For Each Rail As Object In Rails
                Inputs.Add(Rail)
            Next
            RightRails = Rails.Count
        Catch ex As System.Runtime.InteropServices.COMException When ex.ErrorCode = ASErrorCodes.InputAbortCode OrElse ex.ErrorCode = ASErrorCodes.SelectionCancelCode
        End Try
        Me(P_NUMBER_OF_RIGHT_RAILS).Value = RightRails
        Dim EavesBeams As Integer = 0
        If RoofAntiSagBase1.SelectOptional(pAstUI, PROMPT_LEFT_EAVES_BEAM, Picked) Then
            Inputs.Add(Picked)
            EavesBeams = 1
        End If
        Me(P_NUMBER_OF_LEFT_EAVES_BEAMS).Value = EavesBeams
        EavesBeams = 0
        If RoofAntiSagBase1.SelectOptional(pAstUI, PROMPT_RIGHT_EAVES_BEAM, Picked) Then
            Inputs.Add(Picked)
            EavesBeams = 1
        End If
        Me(P_NUMBER_OF_RIGHT_EAVES_BEAMS).Value = EavesBeams
        ThisJoint.InputObjects = Inputs
        CheckTemplateTable()
    End Sub

    ''' <summary>
    ''' Splits the inputs (objects the rule added after them are left alone), checks the rails, sorts
    ''' them and builds the wall system. The derived rules create the rails' fixings after this call.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        m_ResultObjects = ThisJoint.CreateObjectsArray()
        Dim Inputs As a.AstObjectsArr = ThisJoint.InputObjects
        Dim Index As Integer = 0
        m_SupportingColumn = Inputs(Index) : Index += 1
        Dim Left As New List(Of a.StraightBeam)
        Dim Right As New List(Of a.StraightBeam)
        For Count As Integer = 1 To NumberOfLeftRails + NumberOfRightRails
            Dim Rail As a.StraightBeam = Inputs(Index) : Index += 1
            If Count <= NumberOfLeftRails Then Left.Add(Rail) Else Right.Add(Rail)
            ' Every rail must be one of the manufacturer's; the first gives the rail data.
            Dim Data As ColdRolledSectionData = ColdRolledSectionData.Read(Rail, m_ManufacturerName, 10)
            If Count = 1 Then m_RailData = Data
        Next
        m_LeftEavesBeam = Nothing
        m_RightEavesBeam = Nothing
        If CInt(Me(P_NUMBER_OF_LEFT_EAVES_BEAMS).Value) > 0 Then m_LeftEavesBeam = Inputs(Index) : Index += 1
        If CInt(Me(P_NUMBER_OF_RIGHT_EAVES_BEAMS).Value) > 0 Then m_RightEavesBeam = Inputs(Index) : Index += 1
        m_EavesBraceData = New EavesBrace
        If IsEavesBeam Then
            m_EavesBraceData.SetBeamData(ColdRolledSectionData.Read(IIf(m_LeftEavesBeam Is Nothing, m_RightEavesBeam, m_LeftEavesBeam), m_ManufacturerName, 12))
        End If

        Dim ColumnCentre As d.Point3d = GeometryHelpers.CrossSectionCentre(m_SupportingColumn, a.eBeamEnd.kStart)
        Dim XAxis As d.Vector3d = SideAntiSagBase2.WallXAxis(Left(0), ColumnCentre)
        m_SystemCS = SideAntiSagBase2.WallSystem(XAxis, Left, ColumnCentre)
        m_LeftSideRails = SideAntiSagBase2.SortedBy(Left, m_SystemCS, 1)
        m_RightSideRails = SideAntiSagBase2.SortedBy(Right, m_SystemCS, 1)
    End Sub
End Class
