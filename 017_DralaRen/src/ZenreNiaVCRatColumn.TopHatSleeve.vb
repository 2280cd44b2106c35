' Builds a bolted sleeve that splices two top-hat beams end to end at the finish of the first. A
' short member is centred on the first beam's end system. Both beams are then cut back from that
' point to leave a gap. The sleeve is placed before the cuts and bolts because the later bolt
' positions come from probing its body. Six bolt groups join the sleeve to the beams, alternating
' between the first and second beam. Every created object goes into m_ResultObjects, and a
' CancelRuleException stops the rule if a probe misses the sleeve.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Ast = AstSTEELAUTOMATIONLib
Imports Dsc = DSCGEOMCOMLib

Partial Public Class ZenreNiaVCRatColumn
    Inherits ASBaseLibrary.VCRAtColumnBase1

    ''' <summary>
    ''' Works in the end coordinate system of tophat1, which takes the place of the joint origin.
    ''' All lengths, pitches, counts and offsets come from tophatData and its Cleat. tophat2 is only
    ''' cut at its start and bolted, so its start is taken to lie at that origin.
    ''' </summary>
    Private Sub CreateZenreNiaTopHatSleeve(ByVal tophat1 As Ast.StraightBeam, ByVal tophat2 As Ast.StraightBeam, _
        ByVal tophatData As ASBaseLibrary.ColdRolledStrut)

        Dim bolt1, bolt2, bolt3, bolt4 As Ast.Bolt
        Dim shorten1, shorten2 As Ast.BeamShortening

        ' origCS is kept unchanged as the reference, and cs and the slice planes are rebuilt from
        ' it at each step.
        Dim origCS As Dsc.CS3d = New Dsc.CS3d
        origCS.setFrom(tophat1.getSysCSEnd())

        Dim point As Dsc.Point3d
        Dim vector As Dsc.Vector3d = New Dsc.Vector3d
        Dim pnt1 As Dsc.Point3d = New Dsc.Point3d
        pnt1.setFrom(tophat1.EndPoint)

        ' Moves the sleeve's axis 1.4 units against the end system's y axis before it is spanned
        ' along x.
        vector.setFrom(origCS.YAxis)
        vector.Normalize()
        vector.Multiply(-1.4)
        pnt1.Add(vector)

        Dim pnt2 As Dsc.Point3d = New Dsc.Point3d
        pnt2.setFrom(pnt1)

        ' Spans the sleeve symmetrically about the joint: a cleat length of 600 puts pnt1 300
        ' along +x and pnt2 300 along -x.
        vector.setFrom(origCS.XAxis)
        vector.Normalize()
        vector.Multiply(tophatData.Cleat.Lenght / 2)
        pnt1.Add(vector)
        vector.Multiply(-1)
        pnt2.Add(vector)

        Dim cs As Dsc.CS3d = New Dsc.CS3d
        cs.setFrom(origCS)
        ' The end system looks back into tophat1 with its z reversed; turned back, the sleeve's section lies as the top hat's.
        cs.RotateCSAroundY(Math.PI)
        Dim newtophat As Ast.StraightBeam = ThisJoint.CreateStraightBeam(tophatData.Cleat.ClassName, _
            tophatData.Cleat.SectionName, m_TopHatSleeveRole, pnt1, pnt2, cs)
        newtophat.SetBeamRefAxis(Ast.eProfRefAxis.eProfRefAxisMiddle_CenterOfGravity)
        newtophat.Material = TopHatSleeveMaterial
        newtophat.Coating = TopHatSleeveCoating
        newtophat.Denotation = TopHatSleeveName
        newtophat.Note = TopHatSleeveOthers
        ' An empty commodity leaves ItemNumber as the new beam already has it.
        If TopHatSleeveCommodity <> "" Then
            newtophat.ItemNumber = TopHatSleeveCommodity
        End If

        newtophat.IsMainPart = True
        newtophat.MainPartPrefix = TopHatSleevePrefix
        newtophat.Assembly = LotOrPhase
        m_ResultObjects.Add(newtophat)

        ' The plane sits EndGap along +x from the origin. Its normal is that same scaled vector,
        ' so it points away from tophat1's finish.
        Dim slicePlane As Dsc.plane = New Dsc.plane
        point = New Dsc.Point3d
        point.setFrom(origCS.Origin)
        vector.setFrom(origCS.XAxis)
        vector.Normalize()
        vector.Multiply(tophatData.EndGap)
        point.Add(vector)
        slicePlane.CreateFromPointAndNormal(point, vector)

        shorten1 = tophat1.addBeamShortening(Ast.eBeamEnd.eBeamEndFinish, slicePlane)
        m_ResultObjects.Add(shorten1)

        ' Reversing and doubling the vector moves the point to EndGap on the -x side with the
        ' normal flipped. With EndGap 5 the beams end at +5 and -5, leaving a 10 gap.
        vector.Multiply(-2)
        point.Add(vector)
        slicePlane.CreateFromPointAndNormal(point, vector)
        shorten2 = tophat2.addBeamShortening(Ast.eBeamEnd.eBeamEndStart, slicePlane)
        m_ResultObjects.Add(shorten2)

        ' The first bolt line is shifted by half of CSRotation in x, then turned about x so the
        ' bolts run through the sleeve. It joins tophat1 to the sleeve.
        cs.setFrom(origCS)
        vector.Create(tophatData.CSRotation / 2, 0, 0)
        cs.TranslateCS(vector)
        cs.RotateCSAroundX(-Math.PI / 2)
        bolt1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, _
            0, tophatData.HolesPitch_X, 1, tophatData.NumberOfBolts_X, tophatData.BoltDiameter, cs)
        bolt1.AssemblyLocation = Ast.eAssembleLocation.eAssembleLocNone
        bolt1.BoltSet = BoltsAssembly
        bolt1.SetHoleTolerance(2, True)
        Dim parts As Ast.AstObjectsArr = ThisJoint.CreateObjectsArray()
        parts.Add(tophat1)
        parts.Add(newtophat)
        bolt1.Connect(parts, Ast.eAssembleLocation.eAssembleLocNone)
        m_ResultObjects.Add(bolt1)

        ' Multiplying by -2 carries cs to the mirror position. With CSRotation 200, bolt1 sits at
        ' +100 and bolt2 at -100, and bolt2 joins tophat2.
        vector.Multiply(-2)
        cs.TranslateCS(vector)
        bolt2 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, _
            0, tophatData.HolesPitch_X, 1, tophatData.NumberOfBolts_X, tophatData.BoltDiameter, cs)
        bolt2.AssemblyLocation = Ast.eAssembleLocation.eAssembleLocNone
        bolt2.BoltSet = BoltsAssembly
        bolt2.SetHoleTolerance(2, True)
        parts = ThisJoint.CreateObjectsArray()
        parts.Add(tophat2)
        parts.Add(newtophat)
        bolt2.Connect(parts, Ast.eAssembleLocation.eAssembleLocNone)
        m_ResultObjects.Add(bolt2)

        ' A probe starts 999 out along the system x, shifted by half of Offset in y and by 31.8 in
        ' z in system directions. It runs back along -x, and its first hit on the sleeve body
        ' gives the next bolt position in point2.
        point.setFrom(origCS.Origin)


        vector.Create(999, tophatData.Offset / -2, 31.8)
        vector.TransformBy(m_SystemCS.Matrix3d)
        point.Add(vector)
        vector.setFrom(m_SystemCS.XAxis)
        vector.Multiply(-1)
        Dim tmpAxis As ASBaseLibrary.Axis = New ASBaseLibrary.Axis
        tmpAxis.Direction.setFrom(vector)
        tmpAxis.Origin.setFrom(point)
        Dim found As Boolean = False
        Dim point2 As Dsc.Point3d = New Dsc.Point3d
        found = tmpAxis.IntersectWithBeam(newtophat, point2, Ast.eBodyContext.eBodyContext, True, False)
        ' No hit means the sleeve does not reach the probe line, and the whole rule is cancelled.
        If Not found Then
            Throw New ASBaseLibrary.CancelRuleException()
        End If
        ' The bolt system starts from m_SystemCS at the hit point and is turned three times about
        ' y. The last turn is exactly half a revolution.
        cs.setFrom(m_SystemCS)
        cs.Origin = point2
        cs.RotateCSAroundY(Math.PI / 2)
        cs.RotateCSAroundY(-0.1739382042568159)
        cs.RotateCSAroundY(180 / 180 * Math.PI)

        bolt3 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, _
            0, 0, 1, 1, tophatData.BoltDiameter, cs)
        bolt3.AssemblyLocation = Ast.eAssembleLocation.eAssembleLocNone
        bolt3.BoltSet = BoltsAssembly
        bolt3.SetHoleTolerance(2, True)
        parts = ThisJoint.CreateObjectsArray()
        parts.Add(tophat1)
        parts.Add(newtophat)
        bolt3.Connect(parts, Ast.eAssembleLocation.eAssembleLocNone)
        m_ResultObjects.Add(bolt3)

        ' Rotations about y leave the y axis as it was, so this second single bolt is spaced
        ' Offset from bolt3 across the sleeve. It joins tophat2.
        vector.Create(0, tophatData.Offset, 0)
        cs.TranslateCS(vector)
        bolt4 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, _
            0, 0, 1, 1, tophatData.BoltDiameter, cs)
        bolt4.AssemblyLocation = Ast.eAssembleLocation.eAssembleLocNone
        bolt4.BoltSet = BoltsAssembly
        bolt4.SetHoleTolerance(2, True)
        parts = ThisJoint.CreateObjectsArray()
        parts.Add(tophat2)
        parts.Add(newtophat)
        bolt4.Connect(parts, Ast.eAssembleLocation.eAssembleLocNone)
        m_ResultObjects.Add(bolt4)

        ' The mirrored probe starts at -999 along x and runs in the +x direction to hit the
        ' opposite side of the sleeve.
        point.setFrom(origCS.Origin)

        vector.Create(-999, tophatData.Offset / -2, 31.8)
        vector.TransformBy(m_SystemCS.Matrix3d)
        point.Add(vector)

        vector.setFrom(m_SystemCS.XAxis)
        tmpAxis.Direction.setFrom(vector)
        tmpAxis.Origin.setFrom(point)

        found = tmpAxis.IntersectWithBeam(newtophat, point2, Ast.eBodyContext.eBodyContext, True, False)
        If Not found Then
            Throw New ASBaseLibrary.CancelRuleException()
        End If

        ' cs is not reset here. It keeps bolt4's orientation and takes the new hit point as its
        ' origin. A further fixed turn about y is then applied on top.
        cs.Origin = point2
        cs.RotateCSAroundY(-2.7937162450761615)

        Dim bolt5, bolt6 As Ast.Bolt
        bolt5 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, _
            0, 0, 1, 1, tophatData.BoltDiameter, cs)
        bolt5.AssemblyLocation = Ast.eAssembleLocation.eAssembleLocNone
        bolt5.BoltSet = BoltsAssembly
        bolt5.SetHoleTolerance(2, True)
        parts = ThisJoint.CreateObjectsArray()
        parts.Add(tophat1)
        parts.Add(newtophat)
        bolt5.Connect(parts, Ast.eAssembleLocation.eAssembleLocNone)
        m_ResultObjects.Add(bolt5)

        ' As with bolt4, bolt6 is spaced Offset along y from bolt5 and joins tophat2, while bolt5
        ' joins tophat1.
        vector.Create(0, tophatData.Offset, 0)
        cs.TranslateCS(vector)
        bolt6 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, _
            0, 0, 1, 1, tophatData.BoltDiameter, cs)
        bolt6.AssemblyLocation = Ast.eAssembleLocation.eAssembleLocNone
        bolt6.BoltSet = BoltsAssembly
        bolt6.SetHoleTolerance(2, True)
        parts = ThisJoint.CreateObjectsArray()
        parts.Add(tophat2)
        parts.Add(newtophat)
        bolt6.Connect(parts, Ast.eAssembleLocation.eAssembleLocNone)
        m_ResultObjects.Add(bolt6)


    End Sub

End Class
