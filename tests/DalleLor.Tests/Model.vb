' The rules read the rules database and the prompts through the host's shared connections, so the
' tests run one after the other, as the host runs its rules.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The members the tests place the rules on, and the host's part: the joint, the answers to the
''' rule's prompts, the build, and what it created.
''' </summary>
Friend Class Model

    Shared Sub New()
        Try
            DotNetRoots.AstRegistry.registerInstallation()
        Catch ex As IO.IOException
            ' Another test process wrote the same settings at the same moment.
        End Try
    End Sub


    ''' <summary>
    ''' A straight beam whose section height runs along the z axis of a system turned about the beam
    ''' axis by Rotation degrees from the vertical plane (as a beam of the model is placed).
    ''' </summary>
    Friend Shared Function Beam(ByVal SectionClass As String, ByVal Section As String, ByVal StartPoint As Double(), ByVal EndPoint As Double(), _
                                Optional ByVal Rotation As Double = 0.0) As StraightBeamClass
        Dim Along As New Vector3d
        Along.x = EndPoint(0) - StartPoint(0) : Along.y = EndPoint(1) - StartPoint(1) : Along.z = EndPoint(2) - StartPoint(2)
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
        Return New StraightBeamClass(SectionClass, Section, Point(StartPoint), Point(EndPoint), System)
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
    ''' Rafters IPE300 at x = 0 and x = Span, an eaves beam 300 and purlins Spacing apart from Spacing
    ''' up the rafter, all sitting on the rafters (the member's half depth above the rafter's).
    ''' </summary>
    Friend Shared Function Roof(ByVal Maker As String, ByVal Span As Double, ByVal Purlins As Integer, _
                                Optional ByVal Pitch As Double = 10.0, Optional ByVal Spacing As Double = 1500.0) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Members.Add(Beam("IPE", "IPE300", OnRoof(0, 0, 0, Pitch), OnRoof(0, 8000, 0, Pitch)))
        Members.Add(Beam("IPE", "IPE300", OnRoof(Span, 0, 0, Pitch), OnRoof(Span, 8000, 0, Pitch)))
        Members.Add(Beam(Maker.ToUpper & "_EB", Maker.Substring(0, 1) & "EB20220", OnRoof(0, 300, 251, Pitch), OnRoof(Span, 300, 251, Pitch), Pitch))
        For Level As Integer = 1 To Purlins
            Members.Add(Beam(Maker.ToUpper & "_Z", Maker.Substring(0, 1) & "Z20216", OnRoof(0, Spacing * Level, 251, Pitch), OnRoof(Span, Spacing * Level, 251, Pitch), Pitch))
        Next
        Return Members
    End Function

    ''' <summary>
    ''' Columns HEA200 at x = 0 and x = 6000 and side rails 2000 apart from 1000 up, on the columns'
    ''' outer flange with their depth across the wall.
    ''' </summary>
    Friend Shared Function Wall(ByVal Maker As String, ByVal Rails As Integer) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Members.Add(Beam("HEA", "HEA200", {0, 0, 0}, {0, 0, 7000}))
        Members.Add(Beam("HEA", "HEA200", {6000, 0, 0}, {6000, 0, 7000}))
        For Level As Integer = 0 To Rails - 1
            Members.Add(Beam(Maker.ToUpper & "_Z", Maker.Substring(0, 1) & "Z20216", {0, -196, 1000 + 2000 * Level}, {6000, -196, 1000 + 2000 * Level}, 90))
        Next
        Return Members
    End Function

    ''' <summary>
    ''' Two purlins facing each other across the ridge of a 10 degree roof (the second drawn the other way),
    ''' the rafters of that slope at x = 0 and x = Span, and apex ties of the maker at x = 1500 and 3000.
    ''' </summary>
    Friend Shared Function Apex(ByVal Maker As String, ByVal Span As Double, ByVal TieSection As String) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Dim Ridge As Double = 4000 * Math.Cos(10.0 * Math.PI / 180.0)
        Dim Near As Double() = OnRoof(0, 3700, 251)
        Members.Add(Beam(Maker.ToUpper & "_Z", Maker.Substring(0, 1) & "Z20216", Near, {Span, Near(1), Near(2)}, 10))
        Members.Add(Beam(Maker.ToUpper & "_Z", Maker.Substring(0, 1) & "Z20216", {Span, 2 * Ridge - Near(1), Near(2)}, {0, 2 * Ridge - Near(1), Near(2)}, 10))
        Members.Add(Beam("IPE", "IPE300", OnRoof(0, 0, 0), OnRoof(0, 4000, 0)))
        Members.Add(Beam("IPE", "IPE300", OnRoof(Span, 0, 0), OnRoof(Span, 4000, 0)))
        For Each x As Double In New Double() {1500, 3000}
            Members.Add(Beam(Maker.ToUpper & "_ACC", TieSection, {x, Near(1), Near(2) - 50}, {x, 2 * Ridge - Near(1), Near(2) - 50}))
        Next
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
        Return Joint.Construction.OfType(Of StraightBeamClass).Where(Function(b) b.RoleObject.ToString.StartsWith(RoleName & "#")).ToList()
    End Function
End Class
