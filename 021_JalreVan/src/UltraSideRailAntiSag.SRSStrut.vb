' Builds one strut between two neighbouring side rails for the current row. It creates a pair of
' cleats, the strut member, its two end shortenings, a weld, bolt groups and holes. Every position
' comes from a copy of SystemCS shifted along X by the setting-out distance. An axis along that
' frame's Y is intersected with the lower and upper rail to get the two rail points. Flags from
' CheckRailFlange and the rail's place in the stack choose between "CSK" and standard bolts, and
' can rewrite SideRailFlushWeb for later calls. Bolts are kept in m_StrutFixingBolts by row and
' rail, and every created object is appended to ResultObjects.
Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' SettingOut is the distance along the system X axis at which the strut is placed. OriFact's
    ''' sign decides which way the cleats and strut run and which strut end gets which shortening.
    ''' IsDiagBrace only changes the strut's rotation when OriFact is positive. The strut spans from
    ''' rail m_RailCount to rail m_RailCount + 1, so both indices must exist in SideRails.
    ''' </summary>
    Private Sub CreateUltraSideSRSStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal OriFact As Integer = 1, Optional ByVal IsDiagBrace As Boolean = False)
        ' The caller's OriFact is overridden here. Without a diagonal brace, or with a single
        ' setout, it is forced to -1. With a diagonal brace, four setouts and m_RowCount = 1, the
        ' passed value is negated, so a default 1 becomes -1 and a passed -1 becomes 1.
        If m_IsDiagonalBrace(m_RailCount, NumberOfRows) = False OrElse m_RowSetoutCount(m_RailCount) = 1 Then
            OriFact = -1
        ElseIf m_IsDiagonalBrace(m_RailCount, NumberOfRows) AndAlso m_RowSetoutCount(m_RailCount) = 4 AndAlso m_RowCount = 1 Then
            OriFact *= -1
        End If
        '''create the csk clean that will be welded with sr
        Dim TopCSKCln As StraightBeam
        Dim BottomCSKCln As StraightBeam
        Dim AssemblyArr As AstObjectsArr
        Dim SRSBolt As Bolt
        Dim CSKBolt As Bolt
        Dim SRS As StraightBeam
        Dim TempPoint As Point3d
        Dim TempPoint1 As Point3d
        Dim BottomRail As StraightBeam
        Dim BSt As BeamShortening
        Dim RailTh As Double
        Dim LeftLenght1 As Double
        Dim RailPoint As Point3d
        Dim IsTopSRS As Boolean
        Dim IsBottomSRS As Boolean
        Dim isfind As Boolean
        Dim AnotherRail As StraightBeam
        Dim HolesPit As Hole
        Dim HolesPitCSK As Hole
        Dim Ax As Axis
        Dim TempWeld As Weld
        Dim TempCS3d As CS3d
        Dim TampCS3d1 As CS3d
        Dim TempP As plane
        Dim TempP1 As Point3d
        Dim RefPoint As Point3d
        Dim TmpHole As Hole
        '''get the cs3d for the end con.
        Dim RefCS3d As New CS3d
        ' RefCS3d is the working frame for the whole method. It copies SystemCS and then has its
        ' origin moved SettingOut along its own X. For example, a SettingOut of 1500 moves the
        ' origin 1500 units along X.
        RefCS3d.setFrom(SystemCS)

        ''''''get the first point
        Dim RefVector As New Vector3d
        Dim RefPoint1 As New Point3d
        RefVector.setFrom(RefCS3d.XAxis)
        RefVector.Normalize()
        RefVector.Multiply(SettingOut)
        RefPoint1.setFrom(RefCS3d.Origin)
        RefPoint1.Add(RefVector)
        RefCS3d.Origin = RefPoint1
        '-------------------------created the first point------------------------------
        RailPoint = New Point3d
        Dim RailPoint1 As Point3d
        Dim RailPoint2 As New Point3d
        BottomRail = SideRails.Item(m_RailCount)
        AnotherRail = SideRails.Item(m_RailCount + 1)
        ' The start point sits at the middle of the second gauge line, measured in the working
        ' frame. For example, GaugeLine1 = 50 and GaugeLine2 = 60 give Z = 50 + 30 = 80 before the
        ' point is transformed into the model.
        RailPoint.Create(0, -999999, RailData.GaugeLine1 + (RailData.GaugeLine2 / 2))
        RailPoint.TransformBy(RefCS3d.Matrix3d)
        Ax = New Axis
        Ax.Direction.setFrom(RefCS3d.YAxis)
        Ax.Origin.setFrom(RailPoint)
        isfind = False
        RailPoint1 = New Point3d
        ' The same Y-direction axis is intersected with both rails. RailPoint becomes the hit on
        ' the lower rail and RailPoint2 the hit on the upper rail. A miss on either rail cancels
        ' the rule with CancelRuleException.
        isfind = Ax.IntersectWithBeam(BottomRail, RailPoint1, eBodyContext.kNormal, True, False)
        If isfind = False Then Throw New CancelRuleException("No intersection point was found.")
        RailPoint.setFrom(RailPoint1)
        isfind = Ax.IntersectWithBeam(AnotherRail, RailPoint1, eBodyContext.kNormal, True, False)
        If isfind = False Then Throw New CancelRuleException("No intersection point was found.")
        RailPoint2.setFrom(RailPoint1)

        IsTopSRS = False
        IsBottomSRS = True

        ' The depth passed to CheckRailFlange is Height - GaugeLine1 - GaugeLine2/2 - 3. For
        ' example, Height 200, GaugeLine1 50 and GaugeLine2 60 give 200 - 50 - 30 - 3 = 117.
        ' IsTopSRS becomes true only when the check on the lower rail fails. IsBottomSRS starts
        ' true and is cleared when the check on the upper rail succeeds.
        If CheckRailFlange(RefCS3d, BottomRail, RailPoint2, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) = False Then
            IsTopSRS = True
        End If
        If CheckRailFlange(RefCS3d, AnotherRail, RailPoint, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) Then
            IsBottomSRS = False
        End If
        ' For the lowest rail pair, a flush-web bottom either nudges the lower rail point 5 units
        ' along +Y or is removed from SideRailFlushWeb. Both becomes Top and Bottom becomes None.
        ' The rewritten value stays in the property and steers the bolt choice further down.
        If m_RailCount = 0 Then
            If IsTopSRS Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                    RefVector.setFrom(RefCS3d.YAxis)
                    RefVector.Normalize()
                    RefVector.Multiply(5)
                    RailPoint.Add(RefVector)
                End If
            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Top"
                ElseIf SideRailFlushWeb = "Bottom" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If
        ' This handles the topmost rail pair and mirrors the first-rail case. The upper rail point
        ' moves 5 units along -Y, unless the rail sits under an eaves beam with a support hanger.
        ' In that case Both becomes Bottom and Top becomes None.
        If m_RailCount = Me.NumberOfRails - 2 Then
            If IsBottomSRS = True AndAlso (IsEavesBeam = False OrElse SideRailSupportHanger = False) Then
                If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                    RefVector.setFrom(RefCS3d.YAxis)
                    RefVector.Normalize()
                    RefVector.Multiply(-5)
                    RailPoint2.Add(RefVector)
                End If
            Else
                If SideRailFlushWeb = "Both" Then
                    SideRailFlushWeb = "Bottom"
                ElseIf SideRailFlushWeb = "Top" Then
                    SideRailFlushWeb = "None"
                End If
            End If
        End If
        TempPoint = New Point3d
        TempPoint1 = New Point3d
        RailTh = GetRailThickness(BottomRail, ManufacturerName)
        ' The lower cleat's first end is RailPoint moved RailTh along Y, -Offset*OriFact along X
        ' and half the cleat length along Z. The second end is one full length back along Z. For
        ' example, RailTh 2, Offset 40, Lenght 100 and OriFact 1 give shifts of +2 in Y, -40 in X
        ' and +50 in Z, with the second end at Z -50.
        TempPoint.setFrom(RailPoint)
        RefVector.setFrom(RefCS3d.YAxis)
        RefVector.Normalize()
        RefVector.Multiply(RailTh)
        TempPoint.Add(RefVector)
        RefVector.setFrom(RefCS3d.XAxis)
        RefVector.Normalize()
        RefVector.Multiply(StrutData.Cleat.Offset * (-1) * OriFact)
        TempPoint.Add(RefVector)
        RefVector.setFrom(RefCS3d.ZAxis)
        RefVector.Normalize()
        RefVector.Multiply(StrutData.Cleat.Lenght / 2)
        TempPoint.Add(RefVector)
        TempPoint1.setFrom(TempPoint)
        RefVector.Multiply(-2)
        TempPoint1.Add(RefVector)
        '''
        TempCS3d = New CS3d
        TempCS3d.setFrom(RefCS3d)
        TempCS3d.RotateCSAroundY(Math.PI / 2)
        TempCS3d.RotateCSAroundX(-1.5707963267948966)
        ' The role name joins the prefix, "#5", the rail index and the row index as one string.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount & m_RowCount, eClassType.byObject, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        ' A negative OriFact swaps the start and end points so the cleat runs the opposite way.
        ' The same swap is applied to the upper cleat and to the strut.
        If OriFact < 0 Then
            BottomCSKCln = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, TempPoint1, TempPoint, TempCS3d)
        Else
            BottomCSKCln = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, TempPoint, TempPoint1, TempCS3d)
        End If
        BottomCSKCln.SetBeamRefAxis(eProfRefAxis.eProfWebRefAxis)
        BottomCSKCln.Material = EndCleatMaterial
        BottomCSKCln.Coating = EndCleatCoating
        BottomCSKCln.Denotation = EndCleatName
        BottomCSKCln.Note = EndCleatOthers
        If EndCleatCommodity <> "" Then BottomCSKCln.ItemNumber = EndCleatCommodity
        ResultObjects.Add(BottomCSKCln)
        '''
        TempP = New plane
        ' Both cleat end points are projected onto the plane through RailPoint2 with Y as the
        ' normal. This gives the upper cleat the same X and Z as the lower cleat, at the upper
        ' rail's level.
        TempP.CreateFromPointAndNormal(RailPoint2, RefCS3d.YAxis)
        TempPoint.orthoProject(TempP)
        TempPoint1.orthoProject(TempP)
        TempCS3d.setFrom(RefCS3d)
        ' Concatenation (&) binds looser than +, so the rail part is m_RailCount + 1. For example,
        ' rail 0 and row 3 give "...#513".
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#5" & m_RailCount + 1 & m_RowCount, eClassType.byObject, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        If OriFact < 0 Then
            TempCS3d.RotateCSAroundY(-1.5707963267948966)
            TopCSKCln = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, TempPoint1, TempPoint, TempCS3d)
        Else
            TempCS3d.RotateCSAroundY(1.5707963267948966)
            TopCSKCln = Me.ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, TempPoint, TempPoint1, TempCS3d)
        End If
        TopCSKCln.SetBeamRefAxis(eProfRefAxis.eProfWebRefAxis)
        TopCSKCln.Material = EndCleatMaterial
        TopCSKCln.Coating = EndCleatCoating
        TopCSKCln.Denotation = EndCleatName
        TopCSKCln.Note = EndCleatOthers
        If EndCleatCommodity <> "" Then TopCSKCln.ItemNumber = EndCleatCommodity
        ResultObjects.Add(TopCSKCln)

        ' The upper cleat is recorded per row in one of two arrays. It goes into
        ' m_EavesHangerUnderCleats for the topmost rail pair, or into m_CSKStrutTopCleats for the
        ' lowest pair when m_IsBottomCSK is set.
        If m_RailCount = Me.NumberOfRails - 2 Then
            m_EavesHangerUnderCleats(m_RowCount) = TopCSKCln
        ElseIf m_RailCount = 0 AndAlso m_IsBottomCSK Then
            m_CSKStrutTopCleats(m_RowCount) = TopCSKCln
        End If


        ' The strut is offset along X by (Offset - profile length) * -1 * OriFact from the two
        ' rail points. For example, Offset 40, a profile length of 60 and OriFact 1 give +20 along
        ' X.
        LeftLenght1 = BottomCSKCln.getProfType.getGeometricalData(eProfCommonData.eProfLength)
        TempPoint.setFrom(RailPoint)
        RefVector.setFrom(RefCS3d.XAxis)
        RefVector.Normalize()
        RefVector.Multiply((StrutData.Cleat.Offset - LeftLenght1) * (-1) * OriFact)
        TempPoint.Add(RefVector)
        TempPoint1.setFrom(RailPoint2)
        TempPoint1.Add(RefVector)

        '--create element reference plane
        TempCS3d.setFrom(RefCS3d)
        TempCS3d.RotateCSAroundZ(1.5707963267948966)
        m_SRSRole = ConstructionHelpers.ConstructRole(SRSModelRoleName & "#10" & m_RailCount & m_RowCount, eClassType.byObject, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_SRSRole)
        ' The frame is turned a further quarter turn about X, negative for a reversed strut and
        ' positive otherwise. That X turn is skipped for a diagonal brace with positive OriFact.
        If OriFact < 0 Then
            TempCS3d.RotateCSAroundX(-1.5707963267948966)
            SRS = Me.ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_SRSRole, TempPoint1, TempPoint, TempCS3d)
        Else
            If IsDiagBrace = False Then
                TempCS3d.RotateCSAroundX(1.5707963267948966)
            End If
            SRS = Me.ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_SRSRole, TempPoint, TempPoint1, TempCS3d)
        End If
        SRS.SetBeamRefAxis(eProfRefAxis.eProfWebRefAxis)
        SRS.Material = SRSMaterial
        SRS.Coating = SRSCoating
        SRS.Denotation = SRSName
        SRS.Note = SRSOthers


        If SRSCommodity <> "" Then SRS.ItemNumber = SRSCommodity
        SRS.IsMainPart = True
        SRS.MainPartPrefix = SRSPrefix
        SRS.Assembly = LotOrPhase

        ResultObjects.Add(SRS)

        ' The lower end is cut back to a plane RailTh + EndGap along +Y from that end. For
        ' example, RailTh 2 and EndGap 10 put the plane 12 units in. Because a negative OriFact
        ' swaps start and end, the shortened beam end swaps too.
        RefVector.setFrom(RefCS3d.YAxis)
        RefVector.Normalize()
        RefVector.Multiply(RailTh + StrutData.EndGap)
        If OriFact < 0 Then
            RefPoint1.setFrom(SRS.EndPoint)
        Else
            RefPoint1.setFrom(SRS.StartPoint)
        End If
        RefPoint1.Add(RefVector)
        TempP.CreateFromPointAndNormal(RefPoint1, RefCS3d.YAxis)
        If OriFact < 0 Then
            BSt = SRS.addBeamShortening(eBeamEnd.eEnd, TempP)
        Else
            BSt = SRS.addBeamShortening(eBeamEnd.eBeg, TempP)
        End If
        ResultObjects.Add(BSt)

        ' The upper end is cut EndGap back along -Y. RefPoint1 is left at this cut point and
        ' becomes the weld location.
        RefVector.setFrom(RefCS3d.YAxis)
        RefVector.Normalize()
        RefVector.Multiply(StrutData.EndGap * (-1))
        If OriFact < 0 Then
            RefPoint1.setFrom(SRS.StartPoint)
        Else
            RefPoint1.setFrom(SRS.EndPoint)
        End If
        RefPoint1.Add(RefVector)
        TempP.CreateFromPointAndNormal(RefPoint1, RefCS3d.YAxis)
        If OriFact < 0 Then
            BSt = SRS.addBeamShortening(eBeamEnd.eBeg, TempP)
        Else
            BSt = SRS.addBeamShortening(eBeamEnd.eEnd, TempP)
        End If
        ResultObjects.Add(BSt)


        ''Add weld.
        Dim WeldArr As AstObjectsArr
        TempP1 = New Point3d
        TempP1.setFrom(RefPoint1)
        ' One weld joins the strut to both cleats. It uses the upper and lower seam settings and
        ' is assembled as an array.
        WeldArr = Me.ThisJoint.CreateObjectsArray
        WeldArr.Add(SRS)
        WeldArr.Add(BottomCSKCln)
        WeldArr.Add(TopCSKCln)

        TempWeld = Me.ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, TempP1, RefCS3d)
        TempWeld.AssemblyLocation = eAssembleLocation.eAssembleLocationArray
        TempWeld.ChangeSeamType(eWeldSeam.eWeldSeamUpper, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, Me.UpperWeldSize, Me.LowerWeldDistanceFromUpper)
        TempWeld.ChangeSeamType(eWeldSeam.eWeldSeamLower, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, Me.LowerWeldSize, Me.LowerWeldDistanceFromUpper)
        TempWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        TempWeld.Connect(WeldArr, eAssembleLocation.eAssembleLocationArray)
        ResultObjects.Add(TempWeld)


        ' AssemblyArr starts with only the lower cleat. The rail is added only when a new bolt
        ' group is made. A reused bolt connects just this cleat.
        AssemblyArr = Me.ThisJoint.CreateObjectsArray
        AssemblyArr.Add(BottomCSKCln)
        ''''''''''check if there is bolt set from other strut is set then this two strut can't be drilled together.

        Dim BoltsY As Integer = CInt(StrutData.NumberOfBolts_Y)
        TempCS3d.setFrom(RefCS3d)
        TempCS3d.Origin = RailPoint
        TempCS3d.RotateCSAroundX(1.5707963267948966)

        RefPoint1.setFrom(TempCS3d.Origin)
        RefPoint1.TransformBy(SystemCS.Matrix3d.Inverse)

        RefPoint = New Point3d

        If Not m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then
            RefPoint.setFrom(m_StrutFixingBolts(m_RowCount, m_RailCount).cs.Origin)
        End If

        RefPoint.TransformBy(SystemCS.Matrix3d.Inverse)

        TampCS3d1 = New CS3d

        Dim HoleRole As Role = ConstructionHelpers.ConstructRole("Hole", eClassType.byHole, False)
        ' For a tubular strut at the top with m_IsTopCSK set, the lower cleat gets a single hole
        ' half a gauge along the frame's Y. The bolt group is then reduced to one row and shifted
        ' a full gauge back. For example, a gauge of 60 puts the hole at +30 and the bolts at -30.
        If m_RailCount = NumberOfRails - 2 AndAlso m_IsTopCSK = True AndAlso SideRailStrutType = "Tubular" Then
            RefVector.Create(0, RailData.GaugeLine2 / 2, 0)
            TempCS3d.TranslateCS(RefVector)
            TmpHole = BottomCSKCln.CreateHolePattern(HoleRole, eHoleType.eNoType, ePatternArranger.eRectangularArranger, StrutData.BoltDiameter + 2, eBeamEnd.eBeg, TempCS3d)
            TmpHole.SetRectangularArrangerInfo(0, 0, 1, 1)
            ResultObjects.Add(TmpHole)
            BoltsY = 1
            RefVector.Create(0, -RailData.GaugeLine2, 0)
            TempCS3d.TranslateCS(RefVector)
        End If

        Dim Temp As IAstObject
        ' A new bolt group is made when none is stored for this row and rail, or when
        ' IsBoltsNearBy rejects the stored one. Otherwise the stored bolt is reused. The new group
        ' is stored back so the next strut at this position can find it.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing OrElse Not IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_RailCount), RailPoint, RailData.GaugeLine2) Then
            ' The "CSK" bolt is used only for the lowest rail pair, when IsTopSRS holds and
            ' SideRailFlushWeb still includes Bottom. The rail is passed to ChangeBoltHolesToCSK
            ' through an IAstObject variable and read back afterwards.
            If IsTopSRS AndAlso m_RailCount = 0 AndAlso (SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom") Then
                CSKBolt = Me.ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, "CSK", StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, BoltsY, StrutData.BoltDiameter, TempCS3d)
                CSKBolt.AssemblyLocation = eAssembleLocation.eAssembleLocationGroup
                CSKBolt.BoltSet = BoltsAssembly
                CSKBolt.SetHoleTolerance(2, True)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = CSKBolt
                AssemblyArr.Add(BottomRail)
                CSKBolt.Connect(AssemblyArr, eAssembleLocation.eAssembleLocationGroup)
                ResultObjects.Add(CSKBolt)
                Temp = BottomRail
                ChangeBoltHolesToCSK(CSKBolt, Temp, Me.ThisJoint)
                BottomRail = Temp
            Else
                SRSBolt = Me.ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, BoltsY, StrutData.BoltDiameter, TempCS3d)
                SRSBolt.AssemblyLocation = eAssembleLocation.eAssembleLocationGroup
                SRSBolt.BoltSet = BoltsAssembly
                SRSBolt.SetHoleTolerance(2, True)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = SRSBolt
                AssemblyArr.Add(BottomRail)
                SRSBolt.Connect(AssemblyArr, eAssembleLocation.eAssembleLocationGroup)
                ResultObjects.Add(SRSBolt)
            End If
        Else
            SRSBolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
            SRSBolt.Connect(AssemblyArr, eAssembleLocation.eAssembleLocationGroup)
            ResultObjects.Add(SRSBolt)
        End If

        TempCS3d.setFrom(RefCS3d)
        TempCS3d.Origin = RailPoint2

        BoltsY = CInt(StrutData.NumberOfBolts_Y)

        ' For an eaves hanger at the top, or a tubular strut with m_IsBottomCSK at the bottom, the
        ' upper bolt group becomes a single row moved half a gauge along -Z.
        If (IsEavesBeam AndAlso SideRailSupportHanger AndAlso m_RailCount = Me.NumberOfRails - 2) OrElse (m_RailCount = 0 AndAlso m_IsBottomCSK AndAlso SideRailStrutType = "Tubular") Then
            BoltsY = 1
            RefVector.Create(0, 0, -RailData.GaugeLine2 / 2)
            TempCS3d.TranslateCS(RefVector)
        End If
        ' The upper connection uses "CSK" bolts only for the topmost pair with IsBottomSRS and a
        ' flush web of Top or Both. The GoTo sends every other topmost-pair case to the standard
        ' bolt branch. The two branches turn the frame a quarter turn about X in opposite
        ' directions.
        If IsBottomSRS AndAlso m_RailCount = Me.NumberOfRails - 2 Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                TempCS3d.RotateCSAroundX(-1.5707963267948966)
                CSKBolt = Me.ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, BoltsGrade, "CSK", StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, BoltsY, StrutData.BoltDiameter, TempCS3d)
                CSKBolt.AssemblyLocation = eAssembleLocation.eAssembleLocationGroup
                CSKBolt.BoltSet = BoltsAssembly
                CSKBolt.SetHoleTolerance(2, True)
                AssemblyArr = Me.ThisJoint.CreateObjectsArray
                AssemblyArr.Add(TopCSKCln)
                AssemblyArr.Add(AnotherRail)
                ' The upper bolt is stored under rail index m_RailCount + 1. The strut built on
                ' the next rail pair therefore finds it as its own lower fixing bolt.
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = CSKBolt
                CSKBolt.Connect(AssemblyArr, eAssembleLocation.eAssembleLocationGroup)
                ResultObjects.Add(CSKBolt)
                Temp = AnotherRail
                ChangeBoltHolesToCSK(CSKBolt, Temp, Me.ThisJoint)
                AnotherRail = Temp
            Else
                GoTo Hd
            End If
        Else
Hd:
            TempCS3d.RotateCSAroundX(1.5707963267948966)
            SRSBolt = Me.ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, BoltsY, StrutData.BoltDiameter, TempCS3d)
            SRSBolt.AssemblyLocation = eAssembleLocation.eAssembleLocationGroup
            SRSBolt.BoltSet = BoltsAssembly
            SRSBolt.SetHoleTolerance(2, True)
            AssemblyArr = Me.ThisJoint.CreateObjectsArray
            AssemblyArr.Add(TopCSKCln)
            AssemblyArr.Add(AnotherRail)
            m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = SRSBolt
            SRSBolt.Connect(AssemblyArr, eAssembleLocation.eAssembleLocationGroup)
            ResultObjects.Add(SRSBolt)
        End If



        ''------------------end

        TempCS3d.setFrom(RefCS3d)
        TempCS3d.Origin = RailPoint
        ' The strut's lower hole sits EndGap + CSRotation + RailTh along +Y from the lower rail
        ' point. The upper hole sits EndGap + CSRotation along -Y from the upper rail point. Both
        ' holes have the bolt diameter plus 2 and use a one-by-one rectangular pattern.
        RefVector.Create(0, StrutData.EndGap + StrutData.CSRotation + RailTh, 0)
        TempCS3d.TranslateCS(RefVector)
        HolesPit = SRS.CreateHolePattern(HoleRole, eHoleType.eNoType, ePatternArranger.eRectangularArranger, StrutData.BoltDiameter + 2, eBeamEnd.eBeg, TempCS3d)
        HolesPit.SetRectangularArrangerInfo(0, 0, 1, 1)
        ResultObjects.Add(HolesPit)
        TempCS3d.setFrom(RefCS3d)
        TempCS3d.Origin = RailPoint2
        RefVector.Create(0, (StrutData.EndGap + StrutData.CSRotation) * (-1), 0)
        TempCS3d.TranslateCS(RefVector)
        HolesPitCSK = SRS.CreateHolePattern(HoleRole, eHoleType.eNoType, ePatternArranger.eRectangularArranger, StrutData.BoltDiameter + 2, eBeamEnd.eBeg, TempCS3d)
        HolesPitCSK.SetRectangularArrangerInfo(0, 0, 1, 1)
        ResultObjects.Add(HolesPitCSK)
    End Sub


End Class
