' Lays out the anti-sag system of one roof bay between an eaves member and a ridge member. It
' decides which purlin gaps carry diagonal braces, fixes the set-out intervals of the strut rows
' along the bay, reads section data from the accessory database tables and then calls the
' base-class creation routines for struts, diagonal braces and eaves braces. Control runs once, in
' this order: brace levels from the strut-distance rule, intervals from eaves brace cleats, the
' cladding/slope/span table, restoring user intervals, compacting the interval arrays, database
' lookups, then object creation. The compacted arrays (m_SettingOut, m_EavesBraceSettingOuts,
' m_SettingOutUpper, m_FirstSettingOuts) and the matrix m_IsDiagonalBrace are shared state that
' the creation loops read, so they must be final before the first Create call.
' DiagonalBracePurlinLevels is both input and output: it is parsed into the matrix and rebuilt
' from it at the end.
Option Strict Off
Option Explicit On
Imports ASBaseLibrary
Imports System.Math
Partial Public Class UltraRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

#Region "Main Function"

    ''' <summary>
    ''' Returns nothing; its results are the model objects it creates plus the properties and m_
    ''' fields it writes. Every check that throws CancelRuleException (cleat order, tiled steel deck
    ''' span limit) runs before the first creation call, so a cancelled run leaves no partly built
    ''' bay from this method.
    ''' </summary>
    Private Sub CreateUltraRoofObjects()
        ' Rounding lets near-threshold values land on the threshold, e.g. a slope of 29.999999999
        ' becomes 30 and so falls in the "<= 30" bands below.
        RoofSlope = System.Math.Round(RoofSlope, 8)
        RoofBaySpan = System.Math.Round(RoofBaySpan, 4)
        ' A cantilever bay is never handled as restraining cladding, so it falls into the generic
        ' branch of the cladding table that splits the span by length alone.
        If IsCantilever AndAlso CladdingType = "Restraining" Then
            CladdingType = "NonRestraining"
        End If
        ' Reset on every run; only the restraining branches for slopes up to 20 degrees and spans
        ' up to 10000 set it again, where DecreaseNoOfStandardRows picks one of two row counts.
        HaveTwoOptionsForRows = False

        Dim I As Integer
        Dim profilevalue As Integer
        Dim dSettingOut1 As Double
        Dim dSettingOut2 As Double
        Dim dSettingOut3 As Double
        Dim dSettingOut4 As Double
        Dim dSettingOut5 As Double
        Dim dRoofSettingOut1 As Double
        Dim dRoofSettingOut2 As Double
        Dim dRoofSettingOut3 As Double
        Dim dRoofSettingOut4 As Double
        Dim dRoofSettingOut5 As Double
        ' Reused: first as the number of evenly spaced brace levels, later as the cleat count
        ' clamped to four.
        Dim nNoOfRows As Integer
        Dim sDiagonalBracePurlinLevels As String = ""
        Dim bDRIsInside As Boolean
        Dim bIsPurlinTie As Boolean
        Dim bIsDroppedEavesTie As Boolean
        ' Index of the first gap the main loops start from: 1 when gap 0 holds a separate first
        ' row, otherwise 0.
        Dim oSagbarPosition As Integer
        Dim oPurlin As AstSTEELAUTOMATIONLib.StraightBeam
        Dim sAdjSystemType As String
        Dim dTempDist As Double
        Dim dTempDist2 As Double
        Dim dTempDist3 As Double
        Dim nPurlinCount As Integer
        ' Entry i is the distance across the purlins from purlin i to purlin i+1; the brace level
        ' walks below sum these gaps.
        Dim dSetOutsOfCurrentRow() As Double

        Dim dColdRolledWidth As Double
        Dim dAntiSagWidth As Double

        Dim oPointA As DSCGEOMCOMLib.Point3d
        Dim oPointC As New DSCGEOMCOMLib.Point3d
        Dim oCS As DSCGEOMCOMLib.CS3d

        Dim dBraceCentre As Double
        Dim bIsDiagRodPureTension As Boolean
        Dim oBraceEbs As AstSTEELAUTOMATIONLib.StraightBeam
        Dim bDoCalculationFirst As Boolean
        Dim bDoCalculationSecond As Boolean
        Dim nPos As Integer

        ' Largest run across the purlins allowed without a diagonal brace level; stays zero when
        ' the design rule is off or no table case matches.
        Dim nMaxStrutDist As Double = 0
        Dim nTempSO As Integer
        Dim nIndex As Integer
        Dim oCrossDistTable As DSCODBCCOMLib.OdbcTable
        Dim sSagbarType As String
        Dim sSagbarAdjToSRSType As String
        Dim sCrossOffParentSagbarEdge As String

        Dim oClassTable As DSCODBCCOMLib.OdbcTable

        Dim bRowWithDiagBrace As Boolean
        Dim bDiagInd As Boolean
        Dim sVDiagBraceSagBarType As String

