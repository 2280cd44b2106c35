' Builds one vertical rail between two horizontal beams of a side wall. It also creates the two
' end cleats that carry the rail, their notches, and the bolts, holes and optional weld that join
' them, and adds every created object to ResultObjects. An axis along the Y axis of a frame
' shifted SettingOut along SystemCS's X axis is intersected with the rail at m_RailCount and with
' the beam above it (the next rail, or EavesBeam for an eaves hanger); every later point is
' derived from those two hits. Flange checks on both beams set IsLRT and IsHRT, which pick cleat
' sections, shortening amounts, notches and hole rows. State is shared with other calls through
' m_RailCount, m_RowCount, SideRailFlushWeb (which this method may downgrade) and
' m_StrutFixingBolts, where the bolt at the upper beam is stored at index m_RailCount + 1 for
' reuse.
#Region "Imports"


Imports JalreVan.mdlJalreVan

Imports ASBaseLibrary
Imports ASBaseLibrary.mdlCore
Imports ASBaseLibrary.UserControls
Imports ASBaseLibrary.Views
Imports ASBaseLibrary.mdlUtils
Imports ASBaseLibrary.mdlComSvc
Imports ASBaseLibrary.Models
Imports ASBaseLibrary.InputFiles
Imports ASBaseLibrary.CreateASObjects
Imports ASBaseLibrary.Phases
Imports ASBaseLibrary.TreeNodes
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.ConstructionRules
Imports ASBaseLibrary.Analysis
Imports ASBaseLibrary.Number

Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports System.IO
Imports System.Linq.Enumerable
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Imports AstSTEELAUTOMATIONLib

#End Region

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

