''' <summary>
''' The three trimmer connections on the larger section pair of the trimmer tables: a Z23220 main
''' member and C23220 trimmers take their L100x100x10 cleats from that pair's template rows.
''' </summary>
Public Class LargerSectionTests

    Shared Sub New()
        Try
            DotNetRoots.AstRegistry.registerInstallation()
        Catch ex As IO.IOException
            ' Another test process wrote the same settings at the same moment.
        End Try
    End Sub

    ''' <summary>
    ''' Every point lies at z = 2899, so all members and the pick share one horizontal plane; for
    ''' example, Pt(3000, 100) is (3000, 100, 2899).
    ''' </summary>
    Private Shared Function Pt(ByVal X As Double, ByVal Y As Double) As Point3d
        Dim P As New Point3dClass
        P.Create(X, Y, 2899)
        Return P
    End Function

    ''' <summary>
    ''' The section class comes from the section's first letter, so "Z23220" gives "CR_Z" and
    ''' "C23220" gives "CR_C".
    ''' </summary>
    Private Shared Function Beam(ByVal Section As String, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As StraightBeamClass
        Return New StraightBeamClass("CR_" & Section.Substring(0, 1), Section, Pt(X1, Y1), Pt(X2, Y2), Nothing)
    End Function

    <Fact>
    Public Sub Z23220MainAndC23220TrimmersAreCleatedWithL100()
        ' This member is used only by the base cleat's pick, which is taken 100 along it from its
        ' start at y = 0.
        Dim Member As StraightBeamClass = Beam("C23220", 3000, 0, 3000, 4000)
        ' Each tuple holds the rule, its answers to Query in order, and how many L100x100x10
        ' cleats it must build. The double builds two, one for each trimmer, which stop 50 short
        ' of the main member's axis.
        Dim Placings As New List(Of Tuple(Of IRule, Object(), Integer)) From {
            Tuple.Create(Of IRule, Object(), Integer)(New Global.TrimmerConnection.TrimmerConnection, New Object() {Beam("Z23220", 0, 0, 6000, 0), Beam("C23220", 3000, 50, 3000, 4000)}, 1),
            Tuple.Create(Of IRule, Object(), Integer)(New Global.TrimmerConnection.TrimmerConnectionBaseCleat, New Object() {New AstUIPick(Member, Pt(3000, 100))}, 1),
            Tuple.Create(Of IRule, Object(), Integer)(New Global.TrimmerConnection.TrimmerConnectionDouble, New Object() {Beam("Z23220", 0, 0, 6000, 0), Beam("C23220", 3000, 50, 3000, 4000), Beam("C23220", 3000, -4000, 3000, -50)}, 2)}
        ' Each placing follows the same steps as Model.Place: the joint and rule are linked both
        ' ways, then Query runs, then the first build.
        For Each Placing As Tuple(Of IRule, Object(), Integer) In Placings
            Dim Joint As New JointClass
            Placing.Item1.Joint = Joint
            Joint.Rule = Placing.Item1
            Placing.Item1.Query(New AstUIClass(Placing.Item2))
            Joint.Build()
            Dim Cleats As List(Of StraightBeamClass) = Joint.Construction.OfType(Of StraightBeamClass)().Where(Function(B) B.SectionName = "L100x100x10").ToList()
            Assert.Equal(Placing.Item3, Cleats.Count)
            ' The 6 is a precision in decimal places, so each cleat's system length must round to
            ' 210.
            Assert.All(Cleats, Sub(C) Assert.Equal(210.0, C.SysLength, 6))
        Next
    End Sub

End Class
