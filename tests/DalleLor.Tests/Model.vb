''' <summary>
''' The members the tests place the rules of the two purlin makers on; the host's part is the shared
''' model (tests/Shared).
''' </summary>
Partial Friend Class Model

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
End Class
