' Builds one bay of anti-sag bracing between two consecutive side rails. It moves the system
' coordinate system by the setting-out distance, casts a line along its Y axis to find where the
' bay line meets each rail, and derives everything else from those two points. On the first and
' last bay of a C-section run, when SideRailFlushWeb calls for it and CheckRailFlange returns
' false, it adds a pair of clamp plates with bolt holes and a weld at that rail, moves the
' matching end point, and records this in a local flag. It then creates two parallel sag bars,
' trims their ends with planes whose position depends on those flags, and drills rail holes where
' no clamp was built. The shared fields m_RailCount, m_RowCount, m_StrutStaggerFact and
' SideRailFlushWeb steer the branches, SideRailFlushWeb is downgraded here, and every part, hole,
' weld and shortening created is appended to ResultObjects.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports Microsoft.VisualBasic
Imports System
Imports DSCGEOMCOMLib.CS3dClass
Imports System.Windows.Forms
Imports DSCGEOMCOMLib
Imports System.Math

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2


    ''' <summary>
    ''' Builds the bars for the bay between SideRails items m_RailCount and m_RailCount + 1.
    ''' settingOut shifts the working origin along the system X axis, strutData supplies sections,
    ''' pitches, offsets and gaps, and the two brace flags switch the bar section and the hole
    ''' counts.
    ''' </summary>
    Private Sub CreateSideRailSagBar(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut, Optional ByVal IsPreDiagonalBrace As Boolean = False, Optional ByVal IsPostDiagonalBrace As Boolean = False)
        'setting out is distance from structure grid to external face of rail
        Dim tempCS As CS3d = New CS3d
        ' tempCS keeps the axes of SystemCS and only gets a new origin, which is why later steps
        ' mix SystemCS and tempCS axes freely; for settingOut = 150 the origin moves 150 along X.
        tempCS.setFrom(SystemCS)

        Dim tempVector As Vector3d
        Dim tempPoint As Point3d

        tempVector = New Vector3dClass
        tempPoint = New Point3dClass

        tempVector.setFrom(tempCS.XAxis)
        tempVector.Normalize()
        tempVector.Multiply(settingOut)

        tempPoint.setFrom(tempCS.Origin)
        tempPoint.Add(tempVector)

        tempCS.Origin = tempPoint

        'copy ridge point
        Dim lowerPoint As Point3d = New Point3dClass
        Dim upperPoint As Point3d = New Point3dClass
        Dim line As ASBaseLibrary.Axis

        lowerPoint.Create(0, -9999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)

        lowerPoint.TransformBy(tempCS.Matrix3d)
        line = New ASBaseLibrary.Axis
        line.Direction.setFrom(tempCS.YAxis)
        line.Origin.setFrom(lowerPoint)

        Dim firstSideRail As StraightBeam
        Dim secondSideRail As StraightBeam
        Dim firstSideRailThickness As Double
        Dim secondSideRailThickness As Double
        firstSideRail = SideRails.Item(m_RailCount)
        secondSideRail = SideRails.Item(m_RailCount + 1)
        ' Both thicknesses come from GetRailThickness for ManufacturerName and feed the plate
        ' spacing, the weld seams and the start shortening.
        firstSideRailThickness = GetRailThickness(firstSideRail, ManufacturerName)
        secondSideRailThickness = GetRailThickness(secondSideRail, ManufacturerName)

        'intersect the line with the first side rail
        Dim bool As Boolean = False
        Dim pt As Point3d = New Point3dClass

        bool = line.IntersectWithBeam(CType(firstSideRail, IBeam), pt)
        ' A miss on either rail aborts the rule through CancelRuleException before any part is
        ' created.
        If bool = False Then Throw New CancelRuleException
        lowerPoint.setFrom(pt)

        'intersect the line with the second side Rail
        bool = line.IntersectWithBeam(CType(secondSideRail, IBeam), pt)
        If bool = False Then Throw New CancelRuleException
        upperPoint.setFrom(pt)

        Dim tempCS21 As CS3d = New CS3dClass
        Dim tempPoint2 As Point3d = New Point3dClass
        Dim tempPoint3 As Point3d = New Point3dClass
        Dim NormalStrutClipExists As Boolean = False
        Dim NormalStrutClipExistsonTopFlange As Boolean = False

        ' The clamp branch runs only on the first bay (m_RailCount = 0) of a C-section run whose
        ' SideRailFlushWeb is Both or Bottom; it sets NormalStrutClipExists, which later moves the
        ' start shortening plane and suppresses the holes in the first rail.
        If m_RailCount = 0 Then
            If IsCSection Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    ' When CheckRailFlange returns True for a depth of Height - (GaugeLine1 +
                    ' GaugeLine2 / 2), e.g. 200 - 70 = 130, no plates are built and
                    ' SideRailFlushWeb loses its bottom part: Both becomes Top, Bottom becomes
                    ' None. The change is kept in the shared field, so the last-bay test below
                    ' sees it.
                    If CheckRailFlange(tempCS, firstSideRail, upperPoint, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                        If SideRailFlushWeb = "Both" Then SideRailFlushWeb = "Top"

                        If SideRailFlushWeb = "Bottom" Then SideRailFlushWeb = "None"
                    Else

                        'translate to ex flange of first Side Rail
                        tempVector.setFrom(tempCS.YAxis)
                        tempVector.Normalize()
                        ' lowerPoint itself is moved by the full profile height, so the sag bars
                        ' and their start shortening built later measure from this point rather
                        ' than from the raw intersection.
                        tempVector.Multiply(firstSideRail.getProfType.getGeometricalData(eProfCommonData.ProfHeight_h))
                        lowerPoint.Add(tempVector)

                        tempPoint2.setFrom(lowerPoint)
                        tempPoint3.setFrom(lowerPoint)
                        'translate x/2
                        tempVector.setFrom(SystemCS.ZAxis)
                        tempVector.Normalize()
                        ' The two plate end points straddle the bay line by half the cleat length
                        ' along the system Z axis each way, then both take the same X stagger of
                        ' m_StrutStaggerFact * HolesPitch_X / 2, e.g. factor 1 and pitch 50 give
                        ' 25.
                        tempVector.Multiply(strutData.Cleat.Lenght / 2)
                        tempPoint2.Add(tempVector)

                        'translate x/2
                        tempVector.Multiply(-1)
                        tempPoint3.Add(tempVector)

                        tempVector.setFrom(SystemCS.XAxis)
                        tempVector.Normalize()
                        tempVector.Multiply(m_StrutStaggerFact * (strutData.HolesPitch_X / 2))
                        tempPoint2.Add(tempVector)
                        tempPoint3.Add(tempVector)

                        ' yazere keeps the plate start point before the Offset / 2 shift below and
                        ' becomes the weld origin.
                        Dim yazere As New Point3d
                        yazere.setFrom(tempPoint2)

                        'translate away from ridge to remove clamp problem
                        tempVector.setFrom(tempCS.YAxis)
                        tempVector.Normalize()
                        ' This plate sits at +Offset / 2 along Y from the moved point and the
                        ' second, after the step below, at -(Offset / 2 + rail thickness); with
                        ' Offset 10 and thickness 2 that is +5 and -7.
                        tempVector.Multiply(strutData.Offset / 2)
                        tempPoint2.Add(tempVector)
                        tempPoint3.Add(tempVector)

                        tempCS21.setFrom(tempCS)
                        ' Rotating a copy of tempCS a quarter turn about Y and then about X
                        ' orients the plate sections; the same tempCS21 is reused for both plates.
                        tempCS21.RotateCSAroundY(Pi / 2)
                        tempCS21.RotateCSAroundX(Pi / 2)

                        ' The role name joins ClampPlateRoleName, "#2", m_RailCount and m_RowCount
                        ' as text, e.g. rail 0 and row 3 give "#203" after the name; both plates
                        ' in this branch get the same name.
                        m_ClampPlateRole = ConstructionHelpers.ConstructRole(ClampPlateRoleName & "#2" & m_RailCount & m_RowCount, eClassType.Beam, False)
                        RoofAntiSagBase1.EnableBeamAttributes(m_ClampPlateRole)


                        Dim BotClampPlate As StraightBeam = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_ClampPlateRole, _
                                CType(tempPoint2, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempPoint3, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS21, AstSTEELAUTOMATIONLib.ICS3d))

                        With BotClampPlate

                            .Material = ClampPlateMaterial
                            .Coating = ClampPlateCoating
                            .Denotation = ClampPlateName
                            .Note = ClampPlateOthers
                            If ClampPlateCommodity <> "" Then .ItemNumber = ClampPlateCommodity
                        End With

                        ResultObjects.Add(BotClampPlate)

                        'translate exfl firstSideRailto web of first Side Rail
                        tempVector.setFrom(tempCS.YAxis)
                        tempVector.Normalize()
                        tempVector.Multiply(strutData.Offset + firstSideRailThickness)
                        ' Multiplying by -1 after scaling reverses the Y direction, moving both
                        ' plate points back by Offset plus the rail thickness so the second plate
                        ' lies on the far side of the rail material from the first.
                        tempVector.Multiply(-1)

                        tempPoint2.Add(tempVector)
                        tempPoint3.Add(tempVector)
                        'Clam plate on lower  Web of Side Rail 
                        m_ClampPlateRole = ConstructionHelpers.ConstructRole(ClampPlateRoleName & "#2" & m_RailCount & m_RowCount, eClassType.Beam, False)

                        RoofAntiSagBase1.EnableBeamAttributes(m_ClampPlateRole)

                        Dim LowerClampPlate As StraightBeam = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_ClampPlateRole, _
                                CType(tempPoint2, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempPoint3, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS21, AstSTEELAUTOMATIONLib.ICS3d))

                        With LowerClampPlate

                            .Material = ClampPlateMaterial
                            .Coating = ClampPlateCoating
                            .Denotation = ClampPlateName
                            .Note = ClampPlateOthers
                            If ClampPlateCommodity <> "" Then .ItemNumber = ClampPlateCommodity

                        End With

                        ResultObjects.Add(LowerClampPlate)


                        ' tempCS21 is reset to tempCS, dropping the plate rotations, because the
                        ' hole frame needs its own orientation: origin at the moved point plus the
                        ' X stagger, turned a quarter turn about X.
                        tempCS21.setFrom(tempCS)

                        'translate to web of first side rail to place the bolt holes
                        Dim ClampHoleRole As Role = ThisJoint.CreateRole("Hole#11")
                        tempPoint.setFrom(lowerPoint)
                        tempVector.setFrom(SystemCS.XAxis)
                        tempVector.Normalize()
                        tempVector.Multiply(m_StrutStaggerFact * (strutData.HolesPitch_X / 2))
                        tempPoint.Add(tempVector)
                        tempCS21.Origin = tempPoint

                        tempCS21.RotateCSAroundX(Pi / 2)

                        Dim holePatRail1 As Hole
                        ' Holes are bolt diameter plus 2, e.g. 14 for a 12 bolt, and both plates
                        ' share one frame and role so their patterns line up; the arranger gets a
                        ' zero X pitch and one column with HolesIn_Y holes GaugeLine2 apart.
                        holePatRail1 = CType(BotClampPlate, StraightBeam).CreateHolePattern(ClampHoleRole, eHoleType.RegularHole, ePatternArranger.RectangularArranger, strutData.BoltDiameter + 2, eBeamEnd.AtStart, tempCS21)
                        holePatRail1.SetRectangularArrangerInfo(0, RailData.GaugeLine2, 1, strutData.HolesIn_Y)
                        ResultObjects.Add(holePatRail1)


                        Dim holePatRail2 As Hole
                        holePatRail2 = CType(LowerClampPlate, StraightBeam).CreateHolePattern(ClampHoleRole, eHoleType.RegularHole, ePatternArranger.RectangularArranger, strutData.BoltDiameter + 2, eBeamEnd.AtStart, tempCS21)
                        holePatRail2.SetRectangularArrangerInfo(0, RailData.GaugeLine2, 1, strutData.HolesIn_Y)

                        ResultObjects.Add(holePatRail2)


                        'construct weld
                        Dim PartsToWeld As AstObjectsArr = ThisJoint.CreateObjectsArray
                        PartsToWeld.Add(BotClampPlate)
                        PartsToWeld.Add(firstSideRail)
                        PartsToWeld.Add(LowerClampPlate)

                        tempCS21.setFrom(tempCS)
                        tempCS21.RotateCSAroundX(-Pi / 2)
                        tempCS21.Origin = yazere

                        Dim weld1 As Weld
                        weld1 = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, strutData.Offset, CType(yazere, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS21, AstSTEELAUTOMATIONLib.ICS3d))

                        weld1.AssemblyLocation = eAssembleLocation.LocationPlane2

                        'upper weld
                        weld1.ChangeSeamType(eWeldSeam.UpperWeldSeam, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, strutData.Offset, firstSideRailThickness)
                        weld1.ChangeSeamType(eWeldSeam.LowerWeldSeam, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, strutData.Offset, firstSideRailThickness)
                        weld1.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
                        weld1.Connect(PartsToWeld, eAssembleLocation.LocationPlane2)
                        ResultObjects.Add(weld1)
                        ' This flag makes the start shortening use Offset alone and skips the
                        ' first-rail hole pattern further down.
                        NormalStrutClipExists = True
                    End If
                End If
            End If
        End If

        ' The mirror branch runs on the last bay (m_RailCount = NumberOfRails - 2) for Both or
        ' Top; with only two rails both branches run in the same call, so a Both already turned
        ' into Top above can become None here.
        If m_RailCount = NumberOfRails - 2 Then
            If IsCSection Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    ' An eaves beam with EavesHangerStrut counts as a hit without calling
                    ' CheckRailFlange, since OrElse stops at the first true part; a hit turns Both
                    ' into Bottom and Top into None.
                    If (IsEavesBeam AndAlso EavesHangerStrut) OrElse CheckRailFlange(tempCS, secondSideRail, lowerPoint, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then

                        If SideRailFlushWeb = "Both" Then SideRailFlushWeb = "Bottom"
                        If SideRailFlushWeb = "Top" Then SideRailFlushWeb = "None"
                    Else
                        'translate to ex flange of second Side Rail
                        tempVector.setFrom(tempCS.YAxis)
                        tempVector.Normalize()
                        ' upperPoint moves back along Y by the second rail height less its
                        ' thickness, e.g. 200 - 2 = 198, and the sag bars later end at this moved
                        ' point.
                        tempVector.Multiply(secondSideRail.getProfType.getGeometricalData(eProfCommonData.ProfHeight_h) - secondSideRailThickness)
                        tempVector.Multiply(-1)
                        upperPoint.Add(tempVector)

                        tempPoint2.setFrom(upperPoint)
                        tempPoint3.setFrom(upperPoint)


                        'translate x/2
                        tempVector.setFrom(SystemCS.ZAxis)
                        tempVector.Normalize()
                        tempVector.Multiply(strutData.Cleat.Lenght / 2)
                        tempPoint2.Add(tempVector)
                        tempVector.Multiply(-1)
                        'translate x/2
                        tempPoint3.Add(tempVector)

                        tempVector.setFrom(SystemCS.XAxis)
                        tempVector.Normalize()
                        tempVector.Multiply(m_StrutStaggerFact * (strutData.HolesPitch_X / 2))
                        tempPoint2.Add(tempVector)
                        tempPoint3.Add(tempVector)

                        Dim Origin As New Point3d
                        Origin.setFrom(tempPoint2)

                        'translate away from ridge to remove clamp problem
                        tempVector.setFrom(tempCS.YAxis)
                        tempVector.Normalize()
                        ' The order is reversed against the first-bay branch: the first plate sits
                        ' at -Offset / 2 and the second, after adding Offset plus thickness, at
                        ' +(Offset / 2 + thickness), e.g. -5 and +7 for Offset 10 and thickness 2.
                        tempVector.Multiply(strutData.Offset / -2)
                        tempPoint2.Add(tempVector)
                        tempPoint3.Add(tempVector)

                        tempCS21.setFrom(tempCS)

                        tempCS21.RotateCSAroundY(Pi / 2)
                        tempCS21.RotateCSAroundX(Pi / 2)


                        'creates 2nd clampPlate at the Lower web
                        m_ClampPlateRole = ConstructionHelpers.ConstructRole(ClampPlateRoleName & "#2" & m_RailCount & m_RowCount, eClassType.Beam, False)
                        RoofAntiSagBase1.EnableBeamAttributes(m_ClampPlateRole)

                        Dim yazHanzade As StraightBeam = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_ClampPlateRole, CType(tempPoint2, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempPoint3, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS21, AstSTEELAUTOMATIONLib.ICS3d))
                        With yazHanzade
                            .Material = ClampPlateMaterial
                            .Coating = ClampPlateCoating
                            .Denotation = ClampPlateName
                            .Note = ClampPlateOthers
                            If ClampPlateCommodity <> "" Then .ItemNumber = ClampPlateCommodity
                        End With
                        ResultObjects.Add(yazHanzade)

                        'translate to ex flange of first Side Rail
                        tempVector.setFrom(tempCS.YAxis)
                        tempVector.Normalize()
                        tempVector.Multiply(strutData.Offset + secondSideRailThickness)
                        tempPoint2.Add(tempVector)
                        tempPoint3.Add(tempVector)


                        m_ClampPlateRole = ConstructionHelpers.ConstructRole(ClampPlateRoleName & "#2" & m_RailCount & m_RowCount, eClassType.Beam, False)
                        RoofAntiSagBase1.EnableBeamAttributes(m_ClampPlateRole)

                        Dim TopClampPlate As StraightBeam = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_ClampPlateRole, _
                            CType(tempPoint2, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempPoint3, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS21, AstSTEELAUTOMATIONLib.ICS3d))

                        With TopClampPlate

                            .Material = ClampPlateMaterial
                            .Coating = ClampPlateCoating
                            .Denotation = ClampPlateName
                            .Note = ClampPlateOthers
                            If ClampPlateCommodity <> "" Then .ItemNumber = ClampPlateCommodity

                        End With
                        ResultObjects.Add(TopClampPlate)

                        tempCS21.setFrom(tempCS)

                        'translate to Lower web of second Side Rail to place the bolt holes in the Lower web
                        Dim ClampHoleRole As Role = ThisJoint.CreateRole("Hole#11")
                        ' The hole frame starts at the moved upperPoint plus the X stagger, so
                        ' both plate patterns line up with the bars.
                        tempPoint.setFrom(upperPoint)
                        tempVector.setFrom(SystemCS.XAxis)
                        tempVector.Normalize()
                        tempVector.Multiply(m_StrutStaggerFact * (strutData.HolesPitch_X / 2))
                        tempPoint.Add(tempVector)
                        tempCS21.Origin = tempPoint


                        tempCS21.RotateCSAroundX(Pi / 2)

                        Dim holePatRail1 As Hole
                        holePatRail1 = CType(yazHanzade, StraightBeam).CreateHolePattern(ClampHoleRole, eHoleType.RegularHole, ePatternArranger.RectangularArranger, strutData.BoltDiameter + 2, eBeamEnd.AtStart, tempCS21)
                        holePatRail1.SetRectangularArrangerInfo(0, RailData.GaugeLine2, 1, strutData.HolesIn_Y)
                        ResultObjects.Add(holePatRail1)


                        Dim holePatRail2 As Hole
                        holePatRail2 = CType(TopClampPlate, StraightBeam).CreateHolePattern(ClampHoleRole, eHoleType.RegularHole, ePatternArranger.RectangularArranger, strutData.BoltDiameter + 2, eBeamEnd.AtStart, tempCS21)
                        holePatRail2.SetRectangularArrangerInfo(0, RailData.GaugeLine2, 1, strutData.HolesIn_Y)
                        ResultObjects.Add(holePatRail2)


                        'construct weld
                        Dim PartsToWeld As AstObjectsArr = ThisJoint.CreateObjectsArray
                        PartsToWeld.Add(yazHanzade)
                        PartsToWeld.Add(secondSideRail)
                        PartsToWeld.Add(TopClampPlate)

                        tempCS21.setFrom(tempCS)

                        ' This weld frame turns a quarter turn forward about X, the opposite sense
                        ' from the first-bay weld, and sits at Origin, the plate start point taken
                        ' before the -Offset / 2 shift.
                        tempCS21.RotateCSAroundX(Pi / 2)
                        tempCS21.Origin = Origin


                        Dim weld1 As Weld
                        weld1 = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, strutData.Offset, CType(Origin, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS21, AstSTEELAUTOMATIONLib.ICS3d))

                        weld1.AssemblyLocation = eAssembleLocation.LocationPlane2

                        'upperweld
                        weld1.ChangeSeamType(eWeldSeam.UpperWeldSeam, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, strutData.Offset, secondSideRailThickness)

                        'lowerweld
                        weld1.ChangeSeamType(eWeldSeam.LowerWeldSeam, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, strutData.Offset, secondSideRailThickness)
                        weld1.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
                        weld1.Connect(PartsToWeld, eAssembleLocation.LocationPlane2)
                        ResultObjects.Add(weld1)
                        ' This flag puts the end shortening plane Offset back from the bar end and
                        ' makes the method return before drilling the second rail.
                        NormalStrutClipExistsonTopFlange = True
                    End If
                End If
            End If
        End If

        'now construct the sagbars


        tempPoint2.setFrom(lowerPoint)  'intersection point on first structure
        tempPoint3.setFrom(upperPoint)

        tempVector.setFrom(SystemCS.XAxis)
        tempVector.Normalize()
        tempVector.Multiply(m_StrutStaggerFact * (strutData.HolesPitch_X / 2))
        tempPoint2.Add(tempVector)
        tempPoint3.Add(tempVector)

        tempVector.setFrom(SystemCS.ZAxis)
        tempVector.Normalize()
        ' The first bar is offset +GaugeLine2 / 2 along Z and the second, after the step below,
        ' -GaugeLine2 / 2, so the pair straddles the bay line; GaugeLine2 = 60 puts them at +30
        ' and -30.
        tempVector.Multiply(RailData.GaugeLine2 / 2)
        tempPoint2.Add(tempVector)
        tempPoint3.Add(tempVector)

        ' Each bar gets its own role; the second name repeats m_RowCount, e.g. rail 0 and row 3
        ' give "#1003" and "#10033".
        m_SagbarRole = ConstructionHelpers.ConstructRole(SagbarRoleName & "#10" & m_RailCount & m_RowCount, eClassType.Beam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_SagbarRole)

        Dim tempstrut1 As StraightBeam
        Dim tempstrut2 As StraightBeam

        ' AndAlso binds tighter than OrElse, so the cleat section is used whenever
        ' IsPreDiagonalBrace is set, or when IsPostDiagonalBrace is set and m_NumberOfRows is
        ' above 2; otherwise the strut section is used.
        If IsPreDiagonalBrace OrElse IsPostDiagonalBrace AndAlso m_NumberOfRows > 2 Then
            tempstrut1 = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_SagbarRole, _
                   CType(tempPoint2, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempPoint3, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS, AstSTEELAUTOMATIONLib.ICS3d))
        Else
            tempstrut1 = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_SagbarRole, _
                   CType(tempPoint2, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempPoint3, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS, AstSTEELAUTOMATIONLib.ICS3d))
        End If

        With tempstrut1
            .Material = SagbarMaterial
            .Coating = SagbarCoating
            .Denotation = SagbarName
            .Note = SagbarOthers
            If SagbarCommodity <> "" Then .ItemNumber = SagbarCommodity
            ' Unlike the clamp plates, bars are main parts with SagbarPrefix and take LotOrPhase
            ' as their assembly.
            .IsMainPart = True
            .MainPartPrefix = SagbarPrefix
            .Assembly = LotOrPhase
        End With
        ResultObjects.Add(tempstrut1)

        tempVector.setFrom(SystemCS.ZAxis)
        tempVector.Normalize()
        tempVector.Multiply(RailData.GaugeLine2 * -1)

        tempPoint2.Add(tempVector)
        tempPoint3.Add(tempVector)

        m_SagbarRole = ConstructionHelpers.ConstructRole(SagbarRoleName & "#10" & m_RailCount & m_RowCount & m_RowCount, eClassType.Beam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_SagbarRole)

        If IsPreDiagonalBrace OrElse IsPostDiagonalBrace AndAlso m_NumberOfRows > 2 Then
            tempstrut2 = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_SagbarRole, _
                   CType(tempPoint2, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempPoint3, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS, AstSTEELAUTOMATIONLib.ICS3d))
        Else
            tempstrut2 = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_SagbarRole, _
                  CType(tempPoint2, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempPoint3, AstSTEELAUTOMATIONLib.IPoint3d), CType(tempCS, AstSTEELAUTOMATIONLib.ICS3d))
        End If

        With tempstrut2
            .Material = SagbarMaterial
            .Coating = SagbarCoating
            .Denotation = SagbarName
            .Note = SagbarOthers
            If SagbarCommodity <> "" Then .ItemNumber = SagbarCommodity
            .IsMainPart = True
            .MainPartPrefix = SagbarPrefix
            .Assembly = LotOrPhase
        End With
        ResultObjects.Add(tempstrut2)

        Dim shortplane As DSCGEOMCOMLib.Plane = New DSCGEOMCOMLib.planeClass
        tempCS21.setFrom(tempCS)

        ' The start plane lies Offset past the bar start along Y when a first-bay clamp exists,
        ' else EndGap plus the first rail thickness, e.g. 10 + 2 = 12.
        tempVector.setFrom(tempCS.YAxis)
        tempVector.Normalize()
        If NormalStrutClipExists Then
            tempVector.Multiply(strutData.Offset)
        Else
            tempVector.Multiply(strutData.EndGap + firstSideRailThickness)
        End If
        ' tempPoint2 now holds the second bar's start, but the plane normal is the Y axis, so its
        ' X and Z offsets do not move the plane and one plane trims both bars.
        tempPoint.setFrom(tempPoint2)
        'at this stage tempPoint is the position of the top flange of a cold rolled strut/eave beam+(offset+exusr or end gap)*yAxis
        tempPoint.Add(tempVector)

        shortplane.CreateFromPointAndNormal(tempPoint, tempCS.YAxis)

        Dim endShortening As BeamShortening

        endShortening = tempstrut1.addBeamShortening(eBeamEnd.AtStart, shortplane)

        ResultObjects.Add(endShortening)

        endShortening = tempstrut2.addBeamShortening(eBeamEnd.AtStart, shortplane)

        ResultObjects.Add(endShortening)

        tempVector.setFrom(tempCS.YAxis)
        tempVector.Normalize()
        ' At the far end the plane sits Offset back from the bar end when a top clamp exists, else
        ' EndGap forward along Y.
        If NormalStrutClipExistsonTopFlange Then
            tempVector.Multiply(-strutData.Offset)
        Else
            tempVector.Multiply(strutData.EndGap)
        End If
        tempPoint.setFrom(tempPoint3)
        tempPoint.Add(tempVector)

        ' Length is a magnitude, so the end trim is skipped only when EndGap is exactly zero and
        ' no top clamp exists.
        If tempVector.Length > 0 OrElse NormalStrutClipExistsonTopFlange Then
            shortplane.CreateFromPointAndNormal(tempPoint, tempCS.YAxis)

            endShortening = tempstrut1.addBeamShortening(eBeamEnd.AtEnd, shortplane)

            ResultObjects.Add(endShortening)

            endShortening = tempstrut2.addBeamShortening(eBeamEnd.AtEnd, shortplane)

            ResultObjects.Add(endShortening)
        End If

        'add holes in first side rail
        Dim numberOfSagHoles As Integer = strutData.HolesIn_X
        Dim holeRole As Role = ThisJoint.CreateRole("Hole")

        ' First-rail holes are drilled only without a first-bay clamp; their frame starts at
        ' lowerPoint, turned a quarter turn about X.
        If NormalStrutClipExists = False Then
            tempCS21.setFrom(tempCS)

            tempPoint.setFrom(lowerPoint)

            ' A post-diagonal brace gets a single hole shifted by the stagger instead of HolesIn_X
            ' holes at HolesPitch_X.
            If IsPostDiagonalBrace Then
                numberOfSagHoles = 1
                tempVector.setFrom(tempCS.XAxis)
                tempVector.Normalize()
                tempVector.Multiply(m_StrutStaggerFact * (strutData.HolesPitch_X / 2))
                tempPoint.Add(tempVector)
            End If

            tempCS21.Origin = tempPoint
            tempCS21.RotateCSAroundX(Pi / 2)

            Dim strutholePattern As Hole
            strutholePattern = firstSideRail.CreateHolePattern(holeRole, eHoleType.RegularHole, ePatternArranger.RectangularArranger, _
                    strutData.BoltDiameter + 2, eBeamEnd.AtStart, tempCS21)
            ' The rail pattern uses HolesPitch_X and GaugeLine2 as spacings with numberOfSagHoles
            ' by HolesIn_Y holes, the same hole size as the plates.
            strutholePattern.SetRectangularArrangerInfo(strutData.HolesPitch_X, RailData.GaugeLine2, numberOfSagHoles, strutData.HolesIn_Y)
            ResultObjects.Add(strutholePattern)
        End If


        'add holes in second side rail
        If NormalStrutClipExistsonTopFlange Then Exit Sub
        tempCS21.setFrom(tempCS)
        tempPoint.setFrom(upperPoint)
        tempCS21.Origin = tempPoint
        tempCS21.RotateCSAroundX(Pi / 2)

        ' Reset because the post-diagonal case above may have set the count to 1.
        numberOfSagHoles = strutData.HolesIn_X
        'last SideRail fix 9\08\07

        If m_RailCount = NumberOfRails - 2 OrElse IsPreDiagonalBrace Then
            ' Eaves beams and pre-diagonal braces take one hole, with the frame moved along X by
            ' HolesPitch_X / 2 times the stagger factor, e.g. 25 for pitch 50 and factor 1.
            If IsEavesBeam OrElse IsPreDiagonalBrace Then
                numberOfSagHoles = 1
                tempVector.Create(strutData.HolesPitch_X / 2 * m_StrutStaggerFact, 0, 0)
                tempCS21.TranslateCS(tempVector)
            End If

            Dim strutholePatApexRail As Hole
            strutholePatApexRail = secondSideRail.CreateHolePattern(holeRole, eHoleType.RegularHole, ePatternArranger.RectangularArranger, _
                    strutData.BoltDiameter + 2, eBeamEnd.AtStart, tempCS21)
            strutholePatApexRail.SetRectangularArrangerInfo(strutData.HolesPitch_X, RailData.GaugeLine2, numberOfSagHoles, strutData.HolesIn_Y)
            ResultObjects.Add(strutholePatApexRail)
        End If


    End Sub


End Class
