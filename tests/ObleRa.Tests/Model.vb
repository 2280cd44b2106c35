''' <summary>
''' The members the tests place the Talvedex rules on; the host's part is the shared model
''' (tests/Shared).
''' </summary>
Partial Friend Class Model

    ''' <summary>
    ''' SHS chords 6000 long along x at z = 0 (bottom) and 1000 (top), and set-out lines across them
    ''' at the x positions given.
    ''' </summary>
    Friend Shared Function Lattice(ByVal ParamArray NodeAt As Double()) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Members.Add(Beam("SHS", "SHS100x100x6.3", {0, 0, 0}, {6000, 0, 0}))
        Members.Add(Beam("SHS", "SHS100x100x6.3", {0, 0, 1000}, {6000, 0, 1000}))
        For Each x As Double In NodeAt
            Members.Add(Beam("TALVEDEX_SETOUT", "MET Setout0.1", {x, 0, -100}, {x, 0, 1100}))
        Next
        Return Members
    End Function

    ''' <summary>
    ''' Rafters IPE300 at x = 0 and x = Span, a Talvedex eaves beam and Talvedex purlins 1500 apart
    ''' up the rafter, all sitting on the rafters of a 10 degree roof.
    ''' </summary>
    Friend Shared Function Roof(ByVal Span As Double, ByVal Purlins As Integer) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Members.Add(Beam("IPE", "IPE300", OnRoof(0, 0, 0), OnRoof(0, 8000, 0)))
        Members.Add(Beam("IPE", "IPE300", OnRoof(Span, 0, 0), OnRoof(Span, 8000, 0)))
        Members.Add(Beam("CR_EB", "EB20220", OnRoof(0, 300, 251), OnRoof(Span, 300, 251), 10))
        For Level As Integer = 1 To Purlins
            Members.Add(Beam("CR_Z", "Z20216", OnRoof(0, 1500 * Level, 251), OnRoof(Span, 1500 * Level, 251), 10))
        Next
        Return Members
    End Function

    ''' <summary>
    ''' Two Talvedex purlins facing each other across the ridge of a 10 degree roof and the rafters of
    ''' that slope at x = 0 and x = Span.
    ''' </summary>
    Friend Shared Function Apex(ByVal Span As Double) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Dim Ridge As Double = 4000 * Math.Cos(10.0 * Math.PI / 180.0)
        Dim Near As Double() = OnRoof(0, 3700, 251)
        Members.Add(Beam("CR_Z", "Z20216", Near, {Span, Near(1), Near(2)}, 10))
        Members.Add(Beam("CR_Z", "Z20216", {0, 2 * Ridge - Near(1), Near(2)}, {Span, 2 * Ridge - Near(1), Near(2)}, -10))
        Members.Add(Beam("IPE", "IPE300", OnRoof(0, 0, 0), OnRoof(0, 4000, 0)))
        Members.Add(Beam("IPE", "IPE300", OnRoof(Span, 0, 0), OnRoof(Span, 4000, 0)))
        Return Members
    End Function

    ''' <summary>
    ''' Columns HEA200 at x = 0 and x = Span, Talvedex side rails 2000 apart from 1000 up on the
    ''' columns' outer flange with their depth across the wall, and a Talvedex eaves beam above them.
    ''' </summary>
    Friend Shared Function Wall(ByVal Span As Double, ByVal Rails As Integer) As List(Of StraightBeamClass)
        Dim Members As New List(Of StraightBeamClass)
        Members.Add(Beam("HEA", "HEA200", {0, 0, 0}, {0, 0, 7000}))
        Members.Add(Beam("HEA", "HEA200", {Span, 0, 0}, {Span, 0, 7000}))
        For Level As Integer = 0 To Rails - 1
            Members.Add(Beam("CR_Z", "Z20216", {0, -196, 1000 + 2000 * Level}, {Span, -196, 1000 + 2000 * Level}, 90))
        Next
        Members.Add(Beam("CR_EB", "EB20220", {0, -196, 1000 + 2000 * Rails - 200}, {Span, -196, 1000 + 2000 * Rails - 200}, 90))
        Return Members
    End Function
End Class
