' Generates a mezzanine floor inside a rectangular structural box: a row of cold-rolled floor
' beams across the box, laid back to back in pairs, and optionally tie rods between the beams of
' each pair with matching holes drilled in the beams. Query picks two points and stores the box as
' the joint's only input. CreateObjects then runs a fixed chain. ReadFromSupportTables fills the
' profile and tie fields from ODBC support tables, CalcAndSetCS builds m_StructCs at a box corner,
' CreateFloorBeams places the beams, and CreateTies places ties and holes through CalcTieLength,
' CreateTiesForOnePair and CreateHoles. Each step reads member fields set by the earlier ones, so
' the order cannot change. All beams go into m_OutputObjs before any tie or hole, which lets later
' steps fetch beam number n as m_OutputObjs.Item(n).
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

''' <summary>
''' Derived rules pass a floor type to New; oversail, direct fix and inset floors differ in template
''' table, in which properties the template shows, and in how the vertical and sideways beam offsets
''' are worked out.
''' </summary>
Public MustInherit Class MezzFloor
    Inherits ASRuleBase

#Region " Constants "
    'Common Published Joint properties
    Private Const RULE_FIRST_VERSION As Integer = 10
    ''' <summary>
    ''' Version tag for properties added later than RULE_FIRST_VERSION: FirstBeamOrientation,
    ''' OddBeamOrientation and FloorType are registered with it.
    ''' </summary>
    Private Const CURRENT_RULE_VERSION As Integer = 11

    ''' <summary>
    ''' Defaults table searched for its "Default" row by ReadNonPersistentDefaults.
    ''' </summary>
    Private Const DEFAULT_TABLE_NAME As String = "UK2_DFT_MezzanineFloor"

    ''' <summary>
    ''' One template table per floor type; New and SetRequiredType pick among these three by the
    ''' same mapping.
    ''' </summary>
    Protected Const OVERSAIL_TPT_NAME As String = "UK2_TPT_MezzFloorOverSail_New"
    Protected Const DIRECT_TPT_NAME As String = "UK2_TPT_MezzFloorDirectFix_New"
    Protected Const INSET_TPT_NAME As String = "UK2_TPT_MezzFloorInset_New"

    ''' <summary>
    ''' Master beam table, searched on column 0 by the beam profile name; its column 4 value keys
    ''' the standards table.
    ''' </summary>
    Friend Const SUPPRT_TBL_MASTER_ENTRY As String = "UK_SPT_MezzanineFloor"
    ''' <summary>
    ''' Standards table, searched on column 1 with the master row's column 4, giving tie position,
    ''' tie type text, section, manufacturer, projection, hole data and the standard rod lengths.
    ''' </summary>
    Friend Const SUPPRT_TBL_STANDARDS As String = "UK_SPT_MezzFloorStandards_New"
    ''' <summary>
    ''' Tie types table: column 3 is the tie section, column 4 the manufacturer, column 5 the tie
    ''' type text that is matched against the TieType property.
    ''' </summary>
    Friend Const TIE_TYPES_TBL As String = "UK_CMB_AntiSagRodType_Mezz"
    ''' <summary>
    ''' The text "None" serves several purposes: the TiePositions value that skips ties and holes,
    ''' the manufacturer value that turns ties off, an OddTiePosition case, and the name given to
    ''' the hole role.
    ''' </summary>
    Protected Const MODEL_ROLE_HOLES As String = "None"
    Protected Const SUPPORT_TBL_INSET_CHECK As String = "UK_SPT_CRFB_InsetSingDoub"
    Protected Const SUPPORT_TBL_INSET_MASTER As String = "UK_SPT_CRFB_Master_InsetCB"
    Protected Const SUPPORT_TBL_INSET_STD As String = "UK_SPT_CRFB_StdCleats_InsetCB"

    'Helper Constants
    Private Const ADD_VERTEX_NO As Integer = 0  '0= no add, 1 = add x, 2 = add y, 3 = add x + y
    ''' <summary>
    ''' Depth passed to CreateStructuralBox in Query.
    ''' </summary>
    Private Const BOX_DEPTH As Double = 123.5

    'Calculated Joint properties
    Friend Const JS_STRUCTBOX_CHANGED_BY_DLG As String = "StructBoxChangedByDlg"
    ''' <summary>
    ''' Written by CreateFloorBeams: 1 when the last beam has no partner and gets its own odd tie.
    ''' </summary>
    Friend Const JS_ODD_TIE_EXISTS As String = "OddTieExists"
    Friend Const JS_MODEL_ROLE_FLOOR_BEAM As String = "ModelRoleFloorBeam"
    Friend Const JS_MODEL_ROLE_TIE As String = "ModelRoleTie"

    'Floor Tab 
    Friend Const J1_STRUCTBOX_LENGTH As String = "StructBoxLength"
    ''' <summary>
    ''' StructBoxLength maps to the box's Width and StructBoxWidth to its Height, both in Query and
    ''' in CreateObjects.
    ''' </summary>
    Friend Const J1_STRUCTBOX_WIDTH As String = "StructBoxWidth"
    Friend Const J1_BEAM_PROFILE As String = "BeamProfile"
    ''' <summary>
    ''' 0 keeps length and width as they are; any other value swaps them in CalcAndSetCS and
    ''' reverses the tie direction in CreateTies.
    ''' </summary>
    Friend Const J1_ORIENTATION As String = "Orientation"
    Friend Const J1_SO_FROM_OTHER_END As String = "SOFromOtherEnd"
    Friend Const J1_VERTICAL_OFFSET_TYPE As String = "VerticalOffsetType"
    Friend Const J1_VERTICAL_OFFSET As String = "VerticalOffset"
    ''' <summary>
    ''' 1 makes the first beam a lone reversed beam ahead of the first pair; 0 makes it the first
    ''' beam of the first pair.
    ''' </summary>
    Friend Const J1_FIRSTFLOOR_BEAM_ORIENTATION As String = "FirstBeamOrientation"
    ''' <summary>
    ''' When an odd last beam exists and this is 0, CreateFloorBeams mirrors that beam's
    ''' cross-section and flips its offset.
    ''' </summary>
    Friend Const J1_LASTFLOOR_BEAM_ORIENTATION As String = "OddBeamOrientation"

    'Parameters Tab
    Friend Const J2_START_GAP As String = "StartGap"
    ''' <summary>
    ''' Spacing from the first beam to the second; the later pairs use CentersOfPairs within a pair
    ''' and CenBTWpairs between pairs.
    ''' </summary>
    Friend Const J2_START_CENTRES As String = "StartCentres"
    Friend Const J2_CENTERS_OF_PAIRS As String = "CentersOfPairs"
    Friend Const J2_CENTER_BETWEEN_PAIRS As String = "CenBTWpairs"
    ''' <summary>
    ''' When 1, CreateObjects sets the effective gap between pairs equal to CentersOfPairs.
    ''' </summary>
    Friend Const J2_IS_EQUISPACED As String = "IsEquispaced"
    Friend Const J2_END_GAP As String = "EndGap"

    'Tie Set out tab
    Friend Const J3_TIE_POSITIONS As String = "TiePositions"
    ''' <summary>
    ''' User setouts are successive distances along a span, not positions from its start; CreateTies
    ''' accepts each only while the running total stays under the span length.
    ''' </summary>
    Friend Const J3_TIE_SETOUT_1_USER_DEFINED As String = "Setout1-UD"
    Friend Const J3_TIE_SETOUT_2_USER_DEFINED As String = "Setout2-UD"
    Friend Const J3_TIE_SETOUT_3_USER_DEFINED As String = "Setout3-UD"
    Friend Const J3_NO_OF_CONTINUOUS_SPANS As String = "NoOfContSpans"

    'Tie type tab
    Friend Const J4_TIE_TYPE As String = "TieType"
    Friend Const J4_TIE_LENGTH_TYPE As String = "ThreadedRodLenType"
    ''' <summary>
    ''' One of "Offset", "Staggered", "TopHoles" or "None", deciding where the odd ties at the lone
    ''' first beam and the odd last beam go.
    ''' </summary>
    Friend Const J4_ODD_TIE_POSITION As String = "OddTiePosition"
    Friend Const J4_ODD_BEAM_TIE_OFFSET As String = "SingleBeamTieOffset"
    Friend Const J4_ODD_TIE_PLACEMENT As String = "PlacementOfOddTie"
    Friend Const J3_ADJUST_EQUQL_CLEAT_HOLES As String = "AdjEqCleatHoles"
    Friend Const J4_CREATE_TIES As String = "CreateTies"
    Friend Const J4_TIE_USER_LENGTH As String = "TieUserLen"
    Friend Const J4_TIE_USER_PROJECTION As String = "TieUserProj"

    'Overridden Property string
    Friend Const JO_STRUCTBOX_LENGTH_OVER As String = "StructBoxLengthOver"
    ''' <summary>
    ''' The Over properties are Dynamic and are recomputed on every build from the user properties
    ''' and the tables; the creation code reads these effective values, not the user ones.
    ''' </summary>
    Friend Const JO_STRUCTBOX_WIDTH_OVER As String = "StructBoxWidthOver"
    Friend Const JO_VERTICAL_OFFSET_OVER As String = "VerticalOffsetOver"
    Friend Const JO_CENTER_BETWEEN_PAIRS_OVER As String = "CenBTWpairsOver"
    Friend Const JO_NO_OF_CONTINUOUS_SPANS_OVER As String = "NoOfContSpansOver"
    Friend Const JO_CREATE_TIES_OVER As String = "CreateTiesOver"
    Friend Const JO_TIE_LENGTH_TYPE_OVER As String = "ThreadedRodLenTypeOver"

    'Hidden properties
    Protected Const JD_BEAM_MATERIAL As String = "BeamMaterial"
    ''' <summary>
    ''' Hidden material and coating texts copied onto every floor beam and every tie that is
    ''' created.
    ''' </summary>
    Protected Const JD_TIE_MATERIAL As String = "TieMaterial"
    Protected Const JD_BEAM_COATING As String = "BeamCoating"
    Protected Const JD_TIE_COATING As String = "TieCoating"
#End Region

