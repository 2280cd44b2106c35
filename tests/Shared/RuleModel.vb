' The rules read the rules database and the prompts through the host's shared connections, so the
' tests run one after the other, as the host runs its rules.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The host's part for the tests of the VB rule folders (this file is linked into each of their test
''' projects): the members, the joint, the answers to the rule's prompts, the build, and what it
''' created.
''' </summary>
Partial Friend Class Model

    Shared Sub New()
        Try
            DotNetRoots.AstRegistry.registerInstallation()
        Catch ex As IO.IOException
            ' Another test process wrote the same settings at the same moment.
        End Try
    End Sub

    ''' <summary>
    ''' A straight beam whose section height runs along the z axis of a system turned about the beam
    ''' axis by Rotation degrees from the vertical plane.
    ''' </summary>
    Friend Shared Function Beam(ByVal SectionClass As String, ByVal Section As String, ByVal StartPoint As Double(), ByVal EndPoint As Double(), _
                                Optional ByVal Rotation As Double = 0.0, Optional ByVal Mirrored As Boolean = False) As StraightBeamClass
        Dim Along As Vector3d = ASBaseLibrary.ConstructionHelpers.ConstructVector3d(EndPoint(0) - StartPoint(0), EndPoint(1) - StartPoint(1), EndPoint(2) - StartPoint(2))
        Along.Normalize()
        Dim Height As Vector3d = ASBaseLibrary.ConstructionHelpers.ConstructVector3d(0, 0, 1)
        If Math.Abs(Along.z) > 0.9 Then Height = ASBaseLibrary.ConstructionHelpers.ConstructVector3d(1, 0, 0).CrossProduct(Along)
        Height.Normalize()
        Dim Across As Vector3d = Height.CrossProduct(Along)
        Dim Angle As Double = Rotation * Math.PI / 180.0
        Dim Turned As Vector3d = ASBaseLibrary.ConstructionHelpers.ConstructVector3d(Height.x * Math.Cos(Angle) - Across.x * Math.Sin(Angle), _
            Height.y * Math.Cos(Angle) - Across.y * Math.Sin(Angle), Height.z * Math.Cos(Angle) - Across.z * Math.Sin(Angle))
        Dim System As New CS3d
        System.XAxis = Along
        System.YAxis = Turned.CrossProduct(Along)
        System.ZAxis = Turned
        Dim Created As New StraightBeamClass(SectionClass, Section, Point(StartPoint), Point(EndPoint), System)
        Created.CrossSectionMirrored = Mirrored
        Return Created
    End Function

    Private Shared Function Point(ByVal Coordinates As Double()) As Point3d
        Return ASBaseLibrary.ConstructionHelpers.ConstructPoint3d(Coordinates(0), Coordinates(1), Coordinates(2))
    End Function

    ''' <summary>
    ''' A point of a roof rising along y at Pitch degrees: At along the rafter, Above over its axis.
    ''' </summary>
    Friend Shared Function OnRoof(ByVal x As Double, ByVal At As Double, ByVal Above As Double, Optional ByVal Pitch As Double = 10.0) As Double()
        Dim Sine As Double = Math.Sin(Pitch * Math.PI / 180.0)
        Dim Cosine As Double = Math.Cos(Pitch * Math.PI / 180.0)
        Return New Double() {x, At * Cosine - Above * Sine, At * Sine + Above * Cosine}
    End Function

    ''' <summary>
    ''' Places the rule as the host does: its joint, Query with the answers in order, the first build.
    ''' </summary>
    Friend Shared Function Place(ByVal Rule As IRule, ByVal ParamArray Answers As Object()) As JointClass
        Dim Joint As New JointClass
        Joint.Rule = Rule
        Rule.Joint = Joint
        Rule.Query(New AstUIClass(Answers))
        Joint.Build()
        Return Joint
    End Function

    ''' <summary>
    ''' A multiple pick of the members.
    ''' </summary>
    Friend Shared Function Picks(ByVal ParamArray Members As StraightBeamClass()) As AstObjectsArr
        Dim Picked As New AstObjectsArrClass
        For Each Member As StraightBeamClass In Members
            Picked.Add(Member)
        Next
        Return Picked
    End Function

    ''' <summary>
    ''' The straight beams the last build created, by the name of their role (without its number).
    ''' </summary>
    Friend Shared Function Created(ByVal Joint As JointClass, ByVal RoleName As String) As List(Of StraightBeamClass)
        Return Joint.Construction.OfType(Of StraightBeamClass).Where(Function(b) b.RoleObject IsNot Nothing AndAlso b.RoleObject.ToString.StartsWith(RoleName & "#")).ToList()
    End Function
End Class
