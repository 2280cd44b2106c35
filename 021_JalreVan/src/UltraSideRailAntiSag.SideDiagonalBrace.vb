' Places the side diagonal braces for one row of one side rail bay, as part of the
' UltraSideRailAntiSag class. A copy of the system coordinate system is moved to the row's
' setting-out position. Its Y axis is probed against the bottom and top supports to find the brace
' end points. Those points are then shifted for rail cleat thickness, column fixing or the cleat
' offset. Where the row falls within m_RowSetoutCount for the current m_RailCount decides whether
' the left brace, the right brace or both are built through CreateSinglePRIRORASideBrace.
Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

#Region "Variables"

#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns True only when both side results are True, and a side that needs no brace in this
    ''' row counts as True. Throws CancelRuleException if a probe line misses either support.
    ''' LessThanMinAng and GreaterThanMaxAng are only handed on to CreateSinglePRIRORASideBrace.
    ''' </summary>
    Private Function CreatePRIRORASideDiagonalBrace(ByVal dbData As DiagonalBrace, ByVal PreSettingOut As Double, ByVal SettingOut As Double, ByVal PostSettingOut As Double, ByVal strutType As String, Optional ByVal forEaves As Boolean = False, Optional ByVal IsTest As Boolean = False, Optional ByRef LessThanMinAng As Boolean = False, Optional ByRef GreaterThanMaxAng As Boolean = False, Optional ByVal IsPCRExist As Boolean = False) As Boolean
        ' Works on a copy of SystemCS, so moving the origin leaves the shared system untouched;
        ' after the move, local x = 0 is the row's setting-out position.
        Dim CS As New CS3d
        CS.setFrom(Me.SystemCS)
        Dim translate As New Vector3d
        Dim temPoint As New Point3d
        translate.setFrom(CS.XAxis)
        translate.Normalize()
        translate.Multiply(SettingOut) 'array setting out
        temPoint.setFrom(CS.Origin)
        temPoint.Add(translate)
        CS.Origin = temPoint

        Dim pRT As New Point3d   'distance needed in determining the Start Point of Diagonal Brace
        Dim pRB As New Point3d    'distance needed in determining the End Point of Diagonal Brace
        ' pSupB is the member on which pRT is found, and pSupT is the member on which pRB and pRT1
        ' are found.
        Dim pSupB As StraightBeam
        Dim pSupT As StraightBeam
        Dim pTempPoint As Point3d
        ' For eaves the bay runs from the last side rail to the eaves beam; otherwise from rail
        ' m_RailCount to the next rail, so m_RailCount + 1 must be a valid index.
        If forEaves Then
            pSupB = Me.SideRails.Item(Me.SideRails.Count - 1)
            pSupT = Me.EavesBeam
        Else
            pSupB = Me.SideRails.Item(Me.m_RailCount)
            pSupT = Me.SideRails.Item(Me.m_RailCount + 1)
        End If

        ' Starts from a point far along local +Y at gauge-line height and casts a line along the Y
        ' axis; the hit on pSupB becomes pRT, and a miss cancels the rule.
        pRT.Create(0, 9999999, Me.RailData.GaugeLine1)
        pRT.TransformBy(CS.Matrix3d)
        Dim pAxis As New Axis
        pAxis.Direction.setFrom(CS.YAxis)
        pAxis.Origin.setFrom(pRT)
        Dim bSuc As Boolean = False
        pTempPoint = New Point3d
        bSuc = pAxis.IntersectWithBeam(pSupB, pTempPoint, eBodyContext.eGeneralBody, True, False)
        If bSuc = False Then
            Throw New CancelRuleException
        Else
            pRT.setFrom(pTempPoint)
        End If

        ' For eaves the top probe is set at Height - 10 rather than the gauge line so that it
        ' meets the eaves beam; it is brought back to the gauge line after the intersection.
        If forEaves Then
            pRB.Create(0, -9999999, Me.RailData.Height - 10)
        Else
            pRB.Create(0, -9999999, Me.RailData.GaugeLine1)
        End If

        pRB.TransformBy(CS.Matrix3d)
        pAxis.Direction.setFrom(CS.YAxis)
        pAxis.Direction.Multiply(-1)
        pAxis.Origin.setFrom(pRB)
        bSuc = pAxis.IntersectWithBeam(pSupT, pTempPoint, eBodyContext.eGeneralBody, True, False)
        If bSuc = False Then
            Throw New CancelRuleException
        Else
            pRB.setFrom(pTempPoint)
        End If
        ' The hit lies on the probe line, so its local z is Height - 10, and adding GaugeLine1 -
        ' (Height - 10) returns it to the gauge line. For example, Height 200 and GaugeLine1 60
        ' give a shift of -130, taking z from 190 to 60.
        If forEaves Then
            translate.setFrom(CS.ZAxis)
            translate.Normalize()
            translate.Multiply(Me.RailData.GaugeLine1 - (Me.RailData.Height - 10))
            pRB.Add(translate)
        End If

        Dim Support1TopFlangeOffset As Double = 0
        Dim Support2TopFlangeOffset As Double = 0
        ' These offsets are only needed when either side uses column fixing; otherwise both stay
        ' zero.
        If SideDiagonalBraceTopFixingLeft = "ColumnFixing" OrElse SideDiagonalBraceTopFixingRight = "ColumnFixing" Then
            Dim SupportHeight As Double
            'Support1TopFlangeOffset
            SupportHeight = Support1.getProfType().getGeometricalData(eProfCommonData.eSectionHeight)
            ' Each offset is the distance of the support's start-end section centre from the local
            ' XY plane, less half the section depth. For example, a centre at local z = -250 with
            ' depth 300 gives 250 - 150 = 100.
            temPoint = GeometryHelpers.CrossSectionCentre(Support1, eBeamEnd.eEndStart)
            temPoint.TransformBy(CS.Matrix3d.Inverse)
            Support1TopFlangeOffset = Math.Abs(temPoint.z) - (SupportHeight / 2)

            'Support2TopFlangeOffset
            SupportHeight = Support2.getProfType().getGeometricalData(eProfCommonData.eSectionHeight)
            temPoint = GeometryHelpers.CrossSectionCentre(Support2, eBeamEnd.eEndStart)
            temPoint.TransformBy(CS.Matrix3d.Inverse)
            Support2TopFlangeOffset = Math.Abs(temPoint.z) - (SupportHeight / 2)

            'must be moved down Me.RailData.GaugeLine1
            translate.setFrom(CS.ZAxis)
            translate.Normalize()
            translate.Multiply(-Me.RailData.GaugeLine1)
        End If

        'For created the PCR first
        Dim pRT1 As New Point3d
        ' pRT1 copies the top point before any left-side cleat shift, so the right brace gets its
        ' own top point.
        pRT1.setFrom(pRB)

        Dim boolIfNormalPcrRow As Boolean
        'cleat offset
        Dim cleatThickness As Double
        Dim cleatFlagA As Boolean
        Dim cleatFlagB As Boolean
        Dim cleatExtra As Double


        ' Cleat adjustment applies to the first row, to the last row of this rail, or to any row
        ' when IsPCRdrawn. It is skipped in test runs, and it is skipped when both top fixings are
        ' ColumnFixing.
        If Me.m_RowCount = 0 OrElse Me.m_RowCount = Me.m_RowSetoutCount(Me.m_RailCount) - 1 OrElse IsPCRdrawn Then
            If IsTest = False Then
                If SideDiagonalBraceTopFixingLeft <> "ColumnFixing" OrElse SideDiagonalBraceTopFixingRight <> "ColumnFixing" Then
                    boolIfNormalPcrRow = True
                    ' boolIfNormalPcrRow becomes False when CheckRailFlange reports a hit for the
                    ' top support near pRT. Together with IsCSection it decides below whether the
                    ' cleat thickness is applied.
                    If CheckRailFlange(CS, pSupT, pRT, Me.RailData.Height - Me.RailData.GaugeLine1 - 3, 3) Then
                        boolIfNormalPcrRow = False
                    End If
                    temPoint.setFrom(pRB)
                    translate.setFrom(CS.XAxis)
                    translate.Normalize()
                    Dim pCleatOffset As New Vector3d
                    ' Moving back by SettingOut puts temPoint at the SystemCS origin's x, the left
                    ' end of the bay, where the left cleat bolt is searched for on pSupT.
                    If (Me.m_RowCount = 0) OrElse Me.IsPCRdrawn Then
                        translate.Multiply(-SettingOut)
                        temPoint.Add(translate)
                        'get cleat thickness and move points according to IsCSection
                        Dim checkspaceBoltExist As Bolt

                        ' The search distance follows the fixing type: 50 for firewall cleats, the
                        ' configured left bolt position for non-standard cleats, and 33 otherwise.
                        If SideDiagonalBraceTopFixingLeft = "RailCleatFirewall" Then
                            checkspaceBoltExist = Me.GetNearestBolt(pSupT, 50, temPoint, False, Nothing, Nothing, False)
                        ElseIf SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard" Then
                            checkspaceBoltExist = Me.GetNearestBolt(pSupT, Me.SideDiagonalBraceBoltPositionXLeft, temPoint, False, Nothing, Nothing, False)
                        Else
                            checkspaceBoltExist = Me.GetNearestBolt(pSupT, 33, temPoint, False, Nothing, Nothing, False)
                        End If

                        If Not checkspaceBoltExist Is Nothing Then
                            cleatThickness = Me.GetRailCleatThickness(checkspaceBoltExist, temPoint, cleatFlagA, cleatFlagB, cleatExtra)
                        End If
                        ' The thickness is applied along -Y. If no bolt was found, cleatThickness
                        ' keeps its current value, which is zero at this point.
                        pCleatOffset.setFrom(CS.YAxis)
                        pCleatOffset.Normalize()
                        pCleatOffset.Multiply(-cleatThickness)
                        ' The offset is applied when IsCSection and boolIfNormalPcrRow differ: C
                        ' sections shift only in rows where CheckRailFlange found a hit, and other
                        ' sections only where it did not.
                        If Me.IsCSection = True Then
                            If boolIfNormalPcrRow = False Then
                                pRB.Add(pCleatOffset)
                            End If
                        Else
                            If boolIfNormalPcrRow = True Then
                                pRB.Add(pCleatOffset)
                            End If
                        End If
                    End If

                    temPoint.setFrom(pRT1)
                    translate.setFrom(CS.XAxis)
                    translate.Normalize()
                    ' Adding BaySpan - SettingOut moves temPoint to the right end of the bay. The
                    ' bolt search mirrors the left side with the final flag True and adjusts pRT1
                    ' instead of pRB. If no bolt is found, cleatThickness keeps its current value,
                    ' which is the left-side thickness when the left search ran.
                    If (Me.m_RowCount = Me.m_RowSetoutCount(Me.m_RailCount) - 1) OrElse Me.IsPCRdrawn Then
                        translate.Multiply(Me.BaySpan - SettingOut)
                        temPoint.Add(translate)
                        'get cleat thickness and move points according to IsCSection
                        Dim checkspaceBoltExist As Bolt
                        If SideDiagonalBraceTopFixingRight = "RailCleatFirewall" Then
                            checkspaceBoltExist = Me.GetNearestBolt(pSupT, 50, temPoint, False, Nothing, Nothing, True)
                        ElseIf SideDiagonalBraceTopFixingRight = "RailCleatNonStandard" Then
                            checkspaceBoltExist = Me.GetNearestBolt(pSupT, Me.SideDiagonalBraceBoltPositionXRight, temPoint, False, Nothing, Nothing, True)
                        Else
                            checkspaceBoltExist = Me.GetNearestBolt(pSupT, 33, temPoint, False, Nothing, Nothing, True)
                        End If
                        If Not checkspaceBoltExist Is Nothing Then
                            cleatThickness = Me.GetRailCleatThickness(checkspaceBoltExist, temPoint, cleatFlagA, cleatFlagB, cleatExtra)
                        End If
                        pCleatOffset.setFrom(CS.YAxis)
                        pCleatOffset.Normalize()
                        pCleatOffset.Multiply(-cleatThickness)
                        If Me.IsCSection = True Then
                            If boolIfNormalPcrRow = False Then
                                pRT1.Add(pCleatOffset)
                            End If
                        Else
                            If boolIfNormalPcrRow = True Then
                                pRT1.Add(pCleatOffset)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' IsDB1Pitch2 can only become True in the middle-row case below.
        Dim IsDB1Pitch2 As Boolean = False

        Dim boolLeftDiaBraceFixing As Boolean = False, boolRightDiaBraceFixing As Boolean = False

        ' Rows are split around the midpoint (count + 1) / 2, using floating division. With 5 rows
        ' the midpoint is 3, so rows 0 and 1 get a left brace, row 2 gets both, and rows 3 and 4
        ' get a right brace. With 4 rows the midpoint is 2.5, so no row gets both.
        If Me.m_RowCount + 1 < (Me.m_RowSetoutCount(Me.m_RailCount) + 1) / 2 Then
            ' For a column-fixed first row, or any row when IsPCRdrawn, both ends drop by
            ' Support1's top flange offset plus the gauge line. The top end also moves along -Y by
            ' the left Y setting-out less the hole pitch. Otherwise both ends shift along Z by the
            ' cleat offset.
            If SideDiagonalBraceTopFixingLeft = "ColumnFixing" Then
                If Me.m_RowCount = 0 OrElse Me.IsPCRdrawn Then
                    translate.setFrom(CS.ZAxis)
                    translate.Normalize()
                    translate.Multiply(-Support1TopFlangeOffset - Me.RailData.GaugeLine1)
                    pRT.Add(translate)
                    pRB.Add(translate)
                    translate.setFrom(CS.YAxis)
                    translate.Normalize()
                    translate.Multiply(-(Me.SideDiagonalBraceSettingOutYLeft - dbData.HolesPitchY))
                    pRB.Add(translate)
                Else
                    translate.setFrom(CS.ZAxis)
                    translate.Normalize()
                    translate.Multiply(dbData.Cleat.Offset)
                    pRT.Add(translate)
                    pRB.Add(translate)
                End If
            Else
                translate.setFrom(CS.ZAxis)
                translate.Normalize()
                translate.Multiply(dbData.Cleat.Offset)
                pRT.Add(translate)
                pRB.Add(translate)
            End If
            ' Side sign -1 with PreSettingOut builds the left brace from pRT to pRB, and the right
            ' side is marked done because this row needs no right brace.
            boolLeftDiaBraceFixing = CreateSinglePRIRORASideBrace(dbData, -1, PreSettingOut, pRT, pRB, strutType, False, pSupB, pSupT, forEaves, IsTest, LessThanMinAng, GreaterThanMaxAng, IsPCRExist)
            boolRightDiaBraceFixing = True
        ElseIf Me.m_RowCount + 1 > (Me.m_RowSetoutCount(Me.m_RailCount) + 1) / 2 Then


            If SideDiagonalBraceTopFixingRight = "ColumnFixing" Then
                If Me.m_RowCount = Me.m_RowSetoutCount(Me.m_RailCount) - 1 OrElse Me.IsPCRdrawn Then
                    translate.setFrom(CS.ZAxis)
                    translate.Normalize()
                    translate.Multiply(-Support2TopFlangeOffset - Me.RailData.GaugeLine1)
                    pRT.Add(translate)
                    pRT1.Add(translate)
                    translate.setFrom(CS.YAxis)
                    translate.Normalize()
                    translate.Multiply(-(Me.SideDiagonalBraceSettingOutYRight - dbData.HolesPitchY))
                    pRT1.Add(translate)
                Else
                    translate.setFrom(CS.ZAxis)
                    translate.Normalize()
                    translate.Multiply(dbData.Cleat.Offset)
                    pRT.Add(translate)
                    pRT1.Add(translate)
                End If
            Else
                translate.setFrom(CS.ZAxis)
                translate.Normalize()
                translate.Multiply(dbData.Cleat.Offset)
                pRT.Add(translate)
                pRT1.Add(translate)
            End If
            ' Side sign 1 with PostSettingOut builds the right brace from pRT to pRT1, and the
            ' left side counts as done.
            boolRightDiaBraceFixing = CreateSinglePRIRORASideBrace(dbData, 1, PostSettingOut, pRT, pRT1, strutType, False, pSupB, pSupT, forEaves, IsTest, LessThanMinAng, GreaterThanMaxAng, IsPCRExist)
            boolLeftDiaBraceFixing = True

        Else
            ' The middle row gets both braces. pRTL copies pRT before any shift, so the left and
            ' right bottom points are adjusted independently.
            Dim pRTL As New Point3d
            pRTL.setFrom(pRT)
            If SideDiagonalBraceTopFixingLeft = "ColumnFixing" Then
                ' In the middle row the column-fixing shift is used only when the rail has a
                ' single row, or when IsPCRdrawn.
                If Me.m_RowSetoutCount(Me.m_RailCount) = 1 OrElse Me.IsPCRdrawn Then
                    translate.setFrom(CS.ZAxis)
                    translate.Normalize()
                    translate.Multiply(-Support1TopFlangeOffset - Me.RailData.GaugeLine1)
                    pRT.Add(translate)
                    pRB.Add(translate)
                    translate.setFrom(CS.YAxis)
                    translate.Normalize()
                    translate.Multiply(-(Me.SideDiagonalBraceSettingOutYLeft - dbData.HolesPitchY))
                    pRB.Add(translate)
                Else
                    translate.setFrom(CS.ZAxis)
                    translate.Normalize()
                    translate.Multiply(dbData.Cleat.Offset)
                    pRT.Add(translate)
                    pRB.Add(translate)
                End If
            Else
                translate.setFrom(CS.ZAxis)
                translate.Normalize()
                translate.Multiply(dbData.Cleat.Offset)
                pRT.Add(translate)
                pRB.Add(translate)
            End If
            ' Same rule for the right brace, shifting pRTL and pRT1 with Support2's offset and the
            ' right Y setting-out.
            If SideDiagonalBraceTopFixingRight = "ColumnFixing" Then
                If Me.m_RowSetoutCount(Me.m_RailCount) = 1 OrElse Me.IsPCRdrawn Then
                    translate.setFrom(CS.ZAxis)
                    translate.Normalize()
                    translate.Multiply(-Support2TopFlangeOffset - Me.RailData.GaugeLine1)
                    pRTL.Add(translate)
                    pRT1.Add(translate)
                    translate.setFrom(CS.YAxis)
                    translate.Normalize()
                    translate.Multiply(-(Me.SideDiagonalBraceSettingOutYRight - dbData.HolesPitchY))
                    pRT1.Add(translate)
                Else
                    translate.setFrom(CS.ZAxis)
                    translate.Normalize()
                    translate.Multiply(dbData.Cleat.Offset)
                    pRTL.Add(translate)
                    pRT1.Add(translate)
                End If
            Else
                translate.setFrom(CS.ZAxis)
                translate.Normalize()
                translate.Multiply(dbData.Cleat.Offset)
                pRTL.Add(translate)
                pRT1.Add(translate)
            End If


            ' IsDB1Pitch2 goes to both braces as True when the rail has more than two rows, but it
            ' is forced back to False when IsPCRExist.
            If Me.m_RowSetoutCount(Me.m_RailCount) > 2 Then
                IsDB1Pitch2 = True
            End If
            If IsPCRExist = True Then
                IsDB1Pitch2 = False
            End If
            boolLeftDiaBraceFixing = CreateSinglePRIRORASideBrace(dbData, -1, PreSettingOut, pRT, pRB, strutType, IsDB1Pitch2, pSupB, pSupT, forEaves, IsTest, LessThanMinAng, GreaterThanMaxAng, IsPCRExist)
            boolRightDiaBraceFixing = CreateSinglePRIRORASideBrace(dbData, 1, PostSettingOut, pRTL, pRT1, strutType, IsDB1Pitch2, pSupB, pSupT, forEaves, IsTest, LessThanMinAng, GreaterThanMaxAng, IsPCRExist)
        End If
        ' Both sides must succeed; either False result makes the method return False.
        If (boolLeftDiaBraceFixing = True) Then
            If (boolRightDiaBraceFixing = True) Then
                Return True
            End If
        End If
        Return False

    End Function

#End Region

End Class