#Region " Local Variables "
    'Support tables info
    Private m_BeamSectionCls As String
    ''' <summary>
    ''' Columns of the master row and of the profile; m_BeamOffset is derived from
    ''' m_BeamOffsetFactor and the profile width in ReadFromSupportTables.
    ''' </summary>
    Private m_BeamSectionName As String
    Private m_HolePositionOffset As Double = 0
    ''' <summary>
    ''' Number of hole rows across the beam depth; with more than one, m_CenterToCenter is their
    ''' spacing.
    ''' </summary>
    Private m_NoOfHoles As Integer = 0
    Private m_CenterToCenter As Double = 0
    ''' <summary>
    ''' Sideways offset applied to each beam as BeamOffsetX; it is set as a negative value, so the
    ''' code subtracts it to add its size.
    ''' </summary>
    Private m_BeamOffset As Double = 0
    Private m_BeamOffsetFactor As Double = 0
    Private m_BeamThick As Double = 0
    Private m_TiePosition As String
    Private m_TieTypeNameText As String
    Private m_TieSectionName As String
    Private m_TieManufacturer As String
    ''' <summary>
    ''' Projection of a standard tie past the beam on each side, from the standards table, used by
    ''' the "Standard Length" tie calculation.
    ''' </summary>
    Private m_TieProjection As Double
    Private m_HoleDia As Double
    Private m_HoleShape As String
    Private m_OddTieAllowForTopHoles As Boolean = False
    ''' <summary>
    ''' Candidate rod lengths in table order; CalcTieLength takes the first one longer than the
    ''' computed length.
    ''' </summary>
    Private m_StdRodLengths() As Double

    'Helper variables
    Private m_NoOfPair As Integer = 0           'in a full span
    ''' <summary>
    ''' Profile depth and width from the profile library; depth sets the oversail and direct-fix CS
    ''' height and the tie height.
    ''' </summary>
    Private m_BeamHeight As Double = 0
    Private m_BeamWidth As Double = 0
    ''' <summary>
    ''' Distance by which CalcAndSetCS raises the beam CS origin along Z from the box corner.
    ''' </summary>
    Private m_MoveCSaboutZ As Double = 0
    ''' <summary>
    ''' Built by CalcAndSetCS for the beams; CreateTies later moves its origin onto the tie line and
    ''' reuses its axes for ties and holes.
    ''' </summary>
    Private m_StructCs As DSCGEOMCOMLib.CS3d
    Private m_BoxInput As AstSTEELAUTOMATIONLib.StructuralBox = Nothing
    ''' <summary>
    ''' Collects everything the rule creates; beams occupy the first slots in creation order, so a
    ''' beam index doubles as an output index.
    ''' </summary>
    Private m_OutputObjs As AstSTEELAUTOMATIONLib.AstObjectsArr
    Private m_OddTieExists As Boolean = False
    ''' <summary>
    ''' Effective box width divided by the number of continuous spans.
    ''' </summary>
    Private m_SpanLength As Double
    ''' <summary>
    ''' Four slots: the first three are successive steps from the span start to each tie (0 means no
    ''' tie), the last is the remaining step to the span end.
    ''' </summary>
    Private m_TiesDistances(3) As Double
    Private m_TieRole As AstSTEELAUTOMATIONLib.Role
    ''' <summary>
    ''' Suffix for tie role names; reset to 1 at the start of CreateTies so role names restart at
    ''' "#1" on every build.
    ''' </summary>
    Private m_TieRoleIncr As Integer = 1
    Private m_HoleRole As AstSTEELAUTOMATIONLib.Role
    Private m_TieLength As Double = 0
    ''' <summary>
    ''' Direction in which ties are stepped along a span: the CS Y axis, reversed when the
    ''' orientation is not 0.
    ''' </summary>
    Private m_TieYDirection As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass
    Private m_HoleOrgZOffset As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass
    ''' <summary>
    ''' Number of hole columns in each hole pattern: 1, or 2 when odd ties are staggered.
    ''' </summary>
    Private m_NoOfHolesXdir As Integer = 1
    ''' <summary>
    ''' Count of floor beams, used by CreateTiesForOnePair to avoid drilling past the last one.
    ''' </summary>
    Private m_TotalNoOfBeam As Integer
    ''' <summary>
    ''' Half the odd-beam tie offset along the tie direction when odd ties are staggered, with its
    ''' sign flipped after each pair; zero otherwise.
    ''' </summary>
    Private m_vStaggered As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass
    ''' <summary>
    ''' Spacing of the last two beams when a shortened last bay was filled; 0 when none was.
    ''' </summary>
    Private m_CenterDistLastTwoFB As Double = 0
    ''' <summary>
    ''' Box vertex numbers used by CalcAndSetCS for the CS origin and the ends of its X and Y axes.
    ''' </summary>
    Private m_OriginVertex As Integer = 0
    Private m_XDirVertex As Integer = 1
    Private m_YDirVertex As Integer = 3
#End Region

#Region " Public "
    ''' <summary>
    ''' The order matches the integers 0, 1 and 2 stored in the "FloorType" property.
    ''' </summary>
    Public Enum eMezzanineFloorTypes As Integer
        kMezzOverSail
        kMezzDirect
        kMezzInset
    End Enum

    ''' <summary>
    ''' Stored as an integer joint property; any value other than 0 or 1 reads back as inset, and
    ''' the setter writes inset for any value it does not recognise.
    ''' </summary>
    Public Property FloorType() As eMezzanineFloorTypes
        Get
            Select Case CType(Me("FloorType").Value, Integer)
                Case 0
                    Return eMezzanineFloorTypes.kMezzOverSail
                Case 1
                    Return eMezzanineFloorTypes.kMezzDirect
                Case 2
                    Return eMezzanineFloorTypes.kMezzInset
                Case Else
                    Return eMezzanineFloorTypes.kMezzInset
            End Select

        End Get
        Set(ByVal Value As eMezzanineFloorTypes)
            Select Case Value
                Case eMezzanineFloorTypes.kMezzOverSail
                    Me("FloorType").Value = 0
                Case eMezzanineFloorTypes.kMezzDirect
                    Me("FloorType").Value = 1
                Case eMezzanineFloorTypes.kMezzInset
                    Me("FloorType").Value = 2
                Case Else
                    Me("FloorType").Value = 2
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Adds every joint property, which must happen before any is read or written; the floor type
    ''' only decides the template and how four properties are registered. Any failure is shown in a
    ''' message box and turned into CancelRuleException, which cancels the rule.
    ''' </summary>
    Public Sub New(ByVal curFloorType As eMezzanineFloorTypes)
        Try
            'Set up template table name.
            Select Case curFloorType
                ' Each case adds the same four properties with the same defaults; they differ only
                ' in the optional trailing arguments.
                Case eMezzanineFloorTypes.kMezzOverSail
                    TemplateTableName = OVERSAIL_TPT_NAME
                    MyBase.JointProperties.Add(J1_VERTICAL_OFFSET_TYPE, "Standard", ePersistency.Persistent, RULE_FIRST_VERSION)
                    MyBase.JointProperties.Add(J1_VERTICAL_OFFSET, 0.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NumericValidation())
                    MyBase.JointProperties.Add(J3_NO_OF_CONTINUOUS_SPANS, 1, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation())
                    MyBase.JointProperties.Add(J3_ADJUST_EQUQL_CLEAT_HOLES, 1, ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, True, False) 'not in template

                Case eMezzanineFloorTypes.kMezzDirect
                    TemplateTableName = DIRECT_TPT_NAME
                    MyBase.JointProperties.Add(J1_VERTICAL_OFFSET_TYPE, "Standard", ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, True, False)      'not in template
                    MyBase.JointProperties.Add(J1_VERTICAL_OFFSET, 0.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NumericValidation(), True, False)                                                            'not in template
                    MyBase.JointProperties.Add(J3_NO_OF_CONTINUOUS_SPANS, 1, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation())
                    MyBase.JointProperties.Add(J3_ADJUST_EQUQL_CLEAT_HOLES, 1, ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, True, False) 'not in template

                Case eMezzanineFloorTypes.kMezzInset
                    TemplateTableName = INSET_TPT_NAME
                    MyBase.JointProperties.Add(J1_VERTICAL_OFFSET_TYPE, "Standard", ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, True, False)      'not in template
                    MyBase.JointProperties.Add(J1_VERTICAL_OFFSET, 0.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NumericValidation())
                    MyBase.JointProperties.Add(J3_NO_OF_CONTINUOUS_SPANS, 1, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation(), True, False)                                                        'not in template
                    MyBase.JointProperties.Add(J3_ADJUST_EQUQL_CLEAT_HOLES, 1, ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, True, True) 'not in template

            End Select

            ' Set after the type-dependent properties and before the shared ones.
            Version = CURRENT_RULE_VERSION
            DefaultsTableName = DEFAULT_TABLE_NAME

            'Calculated Joint properties
            MyBase.JointProperties.Add(JS_STRUCTBOX_CHANGED_BY_DLG, 0, ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, False, False)
            ' Both calculated flags start at 0; CreateObjects resets the box flag and
            ' CreateFloorBeams sets the odd-tie flag on each build.
            MyBase.JointProperties.Add(JS_ODD_TIE_EXISTS, 0, ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, False, False)
            MyBase.JointProperties.Add(JS_MODEL_ROLE_FLOOR_BEAM, "Cold_Rolled_Floorbeam", ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, True, False)
            MyBase.JointProperties.Add(JS_MODEL_ROLE_TIE, "Cold_Rolled_Tie", ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, True, False)

            'Floor Tab 
            MyBase.JointProperties.Add(J1_STRUCTBOX_LENGTH, 0.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation, False, False)
            ' Filled by Query from the two picked points and then kept in step with the box in
            ' CreateObjects.
            MyBase.JointProperties.Add(J1_STRUCTBOX_WIDTH, 0.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation, False, False)
            MyBase.JointProperties.Add(J1_BEAM_PROFILE, "MINELIA C16032", ePersistency.Persistent, RULE_FIRST_VERSION)
            MyBase.JointProperties.Add(J1_ORIENTATION, 0, ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, False, False)
            MyBase.JointProperties.Add(J1_SO_FROM_OTHER_END, 0, ePersistency.Persistent, RULE_FIRST_VERSION, Nothing, False, False)
            ' Registered with the later version, unlike the properties around it.
            MyBase.JointProperties.Add(J1_FIRSTFLOOR_BEAM_ORIENTATION, 0, ePersistency.Persistent, CURRENT_RULE_VERSION, Nothing, False, False)
            MyBase.JointProperties.Add(J1_LASTFLOOR_BEAM_ORIENTATION, 0, ePersistency.Persistent, CURRENT_RULE_VERSION, Nothing, False, False)

            'Parameters tab
            MyBase.JointProperties.Add(J2_START_GAP, 50.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                Nothing)
            ' Defaults place the first beam 50 from the box edge, the second 500 further on, and
            ' space the following beams 600 apart.
            MyBase.JointProperties.Add(J2_START_CENTRES, 500.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation)
            MyBase.JointProperties.Add(J2_CENTERS_OF_PAIRS, 600.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                 New NonNegativeValidation)
            MyBase.JointProperties.Add(J2_CENTER_BETWEEN_PAIRS, 600.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation)
            MyBase.JointProperties.Add(J2_IS_EQUISPACED, 0, ePersistency.Persistent, RULE_FIRST_VERSION) '0 is not equispacing and 1 is equispacing
            MyBase.JointProperties.Add(J2_END_GAP, 0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                Nothing)

            'Tie Set out tab
            MyBase.JointProperties.Add(J3_TIE_POSITIONS, MODEL_ROLE_HOLES, ePersistency.Persistent, RULE_FIRST_VERSION)
            ' Three user setouts, all 0 by default, which leaves every tie slot empty unless the
            ' user enters values.
            MyBase.JointProperties.Add(J3_TIE_SETOUT_1_USER_DEFINED, 0.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation)
            MyBase.JointProperties.Add(J3_TIE_SETOUT_2_USER_DEFINED, 0.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation)
            MyBase.JointProperties.Add(J3_TIE_SETOUT_3_USER_DEFINED, 0.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation)

            'Tie type tab
            MyBase.JointProperties.Add(J4_TIE_TYPE, "Standard", ePersistency.Persistent, RULE_FIRST_VERSION)
            ' "Standard Length" selects the rounded-up standard rod lengths in CalcTieLength;
            ' ReadFromSupportTables may force the effective value to "Strut".
            MyBase.JointProperties.Add(J4_TIE_LENGTH_TYPE, "Standard Length", ePersistency.Persistent, RULE_FIRST_VERSION)
            MyBase.JointProperties.Add(J4_ODD_TIE_POSITION, MODEL_ROLE_HOLES, ePersistency.Persistent, RULE_FIRST_VERSION)
            MyBase.JointProperties.Add(J4_ODD_BEAM_TIE_OFFSET, 100.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation)
            MyBase.JointProperties.Add(J4_ODD_TIE_PLACEMENT, "Left", ePersistency.Persistent, RULE_FIRST_VERSION)
            ' 1 lets ties be created; holes are drilled whatever this holds.
            MyBase.JointProperties.Add(J4_CREATE_TIES, 1, ePersistency.Persistent, RULE_FIRST_VERSION)
            ' Tie length used as is when the length type is "User Length", and projection used
            ' when it is "User Projection".
            MyBase.JointProperties.Add(J4_TIE_USER_LENGTH, 500.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation)
            MyBase.JointProperties.Add(J4_TIE_USER_PROJECTION, 25.0, ePersistency.Persistent, RULE_FIRST_VERSION, _
                                                New NonNegativeValidation)

            '----Overridden property string
            MyBase.JointProperties.Add(JO_STRUCTBOX_LENGTH_OVER, 0.0, ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, False, False)
            ' The Over values are placeholders until ReadFromSupportTables, CalcAndSetCS and
            ' CreateObjects recompute them.
            MyBase.JointProperties.Add(JO_STRUCTBOX_WIDTH_OVER, 0.0, ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, False, False)
            MyBase.JointProperties.Add(JO_VERTICAL_OFFSET_OVER, 0.0, ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, False, False)
            MyBase.JointProperties.Add(JO_CENTER_BETWEEN_PAIRS_OVER, 500.0, ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, False, False)
            MyBase.JointProperties.Add(JO_NO_OF_CONTINUOUS_SPANS_OVER, 1, ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, False, False)
            MyBase.JointProperties.Add(JO_TIE_LENGTH_TYPE_OVER, MODEL_ROLE_HOLES, ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, False, False)
            MyBase.JointProperties.Add(JO_CREATE_TIES_OVER, 0, ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, False, False)

            '-----Hidden properties
            MyBase.JointProperties.Add(JD_BEAM_MATERIAL, "-", ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, True, False)
            ' "-" is the default material and coating text handed to created beams and ties.
            MyBase.JointProperties.Add(JD_TIE_MATERIAL, "-", ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, True, False)
            MyBase.JointProperties.Add(JD_BEAM_COATING, "-", ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, True, False)
            MyBase.JointProperties.Add(JD_TIE_COATING, "-", ePersistency.Dynamic, RULE_FIRST_VERSION, _
                                                 Nothing, True, False)
            ' Added last so that the FloorType setter below finds the property to write into.
            MyBase.JointProperties.Add("FloorType", 2, ePersistency.Persistent, CURRENT_RULE_VERSION, _
                                                 Nothing, False, False)

            ' Runs through the property setter, which stores 0, 1 or 2.
            FloorType = curFloorType

        Catch ex As Exception
            ' The message is shown before cancelling so the user sees the cause.
            MsgBox(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Asks for two opposite corners, flattens the second onto the plane through the first that is
    ''' normal to the UCS Z axis, and builds a structural box whose origin is the corner with the
    ''' smallest X and Y in that UCS. The box becomes the joint's only input object, which
    ''' CreateObjects reads as InputObjects(0).
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        Try
            ' The base query runs first, before any point is asked for.
            MyBase.Query(pAstUI)

            ' Container for the input objects handed to the joint at the end.
            Dim outputs As AstSTEELAUTOMATIONLib.AstObjectsArr = ThisJoint.CreateObjectsArray
            Dim StructCs As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass
            StructCs = ThisJoint.GetUCS()

            Dim structBox As AstSTEELAUTOMATIONLib.StructuralBox
            Dim errRet As AstSTEELAUTOMATIONLib.eUIErrorCodes

            'For the starting point, we don't really care if the Z component is beyond the LCS.
            'We'll flatten it for now.

            'Acquire starting point.
            Dim Pt1, pt2 As DSCGEOMCOMLib.Point3d
            ' The first point is picked free of any base point.
            Pt1 = New DSCGEOMCOMLib.Point3dClass
            errRet = Nothing
            Pt1 = pAstUI.AcquirePoint(False, Pt1, False, True, 83031, errRet)

            pt2 = New DSCGEOMCOMLib.Point3dClass
            errRet = 0
            ' The second point is picked relative to the first one.
            pt2 = pAstUI.AcquirePoint(True, Pt1, True, True, 83032, errRet)

            'Set up origin.
            StructCs.Origin = Pt1

            'Project the point that was input onto the XY plane.
            Dim pPlane As New DSCGEOMCOMLib.plane
            ' Projecting onto this plane makes the box size come only from the in-plane offset
            ' between the points, whatever the height of the second pick.
            pPlane.CreateFromPointAndNormal(Pt1, StructCs.ZAxis)
            pt2.orthoProject(pPlane)

            'Find the vector between the points and transform into panel CS.  
            Dim vPlaneWidthLen As New DSCGEOMCOMLib.Vector3d
            vPlaneWidthLen = pt2.Subtract(Pt1)
            ' Applying the inverse matrix expresses the offset in UCS axes, so its x and y give
            ' the length and width.
            vPlaneWidthLen.TransformBy(StructCs.Matrix3d.Inverse)

            'The Second point can either extend beyond the origin in negative X or Y,
            'And Z could extend in positive or negative.  Check and modify the 
            'LCS accordingly.

            'Check for negative x.
            Dim vToOrigin As New DSCGEOMCOMLib.Vector3d
            ' A pick to the left of the first point moves the origin back by that amount so the
            ' box still starts at its minimum corner; for example, a second point at (-2000, 3000)
            ' moves the origin 2000 back in X and gives length 2000 and width 3000.
            If vPlaneWidthLen.x < 0 Then

                'Find the translation vector and translate the CS.  
                vToOrigin.x = vPlaneWidthLen.x
                vToOrigin.y = 0
                vToOrigin.z = 0

                StructCs.TranslateCS(vToOrigin)

            End If

            'Check for negative y
            If vPlaneWidthLen.y < 0 Then

                'Find the translation vector and translate the CS.  
                vToOrigin.x = 0
                ' The same correction along Y for a pick below the first point.
                vToOrigin.y = vPlaneWidthLen.y
                vToOrigin.z = 0

                StructCs.TranslateCS(vToOrigin)

            End If

            ' Absolute values because the origin was already moved to the minimum corner.
            Me.Item(J1_STRUCTBOX_WIDTH).Value = Math.Abs(vPlaneWidthLen.y)
            Me.Item(J1_STRUCTBOX_LENGTH).Value = Math.Abs(vPlaneWidthLen.x)

            ' The half turn about X reverses the Y and Z axes; the following shift by minus the
            ' width along the new Y puts the origin on the far Y edge, so the box still covers the
            ' picked rectangle.
            StructCs.RotateCSAroundX(Math.PI)
            vToOrigin.x = 0
            vToOrigin.y = 0 - Me.Item(J1_STRUCTBOX_WIDTH).Value
            vToOrigin.z = 0
            StructCs.TranslateCS(vToOrigin)

            ' Box width and height are given as StructBoxLength and StructBoxWidth, the same
            ' mapping CreateObjects reads back.
            structBox = ThisJoint.CreateStructuralBox(StructCs, BOX_DEPTH, Me.Item(J1_STRUCTBOX_LENGTH).Value, _
                    Me.Item(J1_STRUCTBOX_WIDTH).Value) 'z-dir is same as vertical dir
            outputs.[Add](structBox)

            ' Replaces the joint's inputs with the box alone.
            ThisJoint.InputObjects = outputs

        Catch ex As Exception
            GeneralHelpers.AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole floor: syncs the box with the size properties, normalises the profile
    ''' name, reads the tables, builds the CS, then creates beams and, unless tie positions is
    ''' "None", ties and holes. The created objects and the properties are saved back to the joint.
    ''' Any error is written to the command prompt and turned into CancelRuleException.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        Try
            ' The base class runs its own creation step before the floor is built.
            MyBase.CreateObjects()
            Dim struct_box As StructuralBox
            Dim strBeamProf As String
            Dim iStart As Integer

            ' The structural box from Query is expected as the first input object.
            struct_box = CType(ThisJoint.InputObjects(0), StructuralBox)
            m_BoxInput = struct_box             'for use by other functions

            ' With the flag at 0 the box is the source of truth, so a box stretched in the model
            ' updates the properties; otherwise the values set by a dialog or script resize the
            ' box.
            If (Me.Item(JS_STRUCTBOX_CHANGED_BY_DLG).Value = 0) Then
                Me.Item(J1_STRUCTBOX_WIDTH).Value = struct_box.Height
                Me.Item(J1_STRUCTBOX_LENGTH).Value = struct_box.Width

            Else
                'If box changed from script or dlg, set up box width and length
                ThisJoint.InputObjects(0).Height = Me.Item(J1_STRUCTBOX_WIDTH).Value
                ThisJoint.InputObjects(0).width = Me.Item(J1_STRUCTBOX_LENGTH).Value
                ' Reset so the next rebuild reads the size from the box again.
                Me(JS_STRUCTBOX_CHANGED_BY_DLG).Value = 0

            End If


            'Trimming out the addon part of Beam Profile
            strBeamProf = Me.Item(J1_BEAM_PROFILE).Value
            ' A profile value may carry extra text before a marker; only the text after the
            ' five-character marker is kept. A marker at position 0 is left in place, since only
            ' positions above 0 are cut.
            iStart = strBeamProf.IndexOf("#@§@#")
            If iStart > 0 Then
                Me.Item(J1_BEAM_PROFILE).Value = strBeamProf.Substring(iStart + 5)
            End If

            ' Must run first: everything after depends on the profile, offset and tie fields it
            ' fills.
            ReadFromSupportTables()

            ' Needs m_MoveCSaboutZ from ReadFromSupportTables and m_BoxInput from above.
            CalcAndSetCS()
            ' A fresh array, so beams are its first entries and their indexes start at 0.
            m_OutputObjs = ThisJoint.CreateObjectsArray()

            ' Sets the effective gap between pairs that both CreateFloorBeams and CreateTies read.
            If CBool(Me(J2_IS_EQUISPACED).Value = 1) Then
                Me.Item(JO_CENTER_BETWEEN_PAIRS_OVER).Value = Me.Item(J2_CENTERS_OF_PAIRS).Value
            Else
                Me.Item(JO_CENTER_BETWEEN_PAIRS_OVER).Value = Me.Item(J2_CENTER_BETWEEN_PAIRS).Value
            End If

            ' Must precede CreateTies, which relies on m_NoOfPair, m_OddTieExists, m_TotalNoOfBeam
            ' and m_CenterDistLastTwoFB set here.
            CreateFloorBeams()

            ' With tie positions "None" no ties and no holes are made at all.
            If Not CBool(Me.Item(J3_TIE_POSITIONS).Value = MODEL_ROLE_HOLES) Then _
                CreateTies()

            ' Hands over beams, holes and ties in one array.
            ThisJoint.CreatedObjects = m_OutputObjs
            ThisJoint.SaveData(Me)

            ' Refreshes any open dialog pages with the values computed during this build.
            Dialogs.UpdateDisplays()

        Catch ex As Exception
            GeneralHelpers.AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, _
                                                         ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            ' Picks the title prompt and the first-page bitmap for the floor type; values outside
            ' the three cases leave both unchanged.
            Select Case FloorType
                Case eMezzanineFloorTypes.kMezzDirect
                    ApplicationPrompt = 83225
                    Dialogs.FirstPageBitmap = 20432
                Case eMezzanineFloorTypes.kMezzInset
                    ApplicationPrompt = 83246
                    Dialogs.FirstPageBitmap = 20437
                Case eMezzanineFloorTypes.kMezzOverSail
                    ApplicationPrompt = 83247
                    Dialogs.FirstPageBitmap = 20442
            End Select

            Dialogs.MainTitle = ApplicationPrompt

            ' Four pages in a fixed order, each with its own title value.
            Dialogs.Add(New Floor, 83216)
            Dialogs.Add(New Parameters, 83401)
            Dialogs.Add(New TieSetOut, 83217)
            Dialogs.Add(New TieType, 83218)

            ' The base class is called after the pages are added.
            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch ex As Exception
            GeneralHelpers.AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Always reports the same feature name and returns True.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean

        FeatureName = "HSConnections"
        Return True

    End Function
#End Region

#Region " Private "
    ''' <summary>
    ''' Reads the master row for the beam profile, the standards row it points to and, if found, the
    ''' tie types row. From them it fills the profile, offset, hole and tie fields and sets the
    ''' effective vertical offset, span count, create-ties flag and tie length type. A profile
    ''' missing from the master table cancels the rule.
    ''' </summary>
    Private Sub ReadFromSupportTables()
        '---tables
        Dim table As New DSCODBCCOMLib.OdbcTable
        Dim SearchKey As Object
        Dim StandardSearchKey As Object

        '---read from Master beam table
        table.SetCurrent(SUPPRT_TBL_MASTER_ENTRY)
        ' Column 0 of the master table is matched against the beam profile name.
        table.AddSearchCriteria(0, Me.Item(J1_BEAM_PROFILE).Value)
        SearchKey = table.Search()
        ' A search key of "-1" means no row matched.
        If CType(SearchKey.ToString, String) = "-1" Then
            Throw New CancelRuleException
        End If
        table.SetCurrentKey(SearchKey)
        ' Master columns used: 0 section name, 2 section class, 3 thickness, 5 hole position
        ' offset, 6 hole rows, 7 row spacing, 12 beam offset factor; later 4, 8, 9, 10 and 11.
        m_BeamSectionCls = CType(table.GetAt(2), String)
        m_BeamSectionName = CType(table.GetAt(0), String)
        m_BeamThick = CType(table.GetAt(3), Double)
        m_HolePositionOffset = CType(table.GetAt(5), Double)
        m_NoOfHoles = CType(table.GetAt(6), Integer)
        m_CenterToCenter = CType(table.GetAt(7), Double)
        m_BeamOffsetFactor = CType(table.GetAt(12), Double)
        Dim profSection As DSCPROFILESACCESSCOMLib.ProfType
        profSection = New DSCPROFILESACCESSCOMLib.ProfTypeClass
        ' The profile object is created from the class and name read above, so its geometry
        ' matches the table row.
        profSection.createProfType(m_BeamSectionCls, m_BeamSectionName)
        m_BeamWidth = profSection.getGeometricalData(CType(2, DSCPROFILESACCESSCOMLib.eProfCommonData))
        ' A factor under 1 is a fraction of the profile width, otherwise an absolute distance;
        ' either way the stored offset is negative. Example: width 60 and factor 0.5 give -30,
        ' while factor 20 gives -20.
        If m_BeamOffsetFactor < 1.0 Then
            m_BeamOffset = m_BeamWidth * m_BeamOffsetFactor * (-1.0)
        Else
            m_BeamOffset = m_BeamOffsetFactor * (-1.0)
        End If
        m_BeamHeight = profSection.getGeometricalData(CType(1, DSCPROFILESACCESSCOMLib.eProfCommonData))

        ' Default effective values, which the floor type cases below may override.
        Me.Item(JO_NO_OF_CONTINUOUS_SPANS_OVER).Value = Me.Item(J3_NO_OF_CONTINUOUS_SPANS).Value
        Me.Item(JO_VERTICAL_OFFSET_OVER).Value = 0
        ' Sets how far the beam CS is raised from the box corner, and for inset floors may replace
        ' the sideways beam offset.
        Select Case FloorType
            Case eMezzanineFloorTypes.kMezzOverSail
                ' "Standard" takes the offset from master column 8; any other text uses the user
                ' value.
                If Me.Item(J1_VERTICAL_OFFSET_TYPE).Value = "Standard" Then
                    Me.Item(JO_VERTICAL_OFFSET_OVER).Value = table.GetAt(8)

                Else
                    Me.Item(JO_VERTICAL_OFFSET_OVER).Value = Me.Item(J1_VERTICAL_OFFSET).Value

                End If

                ' Example: beam height 160 and vertical offset 20 raise the CS by 180.
                m_MoveCSaboutZ = m_BeamHeight + Me.Item(JO_VERTICAL_OFFSET_OVER).Value

            Case eMezzanineFloorTypes.kMezzDirect
                ' Direct fix has no separate vertical offset, so the effective offset stays 0.
                m_MoveCSaboutZ = m_BeamHeight                                       'Direct fix CS is at top of beam

            Case eMezzanineFloorTypes.kMezzInset
                ' Adjustment applies only when the user asks for it and master column 10 holds 1.
                If Item(J3_ADJUST_EQUQL_CLEAT_HOLES).Value = 1 AndAlso table.GetAt(10) = 1 Then
                    ' Offset becomes minus column 9, less column 11 when positive or else the beam
                    ' thickness; for example 40, 0 and thickness 1.5 give -41.5.
                    m_BeamOffset = 0 - table.GetAt(9)

                    If table.GetAt(11) > 0 Then
                        m_BeamOffset = m_BeamOffset - table.GetAt(11)
                    Else
                        m_BeamOffset = m_BeamOffset - m_BeamThick
                    End If
                End If
                ' Inset floors use the user offset directly as the CS height, without adding the
                ' beam height.
                m_MoveCSaboutZ = Me.Item(J1_VERTICAL_OFFSET).Value
                Me.Item(JO_VERTICAL_OFFSET_OVER).Value = m_MoveCSaboutZ
                ' Inset floors always use a single span, whatever the user property holds.
                Me(JO_NO_OF_CONTINUOUS_SPANS_OVER).Value = 1


        End Select

        '-----Find tie type from here
        Dim standardsTable As New DSCODBCCOMLib.OdbcTable
        ' Standards row found through master column 4 matched on standards column 1.
        standardsTable.SetCurrent(SUPPRT_TBL_STANDARDS)
        standardsTable.AddSearchCriteria(1, table.GetAt(4))
        StandardSearchKey = standardsTable.Search()
        standardsTable.SetCurrentKey(StandardSearchKey)
        ' Standards columns used: 2 tie position, 3 tie type text, 4 section, 5 manufacturer, 6
        ' projection, 7 hole diameter, 8 hole shape, 9 top-hole flag for odd ties, 10 standard rod
        ' lengths.
        m_TiePosition = standardsTable.GetAt(2)
        ' This text is passed as the section class when ties are created.
        m_TieTypeNameText = standardsTable.GetAt(3)
        m_TieSectionName = standardsTable.GetAt(4)
        m_TieManufacturer = standardsTable.GetAt(5)

        ' A manufacturer of "None" turns ties off for this build; otherwise the user's choice
        ' stands.
        If m_TieManufacturer <> MODEL_ROLE_HOLES Then
            Me.Item(JO_CREATE_TIES_OVER).Value = Me(J4_CREATE_TIES).Value
        Else
            Me.Item(JO_CREATE_TIES_OVER).Value = 0
        End If

        ' Field values read here drive the hole size, hole shape and rod length choice later on.
        m_TieProjection = CType(standardsTable.GetAt(6), Double)
        m_HoleDia = CType(standardsTable.GetAt(7), Double)
        m_HoleShape = CType(standardsTable.GetAt(8), String)
        m_OddTieAllowForTopHoles = CType(standardsTable.GetAt(9), Boolean)
        ' A comma-separated list of rod lengths.
        Dim StdRodLengths As String = CType(standardsTable.GetAt(10), String)
        Dim i As Integer

        ' One slot per comma-separated entry; an empty entry becomes 0, which can never be chosen
        ' as a rod length. For example "300,,500" gives 300, 0, 500.
        Dim divider() As String = StdRodLengths.Split(CChar(","))
        ReDim m_StdRodLengths(divider.Length - 1)
        For i = 0 To divider.Length - 1
            If divider.GetValue(i).length > 0 Then m_StdRodLengths.SetValue(System.Convert.ToDouble(divider.GetValue(i)), i) Else m_StdRodLengths.SetValue(0, i)
        Next


        'Profile change required the user length to change
        '---Session
        Dim CBCstable As DSCODBCCOMLib.OdbcTable
        '--session
        Dim sSearchKey As Object
        ' Tie types table, first used to swap the section for a user-chosen tie type, then to
        ' learn whether the section is a strut.
        CBCstable = New DSCODBCCOMLib.OdbcTableClass

        CBCstable.SetCurrent(TIE_TYPES_TBL)
        ' A non-"Standard" tie type is looked up by type and manufacturer; a match replaces the
        ' tie section, while no match turns ties off but still leaves the holes.
        If Not Me.Item(J4_TIE_TYPE).Value = "Standard" Then
            CBCstable.AddSearchCriteria(5, Me.Item(J4_TIE_TYPE).Value)
            CBCstable.AddSearchCriteria(4, m_TieManufacturer)
            sSearchKey = CBCstable.Search()
            If CType(sSearchKey.ToString, String) <> "-1" Then
                CBCstable.SetCurrentKey(sSearchKey)
                m_TieSectionName = CType(CBCstable.GetAt(3), String)
            Else
                Me.Item(JO_CREATE_TIES_OVER).Value = 0
            End If
        End If

        ' Looks up the row for the current tie section and manufacturer.
        CBCstable.AddSearchCriteria(3, m_TieSectionName)
        CBCstable.AddSearchCriteria(4, m_TieManufacturer)

        sSearchKey = -1
        sSearchKey = CBCstable.Search()

        ' Starts from the user length type; a matching row whose type column reads "Strut" forces
        ' "Strut".
        Me.Item(JO_TIE_LENGTH_TYPE_OVER).Value = Me.Item(J4_TIE_LENGTH_TYPE).Value
        If Not sSearchKey.ToString = "-1" Then
            CBCstable.SetCurrentKey(sSearchKey)

            If CBCstable.GetAt(5) = "Strut" Then
                Me.Item(JO_TIE_LENGTH_TYPE_OVER).Value = "Strut"

            End If

        End If


    End Sub

    ''' <summary>
    ''' Builds m_StructCs at one corner of the box. The orientation decides which corner and whether
    ''' beams run across the width or the length, and SOFromOtherEnd moves to the diagonally
    ''' opposite corner. The axes come from the vectors to two neighbouring vertices, Z is their
    ''' cross product, and the origin is finally raised by m_MoveCSaboutZ. The effective width and
    ''' length are set here too.
    ''' </summary>
    Private Sub CalcAndSetCS()
        m_StructCs = New DSCGEOMCOMLib.CS3dClass()
        Dim ptW_Origin_Temp, ptL_Origin_Temp As New DSCGEOMCOMLib.Point3dClass
        Dim v_LCSX_from_Origin, v_LCSY_from_Origin, v_LCSZ_from_Origin As DSCGEOMCOMLib.Vector3d
        ' Orientation 0 keeps length and width; any other value swaps them, and the axes use
        ' different box vertices.
        If CBool(Me(J1_ORIENTATION).Value = 0) Then
            Me(JO_STRUCTBOX_WIDTH_OVER).Value = Me.Item(J1_STRUCTBOX_WIDTH).Value
            Me(JO_STRUCTBOX_LENGTH_OVER).Value = Me.Item(J1_STRUCTBOX_LENGTH).Value
            m_OriginVertex = 3
            m_XDirVertex = 2
            m_YDirVertex = 0
        Else
            Me(JO_STRUCTBOX_WIDTH_OVER).Value = Me.Item(J1_STRUCTBOX_LENGTH).Value
            Me(JO_STRUCTBOX_LENGTH_OVER).Value = Me.Item(J1_STRUCTBOX_WIDTH).Value
            m_OriginVertex = 2
            m_XDirVertex = 1
            m_YDirVertex = 3
        End If

        ' Adding 2 modulo 4 picks the opposite vertices, reversing both axes; for orientation 0
        ' the numbers 3, 2, 0 become 1, 0, 2.
        If Not CBool(Me(J1_SO_FROM_OTHER_END).Value = 0) Then
            m_OriginVertex = (m_OriginVertex + 2)
            m_XDirVertex = (m_XDirVertex + 2)
            m_YDirVertex = (m_YDirVertex + 2)
        End If

        m_OriginVertex = m_OriginVertex Mod 4
        m_XDirVertex = m_XDirVertex Mod 4
        m_YDirVertex = m_YDirVertex Mod 4

        ' Origin and axis ends all come from the numbered box vertices.
        m_StructCs.Origin = m_BoxInput.GetNumberedVertex(m_OriginVertex + ADD_VERTEX_NO)

        ptL_Origin_Temp.setFrom(m_BoxInput.GetNumberedVertex(m_XDirVertex + ADD_VERTEX_NO))
        ptW_Origin_Temp.setFrom(m_BoxInput.GetNumberedVertex(m_YDirVertex + ADD_VERTEX_NO))

        ' The X axis points from the origin vertex to the X vertex, giving the direction along
        ' which beams are spaced.
        v_LCSX_from_Origin = ptL_Origin_Temp.Subtract(m_StructCs.Origin)
        v_LCSX_from_Origin.Normalize()
        m_StructCs.XAxis = v_LCSX_from_Origin

        ' The Y axis, toward the Y vertex, is the direction along which each beam runs.
        v_LCSY_from_Origin = ptW_Origin_Temp.Subtract(m_StructCs.Origin)
        v_LCSY_from_Origin.Normalize()
        m_StructCs.YAxis = v_LCSY_from_Origin

        ' Z comes from X cross Y, so it follows the handedness of the chosen vertices.
        v_LCSZ_from_Origin = m_StructCs.XAxis.CrossProduct(m_StructCs.YAxis)
        v_LCSZ_from_Origin.Normalize()
        m_StructCs.ZAxis = v_LCSZ_from_Origin

        ' The Z vector is reused to hold the move (0, 0, m_MoveCSaboutZ) applied at the end.
        v_LCSZ_from_Origin.x = 0
        v_LCSZ_from_Origin.y = 0
        v_LCSZ_from_Origin.z = m_MoveCSaboutZ

        ' With two or more hole rows, the pattern origin is offset by half the row spacing on Z,
        ' from the tie line to the middle of the rows: up from a Bottom tie line, down from a Top one.
        m_HoleOrgZOffset = New DSCGEOMCOMLib.Vector3dClass
        If (m_NoOfHoles > 1) Then
            m_HoleOrgZOffset.setFrom(m_StructCs.ZAxis)
            m_HoleOrgZOffset.Multiply(m_CenterToCenter * 0.5)
            If m_TiePosition <> "Bottom" Then m_HoleOrgZOffset.Multiply(-1.0)
        End If

        ' Raising the origin comes last, after the axes and the hole offset are set.
        m_StructCs.TranslateCS(v_LCSZ_from_Origin)
    End Sub

    ''' <summary>
    ''' Lays beams along the CS X axis, each running along Y for the effective width. The first beam
    ''' sits at the start gap and the second at the start centres after it. After that, spacing
    ''' alternates between the centres of pairs and the gap between pairs, while the beam direction
    ''' alternates so the beams of each pair face each other. A last beam is added on the end line
    ''' when the leftover bay is wide enough, and the method then records the pair count, the
    ''' odd-beam state and the total beam count.
    ''' </summary>
    Private Sub CreateFloorBeams()
        Dim ptStart, ptEnd As New DSCGEOMCOMLib.Point3dClass
        Dim vDir As DSCGEOMCOMLib.Vector3d
        Dim vWidth As DSCGEOMCOMLib.Vector3d
        Dim firstPtNotIndent As Boolean = False   'true for Middle of the floor beam at first start edge
        Dim trimLen As Double
        Dim dblFirstCenter As Double
        Dim curRole As AstSTEELAUTOMATIONLib.Role
        Dim curBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim iRoleCnt As Integer
        Dim indentLen As Double

        ' The host rebuilds with the same rule, so the counts of the previous build start again.
        m_NoOfPair = 0
        ' Both are set again during this build.
        m_CenterDistLastTwoFB = 0

        'Start Position
        vDir = New DSCGEOMCOMLib.Vector3dClass
        ' Start point = origin + start gap along X.
        vDir.setFrom(m_StructCs.XAxis)
        vDir.Normalize()
        vDir.Multiply(CType(Me.Item(J2_START_GAP).Value, Double))
        ptStart.setFrom(m_StructCs.Origin)
        ' The end point below is the start point moved by the effective width along Y, so each
        ' beam spans the box.
        ptStart.Add(vDir)

        'direction
        vWidth = New DSCGEOMCOMLib.Vector3dClass
        vWidth.setFrom(m_StructCs.YAxis)
        ptEnd.setFrom(ptStart)
        vWidth.Normalize()
        vWidth.Multiply(CType(Me.Item(JO_STRUCTBOX_WIDTH_OVER).Value, Double))
        ptEnd.Add(vWidth)
        ' Role names carry a running number, "#1", "#2" and so on, one per beam.
        iRoleCnt = 1
        ' Each beam gets its own role, enabled through AttribBeamEnable before the beam is
        ' created.
        curRole = ConstructionHelpers.ConstructRole(Me.Item(JS_MODEL_ROLE_FLOOR_BEAM).Value & "#" & iRoleCnt.ToString, CType(203, AstSTEELAUTOMATIONLib.eClassType), False)
        AttribBeamEnable(curRole)
        iRoleCnt += 1

        ' Orientation 1 creates the first beam from end to start, reversing it; that lone reversed
        ' beam is not counted as a pair.
        If CBool(Me.Item(J1_FIRSTFLOOR_BEAM_ORIENTATION).Value = 1) Then
            firstPtNotIndent = True
            'End Point
            curBeam = ThisJoint.CreateStraightBeam(m_BeamSectionCls, m_BeamSectionName, curRole, ptEnd, ptStart, m_StructCs)
        Else
            'End Point
            curBeam = ThisJoint.CreateStraightBeam(m_BeamSectionCls, m_BeamSectionName, curRole, ptStart, ptEnd, m_StructCs)
        End If

        ' Every beam gets the same reference axis, sideways offset, material and coating.
        curBeam.SetBeamRefAxis(CType(0, AstSTEELAUTOMATIONLib.eProfRefAxis))
        curBeam.BeamOffsetX = m_BeamOffset
        curBeam.Material = CType(Me.Item(JD_BEAM_MATERIAL).Value, String)
        curBeam.Coating = CType(Me.Item(JD_BEAM_COATING).Value, String)

        ' The first beam is output index 0.
        m_OutputObjs.[Add](curBeam)

        'create beam
        vDir.setFrom(m_StructCs.XAxis)

        vDir.Normalize()
        ' Moves both points by the start centres to the second beam.
        vDir.Multiply(CType(Me.Item(J2_START_CENTRES).Value, Double))
        ptStart.Add(vDir)

        ptEnd.Add(vDir)


        ' firstPtNotIndent flags a beam created reversed (end to start); the loop alternates it,
        ' starting opposite to the first beam.
        If CBool(Me.Item(J1_FIRSTFLOOR_BEAM_ORIENTATION).Value = 1) Then
            firstPtNotIndent = False
        Else
            firstPtNotIndent = True
        End If
        ' Continues while the current position plus the end gap stays within the effective length.
        ' Example: gap 50, start centres 500, both pair spacings 600, end gap 0 and length 3000
        ' put beams at 50, 550, 1150, 1750, 2350 and 2950, then stop at 3550.
        Do While ptStart.Subtract(m_StructCs.Origin).Length + Me.Item(J2_END_GAP).Value <= Me.Item(JO_STRUCTBOX_LENGTH_OVER).Value

            ' Each beam in the loop gets a role with the next running number.
            curRole = ConstructionHelpers.ConstructRole(Me.Item(JS_MODEL_ROLE_FLOOR_BEAM).Value & "#" & iRoleCnt.ToString, CType(203, AstSTEELAUTOMATIONLib.eClassType), False)
            AttribBeamEnable(curRole)
            iRoleCnt += 1

            vDir.Normalize()
            ' A reversed beam closes a pair: the next step is the gap between pairs and the pair
            ' count rises. A normal beam opens a pair and the next step is the centres of pairs.
            If firstPtNotIndent = True Then
                curBeam = ThisJoint.CreateStraightBeam(m_BeamSectionCls, m_BeamSectionName, curRole, ptEnd, ptStart, m_StructCs)
                vDir.Multiply(CType(Me.Item(JO_CENTER_BETWEEN_PAIRS_OVER).Value, Double))
                m_NoOfPair += 1

            Else
                curBeam = ThisJoint.CreateStraightBeam(m_BeamSectionCls, m_BeamSectionName, curRole, ptStart, ptEnd, m_StructCs)
                If CBool(Me.Item(J1_FIRSTFLOOR_BEAM_ORIENTATION).Value = 1) Then 'this is difference bw oversail and inset
                    vDir.Multiply(CType(Me.Item(J2_CENTERS_OF_PAIRS).Value, Double))
                Else
                    vDir.Multiply(CType(Me.Item(J2_CENTERS_OF_PAIRS).Value, Double))
                End If
            End If

            curBeam.SetBeamRefAxis(CType(0, AstSTEELAUTOMATIONLib.eProfRefAxis))
            curBeam.BeamOffsetX = m_BeamOffset
            curBeam.Material = CType(Me.Item(JD_BEAM_MATERIAL).Value, String)
            curBeam.Coating = CType(Me.Item(JD_BEAM_COATING).Value, String)
            m_OutputObjs.[Add](curBeam)

            ' Flips the direction for the next beam.
            firstPtNotIndent = Not (firstPtNotIndent)  'to swap for every iterations

            ptStart.Add(vDir)
            ptEnd.Add(vDir)
        Loop

        'Trimming last beam
        curRole = ConstructionHelpers.ConstructRole(Me.Item(JS_MODEL_ROLE_FLOOR_BEAM).Value & "#" & iRoleCnt.ToString, CType(203, AstSTEELAUTOMATIONLib.eClassType), False)
        ' A role is built here even when no trimmed beam follows, so numbering skips that value in
        ' that case.
        AttribBeamEnable(curRole)
        iRoleCnt += 1

        ' Leftover bay from the last beam to the end line (length minus end gap); with the example
        ' and length 3200 the point is at 3550 and the step 600, giving 600 - (3550 - 3200) = 250.
        trimLen = vDir.Length - (ptStart.Subtract(m_StructCs.Origin).Length - Me.Item(JO_STRUCTBOX_LENGTH_OVER).Value + Me.Item(J2_END_GAP).Value)
        ' Minimum bay that leaves room for the flange: twice (width + offset) for a reversed beam,
        ' twice the offset size for a normal one. With offset -30 a normal beam needs 60, so 250
        ' adds a beam and 50 would not.
        If firstPtNotIndent Then
            indentLen = (m_BeamWidth + m_BeamOffset) * 2.0
        Else
            indentLen = (-1.0 * m_BeamOffset) * 2.0
        End If
        If trimLen > indentLen Then
            ' Negative move back from the overshoot point, so the new beam lands exactly on the
            ' end line.
            dblFirstCenter = trimLen - vDir.Length
            ' Recorded so CreateTies can size and place the last ties by this shorter spacing.
            m_CenterDistLastTwoFB = trimLen
            vDir.Normalize()
            vDir.Multiply(dblFirstCenter)
            ptStart.Add(vDir)
            ptEnd.Add(vDir)
            ' The trimmed beam takes the next running role number.
            curRole = ConstructionHelpers.ConstructRole(Me.Item(JS_MODEL_ROLE_FLOOR_BEAM).Value & "#" & iRoleCnt.ToString, CType(203, AstSTEELAUTOMATIONLib.eClassType), False)
            AttribBeamEnable(curRole)
            iRoleCnt += 1
            If firstPtNotIndent Then
                curBeam = ThisJoint.CreateStraightBeam(m_BeamSectionCls, m_BeamSectionName, curRole, ptEnd, ptStart, m_StructCs)
                m_NoOfPair += 1
            Else
                curBeam = ThisJoint.CreateStraightBeam(m_BeamSectionCls, m_BeamSectionName, curRole, ptStart, ptEnd, m_StructCs)
            End If
            curBeam.SetBeamRefAxis(CType(0, AstSTEELAUTOMATIONLib.eProfRefAxis))
            curBeam.BeamOffsetX = m_BeamOffset
            curBeam.Material = CType(Me.Item(JD_BEAM_MATERIAL).Value, String)
            curBeam.Coating = CType(Me.Item(JD_BEAM_COATING).Value, String)
            m_OutputObjs.[Add](curBeam)
            firstPtNotIndent = Not (firstPtNotIndent)
        End If

        ' When the last beam created was a normal (unreversed) one it has no partner, and an odd
        ' tie is needed after it.
        m_OddTieExists = firstPtNotIndent
        If (m_OddTieExists) Then
            ' With OddBeamOrientation 0 the lone last beam is mirrored and its offset sign
            ' flipped, so it faces the other way.
            If CBool(Me(J1_LASTFLOOR_BEAM_ORIENTATION).Value = 0) Then
                curBeam.CrossSectionMirrored = True
                curBeam.BeamOffsetX = (-1.0 * m_BeamOffset)
            End If
            Me(JS_ODD_TIE_EXISTS).Value = 1
            ' Pairs give two beams each, plus one for a lone first beam and one for an odd last
            ' beam; the example with length 3200 gives 3 pairs and an odd beam, 7 beams in all.
            If CBool(Me.Item(J1_FIRSTFLOOR_BEAM_ORIENTATION).Value = 1) Then
                m_TotalNoOfBeam = (m_NoOfPair * 2) + 1 + 1
            Else
                m_TotalNoOfBeam = (m_NoOfPair * 2) + 1
            End If
        Else
            Me(JS_ODD_TIE_EXISTS).Value = 0
            If CBool(Me.Item(J1_FIRSTFLOOR_BEAM_ORIENTATION).Value = 1) Then
                m_TotalNoOfBeam = (m_NoOfPair * 2) + 1
            Else
                m_TotalNoOfBeam = (m_NoOfPair * 2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Places ties and holes pair by pair along X, each pair's tie line midway between its two
    ''' beams. It first sets the tie height, the staggering and the four span steps, then handles an
    ''' optional lone first beam, the first pair, the remaining pairs, and finally either the odd
    ''' last beam or a shortened last pair. Tie lengths come from CalcTieLength before each
    ''' CreateTiesForOnePair call, which reads the shared m_TieLength. The origin of m_StructCs is
    ''' moved onto the tie line here.
    ''' </summary>
    Private Sub CreateTies()

        'make length and create hole in y direcion
        Dim dblCentersbwsets As Double
        ' Distance from the CS origin to the midpoint between the first two beams; with gap 50 and
        ' start centres 500 it is 300.
        dblCentersbwsets = Me.Item(J2_START_GAP).Value + (Me.Item(J2_START_CENTRES).Value * 0.5)

        Dim ptTieOrg As DSCGEOMCOMLib.Point3d
        Dim ptTieOnFloorbeamX As DSCGEOMCOMLib.Point3d
        Dim iFloorNo As Integer
        Dim iFirstFloorBeamIdx As Integer
        Dim vFromTieStartToEnd As DSCGEOMCOMLib.Vector3d
        Dim dOddTieLength As Double
        Dim vOddTieCenterToCsAxis As DSCGEOMCOMLib.Vector3d
        Dim dStaggeredY As Double
        Dim iEndOddFloorBeamIdx As Integer
        Dim vOddTieLengthPosition As DSCGEOMCOMLib.Vector3d
        Dim dHoleOutOfBeam As Double
        Dim dRevertTieCenterToCsAxis As Double

        ' Reset so role numbering and hole columns restart on each build.
        m_TieRoleIncr = 1
        m_NoOfHolesXdir = 1
        m_vStaggered = New DSCGEOMCOMLib.Vector3dClass

        'Calculating Tie Length and Hole Direction
        vFromTieStartToEnd = New DSCGEOMCOMLib.Vector3dClass
        ' Unit X vector, rescaled each time a step to the next tie line is needed.
        vFromTieStartToEnd.setFrom(m_StructCs.XAxis)
        vFromTieStartToEnd.Normalize()

        ' Ties run along Y, reversed when the orientation is not 0.
        m_TieYDirection.setFrom(m_StructCs.YAxis)
        m_TieYDirection.Normalize()
        If Not CBool(Me.Item(J1_ORIENTATION).Value = 0) Then
            m_TieYDirection.Multiply(-1.0)
        End If

        ' Unit Z vector, scaled below to set the tie height.
        vOddTieCenterToCsAxis = New DSCGEOMCOMLib.Vector3dClass
        ptTieOrg = New DSCGEOMCOMLib.Point3dClass

        vOddTieCenterToCsAxis.setFrom(m_StructCs.ZAxis)
        vOddTieCenterToCsAxis.Normalize()

        dHoleOutOfBeam = 0.0
        dStaggeredY = 0.0

        ' Depth below the beam CS for the tie: for one row it is half the beam height less the
        ' hole position offset, for several rows it is the middle of the rows, moved one row
        ' spacing further for a Bottom tie position. Example: height 160 and spacing 60 give 50
        ' for Top and 110 for Bottom; one row with offset 10 gives 70.
        If m_CenterToCenter = 0.0 Then
            dStaggeredY = (m_BeamHeight * 0.5 + 0.0 - m_HolePositionOffset)
        Else
            If m_TiePosition = "Bottom" Then
                dHoleOutOfBeam = 1.0
            Else
                dHoleOutOfBeam = 0.0
            End If
            dStaggeredY = 0.5 * (m_BeamHeight - m_CenterToCenter) + m_CenterToCenter * dHoleOutOfBeam
        End If

        ' The tie reference corner is vertex 3, or 1 from the other end, whatever the orientation;
        ' with orientation not 0 the tie direction is reversed to match.
        If CBool(Me.Item(J1_SO_FROM_OTHER_END).Value = 0) Then
            ptTieOrg = Me.m_BoxInput.GetNumberedVertex(3 + ADD_VERTEX_NO)
        Else
            ptTieOrg = m_BoxInput.GetNumberedVertex(1 + ADD_VERTEX_NO)
        End If

        ' Raises the corner by the CS height less the tie depth, putting it on the tie line.
        vOddTieCenterToCsAxis.Multiply(m_MoveCSaboutZ + dStaggeredY * (-1))
        ptTieOrg.Add(vOddTieCenterToCsAxis)
        ' The origin of m_StructCs now lies on the tie line; ties and holes use this CS from here
        ' on.
        m_StructCs.Origin = ptTieOrg

        'Calculating center of the span
        If CBool((m_OddTieExists Or CBool(Me.Item(J1_FIRSTFLOOR_BEAM_ORIENTATION).Value = 1)) And CBool(Me.Item(J4_ODD_TIE_POSITION).Value = "Staggered")) Then
            ' Staggering applies only when there is a lone first beam or an odd last beam and the
            ' odd tie position is "Staggered"; two hole columns are then drilled.
            m_NoOfHolesXdir = 2

            m_vStaggered.setFrom(m_TieYDirection)
            m_vStaggered.Normalize()
            ' Half the odd-beam tie offset, for example 50 for an offset of 100.
            m_vStaggered.Multiply(Me.Item(J4_ODD_BEAM_TIE_OFFSET).Value * 0.5)

            dRevertTieCenterToCsAxis = 1.0
            ' The sign starts at +1 and flips for an odd number of pairs, for "Left" placement and
            ' for orientation not 0; it also flips after each pair further on, so ties alternate
            ' sides.
            If m_NoOfPair Mod 2 = 1 Then
                dRevertTieCenterToCsAxis = dRevertTieCenterToCsAxis * (-1)
            End If

            If CBool(Me.Item(J4_ODD_TIE_PLACEMENT).Value = "Left") Then
                dRevertTieCenterToCsAxis = dRevertTieCenterToCsAxis * (-1)
            End If

            If Not CBool(Me.Item(J1_ORIENTATION).Value = 0) Then
                dRevertTieCenterToCsAxis = dRevertTieCenterToCsAxis * (-1)
            End If

            ' Applies the combined sign to the stagger vector.
            m_vStaggered.Multiply(dRevertTieCenterToCsAxis)
        End If

        ' Point on the first tie line, advanced by one step per pair as ties are placed.
        ptTieOnFloorbeamX = New DSCGEOMCOMLib.Point3dClass

        ptTieOnFloorbeamX.setFrom(m_StructCs.Origin)
        vOddTieCenterToCsAxis.setFrom(vFromTieStartToEnd)
        ' Moves from the origin to the first midpoint computed above.
        vOddTieCenterToCsAxis.Multiply(dblCentersbwsets)
        ptTieOnFloorbeamX.Add(vOddTieCenterToCsAxis)

        ' Example: effective width 6000 with 2 spans gives spans of 3000.
        m_SpanLength = Me.Item(JO_STRUCTBOX_WIDTH_OVER).Value / Me.Item(JO_NO_OF_CONTINUOUS_SPANS_OVER).Value
        ' All slots start at 0, so an unknown tie position text creates no ties.
        m_TiesDistances.SetValue(0, 0)
        m_TiesDistances.SetValue(0, 1)
        m_TiesDistances.SetValue(0, 2)
        m_TiesDistances.SetValue(0, 3)

        'Calculate distance of the tie start point from the beam start point
        Select Case Me.Item(J3_TIE_POSITIONS).Value

            ' One tie per span at its middle: 1500 then 1500 to the span end for a 3000 span.
            Case "MidSpan"
                m_TiesDistances.SetValue(m_SpanLength / 2, 0)
                m_TiesDistances.SetValue(m_SpanLength / 2, 3)

            ' Two ties at thirds: steps 1000, 1000, then 1000 to the end.
            Case "ThirdSpan"
                m_TiesDistances.SetValue(m_SpanLength / 3, 0)
                m_TiesDistances.SetValue(m_SpanLength / 3, 1)
                m_TiesDistances.SetValue(m_SpanLength / 3, 3)

            ' Three ties at quarters; the fourth step reaches the span end.
            Case "QuarterSpan"
                m_TiesDistances.SetValue(m_SpanLength / 4, 0)
                m_TiesDistances.SetValue(m_SpanLength / 4, 1)
                m_TiesDistances.SetValue(m_SpanLength / 4, 2)
                m_TiesDistances.SetValue(m_SpanLength / 4, 3)

            ' User setouts fill the slots only while the running total stays under the span. With
            ' span 3000 and setouts 800, 1000 and 2000, the first two are used, the third is
            ' dropped and the last step is 1200. A first setout at or above the span leaves all
            ' slots 0 and no ties.
            Case "UserDefined"
                Dim iCumulativePosition As Double

                If (CBool(Me.Item(J3_TIE_SETOUT_1_USER_DEFINED).Value < m_SpanLength)) Then
                    iCumulativePosition = CType(Me.Item(J3_TIE_SETOUT_1_USER_DEFINED).Value, Double)
                    m_TiesDistances.SetValue(Me.Item(J3_TIE_SETOUT_1_USER_DEFINED).Value, 0)
                    ' A later setout is considered only if the one before it was positive.
                    If (CBool((Me.Item(J3_TIE_SETOUT_1_USER_DEFINED).Value > 0) And (Me.Item(J3_TIE_SETOUT_2_USER_DEFINED).Value + iCumulativePosition) < m_SpanLength)) Then
                        iCumulativePosition = iCumulativePosition + Me.Item(J3_TIE_SETOUT_2_USER_DEFINED).Value
                        m_TiesDistances.SetValue(Me.Item(J3_TIE_SETOUT_2_USER_DEFINED).Value, 1)
                        If (CBool((Me.Item(J3_TIE_SETOUT_2_USER_DEFINED).Value > 0) And (Me.Item(J3_TIE_SETOUT_3_USER_DEFINED).Value + iCumulativePosition) < m_SpanLength)) Then
                            m_TiesDistances.SetValue(Me.Item(J3_TIE_SETOUT_3_USER_DEFINED).Value, 2)
                            iCumulativePosition = iCumulativePosition + Me.Item(J3_TIE_SETOUT_3_USER_DEFINED).Value
                        End If
                    End If
                    ' The last slot brings the running position to the span end, so the next span
                    ' starts there.
                    m_TiesDistances.SetValue((m_SpanLength - iCumulativePosition), 3)
                End If
        End Select

        'Construct a role for holes. If no ties are required then Holes are created for floor beam

        m_HoleRole = ConstructionHelpers.ConstructRole(MODEL_ROLE_HOLES, CType(0, AstSTEELAUTOMATIONLib.eClassType), False)
        ' Tie origin for the current pair: the tie line point plus the current stagger.
        Dim ptOddTieOrg As DSCGEOMCOMLib.Point3d
        ptOddTieOrg = New DSCGEOMCOMLib.Point3dClass
        ptOddTieOrg.setFrom(ptTieOnFloorbeamX)
        ptOddTieOrg.Add(m_vStaggered)

        ' With FirstBeamOrientation 1, the lone first beam is tied first, to the first beam of the
        ' first pair, using the start centres.
        If CBool(Me.Item(J1_FIRSTFLOOR_BEAM_ORIENTATION).Value = 1) Then
            ' The tie to the lone first beam spans the start centres, sized as an odd tie in the
            ' reversed orientation.
            CalcTieLength(Me.Item(J2_START_CENTRES).Value, True, True)
            Dim vOddTiedx As DSCGEOMCOMLib.Vector3d
            Dim iTiePosition As Integer
            vOddTiedx = New DSCGEOMCOMLib.Vector3dClass

            ' Beam index for this tie; "Offset" raises it to 1 so holes go into beam 1 and then
            ' beam 0, while other cases drill only beam 0 in this call.
            iTiePosition = 0

            Select Case Me.Item(J4_ODD_TIE_POSITION).Value
                ' Shifts the odd tie sideways along Y by the odd-beam tie offset, negative for
                ' "Left".
                Case "Offset"
                    vOddTiedx.setFrom(m_StructCs.YAxis)
                    vOddTiedx.Multiply(Me.Item(J4_ODD_BEAM_TIE_OFFSET).Value)
                    If CBool(Me.Item(J4_ODD_TIE_PLACEMENT).Value = "Left") Then
                        vOddTiedx.Multiply(-1.0)
                    End If
                    iTiePosition += 1

                ' Uses the stagger vector already worked out.
                Case "Staggered"
                    vOddTiedx.setFrom(m_vStaggered)
                Case "TopHoles"
                    ' Odd ties are left out here unless the standards table allows top holes for
                    ' them; the holes are still drilled.
                    If Not m_OddTieAllowForTopHoles Then
                        Me.Item(JO_CREATE_TIES_OVER).Value = 0
                    End If

                    ' With several hole rows the tie moves up one row spacing along Z, and the
                    ' hole offset flips so the pattern stays centred on the rows.
                    If m_CenterToCenter > 0.0 Then
                        vOddTiedx.setFrom(m_StructCs.ZAxis)
                        vOddTiedx.Multiply(m_CenterToCenter)
                        m_HoleOrgZOffset.Multiply(-1.0)
                    End If

                ' "None" drills holes but creates no odd tie.
                Case MODEL_ROLE_HOLES
                    Me.Item(JO_CREATE_TIES_OVER).Value = 0
            End Select

            ' The odd tie origin is rebuilt from the tie line point plus the chosen shift.
            ptOddTieOrg.setFrom(ptTieOnFloorbeamX)
            ptOddTieOrg.Add(vOddTiedx)

            'Create ties for first odd pair
            CreateTiesForOnePair(ptOddTieOrg, iTiePosition, True)


            ' Restores the create-ties switch from the user property for the ties that follow.
            Me.Item(JO_CREATE_TIES_OVER).Value = Me(J4_CREATE_TIES).Value

            ' Moves from the lone-beam tie line to the first pair's tie line. Example: start
            ' centres 500 and centres of pairs 600 give 550.
            dblCentersbwsets = (Me.Item(J2_START_CENTRES).Value + Me(J2_CENTERS_OF_PAIRS).Value) * 0.5

            ' Undoes the hole offset flip made for top holes.
            If CBool(Me.Item(J4_ODD_TIE_POSITION).Value = "TopHoles") Then
                If m_CenterToCenter > 0.0 Then
                    m_HoleOrgZOffset.Multiply(-1.0)
                End If
            End If

            ' Advances the tie line point by the step computed above.
            vFromTieStartToEnd.Normalize()
            vFromTieStartToEnd.Multiply(dblCentersbwsets)
            ptTieOnFloorbeamX.Add(vFromTieStartToEnd)
            ptOddTieOrg.setFrom(ptTieOnFloorbeamX)

            ' Flips the stagger so the next pair's ties sit on the other side.
            m_vStaggered.Multiply(-1.0)
            ptOddTieOrg.Add(m_vStaggered)

            ' Both branches start the pair indexing at 0; the lone-beam case raises it to 1 below.
            iFirstFloorBeamIdx = 0
        Else
            iFirstFloorBeamIdx = 0
        End If

        ' The first pair's ties: with a lone first beam, they span the centres of pairs at beam 1
        ' and iFirstFloorBeamIdx becomes 1 for later pairs; otherwise they span the start centres
        ' at beam 0.
        If CBool(Me.Item(J1_FIRSTFLOOR_BEAM_ORIENTATION).Value = 1) Then
            CalcTieLength(Me.Item(J2_CENTERS_OF_PAIRS).Value)
            CreateTiesForOnePair(ptOddTieOrg, 1) 'one cycle of tie creation
            iFirstFloorBeamIdx = 1
        Else
            CalcTieLength(Me.Item(J2_START_CENTRES).Value)
            CreateTiesForOnePair(ptOddTieOrg, 0) 'one cycle of tie creation
        End If


        'increment in X-dir for the no of full spans remaining
        If CBool(Me.Item(J1_FIRSTFLOOR_BEAM_ORIENTATION).Value = 1) Then
            ' Step to the next pair's tie line: with a lone first beam the point is already at a
            ' pair midpoint, so the step is the gap between pairs plus the centres of pairs.
            dblCentersbwsets = Me.Item(JO_CENTER_BETWEEN_PAIRS_OVER).Value + Me.Item(J2_CENTERS_OF_PAIRS).Value
        Else
            ' Otherwise it goes from the first midpoint: half the start centres, then the gap
            ' between pairs, then half the centres of pairs; 250 + 600 + 300 = 1150 moves from 300
            ' to 1450.
            dblCentersbwsets = Me.Item(J2_START_CENTRES).Value * 0.5 + _
                               Me.Item(JO_CENTER_BETWEEN_PAIRS_OVER).Value + _
                               Me.Item(J2_CENTERS_OF_PAIRS).Value * 0.5
        End If

        vFromTieStartToEnd.Normalize()
        vFromTieStartToEnd.Multiply(dblCentersbwsets)
        ptTieOnFloorbeamX.Add(vFromTieStartToEnd)

        ' The pair origin carries the flipped stagger, as for the first pair.
        ptOddTieOrg.setFrom(ptTieOnFloorbeamX)
        m_vStaggered.Multiply(-1.0)
        ptOddTieOrg.Add(m_vStaggered)
        ' Every later pair is one gap plus one centres of pairs further on: 600 + 600 = 1200 in
        ' the example.
        dblCentersbwsets = Me.Item(JO_CENTER_BETWEEN_PAIRS_OVER).Value + Me.Item(J2_CENTERS_OF_PAIRS).Value

        vFromTieStartToEnd.Normalize()
        vFromTieStartToEnd.Multiply(dblCentersbwsets)

        ' Pair counting continues from the second pair.
        iFloorNo = 1
        ' All full pairs use the same tie length.
        CalcTieLength(Me.Item(J2_CENTERS_OF_PAIRS).Value)
        Dim iLimitFBIdx As Integer
        ' A trimmed last beam that completed a pair is left out of the loop, since its pair has a
        ' shorter spacing and is handled below.
        If m_CenterDistLastTwoFB > 0.0 And m_OddTieExists = 0 Then
            iLimitFBIdx = 1
        Else
            iLimitFBIdx = 0
        End If

        ' Remaining full pairs; pair n uses beam index 2n plus the lone-beam shift. With 3 pairs
        ' and no trimming, pairs 1 and 2 use beams 2 and 4.
        Do While iFloorNo < (m_NoOfPair - iLimitFBIdx)
            ' Each call drills the given beam and the next one.
            CreateTiesForOnePair(ptOddTieOrg, (iFloorNo * 2) + iFirstFloorBeamIdx)
            ptTieOnFloorbeamX.Add(vFromTieStartToEnd)
            ptOddTieOrg.setFrom(ptTieOnFloorbeamX)
            m_vStaggered.Multiply(-1.0)
            ptOddTieOrg.Add(m_vStaggered)
            iFloorNo += 1

        Loop

        ' Ties for an odd last beam, spanning from the last pair's second beam to the odd beam.
        If (m_OddTieExists) Then

            ' Spacing of the odd beam: the trimmed bay if one was made, otherwise the gap between
            ' pairs.
            If m_CenterDistLastTwoFB > 0.0 Then
                dOddTieLength = m_CenterDistLastTwoFB
            Else
                dOddTieLength = CType(Me.Item(JO_CENTER_BETWEEN_PAIRS_OVER).Value, Double)
            End If

            ' For struts the odd length is reduced by the beam thickness.
            If CBool(Me.Item(JO_TIE_LENGTH_TYPE_OVER).Value = "Strut") Then
                dOddTieLength = dOddTieLength - m_BeamThick
            End If

            ' Sized as an odd tie in the normal orientation.
            CalcTieLength(dOddTieLength, True, False)

            'reverse from current position so that to have twice of main beam offset
            vOddTieCenterToCsAxis.setFrom(vFromTieStartToEnd)
            ' Steps back from the next nominal pair to the midpoint of the last full pair.
            vOddTieCenterToCsAxis.Multiply(-1.0)

            ptTieOnFloorbeamX.Add(vOddTieCenterToCsAxis)

            vOddTieCenterToCsAxis.Normalize()
            ' Moves forward by half of the odd spacing plus the centres of pairs, ending midway
            ' between the last pair's second beam and the odd beam; 250 and 600 give 425.
            vOddTieCenterToCsAxis.Multiply((-0.5) * (dOddTieLength + Me.Item(J2_CENTERS_OF_PAIRS).Value))

            ptTieOnFloorbeamX.Add(vOddTieCenterToCsAxis)

            vOddTieCenterToCsAxis.Normalize()
            ' A shift by the size of the beam offset along X, used only when OddBeamOrientation is
            ' not 1, the case in which the last beam was mirrored.
            vOddTieCenterToCsAxis.Multiply(((-1) * m_BeamOffset))
            If Not CBool(Me.Item(J1_LASTFLOOR_BEAM_ORIENTATION).Value = 1) Then
                ptTieOnFloorbeamX.Add(vOddTieCenterToCsAxis)
            End If

            ' Non-strut ties are also moved back by half the beam thickness in that case.
            If Not CBool(Me.Item(JO_TIE_LENGTH_TYPE_OVER).Value = "Strut") Then
                vOddTieCenterToCsAxis.Normalize()
                vOddTieCenterToCsAxis.Multiply((-0.5 * m_BeamThick))
                If Not CBool(Me.Item(J1_LASTFLOOR_BEAM_ORIENTATION).Value = 1) Then
                    ptTieOnFloorbeamX.Add(vOddTieCenterToCsAxis)
                End If
            End If

            ' Output index of the odd beam itself, for example 6 with 3 pairs; "Offset" lowers it
            ' by one so the last pair's second beam and the odd beam are both drilled.
            iEndOddFloorBeamIdx = m_NoOfPair * 2 + iFirstFloorBeamIdx

            ' Sideways or upward shift of the odd tie, zero unless one of the cases below sets it.
            vOddTieLengthPosition = New DSCGEOMCOMLib.Vector3dClass

            Select Case Me.Item(J4_ODD_TIE_POSITION).Value
                ' Same "Offset" shift as for the lone first beam.
                Case "Offset"
                    vOddTieLengthPosition.setFrom(m_StructCs.YAxis)
                    vOddTieLengthPosition.Multiply(Me.Item(J4_ODD_BEAM_TIE_OFFSET).Value)
                    If CBool(Me.Item(J4_ODD_TIE_PLACEMENT).Value = "Left") Then
                        vOddTieLengthPosition.Multiply(-1.0)
                    End If
                    iEndOddFloorBeamIdx -= 1

                Case "Staggered"
                    vOddTieLengthPosition.setFrom(m_vStaggered)

                ' Same top-hole handling as for the lone first beam; the hole offset flip is not
                ' undone afterwards.
                Case "TopHoles"
                    If Not m_OddTieAllowForTopHoles Then
                        Me.Item(JO_CREATE_TIES_OVER).Value = 0
                    End If

                    If m_CenterToCenter > 0.0 Then
                        vOddTieLengthPosition.setFrom(m_StructCs.ZAxis)
                        vOddTieLengthPosition.Multiply(m_CenterToCenter)
                        m_HoleOrgZOffset.Multiply(-1.0)
                    End If

                ' "None" turns odd ties off for the remaining call.
                Case MODEL_ROLE_HOLES
                    Me.Item(JO_CREATE_TIES_OVER).Value = 0

            End Select

            ' The odd tie origin is the tie line point plus the chosen shift.
            ptOddTieOrg.setFrom(ptTieOnFloorbeamX)
            ptOddTieOrg.Add(vOddTieLengthPosition)

            ' Without the first-odd flag, holes go into this beam and, if it is not the last one,
            ' the next.
            CreateTiesForOnePair(ptOddTieOrg, iEndOddFloorBeamIdx)
        Else
            ' Only a trimmed bay that completed a pair needs this step.
            If m_CenterDistLastTwoFB > 0.0 Then
                ' Sized from the shorter last spacing, as a normal (not odd) tie.
                CalcTieLength(m_CenterDistLastTwoFB, False, False)
                vFromTieStartToEnd.Normalize()
                ' Moves from the nominal midpoint to the real one by half the difference; a 250
                ' bay against 600 centres moves it back 175.
                vFromTieStartToEnd.Multiply(0.5 * (m_CenterDistLastTwoFB - Me.Item(J2_CENTERS_OF_PAIRS).Value))
                ptOddTieOrg.Add(vFromTieStartToEnd)
                ' Uses the pair index the loop stopped at.
                CreateTiesForOnePair(ptOddTieOrg, (iFloorNo * 2) + iFirstFloorBeamIdx)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets m_TieLength from the spacing of the two beams being tied and the effective length type.
    ''' Odd ties have their own sums, split by whether the lone beam is reversed. A length type
    ''' matching none of the cases leaves the previous value in place.
    ''' </summary>
    Private Sub CalcTieLength(ByVal dCenters As Double, Optional ByVal bOddCalc As Boolean = False, Optional ByVal bOddOrient As Boolean = False)
        Select Case Me.Item(JO_TIE_LENGTH_TYPE_OVER).Value
            ' The user length is used as is, for every tie.
            Case "User Length"
                m_TieLength = Me.Item(J4_TIE_USER_LENGTH).Value

            ' Spacing plus two projections; normal ties add twice the offset size and odd ties
            ' adjust for thickness.
            Case "User Projection"
                If bOddCalc Then
                    If bOddOrient Then
                        ' Since m_BeamOffset is negative, the last term subtracts twice its size.
                        m_TieLength = dCenters + Me.Item(J4_TIE_USER_PROJECTION).Value * 2.0 + m_BeamThick * 2.0 - m_BeamOffset * (-2.0)
                    Else
                        m_TieLength = dCenters + Me.Item(J4_TIE_USER_PROJECTION).Value * 2.0 + m_BeamThick
                    End If
                Else
                    ' Example: spacing 600, projection 25 and offset -30 give 600 + 50 + 60 = 710.
                    m_TieLength = dCenters + Me.Item(J4_TIE_USER_PROJECTION).Value * 2.0 - m_BeamOffset * 2.0
                End If

            ' Same sums as user projection but with the table projection, then rounded up to a
            ' standard rod length.
            Case "Standard Length"
                If bOddCalc Then
                    If bOddOrient Then
                        m_TieLength = dCenters + m_TieProjection * 2.0 + m_BeamThick * 2.0 - m_BeamOffset * (-2.0)
                    Else
                        ' The normal-orientation odd tie adds a single thickness.
                        m_TieLength = dCenters + m_TieProjection * 2.0 + m_BeamThick
                    End If
                Else
                    ' Normal ties add twice the offset size, as in the user projection sum.
                    m_TieLength = dCenters + m_TieProjection * 2.0 - m_BeamOffset * 2.0
                End If

                Dim iStandardRodLengths As Integer

                ' Takes the first listed length longer than the computed one; with 500, 750 and
                ' 1000 a 710 tie becomes 750. When none is longer, the computed length stays.
                For iStandardRodLengths = 0 To m_StdRodLengths.Length - 1 Step 1
                    If m_TieLength < m_StdRodLengths.GetValue(iStandardRodLengths) Then
                        m_TieLength = CType(m_StdRodLengths.GetValue(iStandardRodLengths), Double)
                        Exit For
                    End If
                Next

            ' Struts fit between the beams, without any projections.
            Case "Strut"
                If bOddCalc Then
                    If bOddOrient Then
                        ' Subtracts twice the offset size for the reversed odd case.
                        m_TieLength = dCenters - m_BeamOffset * (-2.0)
                    Else
                        m_TieLength = dCenters
                    End If
                Else
                    ' Spacing less two thicknesses, plus twice the offset size.
                    m_TieLength = dCenters - m_BeamThick * 2.0 - m_BeamOffset * 2.0
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Creates the ties and holes for one beam pair centred on ptTieOrg, walking along the tie
    ''' direction over every continuous span. At each nonzero step it drills the given beam and its
    ''' neighbour, then adds a tie of m_TieLength if ties are on. The first-odd flag changes which
    ''' neighbour is drilled.
    ''' </summary>
    Private Sub CreateTiesForOnePair(ByVal ptTieOrg As DSCGEOMCOMLib.Point3d, _
                                     ByVal iFloorBeamIndex As Integer, _
                                     Optional ByVal IsFirstOdd As Boolean = False)

        Dim dTieDistFromBeamStart As Double
        Dim iTieCounter As Integer
        Dim iTieCounterIdx As Integer = 0
        Dim TieBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim Tie1BeamDir As New DSCGEOMCOMLib.Point3dClass
        Dim Tie2BeamDir As New DSCGEOMCOMLib.Point3dClass
        Dim ptTieSetoutPosition As DSCGEOMCOMLib.Point3d
        Dim HoleCS As New DSCGEOMCOMLib.CS3dClass
        Dim vTieDx As New DSCGEOMCOMLib.Vector3dClass
        Dim vTieYDirection As New DSCGEOMCOMLib.Vector3dClass
        Dim vTiedisattt As DSCGEOMCOMLib.Vector3d

        ' Both tie ends start at the pair origin and are then pushed half the tie length each way
        ' along X.
        Tie1BeamDir.setFrom(ptTieOrg)
        Tie2BeamDir.setFrom(ptTieOrg)

        ' Copies rather than the shared vectors, because these are scaled in place below.
        vTieDx.setFrom(m_StructCs.XAxis)
        vTieYDirection.setFrom(m_TieYDirection)

        'creating tie CS same as hole cs
        HoleCS.Origin = m_StructCs.Origin
        ' The hole CS is turned so its Z axis runs along the CS X axis, across the beams; its
        ' origin is replaced at each tie.
        HoleCS.XAxis = m_StructCs.YAxis
        HoleCS.YAxis = m_StructCs.ZAxis
        HoleCS.ZAxis = m_StructCs.XAxis


        'calculate the ties end point and start point
        vTieDx.Multiply(m_TieLength * 0.5)
        ' After this, Tie1BeamDir is half a tie length ahead of the origin along X.
        Tie1BeamDir.Add(vTieDx)
        ' The reversed vector pushes the other end the same distance back.
        vTieDx.Multiply(-1.0)


        Tie2BeamDir.Add(vTieDx)
        ptTieSetoutPosition = New DSCGEOMCOMLib.Point3dClass
        vTiedisattt = New DSCGEOMCOMLib.Vector3dClass

        ' Hole pattern origin relative to the tie point: the stagger removed and the row-centring
        ' offset added.
        vTiedisattt.setFrom(m_vStaggered)
        vTiedisattt.Multiply(-1.0)
        vTiedisattt = vTiedisattt.Add(m_HoleOrgZOffset)

        ' One pass per continuous span; each pass starts where the previous one reached the span
        ' end.
        Do While iTieCounterIdx < Me.Item(JO_NO_OF_CONTINUOUS_SPANS_OVER).Value
            ' Walks the first three step slots; the last slot is handled after the loop.
            For iTieCounter = 0 To m_TiesDistances.Length - 2 Step 1
                dTieDistFromBeamStart = m_TiesDistances.GetValue(iTieCounter)
                ' A zero slot places nothing and does not move the ends.
                If dTieDistFromBeamStart > 0 Then
                    ' Normalise before scaling, since the vector still holds the previous step.
                    vTieYDirection.Normalize()
                    vTieYDirection.Multiply(dTieDistFromBeamStart)
                    Tie1BeamDir.Add(vTieYDirection)
                    Tie2BeamDir.Add(vTieYDirection)
                    ' The holes are set out from one tie end point, moved by the pattern offset.
                    ptTieSetoutPosition.setFrom(Tie1BeamDir)

                    ptTieSetoutPosition.Add(vTiedisattt)

                    HoleCS.Origin = ptTieSetoutPosition

                    Dim curFloorBeam As AstSTEELAUTOMATIONLib.StraightBeam
                    ' Valid because beams fill the first output slots.
                    curFloorBeam = m_OutputObjs.Item(iFloorBeamIndex)

                    CreateHoles(HoleCS, curFloorBeam)

                    ' The lone first beam's call with index 1 also drills beam 0. Other calls
                    ' drill the next beam unless the index is already the last beam.
                    If (IsFirstOdd) Then
                        If iFloorBeamIndex = 1 Then
                            curFloorBeam = m_OutputObjs.Item(0)
                            CreateHoles(HoleCS, curFloorBeam)
                        End If
                    Else
                        If iFloorBeamIndex + 1 < m_TotalNoOfBeam Then
                            curFloorBeam = m_OutputObjs.Item(iFloorBeamIndex + 1)
                            CreateHoles(HoleCS, curFloorBeam)
                        End If
                    End If

                    ' Holes are drilled even when ties are switched off.
                    If Not CBool(Me.Item(JO_CREATE_TIES_OVER).Value = 0) Then
                        m_TieRole = ConstructionHelpers.ConstructRole(Me.Item(JS_MODEL_ROLE_TIE).Value & "#" & m_TieRoleIncr.ToString, CType(203, AstSTEELAUTOMATIONLib.eClassType), False)
                        Call AttribBeamEnable(m_TieRole)
                        m_TieRoleIncr += 1
                        ' The tie uses the standards row's type text as section class and the
                        ' current CS.
                        TieBeam = ThisJoint.CreateStraightBeam(m_TieTypeNameText, m_TieSectionName, m_TieRole, Tie1BeamDir, Tie2BeamDir, m_StructCs)

                        TieBeam.Material = CType(Me.Item(JD_TIE_MATERIAL).Value, String)
                        TieBeam.Coating = CType(Me.Item(JD_TIE_COATING).Value, String)
                        m_OutputObjs.[Add](TieBeam)
                    End If
                End If
            Next

            ' Moves both ends on to the span end so the next span starts there.
            dTieDistFromBeamStart = m_TiesDistances(m_TiesDistances.Length - 1)
            vTieYDirection.Normalize()
            vTieYDirection.Multiply(dTieDistFromBeamStart)

            Tie1BeamDir.Add(vTieYDirection)
            Tie2BeamDir.Add(vTieYDirection)
            ' Counts spans against the effective span number; inset floors always use 1.
            iTieCounterIdx += 1
        Loop

    End Sub

    ''' <summary>
    ''' Adds a hole pattern for the given hole CS to a beam: columns spaced by the odd-beam tie
    ''' offset, and hole rows spaced by the row spacing. Round holes make one pattern object; square
    ''' holes are made by a helper and each returned object is added. Other shape texts add nothing.
    ''' </summary>
    Private Sub CreateHoles(ByVal HoleCS As DSCGEOMCOMLib.CS3d, _
                            ByRef curBeam As AstSTEELAUTOMATIONLib.StraightBeam)
        Select Case Me.m_HoleShape
            Case "Round"
                ' The pattern is given the shared hole role created in CreateTies.
                Dim Hole As AstSTEELAUTOMATIONLib.Hole = curBeam.CreateHolePattern(m_HoleRole, 1, 2, m_HoleDia, 2, HoleCS)
                ' m_NoOfHolesXdir columns at the odd-beam tie offset and m_NoOfHoles rows at
                ' m_CenterToCenter.
                Hole.SetRectangularArrangerInfo(Me.Item(J4_ODD_BEAM_TIE_OFFSET).Value, m_CenterToCenter, m_NoOfHolesXdir, m_NoOfHoles)

                m_OutputObjs.[Add](Hole)

            ' Square holes use the hole diameter as both side lengths.
            Case "Square"
                Dim SquareHoles As AstSTEELAUTOMATIONLib.AstObjectsArr
                ' Same columns, rows and spacings as the round holes.
                SquareHoles = CreateASObjects.CreateRectangularHoles(curBeam, HoleCS, m_HoleDia, m_HoleDia, m_NoOfHolesXdir, m_NoOfHoles, Me.Item(J4_ODD_BEAM_TIE_OFFSET).Value, m_CenterToCenter)

                For Each ast As AstSTEELAUTOMATIONLib.IAstObject In SquareHoles
                    m_OutputObjs.Add(ast)
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when the profile has a master row whose column 10 holds 1, the same flag
    ''' that enables the inset cleat hole adjustment.
    ''' </summary>
    Friend Function GetLegGaugeLine() As Boolean
        Dim iSearchKey As Object
        Dim Mastertable As New DSCODBCCOMLib.OdbcTable
        Mastertable.SetCurrent(SUPPRT_TBL_MASTER_ENTRY)
        Mastertable.AddSearchCriteria(0, Me.Item(J1_BEAM_PROFILE).Value)
        iSearchKey = Mastertable.Search()

        ' A missing profile row gives False.
        If CType(iSearchKey.ToString, String) = "-1" Then
            Return (False)
        End If

        Mastertable.SetCurrentKey(iSearchKey)

        ' Any value other than 1 in column 10 gives False.
        If CBool(Not Mastertable.GetAt(10) = 1) Then
            Return (False)
        End If

        Return (True)
    End Function

    ''' <summary>
    ''' Follows the same chain as ReadFromSupportTables, from profile to master to standards to tie
    ''' types, and returns the tie type text in column 5, or "None" when the profile or the tie-type
    ''' row is not found.
    ''' </summary>
    Friend Function GetTieType() As String
        Dim iSearchKey As Object
        Dim Mastertable, standardsTable, tieCombTable As New DSCODBCCOMLib.OdbcTable

        '---read from Master beam table
        Mastertable.SetCurrent(SUPPRT_TBL_MASTER_ENTRY)
        Mastertable.AddSearchCriteria(0, Me.Item(J1_BEAM_PROFILE).Value)
        iSearchKey = Mastertable.Search()
        ' A missing master row returns "None" straight away.
        If CType(iSearchKey.ToString, String) = "-1" Then
            Return (MODEL_ROLE_HOLES)
        End If

        Mastertable.SetCurrentKey(iSearchKey)

        '------Temporary tables
        standardsTable.SetCurrent(SUPPRT_TBL_STANDARDS)
        ' Standards row found through master column 4, as in ReadFromSupportTables.
        standardsTable.AddSearchCriteria(1, Mastertable.GetAt(4))

        iSearchKey = -1
        iSearchKey = standardsTable.Search()
        standardsTable.SetCurrentKey(iSearchKey)

        tieCombTable.SetCurrent(TIE_TYPES_TBL)
        tieCombTable.AddSearchCriteria(3, standardsTable.GetAt(4))
        tieCombTable.AddSearchCriteria(4, standardsTable.GetAt(5))

        iSearchKey = -1
        iSearchKey = tieCombTable.Search()

        ' No tie type for this section and manufacturer gives "None".
        If CType(iSearchKey.ToString, String) = "-1" Then
            Return (MODEL_ROLE_HOLES)
        End If

        tieCombTable.SetCurrentKey(iSearchKey)
        ' Returns column 5 of the matched tie types row.
        Return CType(tieCombTable.GetAt(5), String)
    End Function

    ''' <summary>
    ''' Sets each listed attribute to 1 on a role; it is called for every floor beam and tie role
    ''' before the object using it is created.
    ''' </summary>
    Public Sub AttribBeamEnable(ByRef intBeamRoleMod As AstSTEELAUTOMATIONLib.Role)
        ' Each line below sets one more attribute flag to 1.
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_LOCKED) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_SPLICEABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_ALLOW_ADD_COPES) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_SET_OUT_FOR_LAP) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_ALLOW_CUT) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_MATERIAL_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_COATING_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_SOURCING_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_LENGTH_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_FRONT_MARK_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_WEIGHT_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_REFERENCE_NUMBER_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_ALTERNATIVE_PROFILE_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_FABRICATOR_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_SUB_CONTRACTOR_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_REFERENCE_ELEVATION_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_DESIGN_STATUS_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_BEND_FACTOR_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_FINISH_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_SECTION_BITMAP_ENABLE) = 1
        intBeamRoleMod.Attribute(eAttributeCodes.DSC_BEAM_ALTERNATIVE_DESCRIPTION_ENABLE) = 1

    End Sub

    ''' <summary>
    ''' Positions the defaults table on its "Default" row, or sets the four default material and
    ''' coating properties to "-".
    ''' </summary>
    Private Sub ReadNonPersistentDefaults()
        DefaultsTable.SetCurrent(DefaultsTableName)
        DefaultsTable.AddSearchCriteria(0, "Default")

        ' The type of the returned key decides between the two branches below.
        Dim curKey As Object = DefaultsTable.Search()

        Dim curType As Type = curKey.GetType
        Dim CheckType As Integer
        ' A key whose type is not an integer type is used to position the table.
        If Not curType.IsInstanceOfType(CheckType) Then
            DefaultsTable.SetCurrentKey(curKey)
        Else
            ' Otherwise the default material and coating texts fall back to "-".
            Me.Item("BeamMaterialDFT").Value = "-"
            Me.Item("TieMaterialDFT").Value = "-"

            Me.Item("BeamCoatingDFT").Value = "-"

            Me.Item("TieCoatingDFT").Value = "-"
        End If
    End Sub
