' Builds one anti-sag strut between the side rail at index m_RailCount and the next rail. It
' traces a line along local Y to find a point on each rail. It can add a countersunk packing plate
' at the first or last rail pair, then places a cleat on each rail and bolts each cleat to its
' rail. A horizontal member spans the cleats; its ends are trimmed by shortening planes and the
' cleats and member are welded together. Bolts are kept in m_StrutFixingBolts by row and rail, so
' the outer bolt stored by one call can fix the inner cleat of the next rail pair, and each beam,
' new bolt, shortening and weld made is added to ResultObjects.
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Imports ASBaseLibrary

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

#Region "StrutConstruct"

    ''' <summary>
    ''' settingOut is the distance along the system X axis at which the strut is placed, and
    ''' StrutData supplies the cleat, member and bolt sizes. SideRails must hold entries at both
    ''' m_RailCount and m_RailCount + 1.
    ''' </summary>
    Private Sub CreateTalvedexRCR(ByVal settingOut As Double, ByVal StrutData As ColdRolledStrut)
        ' The trace start point is placed this far along local Y before the trace axis is
        ' intersected with the rails.
        Dim DistanceFromSupports As Double = 999999
        ' Distance the trace points are moved along Y where a packing plate is inserted. The
        ' member position and end shortenings add the same amount again so they follow the plate.
        Dim FClipBoltApproxDelta As Double = 6
        ' These are only starting values: both flip flags are reset from the CheckRailFlange
        ' results further down.
        Dim FlipInnerRail As Boolean = False 'Se false posiziona le rotaie con la testa verso l'esterno, la terza gola verso il muro
        Dim FlipOuterRail As Boolean = True 'Se false posiziona le rotaie con la testa verso l'esterno, la terza gola verso il muro

        'Geometrical Settings
        Dim innerLocalRailCS As New CS3d
        ' Only the origin of this copy is changed below, so its axes stay parallel to SystemCS.
        ' That is why later steps can use SystemCS axes and innerLocalRailCS axes for the same
        ' directions.
        innerLocalRailCS.setFrom(SystemCS)

        Dim TalvedexBoltPositionOffset As New Vector3d
        Dim innerOrgCalc As New Point3d
        ' Builds a unit X vector scaled by settingOut and moves the origin by it; for example, a
        ' settingOut of 1500 shifts the origin 1500 along X.
        TalvedexBoltPositionOffset.setFrom(innerLocalRailCS.XAxis)
        TalvedexBoltPositionOffset.Normalize()
        TalvedexBoltPositionOffset.Multiply(settingOut)
        innerOrgCalc.setFrom(innerLocalRailCS.Origin)
        innerOrgCalc.Add(TalvedexBoltPositionOffset)
        innerLocalRailCS.Origin = innerOrgCalc

        Dim ArmaturaTraceLinePle As Point3d = New Point3d
        Dim ArmaturaTraceLine As New Point3d
        ' Local point (0, 999999, Z), where Z is Height minus GaugeLine1 minus half of GaugeLine2.
        ' For example, Height 200, GaugeLine1 40 and GaugeLine2 70 give 200 - 40 - 35 = 125.
        ArmaturaTraceLinePle.Create(0, DistanceFromSupports, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
        ' Converts the local point to model coordinates so the axis can be intersected with the
        ' actual rail beams.
        ArmaturaTraceLinePle.TransformBy(innerLocalRailCS.Matrix3d)
        Dim ArmaturaTraceAxis As Axis = New Axis(innerLocalRailCS.YAxis, ArmaturaTraceLinePle)

        ' Inner and outer rail of this pair; reading index m_RailCount + 1 means at least
        ' m_RailCount + 2 rails must exist.
        Dim innerRailBase As StraightBeam = SideRails(m_RailCount)
        Dim outerRailBase As StraightBeam = SideRails(m_RailCount + 1)

        Dim innerRailThickness As Double = GetRailThickness(innerRailBase, ManufacturerName)
        Dim outerRailThickness As Double = GetRailThickness(outerRailBase, ManufacturerName)

        Dim ArmaturaAxisIntersects As Boolean = False

        Dim ArmaturPosForRailPack As Point3d = New Point3d
        ' The hit on the inner rail replaces the trace point, so the second search along Y starts
        ' on the inner rail.
        ArmaturaAxisIntersects = ArmaturaTraceAxis.IntersectWithBeam(innerRailBase, ArmaturPosForRailPack, 0, True, False)
        ' If either rail is missed, the rule is cancelled before any part is created.
        If Not ArmaturaAxisIntersects Then
            Throw New CancelRuleException
        End If
        ArmaturaTraceLinePle.setFrom(ArmaturPosForRailPack)

        ArmaturaTraceAxis = New Axis(innerLocalRailCS.YAxis, ArmaturaTraceLinePle)
        ArmaturaAxisIntersects = ArmaturaTraceAxis.IntersectWithBeam(outerRailBase, ArmaturPosForRailPack, 0, True, False)
        If Not ArmaturaAxisIntersects Then
            Throw New CancelRuleException
        End If
        ' From here on, ArmaturaTraceLinePle is the point on the inner rail and ArmaturaTraceLine
        ' the point on the outer rail. A packing plate moves one of these points, and everything
        ' placed later inherits that shift.
        ArmaturaTraceLine.setFrom(ArmaturPosForRailPack)

        ' The flange checks use the trace Z minus 3 with a value of 3. An inner rail that fails
        ' its check is flipped, and an outer rail that passes its check is not flipped. The flags
        ' later decide the bolt directions, the member end points and the shortening distances.
        If Not CheckRailFlange(innerLocalRailCS, innerRailBase, ArmaturaTraceLine, (RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3), 3) Then
            FlipInnerRail = True
        End If
        If CheckRailFlange(innerLocalRailCS, outerRailBase, ArmaturaTraceLinePle, (RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3), 3) Then
            FlipOuterRail = False
        End If

        Dim generatedPlate As StraightBeam
        Dim generatedTopPlate As StraightBeam

        Dim PackingPlateOrigin As New Point3d
        Dim PackingPlateTargetPoint As New Point3d

        Dim PackingPlateCS As New CS3d

        Dim CreatePackingplateInTop As Boolean = False
        Dim CreatePackingplateInBottom As Boolean = False

        ' Countersunk bolt role used only where a packing plate is made; every other bolt uses
        ' m_BoltsRole.
        Dim CSKRailBoltsRole As Role = ConstructRole("Bolt#99", eClassType.BOLT, False)     'Costruisce il bullone di default del ruolo di interesse
        EnableBoltAttributes(CSKRailBoltsRole)

        ' A bottom plate is considered only for the first rail pair, a C section, and a flush-web
        ' setting of Both or Bottom.
        If m_RailCount = 0 Then
            If IsCSection Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    ' If the inner flange check passes, no bottom plate is made and Bottom is
                    ' removed from SideRailFlushWeb (Both becomes Top, Bottom becomes None). The
                    ' top-plate check below in the same call, and any later call, sees the reduced
                    ' value.
                    If CheckRailFlange(innerLocalRailCS, innerRailBase, ArmaturaTraceLine, (RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2)), 3) Then
                        If SideRailFlushWeb = "Both" Then
                            SideRailFlushWeb = "Top"
                        Else
                            If SideRailFlushWeb = "Bottom" Then
                                SideRailFlushWeb = "None"
                            End If
                        End If
                    Else
                        ' BOTTOM PLATE START
                        TalvedexBoltPositionOffset.setFrom(innerLocalRailCS.YAxis)
                        TalvedexBoltPositionOffset.Normalize()
                        TalvedexBoltPositionOffset.Multiply(FClipBoltApproxDelta)

                        ' Moves the inner trace point 6 along +Y and keeps it there. The cleat,
                        ' the inner bolt and the member origin below are all taken from this moved
                        ' point.
                        ArmaturaTraceLinePle.Add(TalvedexBoltPositionOffset)

                        PackingPlateOrigin.setFrom(ArmaturaTraceLinePle)
                        PackingPlateTargetPoint.setFrom(ArmaturaTraceLinePle)

                        TalvedexBoltPositionOffset.setFrom(SystemCS.ZAxis)
                        TalvedexBoltPositionOffset.Normalize()
                        ' Half the plate length: the plate runs from +(GaugeLine2 + 60)/2 to
                        ' -(GaugeLine2 + 60)/2 along Z around the trace point. For example,
                        ' GaugeLine2 70 gives a 130 long plate, which reaches 30 past half the
                        ' gauge spacing on each side.
                        TalvedexBoltPositionOffset.Multiply((RailData.GaugeLine2 + 60) / 2)

                        PackingPlateOrigin.Add(TalvedexBoltPositionOffset)
                        TalvedexBoltPositionOffset.Multiply(-1)
                        PackingPlateTargetPoint.Add(TalvedexBoltPositionOffset)
                        'Compute where the web is going to be located
                        TalvedexBoltPositionOffset.setFrom(innerLocalRailCS.YAxis)
                        TalvedexBoltPositionOffset.Normalize()
                        ' Steps back half the delta, so the plate axis ends up 3 along +Y from the
                        ' original inner point while the moved trace point sits at 6.
                        TalvedexBoltPositionOffset.Multiply(-FClipBoltApproxDelta / 2)
                        PackingPlateOrigin.Add(TalvedexBoltPositionOffset)
                        PackingPlateTargetPoint.Add(TalvedexBoltPositionOffset)

                        'Packing Plate Horizontal positioning
                        PackingPlateCS.setFrom(innerLocalRailCS)
                        ' Two quarter turns orient the plate section relative to the rail system;
                        ' the top plate uses the same pair of turns.
                        PackingPlateCS.RotateCSAroundY(Math.PI / 2.0)
                        PackingPlateCS.RotateCSAroundX(Math.PI / 2.0)

                        ' The role name joins the rail and row counts after the #10 tag. The top
                        ' plate adds the row count a second time, so the two plates get distinct
                        ' roles when the first pair is also the last.
                        m_PackingPlateRole = ConstructRole(PackingPlateRoleName & "#10" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.BEAM, False) 'Construct the main beam role
                        EnableBeamAttributes(m_PackingPlateRole)    'Make the role active and define boltMaterial, coating, denotation and note for color mapping

                        generatedPlate = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_PackingPlateRole, PackingPlateOrigin, PackingPlateTargetPoint, PackingPlateCS)

                        generatedPlate.Material = PackingPlateMaterial
                        generatedPlate.Coating = PackingPlateCoating
                        generatedPlate.Denotation = PackingPlateName
                        generatedPlate.Note = PackingPlateOthers
                        If PackingPlateCommodity <> "" Then
                            generatedPlate.ItemNumber = PackingPlateCommodity
                        End If
                        ResultObjects.Add(generatedPlate)
                        ' This flag makes the inner bolt countersunk and clamping the plate. It
                        ' also moves the member start a further 6 along -Y when the inner rail is
                        ' flipped.
                        CreatePackingplateInBottom = True
                        ' BOTTOM PLATE END
                    End If

                End If
            End If
        End If

        ' A top plate is considered only for the last rail pair (index NumberOfRails - 2), a C
        ' section, and a flush web of Both or Top. With exactly two rails, both plate checks run
        ' in the same call.
        If m_RailCount = NumberOfRails - 2 Then
            If IsCSection Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    ' No top plate is made for an eaves beam with EavesHangerStrut set, or for an
                    ' outer rail that passes its flange check. In that case Top is removed from
                    ' SideRailFlushWeb and the jump skips the rest of the plate block.
                    If (IsEavesBeam AndAlso EavesHangerStrut) OrElse CheckRailFlange(innerLocalRailCS, outerRailBase, ArmaturaTraceLinePle, (RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2)), 3) Then
                        If SideRailFlushWeb = "Both" Then
                            SideRailFlushWeb = "Bottom"
                        Else
                            If SideRailFlushWeb = "Top" Then
                                SideRailFlushWeb = "None"
                            End If
                        End If
                        GoTo Endifstart
                    End If

                    ' TOP PLATE START
                    TalvedexBoltPositionOffset.setFrom(innerLocalRailCS.YAxis)
                    TalvedexBoltPositionOffset.Normalize()
                    TalvedexBoltPositionOffset.Multiply(-FClipBoltApproxDelta)

                    ' Moves the outer trace point 6 along -Y, mirroring the bottom case. The outer
                    ' cleat plane, the outer bolt and the member target all use this moved point.
                    ArmaturaTraceLine.Add(TalvedexBoltPositionOffset)

                    PackingPlateOrigin.setFrom(ArmaturaTraceLine)
                    PackingPlateTargetPoint.setFrom(ArmaturaTraceLine)

                    TalvedexBoltPositionOffset.setFrom(SystemCS.ZAxis)
                    TalvedexBoltPositionOffset.Normalize()
                    TalvedexBoltPositionOffset.Multiply((RailData.GaugeLine2 + 60) / 2)

                    PackingPlateOrigin.Add(TalvedexBoltPositionOffset)
                    TalvedexBoltPositionOffset.Multiply(-1)
                    PackingPlateTargetPoint.Add(TalvedexBoltPositionOffset)
                    'Compute where the web is going to be located
                    Dim alternatePackingPlateTargetPoint As New Point3d
                    alternatePackingPlateTargetPoint.setFrom(PackingPlateOrigin)
                    TalvedexBoltPositionOffset.setFrom(innerLocalRailCS.YAxis)
                    TalvedexBoltPositionOffset.Normalize()
                    TalvedexBoltPositionOffset.Multiply(FClipBoltApproxDelta / 2)
                    PackingPlateOrigin.Add(TalvedexBoltPositionOffset)
                    ' Net offset of the plate axis is -6 then +3, which leaves it 3 along -Y from
                    ' the original outer point.
                    PackingPlateTargetPoint.Add(TalvedexBoltPositionOffset)

                    'Packing Plate Horizontal positioning
                    PackingPlateCS.setFrom(innerLocalRailCS)
                    PackingPlateCS.RotateCSAroundY(Math.PI / 2.0)
                    PackingPlateCS.RotateCSAroundX(Math.PI / 2.0)

                    m_PackingPlateRole = ConstructRole(PackingPlateRoleName & "#10" & CStr(m_RailCount) & CStr(m_RowCount) & CStr(m_RowCount), eClassType.BEAM, False) 'Construct the main beam role
                    EnableBeamAttributes(m_PackingPlateRole)    'Make the role active and define boltMaterial, coating, denotation and note for color mapping

                    generatedTopPlate = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_PackingPlateRole, PackingPlateOrigin, PackingPlateTargetPoint, PackingPlateCS)

                    generatedTopPlate.Material = PackingPlateMaterial
                    generatedTopPlate.Coating = PackingPlateCoating
                    generatedTopPlate.Denotation = PackingPlateName
                    generatedTopPlate.Note = PackingPlateOthers
                    If PackingPlateCommodity <> "" Then
                        generatedTopPlate.ItemNumber = PackingPlateCommodity
                    End If
                    ResultObjects.Add(generatedTopPlate)
                    ' This flag makes the outer bolt countersunk and lengthens the end shortening
                    ' offset by 6.
                    CreatePackingplateInTop = True
                    ' TOP PLATE END
                End If
            End If
        End If
' Both plate branches and the skip jump arrive here; the cleats, bolts, member and weld are built
' for every pair.
Endifstart:

        'Compute where the web is going to be located
        PackingPlateOrigin.setFrom(ArmaturaTraceLinePle)
        TalvedexBoltPositionOffset.setFrom(SystemCS.XAxis)
        TalvedexBoltPositionOffset.Normalize()
        ' The cleat is set back along -X from the inner trace point by Cleat.Offset.
        TalvedexBoltPositionOffset.Multiply(StrutData.Cleat.Offset * -1)
        PackingPlateOrigin.Add(TalvedexBoltPositionOffset)

        'Computa il punto d'testa del cleat
        TalvedexBoltPositionOffset.setFrom(SystemCS.ZAxis)
        TalvedexBoltPositionOffset.Normalize()
        TalvedexBoltPositionOffset.Multiply(StrutData.Cleat.Lenght / 2)
        PackingPlateOrigin.Add(TalvedexBoltPositionOffset)

        PackingPlateTargetPoint.setFrom(PackingPlateOrigin)
        ' Multiplying the +Lenght/2 step by -2 gives a -Lenght step, so the cleat is centred on
        ' the trace point in Z. For example, Lenght 100 puts the start at +50 and the end at -50.
        TalvedexBoltPositionOffset.Multiply(-2)
        PackingPlateTargetPoint.Add(TalvedexBoltPositionOffset)

        ' Creates the Strut End Cleat
        PackingPlateCS.setFrom(innerLocalRailCS)
        PackingPlateCS.RotateCSAroundZ(Math.PI / 2.0)

        'Costruisce il ruolo del Cleat
        m_StrutEndCleatRole = ConstructRole(StrutEndCleatRoleName & "#5" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.BEAM, False)
        EnableBeamAttributes(m_StrutEndCleatRole)

        'Costrusice il Cleat
        Dim generatedFA As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, PackingPlateOrigin, PackingPlateTargetPoint, PackingPlateCS)
        generatedFA.refAxis = eProfRefAxis.rA_LowerLeft
        generatedFA.Material = StrutEndCleatMaterial
        generatedFA.Coating = StrutEndCleatCoating
        generatedFA.Denotation = StrutEndCleatName
        generatedFA.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            generatedFA.ItemNumber = StrutEndCleatCommodity
        End If
        ResultObjects.Add(generatedFA)

        'Verifica se è definito il bullone corrispondente
        Dim cleatConnectionObjects As AstObjectsArr = ThisJoint.CreateObjectsArray

        Dim generatedScrew As Bolt
        ' A bolt already stored for this row and rail is reused, and only the new cleat is
        ' connected to it. An example is the outer bolt that a call for the previous rail pair
        ' stores at index m_RailCount + 1.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then  'Non esiste geometricamente il bullone per unire il cleat
            PackingPlateCS.setFrom(innerLocalRailCS)
            PackingPlateCS.RotateCSAroundX(Math.PI / 2.0)
            ' Bolt frame: the rail system turned about X and placed on the inner trace point,
            ' which already includes the shift of 6 when a bottom plate exists.
            PackingPlateCS.Origin = ArmaturaTraceLinePle

            ' For an unflipped inner rail, a half turn about Y reverses the bolt direction.
            If Not FlipInnerRail Then
                PackingPlateCS.RotateCSAroundY(Math.PI)
            End If
            If CreatePackingplateInBottom Then
                ' BOTTOM BOLTS START
                generatedScrew = ThisJoint.CreateBoltInfinitMid(CSKRailBoltsRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1.0, 2.0, StrutData.BoltDiameter, PackingPlateCS)

                generatedScrew.AssemblyLocation = 0
                generatedScrew.BoltSet = BoltsAssembly
                generatedScrew.SetHoleTolerance(2, True)

                'Add elements to subject to connection
                cleatConnectionObjects.Add(generatedPlate)
                cleatConnectionObjects.Add(innerRailBase)
                cleatConnectionObjects.Add(generatedFA)
                ' One bolt connects the plate, the inner rail and the cleat.
                generatedScrew.Connect(cleatConnectionObjects, 0)

                'Change Holes
                Dim TopPlateBoltHolesDef As BoltHoleDefinition
                TopPlateBoltHolesDef = ThisJoint.CreateBoltHoleParameter
                TopPlateBoltHolesDef.HoleType = eHoleType.BOLTHOLE_CSK
                TopPlateBoltHolesDef.HoleTolerance = 2
                TopPlateBoltHolesDef.HoleHeadDiameter = StrutData.BoltDiameter * 2
                ' The countersink head is twice the bolt diameter and the sink depth is (2d - d -
                ' 2)/2 = (d - 2)/2. For example, d 12 gives a head of 24 and a depth of 5.
                TopPlateBoltHolesDef.HoleSunkDepth = (StrutData.BoltDiameter * 2 - StrutData.BoltDiameter - 2) / 2
                TopPlateBoltHolesDef.HoleAlpha_e = 90

                generatedScrew.ChangeHole(innerRailBase, TopPlateBoltHolesDef)

                TopPlateBoltHolesDef.HoleType = 1
                ' The plate gets hole type 1 with tolerance 36 - d, so diameter plus tolerance is
                ' always 36; for example, d 12 gives 24.
                TopPlateBoltHolesDef.HoleTolerance = 36 - StrutData.BoltDiameter
                generatedScrew.ChangeHole(generatedPlate, TopPlateBoltHolesDef)

                ' BOTTOM BOLTS END
            Else
                generatedScrew = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1.0, 2.0, StrutData.BoltDiameter, PackingPlateCS)

                generatedScrew.AssemblyLocation = 0
                generatedScrew.BoltSet = BoltsAssembly
                generatedScrew.SetHoleTolerance(2, True)

                'Add elements to subject to connection
                cleatConnectionObjects.Add(innerRailBase)
                cleatConnectionObjects.Add(generatedFA)
                generatedScrew.Connect(cleatConnectionObjects, 0)
            End If

            ResultObjects.Add(generatedScrew)
            ' Stored so that a later call for the same row and rail reuses this bolt instead of
            ' making a second one.
            m_StrutFixingBolts(m_RowCount, m_RailCount) = generatedScrew
        Else    'Bullone esistente, lo riusa per connettere il cleat
            ' The reused bolt is not added to ResultObjects again.
            generatedScrew = m_StrutFixingBolts(m_RowCount, m_RailCount)

            cleatConnectionObjects.Add(generatedFA)
            generatedScrew.Connect(cleatConnectionObjects, 0)
        End If

        'Costruisce il ruolo per il packing plate del cleat
        m_StrutEndCleatRole = ConstructRole(StrutEndCleatRoleName & "#5" & CStr(m_RailCount) & CStr(m_RowCount) & CStr(m_RowCount), eClassType.BEAM, False)    'Costruisce il ruolo da usare per la nuova trave nello scope del simbolo
        EnableBeamAttributes(m_StrutEndCleatRole)   'Attiva il ruolo e assegna a boltType il tipo di bullone da utilizzare. inoltre calcola in automatico TPCoating e TPDenotation

        Dim supportPlane As New plane
        ' Plane through the outer trace point with normal Y. Projecting the first cleat's end
        ' points onto it copies the cleat onto the outer rail at the same X and Z.
        supportPlane.CreateFromPointAndNormal(ArmaturaTraceLine, innerLocalRailCS.YAxis)

        PackingPlateOrigin.orthoProject(supportPlane)
        PackingPlateTargetPoint.orthoProject(supportPlane)

        PackingPlateCS.setFrom(innerLocalRailCS)
        PackingPlateCS.RotateCSAroundZ(Math.PI)
        PackingPlateCS.RotateCSAroundX(-Math.PI / 2.0)
        ' A half turn about Z, a negative quarter turn about X, and swapped start and end points
        ' mirror the outer cleat against the inner one.
        Dim generatedFA1 As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, PackingPlateTargetPoint, PackingPlateOrigin, PackingPlateCS)
        generatedFA1.refAxis = eProfRefAxis.rA_LowerLeft
        generatedFA1.Material = StrutEndCleatMaterial
        generatedFA1.Coating = StrutEndCleatCoating
        generatedFA1.Denotation = StrutEndCleatName
        generatedFA1.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            generatedFA1.ItemNumber = StrutEndCleatCommodity
        End If
        ResultObjects.Add(generatedFA1)

        PackingPlateCS.setFrom(innerLocalRailCS)
        PackingPlateCS.RotateCSAroundX(Math.PI / 2.0)
        PackingPlateCS.Origin = ArmaturaTraceLine
        ' The outer bolt frame sits on the outer trace point; a flipped outer rail gets a half
        ' turn about X, which reverses the bolt direction.
        If FlipOuterRail Then
            ' fattore di correzione sperimentato
            PackingPlateCS.RotateCSAroundX(Math.PI)
        End If

        'Create the bolts
        If CreatePackingplateInTop Then
            generatedScrew = ThisJoint.CreateBoltInfinitMid(CSKRailBoltsRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1.0, 2.0, StrutData.BoltDiameter, PackingPlateCS)

            generatedScrew.AssemblyLocation = 0
            generatedScrew.BoltSet = BoltsAssembly
            generatedScrew.SetHoleTolerance(2, True)
            ResultObjects.Add(generatedScrew)
            ' Stored at m_RailCount + 1, so a call for the next rail pair in this row finds this
            ' bolt and connects its inner cleat through it.
            m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = generatedScrew

            ' TOP BOLTS START
            cleatConnectionObjects = ThisJoint.CreateObjectsArray
            cleatConnectionObjects.Add(generatedFA1)
            cleatConnectionObjects.Add(outerRailBase)
            cleatConnectionObjects.Add(generatedTopPlate)
            generatedScrew.Connect(cleatConnectionObjects, 0)

            Dim BoltHolesDef As BoltHoleDefinition

            BoltHolesDef = ThisJoint.CreateBoltHoleParameter
            BoltHolesDef.HoleType = eHoleType.BOLTHOLE_CSK
            BoltHolesDef.HoleTolerance = 2
            ' Same countersink rule as the bottom plate: head 2d, depth (d - 2)/2, and tolerance
            ' 36 - d on the plate.
            BoltHolesDef.HoleHeadDiameter = StrutData.BoltDiameter * 2
            BoltHolesDef.HoleSunkDepth = (StrutData.BoltDiameter * 2 - StrutData.BoltDiameter - 2) / 2
            BoltHolesDef.HoleAlpha_e = 90

            generatedScrew.ChangeHole(outerRailBase, BoltHolesDef)

            BoltHolesDef.HoleType = 1
            BoltHolesDef.HoleTolerance = 36 - StrutData.BoltDiameter
            generatedScrew.ChangeHole(generatedTopPlate, BoltHolesDef)
            ' TOP BOLTS END
        Else
            generatedScrew = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1.0, 2.0, StrutData.BoltDiameter, PackingPlateCS)
            generatedScrew.AssemblyLocation = 0
            generatedScrew.BoltSet = BoltsAssembly
            generatedScrew.SetHoleTolerance(2, True)
            ResultObjects.Add(generatedScrew)
            m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = generatedScrew

            cleatConnectionObjects = ThisJoint.CreateObjectsArray
            cleatConnectionObjects.Add(generatedFA1)
            cleatConnectionObjects.Add(outerRailBase)
            generatedScrew.Connect(cleatConnectionObjects, 0)
        End If

        ' Creates the Horizontal C Section
        Dim cleatLenght As Double = generatedFA.getProfType.getGeometricalData(eProfCommonData.COMMON_D)
        PackingPlateOrigin.setFrom(ArmaturaTraceLinePle)
        TalvedexBoltPositionOffset.setFrom(innerLocalRailCS.XAxis)
        TalvedexBoltPositionOffset.Normalize()
        ' After the sign flip, the step is (cleat COMMON_D value - Cleat.Offset) along +X. For
        ' example, 60 and 10 put the member origin 50 along +X from the inner trace point.
        TalvedexBoltPositionOffset.Multiply(StrutData.Cleat.Offset - cleatLenght)
        TalvedexBoltPositionOffset.Multiply(-1)
        PackingPlateOrigin.Add(TalvedexBoltPositionOffset)

        ' A flipped inner rail moves the member start back along -Y by the inner rail thickness,
        ' plus 6 when a bottom plate was added.
        If FlipInnerRail Then
            TalvedexBoltPositionOffset.setFrom(innerLocalRailCS.YAxis)
            TalvedexBoltPositionOffset.Normalize()
            If CreatePackingplateInBottom Then
                TalvedexBoltPositionOffset.Multiply(-innerRailThickness - FClipBoltApproxDelta)
            Else
                TalvedexBoltPositionOffset.Multiply(-innerRailThickness)
            End If
            PackingPlateOrigin.Add(TalvedexBoltPositionOffset)
            FlipInnerRail = True
        End If

        supportPlane.CreateFromPointAndNormal(ArmaturaTraceLine, innerLocalRailCS.YAxis)

        PackingPlateTargetPoint.setFrom(PackingPlateOrigin)
        ' The target is the start point projected onto the outer rail plane, so the member runs
        ' only along Y between the two rails.
        PackingPlateTargetPoint.orthoProject(supportPlane)

        ' A flipped outer rail pushes the target further along +Y by the outer rail thickness,
        ' plus 6 when a top plate was added.
        If FlipOuterRail Then
            TalvedexBoltPositionOffset.setFrom(innerLocalRailCS.YAxis)
            TalvedexBoltPositionOffset.Normalize()
            If CreatePackingplateInTop Then
                TalvedexBoltPositionOffset.Multiply(outerRailThickness + FClipBoltApproxDelta)
            Else
                TalvedexBoltPositionOffset.Multiply(outerRailThickness)
            End If
            PackingPlateTargetPoint.Add(TalvedexBoltPositionOffset)
        End If

        PackingPlateCS.setFrom(innerLocalRailCS)
        PackingPlateCS.RotateCSAroundZ(Math.PI / 2.0)

        'Costruisce il ruolo della armtura
        m_HCSRole = ConstructRole(HCSRoleName & "#8" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.BEAM, False)
        EnableBeamAttributes(m_HCSRole)

        'Costrusice l'armatura
        Dim generatedHCS As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_HCSRole, PackingPlateOrigin, PackingPlateTargetPoint, PackingPlateCS)
        ' The member takes the cleat's reference axis setting.
        generatedHCS.refAxis = StrutData.Cleat.RefAxis
        generatedHCS.Material = HCSMaterial
        generatedHCS.Coating = HCSCoating
        generatedHCS.Denotation = HCSName
        generatedHCS.Note = HCSOthers
        If HCSCommodity <> "" Then
            generatedHCS.ItemNumber = HCSCommodity
        End If
        generatedHCS.Assembly = LotOrPhase
        ' Only the member is marked as main part and given LotOrPhase and HCSPrefix.
        generatedHCS.IsMainPart = True
        generatedHCS.MainPartPrefix = HCSPrefix
        ResultObjects.Add(generatedHCS)

        'Adds Endshortenings to the horizontal member
        innerOrgCalc.setFrom(PackingPlateOrigin)
        TalvedexBoltPositionOffset.setFrom(innerLocalRailCS.YAxis)
        TalvedexBoltPositionOffset.Normalize()
        ' The start shortening plane has normal Y and passes through a point offset along +Y from
        ' the member start. The offset is EndGap plus inner thickness for a flipped inner rail,
        ' otherwise a fixed 20, and each case adds 6 with a bottom plate. For example, EndGap 5,
        ' thickness 2 and a plate give 13.
        If FlipInnerRail Then      'Rail flipped   'Bottom end is on the inner rail
            If CreatePackingplateInBottom Then
                TalvedexBoltPositionOffset.Multiply(StrutData.EndGap + innerRailThickness + FClipBoltApproxDelta)
            Else
                TalvedexBoltPositionOffset.Multiply(StrutData.EndGap + innerRailThickness)
            End If
        ElseIf CreatePackingplateInBottom Then    'Rail not flipped
            TalvedexBoltPositionOffset.Multiply(20 + FClipBoltApproxDelta)
        Else
            TalvedexBoltPositionOffset.Multiply(20)
        End If
        innerOrgCalc.Add(TalvedexBoltPositionOffset)
        supportPlane.CreateFromPointAndNormal(innerOrgCalc, innerLocalRailCS.YAxis)
        Dim generatedEndShortening As BeamShortening = generatedHCS.addBeamShortening(eBeamEnd.BEAM_START, supportPlane)
        ResultObjects.Add(generatedEndShortening)

        innerOrgCalc.setFrom(PackingPlateTargetPoint)
        ' With positive start offsets the vector still points along +Y, so normalizing gives unit
        ' +Y again. The negative end offsets then cut the member back toward its start.
        TalvedexBoltPositionOffset.Normalize()
        If FlipOuterRail Then      'Rail flipped   'Top end is on the outer rail
            If CreatePackingplateInTop Then
                TalvedexBoltPositionOffset.Multiply(-StrutData.EndGap - outerRailThickness - FClipBoltApproxDelta)
            Else
                TalvedexBoltPositionOffset.Multiply(-StrutData.EndGap - outerRailThickness)
            End If
        ElseIf CreatePackingplateInTop Then    'Rail not flipped
            TalvedexBoltPositionOffset.Multiply(-20 - FClipBoltApproxDelta)
        Else
            TalvedexBoltPositionOffset.Multiply(-20)
        End If
        innerOrgCalc.Add(TalvedexBoltPositionOffset)
        supportPlane.CreateFromPointAndNormal(innerOrgCalc, innerLocalRailCS.YAxis)
        generatedEndShortening = generatedHCS.addBeamShortening(eBeamEnd.BEAM_END, supportPlane)
        ResultObjects.Add(generatedEndShortening)

        Dim weldPosition As New Point3d
        ' The weld sits at the point used for the end shortening plane, on the outer-rail side.
        weldPosition.setFrom(innerOrgCalc)
        'Create the list of objects to join
        Dim jointObjects As AstObjectsArr = ThisJoint.CreateObjectsArray
        ' A single weld joins both cleats and the member.
        jointObjects.Add(generatedFA)
        jointObjects.Add(generatedHCS)
        jointObjects.Add(generatedFA1)

        'Create the weld between the cleats and the horizontal section
        PackingPlateCS.setFrom(innerLocalRailCS)
        PackingPlateCS.Origin = weldPosition
        ' The weld frame keeps the rail axes, with its origin moved to the weld point.
        Dim generatedWeld As Weld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, weldPosition, PackingPlateCS)
        generatedWeld.AssemblyLocation = 1
        generatedWeld.ChangeSeamType(eWeldSeam.FIRST_SEAM, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
        ' Both seams take LowerWeldDistanceFromUpper as their distance value; the weld info then
        ' sets length, continuity and text.
        generatedWeld.ChangeSeamType(eWeldSeam.SECOND_SEAM, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
        generatedWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

        'Connect the cleats to the horizontal section
        generatedWeld.Connect(jointObjects, 1)
        ResultObjects.Add(generatedWeld)


    End Sub

#End Region


End Class
