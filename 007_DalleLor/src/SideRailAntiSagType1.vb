Imports System.Math
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Partial Public Class SideRailAntiSagType1
    Inherits AstCADSRuleBase

#Region "Properties"

    '*** STRUTS ****
    'PARAMETERS tab
    Friend Const P_STRUT_SYSTEM_TYPE As String = "StrutSystemType"

    Friend Const P_STRUT_TYPE As String = "StrutType"

    Friend Const P_SETTINGOUT_1 As String = "SettingOut1"
    Friend Const P_SETTINGOUT_2 As String = "SettingOut2"
    Friend Const P_SETTINGOUT_3 As String = "SettingOut3"
    Friend Const P_SETTINGOUT_4 As String = "SettingOut4"

    Friend Const P_CLADDING_RESTRAINT As String = "CladdingType"

    'Side Rail Diagonal Brace tab
    Friend Const P_DIAGONAL_BRACE_RAIL_LEVELS As String = "DiagonalBraceRailLevels"

    Friend Const P_DB_TOP_FIXING_TYPE_LEFT As String = "TopFixingListTypeLeft"
    Friend Const P_DB_TOP_FIXING_TYPE_RIGHT As String = "TopFixingListTypeRight"

    Friend Const P_TOP_FIXING_LEFT As String = "TopFixingLeft"
    Friend Const P_TOP_FIXING_RIGHT As String = "TopFixingRight"

    Friend Const P_SETTINGOUT_X_LEFT As String = "SettingOutXLeft"
    Friend Const P_SETTINGOUT_X_RIGHT As String = "SettingOutXRight"

    Friend Const P_SETTINGOUT_Y_LEFT As String = "SettingOutYLeft"
    Friend Const P_SETTINGOUT_Y_RIGHT As String = "SettingOutYRight"

    'Diagonal Brace Top Fixing tab
    Friend Const P_EQUAL_SETTINGOUT As String = "TopFixingEqualBothSides"
    Friend Const P_DDB_TOP_FIXING_OFFSET As String = "DDBFixingOffset"

    Friend Const P_FIXING_PLATE_PROJECTION As String = "PlateProjectionDBTF"
    Friend Const P_FIXING_PLATE_WIDTH As String = "PlateWidthDBTF"
    Friend Const P_FIXING_PLATE_THICKNESS As String = "PlateThicknessDBTF"

    Friend Const P_BRACKET_POSITION As String = "BracketPositionDBTF"
    Friend Const P_BRACKET_EDGE_DISTANCE As String = "BracketPositionDistanceDBTF"

    '*** Create Anti Sag Struts 
    Friend Const P_MINIMUM_DB_ANGLE As String = "MinAngleOfDiagonalBrace"

    Friend Const P_STRUT_MATERIAL As String = "StrutMaterial"
    Friend Const P_STRUT_COATING As String = "StrutCoating"
    Friend Const P_STRUT_NAME As String = "StrutName"
    Friend Const P_STRUT_COMMODITY As String = "StrutCommodity"
    Friend Const P_STRUT_ROLE_NAME As String = "StrutModelRoleName"

    '*** Create Diagonal Braces and Top and Bottom Cleats
    Friend Const P_DIAGONAL_BRACE_MATERIAL As String = "DiagonalBraceMaterial"
    Friend Const P_DIAGONAL_BRACE_COATING As String = "DiagonalBraceCoating"
    Friend Const P_DIAGONAL_BRACE_NAME As String = "DiagonalBraceName"
    Friend Const P_DIAGONAL_BRACE_COMMODITY As String = "DiagonalBraceCommodity"
    Friend Const P_DIAGONAL_BRACE_ROLE_NAME As String = "DiagonalBraceModelRoleName"

    Friend Const P_FIXING_BRACKET_MATERIAL As String = "FixingBracketMaterial"
    Friend Const P_FIXING_BRACKET_COATING As String = "FixingBracketCoating"
    Friend Const P_FIXING_BRACKET_NAME As String = "FixingBracketName"
    Friend Const P_FIXING_BRACKET_COMMODITY As String = "FixingBracketCommodity"
    Friend Const P_FIXING_BRACKET_ROLE_NAME As String = "FixingBracketModelRoleName"

    Friend Const P_STRUT_FIXING_MATERIAL As String = "StrutFixingMaterial"
    Friend Const P_STRUT_FIXING_COATING As String = "StrutFixingCoating"
    Friend Const P_STRUT_FIXING_NAME As String = "StrutFixingName"
    Friend Const P_STRUT_FIXING_COMMODITY As String = "StrutFixingCommodity"
    Friend Const P_STRUT_FIXING_ROLE_NAME As String = "StrutFixingModelRoleName"

    Friend Const P_STRUT_BOLTS_TYPE As String = "StrutBoltsType"
    Friend Const P_STRUT_BOLTS_GRADE As String = "StrutBoltsGrade"
    Friend Const P_STRUT_BOLTS_ASSEMBLY As String = "StrutBoltsAssembly"
    Friend Const P_STRUT_BOLTS_COATING As String = "StrutBoltsCoating"
    Friend Const P_STRUT_BOLTS_ROLE_NAME As String = "StrutBoltsModelRoleName"

    Friend Const P_DB_FIXING_BOLTS_TYPE As String = "DiagonalBraceFixingBoltsType"
    Friend Const P_DB_FIXING_BOLTS_GRADE As String = "DiagonalBraceFixingBoltsGrade"
    Friend Const P_DB_FIXING_BOLTS_ASSEMBLY As String = "DiagonalBraceFixingBoltsAssembly"
    Friend Const P_DB_FIXING_BOLTS_COATING As String = "DiagonalBraceFixingBoltsCoating"
    Friend Const P_DB_FIXING_BOLTS_ROLE_NAME As String = "DiagonalBraceFixingBoltsModelRoleName"

    Friend Const P_FP_UPPER_WELD_TYPE As String = "UpperWeldTypeDBTFP"
    Friend Const P_FP_UPPER_WELD_SURFACE_SHAPE As String = "UpperWeldSurfaceShapeDBTFP"
    Friend Const P_FP_UPPER_WELD_PREPARATION As String = "UpperWeldPreparationDBTFP"
    Friend Const P_FP_UPPER_WELD_THICKNESS As String = "UpperWeldSizeDBTFP"

    Friend Const P_FP_LOWER_WELD_TYPE As String = "LowerWeldTypeDBTFP"
    Friend Const P_FP_LOWER_WELD_SURFACE_SHAPE As String = "LowerWeldSurfaceShapeDBTFP"
    Friend Const P_FP_LOWER_WELD_PREPARATION As String = "LowerWeldPreparationDBTFP"
    Friend Const P_FP_LOWER_WELD_THICKNESS As String = "LowerWeldSizeDBTFP"
    Friend Const P_FP_LOWER_WELD_DISTANCE As String = "LowerWeldDistanceFromUpperDBTFP"

    Friend Const P_FP_WELD_LOCATION As String = "WeldLocationDBTFP"
    Friend Const P_FP_WELD_SINGLE_LENGHT As String = "WeldSingleLengthDBTFP"
    Friend Const P_FP_WELD_CONTINUOUS As String = "WeldContinuousDBTFP"
    Friend Const P_FP_WELD_TEXT As String = "WeldTextDBTFP"

    Friend Const P_UPPER_WELD_TYPE As String = "UpperWeldTypeStrut"
    Friend Const P_UPPER_WELD_SURFACE_SHAPE As String = "UpperWeldSurfaceShapeStrut"
    Friend Const P_UPPER_WELD_PREPARATION As String = "UpperWeldPreparationStrut"
    Friend Const P_UPPER_WELD_THICKNESS As String = "UpperWeldSizeStrut"

    Friend Const P_LOWER_WELD_TYPE As String = "LowerWeldTypeStrut"
    Friend Const P_LOWER_WELD_SURFACE_SHAPE As String = "LowerWeldSurfaceShapeStrut"
    Friend Const P_LOWER_WELD_PREPARATION As String = "LowerWeldPreparationStrut"
    Friend Const P_LOWER_WELD_THICKNESS As String = "LowerWeldSizeStrut"
    Friend Const P_LOWER_WELD_DISTANCE As String = "LowerWeldDistanceFromUpperStrut"

    Friend Const P_WELD_LOCATION As String = "WeldLocationStrut"
    Friend Const P_WELD_SINGLE_LENGHT As String = "WeldSingleLengthStrut"
    Friend Const P_WELD_CONTINUOUS As String = "WeldContinuousStrut"
    Friend Const P_WELD_TEXT As String = "WeldTextStrut"

    Friend Const P_DIAGONAL_BRACE_PREFIX As String = "DiagonalBracePrefix"
    Friend Const P_VERTICAL_STRUT_PREFIX As String = "VerticalStrutPrefix"
    Friend Const P_RESTRAINT_STRUT_PREFIX As String = "RestraintStrutPrefix"
    Friend Const P_FIXING_BRACKET_PREFIX As String = "FixingBracketPrefix"

    Friend Const P_SIDE_RAIL_BAY_SPAN As String = "SideRailBaySpan"


    Friend Const P_NUMBER_OF_RAILS As String = "NumberOfRails"

    '*** HOLE tab ***
    Friend Const P_FIRST_COLUMN As String = "FirstCol"
    Friend Const P_SECOND_COLUMN As String = "SecondCol"

    '*** Cladding Rail Properties ***
    Friend Const P_RAIL As String = "Rail"
    Friend Const P_TYPE As String = "Type"
    Friend Const P_NUMBER_OF_ROWS As String = "NumberOfRows"
    Const NO_OF_ROWS As Integer = 3

#End Region