#Region "Methods"

    ''' <summary>
    ''' Creates the rail for the current m_RailCount and m_RowCount. IsWide switches the role name
    ''' and skips the flange-width shift of the rail axis. IsEavesHanger makes the upper beam
    ''' EavesBeam and replaces the upper cleat and its bolts with a ridge-cleat arrangement. Throws
    ''' CancelRuleException when the axis misses either beam.
    ''' </summary>
    Private Sub CreateUltraSideVerticalRail(ByVal SettingOut As Double, _
                                    ByVal StrutData As ColdRolledStrut, _
                             Optional ByVal IsWide As Boolean = False, _
                             Optional ByVal IsEavesHanger As Boolean = False)

        ' Starts as Nothing because only some branches near the end assign it; it is added to
        ' ResultObjects only when set.
        Dim WebPatternHole As Hole = Nothing
        Dim FirstPoint, SecondPoint As Point3d
        Dim WeldCntArr As AstObjectsArr
        Dim UpperPoint As Point3d
        Dim BN_StrutBolt As StraightBeam
        Dim SubBeam As StraightBeam
        Dim _SubBeam As StraightBeam
        Dim oVertRail As StraightBeam
        Dim UpperBeam As StraightBeam

        '********************************************
        'Beam Shortening Related
        '********************************************
        Dim SubBeamShortening As BeamShortening
        Dim SideBeamShortening As BeamShortening
        Dim RailTickness As Double
        Dim HoleLabel As Role
        Dim VR_StartConnectionRole As Role
        Dim SystemVector As Vector3d
        Dim IsLRT, IsHRT As Boolean
        Dim _3DPoint As Point3d
        Dim VerticalCleat_PointArr As Point3dArray
        Dim OnPoint, MidPoint, UpPoint, DBPoint As Point3d
        Dim IsPointFound As Boolean
        Dim RailAxis As Axis
        Dim CleatCS As CS3d
        Dim IP As plane
        Dim BoltsNum_y As Integer
        Dim FixingBolt As Bolt
        Dim oVRWeld As Weld

        ' Working frame for the whole method: a copy of SystemCS with the same axes, its origin
        ' moved SettingOut along its own X axis. For example, SettingOut 1500 puts the rail 1500
        ' along X from SystemCS's origin.
        Dim VerticalRailCS As CS3d = New CS3d
        VerticalRailCS.setFrom(SystemCS)
        SystemVector = New Vector3d
        _3DPoint = New Point3d

        SystemVector.setFrom(VerticalRailCS.XAxis)
        SystemVector.Normalize()
        SystemVector.Multiply(SettingOut)

        _3DPoint.setFrom(VerticalRailCS.Origin)
        _3DPoint.Add(SystemVector)
        VerticalRailCS.Origin = _3DPoint

        UpperPoint = New Point3d
        Dim LowerPoint As Point3d = New Point3d

        ' BN_StrutBolt is the rail at index m_RailCount. For a side-rail call
        ' SideRails(m_RailCount + 1) must exist, because it becomes UpperBeam.
        BN_StrutBolt = SideRails(m_RailCount)

        If (IsEavesHanger) Then
            UpperBeam = EavesBeam
            ' The axis origin is given in VerticalRailCS local coordinates and transformed to
            ' world below. For an eaves hanger its Z is GaugeLine1 + GaugeLine2, reduced later by
            ' GaugeLine2 / 2.
            UpperPoint.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        Else
            UpperBeam = SideRails(m_RailCount + 1)
            ' For a side rail the local Z is GaugeLine1 + GaugeLine2 / 2, e.g. 50 + 40 / 2 = 70.
            UpperPoint.Create(0, -999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        End If

        UpperPoint.TransformBy(VerticalRailCS.Matrix3d)

        RailAxis = New Axis()
        RailAxis.Direction.setFrom(VerticalRailCS.YAxis)
        RailAxis.Origin.setFrom(UpperPoint)
        IsPointFound = False
        Dim RailInterPoint As Point3d = New Point3d

        ' UpperPoint takes the hit on BN_StrutBolt, and LowerPoint takes the hit on UpperBeam. All
        ' cleat, bolt and rail positions are measured from these two points.
        IsPointFound = RailAxis.IntersectWithBeam(BN_StrutBolt, RailInterPoint, 0, True, False)

        If Not IsPointFound Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        UpperPoint.setFrom(RailInterPoint)
        IsPointFound = RailAxis.IntersectWithBeam(UpperBeam, RailInterPoint, 0, True, False)

        If Not IsPointFound Then
            Throw New CancelRuleException("No intersection point was found.")
        End If

        LowerPoint.setFrom(RailInterPoint)

        ' Moving both points by -GaugeLine2 / 2 along Z brings the eaves-hanger offset back to the
        ' side-rail value: with 50 and 40, 90 - 20 = 70 = 50 + 40 / 2.
        If (IsEavesHanger) Then
            SystemVector.setFrom(VerticalRailCS.ZAxis)
            SystemVector.Normalize()
            SystemVector.Multiply(RailData.GaugeLine2 / -2)
            UpperPoint.Add(SystemVector)
            LowerPoint.Add(SystemVector)
        End If

        ' IsLRT defaults to False and IsHRT to True. The check distance below is Height -
        ' GaugeLine1 - GaugeLine2 / 2 - 3, e.g. 200 - 50 - 20 - 3 = 127 for a 200-high rail.
        IsLRT = False
        IsHRT = True

        ' IsLRT becomes True when CheckRailFlange returns False for BN_StrutBolt at LowerPoint.
        If Not CheckRailFlange(VerticalRailCS, BN_StrutBolt, LowerPoint, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) Then
            IsLRT = True
        End If

        ' OrElse skips the check for an eaves hanger and clears IsHRT outright. Otherwise IsHRT
        ' stays True only when CheckRailFlange returns False for UpperBeam at UpperPoint, so both
        ' flags are True exactly when their beam's check fails.
        If IsEavesHanger OrElse _
           CheckRailFlange(VerticalRailCS, UpperBeam, UpperPoint, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) Then

            IsHRT = False

        End If

        ' First rail: with IsLRT and a bottom flush web, UpperPoint moves 5 along +Y. Otherwise
        ' the bottom part of SideRailFlushWeb is dropped (Both becomes Top, Bottom becomes None).
        ' The member itself is rewritten, so bolt choices later in this call and in later calls
        ' see the reduced value.
        If m_RailCount = 0 Then

            If IsLRT Then

                If Me.SideRailFlushWeb = "Both" OrElse Me.SideRailFlushWeb = "Bottom" Then

                    SystemVector.setFrom(VerticalRailCS.YAxis)
                    SystemVector.Normalize()

                    SystemVector.Multiply(5)
                    UpperPoint.Add(SystemVector)

                End If

            Else

                If Me.SideRailFlushWeb = "Both" Then
                    Me.SideRailFlushWeb = "Top"

                ElseIf Me.SideRailFlushWeb = "Bottom" Then
                    Me.SideRailFlushWeb = "None"
                End If

            End If

        End If
        ' Last pair (m_RailCount = NumberOfRails - 2): when IsHRT holds and IsEavesBeam and
        ' SideRailSupportHanger are not both True, LowerPoint moves 5 along -Y and the GoTo skips
        ' the downgrade. Otherwise the top part of SideRailFlushWeb is dropped (Both becomes
        ' Bottom, Top becomes None). With NumberOfRails = 2 this block and the one above both run
        ' for rail 0.
        If m_RailCount = (NumberOfRails - 2) Then
            If IsHRT Then
                If Not IsEavesBeam OrElse Not SideRailSupportHanger Then
                    SystemVector.setFrom(VerticalRailCS.YAxis)
                    SystemVector.Normalize()

                    SystemVector.Multiply(-5)
                    LowerPoint.Add(SystemVector)
                    GoTo SetPoints
                End If
            End If

            If Me.SideRailFlushWeb = "Both" Then
                Me.SideRailFlushWeb = "Bottom"

            ElseIf Me.SideRailFlushWeb = "Top" Then
                Me.SideRailFlushWeb = "None"
            End If
        End If
SetPoints:

        OnPoint = New Point3d
        UpPoint = New Point3d
        MidPoint = New Point3d
        DBPoint = New Point3d

        VerticalCleat_PointArr = New Point3dArray

        ' One role is shared by every contour notch created below.
        VR_StartConnectionRole = ConstructRole("Not_Visible", _
                                eClassType.grComplexSurface, False)

        FirstPoint = New Point3d
        SecondPoint = New Point3d

        ' RailTickness comes from BN_StrutBolt and ManufacturerName. It offsets the first cleat,
        ' the rail's end shortening and the upper cleat-to-rail bolts along Y.
        RailTickness = SideAntiSagBase2.GetRailThickness(BN_StrutBolt, ManufacturerName)

        ' First cleat axis: start at UpperPoint, step RailTickness along Y, Cleat.Offset along X,
        ' and Cleat.Lenght - GaugeLine2 / 2 - BoltCSRotation along Z. SecondPoint lies
        ' Cleat.Lenght back along Z. For example, Lenght 100, GaugeLine2 40 and BoltCSRotation 30
        ' give +50 and -50 in Z from UpperPoint.
        FirstPoint.setFrom(UpperPoint)

        SystemVector.setFrom(VerticalRailCS.YAxis)
        SystemVector.Normalize()
        SystemVector.Multiply(RailTickness)
        FirstPoint.Add(SystemVector)

        SystemVector.setFrom(VerticalRailCS.XAxis)
        SystemVector.Normalize()
        SystemVector.Multiply(StrutData.Cleat.Offset)

        FirstPoint.Add(SystemVector)

        SystemVector.setFrom(VerticalRailCS.ZAxis)
        SystemVector.Normalize()
        SystemVector.Multiply(StrutData.Cleat.Lenght - RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)

        FirstPoint.Add(SystemVector)

        SecondPoint.setFrom(FirstPoint)

        ' SystemVector still points along Z from the step above; Normalize resets its length so
        ' the offset is exactly -Cleat.Lenght.
        SystemVector.Normalize()
        SystemVector.Multiply(StrutData.Cleat.Lenght * -1)

        SecondPoint.Add(SystemVector)

        ' Cleat section frame: VerticalRailCS turned +90° about Y, then -90° about X.
        CleatCS = New CS3d

        CleatCS.setFrom(VerticalRailCS)
        CleatCS.RotateCSAroundY(PI / 2)
        CleatCS.RotateCSAroundX(-PI / 2)

        ' The role name appends "#5" and the rail and row counts as text, e.g. rail 2, row 0 gives
        ' "#520". The second cleat's role uses rail + 1.
        m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & _
                                              "#5" & CStr(m_RailCount) & CStr(m_RowCount), _
                                              eClassType.grBeamObject, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        ' With IsLRT the cleat at BN_StrutBolt uses the dropped-cleat section; otherwise it uses
        ' the standard cleat section.
        If (IsLRT) Then

            SubBeam = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_StrutEndCleatRole, SecondPoint, FirstPoint, CleatCS)
        Else

            SubBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, SecondPoint, FirstPoint, CleatCS)

        End If

        SubBeam.SetBeamRefAxis(eProfRefAxis.eProfRefAxisWCS)

        ' Every cleat receives the same EndCleat attributes; ItemNumber is written only when a
        ' commodity is given.
        SubBeam.Material = EndCleatMaterial
        SubBeam.Coating = EndCleatCoating
        SubBeam.Denotation = EndCleatName
        SubBeam.Note = EndCleatOthers

        If EndCleatCommodity <> "" Then
            SubBeam.ItemNumber = EndCleatCommodity
        End If

        ResultObjects.Add(SubBeam)
        ' The role is rebuilt before the cleat at UpperBeam is created, so m_StrutEndCleatRole
        ' ends the method holding the rail + 1 name.
        m_StrutEndCleatRole = ConstructRole(EndCleatModelRoleName & _
                                            "#5" & CStr(m_RailCount + 1) & CStr(m_RowCount), _
                                             eClassType.grBeamObject, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)

        IP = New plane

        ' Eaves hanger: a ridge cleat starts from LowerPoint at local Z Height - GaugeLine1 -
        ' GaugeLine2 / 2 - Cleat.CSRotation + 30 and runs Cleat.Rotation + 60 back along Z. For
        ' example, Height 200, GaugeLine1 50, GaugeLine2 40, CSRotation 35 and Rotation 70 start
        ' it at +125 and end it at -5.
        If (IsEavesHanger) Then

            FirstPoint.setFrom(LowerPoint)

            SystemVector.setFrom(VerticalRailCS.XAxis)
            SystemVector.Normalize()
            SystemVector.Multiply(StrutData.Cleat.Offset)
            FirstPoint.Add(SystemVector)

            SystemVector.setFrom(VerticalRailCS.ZAxis)
            SystemVector.Normalize()
            SystemVector.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation + 30)
            FirstPoint.Add(SystemVector)

            SecondPoint.setFrom(FirstPoint)
            SystemVector.Normalize()
            SystemVector.Multiply(-30 - StrutData.Cleat.Rotation - 30)
            SecondPoint.Add(SystemVector)

            CleatCS.setFrom(VerticalRailCS)
            CleatCS.RotateCSAroundZ(-PI / 2)

            _SubBeam = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_StrutEndCleatRole, FirstPoint, SecondPoint, CleatCS)
            _SubBeam.SetBeamRefAxis(eProfRefAxis.eProfRefAxisWCS)

            _SubBeam.Material = EndCleatMaterial
            _SubBeam.Coating = EndCleatCoating
            _SubBeam.Denotation = EndCleatName
            _SubBeam.Note = EndCleatOthers

            If EndCleatCommodity <> "" Then
                _SubBeam.ItemNumber = EndCleatCommodity
            End If

            ResultObjects.Add(_SubBeam)

        Else

            ' Side rail: the second cleat reuses the first cleat's axis, projected along Y onto
            ' the plane through LowerPoint. It runs from FirstPoint to SecondPoint, opposite to
            ' SubBeam. IsHRT picks the dropped-cleat section.
            IP.CreateFromPointAndNormal(LowerPoint, VerticalRailCS.YAxis)

            FirstPoint.orthoProject(IP)
            SecondPoint.orthoProject(IP)

            CleatCS.setFrom(VerticalRailCS)
            CleatCS.RotateCSAroundZ(-PI / 2)

            If IsHRT Then
                _SubBeam = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, StrutData.DroppedCleatSectionName, m_StrutEndCleatRole, FirstPoint, SecondPoint, CleatCS)
            Else
                _SubBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, FirstPoint, SecondPoint, CleatCS)
            End If

            _SubBeam.SetBeamRefAxis(eProfRefAxis.eProfRefAxisWCS)

            _SubBeam.Material = EndCleatMaterial
            _SubBeam.Coating = EndCleatCoating
            _SubBeam.Denotation = EndCleatName
            _SubBeam.Note = EndCleatOthers

            If EndCleatCommodity <> "" Then
                _SubBeam.ItemNumber = EndCleatCommodity
            End If

            ResultObjects.Add(_SubBeam)
        End If

        ' The 21 by 15 rectangular notches are cut only when SagBarPositionFac is positive.
        If StrutData.SagBarPositionFac > 0 Then

            VerticalCleat_PointArr = New Point3dArray

            If IsLRT Then

                ' The notch frame uses the same local offsets as FirstPoint, so the rectangle's
                ' corner sits at that end of SubBeam. The frame is then turned +90° about Y.
                CleatCS.setFrom(VerticalRailCS)
                CleatCS.Origin = UpperPoint

                SystemVector.Create(StrutData.Cleat.Offset, RailTickness, StrutData.Cleat.Lenght - RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                CleatCS.TranslateCS(SystemVector)
                CleatCS.RotateCSAroundY(PI / 2)

                OnPoint.Create(0, 0, 0)
                MidPoint.Create(21, 0, 0)
                UpPoint.Create(21, 15, 0)
                DBPoint.Create(0, 15, 0)

                OnPoint.TransformBy(CleatCS.Matrix3d)
                MidPoint.TransformBy(CleatCS.Matrix3d)
                UpPoint.TransformBy(CleatCS.Matrix3d)
                DBPoint.TransformBy(CleatCS.Matrix3d)

                VerticalCleat_PointArr.Add(OnPoint)
                VerticalCleat_PointArr.Add(MidPoint)
                VerticalCleat_PointArr.Add(UpPoint)
                VerticalCleat_PointArr.Add(DBPoint)

                Dim _RC1 As BeamContourNotch = SubBeam.addBeamContourNotch(VR_StartConnectionRole, eBeamEnd.START_END, VerticalCleat_PointArr, CleatCS.ZAxis)
                ResultObjects.Add(_RC1)

            End If

            ' A matching notch goes on _SubBeam at LowerPoint, with Y offset 0 instead of
            ' RailTickness and the rectangle mirrored to -15. Eaves hangers get none.
            If Not IsEavesHanger Then

                If IsHRT Then
                    CleatCS.setFrom(VerticalRailCS)
                    CleatCS.Origin = LowerPoint

                    SystemVector.Create(StrutData.Cleat.Offset, 0, StrutData.Cleat.Lenght - RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                    CleatCS.TranslateCS(SystemVector)
                    CleatCS.RotateCSAroundY(PI / 2)

                    OnPoint.Create(0, 0, 0)
                    MidPoint.Create(21, 0, 0)
                    UpPoint.Create(21, -15, 0)
                    DBPoint.Create(0, -15, 0)

                    OnPoint.TransformBy(CleatCS.Matrix3d)
                    MidPoint.TransformBy(CleatCS.Matrix3d)
                    UpPoint.TransformBy(CleatCS.Matrix3d)
                    DBPoint.TransformBy(CleatCS.Matrix3d)

                    VerticalCleat_PointArr = New Point3dArray
                    VerticalCleat_PointArr.Add(OnPoint)
                    VerticalCleat_PointArr.Add(MidPoint)
                    VerticalCleat_PointArr.Add(UpPoint)
                    VerticalCleat_PointArr.Add(DBPoint)

                    Dim _RC1 As BeamContourNotch = _SubBeam.addBeamContourNotch(VR_StartConnectionRole, eBeamEnd.START_END, VerticalCleat_PointArr, CleatCS.ZAxis)
                    ResultObjects.Add(_RC1)

                End If

            End If

        End If

        ' Triangular corner notches are cut for rails at least 255 high: legs of 50 above 255 and
        ' 20 at exactly 255. Below 255 nothing is cut.
        If RailData.Height >= 255 Then

            CleatCS.setFrom(VerticalRailCS)
            CleatCS.RotateCSAroundY(PI / 2)

            ' The triangle's frame origin is SubBeam's reference-axis point at parameter 0.
            SubBeam.getRefAxisWCS(0, _3DPoint, SystemVector)
            CleatCS.Origin = _3DPoint

            OnPoint.Create(0, 0, 0)
            If RailData.Height > 255 Then
                MidPoint.Create(0, -50, 0)
                UpPoint.Create(-50, 0, 0)
            Else
                MidPoint.Create(0, -20, 0)
                UpPoint.Create(-20, 0, 0)
            End If

            OnPoint.TransformBy(CleatCS.Matrix3d)
            MidPoint.TransformBy(CleatCS.Matrix3d)
            UpPoint.TransformBy(CleatCS.Matrix3d)

            VerticalCleat_PointArr = New Point3dArray
            VerticalCleat_PointArr.Add(OnPoint)
            VerticalCleat_PointArr.Add(MidPoint)
            VerticalCleat_PointArr.Add(UpPoint)

            Dim CornerNotch As BeamContourNotch = SubBeam.addBeamContourNotch(VR_StartConnectionRole, eBeamEnd.START_END, VerticalCleat_PointArr, CleatCS.ZAxis)
            ResultObjects.Add(CornerNotch)

            If Not IsEavesHanger Then

                ' Turning 180° about X flips the frame's Y and Z, so the triangle faces the other
                ' way on _SubBeam. Its origin is that cleat's reference point plus the returned
                ' vector.
                CleatCS.RotateCSAroundX(PI)

                _SubBeam.getRefAxisWCS(0, _3DPoint, SystemVector)
                _3DPoint.Add(SystemVector)
                CleatCS.Origin = _3DPoint

                OnPoint.Create(0, 0, 0)
                If RailData.Height > 255 Then
                    MidPoint.Create(0, -50, 0)
                    UpPoint.Create(-50, 0, 0)
                Else
                    MidPoint.Create(0, -20, 0)
                    UpPoint.Create(-20, 0, 0)
                End If

                OnPoint.TransformBy(CleatCS.Matrix3d)
                MidPoint.TransformBy(CleatCS.Matrix3d)
                UpPoint.TransformBy(CleatCS.Matrix3d)

                VerticalCleat_PointArr = New Point3dArray
                VerticalCleat_PointArr.Add(OnPoint)
                VerticalCleat_PointArr.Add(MidPoint)
                VerticalCleat_PointArr.Add(UpPoint)

                Dim UpperCornerNotch As BeamContourNotch = _SubBeam.addBeamContourNotch(VR_StartConnectionRole, eBeamEnd.START_END, VerticalCleat_PointArr, CleatCS.ZAxis)
                ResultObjects.Add(UpperCornerNotch)

            End If

        End If

        ' flangeWidth is read from SubBeam's section, so it follows the cleat section chosen by
        ' IsLRT.
        Dim flangeWidth As Double = SubBeam.getProfType.getGeometricalData(eProfCommonData.eFlangeWidth)

        ' Rail axis: UpperPoint and LowerPoint, moved along Z by Height - GaugeLine1 - GaugeLine2
        ' / 2. With the earlier GaugeLine1 + GaugeLine2 / 2 this puts the axis at local Z =
        ' Height, e.g. 70 + 130 = 200. Unless IsWide, both points also move Cleat.Offset -
        ' flangeWidth along X.
        FirstPoint.setFrom(UpperPoint)
        SecondPoint.setFrom(LowerPoint)

        If Not IsWide Then

            SystemVector.setFrom(VerticalRailCS.XAxis)
            SystemVector.Normalize()
            SystemVector.Multiply(StrutData.Cleat.Offset - flangeWidth)

            FirstPoint.Add(SystemVector)
            SecondPoint.Add(SystemVector)

        End If

        SystemVector.setFrom(VerticalRailCS.ZAxis)
        SystemVector.Normalize()
        SystemVector.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)

        FirstPoint.Add(SystemVector)
        SecondPoint.Add(SystemVector)

        CleatCS.setFrom(VerticalRailCS)
        ' Rail frame: VerticalRailCS turned +90° about Z.
        CleatCS.RotateCSAroundZ(PI / 2)

        '************************if the main vertical rail is wide*************************************

        If IsWide Then
            ' A wide rail takes the PCS role with "#12" and BeamOffsetY 1.5; otherwise the
            ' vertical rail role with "#11" is used. Either way the beam runs from the UpperBeam
            ' side to the BN_StrutBolt side.
            m_PCSRole = ConstructRole(PCSModelRoleName & "#12" & CStr(m_RailCount) & CStr(m_RowCount),
                                            eClassType.grBeamObject, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_PCSRole)

            oVertRail = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_PCSRole, SecondPoint, FirstPoint, CleatCS)
            oVertRail.BeamOffsetY = 1.5

        Else
            m_VRRole = ConstructRole(VerticalRailModelRoleName & "#11" & CStr(m_RailCount) & CStr(m_RowCount), eClassType.grBeamObject, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_VRRole)

            oVertRail = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_VRRole, SecondPoint, FirstPoint, CleatCS)
        End If

        ' PointRefFactor is cast directly to eProfRefAxis, so it must hold a valid member of that
        ' enumeration.
        oVertRail.SetBeamRefAxis(CType(StrutData.PointRefFactor, eProfRefAxis))

        oVertRail.Material = VerticalRailMaterial
        oVertRail.Coating = VerticalRailCoating
        oVertRail.Denotation = VerticalRailName
        oVertRail.Note = VerticalRailOthers

        If VerticalRailCommodity <> "" Then oVertRail.ItemNumber = VerticalRailCommodity

        ' The rail is made the main part, with VerticalRailPrefix and LotOrPhase as its assembly.
        oVertRail.IsMainPart = True
        oVertRail.MainPartPrefix = VerticalRailPrefix
        oVertRail.Assembly = LotOrPhase

        ResultObjects.Add(oVertRail)

        '****************************************************************************************************
        'Beam Shortening according to the Start and End Cleat

        'End Beam Shortening
        SystemVector.setFrom(VerticalRailCS.YAxis)
        ' End shortening at BN_StrutBolt: a plane normal to Y at EndPoint plus RailTickness +
        ' EndGap, plus CSRotation when IsLRT. For example, thickness 2, EndGap 5 and CSRotation 35
        ' give 7, or 42 with IsLRT.
        SystemVector.Normalize()

        If IsLRT Then
            SystemVector.Multiply(RailTickness + StrutData.EndGap + StrutData.CSRotation)
        Else
            SystemVector.Multiply(RailTickness + StrutData.EndGap)
        End If

        _3DPoint.setFrom(oVertRail.EndPoint)
        _3DPoint.Add(SystemVector)

        IP.CreateFromPointAndNormal(_3DPoint, VerticalRailCS.YAxis)

        SideBeamShortening = oVertRail.addBeamShortening(eBeamEnd.END, IP)

        ResultObjects.Add(SideBeamShortening)

        'Start Beam Shortening
        SystemVector.setFrom(VerticalRailCS.YAxis)
        ' Start shortening at UpperBeam goes the other way along Y: 2 × EndGap for an eaves
        ' hanger, EndGap + CSRotation when IsHRT, otherwise EndGap. With the numbers above that is
        ' 10, 40 or 5. IsHRT is False for every eaves hanger, so the branch order does not change
        ' the result.
        SystemVector.Normalize()

        If (IsEavesHanger) Then
            SystemVector.Multiply(StrutData.EndGap * -2)
        ElseIf IsHRT Then
            SystemVector.Multiply((StrutData.EndGap + StrutData.CSRotation) * -1)
        Else
            SystemVector.Multiply(StrutData.EndGap * -1)
        End If

        ' _3DPoint keeps this start-shortening point, which the weld below uses as its start.
        _3DPoint.setFrom(oVertRail.StartPoint)
        _3DPoint.Add(SystemVector)

        IP.CreateFromPointAndNormal(_3DPoint, VerticalRailCS.YAxis)
        SubBeamShortening = oVertRail.addBeamShortening(eBeamEnd.START, IP)

        ResultObjects.Add(SubBeamShortening)

        '****************************************************************************************************************************
        'Create Weld between Rail and Cleats
        If FactoryAssembledVRCleats Then
            ' Factory-assembled cleats get one weld at that point joining the rail with both
            ' cleats; both seams use LowerWeldDistanceFromUpper.
            Dim WeldStartPt As Point3d = New Point3d
            WeldStartPt.setFrom(_3DPoint)
            WeldCntArr = ThisJoint.CreateObjectsArray
            WeldCntArr.Add(oVertRail)
            WeldCntArr.Add(SubBeam)
            WeldCntArr.Add(_SubBeam)

            oVRWeld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, WeldStartPt, VerticalRailCS)
            oVRWeld.AssemblyLocation = 1
            oVRWeld.ChangeSeamType(eWeldSeam.eWeldSeam1, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
            oVRWeld.ChangeSeamType(eWeldSeam.eWeldSeam2, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
            oVRWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
            oVRWeld.Connect(WeldCntArr, 1)
            ResultObjects.Add(oVRWeld)
        End If

        'VR Start endcleat
        WeldCntArr = ThisJoint.CreateObjectsArray
        ' WeldCntArr is reused as the bolt connection list, starting with SubBeam.
        WeldCntArr.Add(SubBeam)

        ' Bolt frame: UpperPoint, turned +90° about X. The grid is NumberOfBolts_X by
        ' NumberOfBolts_Y, spaced HolesPitch_X and GaugeLine2.
        BoltsNum_y = CInt(StrutData.NumberOfBolts_Y)
        CleatCS.setFrom(VerticalRailCS)
        CleatCS.Origin = UpperPoint
        CleatCS.RotateCSAroundX(PI / 2)

        _3DPoint.setFrom(CleatCS.Origin)
        _3DPoint.TransformBy(SystemCS.Matrix3d.Inverse)

        Dim BoltP2 As Point3d = New Point3d
        If m_StrutFixingBolts(m_RowCount, m_RailCount) IsNot Nothing Then
            BoltP2.setFrom(m_StrutFixingBolts(m_RowCount, m_RailCount).cs.Origin)
        End If
        BoltP2.TransformBy(SystemCS.Matrix3d.Inverse)

        'Added to make sure, the bolt along the rail is identified, since there are more than one sw_bolt for each row 
        'the first bolt will create the array 
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing OrElse _
           Not IsBoltsNearBy(m_StrutFixingBolts(m_RowCount, m_RailCount), UpperPoint, RailData.GaugeLine2) Then

            ' A new bolt replaces the stored entry for this row and rail. On the first rail with
            ' IsLRT and a bottom flush web it uses the "CSK" type and role, and
            ' ChangeBoltHolesToCSK then changes its holes on BN_StrutBolt.
            If (IsLRT AndAlso m_RailCount = 0) AndAlso _
               (Me.SideRailFlushWeb = "Both" OrElse Me.SideRailFlushWeb = "Bottom") Then

                FixingBolt = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, Me.BoltsGrade, "CSK", StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, BoltsNum_y, StrutData.BoltDiameter, CleatCS)

                FixingBolt.AssemblyLocation = 0
                FixingBolt.BoltSet = BoltsAssembly
                FixingBolt.SetHoleTolerance(2, True)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = FixingBolt
                WeldCntArr.Add(BN_StrutBolt)
                FixingBolt.Connect(WeldCntArr, 0)

                ResultObjects.Add(FixingBolt)

                ChangeBoltHolesToCSK(FixingBolt, BN_StrutBolt, ThisJoint)

            Else

                FixingBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, BoltsNum_y, StrutData.BoltDiameter, CleatCS)

                FixingBolt.AssemblyLocation = 0
                FixingBolt.BoltSet = BoltsAssembly
                FixingBolt.SetHoleTolerance(2, True)
                m_StrutFixingBolts(m_RowCount, m_RailCount) = FixingBolt
                WeldCntArr.Add(BN_StrutBolt)
                FixingBolt.Connect(WeldCntArr, 0)

                ResultObjects.Add(FixingBolt)

            End If

        Else

            ' The stored bolt, such as one kept at m_RailCount + 1 by the call for the rail below,
            ' is reused. SubBeam joins its connections, so two cleats share one bolt group at this
            ' rail.
            FixingBolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
            FixingBolt.Connect(WeldCntArr, 0)

        End If

        ' One "Hole" role is shared by every hole pattern below.
        HoleLabel = ConstructRole("Hole", eClassType.grHole, False)

        ' Eaves hanger: two bolts, Cleat.Rotation apart, join _SubBeam to the rail from a frame 60
        ' back along Y. Their hole in _SubBeam becomes a longitudinal slot of 60 + diameter + 2,
        ' e.g. 74 for a 12 bolt.
        If (IsEavesHanger) Then

            CleatCS.setFrom(VerticalRailCS)
            CleatCS.Origin = LowerPoint
            SystemVector.Create(StrutData.Cleat.Offset, -60, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)

            CleatCS.TranslateCS(SystemVector)
            CleatCS.RotateCSAroundY(PI / 2)

            Dim EavesHangerBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, StrutData.Cleat.Rotation, 0, 2, 1, StrutData.BoltDiameter, CleatCS)

            EavesHangerBolt.AssemblyLocation = 1
            EavesHangerBolt.BoltSet = BoltsAssembly
            EavesHangerBolt.SetHoleTolerance(2, True)
            WeldCntArr = ThisJoint.CreateObjectsArray()
            WeldCntArr.Add(_SubBeam)
            WeldCntArr.Add(oVertRail)
            EavesHangerBolt.Connect(WeldCntArr, 1)
            ResultObjects.Add(EavesHangerBolt)

            Dim BoltDefinition As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
            BoltDefinition.HoleType = eHoleType.eSlotHole
            BoltDefinition.HoleSlotLength = 60 + StrutData.BoltDiameter + 2
            BoltDefinition.HoleDirection = eAxisDirection.eLongitudinalAxis

            EavesHangerBolt.ChangeHole(_SubBeam, BoltDefinition)

            ' Two single bolts fix _SubBeam to the eaves beam at local Z Height - GaugeLine1 -
            ' GaugeLine2 / 2 - EavesBeamGaugeLine3, 50 apart along the frame's X. The first is
            ' kept in m_EavesHangerBolt for this row.
            CleatCS.setFrom(VerticalRailCS)
            CleatCS.Origin = LowerPoint
            SystemVector.Create(0, 0, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - EavesBraceData.EavesBeamGaugeLine3)
            CleatCS.TranslateCS(SystemVector)
            CleatCS.RotateCSAroundX(-PI / 2)

            Dim _EavesHangerBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CleatCS)
            _EavesHangerBolt.AssemblyLocation = 0
            _EavesHangerBolt.BoltSet = BoltsAssembly
            _EavesHangerBolt.SetHoleTolerance(2, True)

            WeldCntArr = ThisJoint.CreateObjectsArray()
            WeldCntArr.Add(_SubBeam)
            WeldCntArr.Add(UpperBeam)
            _EavesHangerBolt.Connect(WeldCntArr, 0)
            ResultObjects.Add(_EavesHangerBolt)

            m_EavesHangerBolt(m_RowCount) = _EavesHangerBolt

            SystemVector.Create(-50, 0, 0)
            CleatCS.TranslateCS(SystemVector)

            Dim _EavesHangerBolt1 As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, 0, 0, 1, 1, StrutData.BoltDiameter, CleatCS)
            _EavesHangerBolt1.AssemblyLocation = 0
            _EavesHangerBolt1.BoltSet = BoltsAssembly
            _EavesHangerBolt1.SetHoleTolerance(2, True)
            _EavesHangerBolt1.Connect(WeldCntArr, 0)
            ResultObjects.Add(_EavesHangerBolt1)

            ' Moving back 25 puts the frame midway between the two bolts. It then moves 61 along
            ' -Z for two puddle holes, 50 apart, in _SubBeam.
            SystemVector.Create(25, 0, 0)
            CleatCS.TranslateCS(SystemVector)
            SystemVector.setFrom(VerticalRailCS.ZAxis)
            SystemVector.Normalize()
            SystemVector.Multiply(-61)

            _3DPoint.setFrom(CleatCS.Origin)
            _3DPoint.Add(SystemVector)
            CleatCS.Origin = _3DPoint

            Dim LowerHole As Hole = _SubBeam.CreateHolePattern(HoleLabel, eHoleType.PUDDLE, ePatternArranger.eAllHoleAtOnce, StrutData.BoltDiameter + 2, eBeamEnd.START_END, CleatCS)
            LowerHole.SetRectangularArrangerInfo(50, 0, 2, 1)
            ResultObjects.Add(LowerHole)

        Else

            ' Side rail: bolts at UpperBeam are stored at m_RailCount + 1, where the call for the
            ' next rail looks them up.
            CleatCS.setFrom(VerticalRailCS)
            CleatCS.Origin = LowerPoint
            BoltsNum_y = CInt(StrutData.NumberOfBolts_Y)

            ' On the last pair with IsHRT and a top flush web, the bolt uses "CSK" with the frame
            ' turned -90° about X. ChangeBoltHolesToCSK changes its holes on UpperBeam, and GoTo
            ' Next_ skips the standard bolt.
            If IsHRT AndAlso _
               m_RailCount = (NumberOfRails - 2) Then

                If Me.SideRailFlushWeb = "Both" OrElse Me.SideRailFlushWeb = "Top" Then

                    CleatCS.RotateCSAroundX(-PI / 2)

                    Dim STagBoltS As Bolt = ThisJoint.CreateBoltInfinitMid(m_CSKBoltRole, Me.BoltsGrade, "CSK", StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, BoltsNum_y, StrutData.BoltDiameter, CleatCS)

                    STagBoltS.AssemblyLocation = 0
                    STagBoltS.BoltSet = BoltsAssembly
                    STagBoltS.SetHoleTolerance(2, True)
                    WeldCntArr = ThisJoint.CreateObjectsArray()
                    WeldCntArr.Add(_SubBeam)
                    WeldCntArr.Add(UpperBeam)

                    m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = STagBoltS
                    STagBoltS.Connect(WeldCntArr, 0)
                    ResultObjects.Add(STagBoltS)

                    ChangeBoltHolesToCSK(STagBoltS, UpperBeam, ThisJoint)

                    GoTo Next_
                End If

            End If

            ' Standard bolt: the frame is turned +90° about X, with the same grid as at
            ' BN_StrutBolt.
            CleatCS.RotateCSAroundX(PI / 2)
            Dim STagBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, StrutData.HolesPitch_X, RailData.GaugeLine2, StrutData.NumberOfBolts_X, BoltsNum_y, StrutData.BoltDiameter, CleatCS)

            STagBolt.AssemblyLocation = 0
            STagBolt.BoltSet = BoltsAssembly
            STagBolt.SetHoleTolerance(2, True)
            WeldCntArr = ThisJoint.CreateObjectsArray()
            WeldCntArr.Add(_SubBeam)
            WeldCntArr.Add(UpperBeam)

            m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = STagBolt
            STagBolt.Connect(WeldCntArr, 0)
            ResultObjects.Add(STagBolt)

        End If