#Region "Initialising and variable/function calls"
        oPointA = New DSCGEOMCOMLib.Point3d
        ' The lower edge of the braced depth is the eaves beam when there is one, otherwise the
        ' first purlin; its profile width is kept so half of it can be added to reach the outer
        ' edge.
        If IsEavesBeam Then
            oPointA = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(CType(EavesBeam, AstSTEELAUTOMATIONLib.IBeam), AstSTEELAUTOMATIONLib.eBeamEnd.eBeamEndStart)
            dColdRolledWidth = CType(EavesBeam, AstSTEELAUTOMATIONLib.IStraightBeam).getProfType.getGeometricalData( _
            AstSTEELAUTOMATIONLib.eProfCommonData.eProfGD_Width)
        Else
            oPointA = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(Purlins(0), AstSTEELAUTOMATIONLib.eBeamEnd.eBeamEndStart)
            dColdRolledWidth = Purlins(0).getProfType.getGeometricalData(
AstSTEELAUTOMATIONLib.eProfCommonData.eProfGD_Width)
        End If

        ' The upper edge is the ridge eaves beam when there is one, otherwise the last purlin,
        ' again with its profile width.
        If IsRidgeEavesBeam Then
            oPointC = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(CType(RidgeEavesBeam, AstSTEELAUTOMATIONLib.IBeam), AstSTEELAUTOMATIONLib.eBeamEnd.eBeamEndStart)
            dAntiSagWidth = CType(RidgeEavesBeam, AstSTEELAUTOMATIONLib.IStraightBeam).getProfType.getGeometricalData( _
           AstSTEELAUTOMATIONLib.eProfCommonData.eProfGD_Width)
        Else
            oPointC = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(Purlins(NumberOfPurlins - 1), AstSTEELAUTOMATIONLib.eBeamEnd.eBeamEndStart)
            dAntiSagWidth = Purlins(NumberOfPurlins - 1).getProfType.getGeometricalData(
AstSTEELAUTOMATIONLib.eProfCommonData.eProfGD_Width)
        End If
        ' Both points are taken into the system coordinate system through the inverse of its
        ' matrix; the code treats y there as the direction across the purlins and x as the
        ' direction along the bay.
        oPointA.TransformBy(CType(CType(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d, DSCGEOMCOMLib.Matrix3d).Inverse)
        oPointC.TransformBy(CType(CType(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d, DSCGEOMCOMLib.Matrix3d).Inverse)
        ' Centre-to-centre distance plus half of each end member's width gives the overall braced
        ' depth, e.g. centres 9000 apart with widths 60 and 80 give 9000 + 30 + 40 = 9070.
        dBraceCentre = System.Math.Abs(oPointC.y - oPointA.y) + dColdRolledWidth / 2 + dAntiSagWidth / 2

        ' One slot more than the purlin count; only indexes 0 to NumberOfPurlins-2 are filled
        ' below and the rest stay zero.
        ReDim dSetOutsOfCurrentRow(NumberOfPurlins)
        For nPurlinCount = 0 To NumberOfPurlins - 2
            oPurlin = Purlins(nPurlinCount)
            oPointA = oPurlin.StartPoint
            oPurlin = Purlins(nPurlinCount + 1)
            oPointC = oPurlin.StartPoint
            oPointA.TransformBy(CType(CType(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d, DSCGEOMCOMLib.Matrix3d).Inverse)
            oPointC.TransformBy(CType(CType(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d, DSCGEOMCOMLib.Matrix3d).Inverse)
            dSetOutsOfCurrentRow(nPurlinCount) = System.Math.Abs(oPointC.y - oPointA.y)
        Next nPurlinCount

        ' With the design rule on, DiagonalBracePurlinLevels is worked out from the geometry here;
        ' with it off, whatever levels the property already holds are parsed unchanged further
        ' down.
        If DiagonalBraceUseDesingRule Then
            ' Limit table: tiled cladding without steel deck depends on slope alone; other
            ' cladding depends on slope band and bay span on duo-pitch roofs and is 15000 on
            ' mono-pitch roofs. A duo-pitch slope above 65 matches no band and leaves the limit at
            ' zero.
            If CladdingType = "TiledNoSteelDeck" Then
                If RoofSlope <= 30 Then
                    nMaxStrutDist = 6000
                Else
                    nMaxStrutDist = 3600
                End If
            Else
                If RoofCondition = "DuoPitch" Then
                    If RoofSlope <= 3 Then
                        If RoofBaySpan <= 7600 Then
                            nMaxStrutDist = 20000
                        Else
                            nMaxStrutDist = 15000
                        End If
                    ElseIf RoofSlope <= 20 Then
                        If RoofBaySpan <= 6100 Then
                            nMaxStrutDist = 20000
                        Else
                            nMaxStrutDist = 15000
                        End If
                    ElseIf RoofSlope <= 30 Then
                        nMaxStrutDist = 15000
                    ElseIf RoofSlope <= 45 Then
                        nMaxStrutDist = 10000
                    ElseIf RoofSlope <= 65 Then
                        ' Between 45 and 65 degrees restraining cladding keeps 10000; otherwise
                        ' longer bays get tighter limits, e.g. a 7500 bay gives 7000.
                        If CladdingType = "Restraining" Then
                            nMaxStrutDist = 10000
                        ElseIf RoofBaySpan <= 6100 Then
                            nMaxStrutDist = 8000
                        ElseIf RoofBaySpan <= 9000 Then
                            nMaxStrutDist = 7000
                        Else
                            nMaxStrutDist = 6000
                        End If
                    End If
                Else
                    ' MonoPitch
                    nMaxStrutDist = 15000
                End If
            End If
            ' bIsThirdRowDifferent forces level 1 into the list and makes the upward walk start
            ' above it; bIsLastRowDifferent forces the top level NumberOfPurlins-1.
            Dim bIsThirdRowDifferent As Boolean
            Dim bIsLastRowDifferent As Boolean
            bIsThirdRowDifferent = False
            bIsLastRowDifferent = False
            ' Without an eaves beam the bottom level is always forced. With one, it is forced
            ' above 30 degrees when the bottom eaves is not hot rolled or the cladding is tiled
            ' without deck, and at any slope when the cladding is tiled without deck and the
            ' bottom eaves is not hot rolled.
            If Not IsEavesBeam Then
                bIsThirdRowDifferent = True
            Else
                If RoofSlope > 30 AndAlso (Not IsBottomEavesHotRolled OrElse CladdingType = "TiledNoSteelDeck") Then
                    bIsThirdRowDifferent = True
                ElseIf CladdingType = "TiledSteelDeck" AndAlso RoofCondition = "DuoPitch" _
                    AndAlso Not IsEavesBeam Then
                    bIsThirdRowDifferent = True
                ElseIf CladdingType = "TiledNoSteelDeck" AndAlso Not IsBottomEavesHotRolled Then
                    bIsThirdRowDifferent = True
                End If
            End If
            ' Only mono-pitch roofs steeper than 3 degrees force the top level.
            If RoofCondition = "MonoPitch" Then
                If RoofSlope > 3 Then
                    bIsLastRowDifferent = True
                End If
            End If
            ' Levels are spread out only when the braced depth reaches the limit; otherwise just
            ' the forced bottom and top levels are written. A zero limit always takes this branch.
            If dBraceCentre >= nMaxStrutDist Then
                Dim sStringUltraPositions As String = ""
                Dim nSagbarLowPosition As Integer = 0
                Dim nSagbarTopPosition As Integer = NumberOfPurlins - 1
                Dim sPosArr() As String = Nothing
                If bIsThirdRowDifferent And bIsLastRowDifferent Then
                    Dim nDistFromLastPurlin As Double
                    nDistFromLastPurlin = dSetOutsOfCurrentRow(0)
                    ' Walks up from the bottom: the running sum starts with the lowest gap, and
                    ' each time it reaches the limit the level is recorded and the sum restarts
                    ' from the gap just added. With ten purlins, nine gaps of 1500 and a limit of
                    ' 4500 this records 2, 4 and 6. Only gaps 0 to Purlins.Count-3 take part.
                    For nPurlinCount = 0 To Purlins.Count - 4
                        nDistFromLastPurlin += dSetOutsOfCurrentRow(nPurlinCount + 1)
                        If nDistFromLastPurlin >= nMaxStrutDist Then
                            sStringUltraPositions += (nPurlinCount + 1).ToString + ","
                            nDistFromLastPurlin = dSetOutsOfCurrentRow(nPurlinCount + 1)
                        End If
                    Next nPurlinCount

                    ' Removing the trailing comma keeps Split from returning an empty last entry,
                    ' which the first/last reads below rely on.
                    If sStringUltraPositions.EndsWith(",") Then
                        sStringUltraPositions = sStringUltraPositions.Substring(0, sStringUltraPositions.Length - 1)
                    End If

                    If Not sStringUltraPositions Is Nothing AndAlso sStringUltraPositions <> "" Then
                        sPosArr = sStringUltraPositions.Split(","c)
                    End If

                    If Not sPosArr Is Nothing AndAlso sPosArr.Length > 0 Then
                        ' Option Strict Off lets the string element be assigned to an Integer
                        ' directly; only the lowest and highest recorded levels are read.
                        If IsNumeric(sPosArr(0)) Then nSagbarLowPosition = sPosArr(0)
                        If IsNumeric(sPosArr(sPosArr.GetUpperBound(0))) Then nSagbarTopPosition = sPosArr(sPosArr.GetUpperBound(0))
                    End If

                    ' Number of levels above the highest recorded one, up to the top level
                    ' NumberOfPurlins-1.
                    Dim nDiffSagbars As Integer = (NumberOfPurlins - 1) - nSagbarTopPosition
                    If nDiffSagbars < 0 Then nDiffSagbars = 0

                    ' Number of levels from 1 up to just below the lowest recorded one.
                    Dim nTopSagbar As Integer = nSagbarLowPosition - 1
                    If nTopSagbar < 0 Then nTopSagbar = 0

                    ' Half the difference between the room below and the room above is subtracted
                    ' from every level to centre the group; CType to Integer uses banker's
                    ' rounding. In the example, lowest 2 and highest 6 give 9 - 6 = 3 above and 1
                    ' below, so the shift is CInt(-1) = -1 and the levels become 3, 5 and 7.
                    Dim nTwoSagbarDifference As Integer = CType((nTopSagbar - nDiffSagbars) / 2, Integer)

                    sStringUltraPositions = ""
                    If Not sPosArr Is Nothing Then
                        For nPurlinCount = sPosArr.GetLowerBound(0) To sPosArr.GetUpperBound(0)
                            ' Each level is a string, so it is converted through Double before the
                            ' shift is subtracted; each level keeps a trailing comma.
                            nSagbarLowPosition = CType(CType(sPosArr(nPurlinCount), Double) - nTwoSagbarDifference, Integer)
                            sStringUltraPositions += (nSagbarLowPosition).ToString + ","
                        Next
                    End If

                    ' The forced bottom and top levels wrap the centred list, giving 1,3,5,7,9 in
                    ' the example; the list already ends in a comma, so the top level joins
                    ' cleanly. With nothing recorded the result is 1,9.
                    sStringUltraPositions = "1," + sStringUltraPositions
                    sStringUltraPositions &= (NumberOfPurlins - 1).ToString
                    DiagonalBracePurlinLevels = sStringUltraPositions

                ElseIf bIsThirdRowDifferent Then
                    ' Bottom level forced only: the same upward walk, with no centring, and the
                    ' list keeps its trailing comma, e.g. 1,2,4,6, for the example gaps; the empty
                    ' last entry is skipped when the list is parsed.
                    Dim nDistFromLastPurlin As Double
                    nDistFromLastPurlin = dSetOutsOfCurrentRow(0)
                    For nPurlinCount = 0 To Purlins.Count - 4
                        nDistFromLastPurlin += dSetOutsOfCurrentRow(nPurlinCount + 1)
                        If nDistFromLastPurlin >= nMaxStrutDist Then
                            sStringUltraPositions += (nPurlinCount + 1).ToString + ","
                            nDistFromLastPurlin = dSetOutsOfCurrentRow(nPurlinCount + 1)
                        End If
                    Next nPurlinCount
                    sStringUltraPositions = "1," + sStringUltraPositions
                    DiagonalBracePurlinLevels = sStringUltraPositions
                ElseIf bIsLastRowDifferent Then
                    ' Top level forced only: walks down from the top gap, prepending each recorded
                    ' level so the list stays ascending, then appends NumberOfPurlins-1. The same
                    ' nine 1500 gaps and 4500 limit give 3,5,7,,9, and with no level recorded the
                    ' result is ,9; the parser below skips empty entries because IsNumeric("") is
                    ' False.
                    Dim nDistFromLastPurlin As Double
                    nDistFromLastPurlin = dSetOutsOfCurrentRow(Purlins.Count - 2)
                    For nPurlinCount = Purlins.Count - 3 To 1 Step -1
                        nDistFromLastPurlin += dSetOutsOfCurrentRow(nPurlinCount - 1)
                        If nDistFromLastPurlin >= nMaxStrutDist Then
                            sStringUltraPositions = (nPurlinCount + 1).ToString + "," + sStringUltraPositions
                            nDistFromLastPurlin = dSetOutsOfCurrentRow(nPurlinCount - 1)
                        End If
                    Next nPurlinCount
                    sStringUltraPositions &= "," + (NumberOfPurlins - 1).ToString
                    DiagonalBracePurlinLevels = sStringUltraPositions
                Else
                    ' No forced level: the number of brace levels is the braced depth over the
                    ' limit, rounded to nearest, and the levels sit at multiples of the purlin
                    ' count divided by that number. A 16000 depth, a 6000 limit and ten purlins
                    ' give 3 levels with a step of 3, so 3, 6 and 9.
                    If nMaxStrutDist > 0 Then
                        nNoOfRows = CInt(dBraceCentre / nMaxStrutDist)
                    End If
                    ' A zero limit or a depth under half the limit leaves the count at zero, so
                    ' profilevalue stays zero, the loop adds nothing and no level is produced.
                    If nNoOfRows > 0 Then
                        profilevalue = CType((Purlins.Count - 1) / nNoOfRows, Integer)
                    End If

                    For I = 1 To nNoOfRows
                        sStringUltraPositions = sStringUltraPositions & (profilevalue * I).ToString & ","
                    Next I

                    If sStringUltraPositions.EndsWith(",") Then
                        sStringUltraPositions = sStringUltraPositions.Substring(0, sStringUltraPositions.Length - 1)
                    End If

                    If Not sStringUltraPositions Is Nothing AndAlso sStringUltraPositions <> "" Then
                        sPosArr = sStringUltraPositions.Split(","c)
                    End If

                    If Not sPosArr Is Nothing AndAlso sPosArr.Length > 0 Then
                        If IsNumeric(sPosArr(0)) Then nSagbarLowPosition = sPosArr(0)
                        If IsNumeric(sPosArr(sPosArr.GetUpperBound(0))) Then nSagbarTopPosition = sPosArr(sPosArr.GetUpperBound(0))
                    End If

                    Dim nDiffSagbars As Integer = (NumberOfPurlins - 1) - nSagbarTopPosition
                    If nDiffSagbars < 0 Then nDiffSagbars = 0

                    Dim nTopSagbar As Integer = nSagbarLowPosition - 1
                    If nTopSagbar < 0 Then nTopSagbar = 0

                    ' Same centring as the two-forced branch: 3,6,9 leaves 0 levels above and 2
                    ' below, so every level moves down by one to 2,5,8, and the list is left with
                    ' a trailing comma.
                    Dim nTwoSagbarDifference As Integer = CType((nTopSagbar - nDiffSagbars) / 2, Integer)

                    sStringUltraPositions = ""
                    If Not sPosArr Is Nothing Then
                        For nPurlinCount = sPosArr.GetLowerBound(0) To sPosArr.GetUpperBound(0)
                            nSagbarLowPosition = CType(CType(sPosArr(nPurlinCount), Double) - nTwoSagbarDifference, Integer)
                            sStringUltraPositions += (nSagbarLowPosition).ToString + ","
                        Next
                    End If

                End If
                ' Every branch ends here. sDiagonalBracePurlinLevels is still empty, so this
                ' writes the branch's final list to the property; for the forced-level branches
                ' that is the value they already set.
                sDiagonalBracePurlinLevels &= sStringUltraPositions
                DiagonalBracePurlinLevels = sDiagonalBracePurlinLevels
            Else
                ' Depth under the limit: only forced levels. Both forced gives 1,9 for ten
                ' purlins, and top-only gives ,9, whose empty first entry the parser skips.
                DiagonalBracePurlinLevels = ""
                If bIsThirdRowDifferent Then
                    DiagonalBracePurlinLevels = "1," + DiagonalBracePurlinLevels
                End If
                If bIsLastRowDifferent Then
                    If DiagonalBracePurlinLevels.EndsWith(",") Then
                        DiagonalBracePurlinLevels &= (NumberOfPurlins - 1).ToString
                    Else
                        DiagonalBracePurlinLevels &= "," & (NumberOfPurlins - 1).ToString
                    End If
                End If
            End If
        End If

        ' Five-slot scratch array, reused for each set of intervals: first the cleat intervals,
        ' then the source when each interval array is compacted.
        Dim dSODistForRUFromEaves(4) As Double
        Dim dStrutDistFromRidge As Double

        dStrutDistFromRidge = 0
        ' Turns upper eaves brace cleat positions into successive intervals: each cleat's distance
        ' minus the sum of the intervals before it. Cleats at 2000, 5000 and 8000 give 2000, 3000
        ' and 3000. At most four cleats are read.
        nNoOfRows = NumberOfUpperEbCleats
        If nNoOfRows > 4 Then
            nNoOfRows = 4
        End If
        For nPos = 0 To nNoOfRows - 1
            m_SettingOutUpper(nPos) = GetCleatDistToSysCS(                     _
            UpperEavesBraceCleats(nPos)) - dStrutDistFromRidge
            dStrutDistFromRidge = dStrutDistFromRidge + m_SettingOutUpper(nPos)
            dSODistForRUFromEaves(nPos) = m_SettingOutUpper(nPos)
        Next nPos
        ' The fifth interval is what is left of the bay, e.g. 10000 - 2000 - 3000 - 3000 = 2000
        ' when the fourth slot holds zero.
        If nNoOfRows > 0 Then
            m_SettingOutUpper(4) = RoofBaySpan - m_SettingOutUpper(0) -         _
            m_SettingOutUpper(1) - m_SettingOutUpper(2) -                       _
            m_SettingOutUpper(3)
        End If

        dStrutDistFromRidge = 0
        nNoOfRows = NumberOfLowerEbCleats
        If nNoOfRows > 4 Then
            nNoOfRows = 4
        End If
        ' Same conversion for the lower cleats; their intervals overwrite the upper ones in the
        ' scratch array, so when both sides have cleats the lower values win in the slots they
        ' fill.
        For nPos = 0 To nNoOfRows - 1
            m_SettingOutLower(nPos) = GetCleatDistToSysCS(                     _
             LowerEavesBraceCleats(nPos)) - dStrutDistFromRidge
            dStrutDistFromRidge = dStrutDistFromRidge + m_SettingOutLower(nPos)
            dSODistForRUFromEaves(nPos) = m_SettingOutLower(nPos)
        Next nPos
        If nNoOfRows > 0 Then
            m_SettingOutLower(4) = RoofBaySpan - m_SettingOutLower(0) -         _
            m_SettingOutLower(1) - m_SettingOutLower(2) -                       _
            m_SettingOutLower(3)
        End If

        ' Any cleat switches the eaves brace layout to user-defined with the cleat intervals; the
        ' fifth scratch slot is never written by the cleat loops, and the fifth interval is
        ' rebuilt as the remainder in the Select below.
        If NumberOfLowerEbCleats > 0 OrElse NumberOfUpperEbCleats > 0 Then
            EavesBraceSystemType = "UserDefined"
            EavesBraceSettingOut1 = dSODistForRUFromEaves(0)
            EavesBraceSettingOut2 = dSODistForRUFromEaves(1)
            EavesBraceSettingOut3 = dSODistForRUFromEaves(2)
            EavesBraceSettingOut4 = dSODistForRUFromEaves(3)
            EavesBraceSettingOut5 = dSODistForRUFromEaves(4)
        End If

        oCS = New DSCGEOMCOMLib.CS3d
        dTempDist = 0
        ' Checks each lower cleat against the running sum of intervals: the x coordinate of its
        ' mid point, rounded to whole units, must not fall below that sum, otherwise the user is
        ' warned and the rule is cancelled.
        For nPos = 0 To System.Math.Min(NumberOfLowerEbCleats, 4) - 1
            dTempDist = dTempDist + m_SettingOutLower(nPos)
            If nPos < NumberOfLowerEbCleats Then
                oBraceEbs = LowerEavesBraceCleats(nPos)
                oCS = oBraceEbs.getSysCSMid
                oPointC.setFrom(oCS.Origin)
                oPointC.TransformBy(CType(CType(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d, DSCGEOMCOMLib.Matrix3d).Inverse)
                dTempDist2 = System.Math.Round(oPointC.x, 0)
                If dTempDist2 < dTempDist Then
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83588), MsgBoxStyle.Exclamation, ApplicationTitle)
                    Throw New CancelRuleException()
                End If
            End If
        Next nPos

        ' Same ordering check for the upper cleats, with its own message.
        dTempDist = 0
        For nPos = 0 To System.Math.Min(NumberOfUpperEbCleats, 4) - 1
            dTempDist = dTempDist + m_SettingOutUpper(nPos)
            If nPos < NumberOfUpperEbCleats Then
                oBraceEbs = UpperEavesBraceCleats(nPos)
                oCS = oBraceEbs.getSysCSMid
                oPointC.setFrom(oCS.Origin)
                oPointC.TransformBy(CType(CType(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d, DSCGEOMCOMLib.Matrix3d).Inverse)
                dTempDist3 = System.Math.Round(oPointC.x, 0)
                If dTempDist3 < dTempDist Then
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83589), MsgBoxStyle.Exclamation, ApplicationTitle)
                    Throw New CancelRuleException()
                End If
            End If
        Next nPos

        ' Named eaves layouts get fixed even splits and leave the fifth interval untouched;
        ' UserDefined gets the remainder, e.g. 9000 - 2000 - 3000 - 3000 - 0 = 1000.
        Select Case EavesBraceSystemType
            Case "MidSpan"
                EavesBraceSettingOut1 = RoofBaySpan / 2
                EavesBraceSettingOut2 = RoofBaySpan / 2
                EavesBraceSettingOut3 = 0
                EavesBraceSettingOut4 = 0

            Case "ThirdSpan"
                EavesBraceSettingOut1 = RoofBaySpan / 3
                EavesBraceSettingOut2 = RoofBaySpan / 3
                EavesBraceSettingOut3 = RoofBaySpan / 3
                EavesBraceSettingOut4 = 0

            Case "QuarterSpan"
                EavesBraceSettingOut1 = RoofBaySpan / 4
                EavesBraceSettingOut2 = RoofBaySpan / 4
                EavesBraceSettingOut3 = RoofBaySpan / 4
                EavesBraceSettingOut4 = RoofBaySpan / 4

            Case "UserDefined"
                EavesBraceSettingOut5 = RoofBaySpan - EavesBraceSettingOut1 -   _
                EavesBraceSettingOut2 - EavesBraceSettingOut3 -                 _
                EavesBraceSettingOut4
        End Select

        ' Only a user-defined roof layout gets its last interval derived here; standard layouts
        ' are set by the cladding table below.
        Select Case RoofSystemType
            Case "UserDefined"
                SettingOut5 = RoofBaySpan - SettingOut1 - SettingOut2 -         _
                SettingOut3 - SettingOut4
        End Select

#End Region

#Region "Single Restraining"
        ' Keeps the incoming eaves brace and roof intervals so that what the cladding table writes
        ' can be undone for user-defined, non-standard or cantilever layouts.
        dSettingOut1 = EavesBraceSettingOut1
        dSettingOut2 = EavesBraceSettingOut2
        dSettingOut3 = EavesBraceSettingOut3
        dSettingOut4 = EavesBraceSettingOut4
        dSettingOut5 = EavesBraceSettingOut5

        dRoofSettingOut1 = SettingOut1
        dRoofSettingOut2 = SettingOut2
        dRoofSettingOut3 = SettingOut3
        dRoofSettingOut4 = SettingOut4
        dRoofSettingOut5 = SettingOut5
        sVDiagBraceSagBarType = ""

        ' Cladding table: by cladding type, slope band and bay span it picks how the roof rows and
        ' the eaves brace split the span (halves, thirds, quarters or fifths), which strut type
        ' the main rows and any separate first row use, and whether gap 0 gets its own intervals.
        ' A zero interval means no row.
        If CladdingType = "Restraining" Then
            If RoofSlope <= 3 Then
                If RoofBaySpan <= 4500 Then
                    ' With an eaves beam the eaves brace takes its own intervals; without one gap
                    ' 0 gets them as a separate first row. In this shortest-span case the main
                    ' intervals are all zero, so the main rows hold no anti-sag struts.
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 2
                        EavesBraceSettingOut2 = RoofBaySpan / 2
                        EavesBraceSettingOut3 = 0
                        EavesBraceSettingOut4 = 0
                        SettingOut1 = 0
                        SettingOut2 = 0
                        SettingOut3 = 0
                        SettingOut4 = 0
                        ' All-zero roof intervals leave no main row. Unless the saved intervals
                        ' are restored, this later becomes a single mid-span NoAntiSag line used
                        ' only for diagonal braces.
                        m_MainStrutType = "ROOF_SRS"

                    Else
                        m_IsFirstRowDifferent = True
                        m_FirstSettingOuts(0) = RoofBaySpan / 2
                        m_FirstSettingOuts(1) = RoofBaySpan / 2
                        m_FirstSettingOuts(2) = 0
                        m_FirstSettingOuts(3) = 0
                        SettingOut1 = 0
                        SettingOut2 = 0
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_SRS"
                    End If
                ElseIf RoofBaySpan <= 6100 Then
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 2
                        EavesBraceSettingOut2 = RoofBaySpan / 2
                        EavesBraceSettingOut3 = 0
                        EavesBraceSettingOut4 = 0
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"
                    End If
                ElseIf RoofBaySpan <= 7600 Then
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 3
                        EavesBraceSettingOut2 = RoofBaySpan / 3
                        EavesBraceSettingOut3 = RoofBaySpan / 3
                        EavesBraceSettingOut4 = 0
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        m_IsFirstRowDifferent = True
                        m_FirstSettingOuts(0) = RoofBaySpan / 3
                        m_FirstSettingOuts(1) = RoofBaySpan / 3
                        m_FirstSettingOuts(2) = RoofBaySpan / 3
                        m_FirstSettingOuts(3) = 0
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"
                    End If
                ElseIf RoofBaySpan <= 10000 Then
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 3
                        EavesBraceSettingOut2 = RoofBaySpan / 3
                        EavesBraceSettingOut3 = RoofBaySpan / 3
                        EavesBraceSettingOut4 = 0
                        SettingOut1 = RoofBaySpan / 3
                        SettingOut2 = RoofBaySpan / 3
                        SettingOut3 = RoofBaySpan / 3
                        SettingOut4 = 0
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        SettingOut1 = RoofBaySpan / 3
                        SettingOut2 = RoofBaySpan / 3
                        SettingOut3 = RoofBaySpan / 3
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"
                    End If
                Else
                    'Max 10000
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83569),
                        MsgBoxStyle.Information, ApplicationTitle)
                    ' Above 10000 the limit notice has been shown, and the bay still gets
                    ' half-span rows as for spans up to 6100.
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 2
                        EavesBraceSettingOut2 = RoofBaySpan / 2
                        EavesBraceSettingOut3 = 0
                        EavesBraceSettingOut4 = 0
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"
                    End If
                End If
            ElseIf RoofSlope <= 20 Then
                If RoofBaySpan <= 6100 Then
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 2
                        EavesBraceSettingOut2 = RoofBaySpan / 2
                        EavesBraceSettingOut3 = 0
                        EavesBraceSettingOut4 = 0
                        ' DecreaseNoOfStandardRows selects the option with fewer rows, here no
                        ' main rows at all; HaveTwoOptionsForRows records that both options exist
                        ' for this slope and span.
                        If DecreaseNoOfStandardRows Then
                            SettingOut1 = 0
                            SettingOut2 = 0
                            SettingOut3 = 0
                            SettingOut4 = 0

                        Else
                            SettingOut1 = RoofBaySpan / 2
                            SettingOut2 = RoofBaySpan / 2
                            SettingOut3 = 0
                            SettingOut4 = 0
                        End If
                        HaveTwoOptionsForRows = True
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        If DecreaseNoOfStandardRows Then
                            m_IsFirstRowDifferent = True
                            m_FirstSettingOuts(0) = RoofBaySpan / 2
                            m_FirstSettingOuts(1) = RoofBaySpan / 2
                            m_FirstSettingOuts(2) = 0
                            m_FirstSettingOuts(3) = 0
                            SettingOut1 = 0
                            SettingOut2 = 0
                            SettingOut3 = 0
                            SettingOut4 = 0

                        Else
                            SettingOut1 = RoofBaySpan / 2
                            SettingOut2 = RoofBaySpan / 2
                            SettingOut3 = 0
                            SettingOut4 = 0
                        End If
                        HaveTwoOptionsForRows = True
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"

                    End If
                ElseIf RoofBaySpan <= 7600 Then
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 3
                        EavesBraceSettingOut2 = RoofBaySpan / 3
                        EavesBraceSettingOut3 = RoofBaySpan / 3
                        EavesBraceSettingOut4 = 0
                        If DecreaseNoOfStandardRows Then
                            SettingOut1 = 0
                            SettingOut2 = 0
                            SettingOut3 = 0
                            SettingOut4 = 0
                        Else
                            SettingOut1 = RoofBaySpan / 2
                            SettingOut2 = RoofBaySpan / 2
                            SettingOut3 = 0
                            SettingOut4 = 0
                        End If
                        HaveTwoOptionsForRows = True
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        m_IsFirstRowDifferent = True
                        m_FirstSettingOuts(0) = RoofBaySpan / 3
                        m_FirstSettingOuts(1) = RoofBaySpan / 3
                        m_FirstSettingOuts(2) = RoofBaySpan / 3
                        m_FirstSettingOuts(3) = 0
                        If DecreaseNoOfStandardRows Then
                            SettingOut1 = 0
                            SettingOut2 = 0
                            SettingOut3 = 0
                            SettingOut4 = 0
                        Else
                            SettingOut1 = RoofBaySpan / 2
                            SettingOut2 = RoofBaySpan / 2
                            SettingOut3 = 0
                            SettingOut4 = 0
                        End If
                        HaveTwoOptionsForRows = True
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"
                    End If
                ElseIf RoofBaySpan <= 10000 Then
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 3
                        EavesBraceSettingOut2 = RoofBaySpan / 3
                        EavesBraceSettingOut3 = RoofBaySpan / 3
                        EavesBraceSettingOut4 = 0
                        ' With DecreaseNoOfStandardRows the main rows drop from thirds to halves
                        ' while the eaves brace stays at thirds.
                        If DecreaseNoOfStandardRows Then
                            SettingOut1 = RoofBaySpan / 2
                            SettingOut2 = RoofBaySpan / 2
                            SettingOut3 = 0
                            SettingOut4 = 0
                        Else
                            SettingOut1 = RoofBaySpan / 3
                            SettingOut2 = RoofBaySpan / 3
                            SettingOut3 = RoofBaySpan / 3
                            SettingOut4 = 0
                        End If
                        HaveTwoOptionsForRows = True
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        If DecreaseNoOfStandardRows Then
                            m_IsFirstRowDifferent = True
                            m_FirstSettingOuts(0) = RoofBaySpan / 3
                            m_FirstSettingOuts(1) = RoofBaySpan / 3
                            m_FirstSettingOuts(2) = RoofBaySpan / 3
                            m_FirstSettingOuts(3) = 0
                            SettingOut1 = RoofBaySpan / 2
                            SettingOut2 = RoofBaySpan / 2
                            SettingOut3 = 0
                            SettingOut4 = 0
                        Else
                            SettingOut1 = RoofBaySpan / 3
                            SettingOut2 = RoofBaySpan / 3
                            SettingOut3 = RoofBaySpan / 3
                            SettingOut4 = 0
                        End If
                        HaveTwoOptionsForRows = True
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"
                        HaveTwoOptionsForRows = True
                    End If

                Else
                    ' Above 10000 the main struts become ROOF_SRS; without an eaves beam gap 0
                    ' gets quarter-span first rows beneath third-span main rows.
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 3
                        EavesBraceSettingOut2 = RoofBaySpan / 3
                        EavesBraceSettingOut3 = RoofBaySpan / 3
                        EavesBraceSettingOut4 = 0
                        SettingOut1 = RoofBaySpan / 3
                        SettingOut2 = RoofBaySpan / 3
                        SettingOut3 = RoofBaySpan / 3
                        SettingOut4 = 0
                        m_MainStrutType = "ROOF_SRS"
                    Else
                        m_IsFirstRowDifferent = True
                        m_FirstSettingOuts(0) = RoofBaySpan / 4
                        m_FirstSettingOuts(1) = RoofBaySpan / 4
                        m_FirstSettingOuts(2) = RoofBaySpan / 4
                        m_FirstSettingOuts(3) = RoofBaySpan / 4
                        SettingOut1 = RoofBaySpan / 3
                        SettingOut2 = RoofBaySpan / 3
                        SettingOut3 = RoofBaySpan / 3
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_SRS"
                    End If
                End If
            ElseIf RoofSlope <= 30 Then
                If RoofBaySpan <= 6100 Then
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 2
                        EavesBraceSettingOut2 = RoofBaySpan / 2
                        EavesBraceSettingOut3 = 0
                        EavesBraceSettingOut4 = 0
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"
                    End If
                ElseIf RoofBaySpan <= 7600 Then
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 3
                        EavesBraceSettingOut2 = RoofBaySpan / 3
                        EavesBraceSettingOut3 = RoofBaySpan / 3
                        EavesBraceSettingOut4 = 0
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        m_IsFirstRowDifferent = True
                        m_FirstSettingOuts(0) = RoofBaySpan / 3
                        m_FirstSettingOuts(1) = RoofBaySpan / 3
                        m_FirstSettingOuts(2) = RoofBaySpan / 3
                        m_FirstSettingOuts(3) = 0
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"
                    End If
                ElseIf RoofBaySpan <= 10000 Then
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 3
                        EavesBraceSettingOut2 = RoofBaySpan / 3
                        EavesBraceSettingOut3 = RoofBaySpan / 3
                        EavesBraceSettingOut4 = 0
                        SettingOut1 = RoofBaySpan / 3
                        SettingOut2 = RoofBaySpan / 3
                        SettingOut3 = RoofBaySpan / 3
                        SettingOut4 = 0
                        m_MainStrutType = "ROOF_PURLINTIE"
                    Else
                        m_IsFirstRowDifferent = True
                        m_FirstSettingOuts(0) = RoofBaySpan / 3
                        m_FirstSettingOuts(1) = RoofBaySpan / 3
                        m_FirstSettingOuts(2) = RoofBaySpan / 3
                        m_FirstSettingOuts(3) = 0
                        SettingOut1 = RoofBaySpan / 3
                        SettingOut2 = RoofBaySpan / 3
                        SettingOut3 = RoofBaySpan / 3
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_PURLINTIE"
                    End If
                Else
                    If IsEavesBeam Then
                        EavesBraceSettingOut1 = RoofBaySpan / 4
                        EavesBraceSettingOut2 = RoofBaySpan / 4
                        EavesBraceSettingOut3 = RoofBaySpan / 4
                        EavesBraceSettingOut4 = RoofBaySpan / 4
                        SettingOut1 = RoofBaySpan / 3
                        SettingOut2 = RoofBaySpan / 3
                        SettingOut3 = RoofBaySpan / 3
                        SettingOut4 = 0
                        m_MainStrutType = "ROOF_SRS"
                    Else
                        m_IsFirstRowDifferent = True
                        m_FirstSettingOuts(0) = RoofBaySpan / 4
                        m_FirstSettingOuts(1) = RoofBaySpan / 4
                        m_FirstSettingOuts(2) = RoofBaySpan / 4
                        m_FirstSettingOuts(3) = RoofBaySpan / 4
                        SettingOut1 = RoofBaySpan / 3
                        SettingOut2 = RoofBaySpan / 3
                        SettingOut3 = RoofBaySpan / 3
                        SettingOut4 = 0
                        m_FirstStrutType = "ROOF_SRS"
                        m_MainStrutType = "ROOF_SRS"

                    End If
                End If

            ElseIf RoofSlope <= 45 Then
                ' In this band and the next, up to 65 degrees, the eaves beam makes no difference:
                ' the eaves brace and roof share one split by span and every row is ROOF_SRS.
                If RoofBaySpan <= 6100 Then
                    EavesBraceSettingOut1 = RoofBaySpan / 2
                    EavesBraceSettingOut2 = RoofBaySpan / 2
                    EavesBraceSettingOut3 = 0
                    EavesBraceSettingOut4 = 0
                    SettingOut1 = RoofBaySpan / 2
                    SettingOut2 = RoofBaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                    m_FirstStrutType = "ROOF_SRS"
                    m_MainStrutType = "ROOF_SRS"
                ElseIf RoofBaySpan <= 9000 Then
                    EavesBraceSettingOut1 = RoofBaySpan / 3
                    EavesBraceSettingOut2 = RoofBaySpan / 3
                    EavesBraceSettingOut3 = RoofBaySpan / 3
                    EavesBraceSettingOut4 = 0
                    SettingOut1 = RoofBaySpan / 3
                    SettingOut2 = RoofBaySpan / 3
                    SettingOut3 = RoofBaySpan / 3
                    SettingOut4 = 0
                    m_FirstStrutType = "ROOF_SRS"
                    m_MainStrutType = "ROOF_SRS"
                Else
                    EavesBraceSettingOut1 = RoofBaySpan / 4
                    EavesBraceSettingOut2 = RoofBaySpan / 4
                    EavesBraceSettingOut3 = RoofBaySpan / 4
                    EavesBraceSettingOut4 = RoofBaySpan / 4
                    SettingOut1 = RoofBaySpan / 4
                    SettingOut2 = RoofBaySpan / 4
                    SettingOut3 = RoofBaySpan / 4
                    SettingOut4 = RoofBaySpan / 4
                    m_FirstStrutType = "ROOF_SRS"
                    m_MainStrutType = "ROOF_SRS"
                End If
            ElseIf RoofSlope <= 65 Then
                If RoofBaySpan <= 6100 Then
                    EavesBraceSettingOut1 = RoofBaySpan / 2
                    EavesBraceSettingOut2 = RoofBaySpan / 2
                    EavesBraceSettingOut3 = 0
                    EavesBraceSettingOut4 = 0
                    SettingOut1 = RoofBaySpan / 2
                    SettingOut2 = RoofBaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                    m_FirstStrutType = "ROOF_SRS"
                    m_MainStrutType = "ROOF_SRS"
                ElseIf RoofBaySpan <= 9000 Then
                    EavesBraceSettingOut1 = RoofBaySpan / 3
                    EavesBraceSettingOut2 = RoofBaySpan / 3
                    EavesBraceSettingOut3 = RoofBaySpan / 3
                    EavesBraceSettingOut4 = 0
                    SettingOut1 = RoofBaySpan / 3
                    SettingOut2 = RoofBaySpan / 3
                    SettingOut3 = RoofBaySpan / 3
                    SettingOut4 = 0
                    m_FirstStrutType = "ROOF_SRS"
                    m_MainStrutType = "ROOF_SRS"
                Else
                    EavesBraceSettingOut1 = RoofBaySpan / 4
                    EavesBraceSettingOut2 = RoofBaySpan / 4
                    EavesBraceSettingOut3 = RoofBaySpan / 4
                    EavesBraceSettingOut4 = RoofBaySpan / 4
                    SettingOut1 = RoofBaySpan / 4
                    SettingOut2 = RoofBaySpan / 4
                    SettingOut3 = RoofBaySpan / 4
                    SettingOut4 = RoofBaySpan / 4
                    m_FirstStrutType = "ROOF_SRS"
                    m_MainStrutType = "ROOF_SRS"
                End If
            End If
        ElseIf CladdingType = "TiledSteelDeck" Then
            ' Tiled cladding on steel deck: purlin ties up to 25 degrees, ROOF_SRS above.
            If RoofSlope <= 25 Then
                If RoofBaySpan <= 6100 Then
                    EavesBraceSettingOut1 = RoofBaySpan / 2
                    EavesBraceSettingOut2 = RoofBaySpan / 2
                    EavesBraceSettingOut3 = 0
                    EavesBraceSettingOut4 = 0
                    SettingOut1 = RoofBaySpan / 2
                    SettingOut2 = RoofBaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                    m_MainStrutType = "ROOF_PURLINTIE"
                ElseIf RoofBaySpan <= 9000 Then
                    EavesBraceSettingOut1 = RoofBaySpan / 3
                    EavesBraceSettingOut2 = RoofBaySpan / 3
                    EavesBraceSettingOut3 = RoofBaySpan / 3
                    EavesBraceSettingOut4 = 0
                    SettingOut1 = RoofBaySpan / 3
                    SettingOut2 = RoofBaySpan / 3
                    SettingOut3 = RoofBaySpan / 3
                    SettingOut4 = 0
                    m_MainStrutType = "ROOF_PURLINTIE"
                Else
                    'Max 9000
                    If Not IsCantilever Then
                        ' Spans beyond 9000 cancel the rule, with the span in the message, unless
                        ' the bay is a cantilever. A cantilever instead has both layouts marked
                        ' user-defined so that the saved intervals are restored below.
                        MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83608) & " " & RoofBaySpan,
                        MsgBoxStyle.OkOnly, ApplicationTitle)
                        Throw New CancelRuleException()
                    End If
                    m_MainStrutType = "ROOF_SRS"
                    RoofSystemType = "UserDefined"
                    EavesBraceSystemType = "UserDefined"
                End If
            ElseIf RoofSlope <= 65 Then
                If RoofBaySpan <= 6100 Then
                    EavesBraceSettingOut1 = RoofBaySpan / 2
                    EavesBraceSettingOut2 = RoofBaySpan / 2
                    EavesBraceSettingOut3 = 0
                    EavesBraceSettingOut4 = 0
                    SettingOut1 = RoofBaySpan / 2
                    SettingOut2 = RoofBaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                    m_MainStrutType = "ROOF_SRS"
                ElseIf RoofBaySpan <= 9000 Then
                    EavesBraceSettingOut1 = RoofBaySpan / 3
                    EavesBraceSettingOut2 = RoofBaySpan / 3
                    EavesBraceSettingOut3 = RoofBaySpan / 3
                    EavesBraceSettingOut4 = 0
                    SettingOut1 = RoofBaySpan / 3
                    SettingOut2 = RoofBaySpan / 3
                    SettingOut3 = RoofBaySpan / 3
                    SettingOut4 = 0
                    m_MainStrutType = "ROOF_SRS"
                Else
                    'Max 9000
                    If Not IsCantilever Then
                        MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83608) & " " & RoofBaySpan,
                        MsgBoxStyle.OkOnly, ApplicationTitle)
                        Throw New CancelRuleException()
                    End If
                    RoofSystemType = "UserDefined"
                    EavesBraceSystemType = "UserDefined"
                End If
            End If
        Else
            ' Any other cladding, including a cantilever demoted from restraining, splits by span
            ' alone: halves up to 6100, thirds up to 7600, quarters up to 10000 and fifths beyond.
            ' Fifths is the only case in the table that sets the fifth interval.
            If RoofBaySpan <= 6100 Then
                EavesBraceSettingOut1 = RoofBaySpan / 2
                EavesBraceSettingOut2 = RoofBaySpan / 2
                EavesBraceSettingOut3 = 0
                EavesBraceSettingOut4 = 0
                SettingOut1 = RoofBaySpan / 2
                SettingOut2 = RoofBaySpan / 2
                SettingOut3 = 0
                SettingOut4 = 0
            ElseIf RoofBaySpan <= 7600 Then
                EavesBraceSettingOut1 = RoofBaySpan / 3
                EavesBraceSettingOut2 = RoofBaySpan / 3
                EavesBraceSettingOut3 = RoofBaySpan / 3
                EavesBraceSettingOut4 = 0
                SettingOut1 = RoofBaySpan / 3
                SettingOut2 = RoofBaySpan / 3
                SettingOut3 = RoofBaySpan / 3
                SettingOut4 = 0
            ElseIf RoofBaySpan <= 10000 Then
                EavesBraceSettingOut1 = RoofBaySpan / 4
                EavesBraceSettingOut2 = RoofBaySpan / 4
                EavesBraceSettingOut3 = RoofBaySpan / 4
                EavesBraceSettingOut4 = RoofBaySpan / 4
                SettingOut1 = RoofBaySpan / 4
                SettingOut2 = RoofBaySpan / 4
                SettingOut3 = RoofBaySpan / 4
                SettingOut4 = RoofBaySpan / 4
            Else
                EavesBraceSettingOut1 = RoofBaySpan / 5
                EavesBraceSettingOut2 = RoofBaySpan / 5
                EavesBraceSettingOut3 = RoofBaySpan / 5
                EavesBraceSettingOut4 = RoofBaySpan / 5
                EavesBraceSettingOut5 = RoofBaySpan / 5
                SettingOut1 = RoofBaySpan / 5
                SettingOut2 = RoofBaySpan / 5
                SettingOut3 = RoofBaySpan / 5
                SettingOut4 = RoofBaySpan / 5
                SettingOut5 = RoofBaySpan / 5
            End If
            ' ROOF_SRS up to 45 degrees, ROOF_HDSRS above.
            If RoofSlope <= 45 Then
                m_MainStrutType = "ROOF_SRS"
            Else
                m_MainStrutType = "ROOF_HDSRS"
            End If
        End If

        ' Restores the saved roof intervals for a non-standard roof layout or a cantilever. The
        ' separate first row is dropped so that the restored intervals also apply to gap 0.
        If RoofSystemType <> "Standard" OrElse IsCantilever Then
            SettingOut1 = dRoofSettingOut1
            SettingOut2 = dRoofSettingOut2
            SettingOut3 = dRoofSettingOut3
            SettingOut4 = dRoofSettingOut4
            SettingOut5 = dRoofSettingOut5

            m_IsFirstRowDifferent = False
        End If
        ' Restores the saved eaves brace intervals when lower cleats exist or the eaves layout is
        ' not standard; with cleats these are the cleat-derived intervals.
        If NumberOfLowerEbCleats > 0 OrElse EavesBraceSystemType <> "Standard" Then
            EavesBraceSettingOut1 = dSettingOut1
            EavesBraceSettingOut2 = dSettingOut2
            EavesBraceSettingOut3 = dSettingOut3
            EavesBraceSettingOut4 = dSettingOut4
            EavesBraceSettingOut5 = dSettingOut5
        End If
        ' Without upper cleats the ridge side copies the eaves brace intervals when there is an
        ' eaves beam, or the roof intervals otherwise; with cleats it keeps the cleat intervals
        ' worked out earlier.
        If NumberOfUpperEbCleats <= 0 AndAlso IsEavesBeam Then
            m_SettingOutUpper(0) = EavesBraceSettingOut1
            m_SettingOutUpper(1) = EavesBraceSettingOut2
            m_SettingOutUpper(2) = EavesBraceSettingOut3
            m_SettingOutUpper(3) = EavesBraceSettingOut4
            m_SettingOutUpper(4) = EavesBraceSettingOut5
        ElseIf NumberOfUpperEbCleats <= 0 Then
            m_SettingOutUpper(0) = SettingOut1
            m_SettingOutUpper(1) = SettingOut2
            m_SettingOutUpper(2) = SettingOut3
            m_SettingOutUpper(3) = SettingOut4
            m_SettingOutUpper(4) = SettingOut5
        End If
        ' A cantilever's eaves brace follows the roof rows exactly.
        If IsCantilever Then
            EavesBraceSettingOut1 = SettingOut1
            EavesBraceSettingOut2 = SettingOut2
            EavesBraceSettingOut3 = SettingOut3
            EavesBraceSettingOut4 = SettingOut4
            EavesBraceSettingOut5 = SettingOut5
        End If
        dSODistForRUFromEaves(0) = SettingOut1
        dSODistForRUFromEaves(1) = SettingOut2
        dSODistForRUFromEaves(2) = SettingOut3
        dSODistForRUFromEaves(3) = SettingOut4
        dSODistForRUFromEaves(4) = SettingOut5

        ' ReDim clears m_SettingOut, so slots after the compacted intervals read zero.
        ReDim m_SettingOut(4)
        NumberOfRows = 0
        nTempSO = 0
        ' Moves the positive roof intervals to the front of m_SettingOut. NumberOfRows is their
        ' count minus one, the number of strut lines inside the bay: 3000, 3000, 3000, 0, 0 gives
        ' two lines, at 3000 and 6000 from the bay start.
        For nIndex = 0 To 4
            If dSODistForRUFromEaves(nIndex) > 0 Then
                m_SettingOut(nTempSO) = dSODistForRUFromEaves(nIndex)
                nTempSO += 1
                NumberOfRows += 1

            End If
        Next nIndex
        If NumberOfRows > 0 Then
            NumberOfRows -= 1
        Else
            NumberOfRows = 0
        End If

        m_NumberOfRows = NumberOfRows

        dSODistForRUFromEaves(0) = EavesBraceSettingOut1
        dSODistForRUFromEaves(1) = EavesBraceSettingOut2
        dSODistForRUFromEaves(2) = EavesBraceSettingOut3
        dSODistForRUFromEaves(3) = EavesBraceSettingOut4
        dSODistForRUFromEaves(4) = EavesBraceSettingOut5

        'If there is a change to the SO's for the eaves braces the 
        'anti-sag values must change also otherwise there will be
        'discrepancy at the left bottom corner eaves brace 
        Dim nTotalEaveRows As Integer = 0
        ' The eaves brace intervals are compacted the same way; only the first nTotalEaveRows
        ' entries of m_EavesBraceSettingOuts are read by the eaves brace loops.
        nTempSO = 0
        For nIndex = 0 To 4
            If dSODistForRUFromEaves(nIndex) > 0 Then
                m_EavesBraceSettingOuts(nTempSO) = dSODistForRUFromEaves(nIndex)
                nTempSO += 1
                nTotalEaveRows += 1

            End If
        Next nIndex
        If nTotalEaveRows > 0 Then
            nTotalEaveRows -= 1
        Else
            nTotalEaveRows = 0
        End If

        ' Lower cleat intervals are compacted in place: copied out, zeroed, then the positive ones
        ' written back from the front.
        dSODistForRUFromEaves(0) = m_SettingOutLower(0)
        dSODistForRUFromEaves(1) = m_SettingOutLower(1)
        dSODistForRUFromEaves(2) = m_SettingOutLower(2)
        dSODistForRUFromEaves(3) = m_SettingOutLower(3)
        dSODistForRUFromEaves(4) = m_SettingOutLower(4)

        m_SettingOutLower(0) = 0
        m_SettingOutLower(1) = 0
        m_SettingOutLower(2) = 0
        m_SettingOutLower(3) = 0
        m_SettingOutLower(4) = 0

        Dim nLowerCleatOffset As Integer = 0
        nTempSO = 0
        For nIndex = 0 To 4
            If dSODistForRUFromEaves(nIndex) > 0 Then
                m_SettingOutLower(nTempSO) = dSODistForRUFromEaves(nIndex)
                nTempSO += 1
                nLowerCleatOffset += 1

            End If
        Next nIndex
        If nLowerCleatOffset > 0 Then
            nLowerCleatOffset -= 1
        Else
            nLowerCleatOffset = 0
        End If

        ' Upper intervals are compacted in place; nUpperCleatOffset becomes the number of
        ' ridge-side lines used below.
        dSODistForRUFromEaves(0) = m_SettingOutUpper(0)
        dSODistForRUFromEaves(1) = m_SettingOutUpper(1)
        dSODistForRUFromEaves(2) = m_SettingOutUpper(2)
        dSODistForRUFromEaves(3) = m_SettingOutUpper(3)
        dSODistForRUFromEaves(4) = m_SettingOutUpper(4)

        m_SettingOutUpper(0) = 0
        m_SettingOutUpper(1) = 0
        m_SettingOutUpper(2) = 0
        m_SettingOutUpper(3) = 0
        m_SettingOutUpper(4) = 0

        Dim nUpperCleatOffset As Integer = 0
        nTempSO = 0
        For nIndex = 0 To 4
            If dSODistForRUFromEaves(nIndex) > 0 Then
                m_SettingOutUpper(nTempSO) = dSODistForRUFromEaves(nIndex)
                nTempSO += 1
                nUpperCleatOffset += 1

            End If
        Next nIndex

        If nUpperCleatOffset > 0 Then
            nUpperCleatOffset -= 1
        Else
            nUpperCleatOffset = 0
        End If

        ' First-row intervals are compacted the same way, giving m_NumberOfFirstRows lines for gap
        ' 0.
        dSODistForRUFromEaves(0) = m_FirstSettingOuts(0)
        dSODistForRUFromEaves(1) = m_FirstSettingOuts(1)
        dSODistForRUFromEaves(2) = m_FirstSettingOuts(2)
        dSODistForRUFromEaves(3) = m_FirstSettingOuts(3)
        dSODistForRUFromEaves(4) = m_FirstSettingOuts(4)

        m_FirstSettingOuts(0) = 0
        m_FirstSettingOuts(1) = 0
        m_FirstSettingOuts(2) = 0
        m_FirstSettingOuts(3) = 0
        m_FirstSettingOuts(4) = 0
        m_NumberOfFirstRows = 0
        nTempSO = 0
        For nIndex = 0 To 4
            If dSODistForRUFromEaves(nIndex) > 0 Then
                m_FirstSettingOuts(nTempSO) = dSODistForRUFromEaves(nIndex)
                nTempSO += 1
                m_NumberOfFirstRows += 1
            End If
        Next nIndex
        If m_NumberOfFirstRows > 0 Then
            m_NumberOfFirstRows -= 1
        Else
            m_NumberOfFirstRows = 0
        End If

        ' Rod struts beside a braced gap use tubular strut data only when SagbarTypeAdjacentToSRS
        ' asks for it, and threaded data otherwise.
        If SagbarTypeAdjacentToSRS = "Tubularstrut" Then
            sAdjSystemType = "ROOF_TUBULAR"
        Else
            'here must have choosed anything temporarily, only for sagbartype which has no effect in ultra
            sAdjSystemType = "ROOF_THREADED"
        End If

        ' Reads the accessory standards row for the purlin standard and the main strut type.
        ' Column 5 names the strut used in ordinary gaps (m_StrutData) and column 6 the one used
        ' in braced gaps and the first row (m_DBStrutData).
        oCrossDistTable = New DSCODBCCOMLib.OdbcTable
        oCrossDistTable.SetCurrent("UK_SPT_CR_Accessories_Stds")
        oCrossDistTable.AddSearchCriteria(1, PurlinData.StandardKEY)
        'here must choose the SagbarType instead of SagbarTypeAdjacentToSRS for the crossdist
        oCrossDistTable.AddSearchCriteria(2, m_MainStrutType)
        oCrossDistTable.Search()

        sCrossOffParentSagbarEdge = ""
        sSagbarType = ""
        sSagbarAdjToSRSType = ""

        sCrossOffParentSagbarEdge = CStr(oCrossDistTable.GetAt(5))
        sSagbarType = CStr(oCrossDistTable.GetAt(6))
        sSagbarAdjToSRSType = CStr(oCrossDistTable.GetAt(12))
        m_StrutData = New ASBaseLibrary.ColdRolledStrut
        ASBaseLibrary.RoofAntiSagBase1.GetStrutData(sCrossOffParentSagbarEdge, m_StrutData)

        m_DBStrutData = New ASBaseLibrary.ColdRolledStrut
        ASBaseLibrary.RoofAntiSagBase1.GetStrutData(sSagbarType, m_DBStrutData)

        ' A second lookup by the adjacent system type gives the rod strut data for gaps next to a
        ' braced gap.
        oCrossDistTable.SetCurrent("UK_SPT_CR_Accessories_Stds")
        oCrossDistTable.AddSearchCriteria(1, PurlinData.StandardKEY)
        oCrossDistTable.AddSearchCriteria(2, sAdjSystemType)
        oCrossDistTable.Search()

        sSagbarAdjToSRSType = CStr(oCrossDistTable.GetAt(5))
        m_AdjDbStrutData = New ASBaseLibrary.ColdRolledStrut
        ASBaseLibrary.RoofAntiSagBase1.GetStrutData(sSagbarAdjToSRSType, m_AdjDbStrutData)

        'This object will be filled with the info needed for the current pass
        '(either for DB_Roof_Std_ or for DB_Roof_Hea_)
        oCrossDistTable.SetCurrent("UK_SPT_CR_Accessories_DiagBrace")
        ' The heavy row of the diagonal brace table is used for ROOF_HDSRS main struts or for
        ' tiled cladding without deck above 30 degrees, and the standard row otherwise; the key is
        ' the prefix joined to the purlin standard key.
        If m_MainStrutType = "ROOF_HDSRS" OrElse (CladdingType = "TiledNoSteelDeck" AndAlso RoofSlope > 30) Then
            oCrossDistTable.SetCurrentKey("DB_Roof_Hea_" & PurlinData.StandardKEY)
        Else
            oCrossDistTable.SetCurrentKey("DB_Roof_Std_" & PurlinData.StandardKEY)
        End If

        'This object will be filled with other info needed after the Ultra Brace
        '(e.g. OffsetZ (OffsetX) and Pitches for the Ultra Brace) .
        m_DiagonalBrace = New ASBaseLibrary.DiagonalBrace
        ' Columns 1 to 12 of the chosen row fill the brace section, cleat section, offsets,
        ' shortening at both ends, hole pitches, support offsets, bolt diameter, double section
        ' and cleat offset.
        m_DiagonalBrace.SectionName = CStr(oCrossDistTable.GetAt(1))
        m_DiagonalBrace.Cleat.SectionName = CStr(oCrossDistTable.GetAt(2))
        m_DiagonalBrace.OffsetZ = CDbl(oCrossDistTable.GetAt(3))
        m_DiagonalBrace.ShortenAtStart = CDbl(oCrossDistTable.GetAt(4))
        m_DiagonalBrace.ShortenAtEnd = CDbl(oCrossDistTable.GetAt(5))
        m_DiagonalBrace.HolesPitchX = CDbl(oCrossDistTable.GetAt(6))
        m_DiagonalBrace.HolesPitchY = CDbl(oCrossDistTable.GetAt(7))
        m_DiagonalBrace.SupportOffsetX = CDbl(oCrossDistTable.GetAt(8))
        m_DiagonalBrace.SupportOffsetY = CDbl(oCrossDistTable.GetAt(9))
        m_DiagonalBrace.BoltsDiameter = CDbl(oCrossDistTable.GetAt(10))
        m_DiagonalBrace.DoubleSectionName = CStr(oCrossDistTable.GetAt(11))
        m_DiagonalBrace.Cleat.Offset = CDbl(oCrossDistTable.GetAt(12))
        'hardcoded cause it is not stored in the current table
        m_DiagonalBrace.Cleat.Lenght = 44

        ' The sections table turns each key just read into the section name and class name; each
        ' key is replaced by the looked-up name, so the order of these reads matters.
        oClassTable = New DSCODBCCOMLib.OdbcTable
        oClassTable.SetCurrent("UK_SPT_CR_Accessories_Sections")
        oClassTable.SetCurrentKey(m_DiagonalBrace.SectionName)
        m_DiagonalBrace.SectionName = CStr(oClassTable.GetAt(1))
        m_DiagonalBrace.ClassName = CStr(oClassTable.GetAt(2))

        oClassTable.SetCurrentKey(m_DiagonalBrace.Cleat.SectionName)
        m_DiagonalBrace.Cleat.SectionName = CStr(oClassTable.GetAt(1))
        m_DiagonalBrace.Cleat.ClassName = CStr(oClassTable.GetAt(2))

        oClassTable.SetCurrentKey(m_DiagonalBrace.DoubleSectionName)
        m_DiagonalBrace.DoubleSectionName = CStr(oClassTable.GetAt(1))
        m_DiagonalBrace.DoubleClassName = CStr(oClassTable.GetAt(2))

        ' From here the row strut type decides which creation routine each row line gets.
        sVDiagBraceSagBarType = m_MainStrutType

        ' With no main row the bay still needs a line on which to place diagonal braces. One
        ' mid-span line is set up and typed NoAntiSag, which creates struts only in braced gaps.
        If NumberOfRows = 0 Then
            NumberOfRows = 1
            sVDiagBraceSagBarType = "NoAntiSag"
            m_SettingOut(0) = RoofBaySpan / 2
            m_SettingOut(1) = RoofBaySpan / 2
            m_SettingOut(2) = 0
            m_SettingOut(3) = 0
            m_SettingOut(4) = 0
        End If


