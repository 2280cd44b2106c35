' Builds one cold-rolled strut between two adjacent purlins of a roof row. It also builds the two
' end cleats that carry the strut, the weld joining strut and cleats, and the bolt groups fixing
' each cleat to its purlin. The purlin pair and the row come from the shared counters
' m_PurlinCount and m_RowCount, and each created object is added to ResultObjects. Bolt groups are
' shared through m_StrutFixingBolts: the group made at the upper purlin of one call is stored
' under the next purlin index, so a later call for that index reuses it.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class TalvedexRoofAntiSag
    Inherits RoofAntiSagBase1

    ''' <summary>
    ''' SettingOut moves the strut line along the system X axis. CleatType "AD" gives a half-length
    ''' first cleat and "RD" a half-length second cleat, each with a single bolt row. Any other
    ''' value, including the default empty string, gives full cleats on both purlins.
    ''' </summary>
    Private Sub CreateTalvedexNonRestrainedStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, _
                                               Optional ByVal CleatType As String = "")
        ' Working copy of the joint system with its origin shifted by SettingOut along the
        ' normalized X axis, so SettingOut 500 moves it 500 along X. Me.SystemCS itself is not
        ' changed.
        Dim sysCS As New CS3d
        sysCS.setFrom(Me.SystemCS)

        Dim vectTmp As New Vector3d
        Dim ptTmp As New Point3d
        vectTmp.setFrom(sysCS.XAxis)
        vectTmp.Normalize()
        vectTmp.Multiply(SettingOut)
        ptTmp.setFrom(sysCS.Origin)
        ptTmp.Add(vectTmp)
        sysCS.Origin = ptTmp

        Dim ptInt As New Point3d
        Dim ptInt2 As New Point3d
        ' Local point far out along Y, at the height midway between the two gauge lines. With
        ' GaugeLine1 40 and GaugeLine2 60 it sits at Z 70, the level later used to centre the bolt
        ' rows.
        ptInt.Create(0, 999999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2)
        ptInt.TransformBy(sysCS.Matrix3d)

        ' Axis pointing back along -Y from that far point, so it can cross both purlins of the
        ' pair.
        Dim VertAxis As New Axis
        VertAxis.Direction.setFrom(sysCS.YAxis)
        VertAxis.Direction.Multiply(-1)
        VertAxis.Origin.setFrom(ptInt)
        Dim IntResult As Boolean = False
        Dim ptint3 As New Point3d
        ' A miss on either purlin aborts the whole rule through CancelRuleException, before any
        ' object is created.
        IntResult = VertAxis.IntersectWithBeam(Me.Purlins.Item(m_PurlinCount), ptint3, eBodyContext.AST_NET, True, False)
        If IntResult = False Then
            Throw New CancelRuleException
        End If
        ptInt.setFrom(ptint3)

        IntResult = VertAxis.IntersectWithBeam(Me.Purlins.Item(m_PurlinCount + 1), ptint3, eBodyContext.AST_NET, True, False)
        If IntResult = False Then
            Throw New CancelRuleException
        End If
        ptInt2.setFrom(ptint3)

        'Crea Puntale iniziale
        Dim csEndCleat As New CS3d
        Dim p1 As New Point3d
        Dim p2 As New Point3d
        Dim IsCleatAD As Boolean
        ' First cleat start point: set back by the cleat offset along -X and raised half the cleat
        ' length along Z from the first intersection.
        p1.setFrom(ptInt)
        vectTmp.setFrom(sysCS.XAxis)
        vectTmp.Normalize()
        vectTmp.Multiply(StrutData.Cleat.Offset * -1)
        p1.Add(vectTmp)
        vectTmp.setFrom(sysCS.ZAxis)
        vectTmp.Normalize()
        vectTmp.Multiply(StrutData.Cleat.Lenght / 2)
        p1.Add(vectTmp)
        p2.setFrom(p1)
        IsCleatAD = False
        ' For "AD" the cleat runs from +L/2 down to the intersection level, so it is half length.
        ' Otherwise vectTmp becomes -L and the cleat spans L centred on the intersection. With
        ' length 120, AD spans +60 to 0 and the full cleat spans +60 to -60.
        If CleatType = "AD" Then
            vectTmp.Multiply(-1)
            IsCleatAD = True
        Else
            vectTmp.Multiply(-2)
        End If
        p2.Add(vectTmp)
        csEndCleat.setFrom(sysCS)
        ' The first cleat frame gets a half turn about Z before the quarter turn about X. The
        ' second cleat frame gets only the X turn, so the two cleats face opposite ways.
        csEndCleat.RotateCSAroundZ(Math.PI)
        csEndCleat.RotateCSAroundX(Math.PI / 2)
        Dim EndCleat As StraightBeam
        If IsCleatAD = True Then
            ' Role names join a fixed tag with the purlin and row counters. The AD variant uses
            ' the ridge cleat class and section instead of the standard cleat ones.
            Me.m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#18" & m_PurlinCount & m_RowCount, eClassType.AST_CLASS_BEAM, False)
            EnableBeamAttributes(Me.m_StrutEndCleatRole)
            EndCleat = Me.ThisJoint.CreateStraightBeam( _
                                StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, _
                                 Me.m_StrutEndCleatRole, _
                                p1, p2, csEndCleat)
        Else
            Me.m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#28" & m_PurlinCount & m_RowCount, eClassType.AST_CLASS_BEAM, False)
            EnableBeamAttributes(Me.m_StrutEndCleatRole)
            EndCleat = Me.ThisJoint.CreateStraightBeam( _
                        StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, _
                         Me.m_StrutEndCleatRole, _
                        p1, p2, csEndCleat)
        End If

        EndCleat.refAxis = eProfRefAxis.AST_REFAXIS_XY_MIDDLE_MIDDLE
        EndCleat.Material = StrutEndCleatMaterial
        EndCleat.Coating = StrutEndCleatCoating
        EndCleat.Denotation = StrutEndCleatName
        EndCleat.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            EndCleat.ItemNumber = StrutEndCleatCommodity
        End If
        ResultObjects.Add(EndCleat)

        ' The direction is flipped to +Y and the origin moved to the first intersection, so the
        ' second cleat point is taken on the next purlin as seen from the first.
        VertAxis.Direction.Multiply(-1)
        VertAxis.Origin.setFrom(ptInt)

        IntResult = VertAxis.IntersectWithBeam(Me.Purlins.Item(m_PurlinCount + 1), p1, eBodyContext.AST_NET, True, False)
        If IntResult = False Then
            Throw New CancelRuleException
        End If
        vectTmp.setFrom(sysCS.XAxis)
        vectTmp.Normalize()
        vectTmp.Multiply(StrutData.Cleat.Offset * -1)
        p1.Add(vectTmp)
        vectTmp.setFrom(sysCS.ZAxis)
        vectTmp.Normalize()
        Dim leftRight As Boolean = False
        ' "RD" keeps p1 at the intersection and ends p2 half a length below it, mirroring the AD
        ' case. Otherwise the cleat is full length and centred, as for the first cleat.
        If CleatType = "RD" Then
            p2.setFrom(p1)
            vectTmp.Multiply(StrutData.Cleat.Lenght / -2)
            leftRight = True
        Else
            vectTmp.Multiply(StrutData.Cleat.Lenght / 2)
            p1.Add(vectTmp)
            p2.setFrom(p1)
            vectTmp.Multiply(-2)
        End If

        p2.Add(vectTmp)
        csEndCleat.setFrom(sysCS)
        csEndCleat.RotateCSAroundX(Math.PI / 2)
        Dim EndCleat2 As StraightBeam
        If leftRight = True Then
            Me.m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#38" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.AST_CLASS_BEAM, False)
            EnableBeamAttributes(Me.m_StrutEndCleatRole)

            ' The second cleat is built from p2 to p1, the reverse order of the first cleat.
            EndCleat2 = Me.ThisJoint.CreateStraightBeam( _
                                StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, _
                                   Me.m_StrutEndCleatRole, _
                                p2, p1, csEndCleat)
        Else
            Me.m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#48" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.AST_CLASS_BEAM, False)
            EnableBeamAttributes(Me.m_StrutEndCleatRole)

            EndCleat2 = Me.ThisJoint.CreateStraightBeam( _
                                StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, _
                                   Me.m_StrutEndCleatRole, _
                                p2, p1, csEndCleat)

        End If

        EndCleat2.refAxis = eProfRefAxis.AST_REFAXIS_XY_MIDDLE_MIDDLE
        EndCleat2.Material = StrutEndCleatMaterial
        EndCleat2.Coating = StrutEndCleatCoating
        EndCleat2.Denotation = StrutEndCleatName
        EndCleat2.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            EndCleat2.ItemNumber = StrutEndCleatCommodity
        End If
        ResultObjects.Add(EndCleat2)

        ' The depth (DY) of the second cleat profile sets how far the strut is pushed out along X.
        ' For the last purlin pair it is also the extra bolt binding length.
        Dim CleatHeight As Double = EndCleat2.getProfType().getGeometricalData(eProfCommonData.AST_PDATA_DY)
        p1.setFrom(ptInt)
        p2.setFrom(ptInt2)
        vectTmp.setFrom(sysCS.ZAxis)
        vectTmp.Normalize()
        ' Both strut ends are raised by the strut offset along Z and moved along X by the cleat
        ' depth minus the cleat offset. With depth 50 and offset 10, the strut axis lies 40 along
        ' +X from the intersections, while the cleats sit 10 along -X.
        vectTmp.Multiply(StrutData.Offset)
        p1.Add(vectTmp)
        p2.Add(vectTmp)

        vectTmp.setFrom(sysCS.XAxis)
        vectTmp.Normalize()
        vectTmp.Multiply(CleatHeight - StrutData.Cleat.Offset)
        p1.Add(vectTmp)
        p2.Add(vectTmp)

        csEndCleat.setFrom(sysCS)
        ' CSRotation is given in degrees and converted to radians here, so 90 gives a quarter turn
        ' of the profile about Y.
        csEndCleat.RotateCSAroundY(StrutData.CSRotation * Math.PI / 180)

        Me.m_StrutRole = ConstructionHelpers.ConstructRole(AngleStrutModelRoleName & "#1" & m_PurlinCount & m_RowCount, eClassType.AST_CLASS_BEAM, False)
        EnableBeamAttributes(Me.m_StrutRole)

        Dim Strut As StraightBeam = Me.ThisJoint.CreateStraightBeam( _
                            StrutData.ClassName, StrutData.SectionName, _
                             Me.m_StrutRole, _
                            p1, p2, csEndCleat)
        Strut.refAxis = eProfRefAxis.AST_REFAXIS_XY_MIDDLE_MIDDLE
        Strut.Material = AngleStrutMaterial
        Strut.Coating = AngleStrutCoating
        Strut.Denotation = AngleStrutName
        Strut.Note = AngleStrutOthers
        If AngleStrutCommodity <> "" Then
            Strut.ItemNumber = AngleStrutCommodity
        End If
        ' Only the strut is marked as a main part, so it alone carries the prefix and the
        ' LotOrPhase assembly.
        Strut.IsMainPart = True
        Strut.MainPartPrefix = AngleStrutPrefix
        Strut.Assembly = LotOrPhase
        ResultObjects.Add(Strut)

        Dim PlIn As New plane
        ' Start cut: a plane through the first intersection, normal to Y, moved by EndGap.
        PlIn.CreateFromPointAndNormal(ptInt, sysCS.YAxis)
        PlIn.Translate(StrutData.EndGap)
        Dim BeamCu As BeamShortening = Strut.addBeamShortening(eBeamEnd.AST_BEAM_END_START, PlIn)
        ResultObjects.Add(BeamCu)

        ' The end cut at the second purlin is pulled back by the gap plus the purlin thickness.
        ' With EndGap 10 and thickness 2 the plane moves 12 along -Y. PlIn keeps this end plane
        ' for the weld point below.
        PlIn.CreateFromPointAndNormal(ptInt2, sysCS.YAxis)
        PlIn.Translate((StrutData.EndGap + PurlinData.Thickness) * -1)
        BeamCu = Strut.addBeamShortening(eBeamEnd.AST_BEAM_END_END, PlIn)
        ResultObjects.Add(BeamCu)


        Dim InsertionBounsArr As AstObjectsArr
        Dim BoltPoint As New Point3d
        ' The weld point is the strut end projected onto the end cut plane.
        BoltPoint.setFrom(p2)
        BoltPoint.orthoProject(PlIn)
        InsertionBounsArr = Me.ThisJoint.CreateObjectsArray
        InsertionBounsArr.Add(Strut)
        InsertionBounsArr.Add(EndCleat2)
        Dim StrutWeldCN As Weld = Me.ThisJoint.CreateWeld(Me.m_WeldRole, _
                    Me.UpperWeldType, Me.UpperWeldSize, BoltPoint, sysCS)
        StrutWeldCN.AssemblyLocation = eAssembleLocation.AST_ASSLOC_OTHER
        StrutWeldCN.ChangeSeamType( _
                eWeldSeam.AST_WELD_SEAM_1, Me.UpperWeldType, Me.UpperWeldShape, Me.UpperWeldPreparation, Me.UpperWeldSize, Me.LowerWeldUpperDist)
        StrutWeldCN.ChangeSeamType( _
            eWeldSeam.AST_WELD_SEAM_2, Me.LowerWeldType, Me.LowerWeldShape, Me.LowerWeldPreparation, Me.LowerWeldSize, Me.LowerWeldUpperDist)
        StrutWeldCN.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        ' The first cleat is added after the weld is created but before Connect, so the weld joins
        ' the strut and both cleats.
        InsertionBounsArr.Add(EndCleat)
        StrutWeldCN.Connect(InsertionBounsArr, eAssembleLocation.AST_ASSLOC_OTHER)
        ResultObjects.Add(StrutWeldCN)

        InsertionBounsArr = Me.ThisJoint.CreateObjectsArray
        InsertionBounsArr.Add(EndCleat)
        Dim BoltsN As Integer = StrutData.NumberOfBolts_Y
        Dim bolts1 As Bolt
        ' Only a newly created group adds the purlin to the connection array. A group already
        ' stored for this row and purlin is reused and connected to this first cleat alone.
        If Me.m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing Then
            ptTmp.setFrom(ptInt)
            ' For AD the group shrinks to one row, moved +GaugeLine2/2 along Z. With the example
            ' gauges it lands at Z 100.
            If IsCleatAD = True Then
                BoltsN = 1
                vectTmp.setFrom(SystemCS.ZAxis)
                vectTmp.Normalize()
                vectTmp.Multiply(Me.PurlinData.GaugeLine2 / 2)
                ptTmp.Add(vectTmp)
            End If
            ' sysCS is reset from Me.SystemCS, which drops the SettingOut shift, but its origin is
            ' then set to the bolt point itself.
            sysCS.setFrom(Me.SystemCS)
            sysCS.Origin = ptTmp
            sysCS.RotateCSAroundX(Math.PI / -2)

            ' Bolt grid built in the rotated frame: NumberOfBolts_X holes at HolesPitch_X, and
            ' BoltsN rows at the GaugeLine2 pitch.
            bolts1 = Me.ThisJoint.CreateBoltInfinitMid( _
                        Me.m_StrutBoltsRole, Me.BoltGrade, Me.BoltType, _
                        StrutData.HolesPitch_X, Me.PurlinData.GaugeLine2, _
                        StrutData.NumberOfBolts_X, BoltsN, _
                        StrutData.BoltDiameter, sysCS)
            bolts1.AssemblyLocation = eAssembleLocation.AST_ASSLOC_PRIMARY
            bolts1.BoltSet = Me.BoltAssembly
            bolts1.SetHoleTolerance(2, True)
            Me.m_StrutFixingBolts(m_RowCount, m_PurlinCount) = bolts1
            InsertionBounsArr.Add(Purlins.Item(m_PurlinCount))
        Else
            bolts1 = Me.m_StrutFixingBolts(m_RowCount, m_PurlinCount)
        End If
        bolts1.Connect(InsertionBounsArr, eAssembleLocation.AST_ASSLOC_PRIMARY)
        ResultObjects.Add(bolts1)

        sysCS.setFrom(Me.SystemCS)
        sysCS.RotateCSAroundX(Math.PI / -2)

        ' The second group sits at the second intersection. For RD it shrinks to one row moved
        ' -GaugeLine2/2, which is Z 40 in the example, matching the lower half cleat.
        ptTmp.setFrom(ptInt2)
        BoltsN = StrutData.NumberOfBolts_Y
        If leftRight = True Then
            BoltsN = 1
            vectTmp.setFrom(SystemCS.ZAxis)
            vectTmp.Normalize()
            vectTmp.Multiply(Me.PurlinData.GaugeLine2 / -2)
            ptTmp.Add(vectTmp)
        End If
        sysCS.Origin = ptTmp
        ' For a Standard roof, when m_PurlinCount equals NumberOfPurlins - 2, the bolt frame gets
        ' a half turn about Y.
        If Me.RoofCondition = "Standard" AndAlso m_PurlinCount = NumberOfPurlins - 2 Then
            sysCS.RotateCSAroundY(Math.PI)
        End If

        Dim bolte As Bolt = Me.ThisJoint.CreateBoltInfinitMid( _
               Me.m_StrutBoltsRole, Me.BoltGrade, Me.BoltType, _
                StrutData.HolesPitch_X, Me.PurlinData.GaugeLine2, _
                StrutData.NumberOfBolts_X, BoltsN, _
                StrutData.BoltDiameter, sysCS)
        bolte.AssemblyLocation = eAssembleLocation.AST_ASSLOC_PRIMARY
        bolte.BoltSet = Me.BoltAssembly
        bolte.SetHoleTolerance(2, True)

        InsertionBounsArr = Me.ThisJoint.CreateObjectsArray
        InsertionBounsArr.Add(EndCleat2)
        InsertionBounsArr.Add(Purlins.Item(m_PurlinCount + 1))
        ' Stored under the next purlin index, so the call for the following pair reuses this group
        ' instead of creating a second one.
        Me.m_StrutFixingBolts(m_RowCount, m_PurlinCount + 1) = bolte
        bolte.Connect(InsertionBounsArr, eAssembleLocation.AST_ASSLOC_PRIMARY)
        ResultObjects.Add(bolte)

        'Modifica lunghezza fori ultimo bullone
        If Me.RoofCondition = "Standard" AndAlso m_PurlinCount = NumberOfPurlins - 2 Then
            ' That same last pair gets the cleat depth added to the bolt binding length.
            bolte.BindingLengthAddition = CleatHeight
        End If


    End Sub

End Class
