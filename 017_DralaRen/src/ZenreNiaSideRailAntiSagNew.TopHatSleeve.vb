' Builds a cold-rolled sleeve that splices two top-hat side-rail members where the first ends and
' the second starts. It also cuts both members back from the splice and bolts each of them to the
' sleeve. The end coordinate system of the first member places the sleeve, the two cutting planes
' and the first two bolt groups. Four single bolts are then found by casting rays onto the created
' sleeve body. Every created object is added to ResultObjects. A ray that misses the sleeve throws
' CancelRuleException.
Imports ASBaseLibrary
Imports System.Windows.Forms
Imports DSCODBCCOMLib
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Expects tophat1's end and tophat2's start to meet at the origin of tophat1's end system,
    ''' because all geometry is measured from that single frame.
    ''' </summary>
    Private Sub CreateZenreNiaTopHatSleeve(tophat1 As StraightBeam, tophat2 As StraightBeam, ByVal tophatData As ColdRolledStrut)
        Dim cs As New CS3d
        cs.setFrom(tophat1.getSysCSEnd)
        Dim beamNewPosEnd As New Point3d
        Dim beamCornerStart As New Point3d
        Dim vec As New Vector3d, coldFormedCS As New CS3d
        ' The sleeve runs between two points centred on tophat1's end, shifted 1.4 along negative
        ' local Y, reaching half the cleat length each way along X; for Lenght 300 the ends sit at
        ' +150 and -150.
        beamNewPosEnd.setFrom(tophat1.EndPoint)
        vec.setFrom(cs.YAxis)
        vec.Normalize()
        vec.Multiply(-1.4)
        beamNewPosEnd.Add(vec)
        beamCornerStart.setFrom(beamNewPosEnd)
        vec.setFrom(cs.XAxis)
        vec.Normalize()
        vec.Multiply(tophatData.Cleat.Lenght / 2)
        beamNewPosEnd.Add(vec)

        ' Reversing the same vector gives the start point without building a second one.
        vec.Multiply(-1.0)
        beamCornerStart.Add(vec)
        coldFormedCS.setFrom(cs)
        ' The end system looks back into tophat1 with its z reversed; turned back, the sleeve's section lies as the top hat's.
        coldFormedCS.RotateCSAroundY(Math.PI)
        ' tophatData.Cleat supplies the section, so the sleeve has the same length and profile for
        ' every splice using this strut data.
        Dim tophatCleat As StraightBeam = Me.ThisJoint.CreateStraightBeam(tophatData.Cleat.ClassName, tophatData.Cleat.SectionName, m_TopHatSleeveRole, beamNewPosEnd, beamCornerStart, coldFormedCS)
        tophatCleat.SetBeamRefAxis(eProfRefAxis.eProfRefAxisMiddle_CenterOfGravity)
        tophatCleat.Material = Me.TopHatSleeveMaterial
        tophatCleat.Coating = Me.TopHatSleeveCoating
        tophatCleat.Denotation = Me.TopHatSleeveName
        tophatCleat.Note = Me.TopHatSleeveOthers
        ' An empty commodity leaves the sleeve's default item number untouched instead of clearing
        ' it.
        If Me.TopHatSleeveCommodity <> "" Then tophatCleat.ItemNumber = Me.TopHatSleeveCommodity
        tophatCleat.IsMainPart = True
        tophatCleat.MainPartPrefix = Me.TopHatSleevePrefix
        tophatCleat.Assembly = LotOrPhase
        ResultObjects.Add(tophatCleat)

        ' add shortening to the main profile


        Dim planeColdFormRef As New Plane
        ' The two cutting planes sit EndGap either side of the end origin, each with its normal
        ' facing away from the other; for EndGap 5 they are at +5 and -5 along X, leaving 10
        ' between the cut ends.
        Dim pointColdFormRef As New Point3d
        pointColdFormRef.setFrom(cs.Origin)
        vec.setFrom(cs.XAxis)
        vec.Normalize()
        vec.Multiply(tophatData.EndGap)
        pointColdFormRef.Add(vec)
        planeColdFormRef.CreateFromPointAndNormal(pointColdFormRef, vec)

        Dim shoTophat1 As BeamShortening = tophat1.addBeamShortening(eBeamEnd.eEnd, planeColdFormRef)
        ResultObjects.Add(shoTophat1)
        ' Scaling by -2 moves the point from +EndGap to -EndGap and flips the normal in one step.
        vec.Multiply(-2.0)
        pointColdFormRef.Add(vec)
        planeColdFormRef.CreateFromPointAndNormal(pointColdFormRef, vec)

        Dim shoTophat2 As BeamShortening = tophat2.addBeamShortening(eBeamEnd.eStart, planeColdFormRef)
        ResultObjects.Add(shoTophat2)

        ' boltCs is reset to the end system and then moved by half of CSRotation along x, so the
        ' two pitched bolt rows sit symmetrically about the splice; for CSRotation 100 they land
        ' at +50 and -50.
        Dim bolts1 As Bolt, boltCs As CS3d = coldFormedCS
        boltCs.setFrom(cs)
        ' for bolt pitch 
        vec.Create(tophatData.CSRotation / 2, 0.0, 0.0)
        boltCs.TranslateCS(vec)
        ' end
        boltCs.RotateCSAroundX(-Math.PI / 2)
        ' Holes are pitched HolesPitch_X apart, NumberOfBolts_X in one row, and this group ties
        ' tophat1 to the sleeve.
        bolts1 = Me.ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0, tophatData.HolesPitch_X, 1, tophatData.NumberOfBolts_X, tophatData.BoltDiameter, boltCs)
        bolts1.AssemblyLocation = eAssembleLocation.BOT_FLANGE ' eAssembleLocation
        bolts1.BoltSet = Me.BoltsAssembly
        bolts1.SetHoleTolerance(2.0, True)
        Dim bolts1Objects As AstObjectsArr = Me.ThisJoint.CreateObjectsArray
        bolts1Objects.Add(tophat1)
        bolts1Objects.Add(tophatCleat)
        bolts1.Connect(bolts1Objects, eAssembleLocation.BOT_FLANGE)
        ResultObjects.Add(bolts1)

        Dim bolts2 As Bolt
        ' for bolt pitch 
        vec.Multiply(-2.0)
        boltCs.TranslateCS(vec)
        ' end
        bolts2 = Me.ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0, tophatData.HolesPitch_X, 1, tophatData.NumberOfBolts_X, tophatData.BoltDiameter, boltCs)
        bolts2.AssemblyLocation = eAssembleLocation.BOT_FLANGE ' eAssembleLocation
        bolts2.BoltSet = Me.BoltsAssembly
        bolts2.SetHoleTolerance(2.0, True)
        Dim bolts2Objects As AstObjectsArr = Me.ThisJoint.CreateObjectsArray
        bolts2Objects.Add(tophat2)
        bolts2Objects.Add(tophatCleat)
        bolts2.Connect(bolts2Objects, eAssembleLocation.BOT_FLANGE)
        ResultObjects.Add(bolts2)

        ' The ray starts at the end origin plus (999, -Offset/2, 31.8) expressed in SystemCS and
        ' runs back along negative SystemCS X, so the hit point is where it first meets the sleeve
        ' body.
        pointColdFormRef.setFrom(cs.Origin)
        ' for antisag bolts

        vec.Create(999, tophatData.Offset / -2, 31.8)
        vec.TransformBy(SystemCS.Matrix3d)
        pointColdFormRef.Add(vec)
        vec.setFrom(SystemCS.XAxis)
        vec.Multiply(-1.0)
        Dim startBeamAx As New Axis
        startBeamAx.Direction.setFrom(vec)
        startBeamAx.Origin.setFrom(pointColdFormRef)
        Dim ErrorIntersectReturnBack As Boolean = False
        Dim tempPointStartBeamHoles As New Point3d
        ErrorIntersectReturnBack = startBeamAx.IntersectWithBeam(tophatCleat, tempPointStartBeamHoles, eBodyContext.kNormalBody, True, False)
        ' A miss means no hole position exists, so the whole rule is cancelled instead of placing
        ' bolts in empty space.
        If ErrorIntersectReturnBack = False Then
            Throw New CancelRuleException
        End If
        boltCs.setFrom(SystemCS)
        boltCs.Origin = tempPointStartBeamHoles


        boltCs.RotateCSAroundY(Math.PI / 2)
        boltCs.RotateCSAroundY(-0.1739382042568159)
        boltCs.RotateCSAroundY(Math.PI)
        ' Zero pitch with counts 1 and 1 makes a single bolt at the hit point.
        bolts1 = Me.ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0, 0.0, 1, 1, tophatData.BoltDiameter, boltCs)
        bolts1.AssemblyLocation = eAssembleLocation.BOT_FLANGE ' eAssembleLocation
        bolts1.BoltSet = Me.BoltsAssembly
        bolts1.SetHoleTolerance(2.0, True)
        bolts1Objects = Me.ThisJoint.CreateObjectsArray
        bolts1Objects.Add(tophat1)
        bolts1Objects.Add(tophatCleat)
        bolts1.Connect(bolts1Objects, eAssembleLocation.BOT_FLANGE)
        ResultObjects.Add(bolts1)

        ' for bolt pitch 
        vec.Create(0.0, tophatData.Offset, 0.0)
        boltCs.TranslateCS(vec)
        ' end
        bolts2 = Me.ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0, 0.0, 1, 1, tophatData.BoltDiameter, boltCs)
        bolts2.AssemblyLocation = eAssembleLocation.BOT_FLANGE ' eAssembleLocation
        bolts2.BoltSet = Me.BoltsAssembly
        bolts2.SetHoleTolerance(2.0, True)
        bolts2Objects = Me.ThisJoint.CreateObjectsArray
        bolts2Objects.Add(tophat2)
        bolts2Objects.Add(tophatCleat)
        bolts2.Connect(bolts2Objects, eAssembleLocation.BOT_FLANGE)
        ResultObjects.Add(bolts2)

        pointColdFormRef.setFrom(cs.Origin)
        ' for antisag bolts

        vec.Create(-999, tophatData.Offset / -2, 31.8)
        vec.TransformBy(SystemCS.Matrix3d)
        pointColdFormRef.Add(vec)
        vec.setFrom(SystemCS.XAxis)
        startBeamAx.Direction.setFrom(vec)
        startBeamAx.Origin.setFrom(pointColdFormRef)
        ErrorIntersectReturnBack = startBeamAx.IntersectWithBeam(tophatCleat, tempPointStartBeamHoles, eBodyContext.kNormalBody, True, False)
        If ErrorIntersectReturnBack = False Then
            Throw New CancelRuleException
        End If
        ' boltCs is not reset here, so this rotation adds to the orientation left by the earlier
        ' pair, and the earlier Offset translation is replaced by the new origin.
        boltCs.Origin = tempPointStartBeamHoles
        boltCs.RotateCSAroundY(-2.7937162450761615)
        bolts1 = Me.ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0, 0.0, 1, 1, tophatData.BoltDiameter, boltCs)
        bolts1.AssemblyLocation = eAssembleLocation.BOT_FLANGE ' eAssembleLocation
        bolts1.BoltSet = Me.BoltsAssembly
        bolts1.SetHoleTolerance(2.0, True)
        bolts1Objects = Me.ThisJoint.CreateObjectsArray
        bolts1Objects.Add(tophat1)
        bolts1Objects.Add(tophatCleat)
        bolts1.Connect(bolts1Objects, eAssembleLocation.BOT_FLANGE)
        ResultObjects.Add(bolts1)

        ' for bolt pitch 
        vec.Create(0.0, tophatData.Offset, 0.0)
        ' The last bolt connects tophat2 rather than tophat1, the same split as the first pair.
        boltCs.TranslateCS(vec)
        ' end
        bolts1 = Me.ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0.0, 0.0, 1, 1, tophatData.BoltDiameter, boltCs)
        bolts1.AssemblyLocation = eAssembleLocation.BOT_FLANGE ' eAssembleLocation
        bolts1.BoltSet = Me.BoltsAssembly
        bolts1.SetHoleTolerance(2.0, True)
        bolts1Objects = Me.ThisJoint.CreateObjectsArray
        bolts1Objects.Add(tophat2)
        bolts1Objects.Add(tophatCleat)
        bolts1.Connect(bolts1Objects, eAssembleLocation.BOT_FLANGE)
        ResultObjects.Add(bolts1)

    End Sub

End Class
