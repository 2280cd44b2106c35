' Builds one diagonal anti-sag brace between roof purlins and returns whether its angle fell
' within the allowed range. It moves the given bottom and top points by the hole pitch and
' setting-out distance, then checks the brace angle against the minimum and maximum limits. It
' creates the beam with its attributes and two end shortenings, then bolts it to the purlin
' selected by m_PurlinCount and drills a matching hole. Middle braces also get a bolt and hole on
' purlin m_PurlinCount + 1, so that purlin must exist. Every created object is appended to
' ResultObjects.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary.ConstructionHelpers
Imports AstSTEELAUTOMATIONLIB
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib
Imports DSCPROFILESACCESSCOMLIB
Imports System.Windows.Forms
Imports ASBaseLibrary

Partial Public Class TalvedexRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

#Region "Diagonal Brace Methods"

    Private Function CreateSingleBrace(ByVal multiFactor As Double, ByVal settingOut As Double, ByVal BottomPoint As Point3d, ByVal TopPoint As Point3d, Optional ByVal IsMiddle As Boolean = False) As Boolean
        Dim diagV As Vector3d = New Vector3d
        Dim braceCS As CS3d = New CS3d
        braceCS.setFrom(SystemCS)

        Dim BracePoint1 As Point3d = New Point3d
        Dim BracePoint2 As Point3d = New Point3d

        Dim Bolt As Bolt
        Dim Hole As Hole
        Dim Purlin As StraightBeam
        Dim endBeamShortening As BeamShortening
        Dim WebBrace As StraightBeam
        Dim angle As Double
        Dim workingClass As String
        Dim workingSection As String
        Dim WorkingRole As Role

        Dim FoundAcceptableBrace As Boolean
        FoundAcceptableBrace = True 'Default

        ' The role name joins the purlin and row counters; a negative multiFactor adds the row
        ' count once and any other value adds it twice, so the names differ. With m_PurlinCount 3
        ' and m_RowCount 2 the suffixes are "#932" and "#9322".
        If multiFactor < 0 Then
            'Special brace at the Eave Treat it like last one
            m_DiagonalBraceStadardRole = ConstructRole(DiagonalBraceRoleName & "#9" & m_PurlinCount & m_RowCount, CType(203, eClassType), False)
            EnableBeamAttributes(m_DiagonalBraceStadardRole)
        Else
            m_DiagonalBraceStadardRole = ConstructRole(DiagonalBraceRoleName & "#9" & m_PurlinCount & m_RowCount & m_RowCount, CType(203, eClassType), False)
            EnableBeamAttributes(m_DiagonalBraceStadardRole)
        End If
        WorkingRole = m_DiagonalBraceStadardRole

        'Create System Points
        diagV.setFrom(braceCS.XAxis)
        diagV.Normalize()
        ' The bottom point moves along system X by pitch times multiFactor, so a negative factor
        ' moves it backwards. With a pitch of 50 and a factor of -1, the shift is 50 in the
        ' negative X direction.
        diagV.Multiply(m_DiagonalBrace.HolesPitchX * multiFactor)

        BracePoint1.setFrom(BottomPoint)
        BracePoint1.Add(diagV)
        ' diagV is normalised again so the top-point offset below is scaled from a unit vector,
        ' not from the already scaled bottom offset.
        diagV.Normalize()

        BracePoint2.setFrom(TopPoint)

        ' A middle brace's top point moves settingOut minus the full pitch along X and is raised
        ' by GaugeLine2 along Z. Other braces move settingOut minus half the pitch. With
        ' settingOut 300 and pitch 50, that gives 250 and 275.
        If IsMiddle Then
            diagV.Multiply(settingOut - m_DiagonalBrace.HolesPitchX)
            BracePoint2.Add(diagV)

            diagV.setFrom(SystemCS.ZAxis)
            diagV.Multiply(PurlinData.GaugeLine2)
            BracePoint2.Add(diagV)
        Else
            diagV.Multiply(settingOut - m_DiagonalBrace.HolesPitchX / 2)
            BracePoint2.Add(diagV)
        End If

        angle = 0
        diagV = BracePoint2.Subtract(BracePoint1)

        angle = diagV.GetAngle(SystemCS.XAxis)
        angle = angle * 180 / Math.PI

        workingClass = m_DiagonalBrace.ClassName
        workingSection = m_DiagonalBrace.SectionName

        ' Folding the angle into 0–90 makes the check ignore which way the brace leans; for
        ' example, 120° becomes 60°.
        If angle > 90 Then
            angle = 180 - angle
        End If

        ' An out-of-range brace is still created, with placeholder class and section names, and
        ' the function returns False.
        If angle < MinimumDiagonalBraceAngle OrElse angle > MaximumDiagonalBraceAngle Then
            FoundAcceptableBrace = False
            workingClass = "Talvedex Purlin Cleat"
            workingSection = "MET-Unavailable"
        End If

        ' braceCS2 is reset from braceCS before each bolt, so any change made to it here does not
        ' carry into the bolt coordinate systems.
        Dim braceCS2 As CS3d = New CS3d
        braceCS2.setFrom(braceCS)
        WebBrace = ThisJoint.CreateStraightBeam(workingClass, workingSection, WorkingRole, BracePoint1, BracePoint2, braceCS2)
        WebBrace.Material = Me.DiagonalBraceMaterial
        WebBrace.Coating = Me.DiagonalBraceCoating
        WebBrace.Denotation = Me.DiagonalBraceName
        WebBrace.Note = Me.DiagonalBraceOthers
        If Me.DiagonalBraceCommodity <> "" Then
            WebBrace.ItemNumber = Me.DiagonalBraceCommodity
        End If

        WebBrace.IsMainPart = True
        WebBrace.MainPartPrefix = Me.DiagonalBracePrefix
        WebBrace.Assembly = Me.LotOrPhase
        ResultObjects.Add(WebBrace)


        'Create Shorten Plane at Start
        Dim bracePlane As plane = New plane
        Dim SPoint As Point3d = New Point3d
        'calculate vector
        diagV.setFrom(BracePoint2.Subtract(BracePoint1))
        ' The start cut plane lies ShortenAtStart along the brace from BracePoint1, with its
        ' normal pointing towards the top end.
        diagV.Normalize()
        diagV.Multiply(m_DiagonalBrace.ShortenAtStart)
        'Point
        SPoint.setFrom(BracePoint1)
        SPoint.Add(diagV)
        'Plane
        bracePlane.CreateFromPointAndNormal(SPoint, diagV)
        'Make the Shortening
        endBeamShortening = WebBrace.addBeamShortening(eBeamEnd.eBeamEndStart, bracePlane)
        ResultObjects.Add(endBeamShortening)


        'Create Shorten Plane at End
        'calculate vector
        diagV.setFrom(BracePoint2.Subtract(BracePoint1))
        diagV.Normalize()
        ' The direction is negated so the end plane lies ShortenAtEnd back from BracePoint2,
        ' inside the brace.
        diagV.Multiply(m_DiagonalBrace.ShortenAtEnd * -1)
        'Point
        SPoint.setFrom(BracePoint2)
        SPoint.Add(diagV)
        'Plane
        bracePlane.CreateFromPointAndNormal(SPoint, diagV)
        'Make the Shortening
        endBeamShortening = WebBrace.addBeamShortening(eBeamEnd.eBeamEndEnd, bracePlane)
        ResultObjects.Add(endBeamShortening)


        'Bottom Brace Bolt(s)
        braceCS2.setFrom(braceCS)
        braceCS2.Origin = BracePoint1
        braceCS2.RotateCSAroundX(Math.PI / 2) 'to make bolt X direction perpendicular to diagonal brace
        ' A single bolt (a 1 by 1 pattern) joins the brace to the current purlin; its hole
        ' tolerance of 2 matches the diameter-plus-2 hole drilled below.
        Bolt = ThisJoint.CreateBoltInfinitMid(m_DiagonalBraceBoltsRole, BoltGrade, BoltType, 0, 0, 1, 1, m_DiagonalBrace.BoltsDiameter, braceCS2)
        Bolt.AssemblyLocation = eAssembleLocation.eAssembleStandardDefault
        Bolt.BoltSet = BoltAssembly
        Bolt.SetHoleTolerance(2, True)
        Bolt.BindingLengthAddition = 6
        Dim ObjectsToBeConnectedArr As AstObjectsArr = ThisJoint.CreateObjectsArray
        ObjectsToBeConnectedArr.Add(WebBrace)
        ObjectsToBeConnectedArr.Add(Me.Purlins(m_PurlinCount))
        Bolt.Connect(ObjectsToBeConnectedArr, eAssembleLocation.eAssembleStandardDefault)
        ResultObjects.Add(Bolt)


        Dim HoleRole As Role = ThisJoint.CreateRole("Hole#20")
        'Make hole on purlin for bolt
        Purlin = Me.Purlins(m_PurlinCount)
        ' The purlin hole is centred GaugeLine2 below BracePoint1 along Z and shares the bolt's
        ' rotated axes.
        diagV.setFrom(SystemCS.ZAxis)
        diagV.Normalize()
        diagV.Multiply(PurlinData.GaugeLine2 * -1.0)
        SPoint.setFrom(BracePoint1)
        SPoint.Add(diagV)
        braceCS2.Origin = SPoint
        Hole = Purlin.CreateHolePattern(HoleRole, eHoleType.eRFCircular, ePatternArranger.eRectArr2Pitch, m_DiagonalBrace.BoltsDiameter + 2, eBeamEnd.eBeamEndStart, braceCS2)
        Hole.SetRectangularArrangerInfo(0, 0, 1, 1)
        ResultObjects.Add(Hole)

        ' Only middle braces are bolted at the top. Lowering BracePoint2 by GaugeLine2 cancels the
        ' lift applied to it above, so the hole's height matches the original top point.
        If IsMiddle Then
            'Top Brace Bolt
            braceCS2.setFrom(braceCS)
            braceCS2.Origin = BracePoint2
            ' The quarter turn is opposite to the bottom bolt's, so the top bolt's axes are
            ' rotated the other way.
            braceCS2.RotateCSAroundX(-Math.PI / 2)
            Bolt = ThisJoint.CreateBoltInfinitMid(m_DiagonalBraceBoltsRole, BoltGrade, BoltType, 0, 0, 1, 1, m_DiagonalBrace.BoltsDiameter, braceCS2)
            Bolt.AssemblyLocation = eAssembleLocation.eAssembleStandardDefault
            Bolt.BoltSet = BoltAssembly
            Bolt.SetHoleTolerance(2, True)
            Bolt.BindingLengthAddition = 6
            ObjectsToBeConnectedArr = ThisJoint.CreateObjectsArray
            ObjectsToBeConnectedArr.Add(WebBrace)
            ObjectsToBeConnectedArr.Add(Me.Purlins(m_PurlinCount + 1))
            Bolt.Connect(ObjectsToBeConnectedArr, eAssembleLocation.eAssembleStandardDefault)
            ResultObjects.Add(Bolt)

            'Make hole on 2nd purlin for bolt
            Purlin = Me.Purlins(m_PurlinCount + 1)
            diagV.setFrom(SystemCS.ZAxis)
            diagV.Normalize()
            diagV.Multiply(PurlinData.GaugeLine2 * -1.0)
            SPoint.setFrom(BracePoint2)
            SPoint.Add(diagV)
            braceCS2.Origin = SPoint
            Hole = Purlin.CreateHolePattern(HoleRole, eHoleType.eRFCircular, ePatternArranger.eRectArr2Pitch, m_DiagonalBrace.BoltsDiameter + 2, eBeamEnd.eBeamEndStart, braceCS2)
            Hole.SetRectangularArrangerInfo(0, 0, 1, 1)
            ResultObjects.Add(Hole)

        End If

        ' False means only that the angle check failed; the beam, bolts and holes have still been
        ' added to ResultObjects.
        Return FoundAcceptableBrace
    End Function

#End Region

End Class
