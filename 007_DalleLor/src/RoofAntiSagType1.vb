' Builds a cold-rolled roof restraint system for one roof bay: diagonal braces, struts, sag bars
' and eaves ties along the purlins between rafters. The constructor registers every joint property
' with its default. CreateMyObjects then splits the joint's input objects into rafters, eaves
' beams, purlins and ridge beams, and builds a local coordinate system with a SetupCS overload. It
' derives the row setting-outs from the bay span and several commodity tables, configures the
' shared ColdRolled* part builders, and calls them level by level. Rafter1, Rafter2, m_SettingOut,
' m_LevelCount and m_RowCount are shared between these steps, so the order inside CreateMyObjects
' matters.
Option Strict Off
Option Explicit On

Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.GeometryHelpers
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.PropertyWindowHelpers

Partial Public Class RoofAntiSagType1

    Inherits AstCADSRuleBase

#Region "Parameters"

    ''' <summary>
    ''' Second rafter of the bay; it equals Rafter1 when only one rafter is input. CreateMyObjects
    ''' assigns both rafters twice, because the SetupCS call in between can reorder the Rafters
    ''' array it works from.
    ''' </summary>
    Dim m_Rafter2 As StraightBeam
    Friend Property Rafter2() As StraightBeam
        Get
            Rafter2 = m_Rafter2
        End Get
        Set(ByVal Value As StraightBeam)
            m_Rafter2 = Value
        End Set
    End Property

    ''' <summary>
    ''' First rafter after SetupCS has ordered the array, so the CS origin lies on its side;
    ''' CantileverValidations measures the stub purlin ends against this rafter.
    ''' </summary>
    Dim m_Rafter1 As StraightBeam
    Friend Property Rafter1() As StraightBeam
        Get
            Rafter1 = m_Rafter1
        End Get
        Set(ByVal Value As StraightBeam)
            m_Rafter1 = Value
        End Set
    End Property

    Const NUMBER_OF_ROWS As Integer = 3

#Region "Parameters Declaration"

    ''' <summary>
    ''' Stored position values are compared to these by exact string. In the stagger test any value
    ''' other than LEFT takes the right-hand branch.
    ''' </summary>
    Const LEFT As String = "Left" ' left text value
    Const RIGHT As String = "Right" ' right text value

    'Structural Page paramters
    Friend Const P_ROOF_SYSTEM_TYPE As String = "RoofSystemType" ' to decide whether eaves or intermediate system at rafter
    ''' <summary>
    ''' SettingOut1 to SettingOut4 are successive gaps along the bay span, not absolute positions.
    ''' CreateMyObjects keeps the positive ones in order and places each row at their running sum,
    ''' so gaps of 2000, 1500 and 2500 on a 6000 span put rows at 2000 and 3500.
    ''' </summary>
    Friend Const P_SETTING_OUT_1 As String = "SettingOut1" ' to define roof bay spacing
    Friend Const P_SETTING_OUT_2 As String = "SettingOut2" ' to define roof bay spacing
    Friend Const P_SETTING_OUT_3 As String = "SettingOut3" ' to define roof bay spacing
    Friend Const P_SETTING_OUT_4 As String = "SettingOut4" ' to define roof bay spacing
    ''' <summary>
    ''' Selects the rule text used to search the standards table: Standard, MonoPitch, ShallowPitch,
    ''' Tiled or Cantilever. CantileverValidations writes Cantilever here whenever the input is a
    ''' cantilever.
    ''' </summary>
    Friend Const P_ROOF_CONDITION As String = "RoofCondition" ' to decide whether roof is standard or monopitch
    ''' <summary>
    ''' Stored as 0 or 1, and only consulted for the Standard and MonoPitch conditions, where 1
    ''' picks the valley rule.
    ''' </summary>
    Friend Const P_VALLEY_CONDITION As String = "ValleyCondition" ' to decide valley exist or not
    Friend Const P_RESTRAINT_STAGGER_POSITION As String = "RestraintStaggerPosition" ' to decide staggering in case of valley exist
    'Eaves Tie & Bracket page parameter
    Friend Const P_EAVES_TIE_POSITION As String = "EavesTiePosition" ' to decide eavestie position
    Friend Const P_EAVES_TIE_TYPE As String = "EavesTieType" ' to decide type of eavestie
    'Diagonal Braces Page paramters
    Friend Const P_DIAGONAL_BRACE_PURLIN_LEVELS As String = "DiagonalBracePurlinLevels" ' to decide which purlin has diagonal brace
    ''' <summary>
    ''' Both level lists are comma-separated, 1-based gap numbers: level 1 is the gap between the
    ''' first and second purlin. The Std list is refilled from the standards table on every run. At
    ''' the end of CreateMyObjects the user list is rewritten so it no longer repeats levels that
    ''' the Std list supplies.
    ''' </summary>
    Friend Const P_DIAGONAL_BRACE_PURLIN_LEVELS_STD As String = "DiagonalBracePurlinLevelsStd" ' to decide which purlin has diagonal brace
    'Cantilever resraint System
    Friend Const P_CANTILEVER_RESTRAINT_POSITION As String = "CantileverPurlinRestraintPosition" ' to decide the postion of cantilever restraint purlinat rafter
    ''' <summary>
    ''' Gap kept between the cantilever restraint and the end of the stub purlin. It is subtracted
    ''' from the nearest stub-end distance to place the strut, and, together with the rafter's
    ''' minimum flange thickness, sets how short a stub may be.
    ''' </summary>
    Friend Const P_CANTILEVER_RESTRAINT_OFFSET As String = "CantileverPurlinRestraintOffset" '' to decide the dimension of remaining cantilever offset 
    Friend Const P_CANTILEVER_RESTRAINT_TYPE As String = "CantileverPurlinRestraintType"
    ''' <summary>
    ''' Both flags are written as 0 or 1 by CantileverValidations; 1 means the stub on that side is
    ''' long enough and lies on that side of the rafter.
    ''' </summary>
    Friend Const P_IS_CL_LEFT_STUB As String = "IsCantileverLeftStub"
    Friend Const P_IS_CL_RIGHT_STUB As String = "IsCantileverRightStub"

    'strut type A page paramters
    'general group
    Friend Const P_SAGBAR_MATERIAL As String = "SagBarMaterial"
    ''' <summary>
    ''' The sag bar entries feed the sag bar builder. CreateMyObjects itself reads only the role
    ''' name, appending "#1" plus level and row digits to make one role per sag bar position.
    ''' </summary>
    Friend Const P_SAGBAR_COATING As String = "SagBarCoating"
    Friend Const P_SAGBAR_NAME As String = "SagBarName"
    Friend Const P_SAGBAR_COMMODITY As String = "SagBarCommodity"
    Friend Const P_SAGBAR_ROLE_NAME As String = "SagBarModelRoleName"
    Friend Const P_SAGBAR_PREFIX As String = "SagBarPrefix"

    'Eaves Tie Page paramters
    Friend Const P_EAVES_TIE_MATERIAL As String = "EavesTieMaterial"
    Friend Const P_EAVES_TIE_COATING As String = "EavesTieCoating"
    Friend Const P_EAVES_TIE_NAME As String = "EavesTieName"
    Friend Const P_EAVES_TIE_COMMODITY As String = "EavesTieCommodity"
    Friend Const P_EAVES_TIE_ROLE_NAME As String = "EavesTieModelRoleName"
    Friend Const P_EAVES_TIE_PREFIX As String = "EavesTiePrefix"

    Friend Const P_ET_CLEAT_MATERIAL As String = "ETRestraintBracketMaterial"
    Friend Const P_ET_CLEAT_COATING As String = "ETRestraintBracketCoating"
    Friend Const P_ET_CLEAT_NAME As String = "ETRestraintBracketName"
    Friend Const P_ET_CLEAT_COMMODITY As String = "ETRestraintBracketCommodity"
    Friend Const P_ET_CLEAT_ROLE_NAME As String = "ETRestraintBracketModelRoleName"
    Friend Const P_ET_CLEAT_PREFIX As String = "ETRestraintBracketPrefix"


    ''' <summary>
    ''' Bolt settings for the eaves tie and its bracket. CreateMyObjects itself reads only the two
    ''' role-name entries, appending "#10" and "#11" so the two bolt roles stay distinct from the
    ''' brace and strut bolt roles.
    ''' </summary>
    Friend Const P_ET_FIXING_BOLTS_TYPE As String = "EavesTieFixingBoltsType"
    Friend Const P_ET_FIXING_BOLTS_MATERIAL As String = "EavesTieFixingBoltsGrade"
    Friend Const P_ET_FIXING_BOLTS_ASSEMBLY As String = "EavesTieFixingBoltsAssembly"
    Friend Const P_ET_FIXING_BOLTS_COATING As String = "EavesTieFixingBoltsCoating"
    Friend Const P_ET_FIXING_BOLTS_ROLE_NAME As String = "EavesTieFixingBoltsModelRoleName"

    Friend Const P_EB_FIXING_BOLTS_TYPE As String = "ETRestraintBracketFixingBoltsType"
    Friend Const P_EB_FIXING_BOLTS_MATERIAL As String = "ETRestraintBracketFixingBoltsGrade"
    Friend Const P_EB_FIXING_BOLTS_ASSEMBLY As String = "ETRestraintBracketFixingBoltsAssembly"
    Friend Const P_EB_FIXING_BOLTS_COATING As String = "ETRestraintBracketFixingBoltsCoating"
    Friend Const P_EB_FIXING_BOLTS_ROLE_NAME As String = "ETRestraintBracketFixingBoltsModelRoleName"


    ''' <summary>
    ''' Filled in CreateMyObjects with the profile keys of the first rafter, second rafter and first
    ''' purlin. The constructor registers them with family or shape template matching.
    ''' </summary>
    Friend Const P_FIRST_RAFTER As String = "FirstRafter" ' first rafter input member template
    Friend Const P_SECOND_RAFTER As String = "SecondRafter" ' Second rafter input member template
    Friend Const P_PURLIN As String = "Purlin" ' rafter input member template

    ''' <summary>
    ''' CreateMyObjects stores the text of the constant itself, "Type", as this property's value.
    ''' </summary>
    Friend Const P_TYPE As String = "Type" ' type of system used
    ''' <summary>
    ''' The counts below must hold the input layout before CreateMyObjects runs, because they slice
    ''' InputObjects into groups. Only NumberOfPurlins is rewritten there, from the number of
    ''' purlins actually collected.
    ''' </summary>
    Friend Const P_NUMBER_OF_PURLINS As String = "NumberOfPurlins" ' Number of purlins in model
    Friend Const P_IS_EAVES_BEAM As String = "IsEavesBeam" ' written as Integer (0 / 1) flag
    Friend Const P_IS_RIDGE_EAVES_BEAM As String = "IsRidgeEavesBeam" ' written as a Integer(0 / 1) flag
    Friend Const P_IS_CANTILEVER As String = "IsCantilever" ' written as a Integer(0 / 1) flag
    ''' <summary>
    ''' Written by SetupCS when the roof is not a cantilever, or by CantileverValidations when it
    ''' is. It is then read to derive every setting-out.
    ''' </summary>
    Friend Const P_ROOF_BAY_SPAN As String = "RoofBaySpan" ' roof bay span
    Friend Const P_NUMBER_OF_EAVESBEAMS As String = "NumberOfEavesBeams" ' number of eaves beams
    Friend Const P_NUMBER_OF_RIDGEBEAMS As String = "NumberOfRidgeEavesBeams" ' number of ridge eaves beams
    Friend Const P_NUMBER_OF_RAFTERS As String = "NumberOfRafters" ' number of rafters
    ''' <summary>
    ''' Filled from column 10 of the standards table. When it is RS, the second struts-table key
    ''' uses the strut beam type; otherwise it uses the plain beam type.
    ''' </summary>
    Friend Const P_DBSTRUT_TYPE As String = "DBStrutType"
#End Region

    Private m_SupportTableName As String

    ''' <summary>
    ''' Registers every joint property with its default value, persistency, optional validation and
    ''' two flags, and marks the rule as a roof rule. CreateMyObjects, the pages and the part
    ''' builders that receive Me all read and write these entries by name through Me(...).
    ''' </summary>
    Public Sub New()
        MyBase.New()
        IsRoof = True
        m_SupportTableName = "UK_SPT_ColdRolledAccessories" 'Commodity table

        With JointProperties

            ' Standard makes CreateMyObjects look up the spacing rule in the span table. MidSpan,
            ' ThirdSpan, QuarterSpan and UserDefined set the gaps directly from the bay span.
            .Add(P_ROOF_SYSTEM_TYPE, "Standard", ePersistency.Click, 1, Nothing, True, True)
            ' Only UserDefined keeps the entered first two gaps, deriving the third; the named
            ' span cases overwrite them from the bay span. The non-negative validation keeps
            ' entered gaps at zero or above, and zero gaps are then dropped during compaction.
            .Add(P_SETTING_OUT_1, 1000, ePersistency.Click, 1, New NonNegativeValidation, True, True)
            .Add(P_SETTING_OUT_2, 0.0, ePersistency.Click, 1, New NonNegativeValidation, True, True)
            .Add(P_SETTING_OUT_3, 0.0, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_SETTING_OUT_4, 0.0, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_ROOF_CONDITION, "Standard", ePersistency.Click, 1, Nothing, True, True)
            ' 0 means no valley. CreateMyObjects tests only for the value 1.
            .Add(P_VALLEY_CONDITION, 0, ePersistency.Click, 1, Nothing, True, True)
            ' Restrained or NonRestrained. It is the third standards-table criterion and is forced
            ' from the restraint type under the Cantilever condition. NonRestrained is also one of
            ' the conditions for the double diagonal brace layout.
            .Add("CladdingType", "Restrained", ePersistency.Click, 1, Nothing, True, True)
            ' The stagger defaults to LEFT and the eaves tie to RIGHT. This is the pairing
            ' CreateMyObjects enforces: it always rewrites the eaves tie position to the side
            ' opposite the stagger.
            .Add(P_RESTRAINT_STAGGER_POSITION, LEFT, ePersistency.Click, 1, Nothing, True, True)
            ' Both strut types are taken from the standards table on each run rather than chosen
            ' by the user. The values tested later are RS, VS and SB.
            .Add("StrutType", "", ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_DBSTRUT_TYPE, "", ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_EAVES_TIE_POSITION, RIGHT, ePersistency.Click, 1, Nothing, True, True)
            .Add(P_EAVES_TIE_TYPE, "EavesTieFB", ePersistency.Click, 1, Nothing, True, True)

            ' Empty by default, so without user input only the levels demanded by the standards
            ' table get diagonal braces.
            .Add(P_DIAGONAL_BRACE_PURLIN_LEVELS, New String(""), ePersistency.Click, 1, Nothing, True, True)
            .Add(P_DIAGONAL_BRACE_PURLIN_LEVELS_STD, New String(""), ePersistency.Click, 1, Nothing, False, False)
            .Add("TopFixingListTypeLeft", 1, ePersistency.Click, 1, Nothing, False, False)
            .Add("TopFixingListTypeRight", 1, ePersistency.Click, 1, Nothing, False, False)
            .Add("TopFixingLeft", New String("RigidFix"), ePersistency.Click, 1, Nothing, False, False)
            .Add("TopFixingRight", New String("RigidFix"), ePersistency.Click, 1, Nothing, False, False)
            .Add("SettingOutXLeft", 35.0, ePersistency.Click, 1, New NonNegativeValidation, True, True)
            .Add("SettingOutXRight", 35.0, ePersistency.Click, 1, New NonNegativeValidation, True, True)
            .Add("SettingOutYLeft", 100.0, ePersistency.Click, 1, New NonNegativeValidation, True, True)
            .Add("SettingOutYRight", 100.0, ePersistency.Click, 1, New NonNegativeValidation, True, True)
            .Add("TopFixingEqualBothSides", 0, ePersistency.Click, 1, Nothing, True, True)
            ' Becomes the strut hole pitch in the double diagonal brace case, and half of it
            ' becomes the X offset of brace, strut and tie. With the default of 100 they shift by
            ' 50 to either side.
            .Add("DDBFixingOffset", 100.0, ePersistency.Click, 1, New NonNegativeValidation, False, False)

            ' Defaults to LEFT. CantileverValidations overwrites it whenever only one side has a
            ' usable stub.
            .Add(P_CANTILEVER_RESTRAINT_POSITION, LEFT, ePersistency.Click, 1, Nothing, False, True)
            .Add(P_CANTILEVER_RESTRAINT_OFFSET, 100.0, ePersistency.Click, 1, New NonNegativeValidation, True, True)
            ' Under the Cantilever condition, RSType makes the cladding NonRestrained and any
            ' other value makes it Restrained.
            .Add(P_CANTILEVER_RESTRAINT_TYPE, "VSType", ePersistency.Click, 1, Nothing, True, True)
            .Add(P_IS_CL_LEFT_STUB, 0, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_IS_CL_RIGHT_STUB, 0, ePersistency.Click, 1, Nothing, False, False)

            'strut type A page paramters
            'general group
            .Add(P_SAGBAR_MATERIAL, "ColdRolled", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_SAGBAR_COATING, "Zink", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_SAGBAR_NAME, "", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_SAGBAR_COMMODITY, "", ePersistency.Persistent, 1, Nothing, True, False)
            ' Properties ending in ModelRoleName give the text stem of roles built in
            ' CreateMyObjects. Each stem gets a "#n" tag and, for per-position parts, the level
            ' and row digits, so every created part has its own role.
            .Add(P_SAGBAR_ROLE_NAME, "Cold_Rolled_Acc", ePersistency.Click, 1, Nothing, True, False)
            .Add(P_SAGBAR_PREFIX, "SB", ePersistency.Persistent, 1, Nothing, True, False)

            'Vertical Strut type B 
            .Add("StrutMaterial", New String("ColdRolled"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutCoating", New String("Zink"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutName", New String(""), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutCommodity", New String(""), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutModelRoleName", New String("Cold_Rolled_Strut"), ePersistency.Click, 1, Nothing, True, False)
            .Add("RestraintStrutPrefix", "RS", ePersistency.Persistent, 1, Nothing, True, False)
            .Add("VerticalStrutPrefix", "VS", ePersistency.Persistent, 1, Nothing, True, False)


            'Strut Fixing page paramteres
            .Add("StrutFixingMaterial", New String("ColdRolled"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutFixingCoating", New String("Zink"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutFixingName", New String(""), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutFixingCommodity", New String(""), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutFixingModelRoleName", New String("Cold_Rolled_Acc"), ePersistency.Click, 1, Nothing, True, False)

            'Diagonal Bracing Page paramters
            'general group
            .Add("DiagonalBraceMaterial", New String("ColdRolled"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("DiagonalBraceCoating", New String("Zink"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("DiagonalBraceName", New String(""), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("DiagonalBraceCommodity", New String(""), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("DiagonalBraceModelRoleName", New String("Cold_Rolled_Diag_Tie"), ePersistency.Click, 1, Nothing, True, False)
            .Add("DiagonalBracePrefix", "DB", ePersistency.Persistent, 1, Nothing, True, False)

            ' CreateMyObjects uses this value only as an argument of the message shown when a
            ' diagonal brace fails at some row of a level.
            .Add("MinAngleOfDiagonalBrace", 30, ePersistency.Persistent, 1, Nothing, True, False)

            'EavesTie page paramteres
            .Add(P_EAVES_TIE_MATERIAL, "ColdRolled", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_EAVES_TIE_COATING, "Zink", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_EAVES_TIE_NAME, "", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_EAVES_TIE_COMMODITY, "", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_EAVES_TIE_ROLE_NAME, "Cold_Rolled_Tie", ePersistency.Click, 1, Nothing, True, False)
            .Add(P_EAVES_TIE_PREFIX, "ET", ePersistency.Persistent, 1, Nothing, True, False)

            .Add(P_ET_CLEAT_MATERIAL, "ColdRolled", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_ET_CLEAT_COATING, "Zink", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_ET_CLEAT_NAME, "", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_ET_CLEAT_COMMODITY, "", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_ET_CLEAT_ROLE_NAME, "Cold_Rolled_Acc", ePersistency.Click, 1, Nothing, True, False)
            .Add(P_ET_CLEAT_PREFIX, "EC", ePersistency.Persistent, 1, Nothing, True, False)
            'fixing bolts of Diagonal brace
            .Add("DiagonalBraceFixingBoltsType", New String("SET"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("DiagonalBraceFixingBoltsGrade", New String("4.6"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("DiagonalBraceFixingBoltsAssembly", New String("Standard"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("DiagonalBraceFixingBoltsCoating", New String("BZP"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("DiagonalBraceFixingBoltsModelRoleName", New String("Bolt"), ePersistency.Persistent, 1, Nothing, True, False)
            'fixing bolts of strut type A
            .Add("StrutBoltsType", New String("SET"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutBoltsGrade", New String("8.8"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutBoltsAssembly", New String("Standard"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutBoltsCoating", New String("BZP"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("StrutBoltsModelRoleName", New String("Bolt"), ePersistency.Persistent, 1, Nothing, True, False)

            .Add(P_ET_FIXING_BOLTS_TYPE, "SET", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_ET_FIXING_BOLTS_MATERIAL, "4.6", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_ET_FIXING_BOLTS_COATING, "BZP", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_ET_FIXING_BOLTS_ASSEMBLY, "Standard", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_ET_FIXING_BOLTS_ROLE_NAME, "Bolt", ePersistency.Persistent, 1, Nothing, True, False)

            .Add(P_EB_FIXING_BOLTS_TYPE, "SET", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_EB_FIXING_BOLTS_MATERIAL, "4.6", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_EB_FIXING_BOLTS_COATING, "BZP", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_EB_FIXING_BOLTS_ASSEMBLY, "Standard", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_EB_FIXING_BOLTS_ROLE_NAME, "Bolt", ePersistency.Persistent, 1, Nothing, True, False)

            .Add("UpperWeldTypeStrut", 9, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("UpperWeldSurfaceShapeStrut", 0, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("UpperWeldPreparationStrut", 0, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("UpperWeldSizeStrut", 6.0, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("LowerWeldTypeStrut", 9, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("LowerWeldSurfaceShapeStrut", 0, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("LowerWeldPreparationStrut", 0, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("LowerWeldSizeStrut", 6.0, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("LowerWeldDistanceFromUpperStrut", 10.0, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("WeldLocationStrut", New String("Shop"), ePersistency.Persistent, 1, Nothing, True, False)
            .Add("WeldSingleLengthStrut", 0.0, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("WeldContinuousStrut", 0, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("WeldTextStrut", New String(""), ePersistency.Persistent, 1, Nothing, True, False)

            ' The three template entries receive profile keys during CreateMyObjects; the
            ' remaining entries are counts and flags describing the input layout.
            .Add(P_FIRST_RAFTER, "", ePersistency.Click, 1, Nothing, False, True, eTemplateMatching.eTemplateMatchingFamily)
            .Add(P_SECOND_RAFTER, "", ePersistency.Click, 1, Nothing, False, True, eTemplateMatching.eTemplateMatchingFamily)
            .Add(P_PURLIN, "", ePersistency.Click, 1, Nothing, False, True, eTemplateMatching.eTemplateMatchingShape)
            .Add(P_TYPE, "", ePersistency.Click, 1, Nothing, False, False)
            .Add("NumberOfRows", 1, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_PURLINS, 1, ePersistency.Click, 1, Nothing, False, False)
            ' The eaves and ridge flags are set to 1 in CreateMyObjects for each eaves or ridge
            ' input found. They decide whether ties are created and which pages GetUserPages
            ' offers.
            .Add(P_IS_EAVES_BEAM, 0, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_IS_RIDGE_EAVES_BEAM, 0, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_IS_CANTILEVER, 0, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_ROOF_BAY_SPAN, 0.0, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_RAFTERS, 0, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_EAVESBEAMS, 0, ePersistency.Click, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_RIDGEBEAMS, 0, ePersistency.Click, 1, Nothing, False, False)

        End With

    End Sub

    ''' <summary>
    ''' Index of the gap between purlin m_LevelCount and the next one. CreateMyObjects uses the
    ''' field itself as its loop counter, so the LevelCount property read in the brace failure
    ''' message reports the level being processed.
    ''' </summary>
    Dim m_LevelCount As Integer
    Friend Property LevelCount() As Integer
        Get
            LevelCount = m_LevelCount
        End Get
        Set(ByVal Value As Integer)
            m_LevelCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Row index from 0 to one less than the row count, also driven directly as a loop counter by
    ''' CreateMyObjects.
    ''' </summary>
    Dim m_RowCount As Integer = 0
    Friend Property RowCount() As Integer
        Get
            RowCount = m_RowCount
        End Get
        Set(ByVal Value As Integer)
            m_RowCount = Value
        End Set
    End Property

    ''' <summary>
    ''' A string id, not text. It is passed to GetUPSString for message box titles and assigned to
    ''' ApplicationPrompt and Dialogs.MainTitle.
    ''' </summary>
    Dim m_JointDialogCaption As Long
    Friend Property JointDialogCaption() As Long
        Get
            JointDialogCaption = m_JointDialogCaption
        End Get
        Set(ByVal Value As Long)
            m_JointDialogCaption = Value
        End Set
    End Property


#End Region

#Region "CreateObject"

    ''' <summary>
    ''' Distances from the rafter to the nearest stub start and nearest stub end in the rafter
    ''' frame. They are filled by CantileverValidations and used there to pick the restraint side.
    ''' </summary>
    Dim m_LeftStubEndDistance As Single
    Dim m_RightStubEndDistance As Single
    ''' <summary>
    ''' Nearest stub-end distance on the chosen side minus the cantilever restraint offset. It
    ''' becomes the setting-out on that side.
    ''' </summary>
    Dim m_CantileverStrutOffset As Double

    ''' <summary>
    ''' Holds the positive setting-outs compacted to the front. Each row reads entry k together with
    ''' k+1, so with n rows entries 0 to n are read; later entries keep values from earlier runs and
    ''' are not read.
    ''' </summary>
    Dim m_SettingOut(3) As Double
    ''' <summary>
    ''' Reset to False on each run and set True only in the double diagonal brace case; it is then
    ''' copied to the diagonal brace builder.
    ''' </summary>
    Dim m_4HolesMayReqd As Boolean = False

    ''' <summary>
    ''' Creates every part in a fixed order. First roles, input slicing, the coordinate system,
    ''' cantilever setup, setting-outs, table lookups and builder configuration. Then a first brace
    ''' pass that records row results in Rules, eaves and ridge ties, shallow pitch purlin pairing,
    ''' and the main loop building braces, struts and sag bars. The first pass must precede the
    ''' ties, because Rules(0,0) decides the tie offset. The ridge ties must restore the CS, because
    ''' the main loop reuses it. Any exception is echoed to the command prompt and rethrown.
    ''' </summary>
    Public Overrides Sub CreateMyObjects()

        Try
            'Creating all roles
            Dim RoleDiagBraceBolts As Role = ConstructRole(Me("DiagonalBraceFixingBoltsModelRoleName").Value & "#8", eClassType.ASClassTypeBolt, False)
            EnableBoltAttributes(RoleDiagBraceBolts)
            Dim RoleStrutABolts As Role = ConstructRole(Me("StrutBoltsModelRoleName").Value & "#9", eClassType.ASClassTypeBolt, False)
            EnableBoltAttributes(RoleStrutABolts)
            Dim RoleETStrutFixingBolts As Role = ConstructRole(Me(P_ET_FIXING_BOLTS_ROLE_NAME).Value & "#10", eClassType.ASClassTypeBolt, False)
            EnableBoltAttributes(RoleETStrutFixingBolts)
            Dim RoleEBStrutFixingBolts As Role = ConstructRole(Me(P_EB_FIXING_BOLTS_ROLE_NAME).Value & "#11", eClassType.ASClassTypeBolt, False)
            EnableBoltAttributes(RoleEBStrutFixingBolts)

            ' A single weld role with length, single/continuous and text attributes enabled is
            ' built once and handed to the strut builder for all struts.
            Dim roleStrutWeld As Role = ConstructRole("Weld#12", eClassType.ASClassTypeWeldData, False)
            roleStrutWeld.Attribute(eAttributeCodes.AttributeCodeAreLengthEnabled) = 1
            roleStrutWeld.Attribute(eAttributeCodes.AttributeCodeAreSingleContWeldStrut) = 1
            roleStrutWeld.Attribute(eAttributeCodes.AttributeCodeAreTextEnabled) = 1

            ' InputObjects must be laid out as rafters, eaves beams, purlins and ridge beams, in
            ' that order, with the counts stored in the properties. Each For bound is evaluated
            ' once, so advancing InputIndex inside a loop does not change that loop's range; it
            ' only carries the start index to the next group. With 2 rafters, 1 eaves beam and 4
            ' purlins, the purlins occupy indexes 3 to 6.
            Dim Rafters As AstObjectsArr = ThisJoint.CreateObjectsArray()
            Dim Purlins As AstObjectsArr = ThisJoint.CreateObjectsArray()
            Dim InputIndex As Integer = 0
            Dim ObjIndex As Integer


            Dim objRafter As StraightBeam
            Dim objRidgeRafter As StraightBeam

            For ObjIndex = InputIndex To InputIndex + Me(P_NUMBER_OF_RAFTERS).Value - 1
                Rafters.Add(ThisJoint.InputObjects(ObjIndex))
                InputIndex = InputIndex + 1
            Next

            For ObjIndex = InputIndex To InputIndex + Me(P_NUMBER_OF_EAVESBEAMS).Value - 1
                ' objRafter keeps only the last eaves beam of the group, and the flag becomes 1 as
                ' soon as one exists.
                objRafter = ThisJoint.InputObjects(ObjIndex)
                Me(P_IS_EAVES_BEAM).Value = 1
                InputIndex = InputIndex + 1
            Next

            For ObjIndex = InputIndex To InputIndex + Me(P_NUMBER_OF_PURLINS).Value - 1
                Purlins.Add(ThisJoint.InputObjects(ObjIndex))
                InputIndex = InputIndex + 1
            Next

            For ObjIndex = InputIndex To InputIndex + Me(P_NUMBER_OF_RIDGEBEAMS).Value - 1
                objRidgeRafter = ThisJoint.InputObjects(ObjIndex)
                Me(P_IS_RIDGE_EAVES_BEAM).Value = 1
                InputIndex = InputIndex + 1
            Next

            ' Needed here because the profile keys below read both rafters. It is repeated after
            ' SetupCS, which may swap the order of the Rafters array.
            Rafter1 = Rafters(0)
            If Rafters.Count > 1 Then
                Rafter2 = Rafters(1)
            Else
                Rafter2 = Rafters(0)
            End If

            ' At least one purlin input is required, since the first purlin feeds the profile key,
            ' the validation and the CS.
            Dim PurlinBeam As StraightBeam = Purlins(0) ' constructing straight beam for first purlin

            'define input parameters for common usage
            Me(P_NUMBER_OF_PURLINS).Value = Purlins.Count
            Me(P_FIRST_RAFTER).Value = Rafter1.getProfType().getKey()
            Me(P_SECOND_RAFTER).Value = Rafter2.getProfType().getKey()
            Me(P_PURLIN).Value = PurlinBeam.getProfType().getKey()
            Me(P_TYPE).Value = P_TYPE
            ' Sized by the purlin count so that the reversed top-brace cases below can store extra
            ' grip for the top level at index NumberOfPurlins-1.
            ReDim m_BoltsAdditionalGripLenghts(Me(P_NUMBER_OF_PURLINS).Value, 3)
            ' PurlinsValidation receives the table ByRef. The columns read right after it come
            ' from whatever row it leaves current, so the validation must run first. Column 13 is
            ' the standard name that keys every later lookup. Columns 4 to 8 give width,
            ' thickness, combined holes and the two gauge lines, and 14 and 15 give the beam types
            ' used in strut keys.
            Dim tbl As New DSCODBCCOMLib.OdbcTable
            tbl.SetCurrent("UK_SPT_CR_Accessories")
            PurlinsValidation(Purlins, tbl, 11)

            Dim strStandardName As Object = tbl.GetAt(13)
            Dim dblMemberWidth As Double = tbl.GetAt(4)
            Dim dblMemberThickness As Double = tbl.GetAt(5)
            Dim intCombineHoleNumbers As Integer = tbl.GetAt(6)
            Dim dblMemberGuageLine1 As Double = tbl.GetAt(7)
            Dim dblMemberGuageLine2 As Double = tbl.GetAt(8)

            Dim strBeamType As Object = tbl.GetAt(14)
            Dim strStrutBeamType As Object = tbl.GetAt(15)

            ' With two or more purlins the CS comes from the first two purlins. With one purlin
            ' the eaves beam is passed as the second member. Without either, there is nothing to
            ' span to, so the rule is cancelled.
            Dim CS As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3d
            'Check whether the purlin is cantilever or not
            If Purlins.Count > 1 Then
                CS = SetupCS(PurlinBeam, Purlins(1), Me(P_IS_CANTILEVER).Value, Rafters)
            ElseIf Me(P_IS_EAVES_BEAM).Value = 1 Then
                CS = SetupCS(PurlinBeam, objRafter, Me(P_IS_CANTILEVER).Value, Rafters)
            Else
                Throw New CancelRuleException("CS calculation is not possible.")
            End If

            Rafter1 = Rafters(0)
            If Rafters.Count > 1 Then
                Rafter2 = Rafters(1)
            Else
                Rafter2 = Rafters(0)
            End If

            'its for cantilever condition
            If Me(P_IS_CANTILEVER).Value = 1 Then
                ' CantileverValidations rewrites the setting-outs, bay span, roof system type and
                ' roof condition, so it must run before the setting-out switch. For a LEFT
                ' restraint the CS is moved back by the whole computed span. With SettingOut1 =
                ' 999999 and SettingOut2 = 1400, the span is 1001399, so the single row at running
                ' sum 999999 lands at x = -1400.
                CantileverValidations(Rafter1, Purlins, False)
                If Me(P_CANTILEVER_RESTRAINT_POSITION).Value = LEFT Then
                    CS.TranslateCS(ConstructVector3d(Me(P_ROOF_BAY_SPAN).Value * -1, 0, 0))
                End If
            End If

            ' The value None, written by CantileverValidations, matches no case and leaves the
            ' gaps it set untouched.
            Select Case Me(P_ROOF_SYSTEM_TYPE).Value
                Case "Standard"

                    ' check roof bay spacing
                    Dim intFlag As Boolean = True
                    ' Angle between ZAxis and the CS normal, converted to degrees and folded into
                    ' 0..90, so a normal at 95 degrees counts as 85.
                    Dim dblPitchAngle As Double = ZAxis.GetAngle(CS.ZAxis)
                    dblPitchAngle = (dblPitchAngle * 180) / Math.PI
                    If dblPitchAngle > 90 Then
                        dblPitchAngle = 180 - dblPitchAngle
                    End If
                    ' The span table is searched by standard name with a column-2 value of 0, then
                    ' walked forward one key at a time. Rows of one standard must therefore be
                    ' contiguous, because the walk stops at the first row carrying another name.
                    Dim RoofBaySpacingTable As New DSCODBCCOMLib.OdbcTable
                    RoofBaySpacingTable.SetCurrent("UK_SPT_CR_Accessories_SpanStd")
                    RoofBaySpacingTable.AddSearchCriteria(1, strStandardName)
                    RoofBaySpacingTable.AddSearchCriteria(2, 0)
                    Dim searchBaySpacingCriteria As Object = RoofBaySpacingTable.Search
                    Dim blnNoPitchType As Boolean = False
                    ' The pitch band test uses a strict lower bound, so a flat roof is lifted to
                    ' 0.1 degrees to fall into a band that starts at 0. The flag restores 0 after
                    ' the walk.
                    If dblPitchAngle = 0 Then
                        dblPitchAngle = 0.1
                        blnNoPitchType = True
                    End If
                    Dim dblPitchIP As Single ' (dblPitchAngle>=Intermediate angle Points) 
                    Dim dblPitchEP As Single '(dblPitchAngle<=End angle Points)

                    Dim dblSpanBayIP As Single '(blnBayspace > Intermediate Bay Spacing Points)
                    Dim dblSpanBayEP As Single ' (blnBayspace <= End Bay Points)
                    Dim strRule As Object
                    Do While 1
                        ' A row matches when the pitch lies in (IP, EP] and the bay span lies in
                        ' (span IP, span EP]. Otherwise the walk moves to the next key. Leaving
                        ' the loop on a name change keeps intFlag True, which triggers the MidSpan
                        ' fallback.
                        dblPitchIP = RoofBaySpacingTable.GetAt(2)
                        dblPitchEP = RoofBaySpacingTable.GetAt(3)

                        dblSpanBayIP = RoofBaySpacingTable.GetAt(4)
                        dblSpanBayEP = RoofBaySpacingTable.GetAt(5)
                        'Check Standard name of section
                        If strStandardName <> RoofBaySpacingTable.GetAt(1) Then
                            intFlag = True
                            Exit Do
                        End If
                        'Check Intermediate angle Points and End angle Points
                        'and Intermediate Bay Spacing Points and End Bay Points
                        If dblPitchAngle > dblPitchIP AndAlso dblPitchAngle <= dblPitchEP AndAlso dblSpanBayIP < Me(P_ROOF_BAY_SPAN).Value AndAlso Me(P_ROOF_BAY_SPAN).Value <= dblSpanBayEP Then
                            ' Column 6 of the matching row selects the layout. Rule 1 halves the
                            ' span and rule 2 splits it into thirds; rules 0 and 3 both leave
                            ' intFlag at its initial True and so end in the MidSpan fallback. For
                            ' a 5000 span, rule 2 gives three gaps of 1666.67.
                            strRule = RoofBaySpacingTable.GetAt(6)

                            Select Case strRule
                                Case 0
                                    intFlag = True
                                    Exit Do
                                Case 1
                                    Me(P_SETTING_OUT_1).Value = Me(P_ROOF_BAY_SPAN).Value / 2.0
                                    Me(P_SETTING_OUT_2).Value = Me(P_ROOF_BAY_SPAN).Value / 2.0
                                    Me(P_SETTING_OUT_3).Value = 0.0
                                    Me(P_SETTING_OUT_4).Value = 0.0
                                    intFlag = False
                                    Exit Do
                                Case 2
                                    Me(P_SETTING_OUT_1).Value = Me(P_ROOF_BAY_SPAN).Value / 3.0
                                    Me(P_SETTING_OUT_2).Value = Me(P_ROOF_BAY_SPAN).Value / 3.0
                                    Me(P_SETTING_OUT_3).Value = Me(P_ROOF_BAY_SPAN).Value / 3.0
                                    Me(P_SETTING_OUT_4).Value = 0.0
                                    intFlag = False
                                    Exit Do
                                Case 3
                                    Exit Do
                            End Select
                        Else
                            RoofBaySpacingTable.SetCurrentKey(CInt(RoofBaySpacingTable.GetCurrentKey + 1))
                        End If
                    Loop

                    If blnNoPitchType = True Then
                        dblPitchAngle = 0
                    End If

                    'Send a message
                    If intFlag = True Then
                        ' The fallback also writes MidSpan into RoofSystemType itself, so the
                        ' property keeps that choice, and it informs the user through GUI string
                        ' 83569.
                        Me(P_ROOF_SYSTEM_TYPE).Value = "MidSpan"
                        Me(P_SETTING_OUT_1).Value = Me(P_ROOF_BAY_SPAN).Value / 2
                        Me(P_SETTING_OUT_2).Value = Me(P_ROOF_BAY_SPAN).Value / 2
                        Me(P_SETTING_OUT_3).Value = 0
                        Me(P_SETTING_OUT_4).Value = 0
                        MsgBox(DatabaseUtilities.GetGUIString(83569), MsgBoxStyle.Information, DatabaseUtilities.GetUPSString(JointDialogCaption))
                    End If

                Case "MidSpan"
                    ' A 6000 span gives gaps of 3000 and 3000, hence one row at 3000.
                    Me(P_SETTING_OUT_1).Value = Me(P_ROOF_BAY_SPAN).Value / 2
                    Me(P_SETTING_OUT_2).Value = Me(P_ROOF_BAY_SPAN).Value / 2
                    Me(P_SETTING_OUT_3).Value = 0
                    Me(P_SETTING_OUT_4).Value = 0
                Case "ThirdSpan"
                    ' A 6000 span gives three gaps of 2000, hence rows at 2000 and 4000.
                    Me(P_SETTING_OUT_1).Value = Me(P_ROOF_BAY_SPAN).Value / 3
                    Me(P_SETTING_OUT_2).Value = Me(P_ROOF_BAY_SPAN).Value / 3
                    Me(P_SETTING_OUT_3).Value = Me(P_ROOF_BAY_SPAN).Value / 3
                    Me(P_SETTING_OUT_4).Value = 0
                Case "QuarterSpan"
                    ' The fourth gap written here is cleared right after the switch, like in every
                    ' other case.
                    Me(P_SETTING_OUT_1).Value = Me(P_ROOF_BAY_SPAN).Value / 4
                    Me(P_SETTING_OUT_2).Value = Me(P_ROOF_BAY_SPAN).Value / 4
                    Me(P_SETTING_OUT_3).Value = Me(P_ROOF_BAY_SPAN).Value / 4
                    Me(P_SETTING_OUT_4).Value = Me(P_ROOF_BAY_SPAN).Value / 4
                Case "UserDefined"
                    ' The third gap takes the remainder: a 6000 span with 2000 and 1500 gives
                    ' 2500, so rows sit at 2000 and 3500. If the first two gaps reach or exceed
                    ' the span, the remainder is not positive and compaction drops it.
                    Me(P_SETTING_OUT_3).Value = Me(P_ROOF_BAY_SPAN).Value - Me(P_SETTING_OUT_1).Value - Me(P_SETTING_OUT_2).Value
            End Select


            ' Runs for every case, so at most three gaps reach the compaction and at most two rows
            ' are built.
            Me(P_SETTING_OUT_4).Value = 0.0

            Dim dblSettingOut() As Double
            ReDim dblSettingOut(3)
            dblSettingOut(0) = Me(P_SETTING_OUT_1).Value
            dblSettingOut(1) = Me(P_SETTING_OUT_2).Value
            dblSettingOut(2) = Me(P_SETTING_OUT_3).Value
            dblSettingOut(3) = Me(P_SETTING_OUT_4).Value

            ' Copies the positive gaps to the front of m_SettingOut and counts them minus one,
            ' because rows sit between gaps. Three positive gaps give two rows, one gives zero
            ' rows, and none gives -1, so every row loop is skipped.
            Dim intNumberofRows As Integer = -1
            Dim i As Integer = 0
            Dim j As Integer = 0
            Do
                If dblSettingOut(j) > 0 Then
                    m_SettingOut(i) = dblSettingOut(j)
                    i = i + 1
                    intNumberofRows = intNumberofRows + 1
                End If
                j = j + 1
            Loop While j <= 3

            Dim strSectionName As Object = strStandardName

            'Start Commondity Table Code
            Dim StandardsTable As New DSCODBCCOMLib.OdbcTable

            StandardsTable.SetCurrent("UK_SPT_CR_Accessories_Stds")
            Dim strStdRule As String
            ' Builds the second standards-table criterion from the roof condition and the valley
            ' flag. Only Standard and MonoPitch distinguish valleys.
            Select Case Me(P_ROOF_CONDITION).Value

                Case "Standard"

                    If Me(P_VALLEY_CONDITION).Value = 1 Then
                        strStdRule = "Roof_Std_Valley"
                    Else
                        strStdRule = "Roof_Std_No_Valley"
                    End If

                Case "MonoPitch"

                    If Me(P_VALLEY_CONDITION).Value = 1 Then
                        strStdRule = "Roof_Mono_Pitch_Valley"
                    Else
                        strStdRule = "Roof_Mono_Pitch_No_Valley"
                    End If

                Case "ShallowPitch"

                    strStdRule = "Roof_Shallow_Pitch"

                Case "Tiled"

                    strStdRule = "Roof_Tiled_Pitch"

                Case "Cantilever"

                    strStdRule = "Roof_Cantilever"

                    If Me(P_CANTILEVER_RESTRAINT_TYPE).Value = "RSType" Then
                        Me("CladdingType").Value = "NonRestrained"
                    Else
                        Me("CladdingType").Value = "Restrained"
                    End If
            End Select

            ' Columns used from the matched standards row: 5 and 6 start the two struts-table
            ' keys, 7 is the restraint hole reference, 8 the diagonal brace code, 9 and 10 the two
            ' strut types, and 11 the diagonal brace location factor.
            StandardsTable.AddSearchCriteria(1, strSectionName)
            StandardsTable.AddSearchCriteria(2, strStdRule)
            StandardsTable.AddSearchCriteria(3, Me("CladdingType").Value)
            StandardsTable.Search()
            Dim dblRestraintHoleReference As Single = StandardsTable.GetAt(7)

            Me("StrutType").Value = StandardsTable.GetAt(9) 'Take Strut type from table 
            Me(P_DBSTRUT_TYPE).Value = StandardsTable.GetAt(10)

            Dim dblDiagonalBraceOffset As Single = StandardsTable.GetAt(11)
            'Commodity Table Codes start here

            Dim strdbStrutSearchKey As String
            ' Each key joins a stem from the standards row and a beam type from the accessories
            ' row with "_". RS picks column 15's strut beam type and any other strut type picks
            ' column 14's, so stem S and type T give "S_T".
            If Me("StrutType").Value = "RS" Then
                strdbStrutSearchKey = StandardsTable.GetAt(5) & "_" & strStrutBeamType
            Else
                strdbStrutSearchKey = StandardsTable.GetAt(5) & "_" & strBeamType
            End If

            Dim strVSStrutSearchKey As String
            If Me(P_DBSTRUT_TYPE).Value = "RS" Then
                strVSStrutSearchKey = StandardsTable.GetAt(6) & "_" & strStrutBeamType
            Else
                strVSStrutSearchKey = StandardsTable.GetAt(6) & "_" & strBeamType
            End If

            Dim strDiagonalBraceSearchKey As String
            strDiagonalBraceSearchKey = StandardsTable.GetAt(8)
            ' Turns the standards brace code into a 1-based level list. With 5 purlins, DB_1 gives
            ' "1", DB_Top gives "4", and DB_1_Top gives "1,4". The _Rev codes also set
            ' IsTopBraceInversed and add 6.0 to both grip entries of the top level.
            Select Case strDiagonalBraceSearchKey
                Case "DB_1"
                    Me(P_DIAGONAL_BRACE_PURLIN_LEVELS_STD).Value = "1"
                Case "DB_Top"
                    Me(P_DIAGONAL_BRACE_PURLIN_LEVELS_STD).Value = Me(P_NUMBER_OF_PURLINS).Value - 1
                Case "DB_1_Top"
                    Me(P_DIAGONAL_BRACE_PURLIN_LEVELS_STD).Value = "1," & Me(P_NUMBER_OF_PURLINS).Value - 1
                Case "DB_1_Top_Rev"
                    Me(P_DIAGONAL_BRACE_PURLIN_LEVELS_STD).Value = "1," & Me(P_NUMBER_OF_PURLINS).Value - 1
                    IsTopBraceInversed = True
                    BoltsAdditionalGripLenghts(Me(P_NUMBER_OF_PURLINS).Value - 1, 0) = 6.0
                    BoltsAdditionalGripLenghts(Me(P_NUMBER_OF_PURLINS).Value - 1, 1) = 6.0
                Case "DB_Top_Rev"
                    Me(P_DIAGONAL_BRACE_PURLIN_LEVELS_STD).Value = Me(P_NUMBER_OF_PURLINS).Value - 1
                    IsTopBraceInversed = True
                    BoltsAdditionalGripLenghts(Me(P_NUMBER_OF_PURLINS).Value - 1, 0) = 6.0
                    BoltsAdditionalGripLenghts(Me(P_NUMBER_OF_PURLINS).Value - 1, 1) = 6.0
                Case Else
                    Me(P_DIAGONAL_BRACE_PURLIN_LEVELS_STD).Value = ""

            End Select

            'code for Restraint Purlin Strut
            Dim RSStrutTypeBTab As New DSCODBCCOMLib.OdbcTable
            ' Both strut rows come from the same struts table by exact string key and are read by
            ' column position 1 to 21. The assignments further down copy them to builder
            ' properties by position, so the mapping follows column order rather than the local
            ' variable names.
            RSStrutTypeBTab.SetCurrent("UK_SPT_CR_Accessories_Struts")

            RSStrutTypeBTab.SetCurrentKey(strdbStrutSearchKey)

            Dim strdbSectionName As String = RSStrutTypeBTab.GetAt(1)
            Dim strdbCleatName As String = RSStrutTypeBTab.GetAt(2)
            Dim dblDbCleatCSRotation As Single = RSStrutTypeBTab.GetAt(3)
            Dim dblDbCleatLength As Single = RSStrutTypeBTab.GetAt(4)
            Dim dblDbCleatOffset As Single = RSStrutTypeBTab.GetAt(5)
            Dim strDbCleatHoleType As String = RSStrutTypeBTab.GetAt(6)
            Dim dblDbCleatNumberHoleAlong As Single = RSStrutTypeBTab.GetAt(7)
            Dim dblDbCleatNumberHoleAcross As Single = RSStrutTypeBTab.GetAt(8)
            Dim dblDbCleatHolePitchAlong As Single = RSStrutTypeBTab.GetAt(9)
            Dim dblDbRotationReference As Single = RSStrutTypeBTab.GetAt(10)
            Dim dblDbCleatRefAxis As Single = RSStrutTypeBTab.GetAt(11)
            Dim intDbStrutCleatRefAxis As Integer = RSStrutTypeBTab.GetAt(12)
            Dim dblDbStrutCleatCSRotation As Single = RSStrutTypeBTab.GetAt(13)
            Dim dblDbStrutCleatLength As Single = RSStrutTypeBTab.GetAt(14)
            Dim dblDbStrutCleatOffset As Single = RSStrutTypeBTab.GetAt(15)
            Dim dblDbShortenStart As Single = RSStrutTypeBTab.GetAt(16)
            Dim dblDbCleatRefLocator As Single = RSStrutTypeBTab.GetAt(17)
            Dim dblDbCleatRotRefLocator As Single = RSStrutTypeBTab.GetAt(18)
            Dim dblDbStrutBoltsDiameter As Single = RSStrutTypeBTab.GetAt(19)
            Dim dblDbOffsetFixing As Single = RSStrutTypeBTab.GetAt(20)
            Dim strDbOffset As String = RSStrutTypeBTab.GetAt(21)

            'Code for the purlin Strut
            Dim StrutTypeATab As New DSCODBCCOMLib.OdbcTable
            StrutTypeATab.SetCurrent("UK_SPT_CR_Accessories_Struts")
            StrutTypeATab.SetCurrentKey(strVSStrutSearchKey)
            Dim strVSSectionName As String = StrutTypeATab.GetAt(1)
            Dim strVSCleatName As String = StrutTypeATab.GetAt(2)
            Dim dblVSCleatCSRotation As Single = StrutTypeATab.GetAt(3)
            Dim dblVSCleatLength As Single = StrutTypeATab.GetAt(4)
            Dim dblVSCleatOffset As Single = StrutTypeATab.GetAt(5)
            Dim strVSCleatHoleType As String = StrutTypeATab.GetAt(6)
            Dim dblVSCleatNumberHoleAlong As Single = StrutTypeATab.GetAt(7)
            Dim dblVSCleatNumberHoleAcross As Single = StrutTypeATab.GetAt(8)
            Dim dblVSCleatHolePitchAlong As Single = StrutTypeATab.GetAt(9)
            Dim dblVSRotationRef As Single = StrutTypeATab.GetAt(10)
            Dim dblVSCleatRefAxis As Single = StrutTypeATab.GetAt(11)
            Dim intVSStrutCleatRefAxis As Integer = StrutTypeATab.GetAt(12)
            Dim dblVSStrutCleatCSRotation As Single = StrutTypeATab.GetAt(13)
            Dim dblVSStrutCleatLength As Single = StrutTypeATab.GetAt(14)
            Dim dblVSStrutCleatOffset As Single = StrutTypeATab.GetAt(15)
            Dim dblVSShortenStart As Single = StrutTypeATab.GetAt(16)
            Dim dblVSCleatRefLocator As Single = StrutTypeATab.GetAt(17)
            Dim dblVSCleatRotRefLocator As Single = StrutTypeATab.GetAt(18)
            Dim dblVSStrutBoltsDiameter As Single = StrutTypeATab.GetAt(19)
            Dim dblVSOffsetFixing As Single = StrutTypeATab.GetAt(20)
            Dim strVSOffset As String = StrutTypeATab.GetAt(21)

            ' Rules is indexed by level and column. Columns 0 to 2 hold per-row brace results,
            ' column 3 says the level gets a diagonal brace, and column 4 says the standards table
            ' demanded it. The user list is parsed first, ignoring non-numeric entries; "2,x,3"
            ' with 5 purlins marks level indexes 1 and 2.
            Dim Rules(Me(P_NUMBER_OF_PURLINS).Value - 1, 4) As Boolean
            Dim Temp() As String
            Dim ErrString As String = CStr(Me(P_DIAGONAL_BRACE_PURLIN_LEVELS).Value)
            Temp = ErrString.Split(New Char() {","c})

            For m_LevelCount = 0 To Me(P_NUMBER_OF_PURLINS).Value - 2

                Rules(m_LevelCount, 3) = False
                For Each s As String In Temp
                    If IsNumeric(s) Then
                        If CInt(s) = m_LevelCount + 1 Then
                            Rules(m_LevelCount, 3) = True
                            Exit For
                        End If
                    End If
                Next
            Next

            ' Standards levels are ORed into column 3 and also flagged in column 4, which the
            ' final rewrite uses to keep user and table levels apart. Temp now holds the standards
            ' list, and the double brace test reads that list.
            ErrString = CStr(Me(P_DIAGONAL_BRACE_PURLIN_LEVELS_STD).Value)
            Temp = ErrString.Split(New Char() {","c})

            For m_LevelCount = 0 To Me(P_NUMBER_OF_PURLINS).Value - 2

                For Each s As String In Temp
                    If IsNumeric(s) Then
                        If CInt(s) = m_LevelCount + 1 Then
                            Rules(m_LevelCount, 3) = True
                            Rules(m_LevelCount, 4) = True

                            Exit For
                        End If
                    End If
                Next
            Next

            'for the position of restrint strut left or right
            If Me(P_RESTRAINT_STAGGER_POSITION).Value = LEFT Then
                ' The sag bar stagger sign starts at -1 for LEFT and 1 otherwise, and the eaves
                ' tie is sent to the opposite side. The sign is flipped per level in the first
                ' pass and restored before the ties and the main loop.
                ColdRolledStrutTypeB.SagBarsStaggerPosition = -1
                Me(P_EAVES_TIE_POSITION).Value = RIGHT
            Else
                ColdRolledStrutTypeB.SagBarsStaggerPosition = 1
                Me(P_EAVES_TIE_POSITION).Value = LEFT
            End If
            Dim AccTable1 As New DSCODBCCOMLib.OdbcTable

            ' Keyed by "DB_Roof_" plus the standard name. Column 1 gives the brace section through
            ' the sections table, 3 to 5 the Z offset and end shortenings, and 10 the bolt
            ' diameter.
            AccTable1.SetCurrent("UK_SPT_CR_Accessories_DiagBrace")
            AccTable1.SetCurrentKey("DB_Roof_" & strSectionName)

            ColdRolledDiagonalBraceTypeA.Initialise(Me)
            ColdRolledDiagonalBraceTypeA.NumberOfRows = intNumberofRows
            ColdRolledDiagonalBraceTypeA.MemberGaugeLine1 = dblMemberGuageLine1
            ColdRolledDiagonalBraceTypeA.MemberGaugeLine2 = dblMemberGuageLine2
            ColdRolledDiagonalBraceTypeA.StrutHolesPitchAlong = dblVSCleatHolePitchAlong
            ColdRolledDiagonalBraceTypeA.SectionName = GetSectionName(AccTable1.GetAt(1))
            ColdRolledDiagonalBraceTypeA.TypeNameText = GetTypeNameText(AccTable1.GetAt(1))
            ColdRolledDiagonalBraceTypeA.BoltsDiameter = AccTable1.GetAt(10)
            ColdRolledDiagonalBraceTypeA.Offset_Z = AccTable1.GetAt(3)
            ColdRolledDiagonalBraceTypeA.ShortenStart = AccTable1.GetAt(4)
            ColdRolledDiagonalBraceTypeA.ShortenEnd = AccTable1.GetAt(5)

            ' The location factor from standards column 11 is reused for the eaves tie, whose
            ' reference is this factor minus 0.5.
            ColdRolledDiagonalBraceTypeA.DBLocationFactor = dblDiagonalBraceOffset


            ColdRolledDiagonalBraceTypeA.BoltsRole = RoleDiagBraceBolts
            'For strut Type A
            ColdRolledDiagonalBraceTypeA.StrutBoltsDiameter = dblDbOffsetFixing

            m_4HolesMayReqd = False
            ColdRolledDiagonalBraceTypeA.FourHolesMayReqd = m_4HolesMayReqd


            'New part is introduced "Strut type A"
            ColdRolledStrutTypeA.Initialise(Me)
            'You May take Dims Directly
            ColdRolledStrutTypeA.MemberThickness = dblMemberThickness
            ColdRolledStrutTypeA.MemberGuageLine1 = dblMemberGuageLine1
            ColdRolledStrutTypeA.MemberGuageLine2 = dblMemberGuageLine2
            ColdRolledStrutTypeA.NumberOfMembers = Me(P_NUMBER_OF_PURLINS).Value

            'New part option is introduced "Strut type B"


            ColdRolledStrutTypeB.Initialise(Me)

            'You May take Dims Directly
            ColdRolledStrutTypeB.MemberThickness = dblMemberThickness
            ColdRolledStrutTypeB.MemberGuageLine1 = dblMemberGuageLine1
            ColdRolledStrutTypeB.MemberGuageLine2 = dblMemberGuageLine2
            ColdRolledStrutTypeB.NumberOfMembers = Me(P_NUMBER_OF_PURLINS).Value


            ' These resets run before the double brace test, so a run that does not match starts
            ' from zero offsets, two holes and no FB cleat.
            ColdRolledDiagonalBraceTypeA.MidSettingOutOffset = 0.0
            ColdRolledStrutTypeA.StrutOffsetAlongX = 0.0
            ColdRolledEavesTieTypeA.StrutOffsetAlongX = 0.0
            ColdRolledDiagonalBraceTypeA.IsFBCleat = False
            ColdRolledEavesTieTypeA.IsFBCleat = False
            m_4HolesMayReqd = False

            'If double diagonal brace is define then holes are four for strut type A

            Dim DoubleDBOffset As Double = 100
            DoubleDBOffset = Me("DDBFixingOffset").Value

            ' Applies only to non-restrained cladding with RS struts, a non-empty standards brace
            ' list and exactly one row. The hole pitch becomes DDBFixingOffset, brace and strut
            ' move half of it toward the stagger side, and the tie moves the other way. LEFT with
            ' 100 gives -50 for brace and strut and +50 for the tie.
            If Me("CladdingType").Value = "NonRestrained" AndAlso Me("StrutType").Value = "RS" AndAlso Temp.Length > 0 AndAlso Temp(0) <> "" AndAlso intNumberofRows = 1 Then

                dblVSCleatHolePitchAlong = DoubleDBOffset
                ColdRolledStrutTypeA.StrutHolesPitchAlong = dblVSCleatHolePitchAlong
                ColdRolledDiagonalBraceTypeA.StrutHolesPitchAlong = dblVSCleatHolePitchAlong

                If Me(P_RESTRAINT_STAGGER_POSITION).Value = LEFT Then
                    ColdRolledDiagonalBraceTypeA.MidSettingOutOffset = DoubleDBOffset * -0.5
                    ColdRolledStrutTypeA.StrutOffsetAlongX = DoubleDBOffset * -0.5
                    ColdRolledEavesTieTypeA.StrutOffsetAlongX = DoubleDBOffset * 0.5
                Else
                    ColdRolledDiagonalBraceTypeA.MidSettingOutOffset = DoubleDBOffset * 0.5
                    ColdRolledStrutTypeA.StrutOffsetAlongX = DoubleDBOffset * 0.5
                    ColdRolledEavesTieTypeA.StrutOffsetAlongX = DoubleDBOffset * -0.5
                End If
                m_4HolesMayReqd = True
                ColdRolledDiagonalBraceTypeA.FourHolesMayReqd = m_4HolesMayReqd

            End If


            ' With sag bars, strut A is built from the row found with the second key and strut B
            ' from the row found with the first key. For RS or VS, strut A takes the first-key row
            ' and strut B receives no row data here.
            If Me("StrutType").Value = "SB" Then

                'set the value of class for everywhere
                ColdRolledStrutTypeA.StrutSectionName = GetSectionName(strVSSectionName)
                ColdRolledStrutTypeA.StrutTypeNameText = GetTypeNameText(strVSSectionName)
                ColdRolledStrutTypeA.StrutCleatSectionName = GetSectionName(strVSCleatName)
                ColdRolledStrutTypeA.StrutCleatTypeNameText = GetTypeNameText(strVSCleatName)
                ColdRolledStrutTypeA.StrutCSRotation = dblVSCleatCSRotation
                ColdRolledStrutTypeA.StrutEndGap = dblVSCleatLength
                ColdRolledStrutTypeA.StrutOffset = dblVSCleatOffset
                ColdRolledStrutTypeA.StrutRailHoleType = strVSCleatHoleType
                ColdRolledStrutTypeA.StrutNumHoleOnRail_X = dblVSCleatNumberHoleAlong
                ColdRolledStrutTypeA.StrutNumHoleOnRail_Y = dblVSCleatNumberHoleAcross
                ColdRolledStrutTypeA.StrutHolesPitchAlong = dblVSCleatHolePitchAlong
                ColdRolledStrutTypeA.StrutCleatLength = dblVSRotationRef
                ColdRolledStrutTypeA.StrutRotationReference = dblVSCleatRefAxis
                ColdRolledStrutTypeA.StrutCleatRefAxis = intVSStrutCleatRefAxis
                ColdRolledStrutTypeA.StrutCleatOffset = dblVSStrutCleatOffset
                ColdRolledStrutTypeA.StrutCleatRefAxis = intVSStrutCleatRefAxis
                ColdRolledStrutTypeA.StrutCleatCSRotation = dblVSStrutCleatCSRotation
                ColdRolledStrutTypeA.StrutPointRefFactor = dblRestraintHoleReference
                ColdRolledStrutTypeA.StrutCleatOffset = dblVSStrutCleatOffset
                ColdRolledStrutTypeA.StrutNumBolts_X = dblVSCleatRefLocator
                ColdRolledStrutTypeA.StrutNumBolts_Y = dblVSCleatRotRefLocator
                ColdRolledStrutTypeA.StrutBoltsDiameter = dblVSOffsetFixing


                'set the value of class for everywhere

                ColdRolledStrutTypeB.StrutSectionName = GetSectionName(strdbSectionName)
                ColdRolledStrutTypeB.StrutTypeNameText = GetTypeNameText(strdbSectionName)
                ColdRolledStrutTypeB.StrutSectionNameHD = GetSectionName(strdbCleatName)
                ColdRolledStrutTypeB.StrutCSRotation = dblDbCleatCSRotation
                ColdRolledStrutTypeB.StrutOffset = dblDbCleatOffset
                ColdRolledStrutTypeB.StrutRailHoleType = strDbCleatHoleType
                ColdRolledStrutTypeB.StrutNumHoleOnRail_X = dblDbCleatNumberHoleAlong
                ColdRolledStrutTypeB.StrutNumHoleOnRail_Y = dblDbCleatNumberHoleAcross
                ColdRolledStrutTypeB.StrutHolesPitchAlong = dblDbCleatHolePitchAlong
                ColdRolledStrutTypeB.StrutPointRefFactor = dblDbStrutCleatLength
                ColdRolledStrutTypeB.StrutBoltsDiameter = dblDbOffsetFixing
                ColdRolledStrutTypeB.StaggerPositionFactor = dblDbStrutBoltsDiameter
                ColdRolledStrutTypeB.DiagonalBraceOffset = dblDbRotationReference

                'for the position of restrint strut left or right
                If Me(P_RESTRAINT_STAGGER_POSITION).Value = LEFT Then
                    ColdRolledStrutTypeB.SagBarsStaggerPosition = -1
                Else
                    ColdRolledStrutTypeB.SagBarsStaggerPosition = 1
                End If

            Else
                'set the value of class for everywhere
                ColdRolledStrutTypeA.StrutSectionName = GetSectionName(strdbSectionName)
                ColdRolledStrutTypeA.StrutTypeNameText = GetTypeNameText(strdbSectionName)
                ColdRolledStrutTypeA.StrutCleatSectionName = GetSectionName(strdbCleatName)
                ColdRolledStrutTypeA.StrutCleatTypeNameText = GetTypeNameText(strdbCleatName)
                ColdRolledStrutTypeA.StrutCSRotation = dblDbCleatCSRotation
                ColdRolledStrutTypeA.StrutEndGap = dblDbCleatLength
                ColdRolledStrutTypeA.StrutOffset = dblDbCleatOffset
                ColdRolledStrutTypeA.StrutRailHoleType = strDbCleatHoleType
                ColdRolledStrutTypeA.StrutNumHoleOnRail_X = dblDbCleatNumberHoleAlong
                ColdRolledStrutTypeA.StrutNumHoleOnRail_Y = dblDbCleatNumberHoleAcross
                ColdRolledStrutTypeA.StrutHolesPitchAlong = dblDbCleatHolePitchAlong
                ColdRolledStrutTypeA.StrutCleatLength = dblDbRotationReference
                ColdRolledStrutTypeA.StrutRotationReference = dblDbCleatRefAxis
                ColdRolledStrutTypeA.StrutCleatRefAxis = intDbStrutCleatRefAxis
                ColdRolledStrutTypeA.StrutCleatOffset = dblDbStrutCleatOffset
                ColdRolledStrutTypeA.StrutCleatRefAxis = intDbStrutCleatRefAxis
                ColdRolledStrutTypeA.StrutCleatCSRotation = dblDbStrutCleatCSRotation
                ColdRolledStrutTypeA.StrutPointRefFactor = dblRestraintHoleReference
                ColdRolledStrutTypeA.StrutCleatOffset = dblDbStrutCleatOffset
                ColdRolledStrutTypeA.StrutNumBolts_X = dblDbCleatRefLocator
                ColdRolledStrutTypeA.StrutNumBolts_Y = dblDbCleatRotRefLocator
                ColdRolledStrutTypeA.StrutBoltsDiameter = dblDbOffsetFixing

            End If

            ColdRolledStrutTypeA.Role_Bolts = RoleStrutABolts
            ColdRolledStrutTypeA.Role_Weld = roleStrutWeld
            ' The tie builder is initialised with the eaves beam when one exists, otherwise with
            ' the ridge beam; the ridge step initialises it again with the ridge beam. Column 1 of
            ' the tie table serves EavesTieFB, column 2 the other tie types, and column 3 always
            ' supplies the FB section.
            If Me(P_IS_EAVES_BEAM).Value = 1 OrElse Me(P_IS_RIDGE_EAVES_BEAM).Value = 1 Then

                Dim TblEavesTieType As New DSCODBCCOMLib.OdbcTable

                TblEavesTieType.SetCurrent("UK_SPT_CR_Accessories_ET_Sections")
                TblEavesTieType.SetCurrentKey("ET_Roof_" & strStandardName)
                If Me(P_IS_EAVES_BEAM).Value = 1 Then
                    ColdRolledEavesTieTypeA.Initialise(Me, objRafter)
                ElseIf Me(P_IS_RIDGE_EAVES_BEAM).Value = 1 Then
                    ColdRolledEavesTieTypeA.Initialise(Me, objRidgeRafter)
                End If

                If Me(P_EAVES_TIE_TYPE).Value = "EavesTieFB" Then
                    ColdRolledEavesTieTypeA.EavesTieSectionName = GetSectionName(TblEavesTieType.GetAt(1))
                    ColdRolledEavesTieTypeA.EavesTieTypeNameText = GetTypeNameText(TblEavesTieType.GetAt(1))
                Else
                    ColdRolledEavesTieTypeA.EavesTieSectionName = GetSectionName(TblEavesTieType.GetAt(2))
                    ColdRolledEavesTieTypeA.EavesTieTypeNameText = GetTypeNameText(TblEavesTieType.GetAt(2))
                End If

                ColdRolledEavesTieTypeA.EavesTieFBSectionName = GetSectionName(TblEavesTieType.GetAt(3))
                ColdRolledEavesTieTypeA.EavesTieFBTypeNameText = GetTypeNameText(TblEavesTieType.GetAt(3))


                'for the setting of dimensions in eaves tie
                ColdRolledEavesTieTypeA.MemberGuageLine1 = dblMemberGuageLine1
                ColdRolledEavesTieTypeA.MemberGuageLine2 = dblMemberGuageLine2
                ColdRolledEavesTieTypeA.MemberThickness = dblMemberThickness

                'perpetual Variables
                ColdRolledEavesTieTypeA.Role_TIE_Bolts = RoleETStrutFixingBolts
                ColdRolledEavesTieTypeA.Role_EB_Bolts = RoleEBStrutFixingBolts

                ColdRolledEavesTieTypeA.StrutPointRefFactor = dblDbStrutCleatLength
                ColdRolledEavesTieTypeA.StrutHolesPitchAlong = dblDbCleatHolePitchAlong
            End If

            Dim dblOffsetofStrut As Double = 0.0
            Dim FirstPart As Boolean = True
            Dim a As Integer
            Dim b As Integer
            Dim blnIsEavesBeamCreated As Boolean
            Dim dblOrigin As Double
            Dim dblTmpStgrGap As Double
            Dim dblTmpSetoutGap As Double
            Dim dblTmpSetoutGap_MinusOne As Double
            'for staggred bar either right or left position
            Dim intStaggerPositionText As Short = ColdRolledStrutTypeB.SagBarsStaggerPosition
            ' First brace pass over each gap level that has a brace. Per-row success is recorded
            ' in Rules(level,row), with the builder's last argument False; the main loop calls the
            ' builder again with True. A failed row produces one message per level with the
            ' 1-based level and MinAngleOfDiagonalBrace. Strut offsets restart at 0 for each
            ' level.
            For m_LevelCount = 0 To Me(P_NUMBER_OF_PURLINS).Value - 2

                dblOffsetofStrut = 0.0
                FirstPart = True

                If (Me(P_NUMBER_OF_PURLINS).Value = 1) AndAlso (m_LevelCount = 0) Then
                    Rules(m_LevelCount, 3) = False
                End If

                If Rules(m_LevelCount, 3) Then
                    For m_RowCount = 0 To intNumberofRows - 1

                        Dim tmp As Role = ConstructRole(Me("DiagonalBraceModelRoleName").Value & "#4" & m_LevelCount & m_RowCount, eClassType.ASClassTypeBeam, False)
                        EnableBeamAttributes(tmp)

                        ColdRolledDiagonalBraceTypeA.RoleObject = tmp
                        dblOffsetofStrut = dblOffsetofStrut + m_SettingOut(m_RowCount)

                        If Me("StrutType").Value = "RS" OrElse Me("StrutType").Value = "VS" Then

                            Rules(m_LevelCount, m_RowCount) = ColdRolledDiagonalBraceTypeA.CreateDiagonalBrace(dblOffsetofStrut, m_SettingOut(m_RowCount), m_SettingOut(m_RowCount + 1), CS, Purlins(m_LevelCount), Purlins(m_LevelCount + 1), False)

                        ElseIf Me("StrutType").Value = "SB" Then

                            ' The brace moves by DiagonalBraceOffset on the stagger side, and the
                            ' outer gaps are adjusted so they still add up to the span. An offset
                            ' of 50, stagger -1 and gaps 3000, 3000 give a brace at 2950 with gaps
                            ' 2950 and 3050.
                            dblTmpStgrGap = ColdRolledStrutTypeB.DiagonalBraceOffset * ColdRolledStrutTypeB.SagBarsStaggerPosition

                            If (m_RowCount = 0) Then
                                dblTmpSetoutGap = m_SettingOut(m_RowCount) + dblTmpStgrGap
                            Else
                                dblTmpSetoutGap = m_SettingOut(m_RowCount)
                            End If
                            If (m_RowCount = intNumberofRows - 1) Then
                                dblTmpSetoutGap_MinusOne = m_SettingOut(m_RowCount + 1) - dblTmpStgrGap
                            Else
                                dblTmpSetoutGap_MinusOne = m_SettingOut(m_RowCount + 1)
                            End If
                            Rules(m_LevelCount, m_RowCount) = ColdRolledDiagonalBraceTypeA.CreateDiagonalBrace(dblOffsetofStrut + dblTmpStgrGap, dblTmpSetoutGap, dblTmpSetoutGap_MinusOne, CS, Purlins(m_LevelCount), Purlins(m_LevelCount + 1), False)

                        End If

                        If Rules(m_LevelCount, m_RowCount) = False Then
                            FirstPart = False
                        End If

                    Next

                    If FirstPart = False Then
                        MsgBox(String.Format(DatabaseUtilities.GetGUIString(83598) & " " & DatabaseUtilities.GetGUIString(83599) & " " & DatabaseUtilities.GetGUIString(83595), LevelCount + 1, Me("MinAngleOfDiagonalBrace").Value), MsgBoxStyle.Information, DatabaseUtilities.GetUPSString(JointDialogCaption))
                    End If

                End If
                ' Multiplying by StaggerPositionFactor each level alternates the side when the
                ' factor is -1 and keeps it when it is 1. The starting sign is put back after the
                ' loop.
                ColdRolledStrutTypeB.SagBarsStaggerPosition = ColdRolledStrutTypeB.SagBarsStaggerPosition * ColdRolledStrutTypeB.StaggerPositionFactor
            Next
            'restoring the variable value
            ColdRolledStrutTypeB.SagBarsStaggerPosition = intStaggerPositionText

            'checking all levels rule is true or not purpose is for sag bar
            Dim intflagrule As Boolean = True
            ' intflagrule ends True when every gap level has a brace, and also with a single
            ' purlin, because this loop is then empty.
            For m_LevelCount = 0 To Me(P_NUMBER_OF_PURLINS).Value - 2
                If Rules(m_LevelCount, 3) = False Then
                    intflagrule = False
                    Exit For
                End If
            Next
            'make DiagonalBraceOffset = 0 to avoid the creation of first part of strutB
            If intflagrule Then
                ColdRolledStrutTypeB.DiagonalBraceOffset = 0
            End If

            ' The tie reference is the brace location factor minus 0.5, or for sag bars the value
            ' from column 14 of the struts row. RS struts whose first level and row got no brace
            ' leave the tie at strut A's X offset.
            ColdRolledEavesTieTypeA.StrutPointRefFactor = ColdRolledDiagonalBraceTypeA.DBLocationFactor - 0.5
            If Me("StrutType").Value = "SB" Then

                ColdRolledEavesTieTypeA.StrutPointRefFactor = dblDbStrutCleatLength

            End If

            ' Rules(0,0) stays False both when level 0 has no brace and when its first row failed
            ' in the first pass.
            If Me("StrutType").Value = "RS" AndAlso Rules(0, 0) = False Then
                ColdRolledEavesTieTypeA.StrutOffsetAlongX = ColdRolledStrutTypeA.StrutOffsetAlongX
            End If

            ColdRolledEavesTieTypeA.FBCleat = Nothing
            ' Eaves ties go on the first purlin at the running sum of gaps, one per row, and only
            ' where both neighbouring gaps are positive; the side sign is -1 for LEFT.
            ' blnIsEavesBeamCreated is True for sag bars with an unbraced level, or for a single
            ' purlin.
            If Me(P_IS_EAVES_BEAM).Value = 1 Then
                m_LevelCount = 0

                If (Me("StrutType").Value = "SB" AndAlso Not intflagrule) OrElse Me(P_NUMBER_OF_PURLINS).Value = 1 Then
                    blnIsEavesBeamCreated = True
                Else
                    blnIsEavesBeamCreated = False
                End If

                dblOrigin = 0
                If Me(P_EAVES_TIE_POSITION).Value = LEFT Then
                    ColdRolledEavesTieTypeA.EavesTiePosistion = -1
                Else
                    ColdRolledEavesTieTypeA.EavesTiePosistion = 1
                End If
                For m_RowCount = 0 To intNumberofRows - 1
                    dblOrigin = dblOrigin + m_SettingOut(m_RowCount)
                    Dim tmp1 As Role = ConstructRole(Me(P_EAVES_TIE_ROLE_NAME).Value & "#5" & m_LevelCount & m_RowCount, eClassType.ASClassTypeBeam, False)
                    EnableBeamAttributes(tmp1)
                    ColdRolledEavesTieTypeA.Role_EavesBrace = tmp1
                    Dim tmp2 As Role = ConstructRole(Me(P_ET_CLEAT_ROLE_NAME).Value & "#6" & m_LevelCount & m_RowCount, eClassType.ASClassTypeSpecialPart, False)
                    EnableSpecialPartAttributes(tmp2)
                    Dim tmp3 As Role = ConstructRole(Me(P_ET_CLEAT_ROLE_NAME).Value & "#7" & m_LevelCount & m_RowCount, eClassType.ASClassTypeBeam, False)
                    EnableBeamAttributes(tmp3)
                    ColdRolledEavesTieTypeA.Role_EB_Bracket = tmp2
                    ColdRolledEavesTieTypeA.Role_TIE_Bracket = tmp3
                    If (m_SettingOut(m_RowCount) > 0) AndAlso (m_SettingOut(m_RowCount + 1) > 0) Then
                        ColdRolledEavesTieTypeA.CreateEavesTie(dblOrigin, Purlins(0), CS, blnIsEavesBeamCreated, ResultObjects)
                    End If
                Next
            End If
            ' Ridge ties use the last purlin, with the CS turned half a turn about Z and shifted
            ' by the span. Origins accumulate the gaps from the far end, so gaps 2000, 1500 and
            ' 2500 give origins 2500 and then 4000. These are the row positions 3500 and 2000
            ' measured from the other end.
            If Me(P_IS_RIDGE_EAVES_BEAM).Value = 1 Then
                ' wherever you are using purlins.count in this part, be sure that you telling about last created purlin alwasy and for that use purlins.count-1
                m_LevelCount = Me(P_NUMBER_OF_PURLINS).Value - 1
                ColdRolledEavesTieTypeA.Initialise(Me, objRidgeRafter)

                'for the strut B 
                If Me("StrutType").Value = "SB" Then
                    ColdRolledEavesTieTypeA.StrutPointRefFactor = ColdRolledEavesTieTypeA.StrutPointRefFactor * -1
                End If

                ' The two CS steps are undone in reverse order after the ridge ties, because the
                ' main loop builds struts in the original CS.
                CS.RotateCSAroundZ(Math.PI)
                CS.TranslateCS(ConstructVector3d(Me(P_ROOF_BAY_SPAN).Value * -1, 0, 0))
                If (Me("StrutType").Value = "SB" AndAlso Not intflagrule) OrElse Me(P_NUMBER_OF_PURLINS).Value = 1 Then
                    blnIsEavesBeamCreated = True
                Else
                    blnIsEavesBeamCreated = False
                End If

                dblOrigin = 0
                Dim intDiff As Short = 1
                Dim intRemainder As Integer
                ' With sag bars and an odd purlin count, the tie side is also multiplied by
                ' StaggerPositionFactor. The signs are the reverse of the eaves tie's, LEFT giving
                ' +1, matching the turned CS.
                If Me("StrutType").Value = "SB" Then
                    Math.DivRem(CInt(Me(P_NUMBER_OF_PURLINS).Value), 2, intRemainder)
                    If intRemainder > 0 Then
                        intDiff = ColdRolledStrutTypeB.StaggerPositionFactor
                    End If
                End If

                If Me(P_EAVES_TIE_POSITION).Value = LEFT Then
                    ColdRolledEavesTieTypeA.EavesTiePosistion = 1 * intDiff
                Else
                    ColdRolledEavesTieTypeA.EavesTiePosistion = -1 * intDiff
                End If


                For m_RowCount = intNumberofRows - 1 To 0 Step -1
                    dblOrigin = dblOrigin + m_SettingOut(m_RowCount + 1)
                    Dim tmp1 As Role = ConstructRole(Me(P_EAVES_TIE_ROLE_NAME).Value & "#15" & m_LevelCount & m_RowCount, eClassType.ASClassTypeBeam, False)
                    EnableBeamAttributes(tmp1)
                    ColdRolledEavesTieTypeA.Role_EavesBrace = tmp1
                    Dim tmp2 As Role = ConstructRole(Me(P_ET_CLEAT_ROLE_NAME).Value & "#16" & m_LevelCount & m_RowCount, eClassType.ASClassTypeSpecialPart, False)
                    EnableSpecialPartAttributes(tmp2)
                    Dim tmp3 As Role = ConstructRole(Me(P_ET_CLEAT_ROLE_NAME).Value & "#17" & m_LevelCount & m_RowCount, eClassType.ASClassTypeBeam, False)
                    EnableBeamAttributes(tmp3)
                    ColdRolledEavesTieTypeA.Role_EB_Bracket = tmp2
                    ColdRolledEavesTieTypeA.Role_TIE_Bracket = tmp3

                    If (m_SettingOut(m_RowCount + 1) > 0) AndAlso (m_SettingOut(m_RowCount) > 0) Then
                        ColdRolledEavesTieTypeA.CreateEavesTie(dblOrigin, Purlins((Me(P_NUMBER_OF_PURLINS).Value) - 1), CS, blnIsEavesBeamCreated, ResultObjects)
                    End If
                Next
                CS.TranslateCS(ConstructVector3d(Me(P_ROOF_BAY_SPAN).Value, 0, 0))
                CS.RotateCSAroundZ(Math.PI)
            End If

            ' Struts keeps the strut made at each level and row, so the next level can pass it as
            ' PrevStrut. PurlinsPair column 0 marks a level as normal (0), paired top brace (1) or
            ' unsuitable (-1). Column 1 is the step to the next level in the main loop, 1 by
            ' default.
            Dim Struts(Me(P_NUMBER_OF_PURLINS).Value - 1, 3) As Object
            Dim PrevStrut As StraightBeam
            Dim NewStrut As StraightBeam
            Dim BooleanAlongSagBar As Boolean
            Dim BooleanAlongDiagBar As Boolean
            Dim PurlinsPair(CInt(Me(P_NUMBER_OF_PURLINS).Value), 3) As Integer

            For b = 0 To Me(P_NUMBER_OF_PURLINS).Value - 1

                PurlinsPair(b, 0) = 0
                PurlinsPair(b, 1) = 1
            Next

            Dim TopBrace As Boolean
            TopBrace = False
            BooleanAlongDiagBar = False

            ' For restrained shallow pitch, adjacent purlins whose Y axes point at each other form
            ' a pair handled as one top-brace level that steps by two. A non-facing pair past the
            ' first purlin is reported and cancels the rule. Landing on the last purlin resets the
            ' last pair: with 3 facing purlins b goes 0 to 2, and levels 0 and 1 both end up
            ' normal.
            If Me(P_ROOF_CONDITION).Value = "ShallowPitch" AndAlso Me("CladdingType").Value = "Restrained" Then
                b = 0
                Dim twin As Boolean = False
                While b < Me(P_NUMBER_OF_PURLINS).Value - 1
                    a = b
                    twin = CheckTwoPurlinFlangeOrient(Purlins(b), Purlins(b + 1))
                    If twin Then
                        PurlinsPair(b, 0) = 1
                        PurlinsPair(b, 1) = 2
                        b = b + 2
                    Else
                        If b = 0 Then
                            PurlinsPair(b, 0) = 0
                            PurlinsPair(b, 1) = 1
                            b = b + 1
                        Else
                            BooleanAlongDiagBar = True
                            PurlinsPair(b, 0) = -1
                            PurlinsPair(b, 1) = 2
                            AsBaseAcadCommandPrompt(DatabaseUtilities.GetGUIString(83938) & " " & CStr(b + 1))
                            b = b + 2
                        End If
                    End If
                    If b = Me(P_NUMBER_OF_PURLINS).Value - 1 Then
                        PurlinsPair(b - 1, 0) = 0
                        PurlinsPair(b - 1, 1) = 1
                        If b > 0 AndAlso Not PurlinsPair(a, 0) = -1 Then
                            PurlinsPair(a, 0) = 0
                            PurlinsPair(a, 1) = 1
                        End If
                    End If
                End While

                If BooleanAlongDiagBar Then Throw New CancelRuleException("Selected purlins' orientation is not suit for the Swallow Pitch")

            End If

            ' When the tie builder made an FB cleat, the brace builder receives it. The main loop
            ' clears IsFBCleat after its first RS or VS brace, so only that brace uses the cleat.
            If ColdRolledEavesTieTypeA.IsFBCleat Then
                ColdRolledDiagonalBraceTypeA.FBCleat = ColdRolledEavesTieTypeA.FBCleat
                ColdRolledDiagonalBraceTypeA.IsFBCleat = ColdRolledEavesTieTypeA.IsFBCleat
            End If

            ColdRolledDiagonalBraceTypeA.MemberThickness = dblMemberThickness
            m_LevelCount = 0
            ' Walks levels 0 to NumberOfPurlins-1, one more than the gap levels, stepping by
            ' PurlinsPair. At the last level there is no upper purlin, so PurlinBeam2 is Nothing
            ' and BooleanAlongSagBar is False.
            Do While m_LevelCount <= Me(P_NUMBER_OF_PURLINS).Value - 1
                If PurlinsPair(m_LevelCount, 0) = 1 Then
                    TopBrace = True
                Else
                    TopBrace = False
                End If
                'Roof Brace condition
                Dim EavesTieBrace As String = "None"
                ' The strut next to a tie gets the tie side. This happens at level 0 with an eaves
                ' beam, or at the top level with a ridge beam, unless the tie type is
                ' EavesTieRBOnly; for a cantilever every level gets it.
                If m_LevelCount = 0 AndAlso Me(P_IS_EAVES_BEAM).Value = 1 AndAlso (Not Me(P_EAVES_TIE_TYPE).Value = "EavesTieRBOnly") Then
                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                ElseIf Me(P_IS_CANTILEVER).Value = 1 Then
                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                End If
                If m_LevelCount = Me(P_NUMBER_OF_PURLINS).Value - 1 AndAlso Me(P_IS_RIDGE_EAVES_BEAM).Value = 1 AndAlso (Not Me(P_EAVES_TIE_TYPE).Value = "EavesTieRBOnly") Then
                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                ElseIf Me(P_IS_CANTILEVER).Value = 1 Then
                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                End If

                Dim PurlinBeam1 As StraightBeam = Purlins(m_LevelCount)
                Dim PurlinBeam2 As StraightBeam
                If m_LevelCount < Me(P_NUMBER_OF_PURLINS).Value - 1 AndAlso Me(P_NUMBER_OF_PURLINS).Value > 1 Then
                    BooleanAlongSagBar = True
                    PurlinBeam2 = Purlins(m_LevelCount + 1)
                Else
                    BooleanAlongSagBar = False
                    PurlinBeam2 = Nothing
                End If

                ' Two braced levels in a row get an extra flip on top of the one at the end of
                ' each level. With a factor of -1, the side therefore stays the same across them.
                If m_LevelCount > 0 AndAlso Me("StrutType").Value = "SB" AndAlso _
                    Rules(m_LevelCount, 3) AndAlso Rules(m_LevelCount - 1, 3) Then
                    ColdRolledStrutTypeB.SagBarsStaggerPosition = ColdRolledStrutTypeB.SagBarsStaggerPosition * ColdRolledStrutTypeB.StaggerPositionFactor
                End If

                dblOffsetofStrut = 0.0
                For m_RowCount = 0 To intNumberofRows - 1

                    Dim tmp As Role = ConstructRole(Me("DiagonalBraceModelRoleName").Value & "#4" & m_LevelCount & m_RowCount, eClassType.ASClassTypeBeam, False)
                    EnableBeamAttributes(tmp)
                    ColdRolledDiagonalBraceTypeA.RoleObject = tmp

                    If m_LevelCount > 0 Then
                        PrevStrut = Struts(m_LevelCount - 1, m_RowCount)
                    End If

                    Dim StrutDirection As Integer
                    ' Compares the 1-based row with the middle, (rows+1)/2. One row gives 0; two
                    ' rows give -1 for the first and 1 for the second.
                    If (m_RowCount + 1) > ((intNumberofRows + 1) / 2) Then
                        StrutDirection = 1
                    ElseIf (m_RowCount + 1) = ((intNumberofRows + 1) / 2) Then
                        StrutDirection = 0
                    Else
                        StrutDirection = -1
                    End If

                    dblOffsetofStrut = dblOffsetofStrut + m_SettingOut(m_RowCount)
                    Dim tmpRole As Role = ConstructRole(Me("StrutModelRoleName").Value & "#2" & m_LevelCount & m_RowCount, eClassType.ASClassTypeBeam, False)
                    EnableBeamAttributes(tmpRole)
                    ColdRolledStrutTypeA.Role_Struts = tmpRole
                    Dim tmpRoleFixing As Role = ConstructRole(Me("StrutFixingModelRoleName").Value & "#3" & m_LevelCount & m_RowCount, eClassType.ASClassTypeBeam, False)
                    EnableBeamAttributes(tmpRoleFixing)
                    ColdRolledStrutTypeA.Role_Strut_Components = tmpRoleFixing

                    ' Parts are built only between two positive gaps. This holds for every
                    ' compacted row, while m_SettingOut entries beyond the current rows are never
                    ' reached.
                    If m_SettingOut(m_RowCount) > 0 AndAlso m_SettingOut(m_RowCount + 1) > 0 Then
                        If Me("StrutType").Value = "RS" OrElse Me("StrutType").Value = "VS" Then

                            If Rules(m_LevelCount, 3) Then
                                Rules(m_LevelCount, m_RowCount) = ColdRolledDiagonalBraceTypeA.CreateDiagonalBrace(dblOffsetofStrut, m_SettingOut(m_RowCount), m_SettingOut(m_RowCount + 1), CS, PurlinBeam1, PurlinBeam2, True)
                                ColdRolledDiagonalBraceTypeA.IsFBCleat = False
                            End If

                            ' A paired level builds its strut on the lower purlin and then an end
                            ' strut on the upper purlin as level+1, passing the strut just made as
                            ' the previous one. This way the level skipped by the step of two
                            ' still gets its strut.
                            If TopBrace Then
                                EavesTieBrace = "None"
                                If m_LevelCount = 0 AndAlso Me(P_IS_EAVES_BEAM).Value = 1 AndAlso (Not Me(P_EAVES_TIE_TYPE).Value = "EavesTieRBOnly") Then
                                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                                ElseIf Me(P_IS_CANTILEVER).Value = 1 Then
                                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                                End If
                                If m_LevelCount = Me(P_NUMBER_OF_PURLINS).Value - 1 AndAlso Me(P_IS_RIDGE_EAVES_BEAM).Value = 1 AndAlso (Not Me(P_EAVES_TIE_TYPE).Value = "EavesTieRBOnly") Then
                                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                                ElseIf Me(P_IS_CANTILEVER).Value = 1 Then
                                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                                End If
                                ColdRolledStrutTypeA.CreateStrut(dblOffsetofStrut, PurlinBeam1, PurlinBeam2, CS, BooleanAlongSagBar, m_LevelCount, Rules(m_LevelCount, 3), NewStrut, PrevStrut, StrutDirection, m_RowCount, EavesTieBrace, False, False)
                                Struts(m_LevelCount, m_RowCount) = NewStrut
                                EavesTieBrace = "None"

                                If m_LevelCount + 1 = 0 AndAlso Me(P_IS_EAVES_BEAM).Value = 1 AndAlso (Not Me(P_EAVES_TIE_TYPE).Value = "EavesTieRBOnly") Then
                                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                                ElseIf Me(P_IS_CANTILEVER).Value = 1 Then
                                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                                End If
                                If m_LevelCount + 1 = Me(P_NUMBER_OF_PURLINS).Value - 1 AndAlso Me(P_IS_RIDGE_EAVES_BEAM).Value = 1 AndAlso (Not Me(P_EAVES_TIE_TYPE).Value = "EavesTieRBOnly") Then
                                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                                ElseIf Me(P_IS_CANTILEVER).Value = 1 Then
                                    EavesTieBrace = Me(P_EAVES_TIE_POSITION).Value
                                End If
                                ColdRolledStrutTypeA.CreateStrut(dblOffsetofStrut, PurlinBeam2, Nothing, CS, False, m_LevelCount + 1, Rules(m_LevelCount + 1, 3), NewStrut, NewStrut, StrutDirection, m_RowCount, EavesTieBrace, False, True)
                            Else
                                ' A nonzero strut X offset from the double brace case overrides
                                ' the row direction with the offset's sign, so -50 gives -1.
                                If ColdRolledStrutTypeA.StrutOffsetAlongX > 0 Then
                                    StrutDirection = 1
                                ElseIf ColdRolledStrutTypeA.StrutOffsetAlongX < 0 Then
                                    StrutDirection = -1
                                End If

                                ColdRolledStrutTypeA.CreateStrut(dblOffsetofStrut, PurlinBeam1, PurlinBeam2, CS, BooleanAlongSagBar, m_LevelCount, Rules(m_LevelCount, 3), NewStrut, PrevStrut, StrutDirection, m_RowCount, EavesTieBrace, False, False)
                                Struts(m_LevelCount, m_RowCount) = NewStrut
                            End If

                        ElseIf Me("StrutType").Value = "SB" Then
                            ' With sag bars, the braced level uses the same stagger shift as in
                            ' the first pass, and strut A is placed at the shifted position
                            ' without a tie side.
                            If Rules(m_LevelCount, 3) Then

                                dblTmpStgrGap = ColdRolledStrutTypeB.DiagonalBraceOffset * ColdRolledStrutTypeB.SagBarsStaggerPosition

                                If (m_RowCount = 0) Then
                                    dblTmpSetoutGap = m_SettingOut(m_RowCount) + dblTmpStgrGap
                                Else
                                    dblTmpSetoutGap = m_SettingOut(m_RowCount)
                                End If
                                If (m_RowCount = intNumberofRows - 1) Then
                                    dblTmpSetoutGap_MinusOne = m_SettingOut(m_RowCount + 1) - dblTmpStgrGap
                                Else
                                    dblTmpSetoutGap_MinusOne = m_SettingOut(m_RowCount + 1)
                                End If
                                Rules(m_LevelCount, m_RowCount) = ColdRolledDiagonalBraceTypeA.CreateDiagonalBrace(dblOffsetofStrut + dblTmpStgrGap, dblTmpSetoutGap, dblTmpSetoutGap_MinusOne, CS, PurlinBeam1, PurlinBeam2, True)

                                If Rules(m_LevelCount, 3) Then
                                    ColdRolledStrutTypeA.CreateStrut(dblOffsetofStrut + dblTmpStgrGap, PurlinBeam1, PurlinBeam2, CS, BooleanAlongSagBar, m_LevelCount, Rules(m_LevelCount, 3), NewStrut, PrevStrut, StrutDirection, m_RowCount, "None", False, False)
                                    Struts(m_LevelCount, m_RowCount) = NewStrut
                                End If
                            End If

                            ' A level with no brace, directly above a braced one, still gets a
                            ' single end strut on its own purlin.
                            If (m_LevelCount > 0) AndAlso (Not Rules(m_LevelCount, 3)) AndAlso Rules(m_LevelCount - 1, 3) Then
                                ColdRolledStrutTypeA.CreateStrut(dblOffsetofStrut + dblTmpStgrGap, PurlinBeam1, Nothing, CS, False, m_LevelCount, False, NewStrut, PrevStrut, StrutDirection, m_RowCount, "None", False, True)
                            End If

                            ' blnShowSagBar is True, and sag bars are skipped, in two cases: at
                            ' level 0 when it is braced and there is no eaves beam, and at the top
                            ' level when the gap below is braced and there is no ridge beam. A
                            ' single purlin always creates them.
                            Dim blnShowSagBar As Boolean = False
                            If (m_LevelCount = 0) AndAlso (Rules(0, 3)) AndAlso Me(P_IS_EAVES_BEAM).Value = 0 Then
                                blnShowSagBar = True
                            End If

                            If Me(P_NUMBER_OF_PURLINS).Value > 1 AndAlso m_LevelCount = Me(P_NUMBER_OF_PURLINS).Value - 1 AndAlso Rules(m_LevelCount - 1, 3) AndAlso Me(P_IS_RIDGE_EAVES_BEAM).Value = 0 Then
                                blnShowSagBar = True
                            End If
                            If Me(P_NUMBER_OF_PURLINS).Value = 1 Then
                                blnShowSagBar = False
                            End If

                            If blnShowSagBar = False Then
                                Dim tmp1 As Role = ConstructRole(Me(P_SAGBAR_ROLE_NAME).Value & "#1" & m_LevelCount & m_RowCount, eClassType.ASClassTypeBeam, False)
                                EnableBeamAttributes(tmp1)
                                ColdRolledStrutTypeB.Role_Struts = tmp1
                                ColdRolledStrutTypeB.CreateSagBars(dblOffsetofStrut, PurlinBeam1, PurlinBeam2, CS, ResultObjects, m_LevelCount, Rules(m_LevelCount, 3))
                            End If

                        End If
                    End If
                Next
                ColdRolledStrutTypeB.SagBarsStaggerPosition = ColdRolledStrutTypeB.SagBarsStaggerPosition * ColdRolledStrutTypeB.StaggerPositionFactor

                ' Pairs step by two, so the upper purlin of a pair is never a loop level of its
                ' own.
                m_LevelCount += PurlinsPair(m_LevelCount, 1)
            Loop

            Dim strTiedPurlins As String = ""
            ' Rewrites the user list so it holds only levels braced by user choice and not by the
            ' standards table. User "2" plus standards "1,4" with 5 purlins gives "2"; column 3 is
            ' cleared for every other level.
            For m_LevelCount = 0 To Me(P_NUMBER_OF_PURLINS).Value - 2

                If Rules(m_LevelCount, 3) AndAlso Not Rules(m_LevelCount, 4) Then
                    Rules(m_LevelCount, 3) = True
                    strTiedPurlins = strTiedPurlins & (m_LevelCount + 1).ToString & ","
                Else
                    Rules(m_LevelCount, 3) = False
                End If
            Next
            If strTiedPurlins.Length <> 0 Then strTiedPurlins = strTiedPurlins.Substring(0, strTiedPurlins.Length - 1)
            Me(P_DIAGONAL_BRACE_PURLIN_LEVELS).Value = strTiedPurlins

        Catch ex As Exception
            ' The message reaches the command prompt, and the exception is then rethrown to the
            ' caller.
            AsAcadCommandPrompt(ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Adds the structural page that suits the input, cantilever or restraint. The eaves tie page
    ''' is added only when an eaves or ridge beam was input, and the diagonal braces page only with
    ''' more than one purlin. The base then adds its own pages, and any error is shown and turned
    ''' into CancelRuleException.
    ''' </summary>
    Public Overrides Sub GetUserPages(ByVal pagesRet As RulePageArray, ByVal pPropSheetData As PropertySheetData)
        Try
            '########## Pages Handling ###############
            ApplicationPrompt = m_JointDialogCaption
            ' The caption id, not text, goes to both the prompt and the dialog title. The bitmap
            ' and page numbers are resource ids.
            Dialogs.MainTitle = m_JointDialogCaption
            Dialogs.FirstPageBitmap = 20970
            ' Page 1, Structural   

            If Me(P_IS_CANTILEVER).Value = 0 Then
                Dialogs.Add(New MineliaRoofRestraintSystemPage, 83815)
            Else
                Dialogs.Add(New MineliaRoofCantileverSystemPage, 83910)
            End If

            If Me(P_IS_EAVES_BEAM).Value = 1 OrElse Me(P_IS_RIDGE_EAVES_BEAM).Value = 1 Then
                Dialogs.Add(New MineliaRoofEavesTiePage, 83909)
            End If

            If Me(P_NUMBER_OF_PURLINS).Value > 1 Then
                Dialogs.Add(New DiagonalBracesPage, 83936)
            End If

            MyBase.GetUserPages(pagesRet, pPropSheetData)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, DatabaseUtilities.GetUPSString(JointDialogCaption))
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Delegates reading to the base. An error is shown in a message box and not rethrown, so
    ''' loading continues.
    ''' </summary>
    Public Overrides Sub InField(ByVal pFiler As IFiler)
        Try
            MyBase.InField(pFiler)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, DatabaseUtilities.GetUPSString(JointDialogCaption))
        End Try
    End Sub

    ''' <summary>
    ''' Delegates writing to the base. An error is shown in a message box and not rethrown.
    ''' </summary>
    Public Overrides Sub OutField(ByVal pFiler As IFiler)
        Try
            MyBase.OutField(pFiler)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, DatabaseUtilities.GetUPSString(JointDialogCaption))
        End Try
    End Sub

    ''' <summary>
    ''' Declares, as shared export data, the combo-box tables behind the page choices and two
    ''' commodity tables.
    ''' </summary>
    Public Overrides Sub GetExportData(ByVal pExportFiler As IRuleExportFiler)
        pExportFiler.ExportData("UK_CMB_AntiSagStrutSysType_2", eRuleExportDataType.eRuleExportDataShared) ' Export data from a ComboBox
        'RestraintType
        pExportFiler.ExportData("UK_CMB_RestraintType_5", eRuleExportDataType.eRuleExportDataShared) ' Export data from a ComboBox

        ' Two fields SetbackType, StaggeredPosition are exported
        pExportFiler.ExportData("UK_CMB_Side_Types_2", eRuleExportDataType.eRuleExportDataShared) ' Export data from a ComboBox
        pExportFiler.ExportData("UK_CMB_Side_Types_2", eRuleExportDataType.eRuleExportDataShared) ' Export data from a ComboBox
        pExportFiler.ExportData("UK_CMB_EavesTieType", eRuleExportDataType.eRuleExportDataShared) ' Export data from a ComboBox
        pExportFiler.ExportData("UK_CMB_BracketType", eRuleExportDataType.eRuleExportDataShared) ' Export data from a ComboBox
        'cantilever type
        pExportFiler.ExportData("UK_CMB_Side_Types_4", eRuleExportDataType.eRuleExportDataShared) ' Export data from a ComboBox
        'cantilever resraint type
        pExportFiler.ExportData("UK_CMB_RestraintType_6", eRuleExportDataType.eRuleExportDataShared) ' Export data from a ComboBox

        pExportFiler.ExportData("UK_SPT_ColdRolledAccessories", eRuleExportDataType.eRuleExportDataShared) ' export data
        pExportFiler.ExportData("UK_SPT_ColdRolledAccessoriesStds", eRuleExportDataType.eRuleExportDataShared) ' export data
    End Sub

#End Region

    ''' <summary>
    ''' Overridable hook that forwards the members, the table, ManufacturerName and the existence
    ''' column to the shared member validation. The table is ByRef, and CreateMyObjects reads its
    ''' current row right after this call.
    ''' </summary>
    Protected Overridable Sub PurlinsValidation(ByVal Members As AstObjectsArr, ByRef MembersTable As DSCODBCCOMLib.OdbcTable, ByVal MemberExistColumnNumber As Integer)
        ColdRolledMebersValidation(Members, MembersTable, ManufacturerName, MemberExistColumnNumber)
    End Sub

    ''' <summary>
    ''' Builds a frame from two rafters and a purlin. The origin is where the line through the
    ''' purlin's start centre along its X meets the plane through the first rafter's start centre
    ''' normal to that X. X runs toward the second rafter, and RoofBaySpan becomes their
    ''' perpendicular distance. Z is X crossed with the first rafter's axis and turned upward; Y
    ''' completes the frame.
    ''' </summary>
    Protected Overridable Function SetupCS(ByVal FirstRafter As StraightBeam, ByVal SecondRafter As StraightBeam, ByVal FirstPurlin As StraightBeam) As DSCGEOMCOMLib.CS3d

        Dim CS As New DSCGEOMCOMLib.CS3d
        Dim RafterPlane As New DSCGEOMCOMLib.plane
        Dim RafterNormal As New DSCGEOMCOMLib.Vector3d
        Dim RoofPoint1 As New DSCGEOMCOMLib.Point3d

        'Construct CS

        RoofPoint1.setFrom(CrossSectionCentre(FirstRafter, eBeamEnd.Start))
        RafterNormal.setFrom(FirstPurlin.getSysCSStart.XAxis)
        RafterPlane.CreateFromPointAndNormal(RoofPoint1, RafterNormal)


        Dim SP1 As New DSCGEOMCOMLib.Point3d
        SP1.setFrom(CrossSectionCentre(FirstPurlin, eBeamEnd.Start))


        'Put the origin at the intersection of the 2 members
        CS.Origin = IntersectionOfAxisAndPlane(SP1, RafterNormal, RafterPlane)

        'Rotate around the loacl z to be along the slope of the roof
        Dim XAxis As New DSCGEOMCOMLib.Vector3d
        Dim Start As New DSCGEOMCOMLib.Point3d

        'Find the other rafters end
        Dim RoofPoint2 As New DSCGEOMCOMLib.Point3d

        RoofPoint2.setFrom(CrossSectionCentre(SecondRafter, eBeamEnd.Start))

        'Project this into the plane of the rafter (Origin at P1)
        Start.setFrom(RoofPoint2)
        Start.orthoProject(RafterPlane)


        'create a new axis between the two points
        XAxis = RoofPoint2.Subtract(Start)
        ' The vector from the plane to the second rafter's start centre is perpendicular to the
        ' plane, so its length is the bay span before it is normalised into X.
        Me(P_ROOF_BAY_SPAN).Value = XAxis.Length()

        XAxis.Normalize()

        'put local X axis along the rafter
        CS.XAxis = XAxis

        Dim ZAxis As New DSCGEOMCOMLib.Vector3d
        ZAxis = XAxis.CrossProduct(FirstRafter.getSysCSStart.XAxis)

        ZAxis.Normalize()

        ' Z is flipped to have non-negative global z, so the frame faces upward whichever way the
        ' rafter runs.
        If ZAxis.z < 0 Then
            ZAxis.Multiply(-1)
        End If
        'The local X and the global Z gives us the local Y
        CS.ZAxis = ZAxis
        CS.YAxis = ZAxis.CrossProduct(XAxis)

        Return CS
    End Function

    ''' <summary>
    ''' Single-purlin variant. Z is the purlin's mirrored Z, turned away from the first rafter's
    ''' start centre, and X runs along the purlin; the frame is turned half a turn if Y points down.
    ''' The origin is the purlin start centre projected onto the plane through the first rafter
    ''' normal to X, then moved half the purlin depth against Z. For a non-cantilever it may swap
    ''' Rafters and sets RoofBaySpan.
    ''' </summary>
    Protected Overridable Function SetupCS(ByVal FirstPurlin As StraightBeam, ByVal IsCantilever As Integer, ByRef Rafters As AstObjectsArr) As DSCGEOMCOMLib.CS3d
        Dim CS As New DSCGEOMCOMLib.CS3d
        Dim PurlinCS As DSCGEOMCOMLib.CS3d
        Dim RefPoint As DSCGEOMCOMLib.Point3d
        Dim PlanePoint As DSCGEOMCOMLib.Point3d
        Dim PlaneNormal As New DSCGEOMCOMLib.Vector3d
        Dim RoofPlane As DSCGEOMCOMLib.plane


        Dim FirstRafter As StraightBeam = Rafters(0)
        Dim SecondRafter As StraightBeam
        If Rafters.Count > 1 Then
            SecondRafter = Rafters(1)
        Else
            SecondRafter = Rafters(0)
        End If

        'Construct CS
        PurlinCS = FirstPurlin.getSysCSStart
        ' SetMirrCS adjusts the purlin frame before its axes are used, and every frame helper in
        ' this class applies it the same way.
        SetMirrCS(FirstPurlin, PurlinCS)
        PlaneNormal.setFrom(PurlinCS.ZAxis)
        PlaneNormal.Normalize()

        RefPoint = New DSCGEOMCOMLib.Point3d
        PlanePoint = CrossSectionCentre(FirstRafter, eBeamEnd.Start)
        RefPoint.setFrom(PlanePoint)
        RefPoint.TransformBy((PurlinCS.Matrix3d.Inverse))

        ' A positive z of the rafter centre in purlin coordinates puts it on the +Z side, so the
        ' normal is reversed to point away from the rafter centre.
        If RefPoint.z > 0 Then
            PlaneNormal.Multiply(-1)
        End If
        PlaneNormal.Normalize()


        Dim XAxis As New DSCGEOMCOMLib.Vector3d
        XAxis.setFrom(PurlinCS.XAxis)
        XAxis.Normalize()
        Dim YAxis As New DSCGEOMCOMLib.Vector3d
        YAxis.setFrom(PlaneNormal.CrossProduct(XAxis))
        YAxis.Normalize()
        CS.XAxis = XAxis
        CS.YAxis = YAxis
        CS.ZAxis = PlaneNormal

        ' A half turn about Z reverses X and Y but keeps Z, so Y ends with non-negative global z
        ' without changing the roof normal.
        If YAxis.z < 0 Then

            CS.RotateCSAroundZ(Math.PI)

        End If

        Dim CSOriginP1 As DSCGEOMCOMLib.Point3d
        Dim CSOriginPoint As New DSCGEOMCOMLib.Point3d

        'Put the origin at the intersection of the 2 members
        CSOriginP1 = CrossSectionCentre(FirstPurlin, eBeamEnd.Start)
        RoofPlane = New DSCGEOMCOMLib.plane
        RoofPlane.CreateFromPointAndNormal(PlanePoint, XAxis)
        CSOriginP1.orthoProject(RoofPlane)
        CSOriginPoint.setFrom(CSOriginP1)
        CS.Origin = CSOriginPoint

        'For determining if rafter has to be switched, convert Centroid into local coordinate system
        'check if P2 is greater than P1. If yes, switch
        Dim SP2 As New DSCGEOMCOMLib.Point3d
        ' If the second rafter lies at negative local x, the origin moves to its plane and the
        ' array is rebuilt with the rafters swapped. Rafters(0) is then the one at the origin and
        ' positive X runs toward Rafters(1). Cantilever input skips this, and its span comes from
        ' CantileverValidations instead.
        If IsCantilever = 0 Then

            'Construct CS
            SP2 = CrossSectionCentre(SecondRafter, eBeamEnd.Start)
            RefPoint.setFrom(SP2)
            RefPoint.TransformBy((CS.Matrix3d.Inverse))

            If RefPoint.x < 0 Then
                RoofPlane.CreateFromPointAndNormal(SP2, XAxis)

                CSOriginP1.orthoProject(RoofPlane)
                CSOriginPoint.setFrom(CSOriginP1)
                CS.Origin = CSOriginPoint

                'shall set the beams acc to changes in numbering system, such
                'that FirstRafter is always Left to Rigt rafter 

                Rafters = ThisJoint.CreateObjectsArray()
                Rafters.Add(SecondRafter)
                Rafters.Add(FirstRafter)
            End If

            RoofPlane.CreateFromPointAndNormal(PlanePoint, XAxis)
            Dim RoofBaySpan As New DSCGEOMCOMLib.Point3d
            RoofBaySpan.setFrom(SP2)
            RoofBaySpan.orthoProject(RoofPlane)

            ' The span is the distance from the second rafter's start centre to the first rafter's
            ' plane normal to X, which is the difference in local x between the two rafters.
            Me(P_ROOF_BAY_SPAN).Value = RoofBaySpan.DistanceTo(SP2)

        End If

        'Translate CS to the center of the purlin
        Dim MoveAwayVector As New DSCGEOMCOMLib.Vector3d
        MoveAwayVector.setFrom(CS.ZAxis)
        ' A purlin depth of 200 moves the origin 100 along -Z.
        MoveAwayVector.Multiply(FirstPurlin.getProfType.getGeometricalData(eProfCommonData.eDepth) * -0.5)
        CSOriginPoint.Add(MoveAwayVector)
        CS.Origin = CSOriginPoint

        'Construct CS done
        Return CS

    End Function

    ''' <summary>
    ''' Two-purlin variant used by CreateMyObjects. Each purlin's physical start frame is moved back
    ''' along its X by its start length offset. The direction between the two origins, stripped of
    ''' components along purlin 1's X and Z, becomes Y. Z is the purlin normal turned away from the
    ''' first rafter, and X = Y × Z. Origin, swap, span and depth shift follow the single-purlin
    ''' variant.
    ''' </summary>
    Protected Overridable Function SetupCS(ByVal FirstPurlin As StraightBeam, ByVal SecondPurlin As StraightBeam, ByVal IsCantilever As Integer, ByRef Rafters As AstObjectsArr) As DSCGEOMCOMLib.CS3d

        Dim CS As New DSCGEOMCOMLib.CS3d

        Dim FirstRafter As StraightBeam = Rafters(0)
        Dim SecondRafter As StraightBeam
        If Rafters.Count > 1 Then
            SecondRafter = Rafters(1)
        Else
            SecondRafter = Rafters(0)
        End If

        Dim RafterCS As DSCGEOMCOMLib.CS3d
        Dim RefPoint As DSCGEOMCOMLib.Point3d
        Dim PlanePoint As DSCGEOMCOMLib.Point3d

        'Construct CS

        Dim RafterNormal As New DSCGEOMCOMLib.Vector3d
        Dim RafterPlane As DSCGEOMCOMLib.plane


        RafterCS = FirstPurlin.PhysicalCSStart

        'Shifting the origin by an offset from purlin to rafter surface
        Dim offsetvector As New DSCGEOMCOMLib.Vector3d
        offsetvector.setFrom(RafterCS.XAxis)
        offsetvector.Normalize()
        ' Subtracting StartLengthOffset along the purlin's X brings the origin back to the purlin
        ' end before its length offset, so both purlins are measured at the rafter.
        offsetvector.Multiply(-FirstPurlin.StartLengthOffset)
        CType(RafterCS.Origin, DSCGEOMCOMLib.Point3d).Add(offsetvector)

        SetMirrCS(FirstPurlin, RafterCS)
        RafterNormal.setFrom(RafterCS.ZAxis)
        RafterNormal.Normalize()

        RefPoint = New DSCGEOMCOMLib.Point3d
        PlanePoint = CrossSectionCentre(FirstRafter, eBeamEnd.Start)
        RefPoint.setFrom(PlanePoint)
        RefPoint.TransformBy((RafterCS.Matrix3d.Inverse))

        If RefPoint.z > 0 Then
            RafterNormal.Multiply(-1)
        End If
        RafterNormal.Normalize()

        Dim SecondRafterCS As DSCGEOMCOMLib.CS3d
        SecondRafterCS = SecondPurlin.PhysicalCSStart

        'Shifting the origin by an offset from purlin to rafter surface

        offsetvector.setFrom(SecondRafterCS.XAxis)
        offsetvector.Normalize()
        offsetvector.Multiply(-SecondPurlin.StartLengthOffset)
        CType(SecondRafterCS.Origin, DSCGEOMCOMLib.Point3d).Add(offsetvector)


        'checking working CS of the Purlins from directions
        SetMirrCS(SecondPurlin, SecondRafterCS)

        Dim Point1 As New DSCGEOMCOMLib.Point3d
        Point1.setFrom(RafterCS.Origin)

        Dim Point2 As New DSCGEOMCOMLib.Point3d
        Point2.setFrom(SecondRafterCS.Origin)


        ' The two projections remove the along-purlin and out-of-plane parts. Two purlins offset
        ' both up the slope and along their length therefore give a unit Y pointing straight up
        ' the slope, from the first purlin toward the second.
        Dim PurlinAxis As DSCGEOMCOMLib.Vector3d = Point2.Subtract(Point1)

        Dim tmpPlane As DSCGEOMCOMLib.plane
        tmpPlane = New DSCGEOMCOMLib.plane
        tmpPlane.CreateFromPointAndNormal(RafterCS.Origin, RafterCS.XAxis)
        PurlinAxis.Project(tmpPlane)
        PurlinAxis.Normalize()

        tmpPlane.CreateFromPointAndNormal(RafterCS.Origin, RafterCS.ZAxis)
        PurlinAxis.Project(tmpPlane)
        PurlinAxis.Normalize()

        Dim ProjAxis As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3d
        ProjAxis.setFrom(PurlinAxis)

        Dim XAxis As New DSCGEOMCOMLib.Vector3d
        XAxis.setFrom(ProjAxis.CrossProduct(RafterNormal))
        XAxis.Normalize()

        CS.XAxis = XAxis
        CS.YAxis = ProjAxis
        CS.ZAxis = RafterNormal

        ' If the direction toward the second purlin points down, the half turn about Z reverses X
        ' and Y so Y has non-negative global z. This applies also when the eaves beam is passed as
        ' the second member.
        If ProjAxis.z < 0 Then
            CS.RotateCSAroundZ(Math.PI)
        End If

        Dim CSOriginP1 As DSCGEOMCOMLib.Point3d
        Dim CSOriginPoint As New DSCGEOMCOMLib.Point3d

        'Put the origin at the intersection of the 2 members

        CSOriginP1 = CrossSectionCentre(FirstPurlin, eBeamEnd.Start)

        RafterPlane = New DSCGEOMCOMLib.plane
        RafterPlane.CreateFromPointAndNormal(PlanePoint, XAxis)
        CSOriginP1.orthoProject(RafterPlane)

        CSOriginPoint.setFrom(CSOriginP1)
        CS.Origin = CSOriginPoint

        Dim SP2 As New DSCGEOMCOMLib.Point3d
        'For determining if rafter has to be switched, convert Centroid into local coordinate system
        'check if P2 is greater than P1. If yes, switch

        If IsCantilever = 0 Then

            'Construct CS
            SP2 = CrossSectionCentre(SecondRafter, eBeamEnd.Start)
            RefPoint.setFrom(SP2)
            RefPoint.TransformBy((CS.Matrix3d.Inverse))


            ' As in the single-purlin variant, a second rafter at negative local x moves the
            ' origin to that rafter's plane and swaps the array, so X always runs from Rafters(0)
            ' to Rafters(1).
            If RefPoint.x < 0 Then

                RafterPlane.CreateFromPointAndNormal(SP2, XAxis)
                CSOriginP1.orthoProject(RafterPlane)
                CSOriginPoint.setFrom(CSOriginP1)
                CS.Origin = CSOriginPoint

                'shall set the beams acc to changes in numbering system, such
                'that FirstRafter is always Left to Rigt rafter 
                Rafters = ThisJoint.CreateObjectsArray()
                Rafters.Add(SecondRafter)
                Rafters.Add(FirstRafter)

            End If

            RafterPlane.CreateFromPointAndNormal(PlanePoint, XAxis)
            Dim RoofBaySpan As New DSCGEOMCOMLib.Point3d
            RoofBaySpan.setFrom(SP2)
            RoofBaySpan.orthoProject(RafterPlane)

            Me(P_ROOF_BAY_SPAN).Value = RoofBaySpan.DistanceTo(SP2)

        End If


        'Translate CS to the center of the purlin
        Dim MoveAwayVector As New DSCGEOMCOMLib.Vector3d
        MoveAwayVector.setFrom(CS.ZAxis)
        MoveAwayVector.Multiply(FirstPurlin.getProfType.getGeometricalData(eProfCommonData.eDepth) * -0.5)
        CSOriginPoint.Add(MoveAwayVector)
        CS.Origin = CSOriginPoint

        'Construct CS done
        Return CS

    End Function

    ''' <summary>
    ''' Measures where the stub purlins end on either side of the rafter, in a rafter frame turned
    ''' so Z and X point up and then rotated a quarter turn about Z. Each stub's ends, extended by
    ''' their length offsets, are ordered by local x, and the smallest |x| per side gives the left
    ''' and right distances. These choose the restraint side and fix SettingOut1 and 2, RoofBaySpan,
    ''' RoofSystemType None and RoofCondition Cantilever.
    ''' </summary>
    Private Function CantileverValidations(ByVal Rafter As StraightBeam, ByVal Stubs As AstObjectsArr, ByVal IsSetDefault As Boolean) As Object


        Dim RafterCS As New DSCGEOMCOMLib.CS3d
        RafterCS = Rafter.getSysCSStart
        SetMirrCS(Rafter, RafterCS)

        If RafterCS.ZAxis.z < 0 Then
            RafterCS.RotateCSAroundX(Math.PI)
        End If

        If RafterCS.XAxis.z < 0 Then

            RafterCS.RotateCSAroundZ(Math.PI)
        End If


        ' After the two upright corrections, the quarter turn makes local x run across the rafter,
        ' so stub ends on opposite sides get opposite signs of x.
        RafterCS.RotateCSAroundZ(-(Math.PI / 2.0))

        Dim Points1(Stubs.Count) As DSCGEOMCOMLib.Point3d
        Dim Points2(Stubs.Count) As DSCGEOMCOMLib.Point3d

        Dim a As Integer = 0
        'used to find the min x of beam end in local CS
        Dim EndReference As New DSCGEOMCOMLib.Point3d
        Dim tempPoint As New DSCGEOMCOMLib.Point3d
        Dim offsetVector As New DSCGEOMCOMLib.Vector3d
        ' Start and end points are pushed outward by StartLengthOffset and EndLengthOffset along
        ' the stub's X, so the measured ends include the length offsets.
        For Each Stub As StraightBeam In Stubs

            tempPoint.setFrom(Stub.StartPoint)
            offsetVector.setFrom(Stub.cs.XAxis)
            offsetVector.Normalize()
            offsetVector.Multiply(-Stub.StartLengthOffset)
            tempPoint.Add(offsetVector)
            tempPoint.TransformBy(RafterCS.Matrix3d.Inverse)

            EndReference.setFrom(Stub.EndPoint)
            offsetVector.setFrom(Stub.cs.XAxis)
            offsetVector.Normalize()
            offsetVector.Multiply(Stub.EndLengthOffset)
            EndReference.Add(offsetVector)
            EndReference.TransformBy(RafterCS.Matrix3d.Inverse)

            Points1(a) = New DSCGEOMCOMLib.Point3d
            Points2(a) = New DSCGEOMCOMLib.Point3d

            ' Points1 always takes the end with smaller local x and Points2 the larger, so left
            ' ends and right ends are compared separately whichever way a stub was drawn.
            If tempPoint.x < EndReference.x Then
                Points1(a).setFrom(tempPoint)
                Points2(a).setFrom(EndReference)
            Else
                Points1(a).setFrom(EndReference)
                Points2(a).setFrom(tempPoint)
            End If
            a = a + 1
        Next

        Dim MinXStartPoint As Single
        Dim MinXEndPoint As Single
        Dim StartPointX As Single
        Dim EndPointX As Single

        ' Keeps, over all stubs, the left end and the right end closest to the rafter in |x|,
        ' together with their signed x for the side check.
        MinXStartPoint = Math.Abs(Points1(0).x)
        MinXEndPoint = Math.Abs(Points2(0).x)
        StartPointX = Points1(0).x
        EndPointX = Points2(0).x
        For i As Integer = 1 To Stubs.Count - 1


            If MinXStartPoint > Math.Abs(Points1(i).x) Then
                MinXStartPoint = Math.Abs(Points1(i).x)
                StartPointX = Points1(i).x
            End If

            If MinXEndPoint > Math.Abs(Points2(i).x) Then
                MinXEndPoint = Math.Abs(Points2(i).x)
                EndPointX = Points2(i).x
            End If
        Next

        m_LeftStubEndDistance = MinXStartPoint
        m_RightStubEndDistance = MinXEndPoint

        ' A side is usable when its distance is at least the restraint offset plus the rafter's
        ' minimum flange thickness, and its end lies on its own side. With offset 100 and flange
        ' 5, a left end at x = -1500 is usable, while one at x = -80, or any at positive x, is
        ' not.
        If m_LeftStubEndDistance < Me(P_CANTILEVER_RESTRAINT_OFFSET).Value + Rafter.getProfType.getGeometricalData(eProfCommonData.eFlangeTnMin) OrElse StartPointX > 0 Then
            Me(P_IS_CL_LEFT_STUB).Value = 0
        Else
            Me(P_IS_CL_LEFT_STUB).Value = 1
        End If

        If m_RightStubEndDistance < Me(P_CANTILEVER_RESTRAINT_OFFSET).Value + Rafter.getProfType.getGeometricalData(eProfCommonData.eFlangeTnMin) OrElse EndPointX < 0 Then
            Me(P_IS_CL_RIGHT_STUB).Value = 0
        Else
            Me(P_IS_CL_RIGHT_STUB).Value = 1
        End If

        ' IsSetDefault picks the nearer side only when both sides are usable; the only call shown
        ' passes False. An unusable side then forces the other, and when neither is usable LEFT
        ' wins because its test runs last.
        If IsSetDefault AndAlso Me(P_IS_CL_LEFT_STUB).Value = 1 AndAlso Me(P_IS_CL_RIGHT_STUB).Value = 1 Then
            If m_LeftStubEndDistance < m_RightStubEndDistance Then
                Me(P_CANTILEVER_RESTRAINT_POSITION).Value = LEFT
            Else
                Me(P_CANTILEVER_RESTRAINT_POSITION).Value = RIGHT
            End If
        End If

        If Me(P_IS_CL_LEFT_STUB).Value = 0 Then
            Me(P_CANTILEVER_RESTRAINT_POSITION).Value = RIGHT
        End If
        If Me(P_IS_CL_RIGHT_STUB).Value = 0 Then
            Me(P_CANTILEVER_RESTRAINT_POSITION).Value = LEFT
        End If

        ' The strut sits the restraint offset short of the stub end: a distance of 1500 and an
        ' offset of 100 give 1400. The other gap is set to 999999, and the span becomes the sum of
        ' both gaps.
        If Me(P_CANTILEVER_RESTRAINT_POSITION).Value = LEFT Then
            m_CantileverStrutOffset = m_LeftStubEndDistance - Me(P_CANTILEVER_RESTRAINT_OFFSET).Value
            Me(P_SETTING_OUT_1).Value = 999999.0
            Me(P_SETTING_OUT_2).Value = m_CantileverStrutOffset
        Else
            m_CantileverStrutOffset = m_RightStubEndDistance - Me(P_CANTILEVER_RESTRAINT_OFFSET).Value
            Me(P_SETTING_OUT_1).Value = m_CantileverStrutOffset
            Me(P_SETTING_OUT_2).Value = 999999.0
        End If

        ' This span replaces anything SetupCS might have computed, and CreateMyObjects uses it for
        ' the LEFT translation of the CS.
        Me(P_ROOF_BAY_SPAN).Value = Me(P_SETTING_OUT_1).Value + Me(P_SETTING_OUT_2).Value

        Me(P_ROOF_SYSTEM_TYPE).Value = "None"
        Me(P_ROOF_CONDITION).Value = "Cantilever"

    End Function

#Region "Find Section Name OR Name Type Text"
    ''' <summary>
    ''' Checks one member against the accessories table by material, section name, manufacturer and
    ''' a 1 in ExistColumn. Search results below 0 return False; according to the note in the lookup
    ''' helpers, these are no match (-1) and several matches (-2).
    ''' </summary>
    Private Function ColdRolledMemberValidation(ByVal ColdRolledMember As StraightBeam, ByVal ExistColumn As Integer) As Boolean

        Dim ProfileType As IProfType = ColdRolledMember.getProfType
        Dim strStandardName As String
        Dim strMaterial As String
        Dim strClass As String = New String("")
        Dim strShape As String = New String("")
        ProfileType.getSectionClass(strClass, strShape, strMaterial)
        strStandardName = ColdRolledMember.getProfType.getSectionName
        'Start Commondity Table Code
        Dim StandardsTable As New DSCODBCCOMLib.OdbcTable
        StandardsTable.SetCurrent("UK_SPT_CR_Accessories")

        ' The material comes from getSectionClass, which fills it through its ByRef arguments, and
        ' the section name from the profile.
        StandardsTable.AddSearchCriteria(1, strMaterial)
        StandardsTable.AddSearchCriteria(2, strStandardName)
        StandardsTable.AddSearchCriteria(3, ManufacturerName)
        StandardsTable.AddSearchCriteria(ExistColumn, 1)
        Dim i As Integer = StandardsTable.Search()
        If i < 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    'This function will return Section Name or Column Name by searching the commodity table
    Private Function GetSectionName(ByVal StandardName As String) As String
        ' Looks up the standard name in column 0 of the sections table and returns column 1. An
        ' empty string comes back only for -1, so a -2 result still reads column 1 of the current
        ' row.
        Dim SectionInfoTable As New DSCODBCCOMLib.OdbcTable
        SectionInfoTable.SetCurrent("UK_SPT_CR_Accessories_Sections")
        SectionInfoTable.AddSearchCriteria(0, StandardName)
        Dim i As Object = SectionInfoTable.Search


        '-1 if no single entry is found in the table and if the folder didn't contain even one table,
        '-2 if more then one entry in the table or folder is found.
        If i.ToString = "-1" Then
            ' The raw Search result is compared as text, so only exactly "-1" counts as not found.
            Return ""
        Else
            Return SectionInfoTable.GetAt(1)
        End If
    End Function

    'This function will return Column Type name Text by searching the commodity table
    Private Function GetTypeNameText(ByVal StandardName As String) As String
        ' Same lookup as the section name but returns column 2, the type name text; it gives an
        ' empty string only when Search returns -1.
        Dim SectionInfoTable As New DSCODBCCOMLib.OdbcTable
        SectionInfoTable.SetCurrent("UK_SPT_CR_Accessories_Sections")
        SectionInfoTable.AddSearchCriteria(0, StandardName)
        Dim i As Object = SectionInfoTable.Search


        '-1 if no single entry is found in the table and if the folder didn't contain even one table,
        '-2 if more then one entry in the table or folder is found.
        If i.ToString = "-1" Then
            Return ""
        Else
            Return SectionInfoTable.GetAt(2)
        End If
    End Function
#End Region

    ''' <summary>
    ''' Orders members by distance across the lowest member. The member whose start centre has the
    ''' smallest global z is the reference. Each member's mid origin is taken into the reference's
    ''' mid frame, and |local y| is its key. An exchange sort puts keys in ascending order, and
    ''' Members is replaced by a new array in that order, so keys 300, 0 and 150 give second, third,
    ''' first.
    ''' </summary>
    Private Sub SortingPurlins(ByRef Members As AstObjectsArr)
        Dim SortingPurlinTemp As StraightBeam
        Dim tempArr(Members.Count - 1) As StraightBeam
        Dim Arr(Members.Count - 1) As Double

        Dim m As New DSCGEOMCOMLib.Matrix3d ' used to transform the coordinate system

        Dim min_StrutCenterY As Double
        min_StrutCenterY = Double.MaxValue

        Dim CenterPt As New DSCGEOMCOMLib.Point3d
        Dim Ref As DSCGEOMCOMLib.CS3d
        Dim Sp As StraightBeam

        For Each Sp In Members
            ' The reference is the member with the lowest start-centre z; ties keep the first one
            ' met, because the comparison is strict.
            CenterPt = CrossSectionCentre(Sp, CType(0, eBeamEnd))
            If CenterPt.z < min_StrutCenterY Then
                min_StrutCenterY = CenterPt.z
                SortingPurlinTemp = Sp
            End If
        Next

        Ref = New DSCGEOMCOMLib.CS3d
        Ref.Origin = CrossSectionCentre(SortingPurlinTemp, CType(0, eBeamEnd))
        m = SortingPurlinTemp.getSysCSMid.Matrix3d

        CenterPt = New DSCGEOMCOMLib.Point3d

        Dim i As Integer

        For i = 0 To Members.Count - 1
            ' Keys are taken at the member midpoints, relative to the reference's mid frame, so
            ' the reference itself gets key 0 and comes first.
            CenterPt = Members(i).getSysCSMid.Origin
            CenterPt.TransformBy(m.Inverse)

            Arr(i) = Math.Abs(CenterPt.y)
            tempArr(i) = Members(i)
        Next

        Dim h As Integer

        For i = 0 To Members.Count - 2

            For h = i + 1 To Members.Count - 1

                ' The keys are swapped by sum and difference rather than through a temporary, and
                ' the member array is swapped in step so keys and members stay aligned.
                If Arr(i) > Arr(h) Then
                    Arr(i) = Arr(i) + Arr(h)
                    Arr(h) = Arr(i) - Arr(h)
                    Arr(i) = Arr(i) - Arr(h)
                    SortingPurlinTemp = tempArr(i)
                    tempArr(i) = tempArr(h)
                    tempArr(h) = SortingPurlinTemp
                End If
            Next
        Next


        ' Members is ByRef, so the caller's array is replaced by a new one holding the sorted
        ' members.
        Members = ThisJoint.CreateObjectsArray()

        For i = 0 To tempArr.Length - 1
            Members.Add(tempArr(i))
        Next
    End Sub

#Region "Purlin Flange Orientation"
    ''' <summary>
    ''' Returns True when the Y axes of the two purlins point at each other across the gap. The unit
    ''' direction from purlin 1's origin to purlin 2's, taken in the plane normal to purlin 1's X,
    ''' must share purlin 1's Y, and its reverse must share purlin 2's Y. Both frames are mirrored
    ''' first, as in the other frame helpers.
    ''' </summary>
    Private Function CheckTwoPurlinFlangeOrient(ByVal Purlin1 As StraightBeam, ByVal Purlin2 As StraightBeam) As Boolean
        Dim PurlinPt1 As New DSCGEOMCOMLib.CS3d
        Dim PurlinPt2 As New DSCGEOMCOMLib.CS3d
        Dim IntersectVect As New DSCGEOMCOMLib.Vector3d
        Dim NegativeX As New DSCGEOMCOMLib.Vector3d
        Dim TempPoint As DSCGEOMCOMLib.Point3d
        Dim ProjPlane As DSCGEOMCOMLib.plane


        PurlinPt1 = Purlin1.getSysCSStart
        SetMirrCS(Purlin1, PurlinPt1)

        PurlinPt2 = Purlin2.getSysCSStart
        SetMirrCS(Purlin2, PurlinPt2)


        TempPoint = New DSCGEOMCOMLib.Point3d
        TempPoint.setFrom(PurlinPt2.Origin)
        IntersectVect = TempPoint.Subtract(PurlinPt1.Origin)

        ProjPlane = New DSCGEOMCOMLib.plane
        ProjPlane.CreateFromPointAndNormal(PurlinPt1.Origin, PurlinPt1.XAxis)
        IntersectVect.Project(ProjPlane)
        IntersectVect.Normalize()
        NegativeX.setFrom(IntersectVect)
        NegativeX.Multiply(-1)
        ' IsCodirectionalWith compares directions only, so the test does not depend on the
        ' distance between the purlins.
        If IntersectVect.IsCodirectionalWith(PurlinPt1.YAxis) AndAlso NegativeX.IsCodirectionalWith(PurlinPt2.YAxis) Then
            Return True
        End If

        Return False
    End Function
#End Region

End Class
