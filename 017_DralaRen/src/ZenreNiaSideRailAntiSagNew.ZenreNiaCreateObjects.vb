' Builds the side-rail anti-sag members for one bay. The bay span and the system type set up to
' four strut spacings, which are packed into m_SettingOut. The vertical distance between the first
' rail and the top member picks the gaps between rails that get diagonal braces. A single ODBC
' table object is reused to look up strut, top hat and diagonal brace data. Members are then
' created per rail gap and per strut line, with braces placed before struts because the strut pass
' reads the brace flags that the earlier passes leave behind.
Imports ASBaseLibrary

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits ASBaseLibrary.SideAntiSagBase2

#Region " Methods "
    ''' <summary>
    ''' Reads bay and restraint settings from the base class and fills the m_ strut, brace and top
    ''' hat fields. Creates braces, top hats, struts or sag bars and eaves-level members in that
    ''' order. Ends by writing the brace rail levels back into DiagonalBraceRailLevels.
    ''' </summary>
    Public Sub ZenreNiaCreateObjects()

        Dim StrutId As String
        Dim StrutIdSide As String
        Dim StrutType As String
        Dim AltStrutId As String
        Dim AltStrutIdSide As String
        Dim TopHatId As String
        Dim TopHatIdSide As String
        Dim AltTopHatId As String
        Dim AltTopHatIdSide As String
        Dim Result As System.Object
        Dim StrutTabName As String

        Dim rowSpan As Double
        Dim strRestType As String
        Dim rowNode As Double
        Dim railDist As Double
        Dim angleStrutGen As Boolean

        ' Runs before any spacing or member is worked out.
        CreateAllRoles()


        'Calculate the strut pitches depending on the system type.
        If SideRailSystemType = "Standard" Then

            ' Each SettingOut is a spacing along the bay, and the struts sit where two spacings
            ' meet. For example, a metal bay of 9000 gets four spacings of 2250, which puts struts
            ' at 2250, 4500 and 6750.
            If SideRailCladdingType = "Metal" Then
                'Set the number of struts depending on the column spacing.
                If BaySpan <= 6500 Then
                    'Use two struts with equal spacing. 
                    SettingOut1 = BaySpan / 2
                    SettingOut2 = BaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf BaySpan <= 8000 Then
                    'Use three struts with equal spacing.
                    SettingOut1 = BaySpan / 3
                    SettingOut2 = BaySpan / 3
                    SettingOut3 = BaySpan / 3
                    SettingOut4 = 0
                ElseIf BaySpan <= 10000 Then
                    'Use four struts with equal spacing.
                    SettingOut1 = BaySpan / 4
                    SettingOut2 = BaySpan / 4
                    SettingOut3 = BaySpan / 4
                    SettingOut4 = BaySpan / 4
                Else
                    'Use two struts with equal spacing.
                    SettingOut1 = BaySpan / 2
                    SettingOut2 = BaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                    ' Spans above 10000 fall back to two halves, and the user is told with an
                    ' information message before creation goes on.
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83569), MsgBoxStyle.Information, Me.ApplicationTitle)
                End If

            Else

                'Code here specific to cladding type
                If BaySpan <= 4500 Then
                    'Use two struts with equal spacing. 
                    SettingOut1 = BaySpan / 2
                    SettingOut2 = BaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf BaySpan < 10000 Then
                    'Use three struts with equal spacing.
                    SettingOut1 = BaySpan / 3
                    SettingOut2 = BaySpan / 3
                    SettingOut3 = BaySpan / 3
                    SettingOut4 = 0
                Else
                    'Use two struts with equal spacing.
                    SettingOut1 = BaySpan / 2
                    SettingOut2 = BaySpan / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83569), MsgBoxStyle.Information, Me.ApplicationTitle)
                End If
            End If

        ElseIf SideRailSystemType = "ThirdSpan" Then

            ' Fixed splits that ignore the span limits above. If the system type matches none of
            ' the three names, SettingOut1 to SettingOut4 keep whatever values they already held.
            SettingOut1 = BaySpan / 3
            SettingOut2 = BaySpan / 3
            SettingOut3 = BaySpan / 3
            SettingOut4 = 0

        ElseIf SideRailSystemType = "QuarterSpan" Then

            SettingOut1 = BaySpan / 4
            SettingOut2 = BaySpan / 4
            SettingOut3 = BaySpan / 4
            SettingOut4 = BaySpan / 4

        End If

        ' Gathered into an array so the packing loop below can handle them by index.
        Dim dSettingOuts(3) As Double
        dSettingOuts(0) = SettingOut1
        dSettingOuts(1) = SettingOut2
        dSettingOuts(2) = SettingOut3
        dSettingOuts(3) = SettingOut4

        Dim RowsCount As Integer
        Dim i As Integer
        Dim InnerCount As Integer

        ' Starts at -1 so that, after the loop, RowsCount is the number of positive spacings minus
        ' one, which is the number of strut lines. Two spacings give RowsCount 1 and four give 3.
        ' If no spacing is positive, RowsCount stays -1.
        RowsCount = -1
        InnerCount = 0
        For i = 0 To 3
            If dSettingOuts(i) > 0 Then
                ' Zero or negative spacings are skipped, so m_SettingOut holds only the spacings
                ' in use, packed from index 0 with no gaps.
                m_SettingOut(InnerCount) = dSettingOuts(i)
                InnerCount += 1
                RowsCount += 1
            End If
        Next i

        ' Later code reads m_SettingOut from 0 to RowsCount, and RowsCount is the last index
        ' filled here.
        m_NumberOfRows = RowsCount

        Dim railDistance As Double
        Dim cummulativeDistance As Double
        Dim railCount As Integer
        Dim rowCount As Integer
        Dim strDiagonalBraceRailLevels As String

        railDistance = 0
        railCount = 0
        rowCount = 0
        strDiagonalBraceRailLevels = ""
        Dim maxRailDistance As Double
        maxRailDistance = 0

        Dim evalBeamCenterPoint As DSCGEOMCOMLib.Point3d
        evalBeamCenterPoint = New DSCGEOMCOMLib.Point3dClass

        Dim eavesBeamCenterPoint As DSCGEOMCOMLib.Point3d
        eavesBeamCenterPoint = New DSCGEOMCOMLib.Point3dClass

        'Find the distance of the row side rails.
        Dim rowSideRailProfStandHeight As Double
        rowSideRailProfStandHeight = 0

        Dim eaveProfStandHeight As Double
        eaveProfStandHeight = 0

        ' The bottom reference is side rail 0, measured at its END2 cross-section centre.
        evalBeamCenterPoint = GeometryHelpers.CrossSectionCentre(SideRails.Item(0), AstSTEELAUTOMATIONLib.eBeamEnd.END2)
        rowSideRailProfStandHeight = SideRails.Item(0).getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.STANDARD_HEIGHT)

        ' With an eaves beam carrying a hanger strut, the top reference is the eaves beam and its
        ' base height. Otherwise it is the last side rail and its standard height.
        If IsEavesBeam = True AndAlso EavesHangerStrut = True Then
            eavesBeamCenterPoint = GeometryHelpers.CrossSectionCentre(EavesBeam, AstSTEELAUTOMATIONLib.eBeamEnd.END2)
            eaveProfStandHeight = EavesBeam.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.BASE_HEIGHT)
        Else
            eavesBeamCenterPoint = GeometryHelpers.CrossSectionCentre(SideRails.Item(NumberOfRails - 1), AstSTEELAUTOMATIONLib.eBeamEnd.END2)
            eaveProfStandHeight = SideRails.Item(NumberOfRails - 1).getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.STANDARD_HEIGHT)
        End If

        ' Both points are moved into the system coordinate system, so their y values can be
        ' compared as heights within the side-rail plane.
        evalBeamCenterPoint.TransformBy(SystemCS.Matrix3d.Inverse)
        eavesBeamCenterPoint.TransformBy(SystemCS.Matrix3d.Inverse)

        ' The centre-to-centre height plus half of each profile's height gives the distance from
        ' the bottom edge of the first rail to the top edge of the top member, assuming the top
        ' member lies above.
        railDistance = eavesBeamCenterPoint.y - evalBeamCenterPoint.y + (rowSideRailProfStandHeight / 2) + (eaveProfStandHeight / 2)

        ' Set only for vertical rails with top hats, when the fixing face is Narrow, or Alternate
        ' with either SwapFirstType or more than one strut line. It decides the first brace level
        ' below and whether SS or SR eaves hangers are made later.
        Dim isEvalSideRail As Boolean = False
        If Me.SideRailRestraintType = "Verticalrail" AndAlso Me.UseTopHat = True Then
            If Me.VerticalRailFixingFace = "Alternate" Then
                If Me.SwapFirstType = True Then
                    isEvalSideRail = True
                ElseIf m_NumberOfRows > 1 Then
                    isEvalSideRail = True
                End If
            ElseIf Me.VerticalRailFixingFace = "Narrow" Then
                isEvalSideRail = True
            End If
        End If

        ' The design rule is applied only when enabled. Otherwise DiagonalBraceRailLevels is used
        ' exactly as it was set elsewhere.
        If Me.DiagonalBraceUseDesingRule Then
            If SideRailCladdingType = "Metal" Then
                ' Largest rail distance allowed for one braced run. Metal cladding allows 10000
                ' and any other cladding 7500.
                maxRailDistance = 10000
            Else
                maxRailDistance = 7500
            End If

            Dim isRestraintSagBar As Boolean
            Dim isAltRestraintSagBar As Boolean

            isRestraintSagBar = False
            isAltRestraintSagBar = False
            ' The end brace level is left out only when there is an eaves hanger strut and
            ' isEvalSideRail is not set.
            If Not (Me.IsEavesBeam = True AndAlso Me.EavesHangerStrut = True AndAlso isEvalSideRail <> True) Then
                If Me.SideRailRestraintType = "Sagbar" Then
                    ' A sag bar restraint puts the first brace at the top gap (level
                    ' NumberOfRails-1, counted from 1). Any other restraint puts it at the bottom
                    ' gap, level 1. The flag records which end was used so the offsets below can
                    ' allow for it.
                    strDiagonalBraceRailLevels = (Me.NumberOfRails - 1).ToString & ","
                    isRestraintSagBar = True
                Else
                    strDiagonalBraceRailLevels = "1,"
                    isAltRestraintSagBar = True
                End If
            End If

            ' Extra brace levels are added only when the rail distance exceeds the limit. CInt
            ' rounds to the nearest whole number, so 23000 over 10000 (2.3) gives 2 extra levels.
            If railDistance > maxRailDistance Then
                Dim temp As Double = railDistance / maxRailDistance
                railCount = CInt(railDistance / maxRailDistance)
                If (temp + 0.5) < railCount Then
                    railCount = railCount - 1
                End If
                If railCount > 0 Then
                    ' Spreads the extra levels evenly over the rail gaps. For example, 9 rails and
                    ' 2 extra levels give rowCount CInt(8/2) = 4, so the levels are 4 and 8.
                    rowCount = CInt((Me.NumberOfRails - 1) / railCount)
                End If

                Dim strDiagonalBraceLevels As String
                Dim startIndex As Integer
                Dim endIndex As Integer

                strDiagonalBraceLevels = ""
                For i = 1 To railCount
                    strDiagonalBraceLevels += (rowCount * i).ToString & ","
                Next i
                ' The trailing comma is removed so Split gives no empty last entry, and the first
                ' and last entries can be read as the lowest and highest levels.
                If strDiagonalBraceLevels.EndsWith(",") Then
                    strDiagonalBraceLevels = strDiagonalBraceLevels.Substring(0, strDiagonalBraceLevels.Length - 1)
                End If
                Dim strValues As String()
                If strDiagonalBraceLevels IsNot Nothing AndAlso strDiagonalBraceLevels <> "" Then
                    strValues = strDiagonalBraceLevels.Split(",")
                End If
                ' When there are no values, the defaults span the full range from 0 to
                ' NumberOfRails-1.
                startIndex = 0
                endIndex = (Me.NumberOfRails - 1)
                If strValues IsNot Nothing AndAlso strValues.Length > 0 Then
                    startIndex = CInt(strValues(0))
                    endIndex = CInt(strValues(strValues.GetUpperBound(0)))
                End If

                Dim restraintOffset As Integer
                Dim altRestraintOffset As Integer
                ' Measures the free rails above the highest level and below the lowest one. One
                ' extra rail is taken off at whichever end already holds the sag-bar-chosen brace.
                ' The lower gap is clamped at zero.
                If isRestraintSagBar = True Then
                    restraintOffset = (Me.NumberOfRails - 2) - endIndex
                Else
                    restraintOffset = (Me.NumberOfRails - 1) - endIndex
                End If
                If isAltRestraintSagBar = True Then
                    altRestraintOffset = (startIndex - 2)
                Else
                    altRestraintOffset = (startIndex - 1)
                End If
                If altRestraintOffset < 0 Then
                    altRestraintOffset = 0
                End If
                Dim commonOffset As Integer
                ' Moving every level down by half the difference between the two end gaps roughly
                ' centres the set. With 9 rails, a sag bar restraint and levels 4 and 8, the top
                ' gap is (9-2)-8 = -1 and the bottom gap is 4-1 = 3. That gives commonOffset
                ' CInt(4/2) = 2, so the levels become 2 and 6.
                commonOffset = CInt((altRestraintOffset - restraintOffset) / 2)

                strDiagonalBraceLevels = ""
                If strValues IsNot Nothing Then
                    Dim newIndex As Integer
                    For i = strValues.GetLowerBound(0) To strValues.GetUpperBound(0)
                        newIndex = CInt(CDbl(strValues(i)) - commonOffset)
                        strDiagonalBraceLevels += newIndex.ToString & ","
                    Next i
                End If

                ' The end level from above is kept at the front. Continuing the example, the
                ' result is "8,2,6,", and the order makes no difference because the levels are
                ' only matched one by one later.
                strDiagonalBraceRailLevels += strDiagonalBraceLevels
            End If

            ' Written back to the property, so the token parsing further down reads the value from
            ' the design rule.
            Me.DiagonalBraceRailLevels = strDiagonalBraceRailLevels

        End If

        ' The rail is treated as a C section only when its standard key starts with exactly those
        ' ten characters.
        If Left(Me.RailData.StandardKEY, 10) = "ZenreNia_C" Then
            Me.IsCSection = True
        Else
            Me.IsCSection = False
        End If

        Dim rstSupportLinkItems As DSCODBCCOMLib.OdbcTable

        'Obtain the vertical rail / VCR / WCP StrutId.

        rstSupportLinkItems = New DSCODBCCOMLib.OdbcTable
        ' Searches in this table match on criterion 1, the rail's standard key, and criterion 2, a
        ' strut identifier. Criterion 4, the top hat type, is used only for the top hat searches.
        rstSupportLinkItems.SetCurrent("UK_SPT_CR_Accessories_Stds")

        ' StrutIdSide picks the main strut record and StrutTabName the alternate one. They differ
        ' only for Alternate fixing without top hats, where SwapFirstType decides whether VCR or
        ' WCP comes first. Non-vertical restraints build both names as "Side_" plus the restraint
        ' type.
        If Me.SideRailRestraintType = "Verticalrail" Then
            If Me.UseTopHat = True Then
                StrutIdSide = "side_Rigidfixstrut"
                StrutTabName = "side_Rigidfixstrut"
            Else
                If Me.VerticalRailFixingFace = "Narrow" Then
                    StrutIdSide = "side_WCP"
                    StrutTabName = "side_WCP"
                ElseIf Me.VerticalRailFixingFace = "Wide" Then
                    StrutIdSide = "side_VCR"
                    StrutTabName = "side_VCR"
                ElseIf Me.VerticalRailFixingFace = "Alternate" Then
                    If Me.SwapFirstType = True Then
                        StrutIdSide = "side_VCR"
                        StrutTabName = "side_WCP"
                    Else
                        StrutIdSide = "side_WCP"
                        StrutTabName = "side_VCR"
                    End If
                End If
            End If
        Else
            StrutIdSide = "Side_" & Me.SideRailRestraintType
            StrutTabName = StrutIdSide
        End If

        rstSupportLinkItems.AddSearchCriteria(1, RailData.StandardKEY)  'Parameter for the first profile available criteria.
        rstSupportLinkItems.AddSearchCriteria(2, StrutIdSide)

        Result = rstSupportLinkItems.Search()

        ' A numeric -1 from Search means no matching record. The rule is then cancelled, so no
        ' further members are created.
        If IsNumeric(Result) Then
            If Result.ToString = "-1" Then
                Throw New ASBaseLibrary.CancelRuleException("Support database not found for the selected cold rolled members")
            End If

        End If

        Dim AvailabilityKey As String
        Dim SecondLayerName As String
        AvailabilityKey = New String("")
        StrutId = New String("")

        ' Columns are read by position. Column 5 gives the availability key for the normal strut
        ' data. Column 6 gives the identifier of the strut used at braced SS gaps. Column 9 gives
        ' the type code (SS, SR, ST, SV or SW) that chooses which member is created.
        AvailabilityKey = rstSupportLinkItems.GetAt(5)  'AvailabilityKey 
        StrutId = rstSupportLinkItems.GetAt(6)  'DbIdent 
        StrutType = rstSupportLinkItems.GetAt(9)
        SecondLayerName = rstSupportLinkItems.GetAt(10) 'SecondLayerName

        Me.m_StrutData = New ASBaseLibrary.ColdRolledStrut
        Me.m_DBStrutData = New ASBaseLibrary.ColdRolledStrut

        ASBaseLibrary.RoofAntiSagBase1.GetStrutData(AvailabilityKey, Me.m_StrutData)
        ASBaseLibrary.RoofAntiSagBase1.GetStrutData(StrutId, Me.m_DBStrutData)

        If IsEavesBeam = True Then
            Me.m_EavesHangerData = New ASBaseLibrary.ColdRolledStrut

            ' Eaves hanger strut data is keyed by the rail's standard key with the "SE_" prefix.
            ASBaseLibrary.RoofAntiSagBase1.GetStrutData("SE_" & Me.RailData.StandardKEY, Me.m_EavesHangerData)

        End If
        'Obtain the alternate vertical rail / EVCR / EWCP StrutId.

        rstSupportLinkItems.AddSearchCriteria(1, RailData.StandardKEY)  'Parameter for the first profile available criteria.
        ' The same table object is searched again for the alternate record. That record's data and
        ' its column 9 type code are used only for strut line index 1.
        rstSupportLinkItems.AddSearchCriteria(2, StrutTabName)

        Result = rstSupportLinkItems.Search()

        If IsNumeric(Result) Then
            If Result.ToString = "-1" Then
                Throw New ASBaseLibrary.CancelRuleException("Support database not found for the selected cold rolled members")
            End If
        End If

        AltStrutId = rstSupportLinkItems.GetAt(5)
        AltStrutIdSide = rstSupportLinkItems.GetAt(9)

        Me.m_AltStrutData = New ASBaseLibrary.ColdRolledStrut
        ASBaseLibrary.RoofAntiSagBase1.GetStrutData(AltStrutId, Me.m_AltStrutData)

        'Get the eaves brace data if there is an eaves beam.
        If Me.IsEavesBeam = True Then
            ' Eaves brace data is loaded only when there is an eaves beam.
            ASBaseLibrary.RoofAntiSagBase1.GetEavesBraceData(Me.EavesBraceData, "Standard_1")
        End If

        Dim topHatType As Integer
        topHatType = 1

        ' Top hat records are found with criterion 4 as well: type 1 for Wide, 2 for Narrow, and
        ' for Alternate, 2 with SwapFirstType or 1 without it.
        If Me.SideRailRestraintType = "Verticalrail" AndAlso Me.UseTopHat = True Then
            rstSupportLinkItems.AddSearchCriteria(1, Me.RailData.StandardKEY)
            rstSupportLinkItems.AddSearchCriteria(2, "Side_Tophat")
            If Me.VerticalRailFixingFace = "Alternate" Then
                If Me.SwapFirstType = True Then
                    topHatType = 2
                Else
                    topHatType = 1
                End If
            ElseIf Me.VerticalRailFixingFace = "Wide" Then
                topHatType = 1
            ElseIf Me.VerticalRailFixingFace = "Narrow" Then
                topHatType = 2
            End If

            rstSupportLinkItems.AddSearchCriteria(4, topHatType)

            Result = rstSupportLinkItems.Search()

            If IsNumeric(Result) Then
                If Result.ToString = "-1" Then
                    Throw New ASBaseLibrary.CancelRuleException("Support database not found for the selected cold rolled members")
                End If
            End If

            TopHatId = rstSupportLinkItems.GetAt(5)
            TopHatIdSide = rstSupportLinkItems.GetAt(9)

            Me.m_TopHatData = New ASBaseLibrary.ColdRolledStrut
            ASBaseLibrary.RoofAntiSagBase1.GetStrutData(TopHatId, Me.m_TopHatData)

            'Get the alternate vertical rail / ETopHat strut information.

            rstSupportLinkItems.AddSearchCriteria(1, Me.RailData.StandardKEY)
            rstSupportLinkItems.AddSearchCriteria(2, "Side_Tophat")
            ' The alternate top hat uses the opposite type for Alternate fixing and the same type
            ' for Wide or Narrow. This mirrors how the main and alternate struts swap.
            If Me.VerticalRailFixingFace = "Alternate" Then
                If Me.SwapFirstType = True Then
                    topHatType = 1
                Else
                    topHatType = 2
                End If
            ElseIf Me.VerticalRailFixingFace = "Wide" Then
                topHatType = 1
            ElseIf Me.VerticalRailFixingFace = "Narrow" Then
                topHatType = 2
            End If

            rstSupportLinkItems.AddSearchCriteria(4, topHatType)

            Result = rstSupportLinkItems.Search()

            If IsNumeric(Result) Then
                If Result.ToString = "-1" Then
                    Throw New ASBaseLibrary.CancelRuleException("Support database not found for the selected cold rolled members")
                End If
            End If

            AltTopHatId = rstSupportLinkItems.GetAt(5)
            AltTopHatIdSide = rstSupportLinkItems.GetAt(9)

            Me.m_AltTopHatData = New ASBaseLibrary.ColdRolledStrut
            ASBaseLibrary.RoofAntiSagBase1.GetStrutData(AltTopHatId, Me.m_AltTopHatData)
        End If


        ' When both sides are set to match, the left top fixing and bolt X position are copied to
        ' the right before any braces are built.
        If Me.SideDiagonalBraceTopFixingEqualBothSides = True Then
            Me.SideDiagonalBraceTopFixingRight = Me.SideDiagonalBraceTopFixingLeft
            Me.SideDiagonalBraceBoltPositionXRight = Me.SideDiagonalBraceBoltPositionXLeft
        End If

        'Get the diagonal brace section and other details.

        rstSupportLinkItems.SetCurrent("UK_SPT_CR_Accessories_DiagBrace")

        ' The brace record key is the standard key with one of four prefixes. Wire braces get the
        ' plain standard or other-type prefix, and any other profile gets the tube version of the
        ' same prefix.
        If Me.DiagonalBraceProfile = "Wire" Then
            If Me.DiagonalBraceType = "Standard" Then
                rstSupportLinkItems.SetCurrentKey("DB_Side_Std_" & Me.RailData.StandardKEY)
            Else
                rstSupportLinkItems.SetCurrentKey("DB_Side_Hea_" & Me.RailData.StandardKEY)
            End If
        Else
            If Me.DiagonalBraceType = "Standard" Then
                rstSupportLinkItems.SetCurrentKey("DB_Side_StdTube_" & Me.RailData.StandardKEY)
            Else
                rstSupportLinkItems.SetCurrentKey("DB_Side_HeaTube_" & Me.RailData.StandardKEY)
            End If
        End If

        m_DiagonalBrace = New ASBaseLibrary.DiagonalBrace

        ' GetAt column positions map to section key, Z offset, start and end shortening, hole
        ' pitch and bolt diameter. The values are assigned straight to the brace's properties.
        m_DiagonalBrace.SectionName = rstSupportLinkItems.GetAt(1)        'DB plane section.
        m_DiagonalBrace.OffsetZ = rstSupportLinkItems.GetAt(3)         'DB Z offset.
        m_DiagonalBrace.ShortenAtStart = rstSupportLinkItems.GetAt(4)
        m_DiagonalBrace.ShortenAtEnd = rstSupportLinkItems.GetAt(5)
        m_DiagonalBrace.HolesPitchX = rstSupportLinkItems.GetAt(6)
        m_DiagonalBrace.BoltsDiameter = rstSupportLinkItems.GetAt(10)

        'Get the section name and class of the diagonal brace.
        Dim rstSections As New DSCODBCCOMLib.OdbcTable
        rstSections.SetCurrent("UK_SPT_CR_Accessories_Sections")
        ' The brace section field holds a key at first. It is resolved through the sections table
        ' into the real section name and class, which overwrite it.
        rstSections.SetCurrentKey(m_DiagonalBrace.SectionName)
        m_DiagonalBrace.SectionName = rstSections.GetAt(1)
        m_DiagonalBrace.ClassName = rstSections.GetAt(2)

        cummulativeDistance = 0

        m_RailCount = 0
        m_RowCount = 0

        'Set the diagonal brace rail levels.
        ReDim m_IsDiagonalBrace(NumberOfRails - 1, RowsCount + 1)

        Dim tokens() As String
        Dim colstring As String

        tokens = Nothing

        strDiagonalBraceRailLevels = DiagonalBraceRailLevels
        ' Levels in the string are counted from 1, so token k marks gap k-1. Non-numeric tokens,
        ' such as the empty one after a trailing comma, are skipped. For example, with 9 rails,
        ' "8,2,6," marks gaps 7, 1 and 5.
        tokens = strDiagonalBraceRailLevels.Split(",")

        For m_RailCount = 0 To NumberOfRails - 2
            m_IsDiagonalBrace(m_RailCount, RowsCount) = False

            For Each colstring In tokens
                If IsNumeric(colstring) = True Then
                    If CInt(colstring) = (m_RailCount + 1) Then
                        m_IsDiagonalBrace(m_RailCount, RowsCount) = True
                        Exit For
                    End If

                End If
            Next
        Next

        Dim dleft As Boolean
        Dim dright As Boolean
        dleft = False
        dright = False

        cummulativeDistance = 0
        angleStrutGen = False

        rowSpan = Me.m_SettingOut(0)

        Dim rStrut As New ASBaseLibrary.ColdRolledStrut

        Dim Vertical_half_hole_pitch As Double

        ' Half the hole pitch of whichever strut is of SV type. It stays 0 when neither is SV and
        ' is used only to shift brace points for vertical rails without top hats.
        If StrutType = "SV" Then
            Vertical_half_hole_pitch = m_StrutData.HolesPitch_X / 2
        ElseIf AltStrutIdSide = "SV" Then
            Vertical_half_hole_pitch = m_AltStrutData.HolesPitch_X / 2
        End If


        ' The stagger sign starts at +1 for an even rail count and -1 for an odd one. It is
        ' flipped again when the top gap is braced, and then flipped after every gap, so
        ' neighbouring gaps get opposite signs.
        If Me.NumberOfRails Mod 2 < 1 Then
            m_StrutStaggerFact = 1
        Else
            m_StrutStaggerFact = -1
        End If

        If Me.NumberOfRails > 1 Then
            If Me.m_IsDiagonalBrace(Me.NumberOfRails - 2, RowsCount) = True Then
                m_StrutStaggerFact = m_StrutStaggerFact * -1
            End If
        End If

        ' First pass: diagonal braces only, one gap at a time, tried at each strut line of the
        ' braced gaps.
        For m_RailCount = 0 To Me.NumberOfRails - 2

            angleStrutGen = False

            rowSpan = Me.m_SettingOut(0)

            For m_RowCount = 0 To RowsCount - 1

                cummulativeDistance += m_SettingOut(m_RowCount)

                railDist = cummulativeDistance

                rowNode = rowSpan

                rowSpan = m_SettingOut(m_RowCount + 1)

                If m_IsDiagonalBrace(m_RailCount, RowsCount) = True Then

                    If m_RowCount = 1 Then
                        strRestType = AltStrutIdSide
                        rStrut = m_AltStrutData
                    Else
                        strRestType = StrutType
                        rStrut = m_StrutData
                    End If

                    ' For vertical rails without top hats, the brace points are moved by half the
                    ' strut hole pitch to line up with the strut holes. For example, with a half
                    ' pitch of 100, moving the node back by 100 and adding 100 to the next span
                    ' keeps node plus span unchanged.
                    If m_RowCount = 0 AndAlso Me.SideRailRestraintType = "Verticalrail" AndAlso Me.UseTopHat = False Then
                        If Me.VerticalRailFixingFace = "Alternate" AndAlso Me.SwapFirstType = True Then
                            railDist = railDist - Vertical_half_hole_pitch
                            rowNode = rowNode - Vertical_half_hole_pitch
                            rowSpan = rowSpan + Vertical_half_hole_pitch
                        ElseIf strRestType = "SV" Then
                            railDist = railDist - Vertical_half_hole_pitch
                            rowNode = rowNode - Vertical_half_hole_pitch
                            If RowsCount = 1 Then
                                rowSpan = rowSpan + Vertical_half_hole_pitch
                            End If
                        Else
                            If RowsCount > 1 Then
                                rowSpan = rowSpan - Vertical_half_hole_pitch
                            End If
                        End If
                    ElseIf m_RowCount = 1 AndAlso Me.SideRailRestraintType = "Verticalrail" AndAlso Me.UseTopHat = False Then
                        If Me.VerticalRailFixingFace = "Alternate" AndAlso Me.SwapFirstType = True Then
                            If RowsCount > 2 Then
                                rowSpan = rowSpan - Vertical_half_hole_pitch
                            End If
                        ElseIf strRestType = "SV" Then
                            railDist = railDist - Vertical_half_hole_pitch
                            If RowsCount = 2 Then
                                rowSpan = rowSpan + Vertical_half_hole_pitch
                            End If
                        Else
                            railDist = railDist - Vertical_half_hole_pitch
                            rowSpan = rowSpan + Vertical_half_hole_pitch
                        End If
                    ElseIf m_RowCount = 2 AndAlso Me.SideRailRestraintType = "Verticalrail" AndAlso Me.UseTopHat = False Then
                        If Me.VerticalRailFixingFace = "Alternate" AndAlso Me.SwapFirstType = True Then
                            railDist = railDist - Vertical_half_hole_pitch
                            rowSpan = rowSpan + Vertical_half_hole_pitch
                        ElseIf strRestType = "SV" Then
                            railDist = railDist - Vertical_half_hole_pitch
                            rowSpan = rowSpan + Vertical_half_hole_pitch
                        End If
                    End If

                    ' The per-row column keeps whether this brace was actually made. The
                    ' rail-level column is not changed here.
                    m_IsDiagonalBrace(m_RailCount, m_RowCount) = CreateZenreNiaSideDiagonalBrace(rowNode, railDist, rowSpan, strRestType, False, False)

                    If m_IsDiagonalBrace(m_RailCount, m_RowCount) = True Then
                        angleStrutGen = True
                    End If
                End If
            Next


            ' The gap was marked for bracing but no brace could be made at any strut line. The
            ' message gives the rail number counted from 1 and the allowed minimum and maximum
            ' brace angles.
            If m_IsDiagonalBrace(m_RailCount, RowsCount) = True And angleStrutGen = False Then
                MsgBox(String.Format(GeneralHelpers.DatabaseUtilities.GetGUIString(83593) & " " & _
                GeneralHelpers.DatabaseUtilities.GetGUIString(83599) & " " & _
                GeneralHelpers.DatabaseUtilities.GetGUIString(83596), m_RailCount + 1, Me.MinAngleOfDiagonalBrace, Me.MaxAngleOfDiagonalBrace), MsgBoxStyle.Information, Me.ApplicationTitle)
            End If

            cummulativeDistance = 0

            'Reverse the strut positions.
            m_StrutStaggerFact = m_StrutStaggerFact * -1

        Next

        cummulativeDistance = 0

        If Me.SideRailRestraintType = "Verticalrail" AndAlso Me.UseTopHat = True Then
            Me.CalculateTopHats()

            For m_RowCount = 0 To RowsCount - 1

                cummulativeDistance += Me.m_SettingOut(m_RowCount)

                If m_RowCount = 1 Then
                    rStrut = m_AltTopHatData
                Else
                    rStrut = m_TopHatData
                End If

                Me.CreateZenreNiaTopHat(cummulativeDistance, rStrut)
            Next
        End If

        ' The stagger sign is reset exactly as before the brace pass, so each gap gets the same
        ' sign in the strut pass as it had for its braces.
        If Me.NumberOfRails Mod 2 < 1 Then
            m_StrutStaggerFact = 1
        Else
            m_StrutStaggerFact = -1
        End If

        If Me.NumberOfRails > 1 Then
            If Me.m_IsDiagonalBrace(Me.NumberOfRails - 2, RowsCount) = True Then
                m_StrutStaggerFact = m_StrutStaggerFact * -1
            End If
        End If

        For m_RailCount = 0 To Me.NumberOfRails - 2

            cummulativeDistance = 0

            If m_RailCount < Me.NumberOfRails - 2 Then
                ' The brace level flags of the gaps above and below are passed to the sag bar
                ' creation as dleft and dright.
                dleft = Me.m_IsDiagonalBrace(m_RailCount + 1, RowsCount)
            End If

            If m_RailCount > 0 Then
                dright = Me.m_IsDiagonalBrace(m_RailCount - 1, RowsCount)
            End If
            For m_RowCount = 0 To RowsCount - 1

                cummulativeDistance += Me.m_SettingOut(m_RowCount)
                If m_RowCount = 1 Then
                    strRestType = AltStrutIdSide
                    rStrut = m_AltStrutData
                Else
                    strRestType = StrutType
                    rStrut = m_StrutData
                End If

                ' The strut type code chooses the member. An SS gap that is a brace level gets an
                ' angle strut from the DbIdent strut data instead of a sag bar. SR always gets an
                ' angle strut, and ST creates nothing. SV and SW get VCR or WCP struts with the
                ' eaves flag False.
                Select Case strRestType
                    Case "SS"
                        If m_IsDiagonalBrace(m_RailCount, RowsCount) = True Then
                            Me.CreateSideRailAngleStrut(cummulativeDistance, m_DBStrutData, True)
                        Else
                            Me.CreateSideRailSagBar(cummulativeDistance, rStrut, dleft, dright)
                        End If
                    Case "SR"
                        Me.CreateSideRailAngleStrut(cummulativeDistance, rStrut, False)
                    Case "ST"
                    Case "SV"
                        Me.CreateSideRailVCRStrut(cummulativeDistance, rStrut, False)
                    Case "SW"
                        Me.CreateSideRailWCPStrut(cummulativeDistance, rStrut, False)
                End Select
            Next

            m_StrutStaggerFact = m_StrutStaggerFact * -1

        Next

        ' strRestType still holds the type of the last strut line handled. An SS type with a
        ' braced top gap flips the sign once more before the eaves-level members are made.
        If strRestType = "SS" AndAlso Me.m_IsDiagonalBrace(Me.NumberOfRails - 2, RowsCount) = True Then
            m_StrutStaggerFact = m_StrutStaggerFact * -1
        End If

        ' Eaves-level members are made on the top rail index, one above the last gap handled in
        ' the loops.
        m_RailCount = Me.NumberOfRails - 1

        If Me.IsEavesBeam = True AndAlso Me.EavesHangerStrut = True Then


            cummulativeDistance = 0

            For m_RowCount = 0 To RowsCount - 1

                cummulativeDistance += Me.m_SettingOut(m_RowCount)

                If m_RowCount = 1 Then
                    strRestType = AltStrutIdSide
                    rStrut = m_AltStrutData
                Else
                    strRestType = StrutType
                    rStrut = m_StrutData
                End If

                ' SS and SR lines get an eaves hanger unless isEvalSideRail is set. SV and SW
                ' lines get their strut with the eaves flag True, and other types create nothing
                ' here.
                Select Case strRestType
                    Case "SS", "SR"
                        If isEvalSideRail <> True Then
                            CreageZenreNiaEavesHanger(cummulativeDistance, strRestType)
                        End If
                    Case "SV"
                        Me.CreateSideRailVCRStrut(cummulativeDistance, rStrut, True)
                    Case "SW"
                        Me.CreateSideRailWCPStrut(cummulativeDistance, rStrut, True)
                End Select
            Next

        End If

        ' Rebuilt in ascending gap order, counted from 1 with a trailing comma, using only the
        ' rail-level column. Tokens outside 1 to NumberOfRails-1 drop out, so "8,2,6," with 9
        ' rails becomes "2,6,8,".
        strDiagonalBraceRailLevels = ""
        For m_RailCount = 0 To Me.NumberOfRails - 2
            If m_IsDiagonalBrace(m_RailCount, RowsCount) = True Then
                strDiagonalBraceRailLevels = strDiagonalBraceRailLevels & (m_RailCount + 1).ToString & ","
            End If
        Next
        Me.DiagonalBraceRailLevels = strDiagonalBraceRailLevels

    End Sub
#End Region

End Class
