Imports d = DSCGEOMCOMLib
Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Shared geometry of beams and lines. A straight beam's body is its section's material (the
''' section's outline) along its physical length; a bent beam's body is the host modeler's.
''' </summary>
Public Class GeometryHelpers

    ''' <summary>
    ''' The centre of the beam's cross-section at the physical start or end.
    ''' </summary>
    Public Shared Function CrossSectionCentre(ByVal Beam As a.IBeam, ByVal BeamEnd As a.eBeamEnd) As d.Point3d
        Return ConstructionHelpers.ConstructPoint3d(Beam.PhysicalCSAt(BeamEnd).Origin)
    End Function

    ''' <summary>
    ''' Where the line through Origin along Direction first meets the body of the beam, as
    ''' Axis.IntersectWithBeam. False, and Hit unchanged, when it misses.
    ''' </summary>
    Public Shared Function IntersectionOfAxisAndBody(ByVal Origin As d.Point3d, ByVal Direction As d.Vector3d, ByVal Body As a.IBeam, ByRef Hit As d.Point3d, _
                                                     Optional ByVal Context As a.eBodyContext = a.eBodyContext.kNormal, _
                                                     Optional ByVal FirstHit As Boolean = True, Optional ByVal BothDirections As Boolean = False) As Boolean
        Return New Axis(Direction, Origin).IntersectWithBeam(Body, Hit, Context, FirstHit, BothDirections)
    End Function

    ''' <summary>
    ''' Where the line through Point along Direction meets the plane; Point itself when the line
    ''' runs parallel to the plane.
    ''' </summary>
    Public Shared Function IntersectionOfAxisAndPlane(ByVal Point As d.Point3d, ByVal Direction As d.Vector3d, ByVal TargetPlane As d.plane) As d.Point3d
        Dim Result As d.Point3d = ConstructionHelpers.ConstructPoint3d(Point)
        Result.Project(TargetPlane, Direction)
        Return Result
    End Function

    ''' <summary>
    ''' Turns a coordinate system of the beam to follow a mirrored cross-section: its y axis is
    ''' reversed. Returns True when the section is mirrored and the system was changed.
    ''' </summary>
    Public Shared Function SetMirrCS(ByVal Beam As a.IBeam, ByRef CS As d.CS3d) As Boolean
        If Not Beam.CrossSectionMirrored Then Return False
        Dim MirroredY As d.Vector3d = ConstructionHelpers.ConstructVector3d(CS.YAxis)
        MirroredY.Multiply(-1.0)
        CS.YAxis = MirroredY
        Return True
    End Function

    ''' <summary>
    ''' The point at Ratio of the way from StartPoint to EndPoint (0.5 gives the midpoint).
    ''' </summary>
    Public Shared Function RelativePoint(ByVal StartPoint As d.Point3d, ByVal EndPoint As d.Point3d, ByVal Ratio As Double) As d.Point3d
        Return ConstructionHelpers.ConstructPoint3d(StartPoint.x + (EndPoint.x - StartPoint.x) * Ratio, _
                                                    StartPoint.y + (EndPoint.y - StartPoint.y) * Ratio, _
                                                    StartPoint.z + (EndPoint.z - StartPoint.z) * Ratio)
    End Function
End Class

''' <summary>
''' A line through Origin along Direction.
''' </summary>
Public Class Axis
    Private m_Direction As d.Vector3d
    Private m_Origin As d.Point3d

    Public Sub New()
        m_Direction = ConstructionHelpers.ConstructVector3d(0, 0, 0)
        m_Origin = ConstructionHelpers.ConstructPoint3d(0, 0, 0)
    End Sub

    ''' <summary>
    ''' Keeps copies of the two, so changing the axis leaves the caller's objects as they are.
    ''' </summary>
    Public Sub New(ByVal Direction As d.Vector3d, ByVal Origin As d.Point3d)
        m_Direction = ConstructionHelpers.ConstructVector3d(Direction)
        m_Origin = ConstructionHelpers.ConstructPoint3d(Origin)
    End Sub

    Public Property Direction() As d.Vector3d
        Get
            Return m_Direction
        End Get
        Set(ByVal Value As d.Vector3d)
            m_Direction = Value
        End Set
    End Property

    Public Property Origin() As d.Point3d
        Get
            Return m_Origin
        End Get
        Set(ByVal Value As d.Point3d)
            m_Origin = Value
        End Set
    End Property

    ''' <summary>
    ''' Where the axis meets the body of the beam. The body is the section's outline along the physical
    ''' length, or along the whole infinite axis of the beam for eInfiniteBody; a bent beam's body is
    ''' the host's, where the line enters it first and leaves it last. Points ahead of the
    ''' origin count first unless BothDirections is set; a body wholly behind the origin is met there
    ''' (the rules probe a member from a point far out on either side of it). Of the entry and exit
    ''' points the one nearest the origin is taken when FirstHit is set, otherwise the farthest.
    ''' False, and Hit unchanged, when the line misses.
    ''' </summary>
    Public Function IntersectWithBeam(ByVal Beam As a.IBeam, ByRef Hit As d.Point3d, Optional ByVal Context As a.eBodyContext = a.eBodyContext.kNormal, _
                                      Optional ByVal FirstHit As Boolean = True, Optional ByVal BothDirections As Boolean = False) As Boolean
        Dim Near As Double = Double.NegativeInfinity
        Dim Far As Double = Double.PositiveInfinity
        If TypeOf Beam Is a.IBentBeam Then
            Dim Line As d.Line3d = New d.Line3dClass
            Line.CreateFromVectorAndPoint(m_Origin, m_Direction)
            Dim Points As d.Point3dArray = Beam.getAstModeler(Context).intersectWithLine(Line)
            If Points.Count = 0 Then Return False
            Dim Speed As Double = m_Direction.DotProduct(m_Direction)
            Near = Points(0).Subtract(m_Origin).DotProduct(m_Direction) / Speed
            Far = Points(Points.Count - 1).Subtract(m_Origin).DotProduct(m_Direction) / Speed
        ElseIf Not IntersectWithBox(Beam, Context, Near, Far) Then
            Return False
        End If

        Dim Found As Double
        If BothDirections OrElse Far < 0 Then
            Found = IIf(FirstHit = (Math.Abs(Near) <= Math.Abs(Far)), Near, Far)
        ElseIf Near < 0 Then
            Found = Far
        Else
            Found = IIf(FirstHit, Near, Far)
        End If
        Dim Along As d.Vector3d = ConstructionHelpers.ConstructVector3d(m_Direction)
        Along.Multiply(Found)
        Hit = ConstructionHelpers.ConstructPoint3d(m_Origin)
        Hit.Add(Along)
        Return True
    End Function

    ''' <summary>
    ''' The range of the axis's parameter inside the body of a straight beam (see IntersectWithBeam).
    ''' </summary>
    Private Function IntersectWithBox(ByVal Beam As a.IBeam, ByVal Context As a.eBodyContext, ByRef Near As Double, ByRef Far As Double) As Boolean
        Dim StartCS As d.CS3d = Beam.PhysicalCSStart
        Dim EndCS As d.CS3d = Beam.PhysicalCSEnd
        Dim Axes() As a.IVector3d = {StartCS.XAxis, StartCS.YAxis, StartCS.ZAxis}
        Dim HalfWidth As Double = Beam.getProfType().getGeometricalData(a.eProfCommonData.kWidth) / 2.0
        Dim HalfHeight As Double = Beam.getProfType().getGeometricalData(a.eProfCommonData.kProfHeight) / 2.0
        Dim Low() As Double = {0.0, -HalfWidth, -HalfHeight}
        Dim High() As Double = {StartCS.Origin.DistanceTo(EndCS.Origin), HalfWidth, HalfHeight}
        Dim Infinite As Boolean = (Context = a.eBodyContext.eInfiniteBody)

        ' The line in the beam's section coordinates, then the parameter range inside every slab.
        Dim FromStart As d.Vector3d = m_Origin.Subtract(StartCS.Origin)
        For Index As Integer = 0 To 2
            If Index = 0 AndAlso Infinite Then Continue For
            Dim Position As Double = FromStart.DotProduct(Axes(Index))
            Dim Speed As Double = m_Direction.DotProduct(Axes(Index))
            If Math.Abs(Speed) < 0.000000001 Then
                If Position < Low(Index) OrElse Position > High(Index) Then Return False
            Else
                Dim T1 As Double = (Low(Index) - Position) / Speed
                Dim T2 As Double = (High(Index) - Position) / Speed
                Near = Math.Max(Near, Math.Min(T1, T2))
                Far = Math.Min(Far, Math.Max(T1, T2))
            End If
        Next
        ' Inside the box, the body is the section's material: the line's trace in the section plane
        ' enters it at its first crossing of the outline and leaves it at its last (a line along the
        ' beam keeps the box).
        Dim Trace As d.Vector3d = ConstructionHelpers.ConstructVector3d(0.0, m_Direction.DotProduct(Axes(1)), m_Direction.DotProduct(Axes(2)))
        If Trace.Length > 0.000000001 Then
            Dim TraceOrigin As d.Point3d = ConstructionHelpers.ConstructPoint3d(0.0, FromStart.DotProduct(Axes(1)), FromStart.DotProduct(Axes(2)))
            Dim Line As d.Line3d = New d.Line3dClass
            Line.CreateFromVectorAndPoint(TraceOrigin, Trace)
            Dim Outline As a.IAugPolygon3d = Beam.getProfType().getOuterAugPolygon()
            Outline.TransformBy(Beam.getMatSysAsXY2Sys())
            Dim First As Double = Double.PositiveInfinity
            Dim Last As Double = Double.NegativeInfinity
            For Each Crossing As d.Point3d In Outline.IntersectWithCurve(Line)
                Dim T As Double = Crossing.Subtract(TraceOrigin).DotProduct(Trace) / Trace.DotProduct(Trace)
                First = Math.Min(First, T)
                Last = Math.Max(Last, T)
            Next
            Near = Math.Max(Near, First)
            Far = Math.Min(Far, Last)
        End If
        Return Not (Near > Far OrElse Double.IsInfinity(Near))
    End Function
End Class
