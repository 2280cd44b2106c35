' Builds a high-eaves brace detail for one row: a cleat on the last purlin, a cleat on the
' ridge-eaves beam, a brace between them, and the bolts and slotted holes that join them. The
' geometry comes from SystemCS shifted along its X axis by the setting-out distance, then from ray
' hits on the purlin web and on the ridge-eaves beam web. If either hit fails, the whole rule is
' cancelled with CancelRuleException. Every beam, bolt and hole made here goes into ResultObjects.
' The role fields for the cleat and the brace are overwritten on each call.
Imports ASBaseLibrary
Imports ASBaseLibrary.GeometryHelpers
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.ConstructionHelpers
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class ZenreNiaRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "Add Eaves Bolt"
    ''' <summary>
    ''' SettingOut moves the working frame along SystemCS X before any point is placed, so every
    ''' part below sits at that station; SystemCS itself is left untouched because only a copy is
    ''' moved.
    ''' </summary>
    Private Sub CreateZenreNiaHighEaves(ByVal SettingOut As Double)
        Dim SystemCSCopy As New CS3d
        SystemCSCopy.setFrom(SystemCS)
        Dim VectorDown As New Vector3d
        Dim TranslationPoint As New Point3d
        VectorDown.setFrom(SystemCSCopy.XAxis)
        VectorDown.Normalize()
        VectorDown.Multiply(SettingOut)
        TranslationPoint.setFrom(SystemCSCopy.Origin)
        TranslationPoint.Add(VectorDown)
        SystemCSCopy.Origin = TranslationPoint
        Dim Purlin As StraightBeam
        ' Only the last purlin in Purlins is used; the same index, Purlins.Count - 1, selects the
        ' matching slot in m_StrutFixingBolts further down.
        Purlin = Purlins.Item(Purlins.Count - 1)
        Dim PointOnMidLine9 As New Point3d
        ' The huge local Y puts the ray start far outside the purlin, at the height midway between
        ' the two gauge lines, so the ray cast along -Y below crosses the purlin web from outside.
        PointOnMidLine9.Create(0, 99999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2)
        PointOnMidLine9.TransformBy(SystemCSCopy.Matrix3d)
        Dim axs As New Axis
        axs.Direction.setFrom(SystemCSCopy.YAxis)
        axs.Direction.Multiply(-1)
        axs.Origin.setFrom(PointOnMidLine9)
        Dim IntersectBool As Boolean
        IntersectBool = False
        Dim IntersectPoint As New Point3d
        ' The hit point on the purlin web replaces the far-off start point and becomes the anchor
        ' for the purlin cleat and its bolt.
        IntersectBool = axs.IntersectWithBeam(Purlin, IntersectPoint, eBodyContext.eContextWeb, True, False)
        If IntersectBool = False Then
            Throw New CancelRuleException
        End If
        PointOnMidLine9.setFrom(IntersectPoint)

        Dim p1, p2 As Point3d
        p1 = New Point3d
        p2 = New Point3d
        p1.setFrom(PointOnMidLine9)
        p2.setFrom(PointOnMidLine9)
        VectorDown.setFrom(SystemCSCopy.ZAxis)
        VectorDown.Normalize()
        ' The cleat runs GaugeLine2 + 40 long, centred on the hit point; for GaugeLine2 = 60 each
        ' end lies 50 away along Z, giving a 100 long cleat.
        VectorDown.Multiply((PurlinData.GaugeLine2 + 40) / 2)
        p1.Add(VectorDown)
        VectorDown.Multiply(-1)
        p2.Add(VectorDown)
        VectorDown.setFrom(SystemCSCopy.XAxis)
        VectorDown.Normalize()
        ' Both cleat ends step back along -X by the setout plus the cleat thickness, which places
        ' the cleat beside the purlin rather than inside it.
        VectorDown.Multiply(-1 * (m_RidgeEaves.SetoutDistance + m_RidgeEaves.BottomCleatThickness))
        p1.Add(VectorDown)
        p2.Add(VectorDown)
        Dim CSCopy As New CS3d
        CSCopy.setFrom(SystemCSCopy)
        CSCopy.RotateCSAroundZ(Math.PI / 2)
        ' The role name joins the cleat role name, "#4", the purlin count and the row count, so
        ' each purlin/row pair gets its own role.
        m_EavesBraceCleatRole = ConstructRole(EavesBraceCleatRoleName & "#4" & m_PurlinCount & m_RowCount, eClassType.eConnectingMember, False)
        EnableBeamAttributes(m_EavesBraceCleatRole)
        Dim CleatBeam As StraightBeam
        CleatBeam = ThisJoint.CreateStraightBeam(m_StrutData.RidgeCleatClassName, m_StrutData.RidgeCleatSectionName, m_EavesBraceCleatRole, p1, p2, CSCopy)
        CleatBeam.refAxis = eProfRefAxis.eBaseAxis
        CleatBeam.Material = EavesBraceCleatMaterial
        CleatBeam.Coating = EavesBraceCleatCoating
        CleatBeam.Denotation = EavesBraceCleatName
        CleatBeam.Note = EavesBraceCleatOthers
        ' ItemNumber is set only for a non-empty commodity text, so an empty setting leaves the
        ' beam's own value in place.
        If Not EavesBraceCleatCommodity = "" Then
            CleatBeam.ItemNumber = EavesBraceCleatCommodity
        End If
        ResultObjects.Add(CleatBeam)
        Dim arr As AstObjectsArr
        arr = ThisJoint.CreateObjectsArray
        ' When no fixing bolt exists yet in this row/purlin slot, a new bolt is made through the
        ' purlin and the cleat; otherwise the cleat is added to the bolt already stored there.
        If m_StrutFixingBolts(m_RowCount, Purlins.Count - 1) Is Nothing Then
            ''''''''' Bolt at rigidge end of strut'''''''
            ' Get the Location
            CSCopy.setFrom(SystemCSCopy)
            TranslationPoint.setFrom(PointOnMidLine9)
            CSCopy.RotateCSAroundX(-(Math.PI / 2))
            VectorDown.setFrom(SystemCS.ZAxis)
            VectorDown.Normalize()
            ' The bolt sits half a gauge spacing from the web hit point along SystemCS Z, and the
            ' side flips when RoofSlope is above 15.
            VectorDown.Multiply(-PurlinData.GaugeLine2 / 2)
            If RoofSlope > 15 Then
                VectorDown.Multiply(-1)
            End If
            TranslationPoint.Add(VectorDown)
            CSCopy.Origin = TranslationPoint
            Dim BoltAdd As Bolt
            BoltAdd = ThisJoint.CreateBoltInfinitMid((m_StrutBoltsRole), BoltGrade, BoltType, 0, 0, 1, 1, m_AdjDbStrutData.BoltDiameter, CSCopy)
            BoltAdd.AssemblyLocation = eAssembleLocation.eInPlace
            BoltAdd.BoltSet = BoltAssembly
            BoltAdd.SetHoleTolerance(2, True)
            ' Connect the Beams
            arr.Add(Purlin)
            arr.Add(CleatBeam)
            BoltAdd.Connect(arr, eAssembleLocation.eInPlace)
            ResultObjects.Add(BoltAdd)
            ' The offset is mirrored to the other side of the hit point, so the rectangular hole
            ' lands half a gauge spacing opposite the bolt.
            VectorDown.Multiply(-1)
            TranslationPoint.setFrom(PointOnMidLine9)
            TranslationPoint.Add(VectorDown)
            CSCopy.Origin = TranslationPoint
            Dim Role10 As Role
            Dim Hole10 As Hole
            Role10 = ThisJoint.CreateRole("Hole#10")

            ' The hole is 2 larger than the strut bolt diameter, the same 2 of tolerance set on
            ' the bolts.
            Hole10 = CleatBeam.CreateHolePattern(Role10, eHoleType.eRectangular, ePatternArranger.eCenterOrigin, m_AdjDbStrutData.BoltDiameter + 2, eBeamEnd.eEndStart, CSCopy)
            Hole10.SetRectangularArrangerInfo(0, 0, 1, 1)
            ResultObjects.Add(Hole10)


        Else
            arr.Add(CleatBeam)
            ' The array holds only the cleat here, so the existing bolt picks up the new cleat and
            ' keeps its other connections.
            m_StrutFixingBolts(m_RowCount, Purlins.Count - 1).Connect(arr, eAssembleLocation.eInPlace)
        End If
        Dim Cs3 As New CS3d
        Dim Pln As New plane
        Dim PointOnMidlineRig As New Point3d
        ' The ridge-eaves beam section centre at its start is projected onto the plane through the
        ' shifted origin normal to X, so the ridge side lines up with the same station.
        PointOnMidlineRig = CrossSectionCentre(RidgeEavesBeam, eBeamEnd.eEndStart)
        Pln.CreateFromPointAndNormal(SystemCSCopy.Origin, SystemCSCopy.XAxis)
        PointOnMidlineRig.orthoProject(Pln)
        CSCopy = RidgeEavesBeam.getSysCSStart
        ' Cs3 takes the shifted frame's X and Y, flattened into the plane normal to the ridge
        ' beam's start Z axis, with Z rebuilt as X cross Y; this tilts the frame to the ridge
        ' beam.
        Pln.CreateFromPointAndNormal(PointOnMidlineRig, CSCopy.ZAxis)
        VectorDown.setFrom(SystemCSCopy.XAxis)
        VectorDown.Project(Pln)
        VectorDown.Normalize()
        Cs3.XAxis = VectorDown
        VectorDown.setFrom(SystemCSCopy.YAxis)
        VectorDown.Project(Pln)
        VectorDown.Normalize()
        Cs3.YAxis = VectorDown
        VectorDown = Cs3.XAxis.CrossProduct(Cs3.YAxis)
        VectorDown.Normalize()
        Cs3.ZAxis = VectorDown
        Cs3.Origin = PointOnMidlineRig
        ' A half-turn about Z reverses Cs3 X and Y; the ray below starts 10000 along the reversed
        ' Y.
        Cs3.RotateCSAroundZ(Math.PI)
        TranslationPoint.Create(0, 10000, 0)
        TranslationPoint.TransformBy(Cs3.Matrix3d)
        axs.Origin.setFrom(TranslationPoint)
        axs.Direction.setFrom(Cs3.YAxis)
        ' The ray hit on the ridge beam web overwrites the projected centre; no hit cancels the
        ' rule.
        IntersectBool = axs.IntersectWithBeam(RidgeEavesBeam, PointOnMidlineRig, eBodyContext.eContextWeb, True, False)
        If IntersectBool = False Then
            Throw New CancelRuleException
        End If
        Cs3.Origin = PointOnMidlineRig
        p1.setFrom(PointOnMidLine9)

        SystemCSCopy.TranslateCS(VectorDown)
        VectorDown.setFrom(SystemCSCopy.YAxis)
        VectorDown.Normalize()
        ' The purlin end of the brace line starts from the purlin hit point, moved
        ' BottomPointOffset along Y and back by the setout along -X.
        VectorDown.Multiply(m_RidgeEaves.BottomPointOffset)
        p1.Add(VectorDown)

        VectorDown.setFrom(SystemCSCopy.XAxis)
        VectorDown.Normalize()
        VectorDown.Multiply(m_RidgeEaves.SetoutDistance * -1)
        p1.Add(VectorDown)


        ' The ridge end is built the same way from the ridge hit point, but its offset follows Cs3
        ' Y so it follows the ridge beam's tilt.
        p2.setFrom(PointOnMidlineRig)
        VectorDown.setFrom(Cs3.YAxis)
        VectorDown.Normalize()
        VectorDown.Multiply(m_RidgeEaves.BottomPointOffset)
        p2.Add(VectorDown)

        VectorDown.setFrom(SystemCSCopy.XAxis)
        VectorDown.Normalize()
        VectorDown.Multiply(m_RidgeEaves.SetoutDistance * -1)
        p2.Add(VectorDown)
        Dim VecToPoint As New Vector3d
        VectorDown = p2.Subtract(p1)


        VecToPoint.setFrom(SystemCS.YAxis)
        Dim PointIsOnLeft As Boolean
        Dim AngBetween As Double
        PointIsOnLeft = False
        ' The angle from SystemCS Y to the purlin-to-ridge direction, measured about SystemCS X,
        ' sets the side: above pi means the ridge end lies on the left.
        AngBetween = VecToPoint.GetAngleWithReference(VectorDown, SystemCS.XAxis)
        If AngBetween > Math.PI Then
            PointIsOnLeft = True
        Else
            PointIsOnLeft = False
        End If
        Dim DeductToAngleLessIfRidgeAbove0 As Boolean
        Dim AngBetweenCS3D_YAxis_VectorDown, GaugeLineB1B4 As Double
        DeductToAngleLessIfRidgeAbove0 = False

        VecToPoint.setFrom(Cs3.YAxis)
        VecToPoint.Normalize()
        VecToPoint.Multiply(m_RidgeEaves.BottomHolesPitch)
        VectorDown.Multiply(-1)
        ' The pitch scaling of VecToPoint does not change this angle. The result is folded into
        ' (-pi, pi], so a positive value means Cs3 Y turns forward from the ridge-to-purlin
        ' direction.
        AngBetweenCS3D_YAxis_VectorDown = VecToPoint.GetAngleWithReference(VectorDown, SystemCS.XAxis)
        If AngBetweenCS3D_YAxis_VectorDown > Math.PI Then
            AngBetweenCS3D_YAxis_VectorDown = AngBetweenCS3D_YAxis_VectorDown - Math.PI * 2
        End If
        ' The flag is set only when the ridge end is on the left and that folded angle is
        ' positive; it later flips a cleat's side and orientation.
        If PointIsOnLeft = True Then
            If AngBetweenCS3D_YAxis_VectorDown > 0 Then
                DeductToAngleLessIfRidgeAbove0 = True
            End If
        End If
        ' Calculate distance
        VectorDown.setFrom(SystemCS.ZAxis)
        VectorDown.Normalize()
        ' This gives the gap from the cleat centre to a bolt line. For GaugeLine2 = 60 it is 50 -
        ' (Math.Round(37.5) + 25) = 50 - (38 + 25) = -13, because Math.Round rounds a .5 to the
        ' even value.
        GaugeLineB1B4 = (PurlinData.GaugeLine2 + 40) / 2 - (Math.Round((PurlinData.GaugeLine2 + 40 - 25) / 2) + 25)
        VectorDown.Multiply(GaugeLineB1B4)
        If PointIsOnLeft = True Then
            VectorDown.Multiply(-1)
        End If
        p1.Add(VectorDown)
        VectorDown.setFrom(Cs3.ZAxis)
        VectorDown.Normalize()
        VectorDown.Multiply(GaugeLineB1B4)
        ' The ridge-end shift uses Cs3 Z and is reversed for the right side, or when the flag is
        ' set, so both ends line up with their own cleat's bolt line.
        If PointIsOnLeft = False Or DeductToAngleLessIfRidgeAbove0 = True Then
            VectorDown.Multiply(-1)
        End If
        p2.Add(VectorDown)
        VectorDown = p2.Subtract(p1)
        ' Turning the end-to-end direction a quarter turn about X gives the sideways direction for
        ' moving the whole brace line by TieOffset.
        VectorDown.RotateBy(SystemCSCopy.XAxis, Math.PI / 2)
        VectorDown.Normalize()
        VectorDown.Multiply(m_RidgeEaves.TieOffset)
        p1.Add(VectorDown)
        p2.Add(VectorDown)
        VectorDown = p1.Subtract(p2)
        VectorDown.Normalize()
        ' Each end is pushed outward by BottomEndDistance in turn; p2 is measured from the already
        ' moved p1, which has the same direction, so both ends grow by the same amount.
        VectorDown.Multiply(m_RidgeEaves.BottomEndDistance)
        p1.Add(VectorDown)
        VectorDown = p2.Subtract(p1)
        VectorDown.Normalize()
        VectorDown.Multiply(m_RidgeEaves.BottomEndDistance)
        p2.Add(VectorDown)
        CSCopy.setFrom(SystemCSCopy)
        CSCopy.RotateCSAroundY(Math.PI / 2)

        ' The brace role name adds the row count twice, which keeps it apart from the cleat role
        ' names built from the same counters.
        m_EavesBraceRole = ConstructRole(EavesBraceRoleName & "#3" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.eConnectingMember, False)
        EnableBeamAttributes(m_EavesBraceRole)
        Dim EaveBrace As StraightBeam
        EaveBrace = ThisJoint.CreateStraightBeam(m_RidgeEaves.TieClassName, m_RidgeEaves.TieSectionName, m_EavesBraceRole, p1, p2, CSCopy)
        EaveBrace.refAxis = eProfRefAxis.eBaseAxis
        EaveBrace.Material = EavesBraceMaterial
        EaveBrace.Coating = EavesBraceCoating
        EaveBrace.Denotation = EavesBraceName
        EaveBrace.Note = EavesBraceOthers
        If Not EavesBraceCommodity = "" Then
            EaveBrace.ItemNumber = EavesBraceCommodity
        End If
        ResultObjects.Add(EaveBrace)
        p1.setFrom(PointOnMidlineRig)
        VectorDown.setFrom(Cs3.XAxis)
        VectorDown.Normalize()
        ' When the flag is set, the ridge cleat moves a further cleat thickness along Cs3 X, and
        ' its end points are swapped below so its profile faces the other way.
        If DeductToAngleLessIfRidgeAbove0 = True Then
            VectorDown.Multiply((m_RidgeEaves.SetoutDistance + m_RidgeEaves.BottomCleatThickness))
        Else
            VectorDown.Multiply(m_RidgeEaves.SetoutDistance)
        End If
        p1.Add(VectorDown)
        p2.setFrom(p1)
        VectorDown.setFrom(Cs3.ZAxis)
        VectorDown.Normalize()
        VectorDown.Multiply((PurlinData.GaugeLine2 + 40) / 2)
        p1.Add(VectorDown)
        VectorDown.Multiply(-1)
        p2.Add(VectorDown)
        CSCopy.setFrom(Cs3)
        CSCopy.RotateCSAroundZ(Math.PI / 2)
        ' The cleat role field is rebuilt with the doubled row count, so after this call it names
        ' the ridge cleat role and not the purlin cleat role.
        m_EavesBraceCleatRole = ConstructRole(EavesBraceCleatRoleName & "#4" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.eConnectingMember, False)

        EnableBeamAttributes(m_EavesBraceCleatRole)
        Dim RidgeCleat As StraightBeam
        If DeductToAngleLessIfRidgeAbove0 = True Then
            RidgeCleat = ThisJoint.CreateStraightBeam(m_StrutData.RidgeCleatClassName, m_StrutData.RidgeCleatSectionName, m_EavesBraceCleatRole, p2, p1, CSCopy)
        Else
            RidgeCleat = ThisJoint.CreateStraightBeam(m_StrutData.RidgeCleatClassName, m_StrutData.RidgeCleatSectionName, m_EavesBraceCleatRole, p1, p2, CSCopy)
        End If


        ' These turns after the cleat is made only reorient the frame for the ridge bolt group;
        ' the cleat already has its own frame.
        CSCopy.RotateCSAroundZ(-Math.PI / 2)
        CSCopy.RotateCSAroundX(-Math.PI / 2)
        RidgeCleat.refAxis = eProfRefAxis.eBaseAxis
        RidgeCleat.Material = EavesBraceCleatMaterial
        RidgeCleat.Coating = EavesBraceCleatCoating
        RidgeCleat.Denotation = EavesBraceCleatName
        RidgeCleat.Note = EavesBraceCleatOthers
        If Not EavesBraceCleatCommodity = "" Then
            RidgeCleat.ItemNumber = EavesBraceCleatCommodity
        End If
        ResultObjects.Add(RidgeCleat)
        ' Without the flag, the bolt origin moves along Cs3 X by twice the setout plus the cleat
        ' thickness.
        If DeductToAngleLessIfRidgeAbove0 = True Then
        Else
            VectorDown.setFrom(Cs3.XAxis)
            VectorDown.Normalize()
            VectorDown.Multiply(m_RidgeEaves.SetoutDistance * 2 + m_RidgeEaves.BottomCleatThickness)
            TranslationPoint.setFrom(CSCopy.Origin)
            TranslationPoint.Add(VectorDown)
            CSCopy.Origin = TranslationPoint
        End If
        Dim Bolt As Bolt
        ' This bolt passes GaugeLine2 as spacing with a 1 by 2 count, and it ties the ridge-eaves
        ' beam to the ridge cleat.
        Bolt = ThisJoint.CreateBoltInfinitMid((m_StrutBoltsRole), BoltGrade, BoltType, 0, PurlinData.GaugeLine2, 1, 2, m_AdjDbStrutData.BoltDiameter, CSCopy)
        Bolt.AssemblyLocation = eAssembleLocation.eInPlace
        Bolt.BoltSet = BoltAssembly
        Bolt.SetHoleTolerance(2, True)
        ' Connect the Beams
        arr = ThisJoint.CreateObjectsArray
        arr.Add(RidgeEavesBeam)
        arr.Add(RidgeCleat)
        Bolt.Connect(arr, eAssembleLocation.eInPlace)
        ResultObjects.Add(Bolt)
        CSCopy.setFrom(EaveBrace.getSysCSStart)
        CSCopy.RotateCSAroundX(Math.PI)

        ' In the brace start frame turned a half-turn about X, this local point undoes the
        ' BottomEndDistance extension and the TieOffset side shift. The bolt then lands on the
        ' cleat-side brace point.
        TranslationPoint.Create(-(m_RidgeEaves.BottomEndDistance), -m_RidgeEaves.TieOffset, 0)
        TranslationPoint.TransformBy(CSCopy.Matrix3d)

        CSCopy.Origin = TranslationPoint
        CSCopy.RotateCSAroundX(Math.PI)

        Dim Bolt1 As Bolt
        ' The first start-end bolt joins the brace to the purlin cleat and is set to construction
        ' rather than in-place assembly.
        Bolt1 = ThisJoint.CreateBoltInfinitMid((m_EavesBraceBolts1Role), BoltGrade, BoltType, m_RidgeEaves.BottomHolesPitch, 0, 1, 1, m_RidgeEaves.BottomBoltsDiameter, CSCopy)
        Bolt1.AssemblyLocation = eAssembleLocation.eConstruction
        Bolt1.BoltSet = BoltAssembly
        Bolt1.SetHoleTolerance(2, True)
        ' Connect the Beams
        arr = ThisJoint.CreateObjectsArray

        arr.Add(EaveBrace)
        arr.Add(CleatBeam)
        Bolt1.Connect(arr, eAssembleLocation.eConstruction)
        ResultObjects.Add(Bolt1)
        VectorDown.Create(-m_RidgeEaves.BottomHolesPitch, 0, 0)
        ' The second bolt sits one BottomHolesPitch further along the local X. It passes through
        ' the brace alone, so its binding length is increased by the cleat thickness it would
        ' otherwise omit.
        CSCopy.TranslateCS(VectorDown)
        Dim Bolt2 As Bolt
        Bolt2 = ThisJoint.CreateBoltInfinitMid((m_EavesBraceBolts1Role), BoltGrade, BoltType, m_RidgeEaves.BottomHolesPitch, 0, 1, 1, m_RidgeEaves.BottomBoltsDiameter, CSCopy)
        Bolt2.AssemblyLocation = eAssembleLocation.eConstruction
        Bolt2.BoltSet = BoltAssembly
        Bolt2.SetHoleTolerance(2, True)
        Bolt2.BindingLengthAddition = m_RidgeEaves.BottomCleatThickness
        ' Connect the Beams
        arr = ThisJoint.CreateObjectsArray
        arr.Add(EaveBrace)

        Bolt2.Connect(arr, eAssembleLocation.eConstruction)
        ResultObjects.Add(Bolt2)
        CSCopy.setFrom(EaveBrace.getSysCSEnd)
        CSCopy.RotateCSAroundX(Math.PI)

        ' The end-side point mirrors the start: +BottomEndDistance in the brace end frame, and its
        ' second bolt below moves +pitch.
        TranslationPoint.Create(m_RidgeEaves.BottomEndDistance, -m_RidgeEaves.TieOffset, 0)
        TranslationPoint.TransformBy(CSCopy.Matrix3d)

        CSCopy.Origin = TranslationPoint
        CSCopy.RotateCSAroundX(Math.PI)

        Dim Bolt3 As Bolt
        Bolt3 = ThisJoint.CreateBoltInfinitMid((m_EavesBraceBolts1Role), BoltGrade, BoltType, m_RidgeEaves.BottomHolesPitch, 0, 1, 1, m_RidgeEaves.BottomBoltsDiameter, CSCopy)
        Bolt3.AssemblyLocation = eAssembleLocation.eConstruction
        Bolt3.BoltSet = BoltAssembly
        Bolt3.SetHoleTolerance(2, True)
        ' Connect the Beams
        arr = ThisJoint.CreateObjectsArray
        arr.Add(EaveBrace)
        arr.Add(RidgeCleat)
        Bolt3.Connect(arr, eAssembleLocation.eConstruction)
        ResultObjects.Add(Bolt3)
        VectorDown.Create(m_RidgeEaves.BottomHolesPitch, 0, 0)
        CSCopy.TranslateCS(VectorDown)

        Dim Bolt4 As Bolt
        Bolt4 = ThisJoint.CreateBoltInfinitMid((m_EavesBraceBolts1Role), BoltGrade, BoltType, m_RidgeEaves.BottomHolesPitch, 0, 1, 1, m_RidgeEaves.BottomBoltsDiameter, CSCopy)
        Bolt4.AssemblyLocation = eAssembleLocation.eConstruction
        Bolt4.BoltSet = BoltAssembly
        Bolt4.SetHoleTolerance(2, True)
        Bolt4.BindingLengthAddition = m_RidgeEaves.BottomCleatThickness
        ' Connect the Beams
        arr = ThisJoint.CreateObjectsArray
        arr.Add(EaveBrace)

        Bolt4.Connect(arr, eAssembleLocation.eConstruction)

        ResultObjects.Add(Bolt4)
        CSCopy.setFrom(EaveBrace.getSysCSStart)
        CSCopy.RotateCSAroundX(Math.PI)

        TranslationPoint.Create(-(m_RidgeEaves.BottomEndDistance), -m_RidgeEaves.TieOffset, 0)
        TranslationPoint.TransformBy(CSCopy.Matrix3d)
        ' The purlin cleat hole uses the start bolt point but the shifted system frame, turned a
        ' quarter turn about Y and then 15 degrees about Z. The sign of the 15 degrees follows the
        ' side found above.
        CSCopy.setFrom(SystemCSCopy)
        CSCopy.Origin = TranslationPoint
        CSCopy.RotateCSAroundY(Math.PI / 2)
        If PointIsOnLeft = True Then
            CSCopy.RotateCSAroundZ(-(15 / 180) * Math.PI)
        Else
            CSCopy.RotateCSAroundZ((15 / 180) * Math.PI)
        End If
        Dim Role As Role
        Dim Hole As Hole
        Role = ThisJoint.CreateRole("Hole#9")
        Hole = CleatBeam.CreateHolePattern(Role, eHoleType.eSlotted, ePatternArranger.eCircular, m_RidgeEaves.BottomBoltsDiameter + 2, eBeamEnd.eEndStart, CSCopy)
        Hole.SetCircularArrangerInfo(m_RidgeEaves.BottomHolesPitch, 1)
        ' The slot spans a 30 degree arc (2 pi / 12) at radius BottomHolesPitch plus the
        ' 2-oversize hole. For example, a pitch of 60 with a bolt diameter of 12 gives 31.4 + 14 =
        ' 45.4.
        Hole.SetHoleSlotLength(m_RidgeEaves.BottomHolesPitch * Math.PI * 2 / 12 + m_RidgeEaves.BottomBoltsDiameter + 2)
        ResultObjects.Add(Hole)
        CSCopy.setFrom(EaveBrace.getSysCSEnd)
        CSCopy.RotateCSAroundX(Math.PI)
        TranslationPoint.Create((m_RidgeEaves.BottomEndDistance), -m_RidgeEaves.TieOffset, 0)
        TranslationPoint.TransformBy(CSCopy.Matrix3d)
        CSCopy.setFrom(Cs3)
        CSCopy.Origin = TranslationPoint
        CSCopy.RotateCSAroundY(Math.PI / 2)
        ' The ridge cleat hole is turned +15 degrees only on the left side without the flag, and
        ' -15 degrees otherwise. It reuses the "Hole#9" role made for the purlin cleat hole.
        If PointIsOnLeft = True And DeductToAngleLessIfRidgeAbove0 = False Then
            CSCopy.RotateCSAroundZ(15 / 180 * Math.PI)
        Else
            CSCopy.RotateCSAroundZ(-15 / 180 * Math.PI)
        End If

        Hole = RidgeCleat.CreateHolePattern(Role, eHoleType.eSlotted, ePatternArranger.eCircular, m_RidgeEaves.BottomBoltsDiameter + 2, eBeamEnd.eEndStart, CSCopy)
        Hole.SetCircularArrangerInfo(m_RidgeEaves.BottomHolesPitch, 1)
        Hole.SetHoleSlotLength(m_RidgeEaves.BottomHolesPitch * Math.PI * 2 / 12 + m_RidgeEaves.BottomBoltsDiameter + 2)
        ResultObjects.Add(Hole)
    End Sub
#End Region

End Class
