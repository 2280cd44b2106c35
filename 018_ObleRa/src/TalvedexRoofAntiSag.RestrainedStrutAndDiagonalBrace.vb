' Places sag-system members between one pair of adjacent purlins in a roof bay, working in
' SystemCS moved along its X axis by a setting-out distance. The restrained strut and the diagonal
' brace both find their end points by casting a line along the local Y axis onto purlins
' m_PurlinCount and m_PurlinCount + 1, at heights set by PurlinData gauge lines. The strut routine
' builds the member, trims both ends and drills the purlins, adding every created object to
' ResultObjects. The brace routine passes the two found points to CreateSingleBrace.
' GetCleatWebBolt is a standalone lookup for one bolt on a cleat.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class TalvedexRoofAntiSag
    Inherits RoofAntiSagBase1

    ''' <summary>
    ''' Returns the first bolt, anchor bolt or presetting bolt connected to the cleat whose Z axis
    ''' is parallel to the Y axis of the eaves (or ridge-eaves) beam's start system; returns Nothing
    ''' when the cleat has no connections or no bolt matches. If neither beam flag is set, the
    ''' reference is a freshly created CS3d.
    ''' </summary>
    Private Function GetCleatWebBolt(cleat As StraightBeam) As Bolt

        Dim bolt As Bolt = Nothing
        Dim connObjs As AstObjectsArr

        connObjs = cleat.GetConnectedObjects
        If connObjs Is Nothing OrElse connObjs.Count < 1 Then Return bolt

        Dim YAxisCS As New CS3d

        If IsEavesBeam Then
            YAxisCS = EavesBeam.getSysCSStart
        ElseIf IsRidgeEavesBeam Then
            YAxisCS = RidgeEavesBeam.getSysCSStart
        End If

        Dim idx As Integer = 0
        Dim curObj As IAstObject
        Dim curBolt As Bolt
        Dim curBoltCS As New CS3d

        For idx = 0 To connObjs.Count - 1
            curObj = connObjs.Item(idx)

            If curObj.IsKindOf(eClassType.ASTBOLT) OrElse _
               curObj.IsKindOf(eClassType.ANCHORBOLT) OrElse _
               curObj.IsKindOf(eClassType.PRESETTINGBOLT) Then
                curBolt = curObj
                curBoltCS = curBolt.cs
                ' Bolts in other orientations are skipped, so only a bolt facing along the beam's
                ' Y axis is returned.
                If Not curBoltCS.ZAxis.IsParallelWith(YAxisCS.YAxis) Then Continue For
                Return curBolt
            End If
        Next

        Return bolt

    End Function

    ''' <summary>
    ''' Does nothing when SagbarType is "None". A missed purlin aborts the whole rule through
    ''' CancelRuleException.
    ''' </summary>
    Private Sub CreateTalvedexRestrainedStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut)

        If SagbarType = "None" Then Exit Sub

        Dim SagbarCS As New CS3d
        SagbarCS.setFrom(SystemCS)

        Dim Vect As New Vector3d
        Dim PlaceHolder As New Point3d

        Vect.setFrom(SagbarCS.XAxis)
        Vect.Normalize()
        Vect.Multiply(SettingOut)
        PlaceHolder.setFrom(SagbarCS.Origin)
        PlaceHolder.Add(Vect)
        SagbarCS.Origin = PlaceHolder

        Dim GLXY1SagbarZ As New Point3d
        Dim GLXY2SagbarZ As New Point3d
        ' The huge negative Y starts the cast line well outside the roof, so it reaches both
        ' purlins. The Z value puts it midway between the two gauge lines.
        GLXY1SagbarZ.Create(0, -999999999, PurlinData.GaugeLine1 + (PurlinData.GaugeLine2 / 2))
        GLXY1SagbarZ.TransformBy(SagbarCS.Matrix3d)

        Dim Axis As New Axis
        Axis.Direction.setFrom(SagbarCS.YAxis)
        Axis.Origin.setFrom(GLXY1SagbarZ)

        Dim ok As Boolean = False
        Dim Point As New Point3d
        ok = Axis.IntersectWithBeam(Purlins.Item(m_PurlinCount), Point, eBodyContext.eBothAsPhysical, True, False)
        If ok = False Then
            Throw New CancelRuleException
        Else
            GLXY1SagbarZ.setFrom(Point)
        End If


        ok = Axis.IntersectWithBeam(Purlins.Item(m_PurlinCount + 1), Point, eBodyContext.eBothAsPhysical, True, False)
        If ok = False Then
            Throw New CancelRuleException
        Else
            GLXY2SagbarZ.setFrom(Point)
        End If

        Dim StartPoint As New Point3d
        Dim EndPoint As New Point3d

        StartPoint.setFrom(GLXY1SagbarZ)
        ' Start and end are moved half a gauge spacing in opposite directions along Z, so the
        ' strut runs from the upper gauge line of the lower purlin to the lower gauge line of the
        ' upper purlin.
        Vect.setFrom(SagbarCS.ZAxis)
        Vect.Normalize()
        Vect.Multiply(PurlinData.GaugeLine2 / 2)
        StartPoint.Add(Vect)
        EndPoint.setFrom(GLXY2SagbarZ)
        Vect.Multiply(-1)
        EndPoint.Add(Vect)

        ' The role name joins the purlin and row counters, so purlin 2 in row 3 gives
        ' SagbarRoleName & "#123".
        m_SagBarRole = ConstructionHelpers.ConstructRole(SagbarRoleName & "#1" & m_PurlinCount & m_RowCount, eClassType.BEAM, False)

        RoofAntiSagBase1.EnableBeamAttributes(m_SagBarRole)

        Dim Strut As AstSTEELAUTOMATIONLib.StraightBeam
        Strut = ThisJoint.CreateStraightBeam( _
            StrutData.ClassName, _
            StrutData.SectionName, _
            m_SagBarRole, StartPoint, EndPoint, SagbarCS)

        Strut.Material = SagbarMaterial
        Strut.Coating = SagbarCoating
        Strut.Denotation = SagbarName
        Strut.Note = SagbarOthers
        If SagbarCommodity <> "" Then Strut.ItemNumber = SagbarCommodity
        Strut.IsMainPart = True
        Strut.MainPartPrefix = SagbarPrefix
        Strut.Assembly = LotOrPhase

        ResultObjects.Add(Strut)

        Dim CS As New CS3d
        Dim StrutPlane As New plane

        ' Each end gets a cutting plane EndGap along that end's system X axis, with X as its
        ' normal, so the strut stops short of the purlin webs.
        CS = Strut.getSysCSStart
        Vect.setFrom(CS.XAxis)
        Vect.Normalize()
        Vect.Multiply(StrutData.EndGap)
        PlaceHolder.setFrom(CS.Origin)
        PlaceHolder.Add(Vect)
        StrutPlane.CreateFromPointAndNormal(PlaceHolder, CS.XAxis)
        Dim BeamShortening As BeamShortening
        BeamShortening = Strut.addBeamShortening(eBeamEnd.eStartBeam, StrutPlane)
        ResultObjects.Add(BeamShortening)

        CS = Strut.getSysCSEnd
        Vect.setFrom(CS.XAxis)
        Vect.Normalize()
        Vect.Multiply(StrutData.EndGap)
        PlaceHolder.setFrom(CS.Origin)
        PlaceHolder.Add(Vect)
        StrutPlane.CreateFromPointAndNormal(PlaceHolder, CS.XAxis)
        BeamShortening = Strut.addBeamShortening(eBeamEnd.eEndBeam, StrutPlane)
        ResultObjects.Add(BeamShortening)

        ' Resets CS to the moved sag-bar system before it is reused as the hole-pattern frame.
        CS.setFrom(SagbarCS)

        Dim purlin1 As AstSTEELAUTOMATIONLib.StraightBeam
        purlin1 = Purlins.Item(m_PurlinCount)
        Dim Hole As Hole
        Dim HoleRole As Role

        HoleRole = ThisJoint.CreateRole("Hole")

        PlaceHolder.setFrom(GLXY1SagbarZ)
        Dim NoOfRows As Integer = StrutData.HolesIn_Y

        ' At the first purlin next to an eaves beam, the pattern is cut to one row raised by half
        ' a gauge spacing. This is the same offset as StartPoint, so the single row lines up with
        ' the strut end.
        If IsEavesBeam AndAlso m_PurlinCount = 0 Then
            NoOfRows = 1
            Vect.setFrom(SystemCS.ZAxis)
            Vect.Normalize()
            Vect.Multiply(PurlinData.GaugeLine2 / 2)
            PlaceHolder.Add(Vect)
        End If


        CS.Origin = PlaceHolder
        ' The quarter turn about X lays the pattern frame in the purlin web. Holes are 2 larger
        ' than the bolt diameter, with rows spaced GaugeLine2 apart.
        CS.RotateCSAroundX(Math.PI / 2)

        Hole = purlin1.CreateHolePattern(HoleRole, 1, ePatternArranger.eRectangularPatternArranger, _
        StrutData.BoltDiameter + 2, 1, CS)
        Hole.SetRectangularArrangerInfo(StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.HolesIn_X, NoOfRows)
        ResultObjects.Add(Hole)

        ' Holes in the upper purlin are drilled only for the last bay (m_PurlinCount =
        ' NumberOfPurlins - 2), or when m_IsDiagonalBrace marks the bay two purlins up. The bound
        ' check stops that array lookup from going past the last purlin.
        If m_PurlinCount = NumberOfPurlins - 2 OrElse _
            (m_PurlinCount < NumberOfPurlins - 2 AndAlso m_IsDiagonalBrace(m_PurlinCount + 2, m_NumberOfRows) = True) Then
            NoOfRows = StrutData.HolesIn_Y
            CS.setFrom(SagbarCS)
            CS.Origin = GLXY2SagbarZ
            CS.RotateCSAroundX(Math.PI / 2)
            ' Next to a diagonal brace, only the lower row is drilled, shifted down by half a
            ' gauge spacing to match EndPoint.
            If m_PurlinCount < NumberOfPurlins - 2 AndAlso m_IsDiagonalBrace(m_PurlinCount + 2, m_NumberOfRows) = True Then
                NoOfRows = 1
                PlaceHolder.setFrom(GLXY2SagbarZ)
                Vect.setFrom(SagbarCS.ZAxis)
                Vect.Normalize()
                Vect.Multiply(PurlinData.GaugeLine2 / -2)
                PlaceHolder.Add(Vect)

                CS.Origin = PlaceHolder
            End If

            Dim Purlin2 As AstSTEELAUTOMATIONLib.StraightBeam
            Purlin2 = Purlins.Item(m_PurlinCount + 1)

            Dim Hole2 As Hole
            Hole2 = Purlin2.CreateHolePattern(HoleRole, 1, ePatternArranger.eRectangularPatternArranger, _
            StrutData.BoltDiameter + 2, 1, CS)
            Hole2.SetRectangularArrangerInfo(StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.HolesIn_X, NoOfRows)
            ResultObjects.Add(Hole2)
        End If

    End Sub


    ''' <summary>
    ''' Returns True when at least one CreateSingleBrace call reports success. A missed purlin
    ''' throws CancelRuleException instead of returning False.
    ''' </summary>
    Private Function CreateTalvedexDiagonalBrace(ByVal PreSettingOut As Double, ByVal SettingOut As Double, ByVal PostSettingOut As Double) As Boolean

        Dim SagbarCS As New CS3d
        SagbarCS.setFrom(SystemCS)

        Dim Vect As New Vector3d
        Dim PlaceHolder As New Point3d

        Vect.setFrom(SagbarCS.XAxis)
        Vect.Normalize()
        Vect.Multiply(SettingOut)
        PlaceHolder.setFrom(SagbarCS.Origin)
        PlaceHolder.Add(Vect)
        SagbarCS.Origin = PlaceHolder

        Dim GLXY1SagbarZ As New Point3d
        Dim GLXY2SagbarZ As New Point3d

        ' On the lower purlin the cast is made from the +Y side at the upper gauge line. On the
        ' upper purlin it is made from the -Y side, with the direction reversed, at the lower
        ' gauge line. Both heights are shifted by the brace's OffsetZ.
        GLXY1SagbarZ.Create(0, 999999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 + m_DiagonalBrace.OffsetZ)
        GLXY1SagbarZ.TransformBy(SagbarCS.Matrix3d)
        Dim Axis As New Axis
        Axis.Direction.setFrom(SagbarCS.YAxis)
        Axis.Origin.setFrom(GLXY1SagbarZ)

        Dim ok As Boolean = False
        Dim Point As New Point3d

        ok = Axis.IntersectWithBeam(Purlins.Item(m_PurlinCount), Point, eBodyContext.eBothAsPhysical, True, False)
        If ok = False Then
            Throw New CancelRuleException
        Else
            GLXY1SagbarZ.setFrom(Point)
        End If

        GLXY2SagbarZ.Create(0, -999999999, PurlinData.GaugeLine1 + m_DiagonalBrace.OffsetZ)
        GLXY2SagbarZ.TransformBy(SagbarCS.Matrix3d)

        Axis.Direction.setFrom(SagbarCS.YAxis)
        Axis.Direction.Multiply(-1)
        Axis.Origin.setFrom(GLXY2SagbarZ)

        ok = Axis.IntersectWithBeam(Purlins.Item(m_PurlinCount + 1), Point, eBodyContext.eBothAsPhysical, True, False)
        If ok = False Then
            Throw New CancelRuleException
        Else
            GLXY2SagbarZ.setFrom(Point)
        End If

        Dim pre As Boolean = False
        Dim post As Boolean = False
        Dim HasBankBrace As Boolean = False

        ' Rows are split about the middle (m_NumberOfRows + 1) / 2, using floating division. With
        ' 5 rows the middle is 3: m_RowCount 0 and 1 get a pre brace (-1), 3 and 4 get a post
        ' brace (+1), and 2 gets both. With 4 rows the middle is 2.5, so no row gets both.
        If m_RowCount + 1 < (m_NumberOfRows + 1) / 2 Then
            pre = CreateSingleBrace(-1, PreSettingOut, GLXY1SagbarZ, GLXY2SagbarZ, False)
        ElseIf m_RowCount + 1 > (m_NumberOfRows + 1) / 2 Then
            post = CreateSingleBrace(1, PostSettingOut, GLXY1SagbarZ, GLXY2SagbarZ, False)
        Else
            ' With a single row that row is the middle one and gets both braces, but HasBankBrace
            ' stays False.
            If m_NumberOfRows > 1 Then HasBankBrace = True

            pre = CreateSingleBrace(-1, PreSettingOut, GLXY1SagbarZ, GLXY2SagbarZ, HasBankBrace)
            post = CreateSingleBrace(1, PostSettingOut, GLXY1SagbarZ, GLXY2SagbarZ, HasBankBrace)
        End If

        If pre OrElse post Then
            Return True
        Else
            Return False
        End If


    End Function


End Class
