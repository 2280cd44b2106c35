' Builds one diagonal brace between a lower and an upper rail point, as one member of a partial
' class whose other members supply rail data, settings, supports and the joint that creates model
' objects. The brace end points come from the bottom and top points, offset along the system X, Y
' and Z axes, and the sign of multiFactor picks the left (negative) or right side. The brace angle
' against system X is then checked against configured limits, which can end a test call early or
' switch the brace to an unavailable section. Next come the brace beam, its end shortenings and
' its role fields. Tubular and SRS struts then get a drilled and notched end cleat, an optional
' special part and a weld; other struts get an end cleat or a support connection, joined by one
' bolt. Each beam, shortening, hole, notch, part, weld and bolt it creates is added to
' ResultObjects.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports System.Linq

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Returns IsOK, which is True unless the angle check fails in a non-test run. With IsTest set
    ''' and forEaves False, it returns the angle result before any object is created. The two ByRef
    ''' angle flags are only ever set to True here and never cleared, so the caller must reset them
    ''' between calls. multiFactor both picks the side and scales several X offsets, so values other
    ''' than 1 or -1 also stretch those offsets.
    ''' </summary>
    Private Function CreateSinglePRIRORASideBrace(ByVal dbData As DiagonalBrace, ByVal multiFactor As Double, ByVal settingOut As Double, _
                                              ByVal BottomPoint As Point3d, ByVal TopPoint As Point3d, _
                                              ByVal strutType As String, ByVal IsMiddle As Boolean, _
                                              ByVal bottomRail As StraightBeam, ByVal topRail As StraightBeam, _
                                              ByVal forEaves As Boolean, ByVal IsTest As Boolean, _
                                              ByRef LessThanMinAng As Boolean, ByRef GreaterThanMaxAng As Boolean, _
                                              ByVal IsPCRExist As Boolean) As Boolean

        Dim SpecPart As SpecialPart
        Dim DBCleatBeam As StraightBeam
        Dim IsCleatRequired As Boolean
        Dim Shortening As BeamShortening
        Dim DiagonalBraceBeam As StraightBeam

        Dim DiagonalBraceAngle As Double

        Dim sclass As String
        Dim DiagonalBraceRole As Role
        Dim ssection As String

        Dim Hole As Hole
        Dim HoleRole As Role

        Dim BoltPoint As Point3d
        Dim IsOK As Boolean
        Dim BoltRole As Role

        Dim TubeAdd As Boolean

        Dim CornerShorten As Double

        Dim CentralPoint As Point3d
        Dim diagBraceCS As CS3d
        Dim vec As Vector3d
        Dim CollarX As Double

        '------------------------variable for diagonalbrace
        Dim DiagonalBraceCs As CS3d
        Dim diagBracePoint1 As Point3d
        Dim diagBracePoint2 As Point3d

        Dim CSFirewall As Double

        IsOK = True
        TubeAdd = False
        ' Only these two strut types take the welded tubular path below; every other type takes
        ' the bolted path.
        If strutType = "Side_Tubular" OrElse strutType = "Side_SRS" Then
            TubeAdd = True
        End If

        CornerShorten = 6

        vec = New Vector3dClass
        DiagonalBraceCs = New CS3dClass
        ' DiagonalBraceCs keeps the system orientation for the whole call and is never rotated;
        ' each part frame is built in the separate diagBraceCS copy.
        DiagonalBraceCs.setFrom(Me.SystemCS)

        diagBracePoint1 = New Point3dClass
        diagBracePoint2 = New Point3dClass

        ' The side sign picks the role suffix, "#21" for the left and "#2" for the right, followed
        ' by the rail and row counts. The result is also kept in the m_DiagonalBraceRole field.
        If multiFactor < 0 Then 'left
            m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(DiagonalBraceModelRoleName & "#21" & m_RailCount & m_RowCount, eClassType.BuiltUp, False)
            EnableBeamAttributes(m_DiagonalBraceRole)
            'DiagonalBraceEndCleatRole set in creating endcleats
        Else
            m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(DiagonalBraceModelRoleName & "#2" & m_RailCount & m_RowCount, eClassType.BuiltUp, False)
            EnableBeamAttributes(m_DiagonalBraceRole)
            'DiagonalBraceEndCleatRole set in creating endcleats
        End If

        DiagonalBraceRole = m_DiagonalBraceRole

        vec.setFrom(DiagonalBraceCs.XAxis)
        vec.Normalize()

        ' Point 1 starts at BottomPoint shifted along X. Tubular: SupportOffsetX = 50 gives +50 on
        ' the right and -50 on the left. Non-tubular left: the shift is not signed, so 50 gives
        ' +45.8.
        If TubeAdd Then
            vec.Multiply(dbData.SupportOffsetX * multiFactor)
        Else
            If (multiFactor < 0) Then
                vec.Multiply(dbData.SupportOffsetX - 4.2)
            Else
                vec.Multiply(dbData.SupportOffsetX)
            End If
        End If

        diagBracePoint1.setFrom(BottomPoint)
        diagBracePoint1.Add(vec)

        ' vec is reset to a unit X vector already signed by the side, so the branch factors below
        ' only set the size.
        vec.setFrom(DiagonalBraceCs.XAxis)
        vec.Normalize()
        vec.Multiply(multiFactor)

        If IsMiddle Then

            If TubeAdd Then
                ' Example with settingOut = 600 and SupportOffsetX = 50: the tubular middle brace
                ' ends 550 from TopPoint along the signed X axis. In the non-tubular case the
                ' right side gets 650 and the left side gets -550.
                vec.Multiply(settingOut - dbData.SupportOffsetX)
            Else
                vec.Multiply(settingOut + (dbData.SupportOffsetX * multiFactor))
            End If

            diagBracePoint2.setFrom(TopPoint)
            diagBracePoint2.Add(vec)

            'YAxis
            vec.setFrom(DiagonalBraceCs.YAxis)
            vec.Normalize()
            vec.Multiply(dbData.SupportOffsetY)
            ' Point 1 moves +SupportOffsetY along Y and point 2 moves the same distance back,
            ' because the same vector is negated in place.
            diagBracePoint1.Add(vec)
            vec.Multiply(-1)
            diagBracePoint2.Add(vec)

            If Not TubeAdd Then
                'XAxis
                vec.setFrom(DiagonalBraceCs.XAxis)
                vec.Normalize()
                If multiFactor > 0 Then
                    ' Non-tubular middle braces shift point 2 again along X. With HolesPitchY =
                    ' 20, the right gets -24.2 and the left gets +20.
                    vec.Multiply((-dbData.HolesPitchY - 4.2) * multiFactor)
                Else
                    vec.Multiply(-dbData.HolesPitchY * multiFactor)
                End If
                diagBracePoint2.Add(vec)

                'ZAxis
                If strutType = "Side_HDS" Then
                    vec.setFrom(DiagonalBraceCs.ZAxis)
                    vec.Normalize()
                    ' For HDS struts the Z lift is half of GaugeLine2 less half of the cleat
                    ' Rotation value; other types use the rail height less GaugeLine1 and both
                    ' cleat values.
                    vec.Multiply(RailData.GaugeLine2 / 2 - m_DBStrutData.Cleat.Rotation / 2)
                    ' The same Z vector is added to both points, so the brace direction and the
                    ' later angle check are unchanged; only the brace's plane moves.
                    diagBracePoint1.Add(vec)
                    diagBracePoint2.Add(vec)
                Else
                    vec.setFrom(DiagonalBraceCs.ZAxis)
                    vec.Normalize()
                    vec.Multiply(RailData.Height - RailData.GaugeLine1 - m_DBStrutData.Cleat.CSRotation - m_DBStrutData.Cleat.Rotation)
                    diagBracePoint1.Add(vec)
                    diagBracePoint2.Add(vec)
                End If
            End If

        Else
            ' Non-middle: point 2 starts at TopPoint plus the signed settingOut less HolesPitchX,
            ' e.g. 600 - 40 = 560 on the right and -560 on the left.
            vec.Multiply(settingOut - dbData.HolesPitchX)
            diagBracePoint2.setFrom(TopPoint)
            diagBracePoint2.Add(vec)

            'YAxis
            vec.setFrom(DiagonalBraceCs.YAxis)
            vec.Normalize()
            vec.Multiply(dbData.SupportOffsetY)
            diagBracePoint1.Add(vec)
            ' Normalizing reuses the direction of the SupportOffsetY step, so point 2 moves
            ' HolesPitchY opposite to the way point 1 just moved. A zero SupportOffsetY leaves no
            ' direction to normalize.
            vec.Normalize()
            vec.Multiply(-dbData.HolesPitchY)
            diagBracePoint2.Add(vec)

            If IsPCRExist Then
                'ZAxis
                vec.setFrom(DiagonalBraceCs.ZAxis)
                vec.Normalize()
                ' With PCR both points drop together along Z by twice the cleat offset less 3,
                ' e.g. Offset = 5 gives -7.
                vec.Multiply(dbData.Cleat.Offset * -2 + 3)
                diagBracePoint1.Add(vec)
                diagBracePoint2.Add(vec)
            End If

            If multiFactor < 0 AndAlso SideDiagonalBraceTopFixingLeft <> "ColumnFixing" Then
                If SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard" Then
                    CollarX = -dbData.HolesPitchX + SideDiagonalBraceBoltPositionXLeft
                ElseIf SideDiagonalBraceTopFixingLeft = "RailCleatFirewall" Then
                    CollarX = -dbData.HolesPitchX + 32.0 + 18.0 ' Hard code 
                End If
            ElseIf multiFactor > 0 AndAlso SideDiagonalBraceTopFixingRight <> "ColumnFixing" Then
                If SideDiagonalBraceTopFixingRight = "RailCleatNonStandard" Then
                    CollarX = dbData.HolesPitchX - SideDiagonalBraceBoltPositionXRight
                ElseIf SideDiagonalBraceTopFixingRight = "RailCleatFirewall" Then
                    CollarX = dbData.HolesPitchX - 32.0 - 18.0
                End If
            Else
                ' Reached when that side's top fixing is ColumnFixing, or when multiFactor is 0,
                ' which falls through as the right side. Example: right, HolesPitchX = 40,
                ' SettingOutXRight = 10 gives CollarX = 30, so point 2 ends at settingOut - 10
                ' from TopPoint.
                CollarX = dbData.HolesPitchX * multiFactor


                If multiFactor < 0 Then
                    CollarX = CollarX + SideDiagonalBraceSettingOutXLeft
                    CSFirewall = SideDiagonalBraceSettingOutYLeft
                Else
                    CollarX = CollarX - SideDiagonalBraceSettingOutXRight
                    CSFirewall = SideDiagonalBraceSettingOutYRight
                End If

            End If

            'XAxis
            vec.setFrom(DiagonalBraceCs.XAxis)
            vec.Normalize()
            vec.Multiply(CollarX)
            diagBracePoint2.Add(vec)
        End If

        DiagonalBraceAngle = 0

        ' The default profile comes from the brace data. Only tubular middle braces switch to the
        ' double class and section.
        sclass = dbData.ClassName
        ssection = dbData.SectionName

        If IsMiddle And TubeAdd Then
            sclass = dbData.DoubleClassName
            ssection = dbData.DoubleSectionName
        End If

        If (Not forEaves) Then

            ' The angle is measured from the 3D vector between the final end points, after every
            ' offset above. Eaves braces skip the check entirely, so IsTest has no early return
            ' for them.
            vec = diagBracePoint2.Subtract(diagBracePoint1)
            DiagonalBraceAngle = vec.GetAngle(SystemCS.XAxis)
            DiagonalBraceAngle = DiagonalBraceAngle * 180 / PI


            ' Folding keeps the angle in 0 to 90 whichever way the brace leans, e.g. 135 becomes
            ' 45.
            If DiagonalBraceAngle > 90 Then
                DiagonalBraceAngle = 180 - DiagonalBraceAngle
            End If

            ' A 0.5 degree tolerance applies at both limits: with a minimum of 30, 29.6 passes and
            ' 29.4 fails; with a maximum of 60, 60.4 passes and 60.6 fails.
            If (DiagonalBraceAngle + 0.5 < MinAngleOfDiagonalBrace) OrElse (DiagonalBraceAngle - 0.5 > MaxAngleOfDiagonalBrace) Then

                If DiagonalBraceAngle < MinAngleOfDiagonalBrace Then LessThanMinAng = True
                If DiagonalBraceAngle > MinAngleOfDiagonalBrace Then GreaterThanMaxAng = True

                ' In a test run nothing is created and only the pass/fail result is returned.
                If IsTest Then Return False

                IsOK = False
                ' Outside a test, a failing brace is still built, but with these class and section
                ' names, and the function returns False.
                sclass = "Ultra Purlin Cleat"
                ssection = "ULT-Unavailable"
            Else
                If IsTest Then Return True
            End If

        End If

        diagBraceCS = New CS3dClass
        IsCleatRequired = False

        '------------- CStiffener Required

        Dim CStiffenRequired As Boolean = False

        BoltRole = ConstructionHelpers.ConstructRole("Bolt#99", eClassType.Bolt, False)
        EnableBoltAttributes(BoltRole)

        CentralPoint = New Point3dClass
        BoltPoint = New Point3dClass

        If m_RailCount = 0 AndAlso IsCSection AndAlso m_IsBottomCSK Then IsCleatRequired = True

        If IsMiddle AndAlso m_RailCount = NumberOfRails - 2 AndAlso IsCSection AndAlso m_IsTopCSK Then
            If Not IsEavesBeam OrElse Not SideRailSupportHanger Then
                CStiffenRequired = True
            End If
        End If

        '-- Create DiagonalBraces from given points.
        DiagonalBraceBeam = Me.ThisJoint.CreateStraightBeam(sclass, ssection, DiagonalBraceRole, diagBracePoint1, diagBracePoint2, DiagonalBraceCs)

        '-Set properties propertise of BuildUp beam
        DiagonalBraceBeam.Material = DiagonalBraceMaterial
        DiagonalBraceBeam.Coating = DiagonalBraceCoating
        DiagonalBraceBeam.Denotation = DiagonalBraceName
        DiagonalBraceBeam.Note = DiagonalBraceOthers
        If DiagonalBraceCommodity <> "" Then DiagonalBraceBeam.ItemNumber = DiagonalBraceCommodity
        ' The brace is the main part and takes the brace prefix and assembly. The end cleats below
        ' are created as non-main parts.
        DiagonalBraceBeam.IsMainPart = True
        DiagonalBraceBeam.MainPartPrefix = DiagonalBracePrefix
        DiagonalBraceBeam.Assembly = LotOrPhase

        ResultObjects.Add(DiagonalBraceBeam)

        '*** Shortening at Cleat Of Lower Rail Start ***
        Dim DiagonalBracePlane As New planeClass
        Dim DiagonalBraceShorteningPoint As New Point3dClass

        vec.setFrom(diagBracePoint2.Subtract(diagBracePoint1))
        vec.Normalize()
        If TubeAdd Then
            ' For tubular struts the start plane sits ShortenAtStart - 189 along the brace from
            ' point 1, e.g. 200 gives 11. Values below 189 put the plane behind point 1. The plane
            ' normal points along the brace.
            vec.Multiply(dbData.ShortenAtStart - 189)
        Else
            vec.Multiply(dbData.ShortenAtStart)
        End If

        DiagonalBraceShorteningPoint.setFrom(diagBracePoint1)
        DiagonalBraceShorteningPoint.Add(vec)
        DiagonalBracePlane.CreateFromPointAndNormal(DiagonalBraceShorteningPoint, vec)

        Shortening = DiagonalBraceBeam.addBeamShortening(eBeamEnd.eBeamStart, DiagonalBracePlane)
        ResultObjects.Add(Shortening)
        '******end**************

        '*** Shortening At Cleat or Splice At Upper Rail End ***
        If Not TubeAdd Then

            ' Only non-tubular braces get a centre reference axis, a profile offset of -OffsetZ,
            ' and an end shortening.
            DiagonalBraceBeam.SetBeamRefAxis(eProfRefAxis.eRefAxisCenterCenter)
            DiagonalBraceBeam.BeamOffsetX = -dbData.OffsetZ

            ' The end plane is placed ShortenAtEnd from point 2 along the brace, from point 1 to
            ' point 2.
            vec.setFrom(diagBracePoint2.Subtract(diagBracePoint1))
            vec.Normalize()
            vec.Multiply(dbData.ShortenAtEnd)

            DiagonalBraceShorteningPoint.setFrom(diagBracePoint2)
            DiagonalBraceShorteningPoint.Add(vec)
            DiagonalBracePlane.CreateFromPointAndNormal(DiagonalBraceShorteningPoint, vec)

            Dim Shortening2 As BeamShortening
            Shortening2 = DiagonalBraceBeam.addBeamShortening(eBeamEnd.eBeamEnd, DiagonalBracePlane)
            ResultObjects.Add(Shortening2)

        End If

        Dim colMPoint1 As Point3d
        Dim colMPoint2 As Point3d

        colMPoint1 = New Point3dClass
        colMPoint2 = New Point3dClass

        HoleRole = ConstructionHelpers.ConstructRole("Hole", eClassType.Hole, False)

        ' The end cleat role follows the brace role's pattern: "#61" for the left and "#6" for the
        ' right, kept in m_DBEndCleatRole.
        If multiFactor < 0 Then
            m_DBEndCleatRole = ConstructionHelpers.ConstructRole(DiagonalBraceEndCleatModelRoleName & "#61" & m_RailCount & m_RowCount, eClassType.BuiltUp, False)
            EnableBeamAttributes(m_DBEndCleatRole)
        Else
            m_DBEndCleatRole = ConstructionHelpers.ConstructRole(DiagonalBraceEndCleatModelRoleName & "#6" & m_RailCount & m_RowCount, eClassType.BuiltUp, False)
            EnableBeamAttributes(m_DBEndCleatRole)
        End If

        If TubeAdd Then

            If Not IsMiddle Then

                ' Tubular non-middle: the cleat is centred HolesPitchY from point 2 along local Y
                ' and spans Cleat.Lenght along local X, e.g. 60 gives ends at -30 and +30. Offsets
                ' are rotated into the frame first and then added to point 2.
                diagBraceCS.setFrom(DiagonalBraceCs)

                diagBraceCS.Origin = diagBracePoint2
                colMPoint1.setFrom(diagBracePoint2)
                vec.Create(dbData.Cleat.Lenght / -2, dbData.HolesPitchY, 0)
                vec.TransformBy(diagBraceCS.Matrix3d)
                colMPoint1.Add(vec)

                colMPoint2.setFrom(diagBracePoint2)
                vec.Create(dbData.Cleat.Lenght / 2, dbData.HolesPitchY, 0)
                vec.TransformBy(diagBraceCS.Matrix3d)
                colMPoint2.Add(vec)

                DBCleatBeam = Me.ThisJoint.CreateStraightBeam(dbData.Cleat.ClassName, dbData.Cleat.SectionName, m_DBEndCleatRole, colMPoint1, colMPoint2, diagBraceCS)

                ' The cleat's upper-left reference axis sets how its profile sits against the line
                ' between its two points.
                DBCleatBeam.SetBeamRefAxis(eProfRefAxis.eLeftUpper)

                DBCleatBeam.Material = DiagonalBraceEndCleatMaterial
                DBCleatBeam.Coating = DiagonalBraceEndCleatCoating
                DBCleatBeam.Denotation = DiagonalBraceEndCleatName
                DBCleatBeam.Note = DiagonalBraceEndCleatOthers
                If DiagonalBraceEndCleatCommodity <> "" Then DBCleatBeam.ItemNumber = DiagonalBraceEndCleatCommodity
                DBCleatBeam.IsMainPart = False
                ResultObjects.Add(DBCleatBeam)

                ''CleatBoltHole
                diagBraceCS.setFrom(DiagonalBraceCs)
                ' The first hole sits at the cleat midpoint in a frame turned 90 degrees about X,
                ' with 0.5 clearance over the bolt diameter.
                diagBraceCS.Origin = GeometryHelpers.RelativePoint(colMPoint1, colMPoint2, 0.5)
                diagBraceCS.RotateCSAroundX(PI / 2)
                Hole = DBCleatBeam.CreateHolePattern(HoleRole, eHoleType.eBoltHole, ePatternArranger.eRectangularArranger, dbData.BoltsDiameter + 0.5, eBeamEnd.eEndPlan, diagBraceCS)
                Hole.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(Hole)

                diagBraceCS.setFrom(DiagonalBraceCs)
                diagBraceCS.Origin = diagBracePoint2

                Dim hole3 As Hole
                ' Two more single holes sit at point 2 with 1.0 clearance: one in the unrotated
                ' frame and one with the frame turned 180 degrees about X.
                hole3 = DBCleatBeam.CreateHolePattern(HoleRole, eHoleType.eBoltHole, ePatternArranger.eRectangularArranger, dbData.BoltsDiameter + 1.0, eBeamEnd.eEndPlan, diagBraceCS)
                hole3.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(hole3)

                'Radio Hole(other hole)
                diagBraceCS.setFrom(DiagonalBraceCs)
                diagBraceCS.Origin = diagBracePoint2
                diagBraceCS.RotateCSAroundX(PI)

                Dim hole2 As Hole
                hole2 = DBCleatBeam.CreateHolePattern(HoleRole, eHoleType.eBoltHole, ePatternArranger.eRectangularArranger, dbData.BoltsDiameter + 1.0, eBeamEnd.eEndPlan, diagBraceCS)
                hole2.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(hole2)

                '''' Notch For tubular
                Dim bc1 As BeamContourNotch
                Dim bc2 As BeamContourNotch
                Dim bcp As Point3dArray
                Dim notchRole As Role

                Dim bpoint_1, bpoint_2, bpoint_3, bpoint_4 As Point3d

                Dim pp As Point3d
                Dim pp1 As Point3d
                Dim pp2 As Point3d

                pp = New Point3dClass
                pp1 = New Point3dClass
                pp2 = New Point3dClass

                ' These three local points form a small triangular corner cut, in the brace frame
                ' with its origin at point 2.
                pp2.Create(-19, -16, 0)
                pp1.Create(-16, -19, 0)
                pp.Create(-19, -19, 0)

                diagBraceCS.setFrom(DiagonalBraceCs)
                diagBraceCS.Origin = diagBracePoint2


                bpoint_1 = New Point3dClass
                bpoint_2 = New Point3dClass
                bpoint_3 = New Point3dClass

                bpoint_1.setFrom(pp)
                bpoint_2.setFrom(pp1)
                bpoint_3.setFrom(pp2)


                bpoint_1.TransformBy(diagBraceCS.Matrix3d)
                bpoint_2.TransformBy(diagBraceCS.Matrix3d)
                bpoint_3.TransformBy(diagBraceCS.Matrix3d)

                bcp = New Point3dArrayClass
                bcp.Add(bpoint_1)
                bcp.Add(bpoint_2)
                bcp.Add(bpoint_3)
                ' Repeating the first point closes the notch contour.
                bcp.Add(bpoint_1)

                ' One notch role is shared by all four notches on this cleat.
                notchRole = ConstructionHelpers.ConstructRole("Not_Visible", eClassType.BeamContourNotchByPoints, False)

                bc1 = DBCleatBeam.addBeamContourNotch(notchRole, eBeamEnd.eBeamStart, bcp, DiagonalBraceCs.ZAxis)
                ResultObjects.Add(bc1)

                ' TransformBy changes the points in place, so they are reset from the local values
                ' before each reuse.
                bpoint_1.setFrom(pp)
                bpoint_2.setFrom(pp1)
                bpoint_3.setFrom(pp2)

                ' Turning the frame 180 degrees about Y mirrors the same cut onto the other cleat
                ' end.
                diagBraceCS.RotateCSAroundY(PI)
                bpoint_1.TransformBy(diagBraceCS.Matrix3d)
                bpoint_2.TransformBy(diagBraceCS.Matrix3d)
                bpoint_3.TransformBy(diagBraceCS.Matrix3d)

                bcp = New Point3dArrayClass
                bcp.Add(bpoint_1)
                bcp.Add(bpoint_2)
                bcp.Add(bpoint_3)
                bcp.Add(bpoint_1)

                bc2 = DBCleatBeam.addBeamContourNotch(notchRole, eBeamEnd.eBeamEnd, bcp, DiagonalBraceCs.ZAxis)
                ResultObjects.Add(bc2)

                Dim pp3 As New Point3dClass
                bpoint_4 = New Point3dClass

                'case for 30*30 cleat*******************

                pp.Create(-19, 29, -5)
                ' A 2.5 by 10 rectangle in the local XZ plane at Y = 29, cut with its normal along
                ' Y at each end, mirrored the same way as the triangles.
                pp1.Create(-16.5, 29, -5)
                pp2.Create(-16.5, 29, 5)
                pp3.Create(-19, 29, 5)

                bpoint_1.setFrom(pp)
                bpoint_2.setFrom(pp1)
                bpoint_3.setFrom(pp2)
                bpoint_4.setFrom(pp3)

                diagBraceCS.setFrom(DiagonalBraceCs)
                diagBraceCS.Origin = diagBracePoint2


                bpoint_1.TransformBy(diagBraceCS.Matrix3d)
                bpoint_2.TransformBy(diagBraceCS.Matrix3d)
                bpoint_3.TransformBy(diagBraceCS.Matrix3d)
                bpoint_4.TransformBy(diagBraceCS.Matrix3d)


                bcp = New Point3dArrayClass
                bcp.Add(bpoint_1)
                bcp.Add(bpoint_2)
                bcp.Add(bpoint_3)
                bcp.Add(bpoint_4)

                Dim bc3 As BeamContourNotch

                bc3 = DBCleatBeam.addBeamContourNotch(notchRole, eBeamEnd.eBeamStart, bcp, DiagonalBraceCs.YAxis)
                ResultObjects.Add(bc3)

                '*****end***********

                bpoint_1.setFrom(pp)
                bpoint_2.setFrom(pp1)
                bpoint_3.setFrom(pp2)
                bpoint_4.setFrom(pp3)

                diagBraceCS.RotateCSAroundY(PI)
                bpoint_1.TransformBy(diagBraceCS.Matrix3d)
                bpoint_2.TransformBy(diagBraceCS.Matrix3d)
                bpoint_3.TransformBy(diagBraceCS.Matrix3d)
                bpoint_4.TransformBy(diagBraceCS.Matrix3d)

                bcp = New Point3dArrayClass
                bcp.Add(bpoint_1)
                bcp.Add(bpoint_2)
                bcp.Add(bpoint_3)
                bcp.Add(bpoint_4)

                Dim bc4 As BeamContourNotch

                bc4 = DBCleatBeam.addBeamContourNotch(notchRole, eBeamEnd.eBeamEnd, bcp, DiagonalBraceCs.YAxis)
                ResultObjects.Add(bc4)

                '----------RadioEndCleat--------

                If strutType = "Side_Tubular" Then

                    ' Side_Tubular only: a special part placed at BottomPoint raised by GaugeLine2
                    ' along Z, using the double section name as its block name.
                    diagBraceCS.setFrom(DiagonalBraceCs)

                    DiagonalBraceShorteningPoint.setFrom(BottomPoint)
                    vec.setFrom(DiagonalBraceCs.ZAxis)
                    vec.Normalize()
                    vec.Multiply(RailData.GaugeLine2)

                    DiagonalBraceShorteningPoint.Add(vec)
                    diagBraceCS.Origin = DiagonalBraceShorteningPoint

                    ' The frame is tipped -90 degrees about X; on the left it is also turned 180
                    ' degrees about Z to face the other way.
                    diagBraceCS.RotateCSAroundX(PI / -2)
                    If multiFactor < 0 Then
                        diagBraceCS.RotateCSAroundZ(PI)
                    End If

                    Dim cleatrole As Role
                    ' The "#51" role has no rail or row suffix, and its listed fixing attributes
                    ' are all switched off.
                    cleatrole = ConstructionHelpers.ConstructRole(DiagonalBraceEndCleatModelRoleName & "#51", eClassType.AngleProfilePart, True)
                    cleatrole.Attribute(eAttributeCodes.adSimpleFixed) = 0
                    cleatrole.Attribute(eAttributeCodes.adCleatCut) = 0
                    cleatrole.Attribute(eAttributeCodes.adTubular) = 0
                    cleatrole.Attribute(eAttributeCodes.adSimpleLaceCutting) = 0
                    cleatrole.Attribute(eAttributeCodes.adFixToAngle) = 0
                    cleatrole.Attribute(eAttributeCodes.adBackChannel) = 0


                    SpecPart = ThisJoint.CreateSpecialPart(cleatrole, 1, dbData.DoubleSectionName, diagBraceCS)

                    SpecPart.UseBlockNameAsDennotation = True

                    SpecPart.Material = DiagonalBraceEndCleatMaterial
                    SpecPart.Coating = DiagonalBraceEndCleatCoating
                    SpecPart.Denotation = dbData.DoubleSectionName
                    SpecPart.Note = DiagonalBraceEndCleatOthers
                    If dbData.DoubleSectionName <> "" Then SpecPart.ItemNumber = dbData.DoubleSectionName
                    ' The part weight is a fixed value, not derived from the geometry.
                    SpecPart.Weight = 0.061
                    SpecPart.IsMainPart = False
                    ResultObjects.Add(SpecPart)

                End If
            End If

            '-------welding for second cleat of diagonal brace at top rail
            If TubeAdd Then
                Dim Weld As Weld
                Dim objects As AstObjectsArr
                Dim weldPoint As Point3d = New Point3dClass
                ' The weld point is point 2 moved ShortenAtEnd along the brace direction, the same
                ' spot where non-tubular braces are cut.
                weldPoint.setFrom(diagBracePoint2)
                vec = diagBracePoint2.Subtract(diagBracePoint1)
                vec.Normalize()
                vec.Multiply(dbData.ShortenAtEnd)
                weldPoint.Add(vec)

                Weld = ThisJoint.CreateWeld(m_WeldsRole, eWeldType.eBuildup, UpperWeldSize, weldPoint, Me.SystemCS)
                objects = ThisJoint.CreateObjectsArray()
                objects.Add(DiagonalBraceBeam)
                ' For middle braces neither the cleat nor the special part is created, so both
                ' stay Nothing and the weld joins the brace alone.
                If Not (DBCleatBeam Is Nothing) Then
                    objects.Add(DBCleatBeam)
                End If
                If Not (SpecPart Is Nothing) Then
                    objects.Add(SpecPart)
                End If
                Weld.Connect(objects, eAssembleLocation.eMiddlePart)
                ResultObjects.Add(Weld)
            End If
        Else
            Dim objects As AstObjectsArr

            objects = ThisJoint.CreateObjectsArray()

            diagBraceCS.setFrom(DiagonalBraceCs)
            ' Non-tubular: the bolt location starts at point 2. With PCR it drops 3 along Z and
            ' the frame turns 180 degrees about Y.
            DiagonalBraceShorteningPoint.setFrom(diagBracePoint2)
            If IsPCRExist Then
                vec.setFrom(DiagonalBraceCs.ZAxis)
                vec.Normalize()
                vec.Multiply(-3)
                DiagonalBraceShorteningPoint.Add(vec)
                diagBraceCS.RotateCSAroundY(PI)
            End If

            diagBraceCS.Origin = DiagonalBraceShorteningPoint

            If (SideDiagonalBraceTopFixingLeft <> "ColumnFixing" AndAlso multiFactor < 0) OrElse _
                (SideDiagonalBraceTopFixingRight <> "ColumnFixing" AndAlso multiFactor > 0) OrElse IsMiddle Then

                If IsMiddle Then
                    ' Middle cleats turn about Z by -90 degrees times multiFactor: -90 on the
                    ' right and +90 on the left.
                    diagBraceCS.RotateCSAroundZ(-PI / 2 * multiFactor)
                End If
                colMPoint1.setFrom(DiagonalBraceShorteningPoint)
                colMPoint2.setFrom(DiagonalBraceShorteningPoint)

                ' The cleat end points use the same half-length and HolesPitchY offsets as the
                ' tubular cleat, but in the possibly rotated bolt frame.
                vec.Create(dbData.Cleat.Lenght / -2, dbData.HolesPitchY, 0)
                vec.TransformBy(diagBraceCS.Matrix3d)
                colMPoint1.Add(vec)

                vec.Create(dbData.Cleat.Lenght / 2, dbData.HolesPitchY, 0)
                vec.TransformBy(diagBraceCS.Matrix3d)
                colMPoint2.Add(vec)

                ' The 90 degree turn about X is applied only after the end points are fixed, so it
                ' changes only the cleat's profile orientation.
                diagBraceCS.RotateCSAroundX(PI / 2)
                DBCleatBeam = Me.ThisJoint.CreateStraightBeam(dbData.Cleat.ClassName, dbData.Cleat.SectionName, m_DBEndCleatRole, colMPoint1, colMPoint2, diagBraceCS)

                DBCleatBeam.SetBeamRefAxis(eProfRefAxis.eRefAxisCenterCenter)

                DBCleatBeam.Material = DiagonalBraceEndCleatMaterial
                DBCleatBeam.Coating = DiagonalBraceEndCleatCoating
                DBCleatBeam.Denotation = DiagonalBraceEndCleatName
                DBCleatBeam.Note = DiagonalBraceEndCleatOthers
                If DiagonalBraceEndCleatCommodity <> "" Then DBCleatBeam.ItemNumber = DiagonalBraceEndCleatCommodity
                ResultObjects.Add(DBCleatBeam)

                diagBraceCS.setFrom(DiagonalBraceCs)
                diagBraceCS.Origin = DiagonalBraceShorteningPoint

                If IsMiddle Then
                    ' The hole frame is rebuilt from the system frame. Middle: turned 90 degrees
                    ' about Y, moved Cleat.Offset along local X, and flipped about X on the right.
                    ' Others: turned 90 degrees about X and moved Cleat.Offset along Y, positive
                    ' with PCR and negative without.
                    diagBraceCS.RotateCSAroundY(PI / 2)
                    vec.Create(dbData.Cleat.Offset, 0, 0)
                    diagBraceCS.TranslateCS(vec)
                    If multiFactor > 0 Then
                        diagBraceCS.RotateCSAroundX(PI * 1)
                    End If
                Else
                    diagBraceCS.RotateCSAroundX(PI / 2)
                    If IsPCRExist Then
                        vec.Create(0, dbData.Cleat.Offset, 0)
                    Else
                        vec.Create(0, -dbData.Cleat.Offset, 0)
                    End If
                    diagBraceCS.TranslateCS(vec)
                End If

                ' Cleat holes here have 2.0 clearance over the bolt diameter.
                Hole = DBCleatBeam.CreateHolePattern(HoleRole, eHoleType.eBoltHole, ePatternArranger.eRectangularArranger, dbData.BoltsDiameter + 2.0, eBeamEnd.eEndPlan, diagBraceCS)
                Hole.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(Hole)

                objects.Add(DBCleatBeam)
                ' The jump skips adding a support, so the bolt joins only the cleat and the brace.
                GoTo ShortRailSideCase
            End If

            ' Without a cleat, the left brace bolts to Support1 and the right to Support2.
            If multiFactor < 0 Then
                objects.Add(Support1)
            Else
                objects.Add(Support2)
            End If

