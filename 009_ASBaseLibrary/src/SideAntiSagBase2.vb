Imports d = DSCGEOMCOMLib
Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Base of the cold-rolled side-rail restraint rules (struts, sag bars, diagonal braces and the
''' eaves hanger between the side rails of one wall bay). Query selects the two columns, the rails
''' and the optional eaves beam on top; CreateObjects sorts the rails from the bottom up, builds the
''' wall system and reads the accessories data of the rail standard and of the eaves beam. The wall
''' system: x along the rails from the first column to the second, y up, z = x × y normal to the
''' wall from the columns to the rails, whichever column was picked first; its origin lies on the
''' first column at the lowest rail's height, on the rails' face on the -z side.
''' </summary>
Public MustInherit Class SideAntiSagBase2
    Inherits ColdRolledRuleBase

    Private Const PROMPT_FIRST_COLUMN As Integer = 83043
    Private Const PROMPT_SECOND_COLUMN As Integer = 83044
    Private Const PROMPT_RAILS As Integer = 83045
    Private Const PROMPT_EAVES_BEAM As Integer = 83039

    Private Const P_NUMBER_OF_RAILS As String = "NumberOfRails"
    Private Const P_NUMBER_OF_EAVES_BEAMS As String = "NumberOfEavesBeams"

#Region "Fields the derived rules fill"
    Protected m_RailCount As Integer
    Protected m_IsDiagonalBrace(,) As Boolean
    Protected m_StrutFixingBolts(,) As a.Bolt
#End Region

    Private m_SideRails As a.AstObjectsArr
    Private m_Support1 As a.StraightBeam
    Private m_Support2 As a.StraightBeam
    Private m_EavesBeam As a.StraightBeam
    Private m_SystemCS As d.CS3d
    Private m_BaySpan As Double
    Private m_RailData As New ColdRolledSectionData
    Private m_EavesBraceData As New EavesBrace

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Registers the keys of every side-rail restraint rule; the derived constructors call it.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("SideRailSystemType", "Standard", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("NumberOfRows", 1, ePersistency.Persistent, 1, New NonNegativeValidation, True, False)
            .Add(P_NUMBER_OF_RAILS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_EAVES_BEAMS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add("Rail", "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.Table)
        End With
    End Sub

    Public Property SideRailSystemType() As String
        Get
            Return CStr(Me("SideRailSystemType").Value)
        End Get
        Set(ByVal Value As String)
            Me("SideRailSystemType").Value = Value
        End Set
    End Property

    Public Property NumberOfRows() As Integer
        Get
            Return CInt(Me("NumberOfRows").Value)
        End Get
        Set(ByVal Value As Integer)
            Me("NumberOfRows").Value = Value
        End Set
    End Property
#End Region

#Region "The wall found by CreateObjects"
    ''' <summary>
    ''' The rails from the bottom (0) to the top.
    ''' </summary>
    Public ReadOnly Property SideRails() As a.AstObjectsArr
        Get
            Return m_SideRails
        End Get
    End Property

    Public ReadOnly Property NumberOfRails() As Integer
        Get
            Return CInt(Me(P_NUMBER_OF_RAILS).Value)
        End Get
    End Property

    ''' <summary>
    ''' The first column, at the origin of SystemCS.
    ''' </summary>
    Public ReadOnly Property Support1() As a.StraightBeam
        Get
            Return m_Support1
        End Get
    End Property

    Public ReadOnly Property Support2() As a.StraightBeam
        Get
            Return m_Support2
        End Get
    End Property

    Public ReadOnly Property EavesBeam() As a.StraightBeam
        Get
            Return m_EavesBeam
        End Get
    End Property

    Public ReadOnly Property IsEavesBeam() As Boolean
        Get
            Return CInt(Me(P_NUMBER_OF_EAVES_BEAMS).Value) > 0
        End Get
    End Property

    Public ReadOnly Property SystemCS() As d.CS3d
        Get
            Return m_SystemCS
        End Get
    End Property

    ''' <summary>
    ''' The distance between the two columns.
    ''' </summary>
    Public Property BaySpan() As Double
        Get
            Return m_BaySpan
        End Get
        Set(ByVal Value As Double)
            m_BaySpan = Value
        End Set
    End Property

    Public ReadOnly Property RailData() As ColdRolledSectionData
        Get
            Return m_RailData
        End Get
    End Property

    ''' <summary>
    ''' The eaves beam's data (its standard as KEY); the rules add the hanger data with
    ''' RoofAntiSagBase1.GetEavesBraceData.
    ''' </summary>
    Public ReadOnly Property EavesBraceData() As EavesBrace
        Get
            Return m_EavesBraceData
        End Get
    End Property
#End Region

#Region "Host calls"
    ''' <summary>
    ''' Selects the first and the second column, the rails, and the eaves beam (Escape: none).
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As a.AstUI)
        MyBase.Query(pAstUI)
        Dim Inputs As a.AstObjectsArr = ThisJoint.CreateObjectsArray()
        Dim Picked As Object = Nothing
        GeneralHelpers.SelectSingleObject(pAstUI, a.eClassType.kStraightBeamObject, Picked, PROMPT_FIRST_COLUMN, False)
        Inputs.Add(Picked)
        GeneralHelpers.SelectSingleObject(pAstUI, a.eClassType.kStraightBeamObject, Picked, PROMPT_SECOND_COLUMN, False)
        Inputs.Add(Picked)
        Dim Rails As a.AstObjectsArr = Nothing
        GeneralHelpers.SelectMultipleObjects(pAstUI, a.eClassType.kStraightBeamObject, Rails, PROMPT_RAILS, False)
        For Each Rail As Object In Rails
            Inputs.Add(Rail)
        Next
        Dim EavesBeams As Integer = 0
        If RoofAntiSagBase1.SelectOptional(pAstUI, PROMPT_EAVES_BEAM, Picked) Then
            Inputs.Add(Picked)
            EavesBeams = 1
        End If
        ThisJoint.InputObjects = Inputs
        Me(P_NUMBER_OF_RAILS).Value = Rails.Count
        Me(P_NUMBER_OF_EAVES_BEAMS).Value = EavesBeams
        Me("Rail").Value = CType(Rails(0), a.IBeam).getProfType().getKey()
        CheckTemplateTable()
    End Sub

    ''' <summary>
    ''' Splits the inputs, checks the rails against the manufacturer's accessories, sorts them and
    ''' builds the wall system and the bay span. The derived rules create the restraints after this.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        ' The bolt that fixes a strut at each row and rail (a rail's bolt is shared by its struts).
        ReDim m_StrutFixingBolts(4, NumberOfRails)
        Dim Inputs As a.AstObjectsArr = ThisJoint.InputObjects
        m_Support1 = Inputs(0)
        m_Support2 = Inputs(1)
        Dim Selected As New List(Of a.StraightBeam)
        For Index As Integer = 2 To NumberOfRails + 1
            Selected.Add(Inputs(Index))
        Next
        m_RailData = ReferenceSectionData(Selected, 10)
        m_EavesBeam = Nothing
        m_EavesBraceData = New EavesBrace
        If IsEavesBeam Then
            m_EavesBeam = Inputs(NumberOfRails + 2)
            m_EavesBraceData.SetBeamData(ColdRolledSectionData.Read(m_EavesBeam, ManufacturerName, 12))
        End If

        ' x along the rails, y up, z = x × y from the columns to the rails (the outside of the
        ' wall); the first column is the one at the lower x, whichever was picked first.
        Dim FirstCentre As d.Point3d = GeometryHelpers.CrossSectionCentre(m_Support1, a.eBeamEnd.kStart)
        Dim XAxis As d.Vector3d = WallXAxis(Selected(0), FirstCentre)
        Dim Span As Double = GeometryHelpers.CrossSectionCentre(m_Support2, a.eBeamEnd.kStart).Subtract(FirstCentre).DotProduct(XAxis)
        If Span < 0 Then
            m_Support1 = m_Support2 : m_Support2 = Inputs(0)
            FirstCentre = GeometryHelpers.CrossSectionCentre(m_Support1, a.eBeamEnd.kStart)
        End If
        m_BaySpan = Math.Abs(Span)
        m_SystemCS = WallSystem(XAxis, Selected, FirstCentre)
        ' Depths across the wall count from the rails' face on the -z side: the rail lies between
        ' z = 0 and its depth.
        Dim RailCS As d.CS3d = Selected(0).PhysicalCSStart
        Dim Depth As Double = Math.Abs(RailCS.ZAxis.DotProduct(m_SystemCS.ZAxis)) * m_RailData.Height + _
            Math.Abs(RailCS.YAxis.DotProduct(m_SystemCS.ZAxis)) * Selected(0).getProfType().getGeometricalData(a.eProfCommonData.kWidth)
        m_SystemCS.TranslateCS(ConstructionHelpers.ConstructVector3d(0.0, 0.0, -Depth / 2.0))
        m_SideRails = SortedBy(Selected, m_SystemCS, 1)
    End Sub
#End Region

    ''' <summary>
    ''' The direction along the rail for which z = x × up points from the support's centre to the
    ''' rail (the outside of the wall).
    ''' </summary>
    Friend Shared Function WallXAxis(ByVal Rail As a.StraightBeam, ByVal SupportCentre As d.Point3d) As d.Vector3d
        Dim XAxis As d.Vector3d = ConstructionHelpers.ConstructVector3d(Rail.getSysCSStart().XAxis)
        XAxis.Normalize()
        If XAxis.CrossProduct(ConstructionHelpers.ConstructVector3d(0, 0, 1)).DotProduct(ConstructionHelpers.ConstructPoint3d(Rail.PhysicalCSMid.Origin).Subtract(SupportCentre)) < 0 Then XAxis.Multiply(-1.0)
        Return XAxis
    End Function

    ''' <summary>
    ''' The coordinate system with x along the rails, y up and z = x × y, at the lowest
    ''' rail's centre line where it crosses the plane of the given point normal to x.
    ''' </summary>
    Friend Shared Function WallSystem(ByVal XAxis As d.Vector3d, ByVal Rails As IList(Of a.StraightBeam), ByVal AtPoint As d.Point3d) As d.CS3d
        Dim YAxis As d.Vector3d = ConstructionHelpers.ConstructVector3d(0, 0, 1)
        YAxis = YAxis.Add(VectorAlong(XAxis, -YAxis.DotProduct(XAxis)))
        YAxis.Normalize()
        Dim CS As New d.CS3d
        CS.XAxis = XAxis
        CS.YAxis = YAxis
        CS.ZAxis = XAxis.CrossProduct(YAxis)
        Dim Lowest As a.StraightBeam = Rails(0)
        For Each Rail As a.StraightBeam In Rails
            If Rail.StartPoint.z < Lowest.StartPoint.z Then Lowest = Rail
        Next
        Dim Origin As d.Point3d = GeometryHelpers.CrossSectionCentre(Lowest, a.eBeamEnd.kStart)
        Origin.Add(VectorAlong(XAxis, AtPoint.Subtract(Origin).DotProduct(XAxis)))
        CS.Origin = Origin
        Return CS
    End Function

    ''' <summary>
    ''' The members ordered by their centre's coordinate (0 x, 1 y) in the system.
    ''' </summary>
    Friend Shared Function SortedBy(ByVal Members As IEnumerable, ByVal CS As d.CS3d, ByVal Coordinate As Integer) As a.AstObjectsArr
        Dim ToSystem As d.Matrix3d = CS.Matrix3d.Inverse
        Dim Keyed As New List(Of KeyValuePair(Of Double, Object))
        For Each Member As a.IBeam In Members
            Dim Centre As d.Point3d = ConstructionHelpers.ConstructPoint3d(Member.PhysicalCSMid.Origin)
            Centre.TransformBy(ToSystem)
            Keyed.Add(New KeyValuePair(Of Double, Object)(IIf(Coordinate = 0, Centre.x, Centre.y), Member))
        Next
        Dim Sorted As New a.AstObjectsArrClass
        For Each Entry As KeyValuePair(Of Double, Object) In Keyed.OrderBy(Function(Pair) Pair.Key)
            Sorted.Add(Entry.Value)
        Next
        Return Sorted
    End Function

    ''' <summary>
    ''' The thickness of a rail section of the manufacturer (UK_SPT_CR_Accessories); the profile's web
    ''' thickness for any other section.
    ''' </summary>
    Public Shared Function GetRailThickness(ByVal Rail As a.IBeam, ByVal ManufacturerName As String) As Double
        Try
            Return ColdRolledSectionData.Read(Rail, ManufacturerName, 10).Thickness
        Catch ex As CancelRuleException
            Return Rail.getProfType().getGeometricalData(a.eProfCommonData.kWebThickness)
        End Try
    End Function
End Class
