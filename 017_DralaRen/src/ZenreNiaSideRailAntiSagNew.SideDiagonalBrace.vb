' Builds the diagonal anti-sag brace or braces for one side-rail row. The system coordinate system
' is copied and shifted along X by SettingOut. Rays along local Y then find the brace ends: one on
' the current rail, and one on the next rail or, for eaves, on the eaves beam. The end points may
' be staggered for "SS" struts, and the actual members are made by CreateSingleZenreNiaBrace, once
' or twice depending on where the row sits. It relies on m_RailCount, m_RowCount and
' m_NumberOfRows being set before the call.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary

Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary.TrashCan
Imports Microsoft.VisualBasic.FileIO

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2
#Region "Members"

#End Region


#Region "Methods"


    ''' <summary>
    ''' Returns True if at least one brace was created, and throws CancelRuleException when either
    ''' ray misses its member.
    ''' </summary>
    Private Function CreateZenreNiaSideDiagonalBrace(ByVal PreSettingOut As Double, ByVal SettingOut As Double, ByVal PostSettingOut As Double, ByVal strutType As String, Optional ByVal forEaves As Boolean = False, Optional ByVal IsTest As Boolean = False) As Boolean
        Dim angCS As CS3d
        Dim angXAxis As Vector3d
        Dim Origin As Point3d

        Dim StartPtFirst As Point3d
        Dim StartPtSecond As Point3d

        Dim _Axis As Axis

        Dim CenterLine As StraightBeam
        Dim SideRail As StraightBeam

        Dim bRes As Boolean

        Dim pointRes As Point3d

        Dim IsSym As Boolean

        Dim IsSecondCreated As Boolean
        Dim IsThirdCreated As Boolean

		angCS = New CS3d

        ' Works on a copy so SystemCS keeps its own origin when the origin is moved below.
        angCS.setFrom(Me.SystemCS)

		angXAxis = New Vector3d
		Origin = New Point3d

		angXAxis.setFrom(angCS.XAxis)
		angXAxis.Normalize()
        angXAxis.Multiply(SettingOut)

        Origin.setFrom(angCS.Origin)
        Origin.Add(angXAxis)

        angCS.Origin = Origin

		StartPtFirst = New Point3d
		StartPtSecond = New Point3d
		' For eaves the last side rail is paired with the eaves beam; otherwise the rail at
		' m_RailCount is paired with the rail at m_RailCount + 1.
		If forEaves = True Then
			SideRail = Me.SideRails(Me.SideRails.Count - 1)

            CenterLine = Me.EavesBeam
		Else
			SideRail = Me.SideRails(m_RailCount)

			CenterLine = Me.SideRails(m_RailCount + 1)

		End If
        ' The huge local Y places the ray start outside the members, at gauge line plus brace
        ' offset in Z.
        StartPtFirst.Create(0, 9999999.0, RailData.GaugeLine1 + Me.m_DiagonalBrace.OffsetZ)
		StartPtFirst.TransformBy(angCS.Matrix3d)

        _Axis = New Axis
        _Axis.Direction.setFrom(angCS.YAxis)
        _Axis.Origin.setFrom(StartPtFirst)

        bRes = False

		pointRes = New Point3d
        bRes = _Axis.IntersectWithBeam(SideRail, pointRes, eBodyContext.kNormal, True, False)

        If bRes = False Then
            Throw New CancelRuleException
        End If
        StartPtFirst.setFrom(pointRes)
		If forEaves = True Then
            ' On the eaves beam the hit is taken at Height - 10 and is brought back to gauge
            ' height below.
            StartPtSecond.Create(0, -9999999.0, RailData.Height - 10)

        Else
            StartPtSecond.Create(0, -9999999.0, RailData.GaugeLine1 + Me.m_DiagonalBrace.OffsetZ)
        End If
		StartPtSecond.TransformBy(angCS.Matrix3d)

        _Axis.Direction.setFrom(angCS.YAxis)


        _Axis.Direction.Multiply(-1)
        _Axis.Origin.setFrom(StartPtSecond)

        bRes = _Axis.IntersectWithBeam(CenterLine, pointRes, eBodyContext.kNormal, True, False)
        If bRes = False Then
            Throw New CancelRuleException
        End If
        StartPtSecond.setFrom(pointRes)
        ' Example: GaugeLine1 40, OffsetZ 10, Height 200 gives 50 - 190 = -140, so the eaves end
        ' moves 140 along negative Z.
        If forEaves = True Then

            angXAxis.setFrom(angCS.ZAxis)

            angXAxis.Normalize()
            angXAxis.Multiply((RailData.GaugeLine1 + Me.m_DiagonalBrace.OffsetZ) - (RailData.Height - 10))

            StartPtSecond.Add(angXAxis)

        End If

        If strutType = "SS" Then
            angXAxis.setFrom(angCS.XAxis)
            angXAxis.Normalize()

            angXAxis.Multiply(Me.m_StrutStaggerFact * (m_StrutData.HolesPitch_X / 2))
            StartPtFirst.Add(angXAxis)
            ' The far end is staggered only for rows that are neither first nor last.
            If Me.m_RowCount <> 0 AndAlso Me.m_NumberOfRows - 1 <> m_RowCount Then
                StartPtSecond.Add(angXAxis)
            End If
        End If
        IsSym = False

		IsSecondCreated = False
		IsThirdCreated = False
        ' With 5 rows the middle is 3, so rows 0–1 build the -1 side, rows 3–4 build the +1 side,
        ' and row 2 builds both as symmetric; an even count never hits the middle.
        If m_RowCount + 1 < (Me.m_NumberOfRows + 1) / 2 Then
            IsSecondCreated = CreateSingleZenreNiaBrace(-1, PreSettingOut, StartPtFirst, StartPtSecond, strutType, False, SideRail, CenterLine, forEaves, IsTest)
        ElseIf m_RowCount + 1 > (Me.m_NumberOfRows + 1) / 2 Then
            IsThirdCreated = CreateSingleZenreNiaBrace(1, PostSettingOut, StartPtFirst, StartPtSecond, strutType, False, SideRail, CenterLine, forEaves, IsTest)
        Else
            If m_NumberOfRows > 2 Then
                IsSym = True
            End If
            IsSecondCreated = CreateSingleZenreNiaBrace(-1, PreSettingOut, StartPtFirst, StartPtSecond, strutType, IsSym, SideRail, CenterLine, forEaves, IsTest)
            IsThirdCreated = CreateSingleZenreNiaBrace(1, PostSettingOut, StartPtFirst, StartPtSecond, strutType, IsSym, SideRail, CenterLine, forEaves, IsTest)

        End If
        If IsSecondCreated = True OrElse IsThirdCreated = True Then
            Return True
        End If

        Return False

    End Function

#End Region

End Class
