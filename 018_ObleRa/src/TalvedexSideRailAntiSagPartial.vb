' Generates side-rail anti-sag members for one bay. It creates diagonal braces between chosen
' pairs of adjacent rails, struts at rows spaced along the bay, and hanger struts up to the eaves
' beam when there is one. TalvedexCreateObjects picks the rail levels to brace, either from a
' design rule based on the height of the rail stack or from DiagonalBraceRailLevels. It then sets
' the row positions from BaySpan, reads strut and brace data from the accessory tables, creates
' the members, and writes the braced levels back to DiagonalBraceRailLevels.
' CreateTalvedexSideDiagonalBrace builds each brace from the fields m_RailCount, m_RowCount and
' m_NumberOfRows, so the caller must set these before each call. Heights are measured along the Y
' axis of SystemCS, and positions along the bay along its X axis.
Partial Public Class TalvedexSideRailAntiSag
	Inherits ASBaseLibrary.SideAntiSagBase2


#Region " Main Function that creates the struts"
    Private Sub TalvedexCreateObjects()
        TalvedexCreateAllRoles

        Dim LLocalNumberOfRows As Integer

        Dim AltRestraintTypeRight As String

        Dim LstrUserDefinedSubBraceLevels As System.String = ""
        Dim SubBraceLevels() As String
        Dim StrLevel As String
        Dim UsableRailsToBrace As Integer

        Dim TotalClsTable As DSCODBCCOMLib.OdbcTable
        Dim ClsSearchResult As Object
        Dim TotalFloorToRoof As Double

        ''if user input crosssection depth is Zero don't bother
        Dim LstrDiagonalBraceSectionName As String
        Dim LstrDiagonalBraceType As String

        Dim LeftIsDiagonalBrace As Boolean
        Dim RightIsDiagonalBrace As Boolean
        Dim TotalLengthOfDiagonalBrace As Double


        Dim LDiagonalBraceCreated As Boolean

        Dim ptEavesRailPosition As New DSCGEOMCOMLib.Point3d
        Dim eavesBracePoint As New DSCGEOMCOMLib.Point3d

        Dim dblRailHeight As Double = 0
        Dim dblEavesRailHeight As Double = 0

        Dim railNum As Integer
        railNum = 0
        Dim RailSpaceOnBuilding As Double
        RailSpaceOnBuilding = 0

        'the bracing starts at the level of the intermediate rails and finishes at the level of top of top rail for single rail system , i.e from EG to T1HT , so first, check if we have any eaves rail
        Dim LeavesLevelFromBottom As Double = 0

        ' The lowest rail's cross-section centre at its start is the bottom reference, and its
        ' profile depth is added back as a half-depth below.
        ptEavesRailPosition = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SideRails.Item(0), AstSTEELAUTOMATIONLib.eBeamEnd.beamStart)
        dblRailHeight = SideRails.Item(0).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfDepth)

        ' With an eaves beam carrying hanger struts, the top reference is the eaves beam and its
        ' eProfWidth value; otherwise it is the topmost side rail and its depth.
        If IsEavesBeam AndAlso EavesHangerStrut Then
            eavesBracePoint = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(EavesBeam, AstSTEELAUTOMATIONLib.eBeamEnd.beamStart)

            '' Get eaves beam profile data.
            dblEavesRailHeight = EavesBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfWidth)
        Else
            eavesBracePoint = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SideRails.Item(NumberOfRails - 1), AstSTEELAUTOMATIONLib.eBeamEnd.beamStart)
            dblEavesRailHeight = SideRails.Item(NumberOfRails - 1).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eProfDepth)
        End If

        ''Calculate the total height of the Rails
        ptEavesRailPosition.TransformBy(SystemCS.Matrix3d.Inverse)
        ' Both points are brought into SystemCS local coordinates so their y difference is the
        ' vertical distance between the two members.
        eavesBracePoint.TransformBy(SystemCS.Matrix3d.Inverse)

        ' Centre-to-centre distance plus half of each member's size gives the full height, e.g. y
        ' 0 and 9000 with sizes 200 and 200 give 9200.
        TotalFloorToRoof = eavesBracePoint.y - ptEavesRailPosition.y + dblRailHeight / 2.0# + dblEavesRailHeight / 2.0#

        ' Check to see if we are using the diagonal brace roof AntiSag rule
        If DiagonalBraceUseDesingRule Then
            ' Height of one bracing section for the design rule; stacks no taller than this get no
            ' computed levels.
            LeavesLevelFromBottom = 10000.0#

            Dim SkipEavesDiagonalBraceStart As Boolean
            Dim SkipEavesDiagonalBraceEnd As Boolean
            SkipEavesDiagonalBraceStart = False
            SkipEavesDiagonalBraceEnd = False
            'In the case when the script here is executed for a diagonal brace ignore the eaves rail
            'if there is any
            If Not IsEavesBeam OrElse Not EavesHangerStrut Then
                LstrUserDefinedSubBraceLevels = "1,"
                SkipEavesDiagonalBraceStart = True
            End If

            Dim RailPerSection As Integer
            Dim RailSection As Integer
            RailPerSection = 0
            RailSection = 0

            ''ExBilge build have both the rail i.e. full eaves and exbilge rail location and hence EG is mentioned and the eaves beam levels are different
            If (TotalFloorToRoof > LeavesLevelFromBottom) Then

                RailSpaceOnBuilding = TotalFloorToRoof / LeavesLevelFromBottom
                ' Assigning a Double to an Integer rounds to the nearest whole number, with .5
                ' going to the even value, so 2.5 sections become 2.
                RailSection = TotalFloorToRoof / LeavesLevelFromBottom

                If RailSpaceOnBuilding + 0.5 < RailSection Then
                    'this case will arive when rail section is below the half man height
                    RailSection = RailSection - 1
                End If


                If RailSection > 0 Then
                    ' Rails are shared evenly between sections with the same rounding, e.g. 10
                    ' rails and 2 sections give 9/2 = 4.5, which rounds to 4.
                    RailPerSection = ((NumberOfRails - 1) / RailSection)
                End If
                Dim SubRails As String
                SubRails = ""

                ' Candidate levels are multiples of RailPerSection, e.g. "4,8" for 4 rails per
                ' section over 2 sections.
                For railNum = 1 To RailSection

                    SubRails = SubRails + (RailPerSection * railNum).ToString() + ","

                Next

                If SubRails.EndsWith(",") Then
                    SubRails = SubRails.Substring(0, SubRails.Length - 1)
                End If

                If (Not SubRails Is Nothing) AndAlso (SubRails <> "") Then
                    SubBraceLevels = SubRails.Split(","c)
                End If

                ' The first and last candidate levels bound the braced band; the defaults apply
                ' only if no candidate was produced.
                Dim FirstUsableRailToBrace As Integer = 0
                Dim LastUsableRailToBrace As Integer = NumberOfRails - 1

                If Not SubBraceLevels Is Nothing AndAlso SubBraceLevels.Length > 0 Then
                    FirstUsableRailToBrace = CInt(SubBraceLevels(0))
                    LastUsableRailToBrace = CInt(SubBraceLevels(SubBraceLevels.GetUpperBound(0)))
                End If

                ' Rails left above the last candidate level; SkipEavesDiagonalBraceEnd is set
                ' False above, so only the second branch runs.
                Dim FreeSpaceUpper As Integer
                If SkipEavesDiagonalBraceEnd Then
                    FreeSpaceUpper = NumberOfRails - 2 - LastUsableRailToBrace
                Else
                    FreeSpaceUpper = NumberOfRails - 1 - LastUsableRailToBrace
                End If


                ' Rails available below the first candidate level, clamped at zero.
                If SkipEavesDiagonalBraceStart Then
                    UsableRailsToBrace = FirstUsableRailToBrace - 2
                Else
                    UsableRailsToBrace = FirstUsableRailToBrace - 1
                End If

                If UsableRailsToBrace < 0 Then
                    UsableRailsToBrace = 0
                End If

                ' Half the difference between space below and above moves every level down to
                ' centre the band. With 10 rails and levels 4,8, FreeSpaceUpper is 1. With an
                ' eaves hanger, (3 - 1) / 2 = 1 gives "3,7,"; without one, (2 - 1) / 2 = 0.5
                ' rounds to 0 and the result is "1,4,8,".
                Dim LowerFreeSpace As Integer = (UsableRailsToBrace - FreeSpaceUpper) / 2

                SubRails = ""
                If Not SubBraceLevels Is Nothing Then
                    For railNum = SubBraceLevels.GetLowerBound(0) To SubBraceLevels.GetUpperBound(0)
                        Dim LevelOfBrace As Integer = CDbl(SubBraceLevels(railNum)) - LowerFreeSpace
                        SubRails = SubRails + LevelOfBrace.ToString() + ","
                    Next
                End If
                LstrUserDefinedSubBraceLevels = LstrUserDefinedSubBraceLevels + SubRails
            End If
            ' Written back even when the stack is short, so the value is then "1," or empty; the
            ' loops below read it again.
            DiagonalBraceRailLevels = LstrUserDefinedSubBraceLevels
        End If

        'Diagonal brace roof anti-sag changes starts here
        'to read setting out from diagonal brace table
        If SideRailSystemType = "Standard" Then
            ' Standard systems split the bay into equal rows by span: halves up to 6100, thirds up
            ' to 11000, quarters up to 15000. Longer spans fall back to halves and show an
            ' information message.
            If BaySpan <= 6100.0# Then
                SettingOut1 = BaySpan / 2
                SettingOut2 = BaySpan / 2
                SettingOut3 = 0
                SettingOut4 = 0
            ElseIf BaySpan <= 11000.0# Then
                SettingOut1 = BaySpan / 3
                SettingOut2 = BaySpan / 3
                SettingOut3 = BaySpan / 3
                SettingOut4 = 0
            ElseIf BaySpan <= 15000.0# Then
                SettingOut1 = BaySpan / 4
                SettingOut2 = BaySpan / 4
                SettingOut3 = BaySpan / 4
                SettingOut4 = BaySpan / 4
            Else
                SettingOut1 = BaySpan / 2
                SettingOut2 = BaySpan / 2
                SettingOut3 = 0
                SettingOut4 = 0
                MsgBox(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83569), MsgBoxStyle.Information, ApplicationTitle)
            End If
        End If

        Dim SetOut(3) As Double
        SetOut(0) = SettingOut1
        SetOut(1) = SettingOut2
        SetOut(2) = SettingOut3
        SetOut(3) = SettingOut4
        ' Starts at -1 so that after counting the positive setting-outs it holds the count minus
        ' one, which is the number of interior row positions. Thirds give 2, and halves give 1.
        LLocalNumberOfRows = -1
        'making copy of out rows having value
        Dim SetOutIndex As Integer = 0
        Dim SetOutCount As Integer = 0
        For SetOutCount = 0 To 3
            If SetOut(SetOutCount) > 0 Then
                ' Positive values are packed to the front of m_SettingOut in order, so zero
                ' entries leave no gaps.
                m_SettingOut(SetOutIndex) = SetOut(SetOutCount)
                SetOutIndex = SetOutIndex + 1
                LLocalNumberOfRows = LLocalNumberOfRows + 1
            End If
        Next
        m_NumberOfRows = LLocalNumberOfRows
        'end of code of reading and assign to settingout array

        If Left(RailData.StandardKEY, 10) = "Talvedex_C" Then
            IsCSection = True
        Else
            IsCSection = False
        End If

        TotalClsTable = New DSCODBCCOMLib.OdbcTable
        Dim LstrRestraintType As String
        ''get the Restraint Type
        TotalClsTable.SetCurrent("UK_SPT_CR_Accessories_Stds")

        'Add the possibility to define the rule side fixing for vertical Clip
        If SideRailRestraintType = "Verticalrail" Then
            ' Vertical-rail restraints take their type from the fixing face. Alternate uses both
            ' types, and SwapFirstType decides which one goes to the primary and which to the
            ' alternate lookup.
            If VerticalRailFixingFace = "Narrow" Then
                AltRestraintTypeRight = "side_HCS"
                LstrRestraintType = "side_HCS"
            ElseIf VerticalRailFixingFace = "Wide" Then
                AltRestraintTypeRight = "side_PJR"
                LstrRestraintType = "side_PJR"
            ElseIf VerticalRailFixingFace = "Alternate" Then
                If SwapFirstType Then
                    AltRestraintTypeRight = "side_HCS"
                    LstrRestraintType = "side_PJR"
                Else
                    AltRestraintTypeRight = "side_PJR"
                    LstrRestraintType = "side_HCS"
                End If
            End If
        Else
            ' Other restraint types use the same "Side_" prefixed value for both lookups.
            AltRestraintTypeRight = "Side_" + SideRailRestraintType
            LstrRestraintType = AltRestraintTypeRight
        End If

        TotalClsTable.AddSearchCriteria(1, RailData.StandardKEY)

        TotalClsTable.AddSearchCriteria(2, AltRestraintTypeRight)
        ' A numeric result of -1 means no support row matched the standard and restraint type, and
        ' the rule is cancelled.
        ClsSearchResult = TotalClsTable.Search()
        If IsNumeric(ClsSearchResult) Then
            If ClsSearchResult.ToString() = "-1" Then
                Throw New ASBaseLibrary.CancelRuleException("Support database not found for the selected cold rolled members")
            End If
        End If

        'also add the first RestraintType
        LstrDiagonalBraceSectionName = New String("")
        ' Column 5 holds the strut section name and column 9 the strut type code that drives the
        ' Select Case dispatch below.
        LstrDiagonalBraceSectionName = TotalClsTable.GetAt(5)
        LstrDiagonalBraceType = TotalClsTable.GetAt(9) 'return the strut type whether SRS/PJR/HCS

        m_StrutData = New ASBaseLibrary.ColdRolledStrut
        ASBaseLibrary.RoofAntiSagBase1.GetStrutData(LstrDiagonalBraceSectionName, m_StrutData)

        ' Second lookup with the alternate restraint type; its strut data and type are used only
        ' for the row at index 1.
        TotalClsTable.AddSearchCriteria(1, RailData.StandardKEY)

        TotalClsTable.AddSearchCriteria(2, LstrRestraintType)
        ClsSearchResult = TotalClsTable.Search()


        If IsNumeric(ClsSearchResult) Then
            If ClsSearchResult.ToString() = "-1" Then
                Throw New ASBaseLibrary.CancelRuleException("Support database not found for the selected cold rolled members")
            End If
        End If

        Dim LstrBilgeSectionName As String = TotalClsTable.GetAt(5)
        Dim LstrBilgeStrutType As String = TotalClsTable.GetAt(9) 'return the strut type whether SRS/PJR/HCS

        m_AltStrutData = New ASBaseLibrary.ColdRolledStrut
        ASBaseLibrary.RoofAntiSagBase1.GetStrutData(LstrBilgeSectionName, m_AltStrutData)

        If IsEavesBeam Then
            ' SRS and RCR primary struts take the "Standard" eaves brace data; every other type
            ' takes "Standard_1".
            If LstrDiagonalBraceType = "SRS" OrElse LstrDiagonalBraceType = "RCR" Then
                'It supposed to return only the strut details for the standard type
                ASBaseLibrary.RoofAntiSagBase1.GetEavesBraceData(EavesBraceData, "Standard")
            Else
                'It supposed to return only the strut details for the standard_1 type
                ASBaseLibrary.RoofAntiSagBase1.GetEavesBraceData(EavesBraceData, "Standard_1")
            End If
        End If

        TotalClsTable.SetCurrent("UK_SPT_CR_Accessories_DiagBrace")
        ' Brace parameters come from the row keyed by the rail standard, read by column number.
        TotalClsTable.SetCurrentKey("DB_Side_Std_" & RailData.StandardKEY)
        'now get the diagonal brace data
        m_DiagonalBrace = New ASBaseLibrary.DiagonalBrace
        m_DiagonalBrace.SectionName = TotalClsTable.GetAt(1) 'offset of the section name
        m_DiagonalBrace.OffsetZ = CDbl(TotalClsTable.GetAt(3)) 'offset of the OffsetZ

        m_DiagonalBrace.ShortenAtStart = CDbl(TotalClsTable.GetAt(4)) 'offset of the Shorten at start

        m_DiagonalBrace.ShortenAtEnd = CDbl(TotalClsTable.GetAt(5)) 'offset of the Shorten at end
        m_DiagonalBrace.HolesPitchX = CDbl(TotalClsTable.GetAt(6)) 'offset of the HolesPitchX

        m_DiagonalBrace.BoltsDiameter = CDbl(TotalClsTable.GetAt(10)) 'offset of the BoltsDiameter

        ''Also search for the section name for the accessories
        'necessary in USA for angle section name
        Dim table As New DSCODBCCOMLib.OdbcTable
        ' The brace section name from the previous table is mapped to its final section name and
        ' class through the sections table.
        table.SetCurrent("UK_SPT_CR_Accessories_Sections")
        table.SetCurrentKey(m_DiagonalBrace.SectionName)
        m_DiagonalBrace.SectionName = table.GetAt(1)
        m_DiagonalBrace.ClassName = table.GetAt(2) 'C Sections, Double angles, angles


        ' When both sides are set equal, the left-hand top fixing and bolt position overwrite the
        ' right-hand values.
        If SideDiagonalBraceTopFixingEqualBothSides Then
            SideDiagonalBraceTopFixingRight = SideDiagonalBraceTopFixingLeft
            SideDiagonalBraceBoltPositionXRight = SideDiagonalBraceBoltPositionXLeft
        End If

        TotalLengthOfDiagonalBrace = 0
        m_RailCount = 0
        m_RowCount = 0

        ' Columns 0 to LLocalNumberOfRows - 1 hold per-row creation results. Column
        ' LLocalNumberOfRows is the per-rail flag showing that the rail pair is requested for
        ' bracing.
        ReDim m_IsDiagonalBrace(NumberOfRails - 1, LLocalNumberOfRows + 1)

        Dim vArr() As String = Nothing
        ' comma separated list of rails to brace
        LstrUserDefinedSubBraceLevels = DiagonalBraceRailLevels


        ' The list keeps its trailing comma, so the last element is empty; the IsNumeric check
        ' below skips it and any other non-numeric entry.
        vArr = LstrUserDefinedSubBraceLevels.Split(","c)


        'Set this variable to false when we have a diagonal brace at the corresponding level and rows
        For m_RailCount = 0 To NumberOfRails - 2
            ' Level values are 1-based, so level k flags rail index k - 1, meaning the pair of
            ' rail k - 1 and rail k. Levels outside 1 to NumberOfRails - 1 match nothing.
            m_IsDiagonalBrace(CInt(m_RailCount), LLocalNumberOfRows) = False
            For Each val As String In vArr
                If IsNumeric(val) Then
                    If CInt(val) = m_RailCount + 1 Then
                        'Create diagonal brace
                        m_IsDiagonalBrace(CInt(m_RailCount), LLocalNumberOfRows) = True
                        Exit For
                    End If
                End If
            Next

        Next

        RightIsDiagonalBrace = False
        LeftIsDiagonalBrace = False
        TotalLengthOfDiagonalBrace = 0
        LDiagonalBraceCreated = False
        ' m_RailCount and m_RowCount are fields read inside CreateTalvedexSideDiagonalBrace, so
        ' these loops must set them before each call.
        For m_RailCount = 0 To NumberOfRails - 2
            LDiagonalBraceCreated = False
            For m_RowCount = 0 To LLocalNumberOfRows - 1
                ' Running total of setting-outs gives each row's distance from the bay start, e.g.
                ' 3000 and then 6000 for thirds of 9000.
                TotalLengthOfDiagonalBrace = TotalLengthOfDiagonalBrace + m_SettingOut(m_RowCount)
                If m_IsDiagonalBrace(CInt(m_RailCount), LLocalNumberOfRows) Then
                    m_IsDiagonalBrace(CInt(m_RailCount), m_RowCount) = False
                    'We just need to check the return for the last setting_out
                    m_IsDiagonalBrace(CInt(m_RailCount), m_RowCount) = CreateTalvedexSideDiagonalBrace(m_SettingOut(CInt(m_RowCount)), TotalLengthOfDiagonalBrace, m_SettingOut(CInt(m_RowCount + 1)), LstrDiagonalBraceType)
                    If m_IsDiagonalBrace(CInt(m_RailCount), m_RowCount) Then
                        LDiagonalBraceCreated = True
                    End If
                End If
            Next

            ' A requested rail pair where no row produced a brace triggers a message showing the
            ' level and the allowed brace angle range.
            If m_IsDiagonalBrace(CInt(m_RailCount), LLocalNumberOfRows) And Not LDiagonalBraceCreated Then
                MsgBox(String.Format(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83593) + " " + ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83599) + " " + ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83596), m_RailCount + 1, MinAngleOfDiagonalBrace, MaxAngleOfDiagonalBrace), MsgBoxStyle.Information, ApplicationTitle)
            End If
            TotalLengthOfDiagonalBrace = 0
        Next
        ''logic has changed so as to create antisag in 3 rows if there are 3 diagonaces
        Dim m_StrutDataAltStrutData As New ASBaseLibrary.ColdRolledStrut
        ' Struts are placed at every interior row of every rail pair, whether or not that pair has
        ' a diagonal brace.
        For m_RailCount = 0 To NumberOfRails - 2
            TotalLengthOfDiagonalBrace = 0
            If m_RailCount < NumberOfRails - 2 Then
                RightIsDiagonalBrace = m_IsDiagonalBrace(CInt(m_RailCount + 1), LLocalNumberOfRows)
            End If
            If m_RailCount > 0 Then
                LeftIsDiagonalBrace = m_IsDiagonalBrace((m_RailCount - 1), LLocalNumberOfRows)
            End If
            For m_RowCount = 0 To LLocalNumberOfRows - 1
                TotalLengthOfDiagonalBrace = TotalLengthOfDiagonalBrace + m_SettingOut(m_RowCount)
                ' The row at index 1 uses the alternate restraint's strut type and data; all other
                ' rows use the primary ones.
                If m_RowCount = 1 Then
                    StrLevel = LstrBilgeStrutType
                    m_StrutDataAltStrutData = m_AltStrutData
                Else
                    StrLevel = LstrDiagonalBraceType
                    m_StrutDataAltStrutData = m_StrutData
                End If

                ' The type code chooses the creation routine; a code other than these four creates
                ' no strut for the row.
                Select Case StrLevel
                    Case "SRS"
                        CreateTalvedexSRS(TotalLengthOfDiagonalBrace, m_StrutDataAltStrutData, False, False)
                    Case "RCR"
                        CreateTalvedexRCR(TotalLengthOfDiagonalBrace, m_StrutDataAltStrutData)
                    Case "PJR"
                        CreateTalvedexPJR(TotalLengthOfDiagonalBrace, m_StrutDataAltStrutData, False)
                    Case "HCS"
                        CreateTalvedexHCS(TotalLengthOfDiagonalBrace, m_StrutDataAltStrutData, False)
                End Select
            Next
        Next
        'Now run the code for the eaves beam
        m_RailCount = NumberOfRails - 1
        If IsEavesBeam Then
            If EavesHangerStrut Then
                TotalLengthOfDiagonalBrace = 0
                For m_RowCount = 0 To LLocalNumberOfRows - 1
                    TotalLengthOfDiagonalBrace = TotalLengthOfDiagonalBrace + m_SettingOut(m_RowCount)
                    If m_RowCount = 1 Then
                        StrLevel = LstrBilgeStrutType
                        m_StrutDataAltStrutData = m_AltStrutData
                    Else
                        StrLevel = LstrDiagonalBraceType
                        m_StrutDataAltStrutData = m_StrutData
                    End If

                    ' Eaves struts pass True as the eaves flag. RCR here goes through
                    ' CreateTalvedexSRS with its last flag True, unlike the rail loop above.
                    Select Case StrLevel
                        Case "SRS"
                            CreateTalvedexSRS(TotalLengthOfDiagonalBrace, m_StrutDataAltStrutData, True, False)
                        Case "RCR"
                            CreateTalvedexSRS(TotalLengthOfDiagonalBrace, m_StrutDataAltStrutData, True, True)
                        Case "PJR"
                            CreateTalvedexPJR(TotalLengthOfDiagonalBrace, m_StrutDataAltStrutData, True)
                        Case "HCS"
                            CreateTalvedexHCS(TotalLengthOfDiagonalBrace, m_StrutDataAltStrutData, True)
                    End Select
                Next
            End If
        End If

        ' Rebuilt from the request flags, not from creation results, so levels outside the rail
        ' range are dropped and the list ends with a comma.
        LstrUserDefinedSubBraceLevels = ""
        For m_RailCount = 0 To NumberOfRails - 2
            If m_IsDiagonalBrace(CInt(m_RailCount), LLocalNumberOfRows) Then
                LstrUserDefinedSubBraceLevels = LstrUserDefinedSubBraceLevels + (m_RailCount + 1).ToString + ","
            End If
        Next
        DiagonalBraceRailLevels = LstrUserDefinedSubBraceLevels

    End Sub
