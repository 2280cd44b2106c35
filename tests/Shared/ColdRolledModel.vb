''' <summary>
''' The cold-rolled members the restraint rules are placed on (purlins, rails and eaves beams on
''' hot-rolled rafters and columns), and the pages' way of changing a property; linked into the test
''' projects of those rule folders.
''' </summary>
Partial Friend Class Model

    ''' <summary>
    ''' Rafters IPE300 at x = 0 and x = Span, an eaves beam EB20220 at 300 and Z20216 purlins 1500
    ''' apart from 1500 up the rafter, all sitting on the rafters.
    ''' </summary>
    Friend Shared Function Roof(ByVal Span As Double, ByVal Purlins As Integer, Optional ByVal Slope As Double = 10.0) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Members.Add(Beam("IPE", "IPE300", OnRoof(0, 0, 0, Slope), OnRoof(0, 1500 * Purlins + 1000, 0, Slope)))
        Members.Add(Beam("IPE", "IPE300", OnRoof(Span, 0, 0, Slope), OnRoof(Span, 1500 * Purlins + 1000, 0, Slope)))
        Members.Add(Beam("CR_EB", "EB20220", OnRoof(0, 300, 251, Slope), OnRoof(Span, 300, 251, Slope), Slope))
        For Level As Integer = 1 To Purlins
            Members.Add(Beam("CR_Z", "Z20216", OnRoof(0, 1500 * Level, 251, Slope), OnRoof(Span, 1500 * Level, 251, Slope), Slope))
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
    ''' A column HEA200 at x = 0 with rails 1800 apart from 1000 up on its outer flange running past
    ''' it to the left (-x) and to the right (+x), and an eaves beam on each side.
    ''' </summary>
    Friend Shared Function Column(ByVal Rails As Integer, Optional ByVal Section As String = "C20216") As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Dim Top As Double = 1000 + 1800 * Rails
        Members.Add(Beam("HEA", "HEA200", {0, 0, 0}, {0, 0, Top}))
        For Each Side As Double In New Double() {-1, 1}
            For Level As Integer = 0 To Rails - 1
                Members.Add(Beam("CR_C", Section, {-Side * 150, -196, 1000 + 1800 * Level}, {Side * 6000, -196, 1000 + 1800 * Level}, 90))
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
        Dim Ridge As Double = 4000 * Math.Cos(10.0 * Math.PI / 180.0)
        Dim Near As Double() = OnRoof(0, 3700, 251)
        Members.Add(Beam("CR_Z", "Z20216", Near, {Width, Near(1), Near(2)}, 10))
        Members.Add(Beam("CR_Z", "Z20216", {0, 2 * Ridge - Near(1), Near(2)}, {Width, 2 * Ridge - Near(1), Near(2)}, -10, True))
        Members.Add(Beam("IPE", "IPE300", OnRoof(0, 0, 0), OnRoof(0, 4000, 0)))
        Members.Add(Beam("IPE", "IPE300", OnRoof(Width, 0, 0), OnRoof(Width, 4000, 0)))
        Return Members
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
        Return Picks(Members.ToArray())
    End Function
End Class
