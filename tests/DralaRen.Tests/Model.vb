' The rules read the rules database and the prompts through the host's shared connections, so the
' tests run one after the other, as the host runs its rules.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The members the tests place the rules on (ZenreNia purlins, rails and eaves beams on hot-rolled
''' rafters and columns), and the host's part: the joint, the answers to the rule's prompts, the
''' build, and what it created.
''' </summary>
Friend Class Model

    Shared Sub New()
        Try
            DotNetRoots.AstRegistry.registerInstallation()
        Catch ex As IO.IOException
            ' Another test process wrote the same settings at the same moment.
        End Try
    End Sub

    Private Shared ReadOnly Sine As Double = Math.Sin(10.0 * Math.PI / 180.0)
    Private Shared ReadOnly Cosine As Double = Math.Cos(10.0 * Math.PI / 180.0)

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
    ''' A point of a roof of 10 degrees pitch rising along y: At along the rafter, Above over its axis.
    ''' </summary>
    Private Shared Function OnRoof(ByVal x As Double, ByVal At As Double, ByVal Above As Double) As Double()
        Return New Double() {x, At * Cosine - Above * Sine, At * Sine + Above * Cosine}
    End Function

    ''' <summary>
    ''' Rafters IPE300 at x = 0 and x = Span, an eaves beam at 300 and Z20216 purlins 1500 apart from
    ''' 1500 up the rafter, all sitting on the rafters.
    ''' </summary>
    Friend Shared Function Roof(ByVal Span As Double, ByVal Purlins As Integer) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Members.Add(Beam("IPE", "IPE300", OnRoof(0, 0, 0), OnRoof(0, 1500 * Purlins + 1000, 0)))
        Members.Add(Beam("IPE", "IPE300", OnRoof(Span, 0, 0), OnRoof(Span, 1500 * Purlins + 1000, 0)))
        Members.Add(Beam("CR_EB", "EB20220", OnRoof(0, 300, 251), OnRoof(Span, 300, 251), 10))
        For Level As Integer = 1 To Purlins
            Members.Add(Beam("CR_Z", "Z20216", OnRoof(0, 1500 * Level, 251), OnRoof(Span, 1500 * Level, 251), 10))
        Next
        Return Members
    End Function

    ''' <summary>
    ''' Columns HEA200 at x = 0 and x = Span, an eaves beam on top and rails 1800 apart from 1000 up,
    ''' on the columns' outer flange with their depth across the wall.
    ''' </summary>
    Friend Shared Function Wall(ByVal Span As Double, ByVal Rails As Integer, Optional ByVal Section As String = "C20216") As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Dim Top As Double = 1000 + 1800 * Rails
        Members.Add(Beam("HEA", "HEA200", {0, 0, 0}, {0, 0, Top}))
        Members.Add(Beam("HEA", "HEA200", {Span, 0, 0}, {Span, 0, Top}))
        Members.Add(Beam("CR_EB", "EB20220", {0, -196, Top + 101}, {Span, -196, Top + 101}))
        For Level As Integer = 0 To Rails - 1
            Members.Add(Beam("CR_" & Section.Substring(0, 1), Section, {0, -196, 1000 + 1800 * Level}, {Span, -196, 1000 + 1800 * Level}, 90))
        Next
        Return Members
    End Function

    ''' <summary>
    ''' A column HEA200 at x = 0 with C20216 rails 1800 apart from 1000 up on its outer flange running
    ''' past it to the left (-x) and to the right (+x), and an eaves beam on each side.
    ''' </summary>
    Friend Shared Function Column(ByVal Rails As Integer) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Dim Top As Double = 1000 + 1800 * Rails
        Members.Add(Beam("HEA", "HEA200", {0, 0, 0}, {0, 0, Top}))
        For Each Side As Double In New Double() {-1, 1}
            For Level As Integer = 0 To Rails - 1
                Members.Add(Beam("CR_C", "C20216", {-Side * 150, -196, 1000 + 1800 * Level}, {Side * 6000, -196, 1000 + 1800 * Level}, 90))
            Next
        Next
        Members.Add(Beam("CR_EB", "EB20220", {150, -196, Top + 101}, {-6000, -196, Top + 101}))
        Members.Add(Beam("CR_EB", "EB20220", {-150, -196, Top + 101}, {6000, -196, Top + 101}))
        Return Members
    End Function

    ''' <summary>
    ''' The two purlins on either side of the ridge of a 10 degree roof (the second one mirrored)
    ''' and the rafters of that slope at x = 0 and x = Width.
    ''' </summary>
    Friend Shared Function Apex(ByVal Width As Double) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Dim Ridge As Double = 4000 * Cosine
        Dim Near As Double() = OnRoof(0, 3700, 251)
        Members.Add(Beam("CR_Z", "Z20216", Near, {Width, Near(1), Near(2)}, 10))
        Members.Add(Beam("CR_Z", "Z20216", {0, 2 * Ridge - Near(1), Near(2)}, {Width, 2 * Ridge - Near(1), Near(2)}, -10, True))
        Members.Add(Beam("IPE", "IPE300", OnRoof(0, 0, 0), OnRoof(0, 4000, 0)))
        Members.Add(Beam("IPE", "IPE300", OnRoof(Width, 0, 0), OnRoof(Width, 4000, 0)))
        Return Members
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
    ''' Sets a property the way the pages do and builds again.
    ''' </summary>
    Friend Shared Sub Change(ByVal Joint As JointClass, ByVal Rule As ASBaseLibrary.ASRuleBase, ByVal Name As String, ByVal Value As Object)
        Rule(Name).Value = Value
        Joint.SaveData(Rule)
        Joint.UpdateDrivenConstruction()
    End Sub

    ''' <summary>
    ''' A multiple pick of the members.
    ''' </summary>
    Friend Shared Function Picks(ByVal Members As IEnumerable(Of StraightBeamClass)) As AstObjectsArr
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
