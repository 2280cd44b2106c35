' Builds the side-rail anti-sag members for one bay: struts between rails, optional eaves hanger
' struts and diagonal braces. It first measures rail heights and gaps in the system coordinate
' frame, then corrects the fixing type, strut type and row setouts. Next it queries the
' accessories standards tables until the strut class returned agrees with the selected strut type,
' and loads brace and section data. It then works out the diagonal brace rail levels, builds a
' per-rail setout table and checks the rail flanges for countersunk edge rails. Finally it calls
' the Create* helpers rail gap by rail gap. Many inherited properties and m_* fields are both read
' and overwritten, so the order of these stages matters.
Imports ASBaseLibrary

Partial Public Class UltraSideRailAntiSag
    Inherits ASBaseLibrary.SideAntiSagBase2

    ''' <summary>
    ''' Runs the whole creation in one pass. A numeric -1 from any standards lookup aborts it with
    ''' CancelRuleException, while distance, thickness and strut-type problems only show a message
    ''' box and carry on. It overwrites user-facing settings such as SideRailSupportHanger,
    ''' SideRailCladdingFixingType, SideRailStrutType, SideRailFlushWeb, SettingOut1-4 and
    ''' DiagonalBraceRailLevels, so a later run starts from the adjusted values.
    ''' </summary>
    Private Sub PRIRORACreateSideRailObjects()
        ' Holds the opposite fixing-face code to the one used in the first vertical rail search (1
        ' when Wide, 2 otherwise); the alternate strut lookup uses it as the column 4 value.
        Dim iVerticalRailFixingFace As Integer
        Dim bInterMedFrameSRSBot As Boolean
        Dim bInterMedFrameSRSTop As Boolean
        Dim iCladdingWT As Integer
        ' Both flags are passed to CreatePRIRORASideDiagonalBrace in the first brace pass and
        ' tested straight afterwards; they gate the jamb flag and the extra-row respacing.
        Dim bDiagCanMoveUp As Boolean
        Dim bDiagCanMoveDown As Boolean
        ' Assigned only when a countersunk edge rail is found; only the bottom or top rail gap of
        ' a Side_Tubular layout then uses it for SRS struts.
        Dim colSRSStrutTop As ColdRolledStrut
        ' Holds the strut class read from column 9 of the standards row (Side_Tubular, Side_SRS,
        ' Side_HDS, NA and so on). Inside the retry loop it is briefly reused as the column 3
        ' search value. After the loop it drives most of the branches below.
        Dim strstring As String
        ' Column 2 search value: Side_VR, Side_ScrewFix or Side_ClipFix. The Side_VR value also
        ' later selects the vertical rail creation branch and the extra alternate and PCR lookups.
        Dim strStrutType As String
        Dim pRail As AstSTEELAUTOMATIONLib.StraightBeam
        ' Running sums for the brace-level scans. Each scan branch uses its own pair and starts
        ' from the default of zero.
        Dim dblTempTotalSpacing, dblTempTotalRailDist As Double
        Dim dblDistFromFirstPoint, dblDistFromLastPoint As Double
        Dim dblOtherFaceDistFromFirstPt, dblOtherFaceDistFromLastPt As Double

        'Determine the SupportHanger condition
        If RailData.Height > 200 OrElse BaySpan >= 7500 Then
            SideRailSupportHanger = False
        End If
        ' Fix truncates toward zero, so a span of 6100.8 becomes 6100 and falls into the <= 6100
        ' bands below.
        BaySpan = Fix(BaySpan)

        Dim strTempMem As String
        ' Total braced height from the bottom rail up to the top rail or eaves beam. It is
        ' computed once, saved in dblOffsetY and restored after the brace levels are chosen.
        Dim dblDistToMpctr As Double = 0
        Dim pRailPoint1 As DSCGEOMCOMLib.Point3d
        Dim bGuide As Boolean
        Dim dblRailHeight As Double
        Dim strStrutCrossMem As String
        Dim sDiagBLevels As String
        Dim strSplitString() As String
        Dim sEavesStrutCrossMem As String
        Dim dblTempDistToMpctr As Double
        Dim dblDistMaxPctr As Double
        Dim i As Integer
        Dim bCanMoveSRSDown As Boolean
        Dim dIsSROtherFace As Boolean
        Dim bIsMaxRowPerMemberWarning As Boolean
        Dim bAddJambPresentforEnert As Boolean
        Dim bAddJambPresent As Boolean
        Dim bCanMoveSRSUp As Boolean
        Dim tempSting As Integer
        Dim sDBrace As String
        Dim iTempDiffToMnctr As Integer
        ' Used only by the fallback brace-level branch, where it counts the braces to spread
        ' evenly over the rails.
        Dim iNoOfDiagonalBrace As Integer = 0
        iTempDiffToMnctr = 0
        i = 0
        sDiagBLevels = ""
        dblDistMaxPctr = 0

        pRailPoint1 = New DSCGEOMCOMLib.Point3d
        Dim pFlangePoint2 As New DSCGEOMCOMLib.Point3d
        dblRailHeight = 0
        Dim dblEavesDepth As Double = 0

        pRailPoint1 = GeometryHelpers.CrossSectionCentre(SideRails(0), AstSTEELAUTOMATIONLib.eBeamEnd.I_END)

        dblRailHeight = SideRails(0).getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eHEIGHT)
        ' With an eaves beam and a hanger, the top reference is the eaves beam's reference axis
        ' point and no extra depth is added. Otherwise it is the last rail's centre plus half that
        ' rail's height.
        If IsEavesBeam = True AndAlso SideRailSupportHanger = True Then
            Dim EavesRefVector As New DSCGEOMCOMLib.Vector3d
            EavesBeam.getRefAxisWCS(0, pFlangePoint2, EavesRefVector)

            dblEavesDepth = 0
        Else
            pFlangePoint2 = GeometryHelpers.CrossSectionCentre(
                SideRails(NumberOfRails - 1), AstSTEELAUTOMATIONLib.eBeamEnd.I_END)
            dblEavesDepth = SideRails(NumberOfRails - 1).getProfType.
                getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eHEIGHT)
        End If
        ' Both points are mapped by the inverse of the system matrix, so the y difference below is
        ' a height within the wall's own frame rather than world coordinates.
        pRailPoint1.TransformBy((DirectCast(
            SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d.Inverse()))
        pFlangePoint2.TransformBy(DirectCast(
            SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d.Inverse())

        ' Example: bottom rail centre at y = 0, top rail centre at y = 9000, both 200 deep, gives
        ' 9000 + 100 + 100 = 9200. In the eaves-hanger case only the first rail's half height is
        ' added.
        dblDistToMpctr = pFlangePoint2.y - pRailPoint1.y + dblRailHeight / 2 + dblEavesDepth / 2

        'Check the distance between the rails and show a message when it exceeds 2.5m
        Dim arrRailDistance() As Double
        ' ReDim with NumberOfRails gives slots 0..NumberOfRails. Slot i holds the gap between rail
        ' i and rail i+1, and the eaves block below writes the top-rail-to-eaves gap into the slot
        ' just after the last rail gap.
        ReDim arrRailDistance(NumberOfRails)
        For i = 0 To NumberOfRails - 2
            pRail = SideRails(i)
            ' Gaps are measured between rail start points, unlike the overall height above, which
            ' uses cross-section centres.
            pRailPoint1 = pRail.StartPoint
            pRail = SideRails(i + 1)
            pFlangePoint2 = pRail.StartPoint

            pRailPoint1.TransformBy((DirectCast(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d.Inverse()))
            pFlangePoint2.TransformBy(DirectCast(
                                      SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d.Inverse())
            arrRailDistance(i) = Math.Abs(pFlangePoint2.y - pRailPoint1.y)
            ' The message names the two rails with 1-based numbers (i + 1 and i + 2); the rail
            ' loop only warns and never stops.
            If arrRailDistance(i) > 2500 Then
                MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83606) & " """ & i + 1 & """ and """ &
                                 i + 2 & """ " & GeneralHelpers.DatabaseUtilities.GetGUIString(83607), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.ApplicationTitle)
            End If
        Next

        ' After the rail loop, i equals NumberOfRails - 1 and pRail still holds the last rail, so
        ' the eaves gap lands in slot NumberOfRails - 1. With one rail the loop never runs and i
        ' stays 0.
        If IsEavesBeam = True Then

            ' With a single rail the gap loop never assigned pRail, so it is set here before its
            ' start point is read.
            If NumberOfRails = 1 Then
                pRail = SideRails(0)
            End If
            pRailPoint1 = pRail.StartPoint
            pRail = EavesBeam
            Dim vecRefVector0 As New DSCGEOMCOMLib.Vector3d
            pRail.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.reProfAxisLONGITUDINAL, pFlangePoint2,
                                vecRefVector0)

            pRailPoint1.TransformBy((DirectCast(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d.Inverse()))
            pFlangePoint2.TransformBy(DirectCast(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d.Inverse())
            arrRailDistance(i) = Math.Abs(pFlangePoint2.y - pRailPoint1.y)
            If arrRailDistance(i) > 2500 Then
                MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(84601), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.ApplicationTitle)
            End If
        End If

        pRail = SideRails(0)
        ' Clip fixing needs a rail thickness of at least 1.8 from GetRailThickness. Thinner rails
        ' fall back to screw fixing with a warning.
        If SideRailCladdingFixingType = "ClipFix" Then
            If GetRailThickness(pRail, ManufacturerName) < 1.8 Then
                MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83602), MsgBoxStyle.OkOnly Or _
                       MsgBoxStyle.Exclamation, Me.ApplicationTitle)
                SideRailCladdingFixingType = "ScrewFix"
            End If
        End If

        ' Vertical rails always use screw fixing, whatever the previous step chose. This is why
        ' the ClipFix hanger check follows it.
        If (SideRailStrutType = "VerticalRail") Then
            SideRailCladdingFixingType = "ScrewFix"
        End If

        ' Clip fixing never keeps a support hanger.
        If SideRailCladdingFixingType = "ClipFix" Then
            SideRailSupportHanger = False
        End If

        Dim iMaxRows As Integer
        iMaxRows = 0

        'When user selects standard system then the side rail setout and maxrow will be
        'default else the side rails as per user selection
        If SideRailSystemType = "Standard" Then
            ' Only the Standard system overwrites SettingOut1-4 with equal divisions of the bay;
            ' other systems keep the user's values. For ScrewFix: up to 6100 gives two halves, up
            ' to 10000 three thirds, above that four quarters. Example: a span of 8000 gives
            ' 2666.67 three times and 0.
            If SideRailCladdingFixingType = "ScrewFix" Then
                If BaySpan <= 6100 Then
                    SettingOut1 = BaySpan / 2
                    SettingOut2 = BaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf BaySpan <= 10000 Then
                    SettingOut1 = BaySpan / 3
                    SettingOut2 = BaySpan / 3
                    SettingOut3 = BaySpan / 3
                    SettingOut4 = 0
                ElseIf BaySpan > 10000 Then
                    SettingOut1 = BaySpan / 4
                    SettingOut2 = BaySpan / 4
                    SettingOut3 = BaySpan / 4
                    SettingOut4 = BaySpan / 4
                Else
                    SettingOut1 = BaySpan / 2
                    SettingOut2 = BaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83569), MsgBoxStyle.OkOnly Or
                           MsgBoxStyle.Information, Me.ApplicationTitle)
                End If
            Else
                ' Non-screw fixing uses tighter bands: up to 6100 halves, up to 7500 thirds, up to
                ' 10000 quarters. Larger spans fall back to halves and show an information
                ' message.
                If BaySpan <= 6100 Then
                    SettingOut1 = BaySpan / 2
                    SettingOut2 = BaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf BaySpan <= 7500 Then
                    SettingOut1 = BaySpan / 3
                    SettingOut2 = BaySpan / 3
                    SettingOut3 = BaySpan / 3
                    SettingOut4 = 0
                ElseIf BaySpan <= 10000 Then
                    SettingOut1 = BaySpan / 4
                    SettingOut2 = BaySpan / 4
                    SettingOut3 = BaySpan / 4
                    SettingOut4 = BaySpan / 4
                Else
                    SettingOut1 = BaySpan / 2
                    SettingOut2 = BaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83569), MsgBoxStyle.OkOnly Or
                           MsgBoxStyle.Information, Me.ApplicationTitle)
                End If
            End If
        End If


        ' Five slots are declared but only four are filled, so slot 4 stays 0. The loop compacts
        ' the positive setouts to the front of m_SettingOut, skipping zero ones wherever they sit.
        Dim larray(4) As Double
        larray(0) = SettingOut1
        larray(1) = SettingOut2
        larray(2) = SettingOut3
        larray(3) = SettingOut4
        ReDim m_SettingOut(4)
        ' NumberOfRows ends one less than the number of positive setouts, that is, the count of
        ' strut lines between setout segments. Example: 2000, 2000, 2000, 0 gives three positives
        ' and two rows, at 2000 and 4000 from the start.
        NumberOfRows = 0
        tempSting = 0
        For i = 0 To 4
            If larray(i) > 0 Then
                m_SettingOut(tempSting) = larray(i)
                tempSting = tempSting + 1
                NumberOfRows = NumberOfRows + 1
            End If

        Next
        ' With no positive setout the count stays 0 instead of going negative.
        If NumberOfRows > 0 Then
            NumberOfRows -= 1
        Else
            NumberOfRows = 0
        End If
        m_NumberOfRows = NumberOfRows

        ' A StandardKEY beginning with "Ultra_BM" marks a C section; only C sections may keep the
        ' VerticalRail strut type below.
        If (Left(RailData.StandardKEY, 8) = "Ultra_BM") Then
            IsCSection = True
        Else
            IsCSection = False
        End If

        Dim pSideRailMemb As AstSTEELAUTOMATIONLib.StraightBeam
        pSideRailMemb = SideRails(0)

        Dim pCurveBeam1 As AstSTEELAUTOMATIONLib.StraightBeam

        ' The gap between the first two rails (zero with a single rail) sets the angle-fork class
        ' used as the column 3 search value.
        If (NumberOfRails = 1) Then
            pCurveBeam1 = SideRails(0)
        Else
            pCurveBeam1 = SideRails(1)
        End If

        Dim pRailPointSB As DSCGEOMCOMLib.Point3d
        Dim pRailPoint2SB As DSCGEOMCOMLib.Point3d
        Dim dblStartAngleRailDistance As Double

        pRailPointSB = New DSCGEOMCOMLib.Point3d
        pRailPoint2SB = New DSCGEOMCOMLib.Point3d
        pRailPointSB = pSideRailMemb.StartPoint
        pRailPoint2SB = pCurveBeam1.StartPoint

        pRailPointSB.TransformBy((DirectCast(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d.Inverse()))
        pRailPoint2SB.TransformBy(DirectCast(SystemCS, DSCGEOMCOMLib.CS3d).Matrix3d.Inverse())

        ' Example: a first gap of 1900 gives "CEN_1.8_2.0". Gaps above 2500 leave "None", which is
        ' still searched for.
        dblStartAngleRailDistance = Math.Abs(pRailPoint2SB.y - pRailPointSB.y)

        ' Span band used as the column 7 search value for screw-fixed rows: 1 up to 6100, 2 up to
        ' 7500, otherwise 3.
        If BaySpan <= 6100 Then
            iMaxRows = 1
        ElseIf BaySpan <= 7500 Then
            iMaxRows = 2
        Else
            iMaxRows = 3
        End If

        ' Each lookup follows the same pattern: SetCurrent on a table, AddSearchCriteria by column
        ' index, Search, then GetAt by column. A numeric -1 from Search is treated as no matching
        ' row.
        Dim dataBase As DSCODBCCOMLib.OdbcTable
        dataBase = New DSCODBCCOMLib.OdbcTable
        dataBase.SetCurrent("UK_SPT_CR_Accessories_Stds")
        dataBase.AddSearchCriteria(1, RailData.StandardKEY)

        Dim sAngleForksClass As String
        sAngleForksClass = "None"
        ' The bands are inclusive at their upper edge, so exactly 1800 gives "CEN_1.8" and exactly
        ' 2500 gives "CEN_2.0_2.5".
        If dblStartAngleRailDistance <= 1800 Then
            sAngleForksClass = "CEN_1.8"
        ElseIf dblStartAngleRailDistance <= 2000 Then
            sAngleForksClass = "CEN_1.8_2.0"
        ElseIf dblStartAngleRailDistance <= 2500 Then
            sAngleForksClass = "CEN_2.0_2.5"
        End If

        ' A VerticalRail selection on a non-C section is switched to HDS with a message before any
        ' search runs.
        If SideRailStrutType = "VerticalRail" Then
            If IsCSection = False Then
                MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83603), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Me.ApplicationTitle)
                SideRailStrutType = "HDS"
            End If
        End If

        ' Vertical rails search by strut type and a fixing-face code (Wide gives 2, Narrow or
        ' other gives 1); the opposite code is kept for the alternate strut search later.
        If SideRailStrutType = "VerticalRail" AndAlso IsCSection = True Then
            strStrutType = "Side_VR"
            Dim iFixingFace As Integer
            If VerticalRailFixingFace = "Wide" Then
                iFixingFace = 2
                iVerticalRailFixingFace = 1
            Else
                iFixingFace = 1
                iVerticalRailFixingFace = 2
            End If

            dataBase.AddSearchCriteria(2, strStrutType)
            dataBase.AddSearchCriteria(4, iFixingFace)
        ElseIf SideRailCladdingFixingType = "ScrewFix" Then

            strStrutType = "Side_ScrewFix"
            ' Maps the cladding weight band to 1, 2 or 3. Any other text leaves the integer at 0,
            ' and 0 is what gets searched.
            If SideRailCladdingWt = "To0.12" Then
                iCladdingWT = 1
            ElseIf SideRailCladdingWt = "0.12To0.2" Then
                iCladdingWT = 2
            ElseIf SideRailCladdingWt = "0.2To0.5" Then
                iCladdingWT = 3
            End If
            dataBase.AddSearchCriteria(2, strStrutType)
            dataBase.AddSearchCriteria(3, sAngleForksClass)
            dataBase.AddSearchCriteria(4, iCladdingWT)
            dataBase.AddSearchCriteria(7, iMaxRows)

        ElseIf SideRailCladdingFixingType = "ClipFix" Then
            ' Clip-fixed rows are matched only on strut type and angle-fork class; no weight or
            ' span column is added to the search.
            strStrutType = "Side_ClipFix"
            iCladdingWT = 1
            dataBase.AddSearchCriteria(2, strStrutType)
            dataBase.AddSearchCriteria(3, sAngleForksClass)
        End If


        Dim objValue As Object

        ' The first search uses the criteria built in whichever branch ran above. If none ran,
        ' only the StandardKEY criterion applies.
        objValue = dataBase.Search()
        If IsNumeric(objValue) AndAlso objValue.ToString() = "-1" Then
            Throw New ASBaseLibrary.CancelRuleException(
                "Support database not found or no design rule is available for the " &
                        "selected cold rolled members condition.")
        End If

        ' Both start as empty strings. Column 5 is the strut section key and column 6 the
        ' cross-member strut section key; the loop below reads both again.
        Dim sStrut As New String(CType("", Char()))
        Dim sStrutCrossMem As New String(CType("", Char()))
        sStrut = dataBase.GetAt(5)

        'Getting Strut cross mem from the DB
        sStrutCrossMem = dataBase.GetAt(6)
        ' An NA strut class only triggers a message here. The loop below does the actual switch to
        ' HDS.
        If dataBase.GetAt(9).ToString = "NA" Then
            MsgBox("Support database not found or no design rule is available for the " &
                       "selected cold rolled members condition. Macro changed the strut type to HDS.",
                   MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Me.ApplicationTitle)
        End If
        Dim blnIsIterated As Boolean = False

        ' Reconciles the selected strut type with the class in column 9. Each pass reads columns
        ' 5, 6, 9 and 10 and either exits or sets blnIsIterated, so the next pass searches again
        ' with column 3 set to "Side_" plus the current SideRailStrutType. Example: the user picks
        ' HDS and the first row says Side_Tubular, so the retry searches Side_HDS; a Side_HDS
        ' answer ends the loop.
        While True
            If blnIsIterated = True Then
                dataBase.SetCurrent("UK_SPT_CR_Accessories_Stds")
                dataBase.AddSearchCriteria(1, RailData.StandardKEY)
                ' Retry searches only use the ScrewFix or ClipFix strut types, so a vertical rail
                ' row is never searched again here.
                If SideRailCladdingFixingType = "ScrewFix" Then
                    strStrutType = "Side_ScrewFix"
                Else
                    strStrutType = "Side_ClipFix"
                End If
                dataBase.AddSearchCriteria(2, strStrutType)

                ' If SideRailStrutType matches none of the three names, strstring keeps the column
                ' 9 value from the previous pass as its search value.
                If SideRailStrutType = "Tubular" Then
                    strstring = "Side_Tubular"
                ElseIf SideRailStrutType = "SRS" Then
                    strstring = "Side_SRS"
                ElseIf SideRailStrutType = "HDS" Then
                    strstring = "Side_HDS"
                End If

                dataBase.AddSearchCriteria(3, strstring)

                objValue = dataBase.Search()

                If IsNumeric(objValue) AndAlso objValue.ToString() = "-1" Then
                    Throw New ASBaseLibrary.CancelRuleException("Support database not found or no design rule is available for the " &
                                "selected cold rolled members condition")
                End If
            End If

            ' Column 10 gives the cross-member strut class. It chooses the diagonal brace key and
            ' the strut used on braced SRS rows.
            sStrut = dataBase.GetAt(5)
            sStrutCrossMem = dataBase.GetAt(6)
            strstring = dataBase.GetAt(9)
            strStrutCrossMem = dataBase.GetAt(10)
            ' A tubular result is accepted unless SRS or HDS was selected, in which case the loop
            ' searches again for the selected type.
            If strstring = "Side_Tubular" Then
                If SideRailStrutType <> "SRS" AndAlso SideRailStrutType <> "HDS" Then
                    Exit While
                End If
                blnIsIterated = True
            ElseIf strstring = "Side_SRS" Then
                ' An SRS result upgrades a Tubular selection to SRS. The message is suppressed on
                ' the first run, and the loop searches again only when HDS was selected.
                If SideRailStrutType = "Tubular" Then
                    SideRailStrutType = "SRS"
                    If Me.Status.IsFirstRun = False Then
                        MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83604), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Me.ApplicationTitle)
                    End If
                End If
                If SideRailStrutType <> "HDS" Then
                    Exit While
                End If
                blnIsIterated = True
            ElseIf strstring = "Side_HDS" Then
                ' An HDS result always ends the loop and upgrades a Tubular or SRS selection to
                ' HDS.
                If SideRailStrutType = "Tubular" OrElse SideRailStrutType = "SRS" Then
                    SideRailStrutType = "HDS"
                    If Me.Status.IsFirstRun = False Then
                        MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83604), MsgBoxStyle.OkOnly Or _
                               MsgBoxStyle.Information, Me.ApplicationTitle)
                    End If
                End If
                Exit While
            ElseIf strstring = "NA" Then
                'Default Case
                SideRailStrutType = "HDS"
                ' An NA class forces HDS and repeats the search for that type.
                blnIsIterated = True
            Else
                ' Any other class, such as a vertical rail row, ends the loop with the selection
                ' unchanged.
                Exit While
            End If
        End While

        ' Fills the main strut data from the column 5 key and the cross-member strut data from the
        ' column 6 key of the row the loop ended on.
        m_StrutData = New ColdRolledStrut
        RoofAntiSagBase1.GetStrutData(sStrut, m_StrutData)

        m_DBStrutData = New ColdRolledStrut
        RoofAntiSagBase1.GetStrutData(sStrutCrossMem, m_DBStrutData)

        ' Vertical rails need two more rows. The first, searched with the opposite fixing face,
        ' gives m_AltStrutData, used on alternating rows. The second, searched with
        ' VerticalRailPCRSection in column 3, gives m_PCRStrutData, used on the three-row jamb
        ' layout.
        If strStrutType = "Side_VR" Then
            dataBase.SetCurrent("UK_SPT_CR_Accessories_Stds")
            dataBase.AddSearchCriteria(1, RailData.StandardKEY)
            dataBase.AddSearchCriteria(2, strStrutType)
            dataBase.AddSearchCriteria(4, iVerticalRailFixingFace)
            objValue = dataBase.Search()

            If IsNumeric(objValue) AndAlso objValue.ToString() = "-1" Then
                Throw New ASBaseLibrary.CancelRuleException(
                    "Support database not found or no design rule is available for the " &
                            "selected cold rolled members")
            End If
            sStrut = dataBase.GetAt(5)
            strTempMem = dataBase.GetAt(9)

            m_AltStrutData = New ColdRolledStrut
            RoofAntiSagBase1.GetStrutData(sStrut, m_AltStrutData)

            dataBase.SetCurrent("UK_SPT_CR_Accessories_Stds")
            dataBase.AddSearchCriteria(1, RailData.StandardKEY)
            dataBase.AddSearchCriteria(2, strStrutType)
            dataBase.AddSearchCriteria(3, VerticalRailPCRSection)

            objValue = dataBase.Search()

            If IsNumeric(objValue) AndAlso objValue.ToString() = "-1" Then
                Throw New ASBaseLibrary.CancelRuleException(
                    "Support database not found or no design rule is available for the " &
                            "selected cold rolled members")
            End If


            sStrut = dataBase.GetAt(5)

            m_PCRStrutData = New ColdRolledStrut
            RoofAntiSagBase1.GetStrutData(sStrut, m_PCRStrutData)
        End If

        ' The eaves hanger strut always comes from the Side_Tubular row for this rail and strut
        ' type, whatever strut class the rails themselves use.
        If Not (SideRailStrutType = "VerticalRail") Then
            If IsEavesBeam = True Then
                'Use the eaves hanger for all eaves beams
                If SideRailSupportHanger = True Then
                    dataBase.SetCurrent("UK_SPT_CR_Accessories_Stds")
                    dataBase.AddSearchCriteria(1, RailData.StandardKEY)
                    dataBase.AddSearchCriteria(2, strStrutType)

                    dataBase.AddSearchCriteria(3, "Side_Tubular")
                    objValue = dataBase.Search()
                    If IsNumeric(objValue) AndAlso objValue.ToString() = "-1" Then
                        Throw New ASBaseLibrary.CancelRuleException(
                            "Support database not found or no design rule is available for " &
                                    "the selected cold rolled members")
                    End If

                    sStrut = dataBase.GetAt(5)
                    sEavesStrutCrossMem = dataBase.GetAt(9)

                    m_EavesHangerStrut = New ColdRolledStrut


                    RoofAntiSagBase1.GetStrutData(sStrut, m_EavesHangerStrut)
                End If
            End If
        End If

        ' Tubular and SRS struts do not keep column fixing at the brace top: both sides are
        ' replaced with RailCleatStandard and IsHDSDTB is cleared.
        If strstring = "Side_Tubular" OrElse strstring = "Side_SRS" Then
            IsHDSDTB = False
            If SideDiagonalBraceTopFixingLeft = "ColumnFixing" Then
                SideDiagonalBraceTopFixingLeft = "RailCleatStandard"
            End If
            If SideDiagonalBraceTopFixingRight = "ColumnFixing" Then
                SideDiagonalBraceTopFixingRight = "RailCleatStandard"
            End If
        Else
            ' For HDS and other classes, when both sides are set equal, the right-side brace top
            ' fixing, bolt position and setouts are copied from the left.
            IsHDSDTB = True
            If SideDiagonalBraceTopFixingEqualBothSides = True Then
                SideDiagonalBraceTopFixingRight = SideDiagonalBraceTopFixingLeft
                SideDiagonalBraceBoltPositionXRight = SideDiagonalBraceBoltPositionXLeft
                SideDiagonalBraceSettingOutXRight = SideDiagonalBraceSettingOutXLeft
                SideDiagonalBraceSettingOutYRight = SideDiagonalBraceSettingOutYLeft
            End If

        End If


        ' Clearing the hanger here comes after the eaves hanger strut may already have been
        ' loaded. The later eaves-hanger checks use this cleared flag, so HDS layouts get no
        ' hanger struts.
        If strstring = "Side_HDS" Then
            SideRailSupportHanger = False
        End If

        'Create Diagonal Braces
        m_DiagonalBrace = New DiagonalBrace
        ' The brace table is read directly by key "DB_Side_" plus TS, SRS or HDS plus StandardKEY,
        ' chosen from the cross-member class. The cleat length is 38 for tubular and SRS and 44
        ' for anything else. Columns 1 to 12 map onto the brace fields in order.
        dataBase.SetCurrent("UK_SPT_CR_Accessories_DiagBrace")

        If strStrutCrossMem = "Side_Tubular" Then
            dataBase.SetCurrentKey("DB_Side_TS_" & RailData.StandardKEY)
            m_DiagonalBrace.Cleat.Lenght = 38

        ElseIf strStrutCrossMem = "Side_SRS" Then
            dataBase.SetCurrentKey("DB_Side_SRS_" & RailData.StandardKEY)
            m_DiagonalBrace.Cleat.Lenght = 38

        Else
            dataBase.SetCurrentKey("DB_Side_HDS_" & RailData.StandardKEY)
            m_DiagonalBrace.Cleat.Lenght = 44
        End If
        ' At this point SectionName and Cleat.SectionName hold keys into the sections table. They
        ' are replaced by real section names just below.
        m_DiagonalBrace.SectionName = CStr(dataBase.GetAt(1))
        m_DiagonalBrace.Cleat.SectionName = CStr(dataBase.GetAt(2))
        m_DiagonalBrace.OffsetZ = CDbl(dataBase.GetAt(3))
        m_DiagonalBrace.ShortenAtStart = CDbl(dataBase.GetAt(4))
        m_DiagonalBrace.ShortenAtEnd = CDbl(dataBase.GetAt(5))
        m_DiagonalBrace.HolesPitchX = CDbl(dataBase.GetAt(6))
        m_DiagonalBrace.HolesPitchY = CDbl(dataBase.GetAt(7))
        m_DiagonalBrace.SupportOffsetX = CDbl(dataBase.GetAt(8))
        m_DiagonalBrace.SupportOffsetY = CDbl(dataBase.GetAt(9))
        m_DiagonalBrace.BoltsDiameter = CDbl(dataBase.GetAt(10))
        m_DiagonalBrace.DoubleSectionName = CStr(dataBase.GetAt(11))
        m_DiagonalBrace.Cleat.Offset = CDbl(dataBase.GetAt(12))

        ' Turns each section key into its section name (column 1) and class name (column 2). The
        ' key field is overwritten by the name, so these reads must happen only once per brace.
        Dim dbSecTable As DSCODBCCOMLib.OdbcTable
        dbSecTable = New DSCODBCCOMLib.OdbcTable
        dbSecTable.SetCurrent("UK_SPT_CR_Accessories_Sections")

        dbSecTable.SetCurrentKey(m_DiagonalBrace.SectionName)
        m_DiagonalBrace.SectionName = CStr(dbSecTable.GetAt(1))
        m_DiagonalBrace.ClassName = CStr(dbSecTable.GetAt(2))
        dbSecTable.SetCurrentKey(m_DiagonalBrace.Cleat.SectionName)
        m_DiagonalBrace.Cleat.SectionName = CStr(dbSecTable.GetAt(1))
        m_DiagonalBrace.Cleat.ClassName = CStr(dbSecTable.GetAt(2))

        ' The double section is resolved only when the cross member is SRS; for other classes
        ' DoubleSectionName keeps the raw value read from the brace table.
        If (strStrutCrossMem = "Side_SRS") Then
            dbSecTable.SetCurrent("UK_SPT_CR_Accessories_Sections")
            dbSecTable.SetCurrentKey(m_DiagonalBrace.DoubleSectionName)
            m_DiagonalBrace.DoubleSectionName = CStr(dbSecTable.GetAt(1))
            m_DiagonalBrace.DoubleClassName = CStr(dbSecTable.GetAt(2))
        End If

        'By default creating diagonal brace based on design rules
        Dim dblDistFromFirstPt As Double
        Dim dblOffsetY As Double
        Dim bApplyDiag As Boolean
        Dim bAssignSRSDiagWithDB As Boolean
        dblDistFromFirstPt = 0
        m_RailCount = 0
        m_RowCount = 0
        dblTempDistToMpctr = 0
        dIsSROtherFace = False

        ' Keeps the total height so it can be restored after the brace-level selection.
        dblOffsetY = dblDistToMpctr

        ' The design rule sets the largest allowed height between brace levels (dblDistMaxPctr)
        ' from strut type, cladding weight, fixing type, span and rail height. bApplyDiag means
        ' the bottom gap (level 1) is braced. When the rule is off, the user's
        ' DiagonalBraceRailLevels are used unchanged.
        If DiagonalBraceUseDesingRule = True Then
            bApplyDiag = False
            bAssignSRSDiagWithDB = False
            If SideRailStrutType = "VerticalRail" Then
                If BaySpan <= 6100 Then
                    dblDistMaxPctr = 12000
                ElseIf BaySpan <= 7500 Then
                    dblDistMaxPctr = 10000
                Else
                    dblDistMaxPctr = 8000
                End If
                bApplyDiag = True
            ElseIf SideRailCladdingWt = "To0.12" AndAlso SideRailCladdingFixingType = "ScrewFix" Then
                ' Light screw-fixed cladding. Example: a span of 7000 with 200-deep SRS rails
                ' gives 15000, and tubular struts at that depth give 8000. The bottom level is
                ' braced unless an eaves hanger is present and the height is 10000 or less.
                If BaySpan <= 6100 Then
                    If RailData.Height <= 200 Then
                        If strstring = "Side_Tubular" Then
                            dblDistMaxPctr = 8000
                        Else
                            dblDistMaxPctr = 20000
                        End If
                    ElseIf RailData.Height <= 225 Then
                        dblDistMaxPctr = 20000
                    Else
                        dblDistMaxPctr = 15000
                    End If
                ElseIf BaySpan <= 7500 Then
                    If RailData.Height <= 200 Then
                        If strstring = "Side_Tubular" Then
                            dblDistMaxPctr = 8000
                        Else
                            dblDistMaxPctr = 15000
                        End If
                    ElseIf RailData.Height <= 225 Then
                        dblDistMaxPctr = 15000
                    Else
                        dblDistMaxPctr = 10000
                    End If
                Else
                    If RailData.Height <= 225 Then
                        dblDistMaxPctr = 15000
                    Else
                        dblDistMaxPctr = 15000
                    End If
                End If
                ' Heights above 10000 always brace the bottom level. Lower heights do so only when
                ' no eaves hanger carries the top.
                If dblDistToMpctr <= 10000 Then
                    If Not (IsEavesBeam = True AndAlso SideRailSupportHanger = True) Then
                        bApplyDiag = True
                    End If
                Else
                    bApplyDiag = True
                End If
            ElseIf SideRailCladdingWt = "0.12To0.2" AndAlso SideRailCladdingFixingType = "ScrewFix" Then
                ' Medium screw-fixed cladding uses the same bottom-level rule as light cladding.
                If dblDistToMpctr <= 10000 Then
                    If Not (IsEavesBeam = True AndAlso SideRailSupportHanger = True) Then
                        bApplyDiag = True
                    End If
                Else
                    bApplyDiag = True
                End If
                ' Medium cladding gives 10000 for spans up to 6100, and for spans up to 7500 with
                ' rails 225 deep or less; otherwise it gives 15000.
                If BaySpan <= 6100 Then
                    If RailData.Height <= 225 Then
                        dblDistMaxPctr = 10000
                    Else
                        dblDistMaxPctr = 10000
                    End If
                ElseIf BaySpan <= 7500 Then
                    If RailData.Height <= 225 Then
                        dblDistMaxPctr = 10000
                    Else
                        dblDistMaxPctr = 15000
                    End If
                Else
                    dblDistMaxPctr = 15000
                End If

            ElseIf SideRailCladdingFixingType = "ScrewFix" Then
                ' Any other cladding weight with screw fixing uses 10000 and always braces the
                ' bottom level.
                dblDistMaxPctr = 10000
                bApplyDiag = True
            ElseIf SideRailCladdingFixingType = "ClipFix" Then
                ' Clip fixing always braces the bottom level, with 8000 up to a span of 5000, 7000
                ' up to 7500 and 6000 beyond that.
                bApplyDiag = True
                If BaySpan <= 5000 Then
                    dblDistMaxPctr = 8000
                ElseIf BaySpan <= 7500 Then
                    dblDistMaxPctr = 7000
                Else
                    dblDistMaxPctr = 6000
                End If
            End If

            ' Screw-fixed tubular or SRS rails under an eaves hanger are braced from the top face
            ' instead. The first interval is 10000 from the top and the bottom level is dropped.
            If strstring = "Side_Tubular" OrElse strstring = "Side_SRS" Then
                If SideRailCladdingFixingType = "ScrewFix" Then
                    If IsEavesBeam = True AndAlso SideRailSupportHanger = True Then
                        dblTempDistToMpctr = 10000
                        dIsSROtherFace = True
                        bApplyDiag = False
                    End If
                End If
            End If

            ' Braces above the bottom level are placed only when the total height reaches the
            ' maximum spacing. Otherwise at most the bottom level "1," is set.
            If dblDistToMpctr >= dblDistMaxPctr Then

                Dim strDiagBraceRailLevel As String = ""
                Dim dblstartRailNo As Integer = 0
                Dim dblendRailNo As Integer = NumberOfRails - 1
                Dim sSplitRailLevel() As String = Nothing
                Dim dblCount As Integer
                Dim istartFrom As Integer
                Dim dblToRemove As Integer
                Dim itmp As Integer
                ' Scans the gaps upward, skipping the top two rails. A level is recorded each time
                ' the running spacing passes the maximum, then the level list is shifted down to
                ' centre it. The bottom level 1 and top level NumberOfRails - 1 are then added.
                If bApplyDiag = True AndAlso bAssignSRSDiagWithDB = True Then
                    For i = 0 To SideRails.Count - 3
                        dblTempTotalSpacing += arrRailDistance(i)
                        ' When the limit is passed, the running spacing restarts from the current
                        ' gap rather than carrying over the excess, unlike the main upward scan.
                        If dblTempTotalSpacing > dblDistMaxPctr Then   'Checking where the
                            'distance is multiple of dblDistMaxPctr ( 5000,10000 etc)
                            'the rail level is generated more than intended.
                            strDiagBraceRailLevel &= (i + 1).ToString & ","
                            dblTempTotalSpacing = arrRailDistance(i)
                        ElseIf Math.Abs(dblTempTotalSpacing - dblDistMaxPctr) < 0.1 Then
                            'Rounding upto the decimal place 1 as this was not
                            'considering the brace at all 151745.4 is not equal to 151745.42
                            strDiagBraceRailLevel &= (i + 2).ToString & ","
                            dblTempTotalSpacing = 0 'defensive setting
                        End If
                        dblTempTotalRailDist += arrRailDistance(i)
                        If dblTempTotalRailDist > dblDistToMpctr = True Then Exit For
                    Next
                    If strDiagBraceRailLevel.EndsWith(",") Then
                        strDiagBraceRailLevel = strDiagBraceRailLevel.Substring(0,
                            strDiagBraceRailLevel.Length - 1)
                    End If
                    If strDiagBraceRailLevel IsNot Nothing AndAlso
                        strDiagBraceRailLevel <> "" Then
                        sSplitRailLevel = strDiagBraceRailLevel.Split(CChar(","))
                    End If

                    If Not (sSplitRailLevel Is Nothing) AndAlso sSplitRailLevel.Length > 0 Then
                        If IsNumeric(sSplitRailLevel(0)) = True Then
                            dblstartRailNo = CInt(sSplitRailLevel(0))
                        End If
                        If IsNumeric(sSplitRailLevel(sSplitRailLevel.GetUpperBound(0))) = True Then
                            dblendRailNo = CInt(sSplitRailLevel(sSplitRailLevel.GetUpperBound(0)))
                        End If
                    End If
                    ' dblCount is the number of unbraced gaps above the highest level, and
                    ' istartFrom the number below the lowest. Example with 12 rails and levels 5
                    ' and 9: dblCount = 11 - 9 = 2 and istartFrom = 4.
                    dblCount = (NumberOfRails - 1) - dblendRailNo

                    If dblCount < 0 Then
                        dblCount = 0
                    End If

                    istartFrom = dblstartRailNo - 1
                    If istartFrom < 0 Then
                        istartFrom = 0
                    End If

                    ' CInt rounds halves to even, so a difference of 3 shifts by 2 and a
                    ' difference of 5 also shifts by 2. In the 12-rail example (4 - 2) / 2 = 1, so
                    ' levels 5 and 9 become 4 and 8.
                    dblToRemove = CInt((istartFrom - dblCount) / 2)
                    strDiagBraceRailLevel = ""
                    If sSplitRailLevel IsNot Nothing Then
                        For i = sSplitRailLevel.GetLowerBound(0) To sSplitRailLevel.GetUpperBound(0)
                            itmp = CInt(CDbl(sSplitRailLevel(i)) - dblToRemove)
                            strDiagBraceRailLevel &= itmp.ToString & ","
                        Next
                    End If

                    ' Example result: "1,4,8,11" for 12 rails.
                    strDiagBraceRailLevel = "1," & strDiagBraceRailLevel
                    strDiagBraceRailLevel &= (NumberOfRails - 1).ToString
                    DiagonalBraceRailLevels = strDiagBraceRailLevel
                ElseIf bApplyDiag = True Then
                    ' Main upward scan: gap heights are added from the bottom. When the total
                    ' passes the maximum, the gap that crossed it (level i + 1) is recorded and
                    ' the excess is carried on. An exact hit within 0.1 records the gap above (i +
                    ' 2) and restarts from zero. The scan stops once the covered height exceeds
                    ' the total height.
                    For i = 0 To SideRails.Count - 2
                        dblDistFromFirstPoint += arrRailDistance(i)
                        ' Example: gaps of 1800 and a maximum of 8000. The total reaches 9000 at i
                        ' = 4, so level 5 is recorded with 1000 carried over; 1000 plus four more
                        ' gaps gives 8200 at i = 8, so level 9 is recorded.
                        If dblDistFromFirstPoint > dblDistMaxPctr Then   'Checking where the distance
                            'is multiple of dblDistMaxPctr ( 5000,10000 etc)
                            'the rail level is generated more than intended.
                            strDiagBraceRailLevel &= (i + 1).ToString & ","
                            dblDistFromFirstPoint = dblDistFromFirstPoint - dblDistMaxPctr
                        ElseIf Math.Abs(dblDistFromFirstPoint - dblDistMaxPctr) < 0.1 Then
                            'Rounding upto the decimal place 1 as this was not considering the brace at all
                            '151745.4 is not equal to 151745.42
                            strDiagBraceRailLevel &= (i + 2).ToString & ","
                            dblDistFromFirstPoint = 0 'defensive setting
                        End If
                        dblDistFromLastPoint += arrRailDistance(i)
                        If dblDistFromLastPoint > dblDistToMpctr = True Then Exit For
                    Next
                    ' Result for the example is "1,5,9," with a trailing comma. The parsing below
                    ' skips the empty last piece because it is not numeric.
                    strDiagBraceRailLevel = "1," & strDiagBraceRailLevel
                    DiagonalBraceRailLevels = strDiagBraceRailLevel
                ElseIf bAssignSRSDiagWithDB = True Then
                    ' Same idea scanned downward. It starts from the top gap, puts each level in
                    ' front of the list and adds the top level NumberOfRails - 1 at the end.
                    Dim tempDiagBan As Double
                    Dim tempDiagBanNeg As Double
                    tempDiagBan = arrRailDistance(SideRails.Count - 2)
                    tempDiagBanNeg = arrRailDistance(SideRails.Count - 2)
                    ' Walks from the second-highest gap down to gap 0; the top gap is already
                    ' counted in the starting sum.
                    For i = SideRails.Count - 3 To 0 Step -1
                        tempDiagBan += arrRailDistance(i)
                        If tempDiagBan > dblDistMaxPctr Then   'Checking where the distance
                            'is multiple of dblDistMaxPctr ( 5000,10000 etc)
                            'the rail level is generated more than intended.
                            strDiagBraceRailLevel = (i + 1).ToString & "," & strDiagBraceRailLevel
                            tempDiagBan = tempDiagBan - dblDistMaxPctr
                        ElseIf Math.Abs(tempDiagBan - dblDistMaxPctr) < 0.1 Then
                            'Rounding upto the decimal place 1 as this was not considering the
                            'brace at all 151745.4 is not equal to 151745.42
                            strDiagBraceRailLevel = (i - 1).ToString & "," & strDiagBraceRailLevel
                            tempDiagBan = 0 'defensive setting
                        End If

                        tempDiagBanNeg += arrRailDistance(i)
                        If tempDiagBanNeg > dblDistToMpctr = True Then Exit For
                    Next
                    strDiagBraceRailLevel &= "," & (NumberOfRails - 1).ToString

                    DiagonalBraceRailLevels = strDiagBraceRailLevel
                ElseIf dIsSROtherFace = True Then
                    ' Scan from the top face for eaves hangers. The first threshold is the 10000
                    ' set above and later ones use the design maximum.
                    Dim tempDiagBan As Double
                    tempDiagBan = dblTempDistToMpctr
                    ' Starts from slot SideRails.Count - 1, which holds the eaves gap when that
                    ' count matches NumberOfRails, and puts each level found in front of the list.
                    For i = SideRails.Count - 1 To 0 Step -1
                        dblOtherFaceDistFromFirstPt += arrRailDistance(i)
                        If dblOtherFaceDistFromFirstPt > tempDiagBan Then   'Checking where the distance
                            'is multiple of dblDistMaxPctr ( 5000,10000 etc)
                            'the rail level is generated more than intended.
                            strDiagBraceRailLevel = (i + 1).ToString & "," & strDiagBraceRailLevel
                            dblOtherFaceDistFromFirstPt = dblOtherFaceDistFromFirstPt - tempDiagBan
                            ' After the first level the threshold changes from the 10000 top
                            ' interval to the design maximum.
                            tempDiagBan = dblDistMaxPctr
                        ElseIf Math.Abs(dblOtherFaceDistFromFirstPt - tempDiagBan) < 0.1 Then
                            'Rounding upto the decimal place 1 as this was not considering the brace at all
                            '151745.4 is not equal to 151745.42
                            strDiagBraceRailLevel = (i - 1).ToString & "," & strDiagBraceRailLevel
                            dblOtherFaceDistFromFirstPt = 0 'defensive setting
                            tempDiagBan = dblDistMaxPctr 'defensive setting
                        End If
                        dblOtherFaceDistFromLastPt += arrRailDistance(i)
                        If dblOtherFaceDistFromLastPt > dblDistToMpctr = True Then Exit For
                    Next
                    DiagonalBraceRailLevels = strDiagBraceRailLevel

                Else
                    'Round the double values to zero decimal to return the integer value
                    iNoOfDiagonalBrace = CInt(dblDistToMpctr / dblDistMaxPctr)
                    ' Fallback: the brace count is the height divided by the maximum, rounded by
                    ' CInt, and levels are spread at an integer step of (rails - 1) / count.
                    ' Example: 10 rails, height 16000 and maximum 15000 give one brace at level 9.
                    ' The centring below shifts it by CInt((8 - 0) / 2) = 4, giving "5,".
                    If iNoOfDiagonalBrace > 0 Then
                        iTempDiffToMnctr =
                            (SideRails.Count - 1) /
                            iNoOfDiagonalBrace
                    End If
                    For i = 1 To iNoOfDiagonalBrace
                        strDiagBraceRailLevel &=
                            (iTempDiffToMnctr * i).ToString & ","
                    Next
                    If strDiagBraceRailLevel.EndsWith(",") Then
                        strDiagBraceRailLevel = strDiagBraceRailLevel.
                            Substring(0, strDiagBraceRailLevel.Length - 1)
                    End If
                    If strDiagBraceRailLevel IsNot Nothing AndAlso strDiagBraceRailLevel <> "" Then
                        sSplitRailLevel = strDiagBraceRailLevel.Split(CChar(","))
                    End If

                    If Not (sSplitRailLevel Is Nothing) AndAlso sSplitRailLevel.Length > 0 Then
                        If IsNumeric(sSplitRailLevel(0)) = True Then
                            dblstartRailNo = CInt(sSplitRailLevel(0))
                        End If
                        If IsNumeric(sSplitRailLevel(sSplitRailLevel.GetUpperBound(0))) = True Then
                            dblendRailNo = CInt(sSplitRailLevel(sSplitRailLevel.GetUpperBound(0)))
                        End If
                    End If
                    dblCount = (NumberOfRails - 1) - dblendRailNo

                    If dblCount < 0 Then
                        dblCount = 0
                    End If

                    istartFrom = dblstartRailNo - 1
                    If istartFrom < 0 Then
                        istartFrom = 0
                    End If
                    ' Same centring shift as in the first scan branch: the levels move down by
                    ' half the difference between the unbraced gaps below and above them.
                    dblToRemove = CInt((istartFrom - dblCount) / 2)
                    strDiagBraceRailLevel = ""
                    If sSplitRailLevel IsNot Nothing Then
                        For i = sSplitRailLevel.GetLowerBound(0) To sSplitRailLevel.GetUpperBound(0)
                            itmp = CInt(CDbl(sSplitRailLevel(i)) - dblToRemove)
                            strDiagBraceRailLevel &= itmp.ToString & ","
                        Next
                    End If
                End If
                ' sDiagBLevels is still empty here, so the property receives exactly the levels
                ' computed by the branch that ran.
                sDiagBLevels &= strDiagBraceRailLevel
                DiagonalBraceRailLevels = sDiagBLevels
            Else
                ' Below the threshold only the bottom level can be braced, and then the property
                ' holds "1,".
                DiagonalBraceRailLevels = ""
                If bApplyDiag = True Then
                    DiagonalBraceRailLevels = "1," & DiagonalBraceRailLevels
                End If
                If bAssignSRSDiagWithDB = True Then
                    If DiagonalBraceRailLevels.EndsWith(",") = True Then
                        DiagonalBraceRailLevels &= (NumberOfRails - 1).ToString
                    Else
                        DiagonalBraceRailLevels &= "," & (NumberOfRails - 1).ToString
                    End If
                End If
            End If
        End If

        ' Restores the total height saved before the level selection.
        dblDistToMpctr = dblOffsetY
        bAddJambPresent = False
        bAddJambPresentforEnert = True

        ' The jamb special case (three rows with alternating PCR members) is only allowed for
        ' wide-face vertical rails.
        If SideRailStrutType = "VerticalRail" Then
            If VerticalRailFixingFace = "Wide" Then bAddJambPresent = True
        End If

        'Created a array for the PRIRORA specific bay to load the setout value
        ReDim m_RowSetoutCount(NumberOfRails)
        ' Each rail gets its own copy of the setouts, so individual rails can be re-spaced later
        ' without touching the shared m_SettingOut. Up to 21 setouts per rail fit in the table.
        Dim arrClearSpanSpecificTypeSetoutDiff(NumberOfRails, 20) As Double
        ' Every rail starts with NumberOfRows struts. The inner loop copies NumberOfRows + 1
        ' setouts, including the final segment up to the far support.
        For m_RailCount = 0 To NumberOfRails - 1
            m_RowSetoutCount(m_RailCount) = NumberOfRows
            For m_RowCount = 0 To NumberOfRows
                arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount) = m_SettingOut(m_RowCount)
            Next
        Next
        ' Column NumberOfRows of each rail flags whether that rail gap is a brace level. Columns 0
        ' to NumberOfRows - 1 receive the result of each row's brace call.
        ReDim m_IsDiagonalBrace(NumberOfRails - 1, NumberOfRows + 1)

        strSplitString = Nothing

        sDiagBLevels = DiagonalBraceRailLevels
        ' Level k flags rail gap k - 1, counted from the bottom. Example: "1,5,9," flags gaps 0, 4
        ' and 8, and the empty last piece is ignored.
        strSplitString = sDiagBLevels.Split(CChar(","))

        ' Gaps are numbered 0 to NumberOfRails - 2, so a level above NumberOfRails - 1 matches no
        ' gap and is ignored.
        For m_RailCount = 0 To NumberOfRails - 2
            m_IsDiagonalBrace(m_RailCount, NumberOfRows) = False
            For Each sDBrace In strSplitString
                If IsNumeric(sDBrace) = True Then
                    If (CInt(sDBrace) = m_RailCount + 1) Then
                        m_IsDiagonalBrace(m_RailCount, NumberOfRows) = True
                        Exit For
                    End If
                End If
            Next
        Next
        dblDistFromFirstPt = 0
        bGuide = False
        ' First brace pass over the flagged gaps. Each row position is passed to
        ' CreatePRIRORASideDiagonalBrace with the main strut class. Any false result sets bGuide,
        ' which may trigger re-spacing.
        For m_RailCount = 0 To NumberOfRails - 2
            bGuide = False
            For m_RowCount = 0 To NumberOfRows - 1
                dblDistFromFirstPt += m_SettingOut(m_RowCount)
                If m_IsDiagonalBrace(m_RailCount, NumberOfRows) = True Then

                    m_IsDiagonalBrace(m_RailCount, m_RowCount) = False

                    ' In the three-row wide-face vertical rail case, the brace is placed using the
                    ' whole bay split at the row position. The jamb flag survives only if the
                    ' brace reports it cannot move up or down.
                    If NumberOfRows = 3 AndAlso bAddJambPresent = True Then
                        m_IsDiagonalBrace(m_RailCount, m_RowCount) =
                            CreatePRIRORASideDiagonalBrace(
                                m_DiagonalBrace, dblDistFromFirstPt, dblDistFromFirstPt,
                                BaySpan - dblDistFromFirstPt, strstring, False, True,
                                bDiagCanMoveDown, bDiagCanMoveUp, False)
                        If (bDiagCanMoveDown = True) OrElse (bDiagCanMoveUp = True) Then
                            bAddJambPresentforEnert = False
                        End If
                    Else

                        ' Otherwise the call gets the setouts on both sides of the row, and the
                        ' jamb layout is abandoned for this bay.
                        m_IsDiagonalBrace(m_RailCount, m_RowCount) =
                            CreatePRIRORASideDiagonalBrace(
                                m_DiagonalBrace, m_SettingOut(m_RowCount),
                                dblDistFromFirstPt, m_SettingOut(m_RowCount + 1), strstring, False,
                                True, bDiagCanMoveDown, bDiagCanMoveUp, False)
                        bAddJambPresentforEnert = False
                    End If

                    If m_IsDiagonalBrace(m_RailCount, m_RowCount) = False Then bGuide = True
                End If
            Next
            ' A gap that had a failed brace call and reported it can move down gets one extra row
            ' in Standard screw-fixed systems that are not vertical rails. The extra row re-spaces
            ' the whole gap evenly. Example: span 6000 with one row becomes two rows 2000 apart.
            If m_IsDiagonalBrace(m_RailCount, NumberOfRows) = True Then
                If bGuide = True Then
                    If bDiagCanMoveDown = True Then
                        If SideRailSystemType = "Standard" Then
                            If SideRailCladdingFixingType = "ScrewFix" Then
                                If SideRailStrutType <> "VerticalRail" Then
                                    m_RowSetoutCount(m_RailCount) += 1

                                    For m_RowCount = 0 To m_RowSetoutCount(m_RailCount)
                                        arrClearSpanSpecificTypeSetoutDiff(m_RailCount,
                                            m_RowCount) = (BaySpan /
                                                            (m_RowSetoutCount(m_RailCount) + 1))
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            dblDistFromFirstPt = 0
        Next

        ' Standard clip-fixed systems with an HDS strut or HDS cross member get ceil(span / 2500)
        ' - 1 evenly spaced rows. Example: span 7000 gives 3 - 1 = 2 rows at 2333.33.
        If (strstring = "Side_HDS") OrElse (strStrutCrossMem = "Side_HDS") Then
            If (SideRailSystemType = "Standard") AndAlso
                (SideRailCladdingFixingType = "ClipFix") Then
                ' When only the cross member is HDS, only braced gaps are re-spaced. When the main
                ' strut is HDS, every rail is re-spaced.
                If strstring <> "Side_HDS" Then
                    For m_RailCount = 0 To NumberOfRails - 1
                        If m_IsDiagonalBrace(m_RailCount, NumberOfRows) = True Then
                            m_RowSetoutCount(m_RailCount) =
                                CInt(Math.Ceiling(BaySpan / 2500) - 1)

                            For m_RowCount = 0 To m_RowSetoutCount(m_RailCount)
                                arrClearSpanSpecificTypeSetoutDiff(m_RailCount,
                                    m_RowCount) = (BaySpan /
                                                    (m_RowSetoutCount(m_RailCount) + 1))
                            Next
                        End If
                    Next
                Else
                    For m_RailCount = 0 To NumberOfRails - 1
                        m_RowSetoutCount(m_RailCount) =
                            CInt(Math.Ceiling(BaySpan / 2500) - 1)

                        For m_RowCount = 0 To m_RowSetoutCount(m_RailCount)
                            arrClearSpanSpecificTypeSetoutDiff(m_RailCount,
                                m_RowCount) = (BaySpan /
                                                (m_RowSetoutCount(m_RailCount) + 1))
                        Next
                    Next
                End If
            End If
        End If

        ' The flange checks decide whether struts may shift to the bottom or top rail
        ' (bCanMoveSRSDown / bCanMoveSRSUp), which controls the countersunk edge-rail flags below.
        bCanMoveSRSDown = False
        bCanMoveSRSUp = True
        Dim pLeftRailFlange As AstSTEELAUTOMATIONLib.StraightBeam
        Dim pRightRailFlange As AstSTEELAUTOMATIONLib.StraightBeam

        pLeftRailFlange = SideRails(0)
        pRightRailFlange = SideRails(NumberOfRails - 1)

        Dim pLeftRailFlangePt As New DSCGEOMCOMLib.Point3d
        Dim pRightRailFlangePt As New DSCGEOMCOMLib.Point3d
        Dim pRailFlangeCS As New DSCGEOMCOMLib.CS3d
        pRailFlangeCS.setFrom(SystemCS)
        Dim pOffsetVector As New DSCGEOMCOMLib.Vector3d
        ' The test point is 1000 along X and 1000 along Y from the system origin. It is then
        ' raised along Z by GaugeLine1 plus half of GaugeLine2, because only GaugeLine2 is halved.
        pLeftRailFlangePt.setFrom(SystemCS.Origin)
        pOffsetVector.setFrom(SystemCS.XAxis)
        pOffsetVector.Normalize()
        pOffsetVector.Multiply(1000)
        pLeftRailFlangePt.Add(pOffsetVector)

        pOffsetVector.setFrom(SystemCS.YAxis)
        pOffsetVector.Normalize()
        pOffsetVector.Multiply(1000)
        pLeftRailFlangePt.Add(pOffsetVector)

        pOffsetVector.setFrom(SystemCS.ZAxis)
        pOffsetVector.Normalize()
        pOffsetVector.Multiply(RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        pLeftRailFlangePt.Add(pOffsetVector)

        pRightRailFlangePt.setFrom(pLeftRailFlangePt)

        ' The first rail is checked with a depth of the rail height minus the same gauge offset
        ' minus 3; a False result allows moving down. Both test points hold the same position.
        If _
            CheckRailFlange(
                pRailFlangeCS, pLeftRailFlange, pRightRailFlangePt,
                RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2) -
                3, 3) = False Then
            bCanMoveSRSDown = True
        End If
        ' The last rail is checked the same way; a True result prevents moving up.
        If _
            CheckRailFlange(
                pRailFlangeCS, pRightRailFlange, pLeftRailFlangePt,
                RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2) -
                3, 3) = True Then
            bCanMoveSRSUp = False
        End If
        'Set the CSK rail flags off
        m_IsBottomCSK = False
        ' Each countersunk flag is set only when the move is allowed and the flush-web setting
        ' includes that edge. When the move is not allowed, the setting is reduced instead.
        ' Example: "Both" with neither move allowed becomes "Top", then "None".
        m_IsTopCSK = False
        If bCanMoveSRSDown = True Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                m_IsBottomCSK = True
            End If
        ElseIf SideRailFlushWeb = "Both" Then
            SideRailFlushWeb = "Top"
        ElseIf SideRailFlushWeb = "Bottom" Then
            SideRailFlushWeb = "None"
        End If

        ' The top edge is never countersunk when an eaves hanger carries it.
        If bCanMoveSRSUp = True AndAlso Not (IsEavesBeam = True AndAlso SideRailSupportHanger = True) Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                m_IsTopCSK = True
            End If
        ElseIf SideRailFlushWeb = "Both" Then
            SideRailFlushWeb = "Bottom"
        ElseIf SideRailFlushWeb = "Top" Then
            SideRailFlushWeb = "None"
        End If


        ' A countersunk edge rail needs SRS data even if the bay uses another strut class: the SRS
        ' strut section and the SRS diagonal brace are loaded here for the edge gaps.
        If m_IsBottomCSK = True OrElse m_IsTopCSK = True Then

            dataBase.SetCurrent("UK_SPT_CR_Accessories_Stds")
            dataBase.AddSearchCriteria(1, RailData.StandardKEY)

            dataBase.AddSearchCriteria(2, strStrutType)
            dataBase.AddSearchCriteria(3, "Side_SRS")


            objValue = dataBase.Search()

            If IsNumeric(objValue) AndAlso objValue.ToString() = "-1" Then
                Throw New ASBaseLibrary.CancelRuleException("Support database not found for the " &
                            "selected cold rolled members")
            End If

            Dim sSRSStrutTop As String
            sSRSStrutTop = dataBase.GetAt(5)

            colSRSStrutTop = New ColdRolledStrut
            RoofAntiSagBase1.GetStrutData(sSRSStrutTop, colSRSStrutTop)

            'Diagonal bracing for top and bottom side SRS
            m_dbForSRSTS = New DiagonalBrace
            ' Reads the SRS brace row by key with the fixed 38 cleat length, using the same column
            ' layout as the main brace.
            dataBase.SetCurrent("UK_SPT_CR_Accessories_DiagBrace")

            dataBase.SetCurrentKey("DB_Side_SRS_" & RailData.StandardKEY)
            m_dbForSRSTS.Cleat.Lenght = 38
            m_dbForSRSTS.SectionName = CStr(dataBase.GetAt(1))
            m_dbForSRSTS.Cleat.SectionName = CStr(dataBase.GetAt(2))
            m_dbForSRSTS.OffsetZ = CDbl(dataBase.GetAt(3))
            m_dbForSRSTS.ShortenAtStart = CDbl(dataBase.GetAt(4))
            m_dbForSRSTS.ShortenAtEnd = CDbl(dataBase.GetAt(5))
            m_dbForSRSTS.HolesPitchX = CDbl(dataBase.GetAt(6))
            m_dbForSRSTS.HolesPitchY = CDbl(dataBase.GetAt(7))
            m_dbForSRSTS.SupportOffsetX = CDbl(dataBase.GetAt(8))
            m_dbForSRSTS.SupportOffsetY = CDbl(dataBase.GetAt(9))
            m_dbForSRSTS.BoltsDiameter = CDbl(dataBase.GetAt(10))
            m_dbForSRSTS.DoubleSectionName = CStr(dataBase.GetAt(11))
            m_dbForSRSTS.Cleat.Offset = CDbl(dataBase.GetAt(12))

            'Get the proper Class Name
            dbSecTable.SetCurrent("UK_SPT_CR_Accessories_Sections")

            ' Resolves section and class names for the brace and cleat the same way as for the
            ' main brace; the double section below is always resolved here.
            dbSecTable.SetCurrentKey(m_dbForSRSTS.SectionName)
            m_dbForSRSTS.SectionName = CStr(dbSecTable.GetAt(1))
            m_dbForSRSTS.ClassName = CStr(dbSecTable.GetAt(2))
            dbSecTable.SetCurrentKey(m_dbForSRSTS.Cleat.SectionName)
            m_dbForSRSTS.Cleat.SectionName = CStr(dbSecTable.GetAt(1))
            m_dbForSRSTS.Cleat.ClassName = CStr(dbSecTable.GetAt(2))

            dbSecTable.SetCurrent("UK_SPT_CR_Accessories_Sections")
            dbSecTable.SetCurrentKey(m_dbForSRSTS.DoubleSectionName)
            m_dbForSRSTS.DoubleSectionName = CStr(dbSecTable.GetAt(1))
            m_dbForSRSTS.DoubleClassName = CStr(dbSecTable.GetAt(2))
        End If

        Dim strRowApplyDiagBrace As String
        Dim iHoles As Integer
        ' Creation pass over each rail gap. The distance from the first support is the running sum
        ' of that gap's setouts, and the strut kind follows strstring.
        bIsMaxRowPerMemberWarning = False
        strRowApplyDiagBrace = strstring

        ' oldVrailStrut ends up as a reference to m_StrutData for every rail.
        Dim oldVrailStrut As New ColdRolledStrut
        oldVrailStrut = m_StrutData
        iHoles = 1

        For m_RailCount = 0 To NumberOfRails - 2
            dblDistFromFirstPt = 0

            oldVrailStrut = m_StrutData
            strRowApplyDiagBrace = strstring
            ' iHoles is 1 for the first row of each gap and -1 for the rest; only the SRS strut
            ' calls receive it.
            iHoles = 1
            For m_RowCount = 0 To m_RowSetoutCount(m_RailCount) - 1
                dblDistFromFirstPt += arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount)
                ' The running distance is already summed, so each strut is placed at its absolute
                ' position from the first support.
                Select Case strRowApplyDiagBrace
                    Case "Side_Tubular"
                        ' The bottom gap with a countersunk bottom rail, or the top gap with a
                        ' countersunk top rail, gets an SRS strut from colSRSStrutTop instead of a
                        ' tubular one.
                        If m_RailCount = 0 AndAlso m_IsBottomCSK = True Then
                            CreateUltraSideSRSStrut(dblDistFromFirstPt, colSRSStrutTop, iHoles, False)
                        ElseIf m_RailCount = NumberOfRails - 2 AndAlso m_IsTopCSK = True Then
                            CreateUltraSideSRSStrut(dblDistFromFirstPt, colSRSStrutTop, iHoles, False)
                        Else
                            CreateUltraSideTubularStrut(dblDistFromFirstPt, oldVrailStrut, False, True)
                        End If
                    Case "Side_SRS"
                        ' Braced SRS gaps use an SRS strut only when the cross member is also SRS;
                        ' otherwise they get an HDS strut built from the cross-member data.
                        If m_IsDiagonalBrace(m_RailCount, m_NumberOfRows) = True Then
                            If strStrutCrossMem = "Side_SRS" Then

                                CreateUltraSideSRSStrut(dblDistFromFirstPt, oldVrailStrut, iHoles, False)
                            Else
                                CreateUltraSideHDSStrut(dblDistFromFirstPt, m_DBStrutData)
                            End If


                        Else
                            CreateUltraSideSRSStrut(dblDistFromFirstPt, oldVrailStrut, iHoles, False)
                        End If
                    Case "Side_HDS"
                        CreateUltraSideHDSStrut(dblDistFromFirstPt, oldVrailStrut)
                    Case "Side_VR"
                        ' Any vertical rail segment longer than 3050 leads to one warning after
                        ' all rails are built.
                        If ((arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount) > 3050)) Then
                            bIsMaxRowPerMemberWarning = True
                        End If
                        ' The third argument is True for the wide face and False for the narrow
                        ' face. In the three-row jamb layout, rows 0 and 2 use the PCR member and
                        ' row 1 the normal vertical rail.
                        If VerticalRailFixingFace = "Wide" Then
                            If m_RowSetoutCount(m_RailCount) = 3 AndAlso bAddJambPresentforEnert =
                                True Then
                                If (m_RowCount + 1) Mod 2 = 0 Then
                                    CreateUltraSideVerticalRail(
                                        dblDistFromFirstPt, oldVrailStrut, True, False)
                                Else
                                    CreateUltraSideVerticalRailPCR(
                                        dblDistFromFirstPt, m_PCRStrutData, False)
                                End If
                            Else
                                CreateUltraSideVerticalRail(
                                    dblDistFromFirstPt, oldVrailStrut, True, False)
                            End If
                        ElseIf VerticalRailFixingFace = "Narrow" Then
                            If m_RowSetoutCount(m_RailCount) = 3 AndAlso bAddJambPresentforEnert =
                                True Then
                                If (m_RowCount + 1) Mod 2 = 0 Then
                                    CreateUltraSideVerticalRail(
                                        dblDistFromFirstPt, oldVrailStrut, False, False)
                                Else
                                    CreateUltraSideVerticalRailPCR(
                                        dblDistFromFirstPt, m_PCRStrutData, False)
                                End If
                            Else
                                CreateUltraSideVerticalRail(
                                    dblDistFromFirstPt, oldVrailStrut, False, False)
                            End If
                        Else
                            ' With any other fixing face, rows alternate between the alternate
                            ' strut (wide orientation) and the main strut (narrow orientation).
                            ' SwapFirstType decides which one row 0 gets; the jamb layout still
                            ' puts PCR members on rows 0 and 2.
                            If SwapFirstType = True Then
                                If m_RowCount Mod 2 = 0 Then
                                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso
                                        bAddJambPresentforEnert = True Then
                                        If (m_RowCount + 1) Mod 2 = 0 Then
                                            CreateUltraSideVerticalRail(
                                                dblDistFromFirstPt, m_AltStrutData, True, False)
                                        Else
                                            CreateUltraSideVerticalRailPCR(
                                                dblDistFromFirstPt, m_PCRStrutData, False)
                                        End If
                                    Else
                                        CreateUltraSideVerticalRail(
                                            dblDistFromFirstPt, m_AltStrutData, True, False)
                                    End If
                                Else
                                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso
                                        bAddJambPresentforEnert = True Then
                                        If (m_RowCount + 1) Mod 2 = 0 Then
                                            CreateUltraSideVerticalRail(
                                                dblDistFromFirstPt, oldVrailStrut, False, False)
                                        Else
                                            CreateUltraSideVerticalRailPCR(
                                                dblDistFromFirstPt, m_PCRStrutData, False)
                                        End If
                                    Else
                                        CreateUltraSideVerticalRail(
                                            dblDistFromFirstPt, oldVrailStrut, False, False)
                                    End If
                                End If
                            Else
                                If m_RowCount Mod 2 = 0 Then
                                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso
                                        bAddJambPresentforEnert = True Then
                                        If (m_RowCount + 1) Mod 2 = 0 Then
                                            CreateUltraSideVerticalRail(
                                                dblDistFromFirstPt, oldVrailStrut, False, False)
                                        Else
                                            CreateUltraSideVerticalRailPCR(
                                                dblDistFromFirstPt, m_PCRStrutData, False)
                                        End If
                                    Else
                                        CreateUltraSideVerticalRail(
                                            dblDistFromFirstPt, oldVrailStrut, False, False)
                                    End If
                                Else
                                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso
                                        bAddJambPresentforEnert = True Then
                                        If (m_RowCount + 1) Mod 2 = 0 Then
                                            CreateUltraSideVerticalRail(
                                                dblDistFromFirstPt, m_AltStrutData, True, False)
                                        Else
                                            CreateUltraSideVerticalRailPCR(
                                                dblDistFromFirstPt, m_PCRStrutData, False)
                                        End If
                                    Else
                                        CreateUltraSideVerticalRail(
                                            dblDistFromFirstPt, m_AltStrutData, True, False)
                                    End If
                                End If
                            End If
                        End If
                End Select
                ' After the first row of each gap, later SRS struts get -1 for iHoles.
                iHoles = -1
            Next
        Next
        ' Shown once, however many segments went over the limit.
        If bIsMaxRowPerMemberWarning = True Then
            MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83605), MsgBoxStyle.OkOnly Or _
                         MsgBoxStyle.Exclamation, Me.ApplicationTitle)
        End If

        ' Index of the top rail gap, or 0 when there is only one rail.
        Dim iTempEaves As Integer = 0
        If NumberOfRails > 1 Then
            iTempEaves = NumberOfRails - 2
        End If

        ' Eaves hanger struts are built along the top using "Standard_1" eaves brace data. Each
        ' hanger strut is followed by eaves stiffeners at the same distance.
        If IsEavesBeam = True AndAlso SideRailSupportHanger = True Then
            'Creating the inter frame braces on the Eaves Beam layout
            RoofAntiSagBase1.GetEavesBraceData(EavesBraceData, "Standard_1")
            ' Row count comes from the top gap. The setouts are read from row m_RailCount, which
            ' the preceding For loop leaves at NumberOfRails - 1.
            dblDistFromFirstPt = 0
            ' strRowApplyDiagBrace still holds strstring here, so the hanger strut kind follows
            ' the bay's strut class.
            For m_RowCount = 0 To m_RowSetoutCount(iTempEaves) - 1
                dblDistFromFirstPt +=
                    arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount)
                ' A tubular hanger strut gets True as the last argument; SRS and HDS bays get
                ' False. All three use the eaves hanger strut data.
                Select Case strRowApplyDiagBrace
                    Case "Side_Tubular"
                        CreateUltraSideTubularStrut(
                            dblDistFromFirstPt, m_EavesHangerStrut, True, True)
                        CreateEavesStifferners(dblDistFromFirstPt)
                    Case "Side_SRS"
                        CreateUltraSideTubularStrut(
                            dblDistFromFirstPt, m_EavesHangerStrut, True, False)
                        CreateEavesStifferners(dblDistFromFirstPt)
                    Case "Side_HDS"
                        CreateUltraSideTubularStrut(
                            dblDistFromFirstPt, m_EavesHangerStrut, True, False)
                        CreateEavesStifferners(dblDistFromFirstPt)
                    Case "Side_VR"
                        ' Same vertical rail pattern as the rail pass, but with the last argument
                        ' True, which marks these members for the eaves layout.
                        If VerticalRailFixingFace = "Wide" Then
                            If m_RowSetoutCount(m_RailCount) = 3 AndAlso bAddJambPresentforEnert =
                                True Then
                                If (m_RowCount + 1) Mod 2 = 0 Then
                                    CreateUltraSideVerticalRail(
                                        dblDistFromFirstPt, oldVrailStrut, True, True)
                                Else
                                    CreateUltraSideVerticalRailPCR(
                                        dblDistFromFirstPt, m_PCRStrutData, True)
                                End If
                            Else
                                CreateUltraSideVerticalRail(
                                    dblDistFromFirstPt, oldVrailStrut, True, True)
                            End If
                        ElseIf VerticalRailFixingFace = "Narrow" Then
                            If m_RowSetoutCount(m_RailCount) = 3 AndAlso bAddJambPresentforEnert =
                                True Then
                                If (m_RowCount + 1) Mod 2 = 0 Then
                                    CreateUltraSideVerticalRail(
                                        dblDistFromFirstPt, oldVrailStrut, False, True)
                                Else
                                    CreateUltraSideVerticalRailPCR(
                                        dblDistFromFirstPt, m_PCRStrutData, True)
                                End If
                            Else
                                CreateUltraSideVerticalRail(
                                    dblDistFromFirstPt, oldVrailStrut, False, True)
                            End If
                        Else
                            If SwapFirstType = True Then
                                If m_RowCount Mod 2 = 0 Then
                                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso
                                        bAddJambPresentforEnert = True Then
                                        If (m_RowCount + 1) Mod 2 = 0 Then
                                            CreateUltraSideVerticalRail(
                                                dblDistFromFirstPt, m_AltStrutData, True, True)
                                        Else
                                            CreateUltraSideVerticalRailPCR(
                                                dblDistFromFirstPt, m_PCRStrutData, True)
                                        End If
                                    Else
                                        CreateUltraSideVerticalRail(
                                            dblDistFromFirstPt, m_AltStrutData, True, True)
                                    End If
                                Else
                                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso
                                        bAddJambPresentforEnert = True Then
                                        If (m_RowCount + 1) Mod 2 = 0 Then
                                            CreateUltraSideVerticalRail(
                                                dblDistFromFirstPt, oldVrailStrut, False, True)
                                        Else
                                            CreateUltraSideVerticalRailPCR(
                                                dblDistFromFirstPt, m_PCRStrutData, True)
                                        End If
                                    Else
                                        CreateUltraSideVerticalRail(
                                            dblDistFromFirstPt, oldVrailStrut, False, True)
                                    End If
                                End If
                            Else
                                If m_RowCount Mod 2 = 0 Then
                                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso
                                        bAddJambPresentforEnert = True Then
                                        If (m_RowCount + 1) Mod 2 = 0 Then
                                            CreateUltraSideVerticalRail(
                                                dblDistFromFirstPt, oldVrailStrut, False, True)
                                        Else
                                            CreateUltraSideVerticalRailPCR(
                                                dblDistFromFirstPt, m_PCRStrutData, True)
                                        End If
                                    Else
                                        CreateUltraSideVerticalRail(
                                            dblDistFromFirstPt, oldVrailStrut, False, True)
                                    End If
                                Else
                                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso
                                        bAddJambPresentforEnert = True Then
                                        If (m_RowCount + 1) Mod 2 = 0 Then
                                            CreateUltraSideVerticalRail(
                                                dblDistFromFirstPt, m_AltStrutData, True, True)
                                        Else
                                            CreateUltraSideVerticalRailPCR(
                                                dblDistFromFirstPt, m_PCRStrutData, True)
                                        End If
                                    Else
                                        CreateUltraSideVerticalRail(
                                            dblDistFromFirstPt, m_AltStrutData, True, True)
                                    End If
                                End If
                            End If
                        End If
                End Select
            Next
        End If

        ' Final brace pass, kept separate so it runs on the re-spaced setouts. Braced gaps call
        ' CreatePRIRORASideDiagonalBrace with the cross-member class, and any false result is
        ' reported per rail.
        dblDistFromFirstPt = 0
        'Created a new loop purposefully as it requires to check the rule of creating a new Braces
        For m_RailCount = 0 To NumberOfRails - 2
            ' bGuide is reset per rail, so each warning covers only that gap's rows.
            bGuide = False
            For m_RowCount = 0 To m_RowSetoutCount(m_RailCount) - 1
                dblDistFromFirstPt +=
                    arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount)
                If m_IsDiagonalBrace(m_RailCount, NumberOfRows) = True Then
                    m_IsDiagonalBrace(m_RailCount, m_RowCount) = False
                    ' In the three-row jamb layout only the middle row (index 1) gets a brace,
                    ' placed using the whole bay split at that position.
                    If m_RowSetoutCount(m_RailCount) = 3 AndAlso bAddJambPresentforEnert = True Then
                        If (m_RowCount = 1) Then
                            m_IsDiagonalBrace(m_RailCount, m_RowCount) =
                                CreatePRIRORASideDiagonalBrace(
                                    m_DiagonalBrace, dblDistFromFirstPt, dblDistFromFirstPt,
                                    BaySpan - dblDistFromFirstPt, strStrutCrossMem, False,
                                    False, bInterMedFrameSRSBot, bInterMedFrameSRSTop, True)
                            If (m_IsDiagonalBrace(m_RailCount, m_RowCount) = False) Then
                                bGuide = True
                            End If
                        End If
                    Else
                        ' Countersunk edge gaps use the SRS brace data and the "Side_SRS" class.
                        ' Other gaps use the main brace and the cross-member class.
                        If m_RailCount = 0 AndAlso m_IsBottomCSK = True Then
                            m_IsDiagonalBrace(m_RailCount, m_RowCount) =
                                CreatePRIRORASideDiagonalBrace(
                                    m_dbForSRSTS, arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount), dblDistFromFirstPt,
                                    arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount + 1), "Side_SRS", False, False,
                                    bInterMedFrameSRSBot, bInterMedFrameSRSTop, False)
                        ElseIf m_RailCount = NumberOfRails - 2 AndAlso m_IsTopCSK = True Then
                            m_IsDiagonalBrace(m_RailCount, m_RowCount) =
                                CreatePRIRORASideDiagonalBrace(
                                    m_dbForSRSTS, arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount), dblDistFromFirstPt,
                                    arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount + 1), "Side_SRS", False, False,
                                    bInterMedFrameSRSBot, bInterMedFrameSRSTop, False)
                        Else
                            m_IsDiagonalBrace(m_RailCount, m_RowCount) =
                                CreatePRIRORASideDiagonalBrace(
                                    m_DiagonalBrace, arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount), dblDistFromFirstPt,
                                    arrClearSpanSpecificTypeSetoutDiff(m_RailCount, m_RowCount + 1), strStrutCrossMem,
                                    False, False, bInterMedFrameSRSBot, bInterMedFrameSRSTop, False)
                        End If
                        If (m_IsDiagonalBrace(m_RailCount, m_RowCount) = False) Then
                            bGuide = True
                        End If
                    End If
                End If
            Next
            ' A warning is shown only for braced gaps where at least one row's brace call returned
            ' False.
            If m_IsDiagonalBrace(m_RailCount, NumberOfRows) = True Then
                If bGuide = True Then
                    ' Three GUI strings are joined and formatted with the 1-based rail number and
                    ' the minimum and maximum brace angles.
                    MsgBox(String.Format(GeneralHelpers.DatabaseUtilities.GetGUIString(83593) & " " & GeneralHelpers.DatabaseUtilities.GetGUIString(83599) & " " & GeneralHelpers.DatabaseUtilities.GetGUIString(83596), m_RailCount + 1, MinAngleOfDiagonalBrace, MaxAngleOfDiagonalBrace), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Me.ApplicationTitle)
                End If
            End If
            dblDistFromFirstPt = 0

        Next


    End Sub


End Class
