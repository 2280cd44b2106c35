' Builds one cold-rolled restrained strut between purlin m_PurlinCount and the next purlin, placed
' SettingOut along the system X axis. It then trims both ends of the strut and punches matching
' holes in the purlins. The ends are found by casting an axis along local Y at mid-gauge height
' and intersecting it with the two purlins; a miss on either purlin cancels the rule. The strut
' runs diagonally between opposite gauge lines, and the sides swap when RoofSlope exceeds 15. The
' beam, its shortenings and its holes are all appended to ResultObjects, and the fields
' m_PurlinCount, m_RowCount and m_IsDiagonalBrace give the current position.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary.RoofAntiSagBase1
Imports DSCGEOMCOMLib
Imports ASBaseLibrary
Imports System.Math

Partial Public Class ZenreNiaRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

#Region "Functions/Methods"

    Private Sub CreateZenreNiaRestrainedStrut(ByVal SettingOut As Double, ByVal StrutSagBarType As String, ByVal StrutData As ColdRolledStrut) 'Implementation of restrained or lever arm config.
        Dim RestrainedStrutEP1 As Point3d, RestrainedStrutEP2 As Point3d, HolePointOnPurlin As Point3d, RestrainedStrutObj As AstSTEELAUTOMATIONLib.StraightBeam
        Dim MyHole As AstSTEELAUTOMATIONLib.Hole, MyRole As AstSTEELAUTOMATIONLib.Role, IsDiagonalBraceAtNext As Boolean = False
        ' The neighbour diagonal-brace flags are looked up only when the class-level SagbarType,
        ' not the StrutSagBarType argument, is Springfix; the bound check keeps m_PurlinCount + 1
        ' below NumberOfPurlins.
        If SagbarType = "Springfix" And m_PurlinCount < NumberOfPurlins - 1 Then
            If m_IsDiagonalBrace(m_PurlinCount + 1, m_NumberOfRows) = True Then
                IsDiagonalBraceAtNext = True
            End If
        End If
        Dim IsDiagonalBraceAtPrevious As Boolean = False
        ' The previous-side flag reads index m_PurlinCount - 2, and the guard m_PurlinCount > 1
        ' keeps that index at zero or above.
        If SagbarType = "Springfix" And m_PurlinCount > 1 Then
            If m_IsDiagonalBrace(m_PurlinCount - 2, m_NumberOfRows) = True Then
                IsDiagonalBraceAtPrevious = True
            End If
        End If
        ' ProCS is SystemCS with its origin moved SettingOut along X. For example, SettingOut 1500
        ' puts the strut plane 1500 units from the system origin, and every later end point and
        ' hole frame is built in this plane.
        Dim ProCS As New CS3d, StrutDirection As New Vector3d, SettingOutPoint As New Point3d
        ProCS.setFrom(SystemCS)
        StrutDirection.setFrom(ProCS.XAxis)
        StrutDirection.Normalize()
        StrutDirection.Multiply(SettingOut)
        SettingOutPoint.setFrom(ProCS.Origin)
        SettingOutPoint.Add(StrutDirection)
        ProCS.Origin = SettingOutPoint
        ' plane of purlin 1
        HolePointOnPurlin = New Point3d
        Dim ForPurlin2 As New Point3d
        ' The start point lies far down negative local Y, midway between the two gauge lines
        ' (GaugeLine1 40 and GaugeLine2 60 give height 70), so an axis running along +Y from it
        ' crosses the purlins in the strut plane.
        HolePointOnPurlin.Create(0, -999999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2)
        HolePointOnPurlin.TransformBy(ProCS.Matrix3d)
        Dim PurlinaxisObj As New Axis
        PurlinaxisObj.Direction.setFrom(ProCS.YAxis)
        PurlinaxisObj.Origin.setFrom(HolePointOnPurlin)
        Dim HitsPurlin As Boolean = False
        Dim Refpoint As New Point3d
        ' IntersectWithBeam writes the hit point into Refpoint; if it misses, CancelRuleException
        ' is thrown before any object is created.
        HitsPurlin = PurlinaxisObj.IntersectWithBeam(Purlins.Item(m_PurlinCount), Refpoint, AstSTEELAUTOMATIONLib.eBodyContext.eARBITRARY, True, False)
        If HitsPurlin = False Then Throw New CancelRuleException
        HolePointOnPurlin.setFrom(Refpoint)

        Dim Side As Integer = 1
        If RoofSlope > 15 Then Side = -1
        HitsPurlin = PurlinaxisObj.IntersectWithBeam(Purlins.Item(m_PurlinCount + 1), Refpoint, AstSTEELAUTOMATIONLib.eBodyContext.eARBITRARY, True, False)
        If HitsPurlin = False Then Throw New CancelRuleException
        ForPurlin2.setFrom(Refpoint)

        RestrainedStrutEP1 = New Point3d
        RestrainedStrutEP2 = New Point3d

        RestrainedStrutEP1.setFrom(HolePointOnPurlin)
        StrutDirection.setFrom(ProCS.ZAxis)
        StrutDirection.Normalize()
        ' With Side 1 (slope 15 or less) and GaugeLine2 60, EP1 drops 30 to the lower gauge line
        ' of this purlin, and EP2, using the negated vector, rises 30 to the upper gauge line of
        ' the next purlin; steeper roofs swap the two.
        StrutDirection.Multiply((PurlinData.GaugeLine2 / 2) * Side * -1)
        RestrainedStrutEP1.Add(StrutDirection)

        RestrainedStrutEP2.setFrom(ForPurlin2)
        StrutDirection.Multiply(-1)
        RestrainedStrutEP2.Add(StrutDirection)

        ' The role name appends "#1", the purlin counter and the row counter, so purlin 3 in row 2
        ' gives "#132".
        m_SagBarRole = ConstructionHelpers.ConstructRole(SagbarRoleName + "#1" & m_PurlinCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.TYPE_STRAIGHTBEAM, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_SagBarRole)

        RestrainedStrutObj = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_SagBarRole, RestrainedStrutEP1, RestrainedStrutEP2, ProCS)
        RestrainedStrutObj.Material = SagbarMaterial
        RestrainedStrutObj.Coating = SagbarCoating
        RestrainedStrutObj.Denotation = SagbarName
        RestrainedStrutObj.Note = SagbarOthers
        ' An empty commodity leaves ItemNumber as the beam already has it.
        If SagbarCommodity <> "" Then RestrainedStrutObj.ItemNumber = SagbarCommodity

        RestrainedStrutObj.IsMainPart = True
        RestrainedStrutObj.MainPartPrefix = SagbarPrefix
        RestrainedStrutObj.Assembly = LotOrPhase

        ResultObjects.Add(RestrainedStrutObj)

        Dim BeamShortening As AstSTEELAUTOMATIONLib.BeamShortening
        Dim DTPCs3d As New CS3d, DTPPlane As New plane
        DTPCs3d = RestrainedStrutObj.getSysCSStart
        StrutDirection.setFrom(ProCS.YAxis)
        StrutDirection.Normalize()
        ' The start cut plane is normal to the strut's start X axis. For Springfix it sits EndGap
        ' less half the thickness along that axis (EndGap 10 and Thickness 2 give 9). Otherwise
        ' the point moves along local Y by Thickness + EndGap (12), plus 3 more (15) at the first
        ' purlin under a dropped eaves tie.
        If StrutSagBarType = "Springfix" Then
            StrutDirection.setFrom(DTPCs3d.XAxis)
            StrutDirection.Normalize()
            StrutDirection.Multiply(StrutData.EndGap - (PurlinData.Thickness / 2))
            SettingOutPoint.setFrom(DTPCs3d.Origin)
            SettingOutPoint.Add(StrutDirection)
        Else
            If m_PurlinCount = 0 And IsEavesBeam And EavesTieType = "DroppedEavesTie" Then
                StrutDirection.Multiply(PurlinData.Thickness + StrutData.EndGap + 3)
            Else
                StrutDirection.Multiply(PurlinData.Thickness + StrutData.EndGap)
            End If
            SettingOutPoint.setFrom(DTPCs3d.Origin)
            SettingOutPoint.Add(StrutDirection)
        End If
        DTPPlane.CreateFromPointAndNormal(SettingOutPoint, DTPCs3d.XAxis)
        BeamShortening = RestrainedStrutObj.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.eBS_START_END, DTPPlane)
        ResultObjects.Add(BeamShortening)

        DTPCs3d = RestrainedStrutObj.getSysCSEnd
        StrutDirection.setFrom(DTPCs3d.XAxis)
        StrutDirection.Normalize()
        ' At the end cut, Springfix uses EndGap plus half the thickness (11 in the same example),
        ' and other types use EndGap alone.
        If StrutSagBarType = "Springfix" Then
            StrutDirection.Multiply(StrutData.EndGap + (PurlinData.Thickness / 2))
            SettingOutPoint.setFrom(DTPCs3d.Origin)
            SettingOutPoint.Add(StrutDirection)
            DTPPlane.CreateFromPointAndNormal(SettingOutPoint, DTPCs3d.XAxis)
            BeamShortening = RestrainedStrutObj.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.eBS_END_END, DTPPlane)
            ResultObjects.Add(BeamShortening)
        Else
            StrutDirection.Multiply(StrutData.EndGap)
            SettingOutPoint.setFrom(DTPCs3d.Origin)
            SettingOutPoint.Add(StrutDirection)
            DTPPlane.CreateFromPointAndNormal(SettingOutPoint, DTPCs3d.XAxis)
            BeamShortening = RestrainedStrutObj.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.eBS_END_END, DTPPlane)
            ResultObjects.Add(BeamShortening)
        End If

        ' The hole frame restarts from ProCS, so the holes follow the strut plane rather than the
        ' beam's end system.
        DTPCs3d.setFrom(ProCS)

        'Purlin hole
        Dim myHPY As Integer
        Dim PurlinObj As AstSTEELAUTOMATIONLib.StraightBeam = Purlins.Item(m_PurlinCount)
        MyRole = ThisJoint.CreateRole("Hole")
        SettingOutPoint.setFrom(HolePointOnPurlin)
        myHPY = StrutData.HolesIn_Y

        ' In these edge cases only one hole row is made, shifted half of GaugeLine2 onto the gauge
        ' line where EP1 sits. SystemCS.ZAxis points the same way as ProCS.ZAxis because only the
        ' origin was moved, and the sign follows the same slope rule as Side.
        If (IsEavesBeam And m_PurlinCount = 0) Or (m_PurlinCount = 1 And IsEavesBeam And EavesTieType = "DroppedEavesTie") Or IsDiagonalBraceAtNext Or IsDiagonalBraceAtPrevious Or (m_PurlinCount = NumberOfPurlins - 2 And IsRidgeEavesBeam = True And IsRidgeHotRolled = True) Then
            myHPY = 1
            StrutDirection.setFrom(SystemCS.ZAxis)
            StrutDirection.Normalize()
            StrutDirection.Multiply(PurlinData.GaugeLine2 / -2)
            If RoofSlope > 15 Then StrutDirection.Multiply(-1)
            SettingOutPoint.Add(StrutDirection)
        End If

        DTPCs3d.Origin = SettingOutPoint
        ' A quarter turn about X brings the frame's Z axis onto the local Y line of the strut. The
        ' clearance diameter is BoltDiameter + 2 (12 gives 14), and rows are spaced by GaugeLine2,
        ' so a pattern with two rows spans both gauge lines.
        DTPCs3d.RotateCSAroundX(PI / 2)
        MyHole = PurlinObj.CreateHolePattern(MyRole, AstSTEELAUTOMATIONLib.eHoleType.eNORMAL, AstSTEELAUTOMATIONLib.ePatternArranger.eHOLE_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.eBS_START_END, DTPCs3d)
        MyHole.SetRectangularArrangerInfo(StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.HolesIn_X, myHPY)
        ResultObjects.Add(MyHole)

        ' This condition is contained in the one above, so StrutDirection still holds the
        ' half-gauge offset. Multiplying it by -2 moves the second hole onto the opposite gauge
        ' line, 60 away when GaugeLine2 is 60.
        If IsDiagonalBraceAtNext Or IsDiagonalBraceAtPrevious Or (m_PurlinCount = NumberOfPurlins - 2 And IsRidgeEavesBeam = True And IsRidgeHotRolled = True) Then
            Dim PreviousPurlinDepth As Double
            ' The value named PreviousPurlinDepth holds a bolt diameter, taken from the adjacent
            ' brace's strut data when the previous row has a diagonal brace.
            If IsDiagonalBraceAtPrevious Then
                PreviousPurlinDepth = m_AdjDbStrutData.BoltDiameter
            Else
                PreviousPurlinDepth = m_StrutData.BoltDiameter
            End If
            SettingOutPoint.setFrom(DTPCs3d.Origin)
            StrutDirection.Multiply(-1 * 2)
            SettingOutPoint.Add(StrutDirection)
            DTPCs3d.Origin = SettingOutPoint
            Dim MyHole2 As AstSTEELAUTOMATIONLib.Hole = PurlinObj.CreateHolePattern(MyRole, AstSTEELAUTOMATIONLib.eHoleType.eNORMAL, AstSTEELAUTOMATIONLib.ePatternArranger.eHOLE_RECTANGULAR_ARRANGER, PreviousPurlinDepth + 2, AstSTEELAUTOMATIONLib.eBeamEnd.eBS_START_END, DTPCs3d)
            MyHole2.SetRectangularArrangerInfo(StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.HolesIn_X, myHPY)
            ResultObjects.Add(MyHole2)
        End If

        'Diagonal Strut: For the last row on the strut side the hole is vertical otherwise it is horizontal
        If m_PurlinCount = NumberOfPurlins - 2 OrElse m_IsDiagonalBrace(m_PurlinCount + 1, m_NumberOfRows) = True OrElse (m_PurlinCount = 0 And IsEavesBeam And EavesTieType = "DroppedEavesTie") Then
            myHPY = StrutData.HolesIn_Y
            DTPCs3d.setFrom(ProCS)
            DTPCs3d.Origin = ForPurlin2
            DTPCs3d.RotateCSAroundX(PI / 2)
            ' The single row moves half of GaugeLine2 up when slope is 15 or less, the same offset
            ' EP2 received, so the hole lands where the strut's far end meets the next purlin.
            If m_IsDiagonalBrace(m_PurlinCount + 1, m_NumberOfRows) = True Or (m_PurlinCount = 0 And IsEavesBeam And EavesTieType = "DroppedEavesTie") Then
                myHPY = 1
                SettingOutPoint.setFrom(ForPurlin2)
                StrutDirection.setFrom(ProCS.ZAxis)
                StrutDirection.Normalize()
                StrutDirection.Multiply(PurlinData.GaugeLine2 / 2)
                If RoofSlope > 15 Then StrutDirection.Multiply(-1)
                SettingOutPoint.Add(StrutDirection)
                DTPCs3d.Origin = SettingOutPoint
            End If
            Dim N4 As AstSTEELAUTOMATIONLib.StraightBeam
            N4 = Purlins.Item(m_PurlinCount + 1)
            Dim MyHole3 As AstSTEELAUTOMATIONLib.Hole = N4.CreateHolePattern(MyRole, AstSTEELAUTOMATIONLib.eHoleType.eNORMAL, AstSTEELAUTOMATIONLib.ePatternArranger.eHOLE_RECTANGULAR_ARRANGER, StrutData.BoltDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.eBS_START_END, DTPCs3d)
            MyHole3.SetRectangularArrangerInfo(StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.HolesIn_X, myHPY)
            ResultObjects.Add(MyHole3)
        End If
    End Sub
#End Region

End Class
