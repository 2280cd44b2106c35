' Exposes a set of typed properties for this side-rail anti-sag joint rule, registers their
' defaults in the rule's joint property list, and builds its property sheet. Each typed property
' reads and writes a named joint property through Me("name").Value, so it works only for names
' that SupplyProperties has added, either here or in the base class. SupplyProperties first lets
' the base class register its entries and then appends this class's own, with the element, bolt
' and weld settings under a separate persistency flag. Query records the strut type after the base
' query has run. GetUserPages builds the dialog pages, adding the eaves hanger page only for an
' eaves beam.
Imports ASBaseLibraryGlobalizer.Globalizer
Imports ASBaseLibrary
Imports System.Diagnostics.Contracts
Imports JalreVan.ProxyLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib


Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2
#Region "properties"
    ''' <summary>
    ''' The six EavesBraceCleat properties wrap the string entries registered at the EavesBraceCleat
    ''' block of SupplyProperties. The text passed to Me(...) must match the registered name
    ''' exactly, character for character, or the lookup refers to a different entry.
    ''' </summary>
    Public Property EavesBraceCleatMaterial() As String
        Get
            Return Me("EavesBraceCleatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatMaterial").Value = Value
        End Set
    End Property
    Public Property EavesBraceCleatCoating() As String
        Get
            Return Me("EavesBraceCleatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatCoating").Value = Value
        End Set
    End Property
    Public Property EavesBraceCleatName() As String
        Get
            Return Me("EavesBraceCleatName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatName").Value = Value
        End Set
    End Property
    Public Property EavesBraceCleatCommodity() As String
        Get
            Return Me("EavesBraceCleatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatCommodity").Value = Value
        End Set
    End Property
    Public Property EavesBraceCleatModelRoleName() As String
        Get
            Return Me("EavesBraceCleatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatModelRoleName").Value = Value
        End Set
    End Property
    Public Property EavesBraceCleatOthers() As String
        Get
            Return Me("EavesBraceCleatOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatOthers").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The EndCleat properties follow the same pattern as the EavesBraceCleat group and map onto
    ''' the EndCleat entries registered with empty-string defaults in SupplyProperties.
    ''' </summary>
    Public Property EndCleatMaterial() As String
        Get
            Return Me("EndCleatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("EndCleatMaterial").Value = Value
        End Set
    End Property
    Public Property EndCleatCoating() As String
        Get
            Return Me("EndCleatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("EndCleatCoating").Value = Value
        End Set
    End Property
    Public Property EndCleatName() As String
        Get
            Return Me("EndCleatName").Value
        End Get
        Set(ByVal Value As String)
            Me("EndCleatName").Value = Value
        End Set
    End Property
    Public Property EndCleatCommodity() As String
        Get
            Return Me("EndCleatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("EndCleatCommodity").Value = Value
        End Set
    End Property
    Public Property EndCleatModelRoleName() As String
        Get
            Return Me("EndCleatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("EndCleatModelRoleName").Value = Value
        End Set
    End Property
    Public Property EndCleatOthers() As String
        Get
            Return Me("EndCleatOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("EndCleatOthers").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The bolt properties return the registered defaults until they are assigned. For example, on
    ''' a fresh instance BoltsType gives "SET", BoltsGrade "8.8", BoltsAssembly "Standard",
    ''' BoltsCoating "BZP" and BoltsModelRoleName "Bolt".
    ''' </summary>
    Public Property BoltsType() As String
        Get
            Return Me("BoltsType").Value
        End Get
        Set(ByVal Value As String)
            Me("BoltsType").Value = Value
        End Set
    End Property
    Public Property BoltsGrade() As String
        Get
            Return Me("BoltsGrade").Value
        End Get
        Set(ByVal Value As String)
            Me("BoltsGrade").Value = Value
        End Set
    End Property
    Public Property BoltsAssembly() As String
        Get
            Return Me("BoltsAssembly").Value
        End Get
        Set(ByVal Value As String)
            Me("BoltsAssembly").Value = Value
        End Set
    End Property
    Public Property BoltsCoating() As String
        Get
            Return Me("BoltsCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("BoltsCoating").Value = Value
        End Set
    End Property
    Public Property BoltsModelRoleName() As String
        Get
            Return Me("BoltsModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("BoltsModelRoleName").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The weld type, shape and preparation values are typed as Integer here, so the stored Value
    ''' is converted implicitly on return. The registered defaults are 9 for the type and 0 for the
    ''' surface shape and the preparation.
    ''' </summary>
    Public Property UpperWeldType() As Integer
        Get
            Return Me("UpperWeldType").Value
        End Get
        Set(ByVal Value As Integer)
            Me("UpperWeldType").Value = Value
        End Set
    End Property
    Public Property UpperWeldSurfaceShape() As Integer
        Get
            Return Me("UpperWeldSurfaceShape").Value
        End Get
        Set(ByVal Value As Integer)
            Me("UpperWeldSurfaceShape").Value = Value
        End Set
    End Property
    Public Property UpperWeldPreparation() As Integer
        Get
            Return Me("UpperWeldPreparation").Value
        End Get
        Set(ByVal Value As Integer)
            Me("UpperWeldPreparation").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts as 6.0 from SupplyProperties. The setter stores the Double as given, with no range
    ''' check in this class.
    ''' </summary>
    Public Property UpperWeldSize() As Double
        Get
            Return Me("UpperWeldSize").Value
        End Get
        Set(ByVal Value As Double)
            Me("UpperWeldSize").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The lower weld settings mirror the upper ones and use the same defaults: type 9, shape 0,
    ''' preparation 0 and size 6.0. Changing one side therefore does not change the other.
    ''' </summary>
    Public Property LowerWeldType() As Integer
        Get
            Return Me("LowerWeldType").Value
        End Get
        Set(ByVal Value As Integer)
            Me("LowerWeldType").Value = Value
        End Set
    End Property
    Public Property LowerWeldSurfaceShape() As Integer
        Get
            Return Me("LowerWeldSurfaceShape").Value
        End Get
        Set(ByVal Value As Integer)
            Me("LowerWeldSurfaceShape").Value = Value
        End Set
    End Property
    Public Property LowerWeldPreparation() As Integer
        Get
            Return Me("LowerWeldPreparation").Value
        End Get
        Set(ByVal Value As Integer)
            Me("LowerWeldPreparation").Value = Value
        End Set
    End Property
    Public Property LowerWeldSize() As Double
        Get
            Return Me("LowerWeldSize").Value
        End Get
        Set(ByVal Value As Double)
            Me("LowerWeldSize").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The default is 0.1, a Double separate from both weld sizes.
    ''' </summary>
    Public Property LowerWeldDistanceFromUpper() As Double
        Get
            Return Me("LowerWeldDistanceFromUpper").Value
        End Get
        Set(ByVal Value As Double)
            Me("LowerWeldDistanceFromUpper").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to "Shop". This is a free string with no validation in this class.
    ''' </summary>
    Public Property WeldLocation() As String
        Get
            Return Me("WeldLocation").Value
        End Get
        Set(ByVal Value As String)
            Me("WeldLocation").Value = Value
        End Set
    End Property
    Public Property WeldSingleLength() As Double
        Get
            Return Me("WeldSingleLength").Value
        End Get
        Set(ByVal Value As Double)
            Me("WeldSingleLength").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as an Integer with a default of 0. WeldSingleLength defaults to 0.0 and WeldText to
    ''' an empty string.
    ''' </summary>
    Public Property WeldContinuous() As Integer
        Get
            Return Me("WeldContinuous").Value
        End Get
        Set(ByVal Value As Integer)
            Me("WeldContinuous").Value = Value
        End Set
    End Property
    Public Property WeldText() As String
        Get
            Return Me("WeldText").Value
        End Get
        Set(ByVal Value As String)
            Me("WeldText").Value = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Add the properties of the rule to the joint property list.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        ' The base registration runs first, so the inherited entries are in JointProperties before
        ' this class appends its own. Without this call, this override would not add the inherited
        ' entries.
        MyBase.SupplyProperties()
        With JointProperties
            ' This block is registered per instance. The extra positional arguments differ from
            ' entry to entry and are passed through unchanged, so copy an existing line's argument
            ' pattern when adding a similar entry.
            .Add("SideRailStrutType", "", ePersistency.perInstance, , , , True)
            ' Unlike SideRailStrutType, this entry omits the last argument. Query overwrites it
            ' with the current strut type.
            .Add("SideRailStrutTypeOld", "", ePersistency.perInstance, , , False)
            .Add("SideRailCladdingFixingType", "", ePersistency.perInstance, , , , True)
            .Add("SideRailCladdingWt", "", ePersistency.perInstance, , , , True)
            .Add("SideRailFlushWeb", "", ePersistency.perInstance, , , , True)
            .Add("VerticalRailFixingFace", "", ePersistency.perInstance, , , , True)
            .Add("VerticalRailPCRSection", "", ePersistency.perInstance, , , , True)
            ' SwapFirstType starts at 1, while the other numeric switches in this group start at
            ' 0.
            .Add("SwapFirstType", 1, ePersistency.perInstance, , , True, True)
            .Add("FactoryAssembledVRCleats", 0, ePersistency.perInstance, , , True, True)
            .Add("SideRailSupportHanger", 0, ePersistency.perInstance, , , True, True)
            .Add("EavesBraceCleat", 0, ePersistency.perInstance, , , True, True)
            .Add("CounterSunkBolts", 0, ePersistency.perInstance, , , True, True)
            .Add("EavesBraceCleatChangeHand", 0, ePersistency.perInstance, , , False)
            .Add("DiagonalBraceUseDesingRule", 0, ePersistency.perInstance, , , True, True)
            .Add("DiagonalBraceRailLevels", "", ePersistency.perInstance, , , , True)

            ' The left and right diagonal-brace settings are registered with identical defaults:
            ' "RailCleatStandard" fixing, bolt X 33.0, setting-out X 50.0 and setting-out Y 150.0.
            .Add("SideDiagonalBraceTopFixingLeft", "RailCleatStandard", ePersistency.perInstance, 5, , , True)
            .Add("SideDiagonalBraceBoltPositionXLeft", 33.0, ePersistency.perInstance, 5, , , True)
            .Add("SideDiagonalBraceSettingOutXLeft", 50.0, ePersistency.perInstance, 5, , , True)
            .Add("SideDiagonalBraceSettingOutYLeft", 150.0, ePersistency.perInstance, 5, , , True)
            ' Defaults to False, so the left and right fixing values are stored as separate
            ' entries from the start.
            .Add("SideDiagonalBraceTopFixingEqualBothSides", False, ePersistency.perInstance, 6, , , True)
            .Add("SideDiagonalBraceTopFixingRight", "RailCleatStandard", ePersistency.perInstance, 5, , , True)
            .Add("SideDiagonalBraceBoltPositionXRight", 33.0, ePersistency.perInstance, 5, , , True)
            .Add("SideDiagonalBraceSettingOutXRight", 50.0, ePersistency.perInstance, 5, , , True)
            .Add("SideDiagonalBraceSettingOutYRight", 150.0, ePersistency.perInstance, 5, , , True)
            ' Both angle limits start at 0.0 and carry no extra arguments, unlike the brace
            ' settings above.
            .Add("MinAngleOfDiagonalBrace", 0.0, ePersistency.perInstance)
            .Add("MaxAngleOfDiagonalBrace", 0.0, ePersistency.perInstance)
            .Add("LotOrPhase", "", ePersistency.perInstance)
            ' These three Boolean entries start as False. Each passes a different set of extra
            ' positional arguments.
            .Add("IsCSection", False, ePersistency.perInstance, , , False)
            .Add("IsPCRdrawn", False, ePersistency.perInstance, 4, , False)
            .Add("IsHDSDTB", False, ePersistency.perInstance, 5, , False)
#Region "AntiSagProperties"
            ' Every entry in this region is registered perSession rather than perInstance. Each
            ' element family gets the same suffix set: Material, Coating, Name, Commodity,
            ' ModelRoleName, Prefix and Others. The cleat families (DiagonalBraceEndCleat,
            ' EavesStiffenerCleat, EavesBraceCleat and EndCleat) have no Prefix entry.
            .Add("SRSMaterial", "", ePersistency.perSession)
            .Add("SRSCoating", "", ePersistency.perSession)
            .Add("SRSName", "", ePersistency.perSession)
            .Add("SRSCommodity", "", ePersistency.perSession)
            .Add("SRSModelRoleName", "", ePersistency.perSession)
            .Add("SRSPrefix", "", ePersistency.perSession)
            .Add("SRSOthers", "", ePersistency.perSession)

            .Add("TubularStrutMaterial", "", ePersistency.perSession)
            .Add("TubularStrutCoating", "", ePersistency.perSession)
            .Add("TubularStrutName", "", ePersistency.perSession)
            .Add("TubularStrutCommodity", "", ePersistency.perSession)
            .Add("TubularStrutModelRoleName", "", ePersistency.perSession)
            .Add("TubularStrutPrefix", "", ePersistency.perSession)
            .Add("TubularStrutOthers", "", ePersistency.perSession)
            .Add("PCRMaterial", "", ePersistency.perSession)
            .Add("PCRCoating", "", ePersistency.perSession)
            .Add("PCRName", "", ePersistency.perSession)
            .Add("PCRCommodity", "", ePersistency.perSession)
            .Add("PCRModelRoleName", "", ePersistency.perSession)
            .Add("PCRPrefix", "", ePersistency.perSession)
            .Add("PCROthers", "", ePersistency.perSession)
            .Add("PCSMaterial", "", ePersistency.perSession)
            .Add("PCSCoating", "", ePersistency.perSession)
            .Add("PCSName", "", ePersistency.perSession)
            .Add("PCSCommodity", "", ePersistency.perSession)
            .Add("PCSModelRoleName", "", ePersistency.perSession)
            .Add("PCSPrefix", "", ePersistency.perSession)
            .Add("PCSOthers", "", ePersistency.perSession)
            .Add("VerticalRailMaterial", "", ePersistency.perSession)
            .Add("VerticalRailCoating", "", ePersistency.perSession)
            .Add("VerticalRailName", "", ePersistency.perSession)
            .Add("VerticalRailCommodity", "", ePersistency.perSession)
            .Add("VerticalRailModelRoleName", "", ePersistency.perSession)
            .Add("VerticalRailPrefix", "", ePersistency.perSession)
            .Add("VerticalRailOthers", "", ePersistency.perSession)
            .Add("HeavyDutyStrutMaterial", "", ePersistency.perSession)
            .Add("HeavyDutyStrutCoating", "", ePersistency.perSession)
            .Add("HeavyDutyStrutName", "", ePersistency.perSession)
            .Add("HeavyDutyStrutCommodity", "", ePersistency.perSession)
            .Add("HeavyDutyStrutModelRoleName", "", ePersistency.perSession)
            .Add("HeavyDutyStrutPrefix", "", ePersistency.perSession)
            .Add("HeavyDutyStrutOthers", "", ePersistency.perSession)
            ' The "(DB)" suffix, parentheses included, is part of each registered name, so any
            ' lookup of these entries must use the full string.
            .Add("DiagonalBraceMaterial(DB)", "", ePersistency.perSession)
            .Add("DiagonalBraceCoating(DB)", "", ePersistency.perSession)
            .Add("DiagonalBraceName(DB)", "", ePersistency.perSession)
            .Add("DiagonalBraceCommodity(DB)", "", ePersistency.perSession)
            .Add("DiagonalBraceModelRoleName(DB)", "", ePersistency.perSession)
            .Add("DiagonalBracePrefix(DB)", "", ePersistency.perSession)
            .Add("DiagonalBraceOthers(DB)", "", ePersistency.perSession)
            .Add("DiagonalBraceEndCleatMaterial", "", ePersistency.perSession)
            .Add("DiagonalBraceEndCleatCoating", "", ePersistency.perSession)
            .Add("DiagonalBraceEndCleatName", "", ePersistency.perSession)
            .Add("DiagonalBraceEndCleatCommodity", "", ePersistency.perSession)
            .Add("DiagonalBraceEndCleatModelRoleName", "", ePersistency.perSession)
            .Add("DiagonalBraceEndCleatOthers", "", ePersistency.perSession)
            .Add("EavesStiffenerCleatMaterial", "", ePersistency.perSession)
            .Add("EavesStiffenerCleatCoating", "", ePersistency.perSession)
            .Add("EavesStiffenerCleatName", "", ePersistency.perSession)
            .Add("EavesStiffenerCleatCommodity", "", ePersistency.perSession)
            .Add("EavesStiffenerCleatModelRoleName", "", ePersistency.perSession)
            .Add("EavesStiffenerCleatOthers", "", ePersistency.perSession)
            ' These are the names read by the EavesBraceCleat wrapper properties at the top of the
            ' class. Renaming one here without renaming its wrapper breaks the link between them.
            .Add("EavesBraceCleatMaterial", "", ePersistency.perSession)
            .Add("EavesBraceCleatCoating", "", ePersistency.perSession)
            .Add("EavesBraceCleatName", "", ePersistency.perSession)
            .Add("EavesBraceCleatCommodity", "", ePersistency.perSession)
            .Add("EavesBraceCleatModelRoleName", "", ePersistency.perSession)
            .Add("EavesBraceCleatOthers", "", ePersistency.perSession)
            .Add("EndCleatMaterial", "", ePersistency.perSession)
            .Add("EndCleatCoating", "", ePersistency.perSession)
            .Add("EndCleatName", "", ePersistency.perSession)
            .Add("EndCleatCommodity", "", ePersistency.perSession)
            .Add("EndCleatModelRoleName", "", ePersistency.perSession)
            .Add("EndCleatOthers", "", ePersistency.perSession)
            'Bolts
            .Add("BoltsType", "SET", ePersistency.perSession)
            ' The string defaults here are the values the bolt wrapper properties return before
            ' any assignment.
            .Add("BoltsGrade", "8.8", ePersistency.perSession)
            .Add("BoltsAssembly", "Standard", ePersistency.perSession)
            .Add("BoltsCoating", "BZP", ePersistency.perSession)
            .Add("BoltsModelRoleName", "Bolt", ePersistency.perSession)

            'WeldTypes
            .Add("UpperWeldType", 9, ePersistency.perSession)
            ' The weld numeric defaults are stored as Integer (0, 9) or Double (6.0, 0.1)
            ' literals, which matches the types of the wrapper properties.
            .Add("UpperWeldSurfaceShape", 0, ePersistency.perSession)
            .Add("UpperWeldPreparation", 0, ePersistency.perSession)
            .Add("UpperWeldSize", 6.0, ePersistency.perSession)
            .Add("LowerWeldType", 9, ePersistency.perSession)
            .Add("LowerWeldSurfaceShape", 0, ePersistency.perSession)
            .Add("LowerWeldPreparation", 0, ePersistency.perSession)
            .Add("LowerWeldSize", 6.0, ePersistency.perSession)
            .Add("LowerWeldDistanceFromUpper", 0.1, ePersistency.perSession)

            ' The weld location, length, continuity flag and text use the same perSession flag as
            ' the weld geometry above.
            .Add("WeldLocation", "Shop", ePersistency.perSession)
            .Add("WeldSingleLength", 0.0, ePersistency.perSession)
            .Add("WeldContinuous", 0, ePersistency.perSession)
            .Add("WeldText", "", ePersistency.perSession)
#End Region
        End With
    End Sub

    ''' <summary>
    ''' Reading (InField) and writing (OutField) are left entirely to the base class. This class
    ''' adds nothing extra to the filed stream.
    ''' </summary>
    Public Overrides Sub InField(ByVal pFiler As IFiler)
        MyBase.InField(pFiler)
    End Sub
    Public Overrides Sub OutField(ByVal pFiler As IFiler)
        MyBase.OutField(pFiler)
    End Sub
    ''' <summary>
    ''' Alter the current query of rule dynamically
    ''' </summary>
    ''' <param name="pAstUI">Current QueryResult and Possibilities of rule</param>
    Public Overrides Sub Query(ByVal pAstUI As AstUI)
        ' The base query runs first, so the strut type copied on the next line is the value after
        ' the base has processed the query.
        MyBase.Query(pAstUI)
        ' Copies the current strut type into SideRailStrutTypeOld. This gives a stored value that
        ' a later SideRailStrutType can be compared against.
        Me.SideRailStrutTypeOld = Me.SideRailStrutType
    End Sub

    ''' <summary>
    ''' Always returns True with the fixed name "HSColdRolledJoints". No other feature name is
    ''' possible from this override.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function

    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            ' ApplicationPrompt is assigned before MainTitle because MainTitle is copied from it.
            ' Reversing these two lines would give the dialog the previous prompt.
            Me.ApplicationPrompt = PromptKey.ULTRASLTITLE
            Me.Dialogs.MainTitle = Me.ApplicationPrompt
            Me.Dialogs.FirstPageBitmap = PromptKey.ULTRASLBITMAP
            ' The pages are added in this sequence: system, vertical rails, the optional eaves
            ' hanger, then diagonal braces. The eaves page therefore sits between the vertical
            ' rails and diagonal braces pages when it is present.
            Me.Dialogs.Add(New UltraSideRestraintSystemPage, PromptKey.SYSTEMPAGETITLE)
            Me.Dialogs.Add(New UltraSideVerticalRailsPage, PromptKey.VERTICALRAILSPAGETITLE)
            ' The eaves hanger page is added only when IsEavesBeam is true. For other beams the
            ' diagonal braces page follows the vertical rails page directly.
            If IsEavesBeam Then
                Me.Dialogs.Add(New UltraSideEavesHangerPage, PromptKey.EAVESHANGERPAGETITLE)
            End If
            Me.Dialogs.Add(New UltraSideDiagonalBracesPage, PromptKey.DIAGONALBRACEPAGETITLE)
            ' The base call comes after every Add, so whatever it does with Dialogs sees the full
            ' set of pages for this rule.
            MyBase.GetUserPages(pagesRet, pPropSheetData)
        Catch ex As System.Exception
            ' The error is shown in a message box with the application title and is not rethrown.
            ' Pages added before the failure stay in Dialogs, and the base GetUserPages call is
            ' skipped if the failure happened before it.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Title:=Me.ApplicationTitle)
        End Try
    End Sub


End Class 'UltraSideRailAntiSag
