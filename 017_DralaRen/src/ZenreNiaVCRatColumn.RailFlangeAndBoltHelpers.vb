' Geometry helpers for the column joint that read rail and bolt objects around a beam.
' CheckRailFlange decides whether a rail keeps a steady offset across a distance along Z.
' GetNearestBolt picks bolts off a beam, and optionally off a second beam, by their position
' relative to the system coordinate system m_SystemCS. GetRailCleatThickness takes such a bolt and
' reports the thickness of the cleat or plate it connects, plus any sleeve. The helpers share only
' m_SystemCS, ThisJoint and the VCRatColumnChangeHanding flag with the rest of the class.
Imports System.Runtime.InteropServices.Marshal
Imports ASBaseLibrary.StagApp
Imports ASBaseLibrary
Imports ASBaseLibrary.StagDBApp
Imports AstSTEELAUTOMATIONLib

Partial Public Class ZenreNiaVCRatColumn
    Inherits VCRAtColumnBase1

    ''' <summary>
    ''' Casts a line along the CS Y axis through refPoint and intersects it with the rail to get
    ''' distance P1. It then shifts the point by dist along Z, repeats the cast to get P2, and
    ''' returns True when the two distances differ by less than EPS. Example: P1=120, P2=121.5 and
    ''' EPS=3 give True. If either intersection fails, the result is False.
    ''' </summary>
    Private Function CheckRailFlange(
            ByVal thisCS As DSCGEOMCOMLib.CS3d,
            ByVal thisRail As AstSTEELAUTOMATIONLib.StraightBeam,
            ByVal refPoint As DSCGEOMCOMLib.Point3d,
            ByVal dist As Double,
            Optional ByVal EPS As Double = 3.0
        ) As Boolean

        Dim ip2 As New DSCGEOMCOMLib.Point3d
        Dim thisAxis As New ASBaseLibrary.Axis

        Dim P1, P2 As Double
        Dim thisPoint As New DSCGEOMCOMLib.Point3d
        Dim thisVector As New DSCGEOMCOMLib.Vector3d

        thisAxis = New ASBaseLibrary.Axis(thisCS.YAxis, refPoint)
        If Not thisAxis.IntersectWithBeam(thisRail, ip2) Then Return False

        P1 = refPoint.DistanceTo(ip2)
        thisPoint.setFrom(refPoint)
        thisVector.setFrom(thisCS.ZAxis)
        ' Normalizing first makes the shift exactly dist long, whatever the length of the Z axis
        ' vector.
        thisVector.Normalize()
        thisVector.Multiply(dist)
        thisPoint.Add(thisVector)

        thisAxis = New ASBaseLibrary.Axis(thisCS.YAxis, thisPoint)
        If Not thisAxis.IntersectWithBeam(thisRail, ip2) Then Return False

        P2 = thisPoint.DistanceTo(ip2)

        If Math.Abs(P1 - P2) < EPS Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns the first bolt, in connected-object order, whose normal is parallel to the local Y
    ''' axis and whose local X offset matches AtDistance within 1. RetBolt2 is written only by the
    ''' second-beam search and keeps its incoming value when nothing matches.
    ''' </summary>
    Private Function GetNearestBolt(
        ByVal tbeam As AstSTEELAUTOMATIONLib.StraightBeam,
        ByVal AtDistance As Double,
        Optional ByVal refPoint As DSCGEOMCOMLib.Point3d = Nothing,
        Optional ByVal ForEavesBeam As Boolean = False,
        Optional ByVal sbeam As AstSTEELAUTOMATIONLib.StraightBeam = Nothing,
        Optional ByRef RetBolt2 As AstSTEELAUTOMATIONLib.Bolt = Nothing
        ) As AstSTEELAUTOMATIONLib.Bolt

        Dim RetBolt As AstSTEELAUTOMATIONLib.Bolt = Nothing
        Dim arr As AstSTEELAUTOMATIONLib.AstObjectsArr

        Dim cBolt As AstSTEELAUTOMATIONLib.Bolt
        Dim [cObj] As AstSTEELAUTOMATIONLib.IAstObject

        Dim cs2 As DSCGEOMCOMLib.CS3d

        Dim cs As DSCGEOMCOMLib.CS3d

        Dim bPoint As New DSCGEOMCOMLib.Point3d

        arr = Me.ThisJoint.CreateObjectsArray()
        arr = tbeam.GetConnectedObjects()

        cs = New DSCGEOMCOMLib.CS3d
        ' cs is a fresh object filled from m_SystemCS, so moving its origin to refPoint does not
        ' touch the shared system CS.
        cs.setFrom(m_SystemCS)

        If refPoint IsNot Nothing Then
            cs.Origin = refPoint
        End If

        cs2 = New DSCGEOMCOMLib.CS3d

        For Each [cObj] In arr
            If [cObj].IsKindOf(eClassType.Bolt_) OrElse _
                [cObj].IsKindOf(eClassType.BoltArray) OrElse _
                [cObj].IsKindOf(eClassType.BoltGroup) Then

                cBolt = [cObj]

                bPoint = cBolt.cs.Origin

                If cBolt.Normal.IsParallelTo(cs.YAxis) Then

                    ' Moves the bolt origin into the local frame, so x is its offset along the
                    ' system X axis from refPoint (or from the system origin).
                    bPoint.TransformBy(cs.Matrix3d.Inverse)
                    If ForEavesBeam Then

                        ' Eaves case: a centred bolt (|x| < 1) with two mid points is accepted
                        ' when their spacing is 2*AtDistance. For example, AtDistance=150 needs
                        ' mid points 300 apart. A centred two-point bolt with the wrong spacing is
                        ' skipped rather than tested by the ElseIf.
                        If Math.Abs(bPoint.x + 0.0) < 1.0 AndAlso cBolt.MidPoints.Count = 2 Then


                            If Math.Abs(cBolt.MidPoints.Item(0).DistanceTo(cBolt.MidPoints.Item(1)) - 2 * AtDistance) < 1 Then
                                RetBolt = cBolt
                                Exit For
                            End If

                        ElseIf Math.Abs(Math.Abs(bPoint.x) - AtDistance) < 1.0 AndAlso _
                         cBolt.MidPoints.Count = 1 Then
                            RetBolt = cBolt
                            Exit For
                        End If

                    Else
                        ' Handing decides the side. With the flag set a bolt is sought at x =
                        ' +AtDistance, otherwise at x = -AtDistance; for AtDistance=200 that means
                        ' 200 or -200.
                        If VCRatColumnChangeHanding Then
                            If Math.Abs(bPoint.x - AtDistance) < 1.0 Then
                                RetBolt = cBolt
                                Exit For
                            End If
                        Else
                            If Math.Abs(bPoint.x + AtDistance) < 1.0 Then
                                RetBolt = cBolt
                                Exit For
                            End If
                        End If
                    End If

                End If

            End If
        Next [cObj]


        'SECOND OF EAVSBEAM SUPPORTED ON TWO COLUMNS

        If sbeam IsNot Nothing Then

            ' The second beam is searched only for eaves beams, and only for single-mid-point
            ' bolts at |x| = AtDistance.
            If ForEavesBeam Then

                arr = sbeam.GetConnectedObjects()

                For Each [cObj] In arr
                    If [cObj].IsKindOf(eClassType.Bolt_) OrElse _
                        [cObj].IsKindOf(eClassType.BoltArray) OrElse _
                    [cObj].IsKindOf(eClassType.BoltGroup) Then

                        cBolt = [cObj]

                        bPoint = cBolt.cs.Origin

                        If cBolt.Normal.IsParallelTo(cs.YAxis) Then

                            bPoint.TransformBy(cs.Matrix3d.Inverse)
                            If Math.Abs(Math.Abs(bPoint.x) - AtDistance) < 1.0 AndAlso _
                            cBolt.MidPoints.Count = 1 Then

                                If RetBolt IsNot Nothing Then
                                    ' A bolt connected to both beams is skipped so the same bolt
                                    ' is not reported as both RetBolt and RetBolt2.
                                    If RetBolt.Id = cBolt.Id Then
                                        Continue For
                                    Else
                                        RetBolt2 = cBolt
                                        Exit For
                                    End If
                                Else
                                    RetBolt2 = cBolt
                                    Exit For
                                End If

                            End If

                        End If

                    End If
                Next
            End If
        End If

        Return RetBolt
    End Function

    ''' <summary>
    ''' Resets the three ByRef outputs, then scans the objects connected to the bolt. The cleat
    ''' section and plates set thick and the modeler used for the containment test. Later matches
    ''' overwrite earlier ones, so the last one in the array wins. Returns 0 when neither a cleat
    ''' section nor a plate is connected.
    ''' </summary>
    Private Function GetRailCleatThickness(
        ByVal cBolt As AstSTEELAUTOMATIONLib.Bolt,
        ByVal basePoint As DSCGEOMCOMLib.Point3d,
        ByRef basePointInSideTheCleat As Boolean,
        ByRef hasSleeve As Boolean,
        ByRef sleeveThick As Double) As Double


        Dim cBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim [cObj] As AstSTEELAUTOMATIONLib.IAstObject
        Dim tPlate As AstSTEELAUTOMATIONLib.Plate
        Dim thick As Double = 0.0

        Dim cm As AstSTEELAUTOMATIONLib.IAstModeler = Nothing
        Dim arr As AstSTEELAUTOMATIONLib.AstObjectsArr


        hasSleeve = False
        sleeveThick = 0.0
        basePointInSideTheCleat = False

        arr = Me.ThisJoint.CreateObjectsArray()
        arr = cBolt.GetConnectedObjects()

        Dim jntPrefix As String = New String("")
        Dim eb_ As DSCGEOMCOMLib.Extents
        Dim MinP, MaxP As DSCGEOMCOMLib.Point3d

        For Each [cObj] In arr
            If [cObj].IsKindOf(eClassType.StraightBeam) Then


                cBeam = [cObj]




                Dim sectionTypeName As String = New String("")
                Dim sectionName As String = New String("")
                Dim ArrangVersion As String = New String("")


                'Check the SectionType of the Rail base Cleat
                cBeam.getProfType.getSectionClass(sectionTypeName, sectionName, jntPrefix)

                'NOTE: Now Rail base can be with PLATE or CHANNEL Section 
                If jntPrefix = "ZenreNia Purlin Rafter Cleat" Then

                    'Base Plate
                    thick = cBeam.getProfType().getGeometricalData(eProfCommonData.ProfHeight1)
                    'NOTE: in case of PLT web thick is defined with PrifHeight1 rather with PrifThchnkness1
                    If thick < 0.5 Then
                        thick = cBeam.getProfType().getGeometricalData(eProfCommonData.ProfThickness1)
                    End If
                    cm = cBeam.getAstModeler(eBodyContext.AST_BCTX_LOCAL)
                ElseIf jntPrefix = "ZenreNia Z Sleeve Section" OrElse jntPrefix = "ZenreNia C Sleeve" Then

                    ' Sleeve sections follow the opposite rule to the cleat: PLT-prefixed ones use
                    ' ProfThickness1 and others use ProfHeight1. A sleeve never sets thick or the
                    ' modeler.
                    If Left(cBeam.getProfType.getSectionName, 3) = "PLT" Then
                        'get the thickness of the z-sleeve
                        sleeveThick = cBeam.getProfType().getGeometricalData(eProfCommonData.ProfThickness1)
                    Else
                        sleeveThick = cBeam.getProfType().getGeometricalData(eProfCommonData.ProfHeight1)
                    End If
                    hasSleeve = True
                End If
            ElseIf [cObj].IsKindOf(eClassType.Plate_) Then
                ' A connected plate counts as the cleat directly, using its own thickness.
                tPlate = [cObj]
                thick = tPlate.Thickness
                cm = tPlate.getAstModeler(eBodyContext.AST_BCTX_LOCAL)
            End If
        Next [cObj]

        ' Containment is tested only when a modeler was obtained. The test is inclusive on all
        ' three axes of the body's extents, so a point exactly on a face counts as inside.
        If cm IsNot Nothing AndAlso cm.IsNull = False Then
            MaxP = New DSCGEOMCOMLib.Point3d()
            MinP = New DSCGEOMCOMLib.Point3d()
            eb_ = New DSCGEOMCOMLib.Extents()

            eb_ = cm.GeomExtens

            MinP = eb_.MinPoint
            MaxP = eb_.MaxPoint

            If MinP.x <= basePoint.x AndAlso basePoint.x <= MaxP.x AndAlso _
                    MinP.y <= basePoint.y AndAlso basePoint.y <= MaxP.y AndAlso _
                    MinP.z <= basePoint.z AndAlso basePoint.z <= MaxP.z Then
                basePointInSideTheCleat = True
            End If
        End If


        Return thick
    End Function

End Class
