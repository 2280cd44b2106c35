' Builds the eaves hanger assembly of a side-rail anti-sag run at one setting-out position. It
' places a cleat on the last side rail, a hanger strut up to the eaves beam, a dropped cleat and a
' stiffener on the eaves beam, an optional bottom cleat, and the bolts and weld that join them.
' The single method works in a copy of SystemCS moved along X by the setting-out distance. It
' finds the rail and the eaves beam by casting Y-direction axes, then derives the part points from
' those two hits plus the RailData, m_EavesHangerData and EavesBraceData dimensions. The sign
' staggerFact mirrors the X and Z offsets. Most created parts go to ResultObjects, but the bottom
' cleat goes to m_EavesBraceCleats, and a rail bolt already held in m_StrutFixingBolts is reused.
Imports System.Math
Imports System.IO
Imports ASBaseLibrary
Imports ASBaseLibrary.GeometryHelpers
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.DatabaseHelpers
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports AxASTCONTROLSLib
Imports System.Windows.Forms

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2

#Region "Member Variables"

#End Region 'Member Variables

#Region "internal Properties"

#End Region 'internal Properties

#Region "private Properties"

#End Region 'private Properties

#Region "internal Methods"
    ''' <summary>
    ''' method to create eaves hanger
    ''' </summary>
    ''' <param name="settingOut">setting out distance from  purlin or girt sytem at eave heigth</param>
    ''' <param name="MainStrutType">SR or SS</param>
    Private Sub CreageZenreNiaEavesHanger(ByVal settingOut As Double, ByVal MainStrutType As String)
        ' Sign that mirrors the X and Z offsets below; SR runs always use -1, while SS runs take
        ' the stored stagger factor, so a factor of +1 lays the cleat out the other way along Z
        ' and on the other side in X.
        Dim staggerFact As Integer = -1
        If MainStrutType = "SS" Then staggerFact = m_StrutStaggerFact
        'coordinate system thet will correspods to main horizontal strut system
        Dim SystemCS = New CS3d
        ' Working copy, so moving its origin leaves Me.SystemCS untouched; the rail bolt CS later
        ' takes its axes from the unmoved Me.SystemCS.
        SystemCS.setFrom(Me.SystemCS)
        'coordinate system thet will correspods to eaves hanger strut , dropped cleat and strut end cleat
        Dim StrutCs As CS3d
        ' StrutCs is reused as the orientation for each part created below, and later for the
        ' weld, stiffener and bolt CSs, so it is reset with setFrom before each use.
        Dim EavesHangerStrut As StraightBeam
        Dim StrutEndCleat As StraightBeam
        Dim DroppedCleat As StraightBeam

#Region "EavesHangerStrut and dropped cleat"
        '
        '=================================EavesHangerStrut and dropped cleat===================================
        '
        ' code for create first top EavesHangerStrut and first top dropped cleat

        ' typical vars
        Dim vect1 As New Vector3d
        Dim tmpPnt0 As New Point3d

        ' Caclulate dir
        vect1.setFrom(SystemCS.XAxis)
        ' Normalizing first makes the shift exactly settingOut, whatever the axis length.
        vect1.Normalize()
        'use setoutdistance
        vect1.Multiply(settingOut)

        ' Moves the working origin onto the setting-out line; the later points are built relative
        ' to this moved CS.
        tmpPnt0.setFrom(SystemCS.Origin)
        tmpPnt0.Add(vect1)
        SystemCS.Origin = tmpPnt0

        'point on rail
        Dim pointOnLastRail As New Point3d
        'point on wall strut
        Dim pointOnEavesStrut As New Point3d
        ' Local point at X 0, far out in Y and at Z = GaugeLine1 + GaugeLine2. Transformed to
        ' world, it seeds an axis along Y that is intersected with the last rail in SideRails.
        ' Because the axis runs along Y, the hit keeps that local X and Z.
        pointOnLastRail.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        pointOnLastRail.TransformBy(SystemCS.Matrix3d)
        Dim intrAxis As Axis = New Axis(SystemCS.YAxis, pointOnLastRail)
        Dim res As Boolean = False
        Dim ObjPntOut As New Point3d
        res = intrAxis.IntersectWithBeam(SideRails(NumberOfRails - 1), ObjPntOut, eBodyContext.WCS, True, False)
        ' A missed rail, or below a missed eaves beam, cancels the whole rule instead of building
        ' a partial hanger.
        If Not res Then
            Throw New CancelRuleException
        End If
        pointOnLastRail.setFrom(ObjPntOut)
        ' A second cast along Y from the rail hit finds the matching point on EavesBeam, and the
        ' strut end plane is later built through it.
        intrAxis = New Axis(SystemCS.YAxis, pointOnLastRail)
        res = intrAxis.IntersectWithBeam(EavesBeam, ObjPntOut, eBodyContext.WCS, True, False)
        If Not res Then
            Throw New CancelRuleException
        End If
        pointOnEavesStrut.setFrom(ObjPntOut)
        '

        Dim StrutStartPoint As New Point3d
        Dim StrutEndPoint As New Point3d
        StrutStartPoint.setFrom(pointOnLastRail)
        vect1.setFrom(SystemCS.ZAxis)
        vect1.Normalize()
        ' Drops the point to Z = GaugeLine1 + GaugeLine2/2, which becomes the cleat's centre.
        vect1.Multiply(RailData.GaugeLine2 / -2)
        StrutStartPoint.Add(vect1)

        'setoff out direction ( Z global ) cleat lenght/2
        vect1.setFrom(SystemCS.ZAxis)
        vect1.Normalize()
        ' Together with the full-length step below, this centres the cleat on that level. Example:
        ' with length 100 and staggerFact -1, the start sits at +50 and the end at -50; with +1
        ' the two ends swap.
        vect1.Multiply(m_EavesHangerData.Cleat.Lenght / -2 * staggerFact)
        StrutStartPoint.Add(vect1)

        'setoff setout direction ( X global )
        vect1.setFrom(SystemCS.XAxis)
        vect1.Normalize()
        ' Cleat X offset is (HolesPitch_X/2 + Cleat.Offset) times the sign for SS, and
        ' -Cleat.Offset for SR. The dropped cleat later lands on this same X offset.
        If MainStrutType = "SS" Then
            vect1.Multiply((m_EavesHangerData.HolesPitch_X / 2 + m_EavesHangerData.Cleat.Offset) * staggerFact)
        Else
            vect1.Multiply(m_EavesHangerData.Cleat.Offset * -1)
        End If

        StrutStartPoint.Add(vect1)

        StrutEndPoint.setFrom(StrutStartPoint)

        vect1.setFrom(SystemCS.ZAxis)
        vect1.Normalize()
        vect1.Multiply(m_EavesHangerData.Cleat.Lenght * staggerFact)
        StrutEndPoint.Add(vect1)

        'create cleat 1st
        StrutCs = New CS3d
        StrutCs.setFrom(SystemCS)
        StrutCs.RotateCSAroundY((PI / 180) * 90)
        StrutCs.RotateCSAroundX((PI / 180) * -90)
        ' Role names join a base name, a tag, the rail count and the row count, so each position
        ' gets its own role. The same field is reassigned for the dropped cleat with the row count
        ' appended twice, and afterwards holds that role.
        m_StrutEndCleatRole = ConstructRole(StrutEndCleatRoleName & "#11" & m_RailCount & m_RowCount, eClassType.AllOther, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        StrutEndCleat = ThisJoint.CreateStraightBeam(m_EavesHangerData.Cleat.ClassName, m_EavesHangerData.Cleat.SectionName, m_StrutEndCleatRole, StrutStartPoint, StrutEndPoint, StrutCs)
        StrutEndCleat.refAxis = eProfRefAxis.ZBOT
        StrutEndCleat.Material = StrutEndCleatMaterial
        StrutEndCleat.Coating = StrutEndCleatCoating
        StrutEndCleat.Denotation = StrutEndCleatName
        StrutEndCleat.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            StrutEndCleat.ItemNumber = StrutEndCleatCommodity
        End If
        ResultObjects.Add(StrutEndCleat)
        Dim StrutEndCleatBolt1 As Bolt
        ' When m_StrutFixingBolts already holds a bolt for this row on the last rail, that bolt is
        ' reused, so the cleat joins the existing group. Only a newly made bolt is added to
        ' ResultObjects.
        If m_StrutFixingBolts(m_RowCount, NumberOfRails - 1) Is Nothing Then
            ' Axes come from the unmoved Me.SystemCS turned a quarter about X. The origin is the
            ' cleat midpoint moved -Cleat.Offset * staggerFact along X.
            StrutCs.setFrom(Me.SystemCS)
            StrutCs.RotateCSAroundX((PI / 180) * 90)
            tmpPnt0 = RelativePoint(StrutStartPoint, StrutEndPoint, 0.5)
            vect1.setFrom(SystemCS.XAxis)
            vect1.Normalize()
            vect1.Multiply(m_EavesHangerData.Cleat.Offset * -1 * staggerFact)
            tmpPnt0.Add(vect1)
            StrutCs.Origin = tmpPnt0
            ' Infinite-mid bolt group with GaugeLine2 as a spacing, count arguments 1 and 2, the
            ' hanger bolt diameter and hole tolerance 2.
            StrutEndCleatBolt1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1, 2, m_EavesHangerData.BoltDiameter, StrutCs)
            StrutEndCleatBolt1.AssemblyLocation = eAssembleLocation.InWEB
            StrutEndCleatBolt1.BoltSet = BoltsAssembly
            StrutEndCleatBolt1.SetHoleTolerance(2, True)
            ResultObjects.Add(StrutEndCleatBolt1)
        Else
            StrutEndCleatBolt1 = m_StrutFixingBolts(m_RowCount, NumberOfRails - 1)
        End If

        Dim objs As AstObjectsArr = ThisJoint.CreateObjectsArray
        Dim rail As StraightBeam = SideRails(NumberOfRails - 1)
        objs.Add(StrutEndCleat)
        objs.Add(rail)
        ' Connecting after the If covers both the new and the reused bolt, joining the cleat to
        ' the rail.
        StrutEndCleatBolt1.Connect(objs, eAssembleLocation.InWEB)

        ' create eaves hanger strut
        Dim cleatDepth As Double
        ' The strut is set back along X by the cleat section depth times -staggerFact, so it sits
        ' beside the cleat rather than through it.
        cleatDepth = StrutEndCleat.getProfType.getGeometricalData(eProfCommonData.Depth)
        tmpPnt0 = RelativePoint(StrutStartPoint, StrutEndPoint, 0.5)

        vect1.setFrom(SystemCS.XAxis)
        vect1.Normalize()
        vect1.Multiply(cleatDepth * -1 * staggerFact)
        tmpPnt0.Add(vect1)

        'setoff out direction ( Z global ) + second cleat lenght + second cleat set out direction ( Z global ) + gauge 1 + >height
        vect1.setFrom(SystemCS.ZAxis)
        vect1.Normalize()
        ' The net Z step is Height - GaugeLine1 - GaugeLine2/2 - Offset. Added to the cleat centre
        ' at GaugeLine1 + GaugeLine2/2, it puts the strut at local Z = Height - Offset. Example:
        ' Height 200 and Offset 10 give Z 190 whatever the gauges.
        vect1.Multiply(RailData.GaugeLine2 / 2 - RailData.GaugeLine2 - RailData.GaugeLine1 + RailData.Height - m_EavesHangerData.Offset)

        tmpPnt0.Add(vect1)

        StrutStartPoint.setFrom(tmpPnt0)

        vect1.setFrom(SystemCS.YAxis)
        ' EndGap along Y moves the start off the rail. The same vector, negated at the end point,
        ' pulls the end back from the eaves beam, so the strut is shortened by EndGap at each end.
        vect1.Multiply(m_EavesHangerData.EndGap)

        StrutStartPoint.Add(vect1)

        Dim eaveHangerStrutBeamCSPlane = New [plane]
        ' Plane through the eaves-beam hit with normal Y; projecting the start onto it gives an
        ' end point with the start's X and Z at the eaves beam.
        eaveHangerStrutBeamCSPlane.CreateFromPointAndNormal(pointOnEavesStrut, SystemCS.YAxis)
        StrutEndPoint.setFrom(StrutStartPoint)
        StrutEndPoint.orthoProject(eaveHangerStrutBeamCSPlane)
        vect1.Multiply(-1)
        StrutEndPoint.Add(vect1)

        StrutCs.setFrom(SystemCS)
        StrutCs.RotateCSAroundY((PI / 180) * -90)
        ' The extra quarter turn applies when staggerFact is -1, which covers every SR run, and
        ' mirrors the strut section to the cleat's side.
        If staggerFact < 1 Then StrutCs.RotateCSAroundX((PI / 180) * 90)

        m_EavesHangerStrutRole = ConstructRole(EavesHangerStrutRoleName & "#7" & m_RailCount & m_RowCount, eClassType.AllOther, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesHangerStrutRole)

        EavesHangerStrut = ThisJoint.CreateStraightBeam(m_EavesHangerData.ClassName, m_EavesHangerData.SectionName, m_EavesHangerStrutRole, StrutStartPoint, StrutEndPoint, StrutCs)

        EavesHangerStrut.refAxis = eProfRefAxis.ZBOT
        EavesHangerStrut.Material = EavesHangerStrutMaterial
        EavesHangerStrut.Coating = EavesHangerStrutCoating
        EavesHangerStrut.Denotation = EavesHangerStrutName
        EavesHangerStrut.Note = EavesHangerStrutOthers
        If EavesHangerStrutCommodity <> "" Then
            EavesHangerStrut.ItemNumber = EavesHangerStrutCommodity
        End If
        EavesHangerStrut.Assembly = LotOrPhase
        ' Only the hanger strut is marked as a main part with LotOrPhase and its own prefix; the
        ' cleats and stiffener get no assembly settings here.
        EavesHangerStrut.IsMainPart = True
        EavesHangerStrut.MainPartPrefix = EavesHangerStrutPrefix
        ResultObjects.Add(EavesHangerStrut)

        'define cs of eave strut beam to create strut end and dropped cleat
        Dim EavesHangerStrutBeamCS As New CS3d
        EavesHangerStrutBeamCS.setFrom(SystemCS)

        ' Reads a point and direction of the eaves beam's ZBOT axis. Projecting that point onto
        ' the plane through the moved origin with normal X gives the eaves-beam point on the
        ' setting-out line, which becomes the eaves-side CS origin.
        EavesBeam.getRefAxisWCS(eProfRefAxis.ZBOT, tmpPnt0, vect1)
        eaveHangerStrutBeamCSPlane.CreateFromPointAndNormal(SystemCS.Origin, SystemCS.XAxis)
        ' orthoproject to OFFEAVESHANGERLOC
        tmpPnt0.orthoProject(eaveHangerStrutBeamCSPlane)

        'rotate coordinate system by -90° around X
        EavesHangerStrutBeamCS.RotateCSAroundX((PI / 180) * -90)

        ' translate cs in order to edge hanger strut y
        Dim TranslateValue As Double = 60

        'imposta la coordinata x della nuova cs al 
        vect1.setFrom(EavesHangerStrutBeamCS.XAxis)

        vect1.Normalize()
        ' The CS origin is placed 60 short of the cleat X offset, and the dropped cleat start then
        ' adds 60 back. Example for SR with Cleat.Offset 25: the origin is at -(25 - 60) = +35 and
        ' the cleat at 35 - 60 = -25, matching the rail cleat's -Offset. The stiffener and the
        ' eaves bolts stay on the origin.
        If MainStrutType = "SS" Then
            vect1.Multiply((m_EavesHangerData.HolesPitch_X / 2 + m_EavesHangerData.Cleat.Offset - TranslateValue) * staggerFact)
        Else
            vect1.Multiply((m_EavesHangerData.Cleat.Offset - TranslateValue) * -1)
        End If
        tmpPnt0.Add(vect1)
        EavesHangerStrutBeamCS.Origin = tmpPnt0


        StrutStartPoint.setFrom(EavesHangerStrutBeamCS.Origin)
        vect1.setFrom(EavesHangerStrutBeamCS.XAxis)
        vect1.Normalize()
        vect1.Multiply(TranslateValue * staggerFact)
        StrutStartPoint.Add(vect1)

        Dim heightdroppedCleat As Double
        Dim lengthdroppedCleat As Double
        ' set length of dropped cleate
        If m_EavesHangerData.DroppedCleatSectionName = "HIS RH1" Then
            heightdroppedCleat = 29
            lengthdroppedCleat = 61
        Else
            heightdroppedCleat = 40
            lengthdroppedCleat = 40
        End If

        vect1.setFrom(EavesHangerStrutBeamCS.YAxis)

        vect1.Normalize()
        vect1.Multiply(EavesBraceData.EavesBeamGaugeLine3 - heightdroppedCleat)
        StrutStartPoint.Add(vect1)

        StrutEndPoint.setFrom(StrutStartPoint)
        vect1.Normalize()
        vect1.Multiply(heightdroppedCleat + lengthdroppedCleat)
        StrutEndPoint.Add(vect1)

        ' set rotation dropped cleat system coordinate
        StrutCs.setFrom(EavesHangerStrutBeamCS)
        StrutCs.RotateCSAroundZ((PI / 180) * 90)
        ' roate 180
        StrutCs.RotateCSAroundX((PI / 180) * 180)

        ' For a positive staggerFact the ends are swapped while the CS stays fixed, which mirrors
        ' the cleat. The create call passes the end point before the start point.
        If staggerFact > 0 Then
            tmpPnt0.setFrom(StrutStartPoint)
            StrutStartPoint.setFrom(StrutEndPoint)
            StrutEndPoint.setFrom(tmpPnt0)
        End If
        m_StrutEndCleatRole = ConstructRole(StrutEndCleatRoleName & "#11" & m_RailCount & m_RowCount & m_RowCount, eClassType.AllOther, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        ' create dropped cleat
        DroppedCleat = ThisJoint.CreateStraightBeam(m_EavesHangerData.DroppedCleatClassName, m_EavesHangerData.DroppedCleatSectionName, m_StrutEndCleatRole, StrutEndPoint, StrutStartPoint, StrutCs)
        DroppedCleat.refAxis = eProfRefAxis.ZBOT
        ' The dropped cleat, and later the stiffener, reuse the strut end cleat's material,
        ' coating, name, note and commodity.
        DroppedCleat.Material = StrutEndCleatMaterial
        DroppedCleat.Coating = StrutEndCleatCoating
        DroppedCleat.Denotation = StrutEndCleatName
        DroppedCleat.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            DroppedCleat.ItemNumber = StrutEndCleatCommodity
        End If

        ResultObjects.Add(DroppedCleat)

        Dim tmpPnt2 As New Point3d
        ' The weld sits at the hanger strut's start, at the rail end.
        tmpPnt2.setFrom(EavesHangerStrut.StartPoint)

        'attach end cleat and dropped cleat to eaves strut
        objs = ThisJoint.CreateObjectsArray()
        objs.Add(StrutEndCleat)
        objs.Add(EavesHangerStrut)
        objs.Add(DroppedCleat)

        'place end weld
        StrutCs.setFrom(SystemCS)
        StrutCs.Origin = tmpPnt2
        ' One weld, with its upper seam at index 0 and lower seam at index 1, connects both cleats
        ' to the strut.
        Dim EndHangerCleatWeld1 As Weld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, tmpPnt2, StrutCs)
        EndHangerCleatWeld1.AssemblyLocation = eAssembleLocation.InFLANGE
        EndHangerCleatWeld1.ChangeSeamType(0, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
        EndHangerCleatWeld1.ChangeSeamType(1, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
        EndHangerCleatWeld1.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        EndHangerCleatWeld1.Connect(objs, eAssembleLocation.InFLANGE)
        ResultObjects.Add(EndHangerCleatWeld1)
#End Region '==================================================================================================
#Region "bolts and stiffener of eave beam"
        'code for create beam of bolts and stiffener

        ' set  point of stiiffener 
        StrutStartPoint.setFrom(EavesHangerStrutBeamCS.Origin)
        vect1.setFrom(EavesHangerStrutBeamCS.ZAxis)
        vect1.Normalize()
        vect1.Multiply(EavesBraceData.StiffenerBottomGap)
        StrutStartPoint.Add(vect1)

        vect1.setFrom(EavesHangerStrutBeamCS.YAxis)
        vect1.Normalize()
        vect1.Multiply(2.9)
        StrutStartPoint.Add(vect1)

        vect1.setFrom(EavesHangerStrutBeamCS.XAxis)
        vect1.Normalize()
        vect1.Multiply(EavesBraceData.StiffenerLength / -2)
        StrutStartPoint.Add(vect1)

        StrutEndPoint.setFrom(StrutStartPoint)
        vect1.Multiply(-2)
        StrutEndPoint.Add(vect1)

        StrutCs.setFrom(EavesHangerStrutBeamCS)
        ' A half turn about Z, with the ends passed end first, sets which way the stiffener
        ' section faces.
        StrutCs.RotateCSAroundZ((PI / 180) * 180)


        m_EavesStiffenerCleatRole = ConstructRole(EavesStiffenerCleatRoleName & "#8" & m_RailCount & m_RowCount, eClassType.AllOther, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesStiffenerCleatRole)


        Dim EavesSideRailStiffener As StraightBeam
        EavesSideRailStiffener = ThisJoint.CreateStraightBeam(EavesBraceData.StiffenerClassName, EavesBraceData.StiffenerSectionName, m_EavesStiffenerCleatRole, StrutEndPoint, StrutStartPoint, StrutCs)
        EavesSideRailStiffener.refAxis = eProfRefAxis.ZBOT
        EavesSideRailStiffener.Material = StrutEndCleatMaterial
        EavesSideRailStiffener.Coating = StrutEndCleatCoating
        EavesSideRailStiffener.Denotation = StrutEndCleatName
        EavesSideRailStiffener.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            EavesSideRailStiffener.ItemNumber = StrutEndCleatCommodity
        End If
        ResultObjects.Add(EavesSideRailStiffener)

        ' code to create bolts of eaves beam es create bolt
        ' first define cs
        tmpPnt0.setFrom(EavesHangerStrutBeamCS.Origin)
        vect1.setFrom(EavesHangerStrutBeamCS.YAxis)
        vect1.Normalize()
        vect1.Multiply(EavesBraceData.EavesBeamGaugeLine3)
        tmpPnt0.Add(vect1)

        StrutCs.setFrom(EavesHangerStrutBeamCS)
        StrutCs.Origin = tmpPnt0

        Dim flangeBolt As Bolt
        flangeBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, EavesBraceData.FlangeBoltsDiameter, StrutCs)
        flangeBolt.AssemblyLocation = eAssembleLocation.InWEB
        flangeBolt.BoltSet = BoltsAssembly
        flangeBolt.SetHoleTolerance(2, True)


        objs = ThisJoint.CreateObjectsArray()
        objs.Add(DroppedCleat)
        objs.Add(EavesBeam)
        objs.Add(EavesSideRailStiffener)
        flangeBolt.Connect(objs, eAssembleLocation.InWEB)
        ResultObjects.Add(flangeBolt)
#End Region
#Region "bottom cleat and bolts in web not always created "
        ' bottom cleat 
        objs = ThisJoint.CreateObjectsArray()

        ' The bottom cleat is built only when EavesBraceCleat is set. objs starts empty, so the
        ' stiffener bolts pass through the bottom cleat only in that case.
        If EavesBraceCleat = True Then
            ' evaluates start and endpoint of bottom cleat
            ' define startpoint
            Dim EavesStiffenerCleatLength As Double
            ' Its Y level is the stiffener's section depth plus the same 2.9 used for the
            ' stiffener, placing it just past the stiffener.
            EavesStiffenerCleatLength = EavesSideRailStiffener.getProfType.getGeometricalData(eProfCommonData.Depth)
            StrutStartPoint.setFrom(EavesHangerStrutBeamCS.Origin)
            vect1.setFrom(EavesHangerStrutBeamCS.YAxis)
            vect1.Normalize()
            vect1.Multiply(EavesStiffenerCleatLength + 2.9)
            StrutStartPoint.Add(vect1)

            vect1.setFrom(EavesHangerStrutBeamCS.ZAxis)
            vect1.Normalize()
            ' Centred in Z on GaugeLine1 + GaugeLine2/2, the level of the stiffener bolt CS below;
            ' the end lies BottomCleatLength back.
            vect1.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2 + EavesBraceData.BottomCleatLength / 2)
            StrutStartPoint.Add(vect1)

            vect1.setFrom(EavesHangerStrutBeamCS.XAxis)
            vect1.Normalize()
            ' The sideways offset SetoutDistance + BottomCleatThickness goes to -X by default and
            ' to +X when EavesBraceCleatChangeHand is set. The same switch also swaps the ends,
            ' which mirrors the section.
            vect1.Multiply(EavesBraceData.SetoutDistance + EavesBraceData.BottomCleatThickness)

            If EavesBraceCleatChangeHand = False Then
                vect1.Multiply(-1)
            End If
            StrutStartPoint.Add(vect1)
            ' end point of bottom eave cleat
            StrutEndPoint.setFrom(StrutStartPoint)
            vect1.setFrom(EavesHangerStrutBeamCS.ZAxis)
            vect1.Normalize()
            vect1.Multiply(EavesBraceData.BottomCleatLength * -1)
            StrutEndPoint.Add(vect1)

            ' set bottom cleat rotation
            StrutCs.setFrom(EavesHangerStrutBeamCS)
            StrutCs.RotateCSAroundY((PI / 180) * 90)
            StrutCs.RotateCSAroundX((PI / 180) * -90)
            If EavesBraceCleatChangeHand = True Then
                tmpPnt0.setFrom(StrutStartPoint)
                StrutStartPoint.setFrom(StrutEndPoint)
                StrutEndPoint.setFrom(tmpPnt0)
            End If

            m_EavesBraceCleatRole = ConstructRole(EavesBraceCleatRoleName & "#6" & m_RailCount & m_RowCount, eClassType.AllOther, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)
            m_EavesBraceCleatRole.Attribute(eAttributeCodes.Attr1Value) = 0
            Dim EavesSideRailBottomCleat As StraightBeam
            EavesSideRailBottomCleat = ThisJoint.CreateStraightBeam(EavesBraceData.BottomCleatClassName, EavesBraceData.BottomCleatSectionName, m_EavesBraceCleatRole, StrutStartPoint, StrutEndPoint, StrutCs)
            EavesSideRailBottomCleat.refAxis = eProfRefAxis.ZBOT
            EavesSideRailBottomCleat.Material = EavesBraceCleatMaterial
            EavesSideRailBottomCleat.Coating = EavesBraceCleatCoating
            ' SR runs get the fixed denotation "35" instead of EavesBraceCleatName.
            If MainStrutType = "SR" Then
                EavesSideRailBottomCleat.Denotation = "35"
            Else
                EavesSideRailBottomCleat.Denotation = EavesBraceCleatName
            End If
            EavesSideRailBottomCleat.Note = EavesBraceCleatOthers
            If EavesBraceCleatCommodity <> "" Then
                EavesSideRailBottomCleat.ItemNumber = EavesBraceCleatCommodity
            End If
            ' The bottom cleat is kept in m_EavesBraceCleats rather than added to ResultObjects
            ' here.
            m_EavesBraceCleats.Add(EavesSideRailBottomCleat)
            objs.Add(EavesSideRailBottomCleat)

        End If

        ' code to create bolts of stiffener
        StrutCs.setFrom(EavesHangerStrutBeamCS)
        ' The bolt CS is lifted GaugeLine1 + GaugeLine2/2 in Z, then turned a quarter about X. The
        ' group uses its own Bolt#99 role, CSK type, GaugeLine2 as a spacing and the web bolt
        ' diameter.
        vect1.Create(0, 0, EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)
        StrutCs.TranslateCS(vect1)
        StrutCs.RotateCSAroundX((PI / 180) * 90)
        Dim tmpRole As Role = ConstructRole("Bolt#99", eClassType.Bolt, False)
        RoofAntiSagBase1.EnableBoltAttributes(tmpRole)
        Dim StiffenerBoltStrutCS As Bolt = ThisJoint.CreateBoltInfinitMid(tmpRole, BoltsGrade, "CSK", 0, EavesBraceData.EavesBeamGaugeLine2, 1, 2, EavesBraceData.WebBoltsDiameter, StrutCs)
        StiffenerBoltStrutCS.AssemblyLocation = eAssembleLocation.InWEB
        StiffenerBoltStrutCS.BoltSet = BoltsAssembly
        StiffenerBoltStrutCS.SetHoleTolerance(2, True)

        ' objs already holds the bottom cleat when one was made; the stiffener and eaves beam are
        ' added after it.
        objs.Add(EavesSideRailStiffener)
        objs.Add(EavesBeam)
        StiffenerBoltStrutCS.Connect(objs, eAssembleLocation.InWEB)

        ' code to create holes of bolt 
        Dim holeDef As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
        ' Countersunk hole settings go on one shared definition, set before each ChangeHole call.
        ' The eaves beam gets a head diameter of twice the bolt diameter, depth 7 and alpha 90;
        ' the stiffener then gets head 2d + 2 and depth 8. Example with d 12: 24 and 7 on the
        ' beam, 26 and 8 on the stiffener.
        holeDef.HoleType = eHoleType.Round
        holeDef.HoleTolerance = 2
        holeDef.HoleHeadDiameter = EavesBraceData.WebBoltsDiameter * 2
        holeDef.HoleSunkDepth = 7
        holeDef.HoleAlpha_e = 90

        StiffenerBoltStrutCS.ChangeHole(EavesBeam, holeDef)
        holeDef.HoleHeadDiameter = EavesBraceData.WebBoltsDiameter * 2 + 2
        holeDef.HoleSunkDepth = 8
        StiffenerBoltStrutCS.ChangeHole(EavesSideRailStiffener, holeDef)

        ResultObjects.Add(StiffenerBoltStrutCS)

#End Region
    End Sub 'CreageZenreNiaEavesHanger

#End Region 'internal Methods

End Class  'ZenreNiaSideRailAntiSagNew