#End Region

#Region " Protected "
    ''' <summary>
    ''' Changes the floor type and template table with the same mapping as New, without adding or
    ''' re-registering any properties.
    ''' </summary>
    Protected Overloads Sub SetRequiredType(ByVal FloorType As eMezzanineFloorTypes)
        Me.FloorType = FloorType

        ' Values outside the three cases leave the template unchanged.
        Select Case FloorType
            Case eMezzanineFloorTypes.kMezzOverSail
                TemplateTableName = OVERSAIL_TPT_NAME
            Case eMezzanineFloorTypes.kMezzDirect
                TemplateTableName = DIRECT_TPT_NAME
            Case eMezzanineFloorTypes.kMezzInset
                TemplateTableName = INSET_TPT_NAME
        End Select

    End Sub

    ''' <summary>
    ''' Copies user values into the effective Over properties by floor type, following the same
    ''' rules as ReadFromSupportTables.
    ''' </summary>
    Protected Sub SetOverideValues()
        Select Case FloorType
            ' Oversail takes both the vertical offset and the span count from the user.
            Case eMezzanineFloorTypes.kMezzOverSail
                Me.Item(JO_VERTICAL_OFFSET_OVER).Value = Me.Item(J1_VERTICAL_OFFSET).Value
                Me.Item(JO_NO_OF_CONTINUOUS_SPANS_OVER).Value = Me.Item(J3_NO_OF_CONTINUOUS_SPANS).Value

            ' Direct fix has no vertical offset and no cleat adjustment, but keeps the user span
            ' count.
            Case eMezzanineFloorTypes.kMezzDirect
                Me.Item(JO_VERTICAL_OFFSET_OVER).Value = 0
                Me.Item("AdjEqCleatHolesOver").Value = 0
                Me.Item(JO_NO_OF_CONTINUOUS_SPANS_OVER).Value = Me.Item(J3_NO_OF_CONTINUOUS_SPANS).Value

            ' Inset uses a user-defined vertical offset, the user cleat adjustment and a single
            ' span.
            Case eMezzanineFloorTypes.kMezzInset
                Me.Item("VerticalOffsetTypeOver").Value = "UserDefined"
                Me.Item(JO_VERTICAL_OFFSET_OVER).Value = Me.Item(J1_VERTICAL_OFFSET).Value
                Me.Item("AdjEqCleatHolesOver").Value = Me.Item(J3_ADJUST_EQUQL_CLEAT_HOLES).Value
                Me.Item(JO_NO_OF_CONTINUOUS_SPANS_OVER).Value = 1
        End Select
    End Sub

#End Region

End Class