Next_:
        ' Frame for the upper cleat-to-rail connection: UpperPoint plus RailTickness + Offset
        ' along Y (plus CSRotation with IsLRT), Cleat.Offset along X, and Height - GaugeLine1 -
        ' GaugeLine2 / 2 - Cleat.CSRotation - Cleat.Rotation / 2 along Z. It is then turned +90°
        ' about Y. For example, 200 - 50 - 20 - 35 - 35 = 60.
        CleatCS.setFrom(VerticalRailCS)

        SystemVector.setFrom(VerticalRailCS.YAxis)
        SystemVector.Normalize()

        If IsLRT Then
            SystemVector.Multiply(RailTickness + StrutData.Offset + StrutData.CSRotation)
        Else
            SystemVector.Multiply(RailTickness + StrutData.Offset)
        End If
        _3DPoint.setFrom(UpperPoint)
        _3DPoint.Add(SystemVector)

        SystemVector.setFrom(VerticalRailCS.XAxis)
        SystemVector.Normalize()
        SystemVector.Multiply(StrutData.Cleat.Offset)
        _3DPoint.Add(SystemVector)

        SystemVector.setFrom(VerticalRailCS.ZAxis)
        SystemVector.Normalize()
        SystemVector.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)
        _3DPoint.Add(SystemVector)
        CleatCS.Origin = _3DPoint

        CleatCS.RotateCSAroundY(PI / 2)

        'Creating the BN_RH and BN_RV in the Vertical Rail
        If FactoryAssembledVRCleats Then
            ' Factory-assembled cleats get only a two-hole puddle pattern in the rail,
            ' Cleat.Rotation apart, with holes 2 larger than the bolt. Otherwise two bolts at that
            ' spacing join SubBeam and the rail.
            Dim BNHolePattern As Hole = oVertRail.CreateHolePattern(HoleLabel, eHoleType.PUDDLE, ePatternArranger.eAllHoleAtOnce, StrutData.BoltDiameter + 2, eBeamEnd.START, CleatCS)
            BNHolePattern.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
            ResultObjects.Add(BNHolePattern)
        Else

            Dim STagBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, StrutData.Cleat.Rotation, 0, 2, 1, StrutData.BoltDiameter, CleatCS)
            STagBolt.AssemblyLocation = 0
            STagBolt.BoltSet = BoltsAssembly
            STagBolt.SetHoleTolerance(2, True)
            WeldCntArr = ThisJoint.CreateObjectsArray()
            WeldCntArr.Add(SubBeam)
            WeldCntArr.Add(oVertRail)
            STagBolt.Connect(WeldCntArr, 0)
            ResultObjects.Add(STagBolt)

        End If

        ' Matching holes in SubBeam: with IsLRT the frame moves back along Y by CSRotation / 2 for
        ' a 2 by 2 pattern with rows CSRotation apart (factory), or by a full CSRotation for one
        ' row. Without IsLRT, only factory-assembled cleats get a single row here.
        Dim VerticalRailPatternHole1 As Hole

        If IsLRT Then

            SystemVector.setFrom(VerticalRailCS.YAxis)
            SystemVector.Normalize()

            If FactoryAssembledVRCleats Then
                SystemVector.Multiply(StrutData.CSRotation / -2)
                _3DPoint.setFrom(CleatCS.Origin)
                _3DPoint.Add(SystemVector)
                CleatCS.Origin = _3DPoint
                VerticalRailPatternHole1 = SubBeam.CreateHolePattern(HoleLabel, eHoleType.PUDDLE, ePatternArranger.eAllHoleAtOnce, StrutData.BoltDiameter + 2, eBeamEnd.START, CleatCS)
                VerticalRailPatternHole1.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, StrutData.CSRotation, 2, 2)
                ResultObjects.Add(VerticalRailPatternHole1)

            Else
                SystemVector.Multiply(-StrutData.CSRotation)
                _3DPoint.setFrom(CleatCS.Origin)
                _3DPoint.Add(SystemVector)
                CleatCS.Origin = _3DPoint
                VerticalRailPatternHole1 = SubBeam.CreateHolePattern(HoleLabel, eHoleType.PUDDLE, ePatternArranger.eAllHoleAtOnce, StrutData.BoltDiameter + 2, eBeamEnd.START, CleatCS)
                VerticalRailPatternHole1.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                ResultObjects.Add(VerticalRailPatternHole1)

            End If

        ElseIf FactoryAssembledVRCleats Then

            VerticalRailPatternHole1 = SubBeam.CreateHolePattern(HoleLabel, eHoleType.PUDDLE, ePatternArranger.eAllHoleAtOnce, StrutData.BoltDiameter + 2, eBeamEnd.START, CleatCS)
            VerticalRailPatternHole1.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
            ResultObjects.Add(VerticalRailPatternHole1)

        End If

        ' Lower connection, mirrored from the upper one: start from LowerPoint, step back along Y
        ' by Offset (plus CSRotation with IsHRT), and apply the same X and Z offsets. Eaves
        ' hangers skip it.
        If Not IsEavesHanger Then

            'Bottom and Web Flange Cleat
            _3DPoint.setFrom(LowerPoint)
            SystemVector.setFrom(VerticalRailCS.YAxis)
            SystemVector.Normalize()

            If IsHRT Then
                SystemVector.Multiply((StrutData.Offset + StrutData.CSRotation) * -1)
            Else
                SystemVector.Multiply(StrutData.Offset * -1)
            End If
            _3DPoint.Add(SystemVector)

            SystemVector.setFrom(VerticalRailCS.XAxis)
            SystemVector.Normalize()
            SystemVector.Multiply(StrutData.Cleat.Offset)
            _3DPoint.Add(SystemVector)

            SystemVector.setFrom(VerticalRailCS.ZAxis)
            SystemVector.Normalize()
            SystemVector.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - StrutData.Cleat.CSRotation - StrutData.Cleat.Rotation / 2)
            _3DPoint.Add(SystemVector)
            CleatCS.Origin = _3DPoint

            ' As at the top, factory assembly gets holes in the rail; otherwise two bolts join
            ' _SubBeam and the rail.
            If FactoryAssembledVRCleats Then
                Dim TempHole As Hole = oVertRail.CreateHolePattern(HoleLabel, eHoleType.PUDDLE, ePatternArranger.eAllHoleAtOnce, StrutData.BoltDiameter + 2, eBeamEnd.START, CleatCS)
                TempHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                ResultObjects.Add(TempHole)

            Else

                Dim STagBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, StrutData.Cleat.Rotation, 0, 2, 1, StrutData.BoltDiameter, CleatCS)

                STagBolt.AssemblyLocation = 0
                STagBolt.BoltSet = BoltsAssembly
                STagBolt.SetHoleTolerance(2, True)
                WeldCntArr = ThisJoint.CreateObjectsArray
                WeldCntArr.Add(_SubBeam)
                WeldCntArr.Add(oVertRail)
                STagBolt.Connect(WeldCntArr, 0)

                ResultObjects.Add(STagBolt)

            End If

            ' Holes in _SubBeam mirror those in SubBeam with +Y shifts: CSRotation / 2 with a 2 by
            ' 2 pattern, or a full CSRotation with one row. WebPatternHole stays Nothing when
            ' neither IsHRT nor factory assembly applies.
            If IsHRT Then

                SystemVector.setFrom(VerticalRailCS.YAxis)
                SystemVector.Normalize()
                If FactoryAssembledVRCleats Then
                    SystemVector.Multiply(StrutData.CSRotation / 2)
                    _3DPoint.setFrom(CleatCS.Origin)
                    _3DPoint.Add(SystemVector)
                    CleatCS.Origin = _3DPoint
                    WebPatternHole = _SubBeam.CreateHolePattern(HoleLabel, eHoleType.PUDDLE, ePatternArranger.eAllHoleAtOnce, StrutData.BoltDiameter + 2, eBeamEnd.START, CleatCS)
                    WebPatternHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, StrutData.CSRotation, 2, 2)

                Else

                    SystemVector.Multiply(StrutData.CSRotation)
                    _3DPoint.setFrom(CleatCS.Origin)
                    _3DPoint.Add(SystemVector)
                    CleatCS.Origin = _3DPoint
                    WebPatternHole = _SubBeam.CreateHolePattern(HoleLabel, eHoleType.PUDDLE, ePatternArranger.eAllHoleAtOnce, StrutData.BoltDiameter + 2, eBeamEnd.START, CleatCS)
                    WebPatternHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)
                End If

            ElseIf FactoryAssembledVRCleats Then
                WebPatternHole = _SubBeam.CreateHolePattern(HoleLabel, eHoleType.PUDDLE, ePatternArranger.eAllHoleAtOnce, StrutData.BoltDiameter + 2, eBeamEnd.START, CleatCS)
                WebPatternHole.SetRectangularArrangerInfo(StrutData.Cleat.Rotation, 0, 2, 1)

            End If

            If WebPatternHole IsNot Nothing Then
                ResultObjects.Add(WebPatternHole)
            End If

        End If

    End Sub

#End Region

End Class
