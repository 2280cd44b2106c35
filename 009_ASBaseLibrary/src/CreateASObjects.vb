Imports d = DSCGEOMCOMLib
Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Shared helpers that create model objects on the joint stored by ConstructionHelpers.Initialise.
''' </summary>
Public Class CreateASObjects

    ''' <summary>
    ''' Rectangular holes SizeX by SizeY through the beam along the z axis of CS, CountX by CountY of
    ''' them spaced PitchX and PitchY along its x and y axes and centred on its origin, the layout of
    ''' a rectangular hole pattern. Each hole is a contour notch of the beam; they come back as
    ''' separate objects.
    ''' </summary>
    Public Shared Function CreateRectangularHoles(ByVal Beam As a.StraightBeam, ByVal CS As d.CS3d, ByVal SizeX As Double, ByVal SizeY As Double, _
                                                  ByVal CountX As Integer, ByVal CountY As Integer, ByVal PitchX As Double, ByVal PitchY As Double) As a.AstObjectsArr
        Dim Holes As a.AstObjectsArr = ConstructionHelpers.Joint.CreateObjectsArray()
        Dim HoleRole As a.Role = ConstructionHelpers.ConstructRole("Hole", a.eClassType.clsHole)
        Dim Corners(,) As Double = {{-0.5, -0.5}, {0.5, -0.5}, {0.5, 0.5}, {-0.5, 0.5}}
        For IndexX As Integer = 0 To CountX - 1
            For IndexY As Integer = 0 To CountY - 1
                Dim CentreX As Double = (IndexX - (CountX - 1) / 2.0) * PitchX
                Dim CentreY As Double = (IndexY - (CountY - 1) / 2.0) * PitchY
                Dim Outline As New d.Point3dArray
                For Corner As Integer = 0 To 3
                    Dim Point As d.Point3d = ConstructionHelpers.ConstructPoint3d(CentreX + Corners(Corner, 0) * SizeX, CentreY + Corners(Corner, 1) * SizeY, 0)
                    Point.TransformBy(CS.Matrix3d)
                    Outline.Add(Point)
                Next
                Holes.Add(Beam.addBeamContourNotch(HoleRole, a.eBeamEnd.kStart, Outline, CS.ZAxis))
            Next
        Next
        Return Holes
    End Function

    ''' <summary>
    ''' A rectangular plate Width by Length and Thickness thick, placed by CS (its length along x).
    ''' </summary>
    Public Shared Function CreateRectangularPlate(ByVal PlateRole As a.Role, ByVal Width As Double, ByVal Length As Double, ByVal Thickness As Double, ByVal CS As d.CS3d) As a.Plate
        Return ConstructionHelpers.Joint.CreatePlateRectangular(PlateRole, Length, Width, Thickness, CS)
    End Function

    ''' <summary>
    ''' Makes the bolt's hole in the given member countersunk.
    ''' </summary>
    Public Shared Sub ChangeBoltHolesToCSK(ByVal Bolt As a.Bolt, ByRef Member As a.IAstObject, ByVal JointObject As a.Joint)
        Dim HoleDefinition As a.BoltHoleDefinition = JointObject.CreateBoltHoleParameter()
        HoleDefinition.HoleType = a.eHoleType.CounterSunk
        Bolt.ChangeHole(Member, HoleDefinition)
    End Sub
End Class