#End Region

#Region "Standard  SETTINGOUT"


        m_PurlinCount = 0
        m_RowCount = 0
        dTempDist = 0

        ' Row p of the matrix stands for brace level p+1. Columns 0 to NumberOfRows-1 later say
        ' whether a brace was built at each row line, and column NumberOfRows says whether the gap
        ' is a brace level at all.
        ReDim m_IsDiagonalBrace(NumberOfPurlins - 1, NumberOfRows + 1)

        Dim sDrRuArr() As String
        Dim str As String

        sDiagonalBracePurlinLevels = DiagonalBracePurlinLevels

        ' Levels are 1-based. Entries that are empty, not numeric or outside 1 to
        ' NumberOfPurlins-1 match no row and are ignored.
        sDrRuArr = sDiagonalBracePurlinLevels.Split(","c)

        ' Only the level column is set here; the per-row columns keep the False from the ReDim
        ' until the diagonal brace pass.
        For m_PurlinCount = 0 To NumberOfPurlins - 2
            m_IsDiagonalBrace(m_PurlinCount, NumberOfRows) = False
            For Each str In sDrRuArr
                If (IsNumeric(str) AndAlso CInt(str) = m_PurlinCount + 1) Then
                    m_IsDiagonalBrace(m_PurlinCount, NumberOfRows) = True
                    Exit For
                End If
            Next
        Next m_PurlinCount

        bDoCalculationSecond = False
        bDoCalculationFirst = False
        bIsDiagRodPureTension = False

        oSagbarPosition = 0

        ' A separate first row fills gap 0 with its own intervals, so the main loop starts at gap
        ' 1. Its struts are built only when the first-row type is ROOF_SRS, and always with
        ' braced-gap data.
        If m_IsFirstRowDifferent Then
            oSagbarPosition = 1
            m_PurlinCount = 0
            dTempDist = 0
            For m_RowCount = 0 To m_NumberOfFirstRows - 1
                dTempDist = dTempDist + m_FirstSettingOuts(m_RowCount)
                If m_FirstStrutType = "ROOF_SRS" Then
                    CreateUltraSRS(dTempDist, m_DBStrutData, False, False, False)
                End If
            Next m_RowCount
        End If

        ' For each gap: bIsDiagRodPureTension says this gap is braced, bDoCalculationFirst says
        ' the next gap is, and bDoCalculationSecond says the previous gap is. The topmost gap has
        ' no next gap checked, and gap 0 does not count as the previous gap when it holds the
        ' separate first row.
        For m_PurlinCount = oSagbarPosition To NumberOfPurlins - 2
            dTempDist = 0
            bIsDiagRodPureTension = m_IsDiagonalBrace(m_PurlinCount, NumberOfRows)
            bDoCalculationFirst = False
            bDoCalculationSecond = False
            If m_PurlinCount < NumberOfPurlins - 2 Then
                bDoCalculationFirst = m_IsDiagonalBrace(m_PurlinCount + 1, NumberOfRows)
            End If
            If m_PurlinCount > 0 Then
                If Not (m_PurlinCount = 1 AndAlso m_IsFirstRowDifferent) Then
                    bDoCalculationSecond = m_IsDiagonalBrace(m_PurlinCount - 1, NumberOfRows)
                End If
            End If

            ' dTempDist adds up the compacted intervals, so line r sits at the sum of the first
            ' r+1 intervals from the bay start; the last interval closes the bay and gets no line.
            For m_RowCount = 0 To NumberOfRows - 1
                dTempDist = dTempDist + m_SettingOut(m_RowCount)
                ' Purlin-tie roofs: a braced gap gets an SRS with braced-gap data and the
                ' neighbour flags. A gap next to a braced gap gets a rod strut, unless
                ' m_IsSRSOffset is set for that row and the gap is gap 1. Gap 0 gets a rod strut
                ' when there is an eaves beam and the eaves brace is under the purlin. Every other
                ' gap gets a purlin tie.
                If sVDiagBraceSagBarType = "ROOF_PURLINTIE" Then

                    If bIsDiagRodPureTension Then
                        CreateUltraSRS(dTempDist, m_DBStrutData, bIsDiagRodPureTension,
                        bDoCalculationSecond, bDoCalculationFirst)

                    ElseIf (bDoCalculationFirst OrElse bDoCalculationSecond) AndAlso
                        (Not m_IsSRSOffset(m_RowCount) OrElse m_PurlinCount <> 1) Then
                        CreateUltraRodStrut(dTempDist, m_AdjDbStrutData, sAdjSystemType, False)
                    ElseIf m_PurlinCount = 0 AndAlso IsEavesBeam AndAlso EavesBraceType = "UnderPurlin" Then
                        ' the eaves purlin gets a rod strut when the eaves brace is under the purlin
                        CreateUltraRodStrut(dTempDist, m_AdjDbStrutData, sAdjSystemType, False)
                    Else
                        CreateUltraPurlinTie(dTempDist, m_StrutData)
                    End If
                ElseIf sVDiagBraceSagBarType = "ROOF_SRS" Then
                    If CladdingType = "TiledNoSteelDeck" AndAlso RoofSlope > 30 Then
                        If bIsDiagRodPureTension Then
                            CreateUltraRoofHDSStrut(dTempDist, m_DBStrutData)
                        Else
                            CreateUltraSRS(dTempDist, m_StrutData, False, False, False)
                        End If
                    Else
                        CreateUltraSRS(dTempDist, m_StrutData, False, False, False)
                    End If
                ElseIf sVDiagBraceSagBarType = "ROOF_HDSRS" Then
                    CreateUltraRoofHDSStrut(dTempDist, m_StrutData)
                ElseIf sVDiagBraceSagBarType = "NoAntiSag" Then
                    If bIsDiagRodPureTension Then
                        CreateUltraSRS(dTempDist, m_DBStrutData, bIsDiagRodPureTension,
                        bDoCalculationSecond, bDoCalculationFirst)
                    End If

                End If
            Next m_RowCount
        Next m_PurlinCount

        'Set bits for the next functions called
        MainStrutType = m_MainStrutType
        bDRIsInside = False
        bIsPurlinTie = False
        dTempDist = 0
        bRowWithDiagBrace = False
        bDiagInd = False

        ' First-row diagonal braces in gap 0: each line passes its own interval, its distance from
        ' the bay start and the next interval, which is zero after the last line.
        If m_IsFirstRowDifferent Then
            m_PurlinCount = 0
            bDiagInd = False
            For m_RowCount = 0 To m_NumberOfFirstRows - 1
                bDiagInd = True
                dTempDist = dTempDist + m_FirstSettingOuts(m_RowCount)
                If m_IsDiagonalBrace(m_PurlinCount, NumberOfRows) Then
                    ' CreateUltraDiagonalBrace returns whether a brace was created. The result is
                    ' kept per row where the bay has a row column, and also sets the flag for the
                    ' missing-brace notice.
                    Dim bFirstRowBrace As Boolean = CreateUltraDiagonalBrace(
               m_FirstSettingOuts(m_RowCount), dTempDist, m_FirstSettingOuts(m_RowCount + 1))
                    If m_RowCount < NumberOfRows Then
                        m_IsDiagonalBrace(m_PurlinCount, m_RowCount) = bFirstRowBrace
                    End If
                    If bFirstRowBrace Then
                        bRowWithDiagBrace = True
                    End If
                End If
            Next m_RowCount
            ' If gap 0 is a brace level but no line accepted a brace, the user gets the gap number
            ' and the allowed brace angle range; bDiagInd stops this notice when the gap had no
            ' lines at all.
            If m_IsDiagonalBrace(m_PurlinCount, NumberOfRows) Then
                If Not bRowWithDiagBrace Then
                    If bDiagInd Then
                        MsgBox(String.Format(GeneralHelpers.DatabaseUtilities.GetGUIString(83597) & " " & GeneralHelpers.DatabaseUtilities.GetGUIString(83599) & " " & GeneralHelpers.DatabaseUtilities.GetGUIString(83596), m_PurlinCount + 1, MinAngleOfDiagonalBrace, MaxAngleOfDiagonalBrace),
                               MsgBoxStyle.Information, Me.ApplicationTitle)
                    End If
                End If
            End If
            ' The running distance restarts so that the main pass measures from the bay start.
            dTempDist = 0
        End If
        ' Main pass over braced gaps: each line's result overwrites that row's column. After this
        ' pass columns 0 to NumberOfRows-1 say where braces were built, while the level column is
        ' unchanged.
        For m_PurlinCount = oSagbarPosition To NumberOfPurlins - 2
            bRowWithDiagBrace = False
            bDiagInd = False

            For m_RowCount = 0 To NumberOfRows - 1
                bDiagInd = True
                dTempDist = dTempDist + m_SettingOut(m_RowCount)
                If m_IsDiagonalBrace(m_PurlinCount, NumberOfRows) Then
                    m_IsDiagonalBrace(m_PurlinCount, m_RowCount) = CreateUltraDiagonalBrace(
               m_SettingOut(m_RowCount), dTempDist, m_SettingOut(m_RowCount + 1))
                    If m_IsDiagonalBrace(m_PurlinCount, m_RowCount) Then
                        bRowWithDiagBrace = True
                    End If

                End If
            Next m_RowCount
            If m_IsDiagonalBrace(m_PurlinCount, NumberOfRows) Then
                If Not bRowWithDiagBrace Then
                    If bDiagInd Then
                        MsgBox(String.Format(GeneralHelpers.DatabaseUtilities.GetGUIString(83597) & " " & GeneralHelpers.DatabaseUtilities.GetGUIString(83599) & " " & GeneralHelpers.DatabaseUtilities.GetGUIString(83596),
                    m_PurlinCount + 1, MinAngleOfDiagonalBrace, MaxAngleOfDiagonalBrace), MsgBoxStyle.Information, Me.ApplicationTitle)
                    End If
                End If
            End If

            ' Reset for each gap because every gap's lines are measured from the bay start.
            dTempDist = 0
        Next m_PurlinCount
