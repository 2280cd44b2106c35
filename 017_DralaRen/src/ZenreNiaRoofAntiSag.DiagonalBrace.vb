' Places diagonal braces between two neighbouring purlins and bolts each brace to one of them. A
' helper finds a cleat's web bolt and reports where it sits along the system X axis.
' CreateZenreNiaDiagonalBrace shifts a copy of SystemCS along X by the setting-out. It then finds
' one anchor point on Purlins(m_PurlinCount) and one on Purlins(m_PurlinCount + 1), and calls
' CreateSingleBrace once or twice, depending on which half of the rows m_RowCount falls in.
' CreateSingleBrace builds the beam, its two end shortenings and one bolt, adds each to
' ResultObjects, and reports whether the brace angle stayed in range. Both methods read shared
' state (SystemCS, Purlins, m_PurlinCount, m_RowCount, m_DiagonalBrace) that must be set before
' they are called.
Imports System.Math
Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports ASBaseLibrary.AsSessionModule
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class ZenreNiaRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "DiagonalBrace"
    '-----------------------------------------------------------------------------------------------------------------
    '   This Section contains the input data and processing necessary to add 
    '   a Diagonal Brace to alleviate PURLIN sag in high TENSION regions.
    '-----------------------------------------------------------------------------------------------------------------
    '   Create an Diagonal Brace to the right and left of each Purlin starting at the center line of the building.
    '   If the building has an even number of rows, then there should be one brace on both sides of the center line.
    '   In each pair of Diagonal Bracees, only one Diagonal Brace will be in high TENSION.
    '   The HIGH TENSION Diagonal Brace will always be the one farthest from the 
    '   end of the building and spans the gap from one Purlin to the other.
    '-----------------------------------------------------------------------------------------------------------------

    Private Function GetSideRailCleatDistToSysCS(ByVal cleat As StraightBeam, ByVal eBeam As StraightBeam) As Double
        ' Returns the X coordinate, in SystemCS local terms, of the bolt joining the cleat to
        ' eBeam. If there is no such bolt, the user is warned and the rule is cancelled instead of
        ' a value being returned.
        Dim bolt As Bolt = GetCleatWebBolt(cleat, eBeam)
        If bolt Is Nothing Then
            MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation, ApplicationTitle)
            Throw New CancelRuleException
        End If
        Dim pnt As New Point3d
        pnt = bolt.cs.Origin
        ' The inverse system matrix maps the world-space bolt origin into SystemCS, so x is the
        ' distance from the system origin along its X axis.
        pnt.TransformBy(SystemCS.Matrix3d.Inverse)
        Return pnt.x
    End Function

    ''' <summary>
    ''' Scans the cleat's connected objects and returns the first bolt, bolt array or anchor bolt
    ''' whose Z axis is parallel to the Y axis of eBeam's start system CS. Returns Nothing when the
    ''' cleat has no connections or none of them match.
    ''' </summary>
    Private Function GetCleatWebBolt(ByVal cleat As StraightBeam, ByVal eBeam As StraightBeam) As Bolt
        Dim bolt As Bolt
        Dim connectedObjects As AstObjectsArr
        connectedObjects = cleat.GetConnectedObjects
        If connectedObjects Is Nothing OrElse connectedObjects.Count < 1 Then
            Return Nothing
        End If
        Dim eBeamCS As New CS3d
        eBeamCS = eBeam.getSysCSStart
        Dim i As Integer = 0
        Dim tempCS As New CS3d
        For i = 0 To connectedObjects.Count - 1
            Dim tempObj As IAstObject = connectedObjects(i)
            ' Objects that are none of the three bolt kinds are skipped before the cast below.
            If Not tempObj.IsKindOf(eClassType.ACTSTRUCTS_BOLTS_CLASS) AndAlso
                        Not tempObj.IsKindOf(eClassType.ACTSTRUCTS_BOLTSARRAY_CLASS) AndAlso
                         Not tempObj.IsKindOf(eClassType.ACTSTRUCTS_ANCHORBOLT_CLASS) Then
                Continue For
            End If
            bolt = tempObj
            tempCS.setFrom(bolt.cs)
            ' This is a parallel test only, so a bolt pointing either way along eBeam's Y axis
            ' qualifies, and the first one in list order wins.
            If tempCS.ZAxis.IsParallelWith(eBeamCS.YAxis) Then
                'This is the Cleat connection Bolt, this is the bolt we'll be using for the Distance
                Return bolt
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True when at least one brace it created passed the angle check, and False when every
    ''' created brace failed it. A missed purlin intersection cancels the rule instead of returning.
    ''' </summary>
    Private Function CreateZenreNiaDiagonalBrace(ByVal PreSettingOut As Double, ByVal SettingOut As Double, ByVal PostSettingOut As Double) As Boolean

        ' A working copy is used so that moving its origin leaves the shared SystemCS unchanged.
        Dim systemCSForDiagonal As New CS3d
        systemCSForDiagonal.setFrom(SystemCS)

        Dim XAxisVector As New Vector3d
        Dim midPoint As New Point3d
        XAxisVector.setFrom(systemCSForDiagonal.XAxis)
        XAxisVector.Normalize()
        XAxisVector.Multiply(SettingOut)
        midPoint.setFrom(systemCSForDiagonal.Origin)
        midPoint.Add(XAxisVector)
        systemCSForDiagonal.Origin = midPoint

        Dim basePoint As New Point3d
        Dim lowestCell As New Point3d
        ' Starts at local Y 999999999, at the gauge-line height plus the brace Z offset, and casts
        ' along the Y axis to hit Purlins(m_PurlinCount) at that height.
        basePoint.Create(0, 999999999, PurlinData.GaugeLine1 + m_DiagonalBrace.OffsetZ)
        basePoint.TransformBy(systemCSForDiagonal.Matrix3d)
        Dim uppAxis As New Axis
        uppAxis.Direction.setFrom(systemCSForDiagonal.YAxis)
        uppAxis.Origin.setFrom(basePoint)
        Dim bAxisMeetIt As Boolean = False
        Dim onPurlin As New Point3d
        bAxisMeetIt = uppAxis.IntersectWithBeam(Purlins(m_PurlinCount), onPurlin,
                                                eBodyContext.eBodyContext_kShape, True, False)
        ' No hit on the purlin shape means there is no anchor point, so the rule is cancelled.
        If Not bAxisMeetIt Then
            Throw New CancelRuleException
        End If

        basePoint.setFrom(onPurlin)

        ' Same height, but starting from local Y -999999999 and casting along -Y against the next
        ' purlin, Purlins(m_PurlinCount + 1).
        lowestCell.Create(0, -999999999, PurlinData.GaugeLine1 + m_DiagonalBrace.OffsetZ)
        lowestCell.TransformBy(systemCSForDiagonal.Matrix3d)
        uppAxis.Direction.setFrom(systemCSForDiagonal.YAxis)
        uppAxis.Direction.Multiply(-1)
        uppAxis.Origin.setFrom(lowestCell)
        bAxisMeetIt = uppAxis.IntersectWithBeam(Purlins(m_PurlinCount + 1), onPurlin,
                                                eBodyContext.eBodyContext_kShape, True, False)
        If Not bAxisMeetIt Then
            Throw New CancelRuleException
        End If

        lowestCell.setFrom(onPurlin)

        Dim preBrace As Boolean = False
        Dim postBrace As Boolean = False

        ' "/" is floating division, so the middle is (m_NumberOfRows + 1) / 2. With 5 rows the
        ' middle is 3: row indexes 0 and 1 get a pre brace only, 2 gets both, and 3 and 4 get a
        ' post brace only. With 4 rows the middle is 2.5, so no row gets both.
        If m_RowCount + 1 < (m_NumberOfRows + 1) / 2 Then
            preBrace = CreateSingleBrace(-1, PreSettingOut, basePoint, lowestCell)
        ElseIf m_RowCount + 1 > (m_NumberOfRows + 1) / 2 Then
            postBrace = CreateSingleBrace(1, PostSettingOut, basePoint, lowestCell)
        Else
            preBrace = CreateSingleBrace(-1, PreSettingOut, basePoint, lowestCell)
            postBrace = CreateSingleBrace(1, PostSettingOut, basePoint, lowestCell)
        End If

        ' Both calls have already run, so this only combines their angle results.
        If preBrace Or postBrace Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' multiFactor -1 builds the brace on the negative X side and +1 on the positive side.
    ''' settingOut sets how far the top end sits along X from TopPoint. The brace is always created;
    ''' the return value only says whether its angle was within limits.
    ''' </summary>
    Private Function CreateSingleBrace(ByVal multiFactor As Double, ByVal settingOut As Double,
                                       ByVal BottomPoint As Point3d, ByVal TopPoint As Point3d) As Boolean
        Dim angleIsOK As Boolean = True
        Dim newOffset As New Vector3d
        Dim systemCSforBrace As New CS3d
        systemCSforBrace.setFrom(SystemCS)
        Dim location1 As New Point3d
        Dim location2 As New Point3d
        Dim DiagonalBraceRole As Role
        ' Any value other than "Standard" takes the heavy role, material and naming settings.
        If DiagonalBraceType = "Standard" Then
            If multiFactor < 0 Then
                m_DiagonalBraceStadardRole = ConstructRole(DiagonalBraceRoleName & "#9" & m_PurlinCount & m_RowCount,
                                eClassType.ACTSTRUCTS_ROLE_CLASS, False)
                EnableBeamAttributes(m_DiagonalBraceStadardRole)
            Else
                ' Appending m_RowCount a second time keeps the positive-side role name apart from
                ' the negative-side one for the same purlin and row; e.g. purlin 1, row 2 gives
                ' "#912" and "#9122".
                m_DiagonalBraceStadardRole = ConstructRole(DiagonalBraceRoleName & "#9" & m_PurlinCount & m_RowCount &
                    m_RowCount,
                                eClassType.ACTSTRUCTS_ROLE_CLASS, False)
                EnableBeamAttributes(m_DiagonalBraceStadardRole)
            End If
            DiagonalBraceRole = m_DiagonalBraceStadardRole
        Else
            If multiFactor < 0 Then
                m_DiagonalBraceHeavyRole = ConstructRole(DiagonalBraceHeaRoleName & "#10" & m_PurlinCount & m_RowCount,
                                eClassType.ACTSTRUCTS_ROLE_CLASS, False)
                EnableBeamAttributes(m_DiagonalBraceHeavyRole)
            Else
                m_DiagonalBraceHeavyRole = ConstructRole(DiagonalBraceHeaRoleName & "#10" & m_PurlinCount & m_RowCount & m_RowCount,
                                eClassType.ACTSTRUCTS_ROLE_CLASS, False)
                EnableBeamAttributes(m_DiagonalBraceHeavyRole)
            End If
            DiagonalBraceRole = m_DiagonalBraceHeavyRole
        End If
        'location1 is on the Bottom Side
        newOffset.setFrom(systemCSforBrace.XAxis)
        newOffset.Normalize()
        ' location1 = BottomPoint + HolesPitchX * multiFactor along X; e.g. a pitch of 60 with
        ' multiFactor -1 moves it 60 toward -X.
        newOffset.Multiply(m_DiagonalBrace.HolesPitchX * multiFactor)
        location1.setFrom(BottomPoint)
        location1.Add(newOffset)
        'location2 is on the Top Side
        newOffset.Normalize()
        ' Renormalising keeps the sign of multiFactor, so the top end moves settingOut -
        ' HolesPitchX / 2 in the same direction. With settingOut 1000 and pitch 60, that is 970
        ' toward -X for the negative side.
        newOffset.Multiply(settingOut - m_DiagonalBrace.HolesPitchX / 2)
        location2.setFrom(TopPoint)
        location2.Add(newOffset)

        'Check The Angle of the Beam.
        Dim checkBeamAngle As Double = 0.0
        newOffset = location2.Subtract(location1)
        checkBeamAngle = newOffset.GetAngle(SystemCS.XAxis)
        ' The angle to the system X axis is converted from radians to degrees and folded into 0 to
        ' 90, so 120 becomes 60 and a brace reads the same in either direction.
        checkBeamAngle = checkBeamAngle * 180.0 / PI
        If checkBeamAngle > 90.0 Then
            checkBeamAngle = 180.0 - checkBeamAngle
        End If
        Dim ClassNameDiagonalCleat As String = m_DiagonalBrace.ClassName
        Dim SectionNameDiagonalCleat As String = m_DiagonalBrace.SectionName
        ' Out-of-range angles still produce a beam, but it uses the fixed class and section names
        ' below instead of the configured ones, and the method returns False.
        If checkBeamAngle < MinimumDiagonalBraceAngle OrElse checkBeamAngle > MaximumDiagonalBraceAngle Then
            angleIsOK = False
            ClassNameDiagonalCleat = "ZenreNia Purlin Rafter Cleat"
            SectionNameDiagonalCleat = "HIS-Unavailable"
        End If

        'create the Diagonal Brace
        Dim diagonalBraceBeam As StraightBeam
        diagonalBraceBeam = thisJoint.CreateStraightBeam(ClassNameDiagonalCleat, SectionNameDiagonalCleat, DiagonalBraceRole,
                                                                            location1, location2, systemCSforBrace)

        If DiagonalBraceType = "Standard" Then
            diagonalBraceBeam.Material = DiagonalBraceMaterial
            diagonalBraceBeam.Coating = DiagonalBraceCoating
            diagonalBraceBeam.Denotation = DiagonalBraceName
            diagonalBraceBeam.Note = DiagonalBraceOthers
            ' An empty commodity leaves the beam's item number untouched.
            If DiagonalBraceCommodity <> "" Then
                diagonalBraceBeam.ItemNumber = DiagonalBraceCommodity
            End If
            diagonalBraceBeam.IsMainPart = True
            diagonalBraceBeam.MainPartPrefix = DiagonalBracePrefix
        Else
            diagonalBraceBeam.Material = DiagonalBraceHeaMaterial
            diagonalBraceBeam.Coating = DiagonalBraceHeaCoating
            diagonalBraceBeam.Denotation = DiagonalBraceHeaName
            diagonalBraceBeam.Note = DiagonalBraceHeaOthers
            If DiagonalBraceHeaCommodity <> "" Then
                diagonalBraceBeam.ItemNumber = DiagonalBraceHeaCommodity
            End If
            diagonalBraceBeam.IsMainPart = True
            diagonalBraceBeam.MainPartPrefix = DiagonalBraceHeaPrefix
        End If

        diagonalBraceBeam.Assembly = LotOrPhase

        ' Every created part goes into ResultObjects: the beam here, then both shortenings and the
        ' bolt.
        ResultObjects.Add(diagonalBraceBeam)
        'Shorten the Brace
        Dim braceShortA As BeamShortening
        Dim braceShortB As BeamShortening
        Dim shorteningPlane As New plane
        Dim shorteningLocation As New Point3d
        newOffset.setFrom(location2.Subtract(location1))
        newOffset.Normalize()
        ' The start cut plane lies ShortenAtStart along the brace from location1, with the brace
        ' direction as its normal.
        newOffset.Multiply(m_DiagonalBrace.ShortenAtStart)
        shorteningLocation.setFrom(location1)
        shorteningLocation.Add(newOffset)
        shorteningPlane.CreateFromPointAndNormal(shorteningLocation, newOffset)
        braceShortA = diagonalBraceBeam.addBeamShortening(eBeamEnd.eBeamEnd_kStart, shorteningPlane)
        ResultObjects.Add(braceShortA)

        ' newOffset was scaled for the start cut, so the end cut takes the brace's direction again.
        newOffset.setFrom(location2.Subtract(location1))
        newOffset.Normalize()
        ' Negated so the end plane sits ShortenAtEnd back from location2 toward the start, with
        ' its normal pointing back along the brace.
        newOffset.Multiply(m_DiagonalBrace.ShortenAtEnd * -1)
        shorteningLocation.setFrom(location2)
        shorteningLocation.Add(newOffset)
        shorteningPlane.CreateFromPointAndNormal(shorteningLocation, newOffset)
        braceShortB = diagonalBraceBeam.addBeamShortening(eBeamEnd.eBeamEnd_kEnd, shorteningPlane)
        ResultObjects.Add(braceShortB)

        ' Bolts
        '*****************************************
        systemCSforBrace.Origin = location1
        ' The bolt CS is centred on the bottom end and turned a quarter turn about its X axis
        ' before the bolt is created from it.
        systemCSforBrace.RotateCSAroundX(PI / 2)

        Dim tmpBoltArray As AstObjectsArr
        Dim Bolt1 As Bolt
        Bolt1 = thisJoint.CreateBoltInfinitMid(m_DiagonalBraceBoltsRole, BoltGrade, BoltType, 0, 0, 1.0, 1.0,
                                               m_DiagonalBrace.BoltsDiameter, systemCSforBrace)
        Bolt1.AssemblyLocation = eAssembleLocation.eAssembleLocation_kMainPart
        Bolt1.BoltSet = BoltAssembly
        Bolt1.SetHoleTolerance(2, True)

        Bolt1.BindingLengthAddition = 6
        tmpBoltArray = thisJoint.CreateObjectsArray
        tmpBoltArray.Add(diagonalBraceBeam)
        ' Only the brace and Purlins(m_PurlinCount) are bolted, at location1; the end on the next
        ' purlin gets no bolt here.
        tmpBoltArray.Add(Purlins(m_PurlinCount))

        Bolt1.Connect(tmpBoltArray, eAssembleLocation.eAssembleLocation_kMainPart)
        ResultObjects.Add(Bolt1)

        ' This is the angle result only; the beam, cuts and bolt are already in ResultObjects
        ' whichever value is returned.
        Return angleIsOK
    End Function
#End Region


End Class
