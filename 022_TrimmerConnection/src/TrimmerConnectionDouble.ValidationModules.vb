Option Strict Off
Option Explicit On

Imports ASBaseLibrary
Imports System
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Partial Public Class TrimmerConnectionDouble
    Inherits ASRuleBase


#Region "Variables for secondary beams declaration"

#End Region


#Region "Validation Modules"

    'Additional validation for HSS and its child Connection - " Trimmer Angle Pair/MC Pair"
    Public Function validation2(ByVal Mainmember As StraightBeam, ByVal SecondaryMember1 As StraightBeam, ByVal SecondaryMember2 As StraightBeam, Optional ByRef ErrorString As String = "", Optional ByRef ErrorMsgBoxCaption As String = "") As Boolean

        'Message if Secondary Memebers are of different Profile
        If SecMember1Name.Substring(1, 3) <> SecMember2Name.Substring(1, 3) Then
            ErrorMsgBoxCaption = GeneralHelpers.DatabaseUtilities.GetGUIString(91017)
            ErrorString = GeneralHelpers.DatabaseUtilities.GetGUIString(91031)
            Return False
        End If

        ' Without hot-rolled members, the main member must share that code with at least one
        ' secondary.
        If Not HotRolledExist AndAlso Not (SecMember1Name.Substring(1, 3) = MainMemberName.Substring(1, 3) Or MainMemberName.Substring(1, 3) = SecMember2Name.Substring(1, 3)) Then
            ErrorMsgBoxCaption = GeneralHelpers.DatabaseUtilities.GetGUIString(91017)
            ErrorString = GeneralHelpers.DatabaseUtilities.GetGUIString(91031)
            Return False
        End If

        Dim Offset_Angle As Double
        Dim Flangewidth As Double, SecondaryMember1Depth As Double
        Dim SecondaryMember2Depth As Double
        Dim vector As Vector3d, Vectorbeam As Vector3d, DepthDirection As Vector3d

        Dim db As OdbcTable
        Dim vectornormal1 As Vector3d, cs_beamend As cs3d, vectorend As Vector3d
        Dim vector1 As Vector3d, cs1 As cs3d, point2 As Point3d, pPlane As plane, pntEndMainMember As Point3d
        Dim b_IsChildConnection As Boolean, b_IsOffsetChildConnection As Boolean

        '12/04/2013, OstS 170002, Action used
        If HotRolledExist Then
            ' Builds a plane through the top of secondary 1 at its start: the section centre is
            ' moved by half the depth along the main member's end Z axis, so a depth of 200 moves
            ' it 100. Secondary 2's top, found the same way, must lie within 0.1 of that plane.
            vectornormal1 = New Vector3d
            DepthDirection = New Vector3d
            Dim csEnd As cs3d = Mainmember.getSysCSEnd()
            vectornormal1.setFrom(csEnd.ZAxis)
            Dim pPntSecCenter As New Point3d
            DepthDirection.setFrom(csEnd.ZAxis)
            pPntSecCenter = GeometryHelpers.CrossSectionCentre(SecondaryMember1, eBeamEnd.kBeamStart)
            DepthDirection.Normalize()
            DepthDirection.Multiply((SecondaryMember1.getProfType.getGeometricalData(eProfCommonData.Depth)) / 2)
            pPntSecCenter.Add(DepthDirection)
            Dim pPlanePrimary As New plane
            pPlanePrimary.CreateFromPointAndNormal(pPntSecCenter, vectornormal1)
            Dim pSecCenter As New Point3d
            pSecCenter = GeometryHelpers.CrossSectionCentre(SecondaryMember2, eBeamEnd.kBeamStart)
            DepthDirection.setFrom(csEnd.ZAxis)
            DepthDirection.Normalize()
            DepthDirection.Multiply((SecondaryMember2.getProfType.getGeometricalData(eProfCommonData.Depth)) / 2)
            pSecCenter.Add(DepthDirection)
            If pPlanePrimary.PointIsOnPlaneTol(pSecCenter, 0.1) Then
            Else
                ErrorMsgBoxCaption = GeneralHelpers.DatabaseUtilities.GetGUIString(91017)
                ErrorString = GeneralHelpers.DatabaseUtilities.GetGUIString(91044)
                ' Exit Function returns the Boolean default, False, with the caption and message
                ' already set.
                Exit Function
            End If

        End If


        'Defined distance of Main Member to both Secondary Members should be equel
        'Old Logic - Top flange of Main Member should be parallel to both Secondary Member's faces
        'New Logic - 05/11/2012
        '1. Top flange of Main Member should be parallel to both Secondary Member's faces
        '2. SecondaryMember1/2 & MainMember XAxis alignment should be codirectional, OstS#Task#247872
        pntEndMainMember = New Point3d
        point2 = New Point3d
        vector = New Vector3d
        Vectorbeam = New Vector3d
        vectorend = New Vector3d

        cs_beamend = Mainmember.getSysCSEnd()
        cs1 = New cs3d
        cs1 = SecondaryMember1.getSysCSEnd()
        vector1 = New Vector3d
        vector1.setFrom(cs1.YAxis)

        vectorend.setFrom(cs_beamend.XAxis)

        ' Despite its name, pntEndMainMember receives a point on secondary 1's top flange upper
        ' side.
        SecondaryMember1.getRefAxisWCS(eProfRefAxis.TopFlangeUpperSide, pntEndMainMember, vector)
        SecondaryMember2.getRefAxisWCS(eProfRefAxis.TopFlangeUpperSide, point2, Vectorbeam)

        pPlane = New plane
        ' The plane normal is the main member's end X axis, so this test passes when both top
        ' flanges sit at the same level along it.
        pPlane.CreateFromPointAndNormal(pntEndMainMember, vectorend)
        If pPlane.PointIsOnPlaneTol(point2, 0.1) Then
            b_IsChildConnection = True
        Else
            b_IsChildConnection = False
        End If

        ' Depths are read from column 4 of the cold-rolled table, looking up each name in column
        ' 2.
        db = New OdbcTable
        db.SetCurrent("UK_SPT_ColdRolled_Profiles")
        db.AddSearchCriteria(2, SecMember1Name)
        db.Search()
        SecondaryMember1Depth = CDbl(db.GetAt(4))

        db.SetCurrent("UK_SPT_ColdRolled_Profiles")
        db.AddSearchCriteria(2, SecMember2Name)
        db.Search()
        SecondaryMember2Depth = CDbl(db.GetAt(4))

        ' Both points are moved along secondary 1's Y axis. Normalize resets the length before
        ' each multiply, so depths of 150 and 200 move the points by exactly 150 and 200.
        vector1.Normalize()
        vector1.Multiply(SecondaryMember1Depth)
        pntEndMainMember.Add(vector1)

        vector1.Normalize()
        vector1.Multiply(SecondaryMember2Depth)
        point2.Add(vector1)

        'When main member top flange is in the z axis of both the secondary members it will cross even if either of the
        'secondary is child of main member. Now we are checking if main member is child of any of the secondary member and updating logic as mentioned below
        '1. Top flange of Main Member should be parallel to both Secondary Member's faces
        '2. SecondaryMember1/2 & MainMember XAxis alignment should be codirectional, OstS#Task#247872
        pPlane.CreateFromPointAndNormal(pntEndMainMember, vectorend)
        ' This second test compares the flange points offset by each depth. Either test passing is
        ' enough.
        If pPlane.PointIsOnPlaneTol(point2, 0.1) Then
            b_IsOffsetChildConnection = True
        Else
            b_IsOffsetChildConnection = False
        End If

        If Not (b_IsOffsetChildConnection Or b_IsChildConnection) Then
            ErrorMsgBoxCaption = GeneralHelpers.DatabaseUtilities.GetGUIString(91017)
            ErrorString = GeneralHelpers.DatabaseUtilities.GetGUIString(91045)
            Return False
        End If

        '2. SecondaryMember1/2 & MainMember XAxis alignment should be codirectional, OstS#Task#247872
        Dim vectmp1 As Vector3d = New Vector3d
        Dim vectmp2 As Vector3d = New Vector3d
        Dim cstmp As cs3d = New cs3d
        ' The Y axes are taken at mid length and must be codirectional within a tolerance of 1.0.
        cstmp.setFrom(SecondaryMember1.getSysCSMid)
        vectmp1.setFrom(cstmp.YAxis)
        cstmp.setFrom(SecondaryMember2.getSysCSMid)
        vectmp2.setFrom(cstmp.YAxis)
        If Not vectmp1.IsCodirectionalWithTol(vectmp2, 1.0) Then
            ErrorMsgBoxCaption = GeneralHelpers.DatabaseUtilities.GetGUIString(91017)
            ErrorString = GeneralHelpers.DatabaseUtilities.GetGUIString(91031)
            Return False
        End If

        'Both of the secondary members must be identical and parallel
        Flangewidth = m_Secondary_Member1.getProfType.getGeometricalData(eProfCommonData.Depth)
        Offset_Angle = m_Secondary_Member2.getProfType.getGeometricalData(eProfCommonData.Depth)
        If Not (Flangewidth = Offset_Angle) Then
            ErrorMsgBoxCaption = GeneralHelpers.DatabaseUtilities.GetGUIString(91017)
            ErrorString = GeneralHelpers.DatabaseUtilities.GetGUIString(91015)
            Exit Function
        End If

        'WCP = TC
        '04/08/2011 - 4652 - Revision: ("TC")='TC' is also acceptable
        If (WCPExist1 Or WCPExist2) Then
            ' With a WCP, the full names must match, not only the three-character code.
            If Not (SecMember1Name = SecMember2Name) Then

                ErrorMsgBoxCaption = GeneralHelpers.DatabaseUtilities.GetGUIString(83563)

                ErrorString = GeneralHelpers.DatabaseUtilities.GetGUIString(91008)

                Exit Function
            End If
        End If

        Return True

    End Function

#End Region

End Class