#End Region

    ''' <summary>
    ''' Builds the diagonal brace, or pair of braces, at one row between the current rail pair, or
    ''' between the top rail and eaves beam when forEaves is set. Returns True if at least one brace
    ''' was created.
    ''' </summary>
    Private Function CreateTalvedexSideDiagonalBrace( _
                                     ByVal PreSettingOut As Double, _
                                     ByVal SettingOut As Double, _
                                     ByVal PostSettingOut As Double, _
                                     ByVal strutType As String, _
                                     Optional ByVal forEaves As Boolean = False, _
                                     Optional ByVal IsTest As Boolean = False) As Boolean
        ' A copy of SystemCS is shifted along its X axis by SettingOut, which is the cumulative
        ' row distance the caller passes, so the row lies at the new origin.
        Dim CS As New DSCGEOMCOMLib.CS3d
        CS.setFrom(SystemCS)
        Dim TmpVect3D As New DSCGEOMCOMLib.Vector3d
        Dim TmpPoint3D As New DSCGEOMCOMLib.Point3d
        TmpVect3D.setFrom(CS.XAxis)
        TmpVect3D.Normalize()
        TmpVect3D.Multiply(SettingOut)
        TmpPoint3D.setFrom(CS.Origin)
        TmpPoint3D.Add(TmpVect3D)

        CS.Origin = TmpPoint3D


        Dim PtToLoHere As New DSCGEOMCOMLib.Point3d
        Dim PtToHiHere As New DSCGEOMCOMLib.Point3d

        Dim RailBeamStart As AstSTEELAUTOMATIONLib.StraightBeam
        Dim RailBeamEnd As AstSTEELAUTOMATIONLib.StraightBeam


        ' For the eaves, the brace runs from the last side rail up to the eaves beam; otherwise it
        ' runs from rail m_RailCount to the rail above it.
        If forEaves Then
            RailBeamStart = SideRails(SideRails.Count - 1)
            RailBeamEnd = EavesBeam
        Else
            RailBeamStart = SideRails(m_RailCount)
            RailBeamEnd = SideRails(m_RailCount + 1)
        End If
        'modified for Domitory
        PtToLoHere.Create(0.0, 9999999.0, RailData.GaugeLine1 + RailData.GaugeLine2)
        PtToLoHere.TransformBy(CS.Matrix3d)

        Dim TheAxis As New ASBaseLibrary.Axis
        TheAxis.Direction.setFrom(CS.YAxis)

        TheAxis.Origin.setFrom(PtToLoHere)
        Dim bIntersect As Boolean = False
        Dim RailIntersection As New DSCGEOMCOMLib.Point3d

        bIntersect = TheAxis.IntersectWithBeam(RailBeamStart, RailIntersection, 0, True, False)
        If Not bIntersect Then
            Throw New ASBaseLibrary.CancelRuleException
        End If

        PtToLoHere.setFrom(RailIntersection)

        If forEaves Then
            ' The upper search starts at the opposite far Y with the axis reversed. For the eaves
            ' beam it searches at Height - 10 in Z instead of at the gauge depth.
            PtToHiHere.Create(0.0#, -9999999.0, RailData.Height - 10.0#)
        Else
            PtToHiHere.Create(0.0, -9999999.0, RailData.GaugeLine1 + RailData.GaugeLine2) 'is there margin of error is this correct?
        End If
        PtToHiHere.TransformBy(CS.Matrix3d)
        TheAxis.Direction.setFrom(CS.YAxis)
        TheAxis.Direction.Multiply(-1)
        TheAxis.Origin.setFrom(PtToHiHere)
        bIntersect = TheAxis.IntersectWithBeam(RailBeamEnd, RailIntersection, 0, True, False)
        If Not bIntersect Then
            Throw New ASBaseLibrary.CancelRuleException
        End If
        PtToHiHere.setFrom(RailIntersection)
        If forEaves Then
            ' Moves the eaves hit back to the gauge depth. With gauges 40 and 30 and Height 200,
            ' the search is at 190 and the shift is 70 - 190 = -120.
            TmpVect3D.setFrom(CS.ZAxis)
            TmpVect3D.Normalize()
            TmpVect3D.Multiply(RailData.GaugeLine1 + RailData.GaugeLine2 - (RailData.Height - 10.0))
            PtToHiHere.Add(TmpVect3D)
        End If

        Dim BraceCenter As Boolean = False
        Dim BracePos As Boolean = False
        Dim BraceNeg As Boolean = False

        ' Compares the 1-based row with the middle of m_NumberOfRows rows. Rows before the middle
        ' get one brace with direction -1 and PreSettingOut, and rows after it get one with
        ' direction 1 and PostSettingOut. With 3 rows the middle is 2, so index 0 is before, index
        ' 1 is the middle and index 2 is after. With 2 rows the middle is 1.5, so no row falls on
        ' it.
        If m_RowCount + 1 < (m_NumberOfRows + 1) / 2 Then
            BracePos = CreateSingleTalvedexBrace(-1, PreSettingOut, PtToLoHere, PtToHiHere, strutType, False, _
                    RailBeamStart, RailBeamEnd, forEaves, IsTest)
        ElseIf m_RowCount + 1 > (m_NumberOfRows + 1) / 2 Then
            BraceNeg = CreateSingleTalvedexBrace(1, PostSettingOut, PtToLoHere, PtToHiHere, strutType, False, _
                    RailBeamStart, RailBeamEnd, forEaves, IsTest)
        Else
            ' The middle row gets braces in both directions. They are flagged as centre braces
            ' only when there are more than 2 rows, so a single row gets both braces unflagged.
            If m_NumberOfRows > 2 Then

                BraceCenter = True

            End If
            'Note about if condition - As anti sag strut is also being provided from the previous level of rail
            'and on the same level of rail the anti sag diagonal brace exists then creates antisag for that brace
            'on the same level and distance = prebraceheight and its normal procedure to follow only below part of condition so so for first
            'condition assume preheight = 0.
            'for second and third condition on preheight as its already upated from above and assume post height = 0
            BracePos = CreateSingleTalvedexBrace(-1, PreSettingOut, PtToLoHere, PtToHiHere, strutType, BraceCenter, _
                    RailBeamStart, RailBeamEnd, forEaves, IsTest)

            BraceNeg = CreateSingleTalvedexBrace(1, PostSettingOut, PtToLoHere, PtToHiHere, strutType, BraceCenter, _
                    RailBeamStart, RailBeamEnd, forEaves, IsTest)

        End If
        ' Succeeds if either direction produced a brace; the caller stores this per row and warns
        ' if no row of a requested level succeeded.
        If BracePos OrElse BraceNeg Then
            Return True
        End If

        Return False
    End Function


End Class
