' The rules database connection is made on first use, so the tests run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class TrimmerTests

    Shared Sub New()
        Try
            DotNetRoots.AstRegistry.registerInstallation()
        Catch ex As IO.IOException
            ' Another test process wrote the same settings at the same moment.
        End Try
    End Sub

    Private Shared Function Pt(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Point3d
        Dim P As New Point3dClass
        P.Create(X, Y, Z)
        Return P
    End Function

    Friend Shared Function Beam(ByVal SectionClass As String, ByVal Section As String, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Z As Double) As StraightBeamClass
        Return New StraightBeamClass(SectionClass, Section, Pt(X1, Y1, Z), Pt(X2, Y2, Z), Nothing)
    End Function

    Friend Shared Function Place(ByVal Rule As ASBaseLibrary.ASRuleBase, ParamArray Picks() As Object) As JointClass
        Dim Joint As New JointClass
        Rule.Joint = Joint
        Joint.Rule = Rule
        Rule.Query(New AstUIClass(Picks))
        Console.WriteLine("after query " & Joint.Construction.Count)
        Joint.Build()
        Return Joint
    End Function

    Friend Shared Sub List(ByVal Joint As JointClass)
        For Each O In Joint.Construction
            Dim B As StraightBeamClass = TryCast(O, StraightBeamClass)
            If B IsNot Nothing Then
                Console.WriteLine(O.ToString() & " " & B.StartPoint.x & "," & B.StartPoint.y & "," & B.StartPoint.z & " -> " & B.EndPoint.x & "," & B.EndPoint.y & "," & B.EndPoint.z & " mat " & B.Material)
            Else
                Console.WriteLine(O.ToString())
            End If
        Next
    End Sub

    <Fact>
    Public Sub ExploreDouble()
        Dim Main As StraightBeamClass = Beam("CR_Z", "Z23220", 0, 0, 6000, 0, 2884)
        Dim S1 As StraightBeamClass = Beam("CR_C", "C20216", 3000, 50, 3000, 4000, 2899)
        Dim S2 As StraightBeamClass = Beam("CR_C", "C20216", 3000, -50, 3000, -4000, 2899)
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnectionDouble, Main, S1, S2)
        List(Joint)
    End Sub

    <Fact>
    Public Sub ExploreBase()
        Dim Main As StraightBeamClass = Beam("CR_C", "C20216", 3000, 0, 3000, 4000, 2899)
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnectionBaseCleat, New AstUIPick(Main, Pt(3000, 100, 2899)))
        List(Joint)
    End Sub

    <Fact>
    Public Sub Explore()
        Dim Main As StraightBeamClass = Beam("CR_Z", "Z23220", 0, 0, 6000, 0, 2884)
        Dim Secondary As StraightBeamClass = Beam("CR_C", "C20216", 3000, 50, 3000, 4000, 2899)
        Dim Joint As JointClass = Place(New Global.TrimmerConnection.TrimmerConnection, Main, Secondary)
        List(Joint)
        Dim R As Global.TrimmerConnection.TrimmerConnection = Joint.Rule
        Console.WriteLine("builds " & Joint.BuildCount & " created " & Joint.CreatedObjects.Count & " std " & R("StandardCleat").Value & " main " & R("MainMember").Value & " clr " & R("Clearance").Value & " csk " & R("UseCSKBoltMain").Value & R("UseCSKBoltSec").Value)
        For Each O In Joint.CreatedObjects
            Console.WriteLine("  c " & O.ToString())
        Next
    End Sub
End Class
