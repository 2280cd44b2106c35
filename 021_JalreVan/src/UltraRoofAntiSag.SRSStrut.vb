' Builds one purlin-to-purlin strut for the current pair of purlins, m_PurlinCount and
' m_PurlinCount + 1, in row m_RowCount, at SettingOut along the system X axis. An axis along
' system Y is cast through both purlins to find the two fixing points. Those points place a cleat
' on each purlin, the strut between them, end shortenings, a weld joining strut and cleats, bolt
' groups to each purlin, and holes in the strut. Every created object goes to ResultObjects, and
' the cleats, bolts and the row offset flag are stored in shared arrays. A later call for the next
' pair reuses the bolt group that this call stores for its right purlin.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary
Imports DSCGEOMCOMLib


Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.RoofAntiSagBase1
Imports ASBaseLibrary.SideAntiSagBase2
Imports ASBaseLibrary.Axis


Partial Public Class UltraRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

    ''' <summary>
    ''' Raises CancelRuleException if the Y axis misses either purlin's physical body. The three
    ''' flags are only read for ROOF_PURLINTIE struts, and they switch a bolt group down to one line
    ''' plus a single hole at the other gauge line.
    ''' </summary>
    Private Sub CreateUltraSRS(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal IsDbExist As Boolean = False, Optional ByVal IsPreDbExist As Boolean = False, Optional ByVal IsPostDbExist As Boolean = False)

        ' Working system for this strut: a copy of SystemCS with its origin moved SettingOut along
        ' its own X. For example, SettingOut 1500 puts the origin 1500 along X from the SystemCS
        ' origin.
        Dim CSSRSLeft As New CS3d
        CSSRSLeft.setFrom(SystemCS)

        Dim Vec As New Vector3d
        Dim Pnt As New Point3d

        Vec.setFrom(CSSRSLeft.XAxis)

        Vec.Normalize()
        Vec.Multiply(SettingOut)

        Pnt.setFrom(CSSRSLeft.Origin)
        Pnt.Add(Vec)

        CSSRSLeft.Origin = Pnt

        Dim PurlinBottomPlaneIntersectPntLeft As New Point3d

        Dim TopSRSLeft As AstSTEELAUTOMATIONLib.Bolt
        Dim TopSRSRight As AstSTEELAUTOMATIONLib.Bolt

        Dim SRSLeft As AstSTEELAUTOMATIONLib.StraightBeam
        Dim SRSRight As AstSTEELAUTOMATIONLib.StraightBeam
        Dim PntSPURight As New Point3d
        Dim PurlinLeft As AstSTEELAUTOMATIONLib.StraightBeam = Purlins.Item(m_PurlinCount)
        Dim PurlinRight As AstSTEELAUTOMATIONLib.StraightBeam = Purlins.Item(m_PurlinCount + 1)

        PurlinBottomPlaneIntersectPntLeft.Create(0.0, -999999.0, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2.0)

        PurlinBottomPlaneIntersectPntLeft.TransformBy(CSSRSLeft.Matrix3d)
        Dim Axis3 As Axis
        Axis3 = New Axis
        Axis3.Direction.setFrom(CSSRSLeft.YAxis)
        Axis3.Origin.setFrom(PurlinBottomPlaneIntersectPntLeft)

        Dim intersectionfound2 As Boolean
        intersectionfound2 = False
        Dim IntersectionPnt2 As New Point3d
        ' The hit on the left purlin replaces the search start and becomes the left fixing point.
        ' The same axis is reused below for the right purlin, so both points share X and Z and
        ' differ only along Y.
        intersectionfound2 = Axis3.IntersectWithBeam(PurlinLeft, IntersectionPnt2, AstSTEELAUTOMATIONLib.eBodyContext.BODYCONTEXT_PHYSICAL, True, False)

        If Not intersectionfound2 Then
            Throw New ASBaseLibrary.CancelRuleException("No intersection point was found.")
        Else
            PurlinBottomPlaneIntersectPntLeft.setFrom(IntersectionPnt2)
        End If

        intersectionfound2 = Axis3.IntersectWithBeam(PurlinRight, IntersectionPnt2, AstSTEELAUTOMATIONLib.eBodyContext.BODYCONTEXT_PHYSICAL, True, False)
        If Not intersectionfound2 Then
            Throw New ASBaseLibrary.CancelRuleException("No intersection point was found.")
        Else
            PntSPURight.setFrom(IntersectionPnt2)
        End If


        Dim PntSRSLeft1 As New Point3d
        Dim PntSRSLeft2 As New Point3d

        ' Rail thickness of the left purlin for this manufacturer. It sets the left cleat off the
        ' purlin along Y and adds to the start shortening and the start hole position of the
        ' strut.
        Dim RailThickness As Double = GetRailThickness(PurlinLeft, ManufacturerName)


        ' Left cleat end points: move from the left hit by RailThickness along Y and by
        ' -Cleat.Offset along X, then by +Lenght / 2 along Z. The second point is then set -Lenght
        ' along Z, because the Z vector is multiplied by -2. For example, Lenght 100 gives points
        ' at +50 and -50 around the hit.
        PntSRSLeft1.setFrom(PurlinBottomPlaneIntersectPntLeft)
        Vec.setFrom(CSSRSLeft.YAxis)
        Vec.Normalize()
        Vec.Multiply(RailThickness)
        PntSRSLeft1.Add(Vec)
        Vec.setFrom(CSSRSLeft.XAxis)
        Vec.Normalize()
        Vec.Multiply(StrutData.Cleat.Offset * -1)
        PntSRSLeft1.Add(Vec)

        Vec.setFrom(CSSRSLeft.ZAxis)
        Vec.Normalize()
        Vec.Multiply(StrutData.Cleat.Lenght / 2)
        PntSRSLeft1.Add(Vec)

        PntSRSLeft2.setFrom(PntSRSLeft1)
        Vec.Multiply(-2)
        PntSRSLeft2.Add(Vec)


        Dim CS3dForSRSBottomCleat As New CS3d
        Dim Pln1 As DSCGEOMCOMLib.Plane

        CS3dForSRSBottomCleat.setFrom(CSSRSLeft)

        ' Turns the cleat system a quarter turn about Y, then back a quarter turn about X, to
        ' orient the left cleat profile. The right cleat below gets only the Y turn.
        CS3dForSRSBottomCleat.RotateCSAroundY(System.Math.PI / 2)
        CS3dForSRSBottomCleat.RotateCSAroundX(-System.Math.PI / 2)

        ' Role name is the model role name followed by "#8" and the purlin and row counters, with
        ' 203 as the role number. The right cleat adds the row counter a second time.
        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName & "#8" & m_PurlinCount & m_RowCount, 203, False)
        EnableBeamAttributes(m_StrutEndCleatRole)

        Dim ULeftSRSBottomCleat As AstSTEELAUTOMATIONLib.StraightBeam
        ULeftSRSBottomCleat = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, PntSRSLeft1, PntSRSLeft2, CS3dForSRSBottomCleat)
        ULeftSRSBottomCleat.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.PROFBEAMREFAXIS_WEBLEFTUP)

        ULeftSRSBottomCleat.Material = SRSEndCleatEndCleatMaterial
        ULeftSRSBottomCleat.Coating = SRSEndCleatCoating
        ULeftSRSBottomCleat.Denotation = SRSEndCleatName
        ULeftSRSBottomCleat.Note = SRSEndCleatOthers

        If SRSEndCleatCommodity <> "" Then
            ULeftSRSBottomCleat.ItemNumber = SRSEndCleatCommodity
        End If

        ResultObjects.Add(ULeftSRSBottomCleat)


        ' The left cleat is stored by (purlin, row). Cleats on the first purlin are also kept per
        ' row in m_FirstRowCleats.
        m_SRSBottomCleats(m_PurlinCount, m_RowCount) = ULeftSRSBottomCleat

        If m_PurlinCount = 0 Then
            m_FirstRowCleats(m_RowCount) = ULeftSRSBottomCleat
        End If

        Dim TempSetOut As Double
        Dim EavesBraceSetOut As Boolean
        TempSetOut = 0
        EavesBraceSetOut = False

        ' Eaves check, for the first pair on an eaves beam only. The four eaves brace setting outs
        ' are summed cumulatively, and a match is any running total within 2 of SettingOut. For
        ' example, 500 then 1000 give totals 500 and 1500, so SettingOut 1501 matches on the
        ' second pass.
        If m_PurlinCount = 0 Then
            If IsEavesBeam Then
                TempSetOut = 0
                For i As Integer = 0 To 3
                    TempSetOut += m_EavesBraceSettingOuts(i)
                    If System.Math.Abs(SettingOut - TempSetOut) < 2 Then
                        EavesBraceSetOut = True
                        Exit For
                    End If
                Next

            End If
        End If

        If EavesBraceSetOut Then
            If IsEavesBeam Then
                ' Under-purlin eaves bracing moves this strut 100 along X: the left cleat, both
                ' hit points, the cleat points and the working origin all move. The match flag is
                ' cleared and the row is marked in m_IsSRSOffset. The flag stays set only for
                ' other eaves brace types, which the left bolt group reads below.
                If EavesBraceType = "UnderPurlin" Then
                    EavesBraceSetOut = False
                    Vec.setFrom(CSSRSLeft.XAxis)
                    Vec.Normalize()
                    Vec.Multiply(100.0)
                    Pnt.setFrom(ULeftSRSBottomCleat.StartPoint)
                    Pnt.Add(Vec)
                    ULeftSRSBottomCleat.StartPoint = Pnt

                    Pnt.setFrom(ULeftSRSBottomCleat.EndPoint)
                    Pnt.Add(Vec)
                    ULeftSRSBottomCleat.EndPoint = Pnt

                    PurlinBottomPlaneIntersectPntLeft.Add(Vec)
                    PntSPURight.Add(Vec)
                    PntSRSLeft1.Add(Vec)
                    PntSRSLeft2.Add(Vec)

                    Pnt.setFrom(CSSRSLeft.Origin)
                    Pnt.Add(Vec)
                    CSSRSLeft.Origin = Pnt

                    m_IsSRSOffset(m_RowCount) = True

                End If
            End If
        End If

        ' Plane through the right hit with normal Y. Projecting the cleat points onto it keeps
        ' their X and Z but moves them onto the right purlin, dropping the RailThickness offset
        ' used on the left.
        Pln1 = New DSCGEOMCOMLib.Plane
        Pln1.CreateFromPointAndNormal(PntSPURight, CSSRSLeft.YAxis)

        PntSRSLeft1.orthoProject(Pln1)
        PntSRSLeft2.orthoProject(Pln1)

        CS3dForSRSBottomCleat.setFrom(CSSRSLeft)
        CS3dForSRSBottomCleat.RotateCSAroundY(System.Math.PI / 2)

        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName & "#8" & m_PurlinCount & m_RowCount & m_RowCount, 203, False)
        EnableBeamAttributes(m_StrutEndCleatRole)

        SRSRight = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, PntSRSLeft1, PntSRSLeft2, CS3dForSRSBottomCleat)
        SRSRight.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.PROFBEAMREFAXIS_WEBLEFTUP)

        SRSRight.Material = SRSEndCleatEndCleatMaterial
        SRSRight.Coating = SRSEndCleatCoating
        SRSRight.Denotation = SRSEndCleatName
        SRSRight.Note = SRSEndCleatOthers

        If SRSEndCleatCommodity <> "" Then
            SRSRight.ItemNumber = SRSEndCleatCommodity
        End If

        ResultObjects.Add(SRSRight)

        ' The right cleat is stored by (purlin, row). On the last pair (NumberOfPurlins - 2) it is
        ' also kept per row in m_LastRowCleats.
        m_SRSTopCleats(m_PurlinCount, m_RowCount) = SRSRight

        If m_PurlinCount = NumberOfPurlins - 2 Then
            m_LastRowCleats(m_RowCount) = SRSRight
        End If

        Dim getSideCleatLeftWidth As Double

        ' The profile height of the left cleat. It is subtracted from Cleat.Offset to set the
        ' strut's X position beside the cleats.
        getSideCleatLeftWidth = ULeftSRSBottomCleat.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.PROFCOMMONDATA_HEIGTH)

        ' The strut runs from the left hit to the right hit, both moved -(Cleat.Offset - cleat
        ' height) along X. For example, Offset 50 and height 30 put the strut 20 along -X from the
        ' purlin hits.
        PntSRSLeft1.setFrom(PurlinBottomPlaneIntersectPntLeft)
        Vec.setFrom(CSSRSLeft.XAxis)
        Vec.Normalize()
        Vec.Multiply((StrutData.Cleat.Offset - getSideCleatLeftWidth) * -1)
        PntSRSLeft1.Add(Vec)

        PntSRSLeft2.setFrom(PntSPURight)
        PntSRSLeft2.Add(Vec)
        CS3dForSRSBottomCleat.setFrom(CSSRSLeft)

        CS3dForSRSBottomCleat.RotateCSAroundZ(System.Math.PI / 2)
        CS3dForSRSBottomCleat.RotateCSAroundX(System.Math.PI / 2)

        m_StrutRole = ConstructRole(SRSModelRoleName & "#1" & m_PurlinCount & m_RowCount, 203, False)
        EnableBeamAttributes(m_StrutRole)

        SRSLeft = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_StrutRole, PntSRSLeft1, PntSRSLeft2, CS3dForSRSBottomCleat)
        SRSLeft.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.PROFBEAMREFAXIS_WEBLEFTUP)

        SRSLeft.Material = SRSMaterial
        SRSLeft.Coating = SRSCoating
        SRSLeft.Denotation = SRSName
        SRSLeft.Note = SRSOthers

        If SRSCommodity <> "" Then
            SRSLeft.ItemNumber = SRSCommodity
        End If
        SRSLeft.IsMainPart = True
        SRSLeft.MainPartPrefix = SRSPrefix
        SRSLeft.Assembly = LotOrPhase

        ResultObjects.Add(SRSLeft)

        ' Start shortening plane: RailThickness + EndGap along +Y from the strut start. For
        ' example, rail 3 and gap 10 cut 13 off the start. The end plane below is EndGap back
        ' along -Y from the end point. Pln1 is rebuilt for each plane.
        Vec.setFrom(CSSRSLeft.YAxis)
        Vec.Normalize()
        Vec.Multiply(RailThickness + StrutData.EndGap)
        Pnt.setFrom(SRSLeft.StartPoint)
        Pnt.Add(Vec)

        Pln1.CreateFromPointAndNormal(Pnt, CSSRSLeft.YAxis)

        Dim BST1 As AstSTEELAUTOMATIONLib.BeamShortening
        BST1 = SRSLeft.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.BEAMEND_START, Pln1)

        ResultObjects.Add(BST1)

        Vec.setFrom(CSSRSLeft.YAxis)
        Vec.Normalize()
        Vec.Multiply(StrutData.EndGap * -1)
        Pnt.setFrom(SRSLeft.EndPoint)
        Pnt.Add(Vec)

        Pln1.CreateFromPointAndNormal(Pnt, CSSRSLeft.YAxis)

        Dim BST2 As AstSTEELAUTOMATIONLib.BeamShortening
        BST2 = SRSLeft.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.BEAMEND_END, Pln1)

        ResultObjects.Add(BST2)

        ' The end cut point, not a point on the cleats, is where the weld is placed.
        Dim PointOnSRSLeft As New Point3d
        PointOnSRSLeft.setFrom(Pnt)


        Dim WeldObjectsArray As AstSTEELAUTOMATIONLib.AstObjectsArr

        WeldObjectsArray = Me.ThisJoint.CreateObjectsArray

        ' A single weld joins the strut to both cleats. Seam 0 takes the upper weld settings and
        ' seam 2 the lower ones.
        WeldObjectsArray.Add(SRSLeft)
        WeldObjectsArray.Add(ULeftSRSBottomCleat)
        WeldObjectsArray.Add(SRSRight)

        Dim WeldToSRS As AstSTEELAUTOMATIONLib.Weld

        WeldToSRS = Me.ThisJoint.CreateWeld(m_WeldRole, UpperWeldType, UpperWeldSize, PointOnSRSLeft, CSSRSLeft)
        WeldToSRS.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLYLOCATION_1

        WeldToSRS.ChangeSeamType(AstSTEELAUTOMATIONLib.eWeldSeam.SEAM_0, UpperWeldType, UpperWeldShape, UpperWeldPreparation, UpperWeldSize, LowerWeldUpperDist)
        WeldToSRS.ChangeSeamType(AstSTEELAUTOMATIONLib.eWeldSeam.SEAM_2, LowerWeldType, LowerWeldShape, LowerWeldPreparation, LowerWeldSize, LowerWeldUpperDist)
        WeldToSRS.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

        WeldToSRS.Connect(WeldObjectsArray, AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLYLOCATION_1)

        ResultObjects.Add(WeldToSRS)

        Dim SRSBottomCleatBoltsArray As AstSTEELAUTOMATIONLib.AstObjectsArr
        SRSBottomCleatBoltsArray = Me.ThisJoint.CreateObjectsArray

        SRSBottomCleatBoltsArray.Add(ULeftSRSBottomCleat)

        Dim AdjacentSRSBolts As Integer

        AdjacentSRSBolts = CInt(StrutData.NumberOfBolts_Y)

        ' Left bolt system: origin at the left purlin hit, after any under-purlin shift, turned a
        ' quarter turn about X.
        CS3dForSRSBottomCleat.setFrom(CSSRSLeft)

        CS3dForSRSBottomCleat.Origin = PurlinBottomPlaneIntersectPntLeft

        CS3dForSRSBottomCleat.RotateCSAroundX(System.Math.PI / 2)


        ' Pnt and TSPntMem are the new and the stored bolt origins, expressed in SystemCS
        ' coordinates so their X values can be compared. Pnt is taken before any gauge-line shift
        ' below, so the comparison ignores that shift.
        Pnt.setFrom(CS3dForSRSBottomCleat.Origin)
        Pnt.TransformBy(SystemCS.Matrix3d.Inverse)
        Dim TSPntMem As New Point3d

        ' The stored group at (row, purlin) is usually the right-hand group that the previous pair
        ' left for this purlin.
        If Not m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing Then
            TSPntMem.setFrom(m_StrutFixingBolts(m_RowCount, m_PurlinCount).cs.Origin)
        End If

        TSPntMem.TransformBy(SystemCS.Matrix3d.Inverse)


        Dim CsEavesbrace As New CS3d

        Dim HolesRole As AstSTEELAUTOMATIONLib.Role

        ' A single role number, 1001, is used for every hole pattern made here.
        HolesRole = ConstructRole("Hole", 1001, False)

        ' ROOF_PURLINTIE with a neighbour on this purlin, unless IsPreDbExist: only one bolt line,
        ' moved half a gauge to -Y of the system. HookBolts flips this to +Y. The cleat gets one
        ' hole, of diameter BoltDiameter + 2, at the opposite gauge line (the shift times -2). For
        ' example, GaugeLine2 60 puts the bolts at -30 and the hole at +30.
        If m_PurlinCount > 0 Then
            If m_MainStrutType = "ROOF_PURLINTIE" Then
                If IsDbExist Then
                    If Not IsPreDbExist Then
                        AdjacentSRSBolts = 1
                        Vec.Create(0, PurlinData.GaugeLine2 / -2, 0)
                        If CladdingFixing = "HookBolts" Then
                            Vec.Multiply(-1)
                        End If
                        CS3dForSRSBottomCleat.TranslateCS(Vec)
                        CsEavesbrace.setFrom(CS3dForSRSBottomCleat)
                        Vec.Multiply(-2)
                        CsEavesbrace.TranslateCS(Vec)


                        Dim hole332 As AstSTEELAUTOMATIONLib.Hole
                        hole332 = ULeftSRSBottomCleat.CreateHolePattern(HolesRole, AstSTEELAUTOMATIONLib.eHoleType.HOLE_ROUNDED, AstSTEELAUTOMATIONLib.ePatternArranger.PATTERNARRANGER_RECTANGULAR, StrutData.BoltDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.BEAMEND_START, CsEavesbrace)
                        hole332.SetRectangularArrangerInfo(0, 0, 1, 1)
                        ResultObjects.Add(hole332)

                    End If
                End If
            End If
        Else
            ' On the first pair, an eaves match that was not cleared above (a brace that is not
            ' under-purlin) also gives a single line shifted half a gauge, but no extra hole.
            If IsEavesBeam Then
                If EavesBraceSetOut Then
                    AdjacentSRSBolts = 1
                    Vec.Create(0, PurlinData.GaugeLine2 / -2, 0)
                    If CladdingFixing = "HookBolts" Then
                        Vec.Multiply(-1)
                    End If
                    CS3dForSRSBottomCleat.TranslateCS(Vec)
                End If

            End If
        End If

        ' A new left bolt group is made, and also bolts the left purlin, when none is stored for
        ' (row, purlin) or when its X differs by more than 2. Otherwise the stored group is reused
        ' and only this cleat is added to it, so the purlin is not bolted twice.
        If m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing OrElse System.Math.Abs(Pnt.x - TSPntMem.x) > 2 Then

            TopSRSLeft = Me.ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X, AdjacentSRSBolts, StrutData.BoltDiameter, CS3dForSRSBottomCleat)
            TopSRSLeft.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLYLOCATION_NONE
            TopSRSLeft.BoltSet = BoltAssembly
            TopSRSLeft.SetHoleTolerance(2.0#, True)


            m_StrutFixingBolts(m_RowCount, m_PurlinCount) = TopSRSLeft
            SRSBottomCleatBoltsArray.Add(PurlinLeft)

        Else

            TopSRSLeft = m_StrutFixingBolts(m_RowCount, m_PurlinCount)
        End If

        TopSRSLeft.Connect(SRSBottomCleatBoltsArray, AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLYLOCATION_NONE)

        ResultObjects.Add(TopSRSLeft)

        ' Right bolt system: origin at the right purlin hit, turned about X, with the bolt count
        ' across the gauge reset to NumberOfBolts_Y.
        CS3dForSRSBottomCleat.setFrom(CSSRSLeft)
        CS3dForSRSBottomCleat.Origin = PntSPURight

        CS3dForSRSBottomCleat.RotateCSAroundX(System.Math.PI / 2)

        AdjacentSRSBolts = CInt(StrutData.NumberOfBolts_Y)

        ' The same single-line rule for the right end, skipped on the last pair, when
        ' IsPostDbExist is set, or when this row was moved for an eaves brace. A threaded rod next
        ' to the strut gets a hole in the right cleat at the other gauge line. Otherwise any end
        ' bolt group already stored for the next purlin in this row is connected to the right
        ' cleat.
        If m_MainStrutType = "ROOF_PURLINTIE" Then
            If IsDbExist Then
                If m_PurlinCount < NumberOfPurlins - 2 Then
                    If Not IsPostDbExist Then
                        If Not m_IsSRSOffset(m_RowCount) Then
                            AdjacentSRSBolts = 1
                            Vec.Create(0, PurlinData.GaugeLine2 / 2, 0)
                            If CladdingFixing = "HookBolts" Then
                                Vec.Multiply(-1)
                            End If
                            CS3dForSRSBottomCleat.TranslateCS(Vec)
                            If SagbarTypeAdjacentToSRS = "Threadedrod" Then
                                CsEavesbrace.setFrom(CS3dForSRSBottomCleat)

                                Vec.Multiply(-2)
                                CsEavesbrace.TranslateCS(Vec)

                                Dim Hole330 As AstSTEELAUTOMATIONLib.Hole
                                Hole330 = SRSRight.CreateHolePattern(HolesRole, AstSTEELAUTOMATIONLib.eHoleType.HOLE_ROUNDED, AstSTEELAUTOMATIONLib.ePatternArranger.PATTERNARRANGER_RECTANGULAR, StrutData.BoltDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.BEAMEND_END, CsEavesbrace)
                                Hole330.SetRectangularArrangerInfo(0, 0, 1, 1)
                                ResultObjects.Add(Hole330)
                            ElseIf Not m_TSEndBolts(m_PurlinCount + 1, m_RowCount) Is Nothing Then
                                Dim ArrAddObj As AstSTEELAUTOMATIONLib.AstObjectsArr
                                ArrAddObj = Me.ThisJoint.CreateObjectsArray
                                ArrAddObj.Add(SRSRight)


                                m_TSEndBolts(m_PurlinCount + 1, m_RowCount).Connect(ArrAddObj, AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLYLOCATION_NONE)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Ridge check, for a hot-rolled ridge on the last pair only, and only when the right end
        ' is not already single-line. Unlike the eaves check, TempSetOut is reset on each pass, so
        ' each upper setting out is compared alone, within 2.
        EavesBraceSetOut = False

        If IsRidgeHotRolled Then
            If m_PurlinCount = NumberOfPurlins - 2 Then
                If AdjacentSRSBolts <> 1 Then
                    For i As Integer = 0 To 3
                        TempSetOut = 0
                        TempSetOut += m_SettingOutUpper(i)
                        If System.Math.Abs(SettingOut - TempSetOut) < 2 Then
                            EavesBraceSetOut = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        If EavesBraceSetOut Then
            AdjacentSRSBolts = 1
            Vec.Create(0, PurlinData.GaugeLine2 / 2, 0)

            If CladdingFixing = "HookBolts" Then
                Vec.Multiply(-1)
            End If
            CS3dForSRSBottomCleat.TranslateCS(Vec)
            CsEavesbrace.setFrom(CS3dForSRSBottomCleat)

            Vec.Multiply(-2)
            CsEavesbrace.TranslateCS(Vec)

            Dim Hole331 As AstSTEELAUTOMATIONLib.Hole
            Hole331 = SRSRight.CreateHolePattern(HolesRole, AstSTEELAUTOMATIONLib.eHoleType.HOLE_ROUNDED, AstSTEELAUTOMATIONLib.ePatternArranger.PATTERNARRANGER_RECTANGULAR, StrutData.BoltDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.BEAMEND_END, CsEavesbrace)
            Hole331.SetRectangularArrangerInfo(0, 0, 1, 1)
            ResultObjects.Add(Hole331)

        End If

        ' A new bolt group is always made for the right end, binding the right cleat to the right
        ' purlin.
        TopSRSRight = Me.ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X, AdjacentSRSBolts, StrutData.BoltDiameter, CS3dForSRSBottomCleat)

        TopSRSRight.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLYLOCATION_NONE
        TopSRSRight.BoltSet = BoltAssembly
        TopSRSRight.SetHoleTolerance(2.0#, True)

        ' The last pair's right group gets an extra 2.5 of binding length.
        If m_PurlinCount = NumberOfPurlins - 2 Then


            TopSRSRight.BindingLengthAddition = 2.5
        End If

        SRSBottomCleatBoltsArray = Me.ThisJoint.CreateObjectsArray

        SRSBottomCleatBoltsArray.Add(SRSRight)

        SRSBottomCleatBoltsArray.Add(PurlinRight)

        ' Stored at (row, purlin + 1) so that the next pair's call finds it as its left group and
        ' reuses it if its X is within 2.
        m_StrutFixingBolts(m_RowCount, m_PurlinCount + 1) = TopSRSRight


        TopSRSRight.Connect(SRSBottomCleatBoltsArray, AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLYLOCATION_NONE)


        ResultObjects.Add(TopSRSRight)
        '--------------------L't FCD
        CS3dForSRSBottomCleat.setFrom(SRSLeft.getSysCSStart)
        ' Strut holes sit in from the strut start by EndGap + CSRotation + RailThickness (from the
        ' end by EndGap + CSRotation, its system looking back into the strut). They are moved
        ' along X by the same Offset minus height as the strut.
        Vec.Create(StrutData.EndGap + StrutData.CSRotation + RailThickness, 0, 0)

        ' Moves along the strut start system's own X, into the strut from its start.
        CS3dForSRSBottomCleat.TranslateCS(Vec)

        ' The same X shift as the strut itself, so the hole lines up with where the strut sits
        ' beside the cleats.
        Vec.setFrom(CSSRSLeft.XAxis)
        Vec.Normalize()
        Vec.Multiply(StrutData.Cleat.Offset - getSideCleatLeftWidth)
        Pnt.setFrom(CS3dForSRSBottomCleat.Origin)
        Pnt.Add(Vec)

        CS3dForSRSBottomCleat.Origin = Pnt

        ' Turned about X so the single hole pattern, of diameter BoltDiameter + 2, faces the right
        ' way. Each of the two strut holes is a 1 by 1 rectangular pattern.
        CS3dForSRSBottomCleat.RotateCSAroundX(System.Math.PI / 2)
        Dim Hole4 As AstSTEELAUTOMATIONLib.Hole

        Hole4 = SRSLeft.CreateHolePattern(HolesRole, AstSTEELAUTOMATIONLib.eHoleType.HOLE_ROUNDED, AstSTEELAUTOMATIONLib.ePatternArranger.PATTERNARRANGER_RECTANGULAR, StrutData.BoltDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.BEAMEND_START, CS3dForSRSBottomCleat)
        Hole4.SetRectangularArrangerInfo(0, 0, 1, 1)

        ResultObjects.Add(Hole4)

        ' The second strut hole starts from the strut's end system. It moves in by EndGap +
        ' CSRotation without RailThickness, because only the start shortening includes the rail.
        CS3dForSRSBottomCleat.setFrom(SRSLeft.getSysCSEnd)

        Vec.Create(StrutData.EndGap + StrutData.CSRotation, 0, 0)

        CS3dForSRSBottomCleat.TranslateCS(Vec)
        Vec.setFrom(CSSRSLeft.XAxis)
        Vec.Normalize()
        Vec.Multiply(StrutData.Cleat.Offset - getSideCleatLeftWidth)
        Pnt.setFrom(CS3dForSRSBottomCleat.Origin)
        Pnt.Add(Vec)

        CS3dForSRSBottomCleat.Origin = Pnt

        CS3dForSRSBottomCleat.RotateCSAroundX(System.Math.PI / 2)
        Dim Hole3 As AstSTEELAUTOMATIONLib.Hole
        Hole3 = SRSLeft.CreateHolePattern(HolesRole, AstSTEELAUTOMATIONLib.eHoleType.HOLE_ROUNDED, AstSTEELAUTOMATIONLib.ePatternArranger.PATTERNARRANGER_RECTANGULAR, StrutData.BoltDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.BEAMEND_START, CS3dForSRSBottomCleat)
        Hole3.SetRectangularArrangerInfo(0, 0, 1, 1)

        ResultObjects.Add(Hole3)

    End Sub

End Class