#Region "Declarations"

    Private m_SupportTableName As String

    Private m_JointDialogCaption As Long

    Dim m_LevelCount As Short = 0
    Private m_RowCount As Short = 0

    Dim m_IsDiagonalBrace() As Boolean
    Dim m_IsSingleDiagonalBrace As Boolean(,)

    Dim m_NumberOfSideRails As Short

    'Setting Out Properties
    Dim m_SettingOut(3) As Single
    Dim m_SettingOutXLeft As Single
    Dim m_SettingOutYLeft As Single
    Dim m_SettingOutXRight As Single
    Dim m_SettingOutYRight As Single
    Dim m_SettingOutXCleat As Single
    Dim m_SettingOutYCleat As Single

    Dim m_SideRailHeight As Double
    Dim m_SideRailThickness As Double
    Dim m_SideRailGuageLines As Short
    Dim m_SideRailGuageLine1 As Double
    Dim m_SideRailGuageLine2 As Double

    Dim m_MidSpanLimit As Double
    Dim m_ThirdSpanLimit As Double
    Dim m_QuarterSpanLimit As Double

    Dim m_DiagonalBraceTypeNameText As String
    Dim m_DiagonalBraceSectionName As String
    Dim m_DoubleDiagonalBraceSectionName As String
    Dim m_DiagonalBraceCleatTypeNameText As String
    Dim m_DiagonalBraceCleatSectionName As String
    Dim m_DiagonalBraceRole As Role
    Dim m_FixingBracketsRole As Role
    Dim m_DiagonalBraceBoltsRole As Role

    '*** Side Rail Purlin Hole Properties ***
    Dim m_StrutRailHoleType As String
    Dim m_StrutNumHoleOnRail_Y As Short
    Dim m_StrutHolesPitchAlong As Double

    '*** Strut Bolts Properties ***
    Dim m_StrutBoltsDiameter As Single

    '*** Diag Properties ***
    Dim m_DiagonalBraceOffset_Z As Single
    Dim m_DiagonalBraceOffset_Z_RailCleat As Single
    Dim m_DiagonalBraceShorternStart As Single
    Dim m_DiagonalBraceShorternEnd As Single
    Dim m_DiagonalBraceCleatBoltDia As Single

    Dim m_MemberStandards As String
    Dim m_DBFBStds As Integer

    Dim m_FBOffsetFromRail As Double = 0
    Dim m_FBRefHoles As Integer = 1
    Dim m_FBOffsetfromRefHoles As Double = 0
    Dim m_FBOrientationWithColumn As Integer = 1

    Dim m_DBOffsetFromFB As Double = 0
    Dim m_DBOrientationWithColumn As Integer = -1

    Dim m_RailCleatThk As Double = 4

    Dim m_4HolesMayReqd As Boolean = False

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        Try
            Me.Version = 1
            m_SupportTableName = "UK_SPT_ColdRolledAccessories"

            '*** 1. Add the Joint properties to the PropertyList Collection ***
            Dim B As JointPropertyList = Me.JointProperties

            With B
                .Add(P_STRUT_SYSTEM_TYPE, "Standard", ePersistency.Persistent, 1)
                .Add(P_SETTINGOUT_1, 1000.0#, ePersistency.Persistent, 1, _
                        New NonNegativeValidation, True)
                .Add(P_SETTINGOUT_2, 0.0#, ePersistency.Persistent, 1, _
                       New NonNegativeValidation, True)
                .Add(P_SETTINGOUT_3, 0.0#, ePersistency.Persistent, 1, _
                        New NonNegativeValidation, True)

                .Add(P_SETTINGOUT_4, 0.0#, ePersistency.Persistent, 1, Nothing, False, False)
                .Add(P_CLADDING_RESTRAINT, "Restrained", ePersistency.Persistent, 1)
                .Add(P_STRUT_TYPE, "", ePersistency.Persistent, 1, Nothing, False, False)

                .Add(P_DIAGONAL_BRACE_RAIL_LEVELS, "1", ePersistency.Persistent, 1)

                .Add(P_DB_TOP_FIXING_TYPE_LEFT, 1, ePersistency.Persistent, 1, Nothing, False, False)
                .Add(P_DB_TOP_FIXING_TYPE_RIGHT, 1, ePersistency.Persistent, 1, Nothing, False, False)

                .Add(P_TOP_FIXING_LEFT, "RailCleat", ePersistency.Persistent, 1)
                .Add(P_TOP_FIXING_RIGHT, "RailCleat", ePersistency.Persistent, 1)

                .Add(P_SETTINGOUT_X_LEFT, 35.0, ePersistency.Persistent, 1, _
                      New NonNegativeValidation, True)
                .Add(P_SETTINGOUT_X_RIGHT, 35.0, ePersistency.Persistent, 1, _
                      New NonNegativeValidation, True)

                .Add(P_SETTINGOUT_Y_LEFT, 100.0, ePersistency.Persistent, 1, _
                     New NonNegativeValidation, True)
                .Add(P_SETTINGOUT_Y_RIGHT, 100.0, ePersistency.Persistent, 1, _
                      New NonNegativeValidation, True)

                .Add(P_EQUAL_SETTINGOUT, 1, ePersistency.Persistent, 1)
                .Add(P_DDB_TOP_FIXING_OFFSET, 100.0#, ePersistency.Persistent, 1, New NonNegativeValidation, True)

                .Add(P_FIXING_PLATE_PROJECTION, 10.0, ePersistency.Persistent, 1)
                .Add(P_FIXING_PLATE_WIDTH, 70.0, ePersistency.Persistent, 1)
                .Add(P_FIXING_PLATE_THICKNESS, 10.0, ePersistency.Persistent, 1)

                .Add(P_BRACKET_POSITION, "BracketFlush", ePersistency.Persistent, 1)
                .Add(P_BRACKET_EDGE_DISTANCE, 25.0, ePersistency.Persistent, 1)

                .Add(P_MINIMUM_DB_ANGLE, 30, ePersistency.Static, 1, Nothing, True, False)

                .Add(P_STRUT_MATERIAL, "ColdRolled", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_COATING, "Zink", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_NAME, "", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_COMMODITY, "", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_ROLE_NAME, "Cold_Rolled_Strut", ePersistency.Persistent, 1, Nothing, True, False)

                .Add(P_DIAGONAL_BRACE_MATERIAL, "ColdRolled", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_DIAGONAL_BRACE_COATING, "Zink", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_DIAGONAL_BRACE_NAME, "", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_DIAGONAL_BRACE_COMMODITY, "", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_DIAGONAL_BRACE_ROLE_NAME, "Cold_Rolled_Diag_Tie", ePersistency.Persistent, 1, Nothing, True, False)


                .Add(P_FIXING_BRACKET_MATERIAL, "ColdRolled", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FIXING_BRACKET_COATING, "Zink", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FIXING_BRACKET_NAME, "", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FIXING_BRACKET_COMMODITY, "", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FIXING_BRACKET_ROLE_NAME, "Cold_Rolled_Acc", ePersistency.Persistent, 1, Nothing, True, False)


                .Add(P_STRUT_FIXING_MATERIAL, "ColdRolled", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_FIXING_COATING, "Zink", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_FIXING_NAME, "", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_FIXING_COMMODITY, "", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_FIXING_ROLE_NAME, "Cold_Rolled_Acc", ePersistency.Persistent, 1, Nothing, True, False)

                .Add(P_DB_FIXING_BOLTS_TYPE, "SET", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_DB_FIXING_BOLTS_GRADE, "4.6", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_DB_FIXING_BOLTS_ASSEMBLY, "Standard", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_DB_FIXING_BOLTS_COATING, "BZP", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_DB_FIXING_BOLTS_ROLE_NAME, "Bolt", ePersistency.Static, 1, Nothing, True, False)

                .Add(P_STRUT_BOLTS_TYPE, "SET", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_BOLTS_GRADE, "8.8", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_BOLTS_ASSEMBLY, "Standard", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_BOLTS_COATING, "BZP", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_STRUT_BOLTS_ROLE_NAME, "Bolt", ePersistency.Static, 1, Nothing, True, False)

                .Add(P_FP_UPPER_WELD_TYPE, 9, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_UPPER_WELD_SURFACE_SHAPE, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_UPPER_WELD_PREPARATION, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_UPPER_WELD_THICKNESS, 6.0, ePersistency.Persistent, 1, Nothing, True, True)
                .Add(P_FP_LOWER_WELD_TYPE, 9, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_LOWER_WELD_SURFACE_SHAPE, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_LOWER_WELD_PREPARATION, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_LOWER_WELD_THICKNESS, 6.0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_LOWER_WELD_DISTANCE, 10.0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_WELD_LOCATION, "Shop", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_WELD_SINGLE_LENGHT, 0.0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_WELD_CONTINUOUS, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FP_WELD_TEXT, "", ePersistency.Static, 1, Nothing, True, False)

                .Add(P_UPPER_WELD_TYPE, 9, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_UPPER_WELD_SURFACE_SHAPE, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_UPPER_WELD_PREPARATION, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_UPPER_WELD_THICKNESS, 6.0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_LOWER_WELD_TYPE, 9, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_LOWER_WELD_SURFACE_SHAPE, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_LOWER_WELD_PREPARATION, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_LOWER_WELD_THICKNESS, 6.0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_LOWER_WELD_DISTANCE, 10.0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_WELD_LOCATION, "Shop", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_WELD_SINGLE_LENGHT, 0.0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_WELD_CONTINUOUS, 0, ePersistency.Static, 1, Nothing, True, False)
                .Add(P_WELD_TEXT, "", ePersistency.Static, 1, Nothing, True, False)

                .Add(P_DIAGONAL_BRACE_PREFIX, "DB", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_VERTICAL_STRUT_PREFIX, "VS", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_RESTRAINT_STRUT_PREFIX, "RS", ePersistency.Static, 1, Nothing, True, False)
                .Add(P_FIXING_BRACKET_PREFIX, "FB", ePersistency.Static, 1, Nothing, True, False)

                .Add(P_SIDE_RAIL_BAY_SPAN, CDbl(0), ePersistency.Persistent, 1, Nothing, False, False)

                .Add(P_NUMBER_OF_RAILS, 1, ePersistency.Persistent, 1, Nothing, False, False)

                .Add(P_NUMBER_OF_ROWS, CInt(1), ePersistency.Persistent, 1, Nothing, False, False)

                .Add(P_FIRST_COLUMN, "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.Table)
                .Add(P_SECOND_COLUMN, "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.Table)
                .Add(P_RAIL, "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.Position)
                .Add(P_TYPE, "", ePersistency.Persistent, 1, Nothing, False, True)
            End With
        Catch e As Exception
            MsgBox(e.ToString)
        End Try

    End Sub

#End Region

#Region "Methods overriding"

    Protected Property JointDialogCaption() As Long
        Get
            Return m_JointDialogCaption
        End Get
        Set(ByVal Value As Long)
            m_JointDialogCaption = Value
        End Set
    End Property

#End Region

#Region "Methods overriding"

    Public Overrides Sub CreateMyObjects()

        Dim Title As String = DatabaseUtilities.GetUPSString(JointDialogCaption)

        Try
            Dim FirstColumn As StraightBeam = ThisJoint.InputObjects.Item(0)
            Dim SecondColumn As StraightBeam = ThisJoint.InputObjects.Item(1)
            Dim Rails As AstObjectsArr = ThisJoint.CreateObjectsArray
            Dim Rail As StraightBeam = ThisJoint.InputObjects.Item(2)

            Me("FirstCol").Value = FirstColumn.getProfType.getKey
            Me("SecondCol").Value = SecondColumn.getProfType.getKey

            Me("Rail").Value = Rail.getProfType.getKey
            Me("Type").Value = "Type1"

            For index As Short = 2 To ThisJoint.InputObjects.Count - 1
                Rails.Add(ThisJoint.InputObjects.Item(index))
            Next

            m_NumberOfSideRails = Rails.Count
            Me(P_NUMBER_OF_RAILS).Value = Rails.Count


            Dim Members As New OdbcTable
            Dim ManufactureStandards As New OdbcTable

            Members.SetCurrent("UK_SPT_CR_Accessories")

            Try
                SideRailsValidation(Rails, Members, ManufacturerName, 10)
            Catch ex As System.Runtime.InteropServices.COMException
                Title = DatabaseUtilities.GetGUIString(83564)
                Throw ex
            End Try

            Dim ManufacturerStandards As String = Members.GetAt(13)

            m_MemberStandards = Members.GetAt(13) ' CW/HW/TW
            m_DBFBStds = Members.GetAt(16) ' 1,2,3

            Dim DBFBValsTable As New OdbcTable
            DBFBValsTable.SetCurrent("UK_SPT_CR_Acc_DBandFB_SR")

            DBFBValsTable.SetCurrentKey("SR_RC_DBFB_" & m_MemberStandards & "_" & Trim(Str(m_DBFBStds)))

            m_FBOffsetFromRail = DBFBValsTable.GetAt(1)
            m_FBOffsetFromRail -= m_RailCleatThk

            m_FBRefHoles = DBFBValsTable.GetAt(2)
            m_FBOffsetfromRefHoles = DBFBValsTable.GetAt(3)
            m_FBOrientationWithColumn = DBFBValsTable.GetAt(4)
            m_DBOffsetFromFB = DBFBValsTable.GetAt(5)
            m_DBOrientationWithColumn = DBFBValsTable.GetAt(6)

            ManufactureStandards.SetCurrent("UK_SPT_CR_Accessories_Stds")
            ManufactureStandards.AddSearchCriteria(1, ManufacturerStandards)
            ManufactureStandards.AddSearchCriteria(2, "SideRail")
            ManufactureStandards.AddSearchCriteria(3, Me(P_CLADDING_RESTRAINT).Value)

            'If nothing was found, raise an error
            If ManufactureStandards.Search < 0 Then
                Throw New System.Runtime.InteropServices.COMException(DatabaseUtilities.GetGUIString(83560))
            End If

            Me(P_STRUT_TYPE).Value = ManufactureStandards.GetAt(9)

            Dim _MembersKey As String

            If Me(P_CLADDING_RESTRAINT).Value = "Restrained" Then
                _MembersKey = ManufactureStandards.GetAt(5) & "_" & Members.GetAt(14)
            ElseIf Me(P_CLADDING_RESTRAINT).Value = "NonRestrained" Then
                _MembersKey = ManufactureStandards.GetAt(5) & "_" & Members.GetAt(15)
            End If

            Dim Accessories As New OdbcTable
            Accessories.SetCurrent("UK_SPT_CR_Accessories_Struts")
            Accessories.SetCurrentKey(_MembersKey)

            m_SideRailHeight = Members.GetAt(4)
            m_SideRailThickness = Members.GetAt(5)
            m_SideRailGuageLines = Members.GetAt(6)
            m_SideRailGuageLine1 = Members.GetAt(7)
            m_SideRailGuageLine2 = Members.GetAt(8)

            m_MidSpanLimit = 6100.0#
            m_ThirdSpanLimit = 9000.0#
            m_QuarterSpanLimit = 0.0#

            '*** Side Rail Purlin Hole Properties ***
            m_StrutRailHoleType = CStr(Accessories.GetAt(6))
            m_StrutNumHoleOnRail_Y = CShort(Accessories.GetAt(8))
            m_StrutHolesPitchAlong = CDbl(Accessories.GetAt(9))

            '*** Strut Bolts Properties ***
            m_StrutBoltsDiameter = CSng(Accessories.GetAt(20))

            ColdRolledStrutTypeA.Initialise(Me)
            ColdRolledStrutTypeA.ReadValuesFromTable(Accessories)

            ColdRolledStrutTypeA.MemberThickness = CDbl(m_SideRailThickness)
            ColdRolledStrutTypeA.MemberGuageLine1 = CDbl(m_SideRailGuageLine1)
            ColdRolledStrutTypeA.MemberGuageLine2 = CDbl(m_SideRailGuageLine2)
            ColdRolledStrutTypeA.NumberOfMembers = CShort(m_NumberOfSideRails)

            Dim Role_Bolts As Role = ConstructionHelpers.ConstructRole(Me.Item(P_STRUT_BOLTS_ROLE_NAME).Value() & "#1", CType(406, eClassType))
            Common.EnableBoltAttributes(Role_Bolts)
            ColdRolledStrutTypeA.Role_Bolts = Role_Bolts

            Dim Role_Weld As Role = ConstructionHelpers.ConstructRole("Weld#1", eClassType.clsWeld, True)
            ColdRolledStrutTypeA.Role_Weld = Role_Weld



            Dim DiagonalBraceTable As New OdbcTable
            Dim SectionTable As New OdbcTable


            DiagonalBraceTable.SetCurrent("UK_SPT_CR_Accessories_DiagBrace")
            DiagonalBraceTable.SetCurrentKey("DB_Side_" & ManufacturerStandards)

            m_DiagonalBraceSectionName = DiagonalBraceTable.GetAt(1)
            m_DoubleDiagonalBraceSectionName = DiagonalBraceTable.GetAt(11)
            m_DiagonalBraceCleatSectionName = DiagonalBraceTable.GetAt(2)

            SectionTable.SetCurrent("UK_SPT_CR_Accessories_Sections")

            SectionTable.SetCurrentKey(m_DiagonalBraceSectionName)

            m_DiagonalBraceTypeNameText = SectionTable.GetAt(2)
            m_DiagonalBraceSectionName = SectionTable.GetAt(1)
            SectionTable.SetCurrentKey(m_DoubleDiagonalBraceSectionName)
            m_DoubleDiagonalBraceSectionName = SectionTable.GetAt(1)
            SectionTable.SetCurrentKey(m_DiagonalBraceCleatSectionName)
            m_DiagonalBraceCleatTypeNameText = SectionTable.GetAt(2)
            m_DiagonalBraceCleatSectionName = SectionTable.GetAt(1)


            m_DiagonalBraceOffset_Z = DiagonalBraceTable.GetAt(3)
            m_DiagonalBraceOffset_Z_RailCleat = DiagonalBraceTable.GetAt(12)

            m_DiagonalBraceShorternStart = DiagonalBraceTable.GetAt(4)
            m_DiagonalBraceShorternEnd = DiagonalBraceTable.GetAt(5)
            m_DiagonalBraceCleatBoltDia = DiagonalBraceTable.GetAt(10)


            If Me(P_EQUAL_SETTINGOUT).Value = 1 Then
                Me(P_SETTINGOUT_X_RIGHT).Value = Me(P_SETTINGOUT_X_LEFT).Value
                Me(P_SETTINGOUT_Y_RIGHT).Value = Me(P_SETTINGOUT_Y_LEFT).Value
            End If

            m_SettingOutXLeft = CSng(Me(P_SETTINGOUT_X_LEFT).Value)
            m_SettingOutXRight = CSng(Me(P_SETTINGOUT_X_RIGHT).Value)
            m_SettingOutYLeft = CSng(Me(P_SETTINGOUT_Y_LEFT).Value)
            m_SettingOutYRight = CSng(Me(P_SETTINGOUT_Y_RIGHT).Value)

            m_SettingOutXCleat = CSng(DiagonalBraceTable.GetAt(6))
            m_SettingOutYCleat = CSng(DiagonalBraceTable.GetAt(7))


            Dim RailCS3d As CS3d
            Dim Normal_SystemCS As New Vector3d

            RailCS3d = Rail.getSysCSStart
            SetMirrCS(Rail, RailCS3d)

            Normal_SystemCS.setFrom(RailCS3d.ZAxis)

            ' *** ADD SIGN OF Z-COMP BASED ON DIRECTION OF OTHER PARTS' ****

            Dim Point As New Point3d
            Dim CrossSectionPoint As Point3d = CrossSectionCentre(FirstColumn, eBeamEnd.END_START)

            Point.setFrom(CrossSectionPoint)
            Point.TransformBy(RailCS3d.Matrix3d.Inverse)

            If Point.z > 0.0# Then
                Normal_SystemCS.Multiply(-1.0#)
            End If


            Normal_SystemCS.Normalize()

            Dim X_Axis_Vector_CS3d As New Vector3d

            X_Axis_Vector_CS3d.setFrom(RailCS3d.XAxis)
            X_Axis_Vector_CS3d.Normalize()

            Dim Y_Axis_Vector_CS3d As New Vector3d

            Y_Axis_Vector_CS3d.setFrom(Normal_SystemCS.CrossProduct(X_Axis_Vector_CS3d))
            X_Axis_Vector_CS3d.Normalize()

            Dim SystemCS As New CS3d

            SystemCS.XAxis = X_Axis_Vector_CS3d
            SystemCS.YAxis = Y_Axis_Vector_CS3d
            SystemCS.ZAxis = Normal_SystemCS

            If Y_Axis_Vector_CS3d.z < 0.0# Then
                SystemCS.RotateCSAroundZ(Math.PI)
            End If

            If (SystemCS.YAxis.IsCodirectionalWith(RailCS3d.YAxis) = False) And (m_MemberStandards.IndexOf("CW") >= 0) Then
                m_FBOffsetFromRail = -m_RailCleatThk
            End If

            Dim Centre As Point3d, System_Origin As New Point3d

            Centre = CrossSectionCentre(Rail, eBeamEnd.END_START)

            Dim LeftPlane As New plane
            LeftPlane.CreateFromPointAndNormal(CrossSectionPoint, X_Axis_Vector_CS3d)

            Centre.orthoProject(LeftPlane)

            System_Origin.setFrom(Centre)
            SystemCS.Origin = System_Origin

            Dim OtherCrossSectionPoint As Point3d = CrossSectionCentre(SecondColumn, eBeamEnd.END_START)

            Point.setFrom(OtherCrossSectionPoint)
            Point.TransformBy(SystemCS.Matrix3d.Inverse)

            If Point.x < 0.0# Then
                LeftPlane.CreateFromPointAndNormal(OtherCrossSectionPoint, X_Axis_Vector_CS3d)

                Centre.orthoProject(LeftPlane)

                System_Origin.setFrom(Centre)
                SystemCS.Origin = System_Origin

                SecondColumn = ThisJoint.InputObjects.Item(0)
                FirstColumn = ThisJoint.InputObjects.Item(1)
            End If

            Dim V As New Vector3d

            V.setFrom(SystemCS.ZAxis)
            V.Multiply(Rail.getProfType.getGeometricalData(eProfCommonData.WIDTH) * -0.5)

            System_Origin.Add(V)

            SystemCS.Origin = System_Origin

            LeftPlane.CreateFromPointAndNormal(CrossSectionPoint, X_Axis_Vector_CS3d)

            Dim Point2 As New Point3d
            Point2.setFrom(OtherCrossSectionPoint)
            Point2.orthoProject(LeftPlane)

            Me(P_SIDE_RAIL_BAY_SPAN).Value = Point2.DistanceTo(OtherCrossSectionPoint)



            Select Case Me(P_STRUT_SYSTEM_TYPE).Value
                Case "Standard" 'System type
                    'If the Baylength is >0 and less than 6.1m

                    If Me(P_SIDE_RAIL_BAY_SPAN).Value > 0 AndAlso Me(P_SIDE_RAIL_BAY_SPAN).Value <= m_MidSpanLimit Then 'setting outs
                        Me(P_SETTINGOUT_1).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 2.0#
                        Me(P_SETTINGOUT_2).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 2.0#
                        Me(P_SETTINGOUT_3).Value = 0
                        Me(P_SETTINGOUT_4).Value = 0

                    ElseIf Me(P_SIDE_RAIL_BAY_SPAN).Value > m_MidSpanLimit AndAlso Me(P_SIDE_RAIL_BAY_SPAN).Value <= m_ThirdSpanLimit Then               'System type
                        Me(P_SETTINGOUT_1).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 3.0#
                        Me(P_SETTINGOUT_2).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 3.0#
                        Me(P_SETTINGOUT_3).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 3.0#
                        Me(P_SETTINGOUT_4).Value = 0

                    Else 'baylength is > 9m
                        Me(P_STRUT_SYSTEM_TYPE).Value = "MidSpan"
                        Me(P_SETTINGOUT_1).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 2.0#
                        Me(P_SETTINGOUT_2).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 2.0#
                        Me(P_SETTINGOUT_3).Value = 0.0#
                        Me(P_SETTINGOUT_4).Value = 0.0#
                        MsgBox(DatabaseUtilities.GetGUIString(83569), vbInformation + vbOKOnly, DatabaseUtilities.GetUPSString(JointDialogCaption))
                    End If
                Case "MidSpan"
                    Me(P_SETTINGOUT_1).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 2.0#
                    Me(P_SETTINGOUT_2).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 2.0#
                    Me(P_SETTINGOUT_3).Value = 0.0#
                    Me(P_SETTINGOUT_4).Value = 0.0#

                Case "ThirdSpan"
                    Me(P_SETTINGOUT_1).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 3.0#
                    Me(P_SETTINGOUT_2).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 3.0#
                    Me(P_SETTINGOUT_3).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 3.0#
                    Me(P_SETTINGOUT_4).Value = 0.0#

                Case "QuarterSpan"
                    Me(P_SETTINGOUT_1).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 4.0#
                    Me(P_SETTINGOUT_2).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 4.0#
                    Me(P_SETTINGOUT_3).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 4.0#
                    Me(P_SETTINGOUT_4).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value / 4.0#

                Case "UserDefined" 'setting outs
                    Me(P_SETTINGOUT_4).Value = Me(P_SIDE_RAIL_BAY_SPAN).Value - Me(P_SETTINGOUT_1).Value - Me(P_SETTINGOUT_2).Value - Me(P_SETTINGOUT_3).Value

            End Select

            Dim SettingOut(3) As Double

            SettingOut(0) = Me(P_SETTINGOUT_1).Value
            SettingOut(1) = Me(P_SETTINGOUT_2).Value
            SettingOut(2) = Me(P_SETTINGOUT_3).Value
            SettingOut(3) = Me(P_SETTINGOUT_4).Value

            Dim dFact As Integer = 0
            Dim ii As Integer = 0

            For i As Short = 0 To 3
                If SettingOut(i) > 0 Then
                    m_SettingOut(ii) = CSng(SettingOut(i))
                    ii = ii + 1
                    dFact = dFact + 1
                End If
            Next
            Me(P_NUMBER_OF_ROWS).Value = dFact - 1

            ReDim Preserve m_IsDiagonalBrace(m_NumberOfSideRails - 1)
            ReDim Preserve m_IsSingleDiagonalBrace(m_NumberOfSideRails - 1, 3)

            ReDim m_BoltsAdditionalGripLenghts(m_NumberOfSideRails, 3)

            m_DiagonalBraceBoltsRole = ConstructionHelpers.ConstructRole(Me.Item(P_DB_FIXING_BOLTS_ROLE_NAME).Value() & "#2", CType(406, eClassType))
            Common.EnableBoltAttributes(m_DiagonalBraceBoltsRole)

            Dim sRailLevels As String = ""

            sRailLevels = Me(P_DIAGONAL_BRACE_RAIL_LEVELS).Value
            Dim arrRails As String() = sRailLevels.Split(","c)
            m_4HolesMayReqd = False
            Dim nOffset As Double = 100.0

            nOffset = CDbl(Me(P_DDB_TOP_FIXING_OFFSET).Value)


            If Me(P_CLADDING_RESTRAINT).Value = "NonRestrained" AndAlso Me(P_STRUT_TYPE).Value = "RS" AndAlso arrRails.Length > 0 AndAlso arrRails(0) <> "" Then
                If dFact = 4 Then
                    m_SettingOut(1) -= 0.5 * nOffset
                    m_SettingOut(2) += 0.5 * nOffset
                    m_4HolesMayReqd = True
                End If

                If dFact = 2 Then
                    m_SettingOut(0) -= 0.5 * nOffset
                    m_SettingOut(1) += 0.5 * nOffset
                    m_4HolesMayReqd = True
                End If

            End If

            For m_LevelCount = 0 To m_NumberOfSideRails - 2
                If Array.IndexOf(Of String)(arrRails, (m_LevelCount + 1).ToString) < 0 Then
                    m_IsDiagonalBrace(m_LevelCount) = False
                Else
                    m_IsDiagonalBrace(m_LevelCount) = True
                End If
                If m_IsDiagonalBrace(m_LevelCount) = True Then m_IsDiagonalBrace(m_LevelCount) = _
                    CreateDiagonalBrace(Rails.Item(m_LevelCount), Rails.Item(m_LevelCount + 1), SystemCS, FirstColumn, SecondColumn, False)
            Next

            For m_LevelCount = 0 To m_NumberOfSideRails - 2
                If m_IsDiagonalBrace(m_LevelCount) = True Then m_IsDiagonalBrace(m_LevelCount) = _
                    CreateDiagonalBrace(Rails.Item(m_LevelCount), Rails.Item(m_LevelCount + 1), SystemCS, FirstColumn, SecondColumn, True)
            Next

            Dim PurlinRow() As Object = New Object(3) {}

            For m_LevelCount = 0 To m_NumberOfSideRails - 1

                Dim TopSideRail As StraightBeam = Rails.Item(m_LevelCount)
                Dim Create_BottomLine As Boolean
                Dim BottomSideRail As StraightBeam
                Dim Strut As StraightBeam

                If m_LevelCount = m_NumberOfSideRails - 1 Then
                    Create_BottomLine = False
                    BottomSideRail = Nothing
                Else
                    Create_BottomLine = True
                    BottomSideRail = Rails.Item(m_LevelCount + 1)
                End If

                Dim SettingOutCount As Double = 0.0#
                ColdRolledStrutTypeA.StrutOffsetAlongX = 0
                Dim direction As Integer

                m_RowCount = 0
                Do
                    If m_RowCount + 1 > dFact / 2.0# Then
                        direction = 1
                    ElseIf dFact / 2.0# = m_RowCount + 1 Then
                        direction = 0
                    Else
                        direction = -1
                    End If
                    SettingOutCount = SettingOutCount + m_SettingOut(m_RowCount)

                    If m_SettingOut(m_RowCount) > 0.0! AndAlso m_SettingOut(m_RowCount + 1) > 0.0! Then

                        Dim Role_Struts As Role = ConstructionHelpers.ConstructRole(Me(P_STRUT_ROLE_NAME).Value & "#11" & m_LevelCount & m_RowCount, eClassType.clsStrightBeam)
                        Common.EnableBeamAttributes(Role_Struts)
                        ColdRolledStrutTypeA.Role_Struts = Role_Struts

                        Dim Role_Strut_Components As Role = ConstructionHelpers.ConstructRole(Me(P_STRUT_FIXING_ROLE_NAME).Value & "#1" & m_LevelCount & m_RowCount, eClassType.clsStrightBeam)
                        Common.EnableBeamAttributes(Role_Strut_Components)
                        ColdRolledStrutTypeA.Role_Strut_Components = Role_Strut_Components

                        ColdRolledStrutTypeA.CreateStrut(CSng(SettingOutCount), TopSideRail, BottomSideRail, SystemCS, Create_BottomLine, m_LevelCount, m_IsDiagonalBrace(m_LevelCount), _
                            Strut, PurlinRow(m_RowCount), direction, m_RowCount, "None", False, False)
                        PurlinRow(m_RowCount) = Strut
                    End If
                    m_RowCount = m_RowCount + 1
                    '*** Dev note: Presently hard coded to max. of 3 Rows ***
                Loop While m_RowCount <= 2
            Next

            Dim strRailLevels As String = ""
            For m_LevelCount = 0 To m_IsDiagonalBrace.GetUpperBound(0) - 1
                If m_IsDiagonalBrace(m_LevelCount) = True Then
                    strRailLevels = strRailLevels & (m_LevelCount + 1).ToString & ","
                End If
            Next

            If strRailLevels.Length <> 0 Then strRailLevels = strRailLevels.Substring(0, strRailLevels.Length - 1)

            Me(P_DIAGONAL_BRACE_RAIL_LEVELS).Value = strRailLevels

        Catch Ex As System.Runtime.InteropServices.COMException
            Dim strMsg As String = Ex.Message
            Common.AsAcadCommandPrompt(strMsg)
            Throw Ex
        End Try
    End Sub

#End Region

#Region "InField OutField"

    Public Overrides Sub InField(ByVal pFiler As IFiler)
        Try
            MyBase.InField(pFiler)
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Exclamation, DatabaseUtilities.GetUPSString(JointDialogCaption))
        End Try

    End Sub

    Public Overrides Sub OutField(ByVal pFiler As IFiler)
        Try
            MyBase.OutField(pFiler)
        Catch ex As TypeLoadException
            MsgBox(ex.ToString)
        Catch ex As System.Runtime.InteropServices.COMException
            MsgBox(ex.ToString)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

#Region "GetUserPages, GetExportData"

    Public Overrides Sub GetUserPages(ByVal pagesRet As RulePageArray, ByVal pPropSheetData As PropertySheetData)
        Try
            Me.ApplicationPrompt = m_JointDialogCaption
            Me.Dialogs.MainTitle = CInt(m_JointDialogCaption)

            Me.Dialogs.FirstPageBitmap = 20954

            Me.Dialogs.Add(New StrutSystemPage, 83771)
            Me.Dialogs.Add(New DiagonalBracesPage, 83901)
            Me.Dialogs.Add(New MineliaSideRailDiagonalBraceTopFixingPage, 83915)

            MyBase.GetUserPages(pagesRet, pPropSheetData)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Overrides Sub GetExportData(ByVal pExportFiler As IRuleExportFiler)

        pExportFiler.ExportData("UK_CMB_AntiSagStrutSysType_2", eRuleExportDataType.eRuleExportCombo)    'Strut Sys Type options
        pExportFiler.ExportData("UK_CMB_RestraintType_4", eRuleExportDataType.eRuleExportCombo)           'Return Strut options
        pExportFiler.ExportData("UK_CMB_TopFixing", eRuleExportDataType.eRuleExportCombo)                 'Fixing options
        pExportFiler.ExportData("UK_CMB_TopFixing2", eRuleExportDataType.eRuleExportCombo)                'Edge distance
        pExportFiler.ExportData("WeldType", eRuleExportDataType.eRuleExportCombo)                                'Weld type options
        pExportFiler.ExportData("UK_CMB_Location", eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData("UK_CMB_EdgeDistType_2", eRuleExportDataType.eRuleExportParamValue)                    'Edge type
        pExportFiler.ExportData("UK_SPT_ColdRolledAccessories", eRuleExportDataType.eRuleExportCombo)
        pExportFiler.ExportData("UK_SPT_ColdRolledAccessoriesStds", eRuleExportDataType.eRuleExportCombo)

        pExportFiler.ExportData(83771, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83775, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83776, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83777, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83902, eRuleExportDataType.eRuleExportParamValue)

        pExportFiler.ExportData(83901, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83904, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83905, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83923, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83924, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83925, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83926, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83927, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83928, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83929, eRuleExportDataType.eRuleExportParamValue)

        pExportFiler.ExportData(83915, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83916, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83917, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83918, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83837, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83919, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83920, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83921, eRuleExportDataType.eRuleExportParamValue)
        pExportFiler.ExportData(83922, eRuleExportDataType.eRuleExportParamValue)

        pExportFiler.ExportData(83516, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83517, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83519, eRuleExportDataType.eRuleExportString)

        pExportFiler.ExportData(83550, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83551, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83552, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83553, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83554, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83555, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83556, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83557, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83558, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83559, eRuleExportDataType.eRuleExportString)
        pExportFiler.ExportData(83560, eRuleExportDataType.eRuleExportString)

        pExportFiler.ExportData(20954, eRuleExportDataType.eRuleExportProfile)
        pExportFiler.ExportData(20955, eRuleExportDataType.eRuleExportProfile)
        pExportFiler.ExportData(20956, eRuleExportDataType.eRuleExportProfile)
        pExportFiler.ExportData(20962, eRuleExportDataType.eRuleExportProfile)

    End Sub

#End Region

#Region "CreateDiagonalBrace"

    Private Function CreateDiagonalBrace(ByRef BottomRail As StraightBeam, ByRef TopRail As StraightBeam, ByVal SysCS As CS3d, ByRef Support1 As StraightBeam, ByRef Support2 As StraightBeam, ByVal IsBrace As Boolean) As Boolean
        Dim IsMirrored_1 As Boolean = False
        Dim IsMirrored_2 As Boolean = False
        Dim IsDoubleBrace As Boolean = False
        Dim AxisVector As Vector3d
        Dim TempCS As CS3d
        Dim TempStartPoint As Point3d
        Dim TempEndPoint As Point3d

        TempCS = New CS3d
        TempEndPoint = New Point3d
        TempStartPoint = New Point3d
        AxisVector = New Vector3d
        TempCS.Matrix3d = SysCS.Matrix3d
        TempCS.Origin = SysCS.Origin

        TempCS.TranslateCS(ConstructVector3d(CDbl(m_SettingOut(0)), 0.0#, m_SideRailGuageLine1 + m_SideRailGuageLine2))

        'Start with cleat ends closest to shaft
        'Establish position of top cleat
        Dim Res As Boolean = False

        Res = IntersectionOfAxisAndBody(TempCS.Origin, TempCS.YAxis, BottomRail, TempCS.Origin)
        TempEndPoint.setFrom(TempCS.Origin)
        TempCS.Origin = TempEndPoint

        AxisVector.setFrom(TempCS.XAxis)

        AxisVector.Multiply(CDbl(m_StrutHolesPitchAlong) / (-2.0))

        TempEndPoint.Add(AxisVector)

        Res = False

        Res = IntersectionOfAxisAndBody(TempEndPoint, TempCS.YAxis, TopRail, TempStartPoint)

        AxisVector.setFrom(ConstructVector3d((m_SettingOut(0) * (-1)) - (CDbl(m_StrutHolesPitchAlong) / (-2.0)), 0.0#, 0.0#))
        AxisVector.TransformBy(TempCS.Matrix3d)
        TempStartPoint.Add(AxisVector)

        If Support1.getSysCSStart.ZAxis.IsParallelWith(BottomRail.getSysCSStart.XAxis) Then
            Me(P_DB_TOP_FIXING_TYPE_LEFT).Value = 2
        Else
            Me(P_DB_TOP_FIXING_TYPE_LEFT).Value = 1
        End If

        Dim Dist As Double

        If Me(P_TOP_FIXING_LEFT).Value <> "RailCleat" Then
            If Me(P_DB_TOP_FIXING_TYPE_LEFT).Value = 2 Then
                If Me(P_TOP_FIXING_LEFT).Value = "RigidFix" Then Me(P_TOP_FIXING_LEFT).Value = "RigidFixPlate"
            Else
                If Me(P_TOP_FIXING_LEFT).Value <> "RigidFix" Then Me(P_TOP_FIXING_LEFT).Value = "RigidFix"
            End If

            Dim Point As New Point3d

            Res = False

            Res = IntersectionOfAxisAndBody(TempStartPoint, _
                                         TempCS.ZAxis, _
                                         Support1, _
                                         Point, _
                                         CType(2, eBodyContext), True, False)

            Dist = Point.DistanceTo(TempStartPoint)

            If Dist > 400.0# Then
                Me(P_TOP_FIXING_LEFT).Value = "RailCleat"
                m_SettingOutXLeft = CSng(m_SettingOutXCleat)
                m_SettingOutYLeft = CSng(m_SettingOutYCleat)

            ElseIf Me(P_TOP_FIXING_LEFT).Value = "RigidFixCleat" Then
                m_SettingOutXLeft = (Support1.getProfType.getGeometricalData(eProfCommonData.WIDTH) / 2.0) + 42.0
            End If

        Else 'P_TOP_FIXING_LEFT.Value = RailCleat
            m_SettingOutXLeft = CSng(m_SettingOutXCleat)
            m_SettingOutYLeft = CSng(m_SettingOutYCleat)
        End If

        AxisVector.setFrom(ConstructVector3d(m_SettingOutXLeft, (m_SettingOutYLeft * (-1)), 0.0#))
        AxisVector.TransformBy(TempCS.Matrix3d)
        TempStartPoint.Add(AxisVector)


        TempCS.RotateCSAroundX(PI / 2.0)
        Dim i As Integer = 0


        m_IsSingleDiagonalBrace(m_LevelCount, i) = CreateBrace(TempEndPoint, TempStartPoint, TempCS, SysCS, _
                                                               Me(P_TOP_FIXING_LEFT).Value, -1, Dist, Support1, i, IsBrace)


        TempCS.RotateCSAroundX(-PI / 2.0)

        If Not m_IsSingleDiagonalBrace(m_LevelCount, i) Then
            m_IsDiagonalBrace(m_LevelCount) = False
        End If

        TempEndPoint.TransformBy(TempCS.Matrix3d.Inverse)
        Dim StartPoint1 As New Point3d
        Dim DerivedCS As New CS3d
        If Me.m_SettingOut(3) > 0 Then
            Dim SaveTempStartPoint As New Point3d
            Dim locDDBTopFixingOffset As Integer = 1
            Dim LocSaveSingleBracesPitchAlong As String = m_DiagonalBraceSectionName
            Dim SaveHolesPitchAlong As Double = m_StrutHolesPitchAlong

            If Me(P_STRUT_TYPE).Value = "RS" Then
                m_StrutHolesPitchAlong = CDbl(Me(P_DDB_TOP_FIXING_OFFSET).Value)
                locDDBTopFixingOffset = 2
            End If

            m_DiagonalBraceSectionName = m_DoubleDiagonalBraceSectionName
            SaveTempStartPoint.setFrom(TempStartPoint)

            TempCS.TranslateCS(ConstructVector3d(m_SettingOut(1), 0.0#, 0.0#))
            TempEndPoint.TransformBy(TempCS.Matrix3d) : Res = False
            Res = IntersectionOfAxisAndBody(TempEndPoint, SysCS.YAxis, TopRail, TempStartPoint)

            AxisVector.setFrom(SysCS.XAxis)
            AxisVector.Normalize()
            AxisVector.Multiply((m_SettingOut(1) - m_StrutHolesPitchAlong) * (-1.0))
            TempStartPoint.Add(AxisVector)

            AxisVector.setFrom(SysCS.YAxis)
            AxisVector.Normalize()
            AxisVector.Multiply((m_SettingOutYCleat - 4) * (-1))

            TempCS.RotateCSAroundX(PI / 2.0)

            i = i + 1

            m_IsSingleDiagonalBrace(m_LevelCount, i) = _
                CreateBrace(TempEndPoint, TempStartPoint, TempCS, SysCS, "DoubleBrace", -1, 0.0#, TopRail, i, IsBrace, TopRail)

            TempCS.RotateCSAroundX(-PI / 2.0)

            If Not m_IsSingleDiagonalBrace(m_LevelCount, i) Then
                m_IsDiagonalBrace(m_LevelCount) = False
            End If
            'Create four holes
            StartPoint1.setFrom(TempEndPoint)

            If m_4HolesMayReqd = True Then
                AxisVector.setFrom(SysCS.XAxis)
                AxisVector.Normalize()
                AxisVector.Multiply((Me(P_DDB_TOP_FIXING_OFFSET).Value) * (-1.0))
                TempEndPoint.Add(AxisVector)
                If IsBrace = True Then
                    Dim BottomPoint As New Point3d
                    BottomPoint.setFrom(TempEndPoint)
                    AxisVector.Multiply(-2.0#)
                    BottomPoint.Add(AxisVector)
                    DerivedCS.Matrix3d = SysCS.Matrix3d
                    DerivedCS.Origin = BottomPoint

                    CreateFourHoles(DerivedCS, BottomRail)
                End If
            End If


            TempEndPoint.TransformBy(TempCS.Matrix3d.Inverse)

            TempCS.RotateCSAroundY(PI)
            TempEndPoint.TransformBy(TempCS.Matrix3d)

            AxisVector.setFrom(SysCS.XAxis)
            AxisVector.Normalize()
            AxisVector.Multiply((m_SettingOut(1) + m_SettingOut(2)) - (m_StrutHolesPitchAlong * locDDBTopFixingOffset))
            TempStartPoint.Add(AxisVector)

            TempCS.RotateCSAroundX(-PI / 2.0)

            IsDoubleBrace = CreateBrace(TempEndPoint, TempStartPoint, TempCS, SysCS, "DoubleBrace", 1, 0.0#, TopRail, i, IsBrace, TopRail)

            If (Me(P_STRUT_TYPE).Value = "VS") Then
                If m_IsSingleDiagonalBrace(m_LevelCount, i) Then m_BoltsAdditionalGripLenghts(m_LevelCount + 1, i - 1) = 6
            End If

            If (Me(P_STRUT_TYPE).Value = "VS") Then
                If IsDoubleBrace Then m_BoltsAdditionalGripLenghts(m_LevelCount + 1, i + 1) = 6
            End If

            If IsDoubleBrace Then
                m_IsSingleDiagonalBrace(m_LevelCount, i) = True
            Else
                m_IsDiagonalBrace(m_LevelCount) = False
            End If

            TempCS.RotateCSAroundX(PI / 2.0)
            TempEndPoint.setFrom(StartPoint1)

            TempStartPoint.setFrom(SaveTempStartPoint)

            TempEndPoint.TransformBy(TempCS.Matrix3d.Inverse)

            TempCS.RotateCSAroundY(PI)

            m_DiagonalBraceSectionName = LocSaveSingleBracesPitchAlong
            m_StrutHolesPitchAlong = SaveHolesPitchAlong

        End If

        If m_SettingOut(2) > 0 AndAlso m_SettingOut(3) > 0 Then
            TempCS.TranslateCS(ConstructVector3d(m_SettingOut(2), 0.0#, 0.0#))
            i = i + 1
        ElseIf m_SettingOut(2) > 0 Then
            TempCS.TranslateCS(ConstructVector3d(m_SettingOut(1), 0.0#, 0.0#))
            i = i + 1
        Else
            If m_4HolesMayReqd Then
                AxisVector.setFrom(SysCS.XAxis)
                AxisVector.Normalize()
                AxisVector.Multiply((Me(P_DDB_TOP_FIXING_OFFSET).Value) * (-1.0))
                AxisVector.TransformBy(TempCS.Matrix3d.Inverse)
                TempEndPoint.Add(AxisVector)

                If IsBrace = True Then
                    DerivedCS.Matrix3d = SysCS.Matrix3d

                    Dim BottomPoint As New Point3d
                    BottomPoint.setFrom(TempEndPoint)
                    TempCS.RotateCSAroundY(PI)
                    BottomPoint.TransformBy(TempCS.Matrix3d)
                    DerivedCS.Origin = BottomPoint
                    CreateFourHoles(DerivedCS, BottomRail)
                    TempCS.RotateCSAroundY(PI)
                End If
            End If
        End If

        TempCS.RotateCSAroundY(PI)

        TempEndPoint.TransformBy(TempCS.Matrix3d)

        If m_SettingOut(3) > 0 Then
            If Me(P_STRUT_TYPE).Value = "VS" Then
                AxisVector.setFrom(SysCS.XAxis)
                AxisVector.Normalize()
                AxisVector.Multiply(CDbl(m_StrutHolesPitchAlong))
                TempEndPoint.Add(AxisVector)
            End If
        End If

        AxisVector.setFrom(SysCS.XAxis)
        AxisVector.Normalize()
        AxisVector.Multiply(CDbl(m_SettingOut(0) + m_SettingOut(1) + m_SettingOut(2) + m_SettingOut(3) - m_SettingOutXLeft))
        TempStartPoint.Add(AxisVector)

        If Support2.getSysCSStart.ZAxis.IsParallelWith(BottomRail.getSysCSStart.XAxis) Then
            Me(P_DB_TOP_FIXING_TYPE_RIGHT).Value = 2
        Else
            Me(P_DB_TOP_FIXING_TYPE_RIGHT).Value = 1
        End If

        If Me(P_TOP_FIXING_RIGHT).Value <> "RailCleat" Then
            If Me(P_DB_TOP_FIXING_TYPE_RIGHT).Value = 2 Then
                If Me(P_TOP_FIXING_RIGHT).Value = "RigidFix" Then Me(P_TOP_FIXING_RIGHT).Value = "RigidFixPlate"
            Else
                If Me(P_TOP_FIXING_RIGHT).Value <> "RigidFix" Then Me(P_TOP_FIXING_RIGHT).Value = "RigidFix"
            End If
            Dim Point As New Point3d

            Res = False

            Res = IntersectionOfAxisAndBody(TempStartPoint, _
              TempCS.ZAxis, _
              Support2, _
              Point, _
              CType(2, eBodyContext), True, False)

            Dist = Point.DistanceTo(TempStartPoint)


            If Dist > 400.0# Then
                Me(P_TOP_FIXING_RIGHT).Value = "RailCleat"
                m_SettingOutXRight = CSng(m_SettingOutXCleat)
                m_SettingOutYRight = CSng(m_SettingOutYCleat)
            ElseIf Me(P_TOP_FIXING_RIGHT).Value = "RigidFixCleat" Then
                m_SettingOutXRight = (Support2.getProfType.getGeometricalData(eProfCommonData.WIDTH) / 2.0) + 42.0
            End If

        Else
            m_SettingOutXRight = CSng(m_SettingOutXCleat)
            m_SettingOutYRight = CSng(m_SettingOutYCleat)
        End If

        If Me(P_EQUAL_SETTINGOUT).Value = 1 AndAlso Me(P_DB_TOP_FIXING_TYPE_LEFT).Value = Me(P_DB_TOP_FIXING_TYPE_RIGHT).Value Then
            Me(P_TOP_FIXING_RIGHT).Value = Me(P_TOP_FIXING_LEFT).Value
            m_SettingOutXRight = m_SettingOutXLeft
            m_SettingOutYRight = m_SettingOutYLeft
        End If

        AxisVector.setFrom(SysCS.YAxis)
        AxisVector.Normalize()
        AxisVector.Multiply(CDbl(m_SettingOutYLeft - m_SettingOutYRight))

        TempStartPoint.Add(AxisVector)

        AxisVector.setFrom(SysCS.XAxis)
        AxisVector.Normalize()
        AxisVector.Multiply(CDbl(m_SettingOutXRight * (-1.0)))
        TempStartPoint.Add(AxisVector)

        TempCS.RotateCSAroundY(-PI)

        TempCS.RotateCSAroundX(-PI / 2.0)

        IsDoubleBrace = CreateBrace(TempEndPoint, TempStartPoint, TempCS, SysCS, Me(P_TOP_FIXING_RIGHT).Value, 1, Dist, Support2, i, IsBrace)

        If IsDoubleBrace = True Then
            m_IsSingleDiagonalBrace(m_LevelCount, i) = True
        Else
            m_IsDiagonalBrace(m_LevelCount) = False
        End If

        TempCS.RotateCSAroundX(PI / 2.0)

        If m_IsDiagonalBrace(m_LevelCount) = False Then
            MsgBox(String.Format(DatabaseUtilities.GetGUIString(83594) & " " & DatabaseUtilities.GetGUIString(83599) & " " & DatabaseUtilities.GetGUIString(83595), _
                    m_LevelCount + 1, Me(P_MINIMUM_DB_ANGLE).Value), MsgBoxStyle.Information, DatabaseUtilities.GetUPSString(JointDialogCaption))
            Return True
        Else
            Return True
        End If

    End Function

#End Region

#Region "CreateBrace"

    Private Function CreateBrace(ByVal StartPoint As Point3d, _
                                 ByVal EndPoint As Point3d, _
                                 ByVal CS As CS3d, _
                                 ByVal SysCS As CS3d, _
                                 ByVal TopFixType As String, _
                                 ByVal LeftOrRight As Short, _
                                 ByVal CleatOffset As Double, _
                                 ByRef Support As StraightBeam, _
                                 ByVal CurrentRow As Integer, _
                                 ByVal IsBrace As Boolean, _
                       Optional ByRef TopSideRail As StraightBeam = Nothing) As Boolean

        Dim CreateMember As Boolean = True


        Dim TypeName As String = m_DiagonalBraceTypeNameText
        Dim SectionName As String = m_DiagonalBraceSectionName

        Dim DiagonalBraceVector As Vector3d
        Dim Bolt_1 As Bolt
        Dim CurrentCSAngle As Double
        Dim TempCS As CS3d
        Dim JoistVector As Vector3d, AxisVector As Vector3d

        DiagonalBraceVector = New Vector3d
        DiagonalBraceVector.setFrom(EndPoint.Subtract(StartPoint))

        If DiagonalBraceVector.GetAngle(SysCS.YAxis) * 180 / Math.PI > 90.0# - Me(P_MINIMUM_DB_ANGLE).Value Then
            If IsBrace Then
                CreateMember = True
                If ManufacturerName = "Mivira" Then
                    TypeName = "Mivira Purlin Cleat"
                    SectionName = "MINELIA-Unavailable"
                Else
                    TypeName = "Jalvitix Purlin Cleat"
                    SectionName = "TELROZA-Unavailable"
                End If
            Else
                Return False
            End If
        Else
            If IsBrace = False Then
                Return True
            End If
        End If

        JoistVector = New Vector3d
        Dim Direction As New Vector3d
        AxisVector = New Vector3d

        JoistVector.setFrom(SysCS.ZAxis)
        JoistVector.Normalize()
        Direction.setFrom(SysCS.ZAxis)
        Direction.Normalize()

        Dim CleatMirrored As Boolean = False

        'Create cleats etc
        AxisVector.setFrom(SysCS.YAxis)
        AxisVector.Normalize()

        CurrentCSAngle = 0.0

        Dim Mirrored As Boolean = False

        If TopFixType = "RailCleat" Then

            Dim DBFBTable As New OdbcTable
            DBFBTable.SetCurrent("UK_SPT_CR_Acc_DBandFB_SR")
            DBFBTable.SetCurrentKey("SR_RC_DBFB_" & m_MemberStandards & "_" & Trim(Str(m_DBFBStds)))


            If m_FBOrientationWithColumn = 1 Then
                Mirrored = False
            Else
                Mirrored = True
            End If
            m_DiagonalBraceOffset_Z_RailCleat = CSng(m_FBOffsetfromRefHoles)

            If m_DBOrientationWithColumn = 1 Then
                CurrentCSAngle = -90.0#
            Else
                CurrentCSAngle = +90.0#
            End If

            If m_FBRefHoles > 1 Then
                JoistVector.Multiply(-m_FBOffsetfromRefHoles)
            Else
                JoistVector.Multiply(-(m_FBOffsetfromRefHoles + m_SideRailGuageLine2))
            End If

            'considering  C-W, H-W, T-W Standards
            Direction.Multiply(m_DBOffsetFromFB)
            StartPoint.Add(JoistVector)
            EndPoint.Add(JoistVector)

            AxisVector.Multiply(-m_FBOffsetFromRail)
            EndPoint.Add(AxisVector)

            StartPoint.Add(Direction)
            EndPoint.Add(Direction)
            Direction.Multiply(-1.0#)

            CleatMirrored = True

        Else

            AxisVector.Multiply(0.0#)
            JoistVector.Multiply(-m_DiagonalBraceOffset_Z)
            StartPoint.Add(JoistVector)
            EndPoint.Add(JoistVector)

        End If

        Dim TempCS2 As New CS3d
        Dim IPlane As New plane
        Dim TempPoint As New Point3d
        Dim TempVector As New Vector3d
        TempCS = New CS3d
        Dim Objects As AstObjectsArr = ThisJoint.CreateObjectsArray

        CS.RotateCSAroundY(CurrentCSAngle)

        If LeftOrRight < 0 Then
            m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(Me(P_DIAGONAL_BRACE_ROLE_NAME).Value & "#12" & m_LevelCount & CurrentRow & 1, eClassType.clsStrightBeam)
        Else
            m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(Me(P_DIAGONAL_BRACE_ROLE_NAME).Value & "#12" & m_LevelCount & CurrentRow & 2, eClassType.clsStrightBeam)
        End If

        Common.EnableBeamAttributes(m_DiagonalBraceRole)

        Dim DiagonalBrace As StraightBeam

        DiagonalBrace = ThisJoint.CreateStraightBeam(TypeName, SectionName, m_DiagonalBraceRole, StartPoint, EndPoint, CS)

        CS.RotateCSAroundY(-CurrentCSAngle)

        DiagonalBrace.Material = Me(P_DIAGONAL_BRACE_MATERIAL).Value()
        DiagonalBrace.Coating = Me(P_DIAGONAL_BRACE_COATING).Value()
        DiagonalBrace.Denotation = Me(P_DIAGONAL_BRACE_NAME).Value()
        DiagonalBrace.ItemNumber = Me(P_DIAGONAL_BRACE_COMMODITY).Value()
        DiagonalBrace.IsMainPart = True
        DiagonalBrace.MainPartPrefix = Me(P_DIAGONAL_BRACE_PREFIX).Value()

        ResultObjects.Add(DiagonalBrace)
        DiagonalBrace.SetBeamRefAxis(eProfRefAxis.END_END)

        TempPoint.setFrom(StartPoint)
        TempVector = EndPoint.Subtract(StartPoint)
        TempVector.Normalize()
        TempVector.Multiply(m_DiagonalBraceShorternStart)
        TempPoint.Add(TempVector)
        TempVector.Normalize()

        IPlane.CreateFromPointAndNormal(TempPoint, TempVector)


        ResultObjects.Add(DiagonalBrace.addBeamShortening(eBeamEnd.END_START, IPlane))

        TempPoint.setFrom(EndPoint)
        If TopFixType = "DoubleBrace" Then
            TempVector.Multiply(m_DiagonalBraceShorternStart * (-1.0))
            TempPoint.Add(TempVector)
            TempVector.Normalize()
            IPlane.CreateFromPointAndNormal(TempPoint, TempVector)
        Else
            TempVector.Multiply(m_DiagonalBraceShorternEnd)
            TempPoint.Add(TempVector)
            TempVector.Normalize()
            IPlane.CreateFromPointAndNormal(TempPoint, TempVector)

            TempCS = CType(DiagonalBrace.getSysCSEnd(), CS3d)

            TempCS.Origin = EndPoint


            TempCS.RotateCSAroundX(-PI / 2)

            Objects.Add(DiagonalBrace)
            Bolt_1 = ThisJoint.CreateBoltInfinitMid(m_DiagonalBraceBoltsRole, Me(P_DB_FIXING_BOLTS_GRADE).Value(), _
                                                    Me(P_DB_FIXING_BOLTS_TYPE).Value(), _
                                                    0.0#, 0.0#, 1.0#, 1.0#, m_DiagonalBraceCleatBoltDia, _
                                                    TempCS)
            Bolt_1.SetHoleTolerance(2, True)
            Bolt_1.BoltSet = Me(P_DB_FIXING_BOLTS_ASSEMBLY).Value()
        End If

        ResultObjects.Add(DiagonalBrace.addBeamShortening(eBeamEnd.END_END, IPlane))

        Dim HolePattern As Hole

        If TopFixType = "RailCleat" Then

            Dim TopPoint As New Point3d

            TopPoint.setFrom(EndPoint)
            If (CleatMirrored = True) Then
                TopPoint.Add(Direction)
            End If

            Dim CleatCS As New CS3d
            CleatCS.Matrix3d = SysCS.Matrix3d
            Dim TopRailPt As New Point3d
            TopRailPt.setFrom(SysCS.Origin)
            CleatCS.Origin = TopRailPt

            Me.CreateBraceCleat(TopPoint, CleatCS, Nothing, Mirrored)

            If (CleatMirrored = True) Then
                EndPoint.Add(Direction)
                StartPoint.Add(Direction)
                Direction.Multiply(-1.0#)

                TopPoint.Add(Direction)

            End If

            Bolt_1.BindingLengthAddition = 5.0

        ElseIf TopFixType = "RailCleatMid" Then

            Dim RPoint As New Point3d
            RPoint.setFrom(EndPoint)
            CreateBraceCleat(RPoint, SysCS, Support, True)
            Bolt_1.BindingLengthAddition = 5.0

        ElseIf TopFixType = "RigidFix" Then

            Bolt_1.BindingLengthAddition = Support.getProfType.getGeometricalData(CType(4, eProfCommonData))
            HolePattern = Support.CreateHolePattern(ConstructionHelpers.ConstructRole("Hole", eClassType.clsHole), _
                                            eHoleType.CLEARANCE_ROUND, _
                                            ePatternArranger.RECTANGULAR, _
                                            m_DiagonalBraceCleatBoltDia + 2, _
                                            eBeamEnd.END_END, _
                                            TempCS)
            HolePattern.SetRectangularArrangerInfo(0.0#, 0.0#, 1, 1)

            ResultObjects.Add(HolePattern)


        ElseIf (TopFixType = "RigidFixPlate") AndAlso (Me(P_FIXING_PLATE_THICKNESS).Value > 0) Then

            Bolt_1.BindingLengthAddition = Me(P_FIXING_PLATE_THICKNESS).Value

            Dim Role_Plate As Role = ConstructionHelpers.ConstructRole("Plate", eClassType.clsPlate)
            Common.EnablePlateAttributes(Role_Plate)
            Dim Length As Double = Support.getProfType.getGeometricalData(eProfCommonData.WIDTH) + (Me(P_FIXING_PLATE_PROJECTION).Value * 2)

            Dim Results As Boolean
            Dim OtherCS3dSystem As CS3d
            Dim IsPointOnStrut As Point3d
            Dim FixPlate As Plate
            Dim FixPlateWeld As Weld

            Dim WeldRole As Role
            OtherCS3dSystem = New CS3d
            IsPointOnStrut = New Point3d
            OtherCS3dSystem.Matrix3d = SysCS.Matrix3d
            IsPointOnStrut.setFrom(EndPoint)
            TempVector.setFrom(OtherCS3dSystem.XAxis)
            TempVector.Normalize()

            If LeftOrRight = -1 Then
                TempVector.Multiply(m_SettingOutXLeft * LeftOrRight)
            Else
                TempVector.Multiply(m_SettingOutXRight * LeftOrRight)
            End If
            IsPointOnStrut.Add(TempVector)

            OtherCS3dSystem.Origin = IsPointOnStrut

            Results = False

            Results = IntersectionOfAxisAndBody(OtherCS3dSystem.Origin, OtherCS3dSystem.ZAxis, Support, IsPointOnStrut, CType(2, eBodyContext), True, False)
            OtherCS3dSystem.Origin = IsPointOnStrut

            FixPlate = CreateASObjects.CreateRectangularPlate(Role_Plate, Me(P_FIXING_PLATE_WIDTH).Value, _
                                                                        Length, Me(P_FIXING_PLATE_THICKNESS).Value, OtherCS3dSystem)

            ResultObjects.Add(FixPlate)

            HolePattern = FixPlate.CreateHolePattern(ConstructionHelpers.ConstructRole("Hole", eClassType.clsHole), _
                                                                eHoleType.CLEARANCE_ROUND, _
                                                                ePatternArranger.RECTANGULAR, _
                                                                m_DiagonalBraceCleatBoltDia + 2, _
                                                                TempCS)

            'No need for additional holes.Only one hole is enough.
            HolePattern.SetRectangularArrangerInfo(0.0#, 0.0#, 1, 1)

            ResultObjects.Add(HolePattern)


            WeldRole = ConstructionHelpers.ConstructRole("Weld#2", eClassType.clsWeld, True)
            WeldRole.Attribute(eAttributeCodes.WeldWithCornerWeld) = 0

            Dim WeldObjects As AstObjectsArr = ThisJoint.CreateObjectsArray
            WeldObjects.Add(Support)
            WeldObjects.Add(FixPlate)

            TempVector.Normalize()
            TempVector.Multiply(Support.getProfType.getGeometricalData(eProfCommonData.WIDTH) / 2.0 - Support.getProfType.getGeometricalData(CType(4, eProfCommonData)))
            IsPointOnStrut.Add(TempVector)
            OtherCS3dSystem.Origin = IsPointOnStrut
            OtherCS3dSystem.RotateCSAroundY(-PI / 2.0 * LeftOrRight)

            FixPlateWeld = ThisJoint.CreateWeld(WeldRole, Me(P_FP_UPPER_WELD_TYPE).Value, _
                            Me(P_FP_UPPER_WELD_THICKNESS).Value, _
                            IsPointOnStrut, OtherCS3dSystem)

            FixPlateWeld.ChangeSeamType(0, Me(P_FP_UPPER_WELD_TYPE).Value, Me(P_FP_UPPER_WELD_SURFACE_SHAPE).Value, _
                                Me(P_FP_UPPER_WELD_PREPARATION).Value, _
                                Me(P_FP_UPPER_WELD_THICKNESS).Value, _
                                Me(P_FP_LOWER_WELD_DISTANCE).Value)

            FixPlateWeld.ChangeSeamType(1, Me(P_FP_LOWER_WELD_TYPE).Value, Me(P_FP_LOWER_WELD_SURFACE_SHAPE).Value, _
                                Me(P_FP_LOWER_WELD_PREPARATION).Value, _
                                Me(P_FP_LOWER_WELD_THICKNESS).Value, _
                                Me(P_FP_LOWER_WELD_DISTANCE).Value)


            FixPlateWeld.ChangeWeldInfos(Me(P_FP_WELD_SINGLE_LENGHT).Value, _
                Me(P_FP_WELD_CONTINUOUS).Value, _
                Me(P_FP_WELD_TEXT).Value)
            If Me(P_FP_WELD_LOCATION).Value = "Shop" Then
                FixPlateWeld.Connect(WeldObjects, eAssembleLocation.SHOP)
            Else
                FixPlateWeld.Connect(WeldObjects, eAssembleLocation.SITE)
            End If


            ResultObjects.Add(FixPlateWeld)


        ElseIf TopFixType = "RigidFixCleat" Then

            Bolt_1.BindingLengthAddition = 5.0

            Dim Offset As Single
            Select Case Me(P_BRACKET_POSITION).Value()
                Case "BracketFlush"
                    Me(P_BRACKET_EDGE_DISTANCE).Value = 25
                    Offset = CSng(Me(P_BRACKET_EDGE_DISTANCE).Value)
                Case "StandardGaugeLine"
                    Dim StandardGaugeLine As Double = Support.getProfType().getGeometricalData(eProfCommonData.WIDTH_2)
                    Me(P_BRACKET_EDGE_DISTANCE).Value = StandardGaugeLine / 4.0#
                    Offset = CSng(Me(P_BRACKET_EDGE_DISTANCE).Value)
                Case "UserGaugeLine"
                    Dim StandardGaugeLine1 As Double = Support.getProfType.getGeometricalData(eProfCommonData.WIDTH_2)
                    Offset = CSng(StandardGaugeLine1 / 2.0# - Me(P_BRACKET_EDGE_DISTANCE).Value)
                Case "UserEdge"
                    Offset = CSng(Me(P_BRACKET_EDGE_DISTANCE).Value)
            End Select

            Dim RPoint As New Point3d

            TempCS2.Matrix3d = SysCS.Matrix3d
            TempCS2.Origin = SysCS.Origin
            TempCS2.RotateCSAroundZ(-PI / 2.0 * LeftOrRight)
            TempCS2.RotateCSAroundY(PI)
            RPoint.setFrom(EndPoint)
            TempVector.setFrom(TempCS2.ZAxis)
            TempVector.Normalize()
            TempVector.Multiply(CleatOffset + Offset - 25 - m_DiagonalBraceOffset_Z)
            RPoint.Add(TempVector)
            CreateBraceCleat(RPoint, TempCS2, Support, False)

        ElseIf TopFixType = "DoubleBrace" AndAlso (Me(P_CLADDING_RESTRAINT).Value = "NonRestrained") AndAlso (InStr(1, m_DiagonalBraceSectionName, "DiagTie1", CompareMethod.Binary) < 1) Then

            ' we have to add here 4 holes / Bracing plate as both diagonal Tie and Strut
            TempCS2.Matrix3d = SysCS.Matrix3d
            Dim IsPointOnSiderail As New Point3d
            Dim plnSiderail As New plane

            IsPointOnSiderail.setFrom(EndPoint)


            plnSiderail.CreateFromPointAndNormal(SysCS.Origin, SysCS.ZAxis)
            IsPointOnSiderail.orthoProject(plnSiderail)
            TempCS2.Origin = IsPointOnSiderail
            TempCS2.TranslateCS(ConstructVector3d(0.0#, 0.0#, m_SideRailGuageLine1 + m_SideRailGuageLine2 / 2.0#))
            TempCS2.RotateCSAroundX(-PI / 2.0#)
            If m_StrutRailHoleType = "Square" Then
                Dim HolePatterns As AstObjectsArr = ThisJoint.CreateObjectsArray
                HolePatterns = CreateASObjects.CreateRectangularHoles(TopSideRail, TempCS2, m_StrutBoltsDiameter + 2, m_StrutBoltsDiameter + 2, 1, m_StrutNumHoleOnRail_Y, _
                                                                          m_StrutHolesPitchAlong, m_SideRailGuageLine2)
                For Each HoleObject As IAstObject In HolePatterns
                    ResultObjects.Add(HoleObject)
                Next
            Else

                TempCS2.TranslateCS(ConstructVector3d(0.0#, m_SideRailGuageLine2 / 2.0#, 0.0#))
                HolePattern = TopSideRail.CreateHolePattern(ConstructionHelpers.ConstructRole("Not_Visible", CType(0, eClassType)), _
                        eHoleType.CLEARANCE_ROUND, _
                        ePatternArranger.RECTANGULAR, _
                        m_StrutBoltsDiameter + 2, _
                        eBeamEnd.END_START, _
                        TempCS2)

                HolePattern.SetRectangularArrangerInfo(m_StrutHolesPitchAlong, m_SideRailGuageLine2, 1, 1)
                ResultObjects.Add(HolePattern)
                TempCS2.TranslateCS(ConstructVector3d(0.0#, m_SideRailGuageLine2 / (-2.0), 0.0#))
            End If

            TempCS2.TranslateCS(ConstructVector3d(0.0#, m_SideRailGuageLine2 / (-2.0), m_SideRailThickness))
            Dim BraceBolt As Bolt = ThisJoint.CreateBoltInfinitMid(ConstructionHelpers.ConstructRole(Me(P_STRUT_BOLTS_ROLE_NAME).Value() & "#2", CType(400, eClassType), True), Me(P_STRUT_BOLTS_GRADE).Value(), _
                                                                                  Me(P_STRUT_BOLTS_TYPE).Value(), 0.0#, 0.0#, 1.0#, 1.0#, m_StrutBoltsDiameter, TempCS2)
            BraceBolt.BoltSet = Me(P_STRUT_BOLTS_ASSEMBLY).Value
            BraceBolt.SetHoleTolerance(2, True)
            Dim BraceStruts As AstObjectsArr = ThisJoint.CreateObjectsArray
            BraceStruts.Add(TopSideRail)
            BraceBolt.Connect(BraceStruts, eAssembleLocation.SITE)
            BraceBolt.BindingLength = 6 + m_SideRailThickness
            ResultObjects.Add(BraceBolt)

        ElseIf Not Bolt_1 Is Nothing Then
            Bolt_1.BindingLengthAddition = Me(P_FIXING_PLATE_PROJECTION).Value
        End If

        If Not Bolt_1 Is Nothing Then
            Bolt_1.Connect(Objects, eAssembleLocation.SITE)
            ResultObjects.Add(Bolt_1)
        End If

        JoistVector.Multiply(-1.0#)
        StartPoint.Add(JoistVector)
        EndPoint.Add(JoistVector)
        AxisVector.Multiply(-1.0#)
        EndPoint.Add(AxisVector)

        Return CreateMember
    End Function

#End Region

#Region "Private Methods"

    Private Sub CreateBraceCleat(ByVal BraceTopHolePoint As Point3d, ByVal CS As CS3d, ByRef Support As StraightBeam, ByVal CleatMirrored As Boolean, _
                                 Optional ByVal IsMiddleCleat As Boolean = False)

        Dim FixingBrackets As StraightBeam
        Dim PointHole_1 As Hole
        Dim CleatCS As New CS3d
        Dim OtherBraceTopHolePoint As New Point3d
        Dim CleatTopPoint As Point3d
        Dim BracketBottomPoint As New Point3d
        Dim V As New Vector3d

        CleatCS.Matrix3d = CS.Matrix3d
        CleatCS.Origin = BraceTopHolePoint

        CleatCS.RotateCSAroundX(PI / 2.0)

        V.setFrom(CleatCS.XAxis)
        V.Normalize()
        V.Multiply(25.0)
        OtherBraceTopHolePoint.setFrom(BraceTopHolePoint)
        OtherBraceTopHolePoint.Add(V)

        BracketBottomPoint.setFrom(OtherBraceTopHolePoint)
        V.Normalize()
        V.Multiply(-50.0)
        BracketBottomPoint.Add(V)

        V.setFrom(CleatCS.ZAxis)
        V.Normalize()
        V.Multiply(-42.0)
        OtherBraceTopHolePoint.Add(V)
        BracketBottomPoint.Add(V)

        If CleatMirrored Then
            m_FixingBracketsRole = ConstructionHelpers.ConstructRole(Me(P_FIXING_BRACKET_ROLE_NAME).Value() & "#2" & m_LevelCount & 1, eClassType.clsStrightBeam)
            Common.EnableBeamAttributes(m_FixingBracketsRole)
            FixingBrackets = ThisJoint.CreateStraightBeam(m_DiagonalBraceCleatTypeNameText, m_DiagonalBraceCleatSectionName, m_FixingBracketsRole, BracketBottomPoint, OtherBraceTopHolePoint, CleatCS)
        Else
            m_FixingBracketsRole = ConstructionHelpers.ConstructRole(Me(P_FIXING_BRACKET_ROLE_NAME).Value() & "#2" & m_LevelCount & 2, eClassType.clsStrightBeam)
            Common.EnableBeamAttributes(m_FixingBracketsRole)
            FixingBrackets = ThisJoint.CreateStraightBeam(m_DiagonalBraceCleatTypeNameText, m_DiagonalBraceCleatSectionName, m_FixingBracketsRole, OtherBraceTopHolePoint, BracketBottomPoint, CleatCS)
        End If

        FixingBrackets.Material = Me(P_FIXING_BRACKET_MATERIAL).Value()
        FixingBrackets.Coating = Me(P_FIXING_BRACKET_COATING).Value()
        FixingBrackets.Denotation = Me(P_FIXING_BRACKET_NAME).Value()
        FixingBrackets.ItemNumber = Me(P_FIXING_BRACKET_COMMODITY).Value()
        FixingBrackets.IsMainPart = True
        FixingBrackets.MainPartPrefix = Me(P_FIXING_BRACKET_PREFIX).Value()
        FixingBrackets.SetBeamRefAxis(eProfRefAxis.MID)

        ResultObjects.Add(FixingBrackets)

        CleatCS.RotateCSAroundX(-PI / 2.0)
        CleatCS.Origin = BraceTopHolePoint
        PointHole_1 = FixingBrackets.CreateHolePattern(ConstructionHelpers.ConstructRole("Hole", eClassType.clsHole), _
                                          eHoleType.CLEARANCE_ROUND, _
                                          ePatternArranger.RECTANGULAR, _
                                          m_DiagonalBraceCleatBoltDia + 2, _
                                          eBeamEnd.END_END, _
                                          CleatCS)


        PointHole_1.SetRectangularArrangerInfo(0.0#, 0.0#, 1, 1)

        ResultObjects.Add(PointHole_1)

        CleatTopPoint = New Point3d
        CleatTopPoint.setFrom(CleatCS.Origin)
        V.setFrom(CleatCS.YAxis)
        V.Normalize()
        V.Multiply(42.0)
        CleatTopPoint.Add(V)

        V.setFrom(CleatCS.ZAxis)
        V.Normalize()
        If CleatMirrored Then
            V.Multiply(m_DiagonalBraceOffset_Z_RailCleat)
        Else
            V.Multiply(Math.Abs(m_DiagonalBraceOffset_Z_RailCleat))
        End If

        CleatTopPoint.Add(V)

        CleatCS.Origin = CleatTopPoint
        CleatCS.RotateCSAroundX(-PI / 2.0)

        If Support Is Nothing Then
            PointHole_1 = FixingBrackets.CreateHolePattern(ConstructionHelpers.ConstructRole("Hole", eClassType.clsHole), _
                                      eHoleType.CLEARANCE_ROUND, _
                                      ePatternArranger.RECTANGULAR, _
                                      m_DiagonalBraceCleatBoltDia + 2, _
                                      eBeamEnd.END_END, _
                                      CleatCS)

            PointHole_1.SetRectangularArrangerInfo(0.0#, 0.0#, 1, 1)

            ResultObjects.Add(PointHole_1)
        Else
            CleatCS.RotateCSAroundY(PI)
            Dim PointHoleSide1 As AstObjectsArr = ThisJoint.CreateObjectsArray
            Dim SideRailBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_DiagonalBraceBoltsRole, Me(P_DB_FIXING_BOLTS_GRADE).Value(), _
                                                                              Me(P_DB_FIXING_BOLTS_TYPE).Value(), _
                                                                              0.0#, 0.0#, 1.0#, 1.0#, m_DiagonalBraceCleatBoltDia, _
                                                                              CleatCS)
            SideRailBolt.SetHoleTolerance(2, True)
            SideRailBolt.BoltSet = Me(P_DB_FIXING_BOLTS_ASSEMBLY).Value
            PointHoleSide1.Add(FixingBrackets)

            If IsMiddleCleat Then
                SideRailBolt.Connect(PointHoleSide1, eAssembleLocation.SITE)
                SideRailBolt.BindingLengthAddition = m_SideRailThickness
            Else
                PointHoleSide1.Add(Support)
                SideRailBolt.Connect(PointHoleSide1, eAssembleLocation.SITE)
            End If

            ResultObjects.Add(SideRailBolt)
        End If

        'Create the notch
        CleatCS = DirectCast(FixingBrackets.getSysCSMid, CS3d)
        Dim MultiContourNotch As New AugPolygon3d
        MultiContourNotch.AppendVertex(ConstructPoint3d(17.5, 0.0, 0.0))
        MultiContourNotch.AppendVertex(ConstructPoint3d(17.5, 0.0, 7.0))
        MultiContourNotch.AppendVertex(ConstructPoint3d(25.0, 0.0, 24.0))
        MultiContourNotch.AppendVertex(ConstructPoint3d(30.0, 0.0, 19.0 - 24.0))
        MultiContourNotch.TransformBy(CleatCS.Matrix3d)

        ResultObjects.Add(FixingBrackets.addBeamMultiContourNotch(ConstructionHelpers.ConstructRole("Not_Visible", eClassType.clsAugPolygon3d), eBeamEnd.END_START, MultiContourNotch))

        MultiContourNotch.TransformBy(CleatCS.Matrix3d.Inverse)
        CleatCS.RotateCSAroundZ(PI)
        MultiContourNotch.TransformBy(CleatCS.Matrix3d)

        ResultObjects.Add(FixingBrackets.addBeamMultiContourNotch(ConstructionHelpers.ConstructRole("Not_Visible", eClassType.clsAugPolygon3d), eBeamEnd.END_END, MultiContourNotch))

    End Sub

    Private Sub CreateFourHoles(ByVal BoltCS As CS3d, ByRef BottomRail As StraightBeam)
        BoltCS.RotateCSAroundX(-PI / 2.0#)

        Dim StrutBracketBolt As Bolt
        Dim Zvct3 As New Vector3d

        StrutBracketBolt = ThisJoint.CreateBoltInfinitMid(ConstructionHelpers.ConstructRole(Me(P_STRUT_BOLTS_ROLE_NAME).Value() & "#2", CType(400, eClassType), True), Me(P_STRUT_BOLTS_GRADE).Value(), _
                                             Me(P_STRUT_BOLTS_TYPE).Value(), 0.0#, 0.0#, 1.0#, 1.0#, m_StrutBoltsDiameter, BoltCS)

        StrutBracketBolt.BoltSet = Me(P_STRUT_BOLTS_ASSEMBLY).Value
        StrutBracketBolt.SetHoleTolerance(2, True)
        Dim BraceStruts As AstObjectsArr = ThisJoint.CreateObjectsArray
        BraceStruts.Add(BottomRail)

        StrutBracketBolt.Connect(BraceStruts, eAssembleLocation.SITE)
        StrutBracketBolt.BindingLength = 6 + m_SideRailThickness

        ResultObjects.Add(StrutBracketBolt)

        'Add holes to bottom side rail
        Dim PointHoleSide As Hole
        Dim PointHoleSide2 As AstObjectsArr
        If m_StrutRailHoleType = "Square" Then
            'Bottom Side Rail Fixings
            BoltCS.TranslateCS(ConstructVector3d(0.0#, CDbl(m_SideRailGuageLine2 / 2.0#), 0.0#))
            PointHoleSide2 = ThisJoint.CreateObjectsArray
            PointHoleSide2 = CreateASObjects.CreateRectangularHoles(BottomRail, BoltCS, m_StrutBoltsDiameter + 2, m_StrutBoltsDiameter + 2, 1, m_StrutNumHoleOnRail_Y, _
                                                                          m_StrutHolesPitchAlong, m_SideRailGuageLine2)
            For Each HoleObject As IAstObject In PointHoleSide2
                ResultObjects.Add(HoleObject)
            Next
        Else
            'Bottom Side Rail Fixings
            BoltCS.TranslateCS(ConstructVector3d(0.0#, CDbl(m_SideRailGuageLine2 / 1.0#), 0.0#))
            PointHoleSide = BottomRail.CreateHolePattern(ConstructionHelpers.ConstructRole("Not_Visible", CType(0, eClassType)), _
                                                     eHoleType.CLEARANCE_ROUND, _
                                                     ePatternArranger.RECTANGULAR, _
                                                     m_StrutBoltsDiameter + 2, _
                                                     eBeamEnd.END_START, _
                                                     BoltCS)

            PointHoleSide.SetRectangularArrangerInfo(m_StrutHolesPitchAlong, m_SideRailGuageLine2, 1, 1)

            ResultObjects.Add(PointHoleSide)
        End If
    End Sub

    Protected Overridable Sub SideRailsValidation(ByVal Members As AstObjectsArr, ByRef MembersTable As OdbcTable, _
                                           ByVal ManufacturerName As String, ByVal MemberExistColumnNumber As Integer)

        'Check their availability in the catalogue
        'The validation is not case sensetive whereas the members' table contains only capital letters
        'If the validation doesn;t succeed need to halt the script

        Common.ColdRolledMebersValidation(Members, MembersTable, ManufacturerName, MemberExistColumnNumber)

    End Sub

    Private Function GetColdRolledMemberThickness(ByVal Member As StraightBeam) As Double

        Dim MemberTable As OdbcTable = New OdbcTable
    End Function

    Private Function ColdRolledMemberValidation(ByVal ColdRolledMember As StraightBeam, ByVal ExistColumn As Integer) As Boolean
        Dim MemberProfile As IProfType = ColdRolledMember.getProfType
        Dim SectionClass As String = New String("")
        Dim ProfileTypeNamePart As String = New String("")
        Dim ProfileTypeName As String

        MemberProfile.getSectionClass(SectionClass, ProfileTypeNamePart, ProfileTypeName)
        Dim SectionName As String = ColdRolledMember.getProfType.getSectionName
        Dim MemberTable As New OdbcTable
        MemberTable.SetCurrent("UK_SPT_CR_Accessories")

        MemberTable.AddSearchCriteria(1, ProfileTypeName)
        MemberTable.AddSearchCriteria(2, SectionName)
        MemberTable.AddSearchCriteria(3, ManufacturerName)
        MemberTable.AddSearchCriteria(ExistColumn, 1)

        If MemberTable.Search < 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub SortingRails(ByRef Members As AstObjectsArr)

        'Sorting the rails keeps the diagonal brace types consistent and the members rightly built

        Dim iMember As Integer
        Dim Rails(Members.Count - 1) As StraightBeam
        Dim RailsZ(Members.Count - 1) As Double
        Dim Point As Point3d
        Dim Plane As New plane

        Plane.CreateFromPointAndNormal(ConstructPoint3d(0.0#, 0.0#, 0.0#), ConstructVector3d(0.0#, 0.0#, 1.0#))

        Point = New Point3d

        For iMember = 0 To Members.Count - 1
            Point = Members.Item(iMember).getSysCSMid.Origin
            RailsZ(iMember) = Point.z
            Rails(iMember) = Members.Item(iMember)
        Next

        Dim ss As Integer

        For iMember = 0 To Members.Count - 2
            For ss = iMember + 1 To Members.Count - 1

                If RailsZ(iMember) > RailsZ(ss) Then
                    RailsZ(iMember) = RailsZ(iMember) + RailsZ(ss)
                    RailsZ(ss) = RailsZ(iMember) - RailsZ(ss)
                    RailsZ(iMember) = RailsZ(iMember) - RailsZ(ss)
                    Dim tmpStr As StraightBeam
                    tmpStr = Rails(iMember)
                    Rails(iMember) = Rails(ss)
                    Rails(ss) = tmpStr
                End If
            Next
        Next

        Members = ThisJoint.CreateObjectsArray

        For iMember = 0 To Rails.Length - 1
            Members.Add(Rails(iMember))
        Next
    End Sub

#End Region

End Class