#End Region

#Region "m_SettingOut Standard EAVE BRACES"
        ' Eaves braces on the top of the eaves beam are built only when the bottom eaves is not
        ' hot rolled. A Standard type becomes Standard_2 with ROOF_HDSRS main struts and
        ' Standard_1 otherwise; any other type becomes DroppedEavesTie and is flagged as dropped.
        dTempDist = 0
        bIsDroppedEavesTie = False
        sVDiagBraceSagBarType = EavesBraceType

        If IsEavesBeam Then
            If Not IsBottomEavesHotRolled Then
                If EavesBraceType = "Standard" Then
                    If m_MainStrutType = "ROOF_HDSRS" Then
                        sVDiagBraceSagBarType = sVDiagBraceSagBarType & "_2"
                    Else
                        sVDiagBraceSagBarType = sVDiagBraceSagBarType & "_1"
                    End If
                Else
                    sVDiagBraceSagBarType = "DroppedEavesTie"
                    bIsDroppedEavesTie = True
                End If
                ' GetEavesBraceData fills m_EavesBrace from the type name; the braces then follow
                ' the compacted eaves brace intervals.
                GetEavesBraceData(m_EavesBrace, sVDiagBraceSagBarType)

                For m_RowCount = 0 To nTotalEaveRows - 1
                    dTempDist = dTempDist + m_EavesBraceSettingOuts(m_RowCount)

                    CreateUltraEavesBrace(dTempDist, m_EavesBrace, False, bIsDroppedEavesTie, False)
                Next m_RowCount
            End If
        End If

        ' Lower Eaves Brace Stuff
        dTempDist = 0
        sVDiagBraceSagBarType = EavesBraceType
        ' A hot-rolled bottom eaves gets its braces through the last flag. The type naming is the
        ' same, but a DroppedEavesTie here is not passed the dropped flag.
        If IsBottomEavesHotRolled Then
            If EavesBraceType = "Standard" Then
                If m_MainStrutType = "ROOF_HDSRS" Then
                    sVDiagBraceSagBarType = sVDiagBraceSagBarType & "_2"
                Else
                    sVDiagBraceSagBarType = sVDiagBraceSagBarType & "_1"
                End If
            Else
                sVDiagBraceSagBarType = "DroppedEavesTie"
            End If
            GetEavesBraceData(m_EavesBrace, sVDiagBraceSagBarType)
            For m_RowCount = 0 To nTotalEaveRows - 1
                dTempDist = dTempDist + m_EavesBraceSettingOuts(m_RowCount)
                CreateUltraEavesBrace(dTempDist, m_EavesBrace, False, False, True)
            Next m_RowCount
        End If

        'Ridge and rooftie positions
        dTempDist = 0
        sVDiagBraceSagBarType = EavesBraceTopType
        ' Ridge side: a Standard top type, or a ridge that is not hot rolled, gets eaves braces
        ' with the ridge flag set, spaced by the compacted upper intervals (from cleats, the eaves
        ' brace or the roof rows).
        If IsRidgeEavesBeam Then
            If EavesBraceTopType = "Standard" OrElse Not IsRidgeHotRolled Then
                If m_MainStrutType = "ROOF_HDSRS" Then
                    sVDiagBraceSagBarType = sVDiagBraceSagBarType & "_2"
                Else
                    sVDiagBraceSagBarType = sVDiagBraceSagBarType & "_1"
                End If
                GetEavesBraceData(m_RidgeEaves, sVDiagBraceSagBarType)
                For m_RowCount = 0 To nUpperCleatOffset - 1
                    dTempDist = dTempDist + m_SettingOutUpper(m_RowCount)
                    CreateUltraEavesBrace(dTempDist, m_RidgeEaves, True, False,
                    IsRidgeHotRolled)
                Next m_RowCount
            Else
                ' A hot-rolled ridge with a non-standard top type gets threaded rod struts
                ' instead. This lookup replaces m_AdjDbStrutData after the roof rows have already
                ' used it.
                sAdjSystemType = "ROOF_THREADED"
                oCrossDistTable.SetCurrent("UK_SPT_CR_Accessories_Stds")
                oCrossDistTable.AddSearchCriteria(1, PurlinData.StandardKEY)
                oCrossDistTable.AddSearchCriteria(2, sAdjSystemType)
                oCrossDistTable.Search()
                sSagbarAdjToSRSType = CStr(oCrossDistTable.GetAt(5))
                m_AdjDbStrutData = New ASBaseLibrary.ColdRolledStrut
                ASBaseLibrary.RoofAntiSagBase1.GetStrutData(sSagbarAdjToSRSType, m_AdjDbStrutData)

                For m_RowCount = 0 To nUpperCleatOffset - 1
                    dTempDist = dTempDist + m_SettingOutUpper(m_RowCount)
                    CreateUltraRodStrut(dTempDist, m_AdjDbStrutData, sAdjSystemType, True)
                Next m_RowCount
            End If
        End If

        ' Rebuilds DiagonalBracePurlinLevels from the level column, so the property ends up as
        ' ascending 1-based levels, each followed by a comma, with no entries outside the purlin
        ' range. For ten purlins, 1,3,5,7,9 comes back as 1,3,5,7,9, and ,9 as 9,.
        sDiagonalBracePurlinLevels = ""
        For m_PurlinCount = 0 To NumberOfPurlins - 2
            If m_IsDiagonalBrace(m_PurlinCount, NumberOfRows) Then
                sDiagonalBracePurlinLevels = sDiagonalBracePurlinLevels & (m_PurlinCount + 1).ToString & ","
            End If
        Next m_PurlinCount
        DiagonalBracePurlinLevels = sDiagonalBracePurlinLevels
#End Region
    End Sub

#End Region

End Class