ShortRailSideCase:

            objects.Add(DiagonalBraceBeam)

            ' The bolt frame is reset to the system orientation, dropping any PCR flip, with its
            ' origin kept at the bolt location.
            diagBraceCS.setFrom(DiagonalBraceCs)
            diagBraceCS.Origin = DiagonalBraceShorteningPoint

            '--Create Bolts with position and object, Which need to be boltet.
            Dim bolt As Bolt
            ' A single bolt (one row, one column) of the brace's diameter, grade, type and set.
            bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 0, 1, 1, dbData.BoltsDiameter, diagBraceCS)
            bolt.AssemblyLocation = eAssembleLocation.eMiddlePart
            bolt.BoltSet = BoltsAssembly


            If (SideDiagonalBraceTopFixingLeft <> "ColumnFixing" AndAlso multiFactor < 0) OrElse _
                (SideDiagonalBraceTopFixingRight <> "ColumnFixing" AndAlso multiFactor > 0) OrElse IsMiddle Then
                ' Bolts through a cleat connect with the middle-part assembly location; support
                ' bolts use the default Connect.
                bolt.Connect(objects, eAssembleLocation.eMiddlePart)
            Else
                bolt.Connect(objects)
            End If

            ResultObjects.Add(bolt)
        End If

        ' Non-test calls build every part even when IsOK is False; the flag only reports the
        ' failed angle check.
        Return IsOK

    End Function

End Class
