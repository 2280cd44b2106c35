' Builds the roof anti-sag members for one bay. It first decides which purlin levels carry
' diagonal braces, then derives the row setting-out distances from the eaves brace cleats or the
' bay span. It reads strut, brace and section data from database tables and creates diagonal
' braces, struts and eaves or high-eaves members at each row position. Everything runs in one pass
' after the base class's CreateObjects, reading purlins, eaves members, cleats and the system
' coordinate system from inherited members. Sagbar and cladding types are overridden for the build
' and put back before the joint saves its data, and every validation failure ends in a
' CancelRuleException.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Windows.Forms
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports ASBaseLibrary

Partial Public Class ZenreNiaRoofAntiSag
    Inherits RoofAntiSagBase1

    Public Overrides Sub CreateObjects()
        Try
            MyBase.CreateObjects()
            Dim strDiagonalBraceLevels As String = ""
            Dim dblTolerance As Double = 0
            Dim ptDiagSys As New Point3d
            Dim ptRidgeEavesSys As New Point3d
            Dim dblHeight As Double
            Dim dblRidgeHeight As Double

            ' The lower reference member is the eaves beam when there is one, otherwise the first
            ' purlin; its end-A cross-section centre and profile depth feed the first-row height
            ' below.
            If IsEavesBeam Then
                ptDiagSys = GeometryHelpers.CrossSectionCentre(EavesBeam, eBeamEnd.EndA)
                dblHeight = CType(EavesBeam, IStraightBeam).getProfType.getGeometricalData(eProfCommonData.eProfileDepth)
            Else
                ptDiagSys = GeometryHelpers.CrossSectionCentre(Purlins(0), eBeamEnd.EndA)
                dblHeight = Purlins(0).getProfType.getGeometricalData(eProfCommonData.eProfileDepth)
            End If
            ' The upper reference is the ridge eaves beam when present, otherwise the last purlin
            ' at index NumberOfPurlins - 1.
            If IsRidgeEavesBeam Then
                ptRidgeEavesSys = GeometryHelpers.CrossSectionCentre(RidgeEavesBeam, eBeamEnd.EndA)
                dblRidgeHeight = CType(RidgeEavesBeam, IStraightBeam).getProfType.getGeometricalData(eProfCommonData.eProfileDepth)
            Else
                ptRidgeEavesSys = GeometryHelpers.CrossSectionCentre(Purlins(NumberOfPurlins - 1), eBeamEnd.EndA)
                dblRidgeHeight = Purlins(NumberOfPurlins - 1).getProfType.getGeometricalData(eProfCommonData.eProfileDepth)
            End If

            ' Both centres are moved into the system coordinate system's local axes so that their
            ' y values can be subtracted directly.
            ptDiagSys.TransformBy(SystemCS.Matrix3d.Inverse)
            ptRidgeEavesSys.TransformBy(SystemCS.Matrix3d.Inverse)
            Dim dblFirstRowHeight As Double
            ' Adds half of each profile depth to the centre-to-centre y distance. For example,
            ' centres 17000 apart with two 200-deep profiles give 17200, which stays under an
            ' 18000 tolerance, so no extra levels are added.
            dblFirstRowHeight = ptRidgeEavesSys.y - ptDiagSys.y + dblHeight / 2 + dblRidgeHeight / 2

            ' Levels are recomputed only when this rule is on; otherwise DiagonalBracePurlinLevels
            ' keeps its stored value until it is rebuilt from the flags near the end.
            If DiagonaBraceDesingRule Then
                ' dblTolerance is the height allowed per brace interval; a RoofCondition not
                ' listed here leaves it at 0.
                Select Case RoofCondition
                    Case "Standard", "Cantilever"
                        dblTolerance = 18000
                    Case "Tiled"
                        dblTolerance = 6000
                        If IsRidgeHotRolled = False Then
                            If Purlins.Count > 2 Then
                                strDiagonalBraceLevels = (Purlins.Count - 1).ToString & ","
                            End If
                        End If

                    Case "MonoPitch"
                        dblTolerance = 18000
                        If IsRidgeHotRolled = False Then
                            If Purlins.Count > 2 Then
                                strDiagonalBraceLevels = (Purlins.Count - 1).ToString & ","
                            End If
                        End If
                End Select

                ' Worked case: a height of 40000 with an 18000 tolerance gives a ratio of 2.22, so
                ' intToleranceCount is 2. With 10 purlins, intFirstCycle is 9 / 2 = 4.5, and
                ' varTolerances becomes "4,8".
                If dblFirstRowHeight > dblTolerance Then
                    Dim dblRatio As Double
                    dblRatio = dblFirstRowHeight / dblTolerance

                    Dim intToleranceCount As Integer
                    intToleranceCount = CInt(dblFirstRowHeight / dblTolerance)

                    If dblRatio + 0.5 < intToleranceCount Then intToleranceCount = intToleranceCount - 1
                    Dim intFirstCycle As Integer
                    If intToleranceCount > 0 Then
                        ' Assigning the Double quotient to an Integer rounds half to even, so 4.5
                        ' becomes 4 and 5.5 becomes 6.
                        intFirstCycle = (Purlins.Count - 1) / intToleranceCount
                    End If
                    Dim varTolerances As String = ""
                    Dim intOrdinal As Integer
                    For intOrdinal = 1 To intToleranceCount
                        varTolerances = varTolerances & (intFirstCycle * intOrdinal).ToString & ","
                    Next intOrdinal
                    If varTolerances.EndsWith(",") Then
                        varTolerances = varTolerances.Substring(0, varTolerances.Length - 1)
                    End If

                    Dim aStr() As String = Nothing
                    If varTolerances IsNot Nothing AndAlso varTolerances <> "" Then
                        aStr = varTolerances.Split(",")
                    End If
                    Dim intMinPurlinId As Integer = 0
                    Dim intMaxPurlinId As Integer = NumberOfPurlins - 1
                    If Not aStr Is Nothing AndAlso aStr.Length > 0 Then
                        ' The first and last entries are converted implicitly from strings and
                        ' mark the lowest and highest evenly spaced levels.
                        intMinPurlinId = aStr(0)
                        intMaxPurlinId = aStr(aStr.GetUpperBound(0))
                    End If
                    Dim intNumberOfPurlinsAfterIntersection As Integer
                    ' Tiled roofs count one fewer purlin above the highest level, which leaves
                    ' room for the top level seeded earlier.
                    If RoofCondition = "Tiled" Then
                        intNumberOfPurlinsAfterIntersection = (NumberOfPurlins - 2) - intMaxPurlinId
                    Else
                        intNumberOfPurlinsAfterIntersection = (NumberOfPurlins - 1) - intMaxPurlinId
                    End If

                    Dim intNumberOfPurlinsBeforeIntersection As Integer
                    intNumberOfPurlinsBeforeIntersection = intMinPurlinId - 1
                    If intNumberOfPurlinsBeforeIntersection < 0 Then intNumberOfPurlinsBeforeIntersection = 0
                    Dim intOff As Integer
                    If RoofCondition = "Tiled" Then
                        intOff = intNumberOfPurlinsBeforeIntersection - intNumberOfPurlinsAfterIntersection
                    Else
                        ' Non-tiled roofs shift by half the imbalance so the levels sit centred.
                        ' Continuing the example with NumberOfPurlins = 10: after = 9 - 8 = 1,
                        ' before = 4 - 1 = 3, the offset is 1, and levels 4,8 become 3,7.
                        intOff = (intNumberOfPurlinsBeforeIntersection - intNumberOfPurlinsAfterIntersection) / 2
                    End If
                    ' varTolerances is rebuilt from aStr, so each level keeps its trailing comma
                    ' when it is appended to the seeded list.
                    varTolerances = ""

                    If aStr IsNot Nothing Then
                        For i As Integer = aStr.GetLowerBound(0) To aStr.GetUpperBound(0)
                            Dim intTemp As Integer = CInt(CDbl(aStr(i)) - intOff)
                            varTolerances = varTolerances & (intTemp).ToString & ","
                        Next i
                    End If
                    strDiagonalBraceLevels = strDiagonalBraceLevels & varTolerances
                End If
                DiagonalBracePurlinLevels = strDiagonalBraceLevels
            End If

            Dim strOldSagbarType As String
            Dim strOldCladdingType As String
            ' The original values are kept so that the temporary overrides below can be restored
            ' after the members are built.
            strOldSagbarType = SagbarType
            strOldCladdingType = CladdingType

            ' Every condition other than Standard uses threaded sagbars, and Tiled roofs are
            ' always treated as non-restrained cladding.
            If RoofCondition <> "Standard" Then SagbarType = "Threaded"
            If RoofCondition = "Tiled" Then CladdingType = "NonRestrained"

            ' Above 25 degrees of slope, Tiled, Cantilever and any other condition besides
            ' Standard and MonoPitch fall back to non-restrained cladding.
            If RoofCondition <> "Standard" AndAlso RoofCondition <> "MonoPitch" Then
                If RoofSlope > 25 Then
                    CladdingType = "NonRestrained"
                End If
            End If

            ' Cantilevers swap the cladding type: RigidFixStrut becomes NonRestrained, and
            ' anything else becomes Restrained with threaded sagbars.
            If IsCantilever Then
                If CladdingType = "RigidFixStrut" Then
                    CladdingType = "NonRestrained"
                Else
                    CladdingType = "Restrained"
                    SagbarType = "Threaded"
                End If

            End If

            ' Each array holds four spacings, but at most three cleats per side are read, so index
            ' 3 stays 0 from the cleat loops.
            Dim varTemp(3) As Double
            Dim varUp(3) As Double
            Dim varLo(3) As Double
            Dim intSideRailCount As Integer

            Dim dblPrevSysCSX As Double
            Dim dblCleatDenotation As Double
            dblPrevSysCSX = 0
            dblCleatDenotation = 0

            ' varUp stores each upper cleat's distance from the previous cleat, not from the
            ' origin. Cleats at 2000 and 5000 give 2000 and 3000. A numeric Denotation on a cleat
            ' is added as an offset and reset for the next one.
            intSideRailCount = NumberOfUpperEbCleats
            If intSideRailCount > 3 Then intSideRailCount = 3
            For i As Integer = 0 To intSideRailCount - 1
                Dim objBrCleat As StraightBeam
                objBrCleat = UpperEavesBraceCleats(i)

                If IsNumeric(objBrCleat.Denotation) = True Then dblCleatDenotation = Double.Parse(objBrCleat.Denotation)
                varUp(i) = GetSideRailCleatDistToSysCS(UpperEavesBraceCleats(i), RidgeEavesBeam) - dblPrevSysCSX + dblCleatDenotation
                dblPrevSysCSX = dblPrevSysCSX + varUp(i)
                varTemp(i) = varUp(i)
                dblCleatDenotation = 0
            Next i
            dblPrevSysCSX = 0
            intSideRailCount = NumberOfLowerEbCleats
            dblCleatDenotation = 0

            If intSideRailCount > 3 Then intSideRailCount = 3
            ' The lower side subtracts the Denotation offset instead of adding it. When both sides
            ' have cleats, varTemp ends up holding the lower spacings because they overwrite the
            ' upper ones.
            For i As Integer = 0 To intSideRailCount - 1
                Dim objBrCleat As StraightBeam
                objBrCleat = LowerEavesBraceCleats(i)

                If IsNumeric(objBrCleat.Denotation) = True Then dblCleatDenotation = Double.Parse(objBrCleat.Denotation)

                varLo(i) = GetSideRailCleatDistToSysCS(LowerEavesBraceCleats(i), EavesBeam) - dblPrevSysCSX - dblCleatDenotation
                dblPrevSysCSX = dblPrevSysCSX + varLo(i)
                varTemp(i) = varLo(i)
                dblCleatDenotation = 0
            Next i
            ' When we get here we should have calculated the positions of all ties
            ' in two arrays. The Lo array holds eaves beam ties while the Up array
            ' holds ridge eaves beam ties.
            Dim xL, xU As Double
            Dim objEaves As StraightBeam
            Dim objRidgeEaves As StraightBeam
            Dim Sys As New CS3d

            Dim intMaximum As Integer
            intMaximum = IIf(NumberOfLowerEbCleats > NumberOfUpperEbCleats, NumberOfLowerEbCleats, NumberOfUpperEbCleats)

            ' When both sides have cleats, all four rounded spacings must match. A differing cleat
            ' count leaves a spacing on one side facing 0 on the other, which also fails.
            If NumberOfLowerEbCleats > 0 AndAlso NumberOfUpperEbCleats > 0 Then
                For i As Integer = 0 To 3
                    If Math.Round(varLo(i), 0) <> Math.Round(varUp(i), 0) Then
                        MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83586), MsgBoxStyle.Exclamation, ApplicationTitle)
                        Throw New CancelRuleException
                    End If
                Next i
            End If


            dblPrevSysCSX = 0
            ' Second check: each cleat's absolute x, rounded and corrected by its Denotation, must
            ' be strictly below the running sum of spacings up to and including that cleat.
            For i As Integer = 0 To intMaximum - 1
                Dim objBrCleat As StraightBeam
                dblPrevSysCSX = dblPrevSysCSX + varTemp(i)
                If i < NumberOfLowerEbCleats Then
                    objEaves = CType(LowerEavesBraceCleats(i), StraightBeam)
                    Sys = objEaves.getSysCSMid
                    ' ptRidgeEavesSys is reused here as scratch space for each cleat's mid-point
                    ' in system coordinates.
                    ptRidgeEavesSys.setFrom(Sys.Origin)
                    ptRidgeEavesSys.TransformBy(SystemCS.Matrix3d.Inverse)
                    xL = System.Math.Round(ptRidgeEavesSys.x, 0)
                    dblCleatDenotation = 0

                    objBrCleat = LowerEavesBraceCleats(i)
                    If IsNumeric(objBrCleat.Denotation) = True Then dblCleatDenotation = Double.Parse(objBrCleat.Denotation)
                    xL = xL - dblCleatDenotation
                    If Not (xL < dblPrevSysCSX) Then
                        MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83588), MsgBoxStyle.Exclamation, ApplicationTitle)
                        Throw New CancelRuleException
                    End If
                End If
                If i < NumberOfUpperEbCleats Then
                    objRidgeEaves = CType(UpperEavesBraceCleats(i), StraightBeam)
                    Sys = objRidgeEaves.getSysCSMid
                    ptRidgeEavesSys.setFrom(Sys.Origin)
                    ptRidgeEavesSys.TransformBy(SystemCS.Matrix3d.Inverse)

                    xU = System.Math.Round(ptRidgeEavesSys.x, 0)

                    dblCleatDenotation = 0
                    objBrCleat = UpperEavesBraceCleats(i)
                    If IsNumeric(objBrCleat.Denotation) = True Then dblCleatDenotation = Double.Parse(objBrCleat.Denotation)
                    xU = xU + dblCleatDenotation
                    If Not (xU < dblPrevSysCSX) Then
                        MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83589), MsgBoxStyle.Exclamation, ApplicationTitle)
                        Throw New CancelRuleException
                    End If
                End If
                ' Where both sides have cleat i, their corrected x positions must be equal, not
                ' just their spacings.
                If i < NumberOfLowerEbCleats AndAlso i < NumberOfUpperEbCleats AndAlso xL <> xU Then
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83586), MsgBoxStyle.Exclamation, ApplicationTitle)
                    Throw New CancelRuleException
                End If
            Next i

            'Set default settings (unless modified for 5.0.7 onwards) after checking min \ max cleat distance
            If varTemp(0) > 0 Then SettingOut1 = varTemp(0)
            ' Spacings of 0 leave the existing SettingOut values untouched.
            If varTemp(1) > 0 Then SettingOut2 = varTemp(1)
            If varTemp(2) > 0 Then SettingOut3 = varTemp(2)
            If varTemp(3) > 0 Then SettingOut4 = varTemp(3)

            ' For the Standard system the bay span picks the rows. A span of 6000 gives two
            ' spacings of 3000, and 9000 gives three of 3000. Any span outside 4600 to under 10000
            ' switches the type to UserDefined, halves the span and informs the user.
            Select Case RoofSystemType
                Case "Standard"
                    If RoofBaySpan >= 4600 AndAlso RoofBaySpan < 7600 Then
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                    ElseIf RoofBaySpan >= 7600 AndAlso RoofBaySpan < 10000 Then
                        SettingOut1 = RoofBaySpan / 3
                        SettingOut2 = RoofBaySpan / 3
                        SettingOut3 = RoofBaySpan / 3
                        SettingOut4 = 0
                    Else
                        RoofSystemType = "UserDefined"
                        SettingOut1 = RoofBaySpan / 2
                        SettingOut2 = RoofBaySpan / 2
                        SettingOut3 = 0
                        SettingOut4 = 0
                        MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83569), MsgBoxStyle.Information, ApplicationTitle)
                    End If

                Case "UserDefined"
                    ' UserDefined takes the third spacing as the remainder: a 9000 span with 3000
                    ' and 2500 gives 3500, which may be zero or negative.
                    SettingOut3 = RoofBaySpan - SettingOut1 - SettingOut2
            End Select

            ' The fourth spacing is always cleared, so at most three spacings reach m_SettingOut.
            SettingOut4 = 0
            varTemp(0) = SettingOut1
            varTemp(1) = SettingOut2
            varTemp(2) = SettingOut3
            varTemp(3) = SettingOut4

            Dim intRowPointer As Integer
            Dim intCount As Integer
            intRowPointer = -1
            intCount = 0

            ' Packs the positive spacings to the front of m_SettingOut. For 3000, 3000, 0, 0 this
            ' gives two entries and intRowPointer = 1, meaning one interior row at 3000.
            For i As Integer = 0 To 3
                If varTemp(i) > 0 Then
                    m_SettingOut(intCount) = varTemp(i)
                    intCount = intCount + 1
                    intRowPointer = intRowPointer + 1
                End If
            Next i
            ' m_NumberOfRows is the count of positive spacings minus one. That equals the number
            ' of interior row positions, because the last spacing reaches the far side of the bay.
            m_NumberOfRows = intRowPointer

            Dim strSagbarType As New Object
            Dim strCladdingType As New Object
            Dim strRoofCondtion As New Object

            strRoofCondtion = "Roof_" & RoofCondition

            strCladdingType = CladdingType

            ' The accessories table stores the sagbar type as a code: 1 for Springfix and 2 for
            ' anything else.
            If SagbarType = "Springfix" Then
                strSagbarType = 1
            Else
                strSagbarType = 2
            End If


            ' The row is selected by purlin standard key, "Roof_" plus the roof condition, the
            ' current (possibly overridden) cladding type and the sagbar code.
            Dim tabInitial As New OdbcTable
            tabInitial.SetCurrent("UK_SPT_CR_Accessories_Stds")
            tabInitial.AddSearchCriteria(1, PurlinData.StandardKEY)
            tabInitial.AddSearchCriteria(2, strRoofCondtion)
            tabInitial.AddSearchCriteria(3, strCladdingType)
            tabInitial.AddSearchCriteria(4, strSagbarType)
            tabInitial.Search()

            Dim builder As String
            builder = New String("")
            Dim DiagBuilder As String
            DiagBuilder = New String("")
            Dim NonBuilder As String
            NonBuilder = New String("")
            'assigning from the components table fields to the variables declared above
            builder = tabInitial.GetAt(5)
            DiagBuilder = tabInitial.GetAt(6)
            NonBuilder = tabInitial.GetAt(12)
            Dim strToAbuilder As String
            Dim sDef As String
            Dim sRef As String

            ' Column 9 holds the strut action code (NS, RS or TS) that the strut loop switches on.
            strToAbuilder = tabInitial.GetAt(9)
            sDef = tabInitial.GetAt(10)
            sRef = tabInitial.GetAt(13)

            ' Three strut definitions are loaded: general struts from column 5, struts at
            ' diagonal-brace levels from column 6, and struts next to a diagonal brace from column
            ' 12.
            m_StrutData = New ColdRolledStrut
            RoofAntiSagBase1.GetStrutData(builder, m_StrutData)

            m_DBStrutData = New ColdRolledStrut
            RoofAntiSagBase1.GetStrutData(DiagBuilder, m_DBStrutData)

            m_AdjDbStrutData = New ColdRolledStrut
            RoofAntiSagBase1.GetStrutData(NonBuilder, m_AdjDbStrutData)

            ' The diagonal brace key combines Wire or tube profile, Standard or other brace type,
            ' and the purlin standard key.
            tabInitial.SetCurrent("UK_SPT_CR_Accessories_DiagBrace")
            If DiagonalBraceProfile = "Wire" Then
                If DiagonalBraceType = "Standard" Then
                    tabInitial.SetCurrentKey("DB_Roof_Std_" & PurlinData.StandardKEY)
                Else
                    tabInitial.SetCurrentKey("DB_Roof_Hea_" & PurlinData.StandardKEY)
                End If

            Else
                If DiagonalBraceType = "Standard" Then
                    tabInitial.SetCurrentKey("DB_Roof_StdTube_" & PurlinData.StandardKEY)
                Else
                    tabInitial.SetCurrentKey("DB_Roof_HeaTube_" & PurlinData.StandardKEY)
                End If
            End If

            m_DiagonalBrace = New DiagonalBrace
            m_DiagonalBrace.SectionName = tabInitial.GetAt(1)
            m_DiagonalBrace.OffsetZ = tabInitial.GetAt(3)
            m_DiagonalBrace.ShortenAtStart = tabInitial.GetAt(4)
            m_DiagonalBrace.ShortenAtEnd = tabInitial.GetAt(5)
            m_DiagonalBrace.HolesPitchX = tabInitial.GetAt(6)
            m_DiagonalBrace.BoltsDiameter = tabInitial.GetAt(10)

            Dim tabSections As New OdbcTable
            tabSections.SetCurrent("UK_SPT_CR_Accessories_Sections")
            ' The brace table's section name is only a key into the sections table, which supplies
            ' the real section name and class name.
            tabSections.SetCurrentKey(m_DiagonalBrace.SectionName)
            m_DiagonalBrace.SectionName = tabSections.GetAt(1)
            m_DiagonalBrace.ClassName = tabSections.GetAt(2)

            m_PurlinCount = 0
            m_RowCount = 0
            Dim dblSetoutNCount As Double
            dblSetoutNCount = 0
            Dim bAllTol As Boolean = False
            ' Column intRowPointer flags each purlin level as a diagonal-brace level. Columns 0 to
            ' intRowPointer - 1 record whether a brace was actually created at each row.
            ReDim m_IsDiagonalBrace(NumberOfPurlins - 1, intRowPointer + 1)
            Dim aLevels() As String
            aLevels = Nothing
            Dim straStr As String
            straStr = DiagonalBracePurlinLevels

            aLevels = straStr.Split(",")

            ' Level numbers are 1-based, so level k flags purlin index k - 1. Levels above
            ' NumberOfPurlins - 1 match no index and are dropped.
            For m_PurlinCount = 0 To NumberOfPurlins - 2
                m_IsDiagonalBrace(m_PurlinCount, intRowPointer) = False
                For Each astrStr As String In aLevels
                    If IsNumeric(astrStr) AndAlso CInt(astrStr) = m_PurlinCount + 1 Then


                        m_IsDiagonalBrace(m_PurlinCount, intRowPointer) = True
                        Exit For
                    End If
                Next
            Next
            Dim bPreviousBraceAdjacent As Boolean = False
            Dim bNextBraceAdjacent As Boolean = False
            dblSetoutNCount = 0

            Dim bAreAdjacentBracesExist As Boolean = False
            For m_PurlinCount = 0 To NumberOfPurlins - 2

                bAreAdjacentBracesExist = False
                ' dblSetoutNCount accumulates the spacings to give each row's absolute position.
                ' It restarts at 0 for every purlin.
                For m_RowCount = 0 To intRowPointer - 1
                    dblSetoutNCount = dblSetoutNCount + m_SettingOut(m_RowCount)
                    If m_IsDiagonalBrace(m_PurlinCount, intRowPointer) Then
                        ' Each call receives this row's spacing, its position and the next
                        ' spacing, and returns whether a brace was created. That result is stored
                        ' per row.
                        m_IsDiagonalBrace(m_PurlinCount, m_RowCount) = CreateZenreNiaDiagonalBrace(m_SettingOut(m_RowCount), dblSetoutNCount, m_SettingOut(m_RowCount + 1))

                        If m_IsDiagonalBrace(m_PurlinCount, m_RowCount) Then
                            bAreAdjacentBracesExist = True
                        End If
                    End If
                Next m_RowCount
                ' A flagged level where no row produced a brace gets a warning that shows the
                ' 1-based level and the minimum and maximum brace angle properties. The level
                ' stays flagged.
                If m_IsDiagonalBrace(m_PurlinCount, intRowPointer) AndAlso Not bAreAdjacentBracesExist Then
                    MsgBox(String.Format(GeneralHelpers.DatabaseUtilities.GetGUIString(83597) _
                                       & " " _
                                       & GeneralHelpers.DatabaseUtilities.GetGUIString(83599) _
                                        & " " _
                                        & GeneralHelpers.DatabaseUtilities.GetGUIString(83596), m_PurlinCount + 1, MinimumDiagonalBraceAngle, MaximumDiagonalBraceAngle), MsgBoxStyle.Exclamation, ApplicationTitle)
                End If
                dblSetoutNCount = 0

            Next m_PurlinCount
            dblSetoutNCount = 0
            ' Struts are created at every row of every purlin gap. The member type depends on
            ' whether this level or a neighbouring level carries diagonal braces.
            For m_PurlinCount = 0 To NumberOfPurlins - 2
                If m_PurlinCount < NumberOfPurlins - 2 Then
                    bNextBraceAdjacent = m_IsDiagonalBrace(m_PurlinCount + 1, intRowPointer)
                Else
                    bNextBraceAdjacent = False
                End If
                ' At index 0 this keeps its initial False. After that it always reflects the level
                ' below.
                If m_PurlinCount > 0 Then
                    bPreviousBraceAdjacent = m_IsDiagonalBrace(m_PurlinCount - 1, intRowPointer)
                End If

                For m_RowCount = 0 To intRowPointer - 1
                    dblSetoutNCount = dblSetoutNCount + m_SettingOut(m_RowCount)
                    If m_IsDiagonalBrace(m_PurlinCount, intRowPointer) Then
                        CreateZenreNiaNonRestrainedStrut(dblSetoutNCount, m_DBStrutData, strToAbuilder)
                    Else
                        ' With restrained cladding, gaps next to a brace level, and the top gap
                        ' under a hot-rolled ridge eaves beam, get threaded restrained struts
                        ' built from the adjacent-brace data.
                        If CladdingType = "Restrained" AndAlso (bNextBraceAdjacent OrElse bPreviousBraceAdjacent OrElse (m_PurlinCount = NumberOfPurlins - 2 AndAlso IsRidgeEavesBeam AndAlso IsRidgeHotRolled)) Then
                            CreateZenreNiaRestrainedStrut(dblSetoutNCount, "Threaded", m_AdjDbStrutData)
                        Else
                            ' The bottom gap gets the same threaded restrained strut when there is
                            ' an eaves beam with a dropped eaves tie and restrained cladding.
                            If m_PurlinCount = 0 AndAlso IsEavesBeam AndAlso EavesTieType = "DroppedEavesTie" AndAlso CladdingType = "Restrained" Then
                                CreateZenreNiaRestrainedStrut(dblSetoutNCount, "Threaded", m_AdjDbStrutData)

                            Else

                                ' All other gaps follow the table's action code. TS creates
                                ' nothing here.
                                Select Case strToAbuilder
                                    Case "NS"
                                        CreateZenreNiaNonRestrainedStrut(dblSetoutNCount, m_StrutData, strToAbuilder)
                                    Case "RS"
                                        CreateZenreNiaRestrainedStrut(dblSetoutNCount, SagbarType, m_StrutData)
                                    Case "TS"
                                        'to take care of the end struts in the narrow projection of the building
                                End Select
                            End If
                        End If
                    End If
                Next m_RowCount
                dblSetoutNCount = 0
            Next m_PurlinCount
            dblSetoutNCount = 0

            Dim straBEavesTieType As String

            straBEavesTieType = EavesTieType
            If IsEavesBeam = True Then ' This was done as part of ticket 18171773
                If EavesTieType = "Standard" Then
                    ' Standard eaves ties take a _2 suffix above 15 degrees of slope and _1
                    ' otherwise. Other tie types are used unchanged.
                    If RoofSlope > 15 Then
                        straBEavesTieType = straBEavesTieType & "_2"
                    Else
                        straBEavesTieType = straBEavesTieType & "_1"
                    End If
                End If
                RoofAntiSagBase1.GetEavesBraceData(m_EavesBrace, straBEavesTieType)

                ' One eaves brace is placed at each interior row position. The last flag is True
                ' only for dropped eaves ties.
                For m_RowCount = 0 To intRowPointer - 1
                    dblSetoutNCount = dblSetoutNCount + m_SettingOut(m_RowCount)
                    If EavesTieType = "DroppedEavesTie" Then
                        CreateZenreNiaEavesBrace(dblSetoutNCount, m_EavesBrace, False, True)
                    Else
                        CreateZenreNiaEavesBrace(dblSetoutNCount, m_EavesBrace, False, False)
                    End If
                Next m_RowCount
            End If

            dblSetoutNCount = 0

            If IsRidgeEavesBeam = True Then
                ' The ridge eaves tie always uses the Standard data with the same slope suffix
                ' rule.
                straBEavesTieType = "Standard"
                If RoofSlope > 15 Then
                    straBEavesTieType = straBEavesTieType & "_2"
                Else
                    straBEavesTieType = straBEavesTieType & "_1"
                End If
                RoofAntiSagBase1.GetEavesBraceData(m_RidgeEaves, straBEavesTieType)

                For m_RowCount = 0 To intRowPointer - 1

                    dblSetoutNCount = dblSetoutNCount + m_SettingOut(m_RowCount)
                    ' A hot-rolled ridge eaves beam goes through CreateZenreNiaHighEaves instead of
                    ' getting a ridge eaves tie.
                    If IsRidgeHotRolled Then
                        CreateZenreNiaHighEaves(dblSetoutNCount)
                    Else

                        CreateZenreNiaEavesBrace(dblSetoutNCount, m_RidgeEaves, True, False)
                    End If
                Next m_RowCount
            End If

            ' Rebuilds the stored level list from the flags. The result is ascending, has no
            ' duplicates, keeps a trailing comma and includes only levels 1 to NumberOfPurlins -
            ' 1.
            strDiagonalBraceLevels = ""
            For m_PurlinCount = 0 To NumberOfPurlins - 2
                If m_IsDiagonalBrace(m_PurlinCount, intRowPointer) Then
                    strDiagonalBraceLevels = strDiagonalBraceLevels & (m_PurlinCount + 1).ToString & ","
                End If
            Next
            DiagonalBracePurlinLevels = strDiagonalBraceLevels

            ' Restores the user's sagbar and cladding types so that the saved joint data holds
            ' their settings rather than the overrides.
            SagbarType = strOldSagbarType
            CladdingType = strOldCladdingType

            ' The created members are handed to the joint before SaveData persists the rule's
            ' properties, and the dialogs are refreshed afterwards.
            ThisJoint.CreatedObjects = Me.ResultObjects
            ThisJoint.SaveData(Me)
            Me.Dialogs.UpdateDisplays()
        Catch ex As COMException
            ' Only COM errors with code 999999 are shown to the user. Every COM error still ends
            ' the rule.
            If ex.ErrorCode = 999999 Then
                MessageBox.Show(ex.Message, ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Throw New CancelRuleException ' fails silently

        Catch ex As Exception
            'Errors will be caught out in the Engine
            If ex.Message <> "" Then
                ' The CancelRuleExceptions thrown inside the Try also land here, so a non-empty
                ' message on them is shown before a new one is thrown.
                MessageBox.Show(ex.Message, ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Throw New CancelRuleException

        Finally

        End Try
    End Sub

End Class
