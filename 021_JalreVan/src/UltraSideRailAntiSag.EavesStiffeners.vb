' Builds one row of an eaves connection: a stiffener cleat, a packing plate, an optional brace
' cleat and a bolt group that ties them to the eaves beam. CreateEavesStifferners shifts SystemCS
' along X by SettingOut and casts an axis along Y to find where it meets EavesBeam. It then raises
' that hit point to the rail height and measures every part from it along the shifted frame's
' axes. theObjCol collects the parts as they are made, so the final bolt group connects whatever
' exists at that point. Role names append m_RowCount, so each row builds its own role name.
Option Strict Off
Option Explicit On
Imports System.Math
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.CreateASObjects

Partial Public Class UltraSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2

    ''' <summary>
    ''' SettingOut is this row's X offset inside SystemCS. The method throws CancelRuleException, so
    ''' no parts are created, when the axis misses EavesBeam.
    ''' </summary>
    Private Sub CreateEavesStifferners(ByVal SettingOut As Double)
        Dim theMatrix As New DSCGEOMCOMLib.CS3d
        theMatrix.setFrom(SystemCS)
        Dim theVector As New DSCGEOMCOMLib.Vector3d
        Dim theStiffenerPoint As New DSCGEOMCOMLib.Point3d
        theVector.Create(SettingOut, 0, 0)
        theMatrix.TranslateCS(theVector)
        Dim theStartPoint As New DSCGEOMCOMLib.Point3d
        ' The axis starts at Y = -999999 so that it begins outside the beam and runs along +Y. Its
        ' Z is the sum of the two rail gauge lines in the shifted frame.
        theStartPoint.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        theStartPoint.TransformBy(theMatrix.Matrix3d)
        Dim theStartAxis As New Axis
        theStartAxis.Direction.setFrom(theMatrix.YAxis)
        theStartAxis.Origin.setFrom(theStartPoint)
        Dim IsPointFound As Boolean = False
        Dim thePoint As New DSCGEOMCOMLib.Point3d
        IsPointFound = theStartAxis.IntersectWithBeam(EavesBeam, thePoint, AstSTEELAUTOMATIONLib.eBodyContext.kNormalBody, True, False)
        ' IntersectWithBeam reports success through its return value and writes the hit into
        ' thePoint, so the flag must be checked before thePoint is used.
        If Not IsPointFound Then Throw New CancelRuleException("No intersection point was found.")
        theStartPoint.setFrom(thePoint)
        theVector.setFrom(theMatrix.ZAxis)
        theVector.Normalize()
        ' Raising the point by Height - GaugeLine1 - GaugeLine2 puts it at Z = Height. For
        ' example, with Height 200, GaugeLine1 60 and GaugeLine2 40, the axis ran at Z 100 and the
        ' point is lifted by 100 to Z 200.
        theVector.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2)
        theStartPoint.Add(theVector)
        Dim theCS As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3d
        Dim dPoint1 As New DSCGEOMCOMLib.Point3d
        Dim dPoint2 As New DSCGEOMCOMLib.Point3d
        ' The stiffener is dropped by WebBendDistance, moved along Y by StiffenerBottomGap, then
        ' split ±StiffenerLength/2 along X. A length of 300 therefore gives ends at X -150 and
        ' +150 about the row's setting-out position.
        dPoint1.setFrom(theStartPoint)
        theVector.setFrom(theMatrix.ZAxis)
        theVector.Normalize()
        theVector.Multiply(-EavesBraceData.WebBendDistance)
        dPoint1.Add(theVector)
        theVector.setFrom(theMatrix.YAxis)
        theVector.Normalize()
        theVector.Multiply(EavesBraceData.StiffenerBottomGap)
        dPoint1.Add(theVector)
        dPoint2.setFrom(dPoint1)
        theVector.setFrom(theMatrix.XAxis)
        theVector.Normalize()
        theVector.Multiply(EavesBraceData.StiffenerLength / 2)
        dPoint1.Add(theVector)
        ' Reversing the same half-length vector gives the opposite end without building a new
        ' vector.
        theVector.Multiply(-1)
        dPoint2.Add(theVector)
        theCS.setFrom(theMatrix)
        theCS.Origin = theStartPoint
        ' The section frame for the stiffener sits at the raised start point, rotated -90° about
        ' X. The packing plate reuses it unchanged.
        theCS.RotateCSAroundX(-PI / 2)
        ' Each call assigns a fresh role to m_EavesStiffenerCleatRole, so the field holds only the
        ' latest row's role.
        m_EavesStiffenerCleatRole = ConstructRole(EavesStiffenerCleatModelRoleName & "#4" & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.kBeamStraightClass, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesStiffenerCleatRole)
        Dim theStiffenerBeam As AstSTEELAUTOMATIONLib.StraightBeam = ThisJoint.CreateStraightBeam(EavesBraceData.StiffenerClassName, EavesBraceData.StiffenerSectionName, m_EavesStiffenerCleatRole, dPoint1, dPoint2, theCS)
        theStiffenerBeam.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.PROFILE_REF_AXIS_ALIGN_TO_DATUM_LINE)
        theStiffenerBeam.Material = EavesStiffenerCleatMaterial
        theStiffenerBeam.Coating = EavesStiffenerCleatCoating
        theStiffenerBeam.Denotation = EavesStiffenerCleatName
        theStiffenerBeam.Note = EndCleatOthers
        If EavesStiffenerCleatCommodity <> "" Then
            theStiffenerBeam.ItemNumber = EavesStiffenerCleatCommodity
        End If
        ResultObjects.Add(theStiffenerBeam)
        ' At this point theObjCol holds only the stiffener and EavesBeam. This row's hanger bolt,
        ' when one exists, is connected to just these two because the packing plate is added
        ' afterwards.
        Dim theObjCol As AstSTEELAUTOMATIONLib.AstObjectsArr = ThisJoint.CreateObjectsArray()
        theObjCol.Add(theStiffenerBeam)
        theObjCol.Add(EavesBeam)
        If Not m_EavesHangerBolt(m_RowCount) Is Nothing Then m_EavesHangerBolt(m_RowCount).Connect(theObjCol, AstSTEELAUTOMATIONLib.eAssembleLocation.kOnSite)

        'PackingPlate
        dPoint1.setFrom(theStartPoint)
        theVector.setFrom(theMatrix.ZAxis)
        theVector.Normalize()
        theVector.Multiply(-EavesBraceData.WebBendDistance)
        dPoint1.Add(theVector)
        theVector.setFrom(theMatrix.YAxis)
        theVector.Normalize()
        theVector.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)
        dPoint1.Add(theVector)
        dPoint2.setFrom(dPoint1)
        theVector.setFrom(theMatrix.YAxis)
        theVector.Normalize()
        theVector.Multiply(EavesBraceData.EavesBeamGaugeLine2 / 2 + EavesBraceData.PackingPlateEndDist)
        dPoint1.Add(theVector)
        theVector.Multiply(-1)
        dPoint2.Add(theVector)
        Dim thePackingPlate As AstSTEELAUTOMATIONLib.StraightBeam = ThisJoint.CreateStraightBeam(EavesBraceData.PpClassName, EavesBraceData.PpSectionName, m_PackingPlateRole, dPoint1, dPoint2, theCS)
        thePackingPlate.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.PROFILE_REF_AXIS_ALIGN_TO_RIGHT_FLANGE_AXIS)
        thePackingPlate.Material = EavesStiffenerCleatMaterial
        thePackingPlate.Coating = EavesStiffenerCleatCoating
        thePackingPlate.Denotation = EavesStiffenerCleatName
        thePackingPlate.Note = EndCleatOthers
        If EavesStiffenerCleatCommodity <> "" Then
            thePackingPlate.ItemNumber = EavesStiffenerCleatCommodity
        End If
        ' The packing plate joins ResultObjects and theObjCol, so the countersunk bolt group below
        ' connects it.
        ResultObjects.Add(thePackingPlate)
        theObjCol.Add(thePackingPlate)

        ' The brace cleat sits at the same Y centre and is offset along X by -(SetoutDistance +
        ' BottomCleatThickness), with the sign flipped when EavesBraceCleatChangeHand is set.
        If EavesBraceCleat Then
            dPoint1.setFrom(theStartPoint)
            theVector.setFrom(theMatrix.YAxis)
            theVector.Normalize()
            theVector.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)
            dPoint1.Add(theVector)
            theVector.setFrom(theMatrix.XAxis)
            theVector.Normalize()
            theVector.Multiply(-EavesBraceData.SetoutDistance - EavesBraceData.BottomCleatThickness)
            If EavesBraceCleatChangeHand Then theVector.Multiply(-1)
            dPoint1.Add(theVector)
            Dim theProfType As AstSTEELAUTOMATIONLib.IProfType = theStiffenerBeam.getProfType
            ' PROFILE_COM_WIDTH of the stiffener profile is added to WebBendDistance, so the cleat
            ' sits below the stiffener.
            Dim Height As Double = theProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.PROFILE_COM_WIDTH)
            theVector.setFrom(theMatrix.ZAxis)
            theVector.Normalize()
            theVector.Multiply(-EavesBraceData.WebBendDistance - Height)
            dPoint1.Add(theVector)
            dPoint2.setFrom(dPoint1)
            theVector.setFrom(theMatrix.YAxis)
            theVector.Normalize()
            theVector.Multiply(EavesBraceData.BottomCleatLength / 2)
            dPoint1.Add(theVector)
            theVector.Multiply(-1)
            dPoint2.Add(theVector)
            ' The cleat frame is rebuilt from theMatrix without moving its origin to
            ' theStartPoint, then rotated 90° about Z and 180° about X.
            theCS.setFrom(theMatrix)
            theCS.RotateCSAroundZ(PI / 2)
            theCS.RotateCSAroundX(PI)
            m_EavesBraceCleatRole = ConstructRole(EavesBraceCleatModelRoleName & "#3" & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.kBeamStraightClass, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)
            Dim theBracket As AstSTEELAUTOMATIONLib.StraightBeam
            ' For the change-hand case the endpoints are passed in reverse order.
            If EavesBraceCleatChangeHand Then
                theBracket = ThisJoint.CreateStraightBeam(EavesBraceData.BottomCleatClassName, EavesBraceData.BottomCleatSectionName, m_EavesBraceCleatRole, dPoint2, dPoint1, theCS)
            Else
                theBracket = ThisJoint.CreateStraightBeam(EavesBraceData.BottomCleatClassName, EavesBraceData.BottomCleatSectionName, m_EavesBraceCleatRole, dPoint1, dPoint2, theCS)
            End If
            theBracket.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.PROFILE_REF_AXIS_ALIGN_TO_DATUM_LINE)
            theBracket.Material = EavesBraceCleatMaterial
            theBracket.Coating = EavesBraceCleatCoating
            theBracket.Denotation = EavesBraceCleatName
            theBracket.Note = EndCleatOthers
            If EavesBraceCleatCommodity <> "" Then
                theBracket.ItemNumber = EavesBraceCleatCommodity
            End If
            ' The cleat goes into theObjCol and m_EavesBraceCleats but not into ResultObjects.
            theObjCol.Add(theBracket)
            m_EavesBraceCleats.Add(theBracket)
        End If

        theCS.setFrom(theMatrix)
        theCS.Origin = theStartPoint

        ' The bolt frame starts at theStartPoint and is shifted along Y to the midpoint between
        ' the eaves beam gauge lines.
        theVector.Create(0, EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2, 0)
        theCS.TranslateCS(theVector)
        Dim strBoltsType As String = BoltsType
        ' CounterSunkBolts replaces BoltsType with "CSK" for this group only.
        If CounterSunkBolts Then strBoltsType = "CSK"
        ' The group is centred on that midpoint, with EavesBeamGaugeLine2 passed alongside the
        ' counts 1 and 2.
        Dim theCSKBolt As AstSTEELAUTOMATIONLib.Bolt = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, strBoltsType, 0, EavesBraceData.EavesBeamGaugeLine2, 1, 2, EavesBraceData.WebBoltsDiameter, theCS)
        theCSKBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.kOnSite
        theCSKBolt.BoltSet = BoltsAssembly
        theCSKBolt.SetHoleTolerance(2, True)
        ' The group connects every object in theObjCol: the stiffener, EavesBeam, the packing
        ' plate and, when built, the brace cleat.
        theCSKBolt.Connect(theObjCol, AstSTEELAUTOMATIONLib.eAssembleLocation.kOnSite)
        ResultObjects.Add(theCSKBolt)
        ' The hole change runs only after Connect, so the holes it alters on EavesBeam already
        ' exist.
        If CounterSunkBolts Then
            ChangeBoltHolesToCSK(theCSKBolt, EavesBeam, ThisJoint)
        End If
    End Sub

End Class
