' Defines a COM-visible roof anti-sag component built on RoofAntiSagBase1. The constructor fixes
' the settings for one manufacturer range: defaults table, template table, prompt number, a
' version floor and the two eaves brace cleat section names. It then calls SupplyProperties.
' Almost every public member is a thin typed property that reads or writes a named entry through
' the base class's default indexer, so those named entries are the real state and the properties
' are views of them. Yes/no options are stored as 1 or 0, and private fields sized from
' MAX_NUM_ROWS hold roles, cleats, bolts and setting-out values.
<ComClass("96cf4505-424c-4295-8412-5e84c88dc443", "3bc1d806-9ce9-411c-896c-fa7049fa27a2", "9083a5e4-bafe-464b-9057-e9fe9d9e5a60")> _
Partial Public Class UltraRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

#Region "GUIDs"
    ''' <summary>
    ''' These three constants repeat, in the same order, the class, interface and events identifiers
    ''' given to the ComClass attribute above. Keep each constant equal to its attribute argument,
    ''' because COM clients bind to these identifiers and a mismatch leaves the constants describing
    ''' a different registration.
    ''' </summary>
    Public Const ClassId As String = "96cf4505-424c-4295-8412-5e84c88dc443"
    Public Const InterfaceId As String = "3bc1d806-9ce9-411c-896c-fa7049fa27a2"
    Public Const EventsId As String = "9083a5e4-bafe-464b-9057-e9fe9d9e5a60"

#End Region

    ''' <summary>
    ''' Upper bound for the per-row arrays below. With the value 4, the cleat arrays declared as
    ''' (MAX_NUM_ROWS - 1) get indices 0 to 3 (four rows), while the Double arrays declared as
    ''' (MAX_NUM_ROWS) get indices 0 to 4 (five slots). Raising this constant resizes all of them
    ''' together.
    ''' </summary>
    Friend Const MAX_NUM_ROWS As Integer = 4

    ''' <summary>
    ''' Role objects from the steel automation library, one per kind of generated part: threaded
    ''' rod, tubular strut, diagonal brace cleat and tubular strut bolts. They start as Nothing and
    ''' nothing in this class's constructor assigns them.
    ''' </summary>
    Private m_ThreadedRodRole As AstSTEELAUTOMATIONLib.Role
    Private m_TubularStrutRole As AstSTEELAUTOMATIONLib.Role
    Private m_DiagonalBraceCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_TSBoltsRole As AstSTEELAUTOMATIONLib.Role
    ''' <summary>
    ''' Private string and count state kept apart from the named entries. m_MainStrutType is a
    ''' separate field and is not the storage behind the public MainStrutType property, which goes
    ''' through the indexer instead.
    ''' </summary>
    Private m_MainStrutType As String
    Private m_FirstStrutType As String
    Private m_NumberOfFirstRows As Integer
    ''' <summary>
    ''' Per-row cleat slots for the first and last rows, four entries each (indices 0 to
    ''' MAX_NUM_ROWS - 1). Index 4 is out of range here, although it is valid in the setting-out
    ''' arrays further down.
    ''' </summary>
    Private m_FirstRowCleats(MAX_NUM_ROWS - 1) As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_LastRowCleats(MAX_NUM_ROWS - 1) As AstSTEELAUTOMATIONLib.StraightBeam
    ''' <summary>
    ''' Two-dimensional arrays declared without bounds, so each stays Nothing until a ReDim gives it
    ''' a size. Any indexing before that raises a null reference error rather than returning
    ''' Nothing.
    ''' </summary>
    Private m_SRSBottomCleats(,) As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_SRSTopCleats(,) As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_TSEndBolts(,) As AstSTEELAUTOMATIONLib.Bolt
    ''' <summary>
    ''' Fixed at 21 flags (indices 0 to 20), independent of MAX_NUM_ROWS. Changing the row constant
    ''' does not resize this array.
    ''' </summary>
    Private m_IsSRSOffset(20) As Boolean
    ''' <summary>
    ''' Explicitly starts false for each new instance.
    ''' </summary>
    Private m_IsFirstRowDifferent As Boolean = False
    ''' <summary>
    ''' Setting-out value arrays with five slots each (indices 0 to 4), one more than the cleat
    ''' arrays. m_EavesBraceSettingOuts has the same count as the five EavesBraceSettingOut
    ''' properties. All values start at 0.0.
    ''' </summary>
    Private m_FirstSettingOuts(MAX_NUM_ROWS) As Double
    Private m_SettingOutLower(MAX_NUM_ROWS) As Double
    Private m_SettingOutUpper(MAX_NUM_ROWS) As Double
    Private m_EavesBraceSettingOuts(MAX_NUM_ROWS) As Double

    ''' <summary>
    ''' Builds the component on top of the base constructor, then overrides base defaults for this
    ''' product range. Statements that run after SupplyProperties cannot be undone by it, so their
    ''' order matters.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' These three flags are set before SupplyProperties runs, so they are in place whenever
        ' that call reads them.
        LowerHotRolledEavesIsValid = True
        UserDefinedControlInBase = False
        IsEbCleatsRowsApplyToRoof = False
        ' Acts only as a floor. A version already at 8 or above is left unchanged, and a lower one
        ' (for example 6) is raised to 8.
        If Version < 8 Then
            Version = 8
        End If
        ' Fixed prompt number handed to the base class for this component.
        ApplicationPrompt = 83813
        ManufacturerName = "LorbeViaUltra"
        ' The defaults table and template table names are assigned before SupplyProperties is
        ' called, so that call sees these names rather than whatever the base constructor left.
        DefaultsTableName = "UK2_DFT_SSLCRAccessories"
        TemplateTableName = "UK2_TPT_PRIRORARoofAntiSag"
        SupplyProperties()
        ' These three flags are assigned after SupplyProperties, so they override any value that
        ' call may have set for them.
        IsLowerEavesStiffenerSelectionRequired = True
        IsUpperEavesStiffenerSelectionRequired = True
        IsCantileverRoofConditionTobeChange = False
        ' ReDim without Preserve, so any contents from the base constructor are discarded and
        ' exactly two slots, indices 0 and 1, are created for the names set next.
        ReDim m_EavesBraceCleats(1)
        m_EavesBraceCleats(0) = "ULT EBAC200"
        m_EavesBraceCleats(1) = "ULT EBAC255" 'There are two types of cleats for eaves brace so that it can match both types of sagbars.
    End Sub

    ''' <summary>
    ''' Fifth setting-out value, read from and written to the named entry directly. The getter
    ''' converts whatever the entry holds to Double.
    ''' </summary>
    Public Property SettingOut5() As System.Double
        Get
            Return Me("SettingOut5").Value
        End Get
        Set(ByVal value As System.Double)
            Me("SettingOut5").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the named "MainStrutType" entry. This is separate from the private
    ''' m_MainStrutType field, and changing one does not change the other.
    ''' </summary>
    Public Property MainStrutType() As System.String
        Get
            Return Me("MainStrutType").Value
        End Get
        Set(ByVal value As System.String)
            Me("MainStrutType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a number rather than a Boolean. The getter uses Math.Abs so that both 1 and -1
    ''' read as true; -1 is the value a Visual Basic True becomes when converted to a number. Any
    ''' other value, such as 0 or 2, reads as false.
    ''' </summary>
    Public Property HaveTwoOptionsForRows() As System.Boolean
        Get
            Return Math.Abs(Me("HaveTwoOptionsForRows").Value) = 1
        End Get
        Set(ByVal value As System.Boolean)
            ' The setter always normalises to exactly 1 or 0, so a value written here reads back
            ' unchanged through the Abs check above.
            If (value = True) Then
                Me("HaveTwoOptionsForRows").Value = 1
            Else
                Me("HaveTwoOptionsForRows").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same 1/0 encoding and Abs(value) = 1 test as HaveTwoOptionsForRows: stored 1 or -1
    ''' gives true, and anything else gives false.
    ''' </summary>
    Public Property DecreaseNoOfStandardRows() As System.Boolean
        Get
            Return Math.Abs(Me("DecreaseNoOfStandardRows").Value) = 1
        End Get
        Set(ByVal value As System.Boolean)
            If (value = True) Then
                Me("DecreaseNoOfStandardRows").Value = 1
            Else
                Me("DecreaseNoOfStandardRows").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain pass-through to the named entry with no validation. Any string, including an empty
    ''' one, is stored as given.
    ''' </summary>
    Public Property SagbarTypeAdjacentToSRS() As System.String
        Get
            Return Me("SagbarTypeAdjacentToSRS").Value
        End Get
        Set(ByVal value As System.String)
            Me("SagbarTypeAdjacentToSRS").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property name differs from its storage key. CladdingType reads and writes the entry
    ''' named "RoofCladdingType", so searches for the key will not find this property by name.
    ''' </summary>
    Public Property CladdingType() As System.String
        Get
            Return Me("RoofCladdingType").Value
        End Get
        Set(ByVal value As System.String)
            Me("RoofCladdingType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through string entry whose name matches its key exactly.
    ''' </summary>
    Public Property CladdingFixing() As System.String
        Get
            Return Me("CladdingFixing").Value
        End Get
        Set(ByVal value As System.String)
            Me("CladdingFixing").Value = value
        End Set
    End Property

    Public Property EavesBraceSystemType() As System.String
        Get
            Return Me("EavesBraceSystemType").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceSystemType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The five EavesBraceSettingOut properties each map to their own numbered entry with no bounds
    ''' checks. A negative or zero value is stored exactly as given.
    ''' </summary>
    Public Property EavesBraceSettingOut1() As System.Double
        Get
            Return Me("EavesBraceSettingOut1").Value
        End Get
        Set(ByVal value As System.Double)
            Me("EavesBraceSettingOut1").Value = value
        End Set
    End Property

    Public Property EavesBraceSettingOut2() As System.Double
        Get
            Return Me("EavesBraceSettingOut2").Value
        End Get
        Set(ByVal value As System.Double)
            Me("EavesBraceSettingOut2").Value = value
        End Set
    End Property

    Public Property EavesBraceSettingOut3() As System.Double
        Get
            Return Me("EavesBraceSettingOut3").Value
        End Get
        Set(ByVal value As System.Double)
            Me("EavesBraceSettingOut3").Value = value
        End Set
    End Property

    Public Property EavesBraceSettingOut4() As System.Double
        Get
            Return Me("EavesBraceSettingOut4").Value
        End Get
        Set(ByVal value As System.Double)
            Me("EavesBraceSettingOut4").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Last of the five eaves brace setting-out entries, matching the five slots in
    ''' m_EavesBraceSettingOuts.
    ''' </summary>
    Public Property EavesBraceSettingOut5() As System.Double
        Get
            Return Me("EavesBraceSettingOut5").Value
        End Get
        Set(ByVal value As System.Double)
            Me("EavesBraceSettingOut5").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the 1/0 encoding with an Abs test: true only when the stored number is 1 or -1.
    ''' </summary>
    Public Property EavesBraceCSKBolt() As System.Boolean
        Get
            Return Math.Abs(Me("EavesBraceCSKBolt").Value) = 1
        End Get
        Set(ByVal value As System.Boolean)
            If (value = True) Then
                Me("EavesBraceCSKBolt").Value = 1
            Else
                Me("EavesBraceCSKBolt").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the 1/0 flags, this property writes the Boolean as given and reads it back by direct
    ''' conversion. A stored -1 or 2 converts to true here, whereas the Abs(value) = 1 flags would
    ''' read 2 as false.
    ''' </summary>
    Public Property EavesBraceSiffener() As System.Boolean
        Get
            Return Me("EavesBraceSiffener").Value
        End Get
        Set(ByVal value As System.Boolean)
            Me("EavesBraceSiffener").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through string entry for the eaves brace type.
    ''' </summary>
    Public Property EavesBraceType() As System.String
        Get
            Return Me("EavesBraceType").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Gap value passed straight to and from the named entry as a Double, with no range check.
    ''' </summary>
    Public Property UnderPurlinCleatGap() As System.Double
        Get
            Return Me("UnderPurlinCleatGap").Value
        End Get
        Set(ByVal value As System.Double)
            Me("UnderPurlinCleatGap").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through string entry for the top end of the eaves brace.
    ''' </summary>
    Public Property EavesBraceTopType() As System.String
        Get
            Return Me("EavesBraceTopType").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceTopType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Like EavesBraceSiffener, this stores the raw Boolean rather than 1 or 0, so any non-zero
    ''' stored number reads as true.
    ''' </summary>
    Public Property ShopAssemblyForUnderPurlinCleat() As System.Boolean
        Get
            Return Me("ShopAssemblyForUnderPurlinCleat").Value
        End Get
        Set(ByVal value As System.Boolean)
            Me("ShopAssemblyForUnderPurlinCleat").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as free text, not parsed here. Any interpretation of the purlin levels happens wherever
    ''' the entry is read.
    ''' </summary>
    Public Property DiagonalBracePurlinLevels() As System.String
        Get
            Return Me("DiagonalBracePurlinLevels").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBracePurlinLevels").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the 1/0 encoding with an Abs test, matching HaveTwoOptionsForRows. The key spelling
    ''' "DiagonalBraceUseDesingRule" must match the stored entry name exactly, so keep it as it
    ''' stands.
    ''' </summary>
    Public Property DiagonalBraceUseDesingRule() As System.Boolean
        Get
            Return Math.Abs(Me("DiagonalBraceUseDesingRule").Value) = 1
        End Get
        Set(ByVal value As System.Boolean)
            If (value = True) Then
                Me("DiagonalBraceUseDesingRule").Value = 1
            Else
                Me("DiagonalBraceUseDesingRule").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pass-through string entry for the diagonal brace connection choice.
    ''' </summary>
    Public Property DiagonalBraceConnection() As System.String
        Get
            Return Me("DiagonalBraceConnection").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceConnection").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The X and Y set-outs are separate Double entries with no checks linking them.
    ''' </summary>
    Public Property DiagonalBraceSetOutX() As System.Double
        Get
            Return Me("DiagonalBraceSetOutX").Value
        End Get
        Set(ByVal value As System.Double)
            Me("DiagonalBraceSetOutX").Value = value
        End Set
    End Property

    Public Property DiagonalBraceSetOutY() As System.Double
        Get
            Return Me("DiagonalBraceSetOutY").Value
        End Get
        Set(ByVal value As System.Double)
            Me("DiagonalBraceSetOutY").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The minimum and maximum brace angles are stored independently. Nothing here stops the
    ''' minimum from being set above the maximum.
    ''' </summary>
    Public Property MinAngleOfDiagonalBrace() As System.Double
        Get
            Return Me("MinAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal value As System.Double)
            Me("MinAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    Public Property MaxAngleOfDiagonalBrace() As System.Double
        Get
            Return Me("MaxAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal value As System.Double)
            Me("MaxAngleOfDiagonalBrace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through string entry for the lot or phase label.
    ''' </summary>
    Public Property LotOrPhase() As System.String
        Get
            Return Me("LotOrPhase").Value
        End Get
        Set(ByVal value As System.String)
            Me("LotOrPhase").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Each part family (purlin tie, SRS, threaded rod, tubular strut, eaves brace, diagonal brace
    ''' and the end cleats) has the same group of string entries: material, coating, name,
    ''' commodity, model role name, and for most families prefix and others. The key for each is the
    ''' family name followed by the field name.
    ''' </summary>
    Public Property PurlinTieMaterial() As System.String
        Get
            Return Me("PurlinTieMaterial").Value
        End Get
        Set(ByVal value As System.String)
            Me("PurlinTieMaterial").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through coating entry for the purlin tie family.
    ''' </summary>
    Public Property PurlinTieCoating() As System.String
        Get
            Return Me("PurlinTieCoating").Value
        End Get
        Set(ByVal value As System.String)
            Me("PurlinTieCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through name entry for the purlin tie family.
    ''' </summary>
    Public Property PurlinTieName() As System.String
        Get
            Return Me("PurlinTieName").Value
        End Get
        Set(ByVal value As System.String)
            Me("PurlinTieName").Value = value
        End Set
    End Property

    Public Property PurlinTieCommodity() As System.String
        Get
            Return Me("PurlinTieCommodity").Value
        End Get
        Set(ByVal value As System.String)
            Me("PurlinTieCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Model role name is kept as a string entry. It is not the same as the Role objects held in
    ''' the private role fields.
    ''' </summary>
    Public Property PurlinTieModelRoleName() As System.String
        Get
            Return Me("PurlinTieModelRoleName").Value
        End Get
        Set(ByVal value As System.String)
            Me("PurlinTieModelRoleName").Value = value
        End Set
    End Property

    Public Property PurlinTiePrefix() As System.String
        Get
            Return Me("PurlinTiePrefix").Value
        End Get
        Set(ByVal value As System.String)
            Me("PurlinTiePrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Catch-all text entry for the purlin tie family, passed through unchanged.
    ''' </summary>
    Public Property PurlinTieOthers() As System.String
        Get
            Return Me("PurlinTieOthers").Value
        End Get
        Set(ByVal value As System.String)
            Me("PurlinTieOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Start of the SRS group, which follows the same seven-entry pattern as the purlin tie group.
    ''' </summary>
    Public Property SRSMaterial() As System.String
        Get
            Return Me("SRSMaterial").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSMaterial").Value = value
        End Set
    End Property

    Public Property SRSCoating() As System.String
        Get
            Return Me("SRSCoating").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSCoating").Value = value
        End Set
    End Property

    Public Property SRSName() As System.String
        Get
            Return Me("SRSName").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSName").Value = value
        End Set
    End Property

    Public Property SRSCommodity() As System.String
        Get
            Return Me("SRSCommodity").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Model role name for the SRS family, stored as plain text like the other family groups.
    ''' </summary>
    Public Property SRSModelRoleName() As System.String
        Get
            Return Me("SRSModelRoleName").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSModelRoleName").Value = value
        End Set
    End Property

    Public Property SRSPrefix() As System.String
        Get
            Return Me("SRSPrefix").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSPrefix").Value = value
        End Set
    End Property

    Public Property SRSOthers() As System.String
        Get
            Return Me("SRSOthers").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Start of the threaded rod group, which follows the same seven-entry pattern and is keyed by
    ''' "ThreadedRod" plus the field name.
    ''' </summary>
    Public Property ThreadedRodMaterial() As System.String
        Get
            Return Me("ThreadedRodMaterial").Value
        End Get
        Set(ByVal value As System.String)
            Me("ThreadedRodMaterial").Value = value
        End Set
    End Property

    Public Property ThreadedRodCoating() As System.String
        Get
            Return Me("ThreadedRodCoating").Value
        End Get
        Set(ByVal value As System.String)
            Me("ThreadedRodCoating").Value = value
        End Set
    End Property

    Public Property ThreadedRodName() As System.String
        Get
            Return Me("ThreadedRodName").Value
        End Get
        Set(ByVal value As System.String)
            Me("ThreadedRodName").Value = value
        End Set
    End Property

    Public Property ThreadedRodCommodity() As System.String
        Get
            Return Me("ThreadedRodCommodity").Value
        End Get
        Set(ByVal value As System.String)
            Me("ThreadedRodCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text only. It does not assign m_ThreadedRodRole.
    ''' </summary>
    Public Property ThreadedRodModelRoleName() As System.String
        Get
            Return Me("ThreadedRodModelRoleName").Value
        End Get
        Set(ByVal value As System.String)
            Me("ThreadedRodModelRoleName").Value = value
        End Set
    End Property

    Public Property ThreadedRodPrefix() As System.String
        Get
            Return Me("ThreadedRodPrefix").Value
        End Get
        Set(ByVal value As System.String)
            Me("ThreadedRodPrefix").Value = value
        End Set
    End Property

    Public Property ThreadedRodOthers() As System.String
        Get
            Return Me("ThreadedRodOthers").Value
        End Get
        Set(ByVal value As System.String)
            Me("ThreadedRodOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Start of the tubular strut group, which follows the same seven-entry pattern.
    ''' </summary>
    Public Property TubularStrutMaterial() As System.String
        Get
            Return Me("TubularStrutMaterial").Value
        End Get
        Set(ByVal value As System.String)
            Me("TubularStrutMaterial").Value = value
        End Set
    End Property

    Public Property TubularStrutCoating() As System.String
        Get
            Return Me("TubularStrutCoating").Value
        End Get
        Set(ByVal value As System.String)
            Me("TubularStrutCoating").Value = value
        End Set
    End Property

    Public Property TubularStrutName() As System.String
        Get
            Return Me("TubularStrutName").Value
        End Get
        Set(ByVal value As System.String)
            Me("TubularStrutName").Value = value
        End Set
    End Property

    Public Property TubularStrutCommodity() As System.String
        Get
            Return Me("TubularStrutCommodity").Value
        End Get
        Set(ByVal value As System.String)
            Me("TubularStrutCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text only. It does not assign m_TubularStrutRole.
    ''' </summary>
    Public Property TubularStrutModelRoleName() As System.String
        Get
            Return Me("TubularStrutModelRoleName").Value
        End Get
        Set(ByVal value As System.String)
            Me("TubularStrutModelRoleName").Value = value
        End Set
    End Property

    Public Property TubularStrutPrefix() As System.String
        Get
            Return Me("TubularStrutPrefix").Value
        End Get
        Set(ByVal value As System.String)
            Me("TubularStrutPrefix").Value = value
        End Set
    End Property

    Public Property TubularStrutOthers() As System.String
        Get
            Return Me("TubularStrutOthers").Value
        End Get
        Set(ByVal value As System.String)
            Me("TubularStrutOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Start of the eaves brace group, which follows the same seven-entry pattern.
    ''' </summary>
    Public Property EavesBraceMaterial() As System.String
        Get
            Return Me("EavesBraceMaterial").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceMaterial").Value = value
        End Set
    End Property

    Public Property EavesBraceCoating() As System.String
        Get
            Return Me("EavesBraceCoating").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceCoating").Value = value
        End Set
    End Property

    Public Property EavesBraceName() As System.String
        Get
            Return Me("EavesBraceName").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceName").Value = value
        End Set
    End Property

    Public Property EavesBraceCommodity() As System.String
        Get
            Return Me("EavesBraceCommodity").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Model role name for the eaves brace family, kept as a plain string entry.
    ''' </summary>
    Public Property EavesBraceModelRoleName() As System.String
        Get
            Return Me("EavesBraceModelRoleName").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceModelRoleName").Value = value
        End Set
    End Property

    Public Property EavesBracePrefix() As System.String
        Get
            Return Me("EavesBracePrefix").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBracePrefix").Value = value
        End Set
    End Property

    Public Property EavesBraceOthers() As System.String
        Get
            Return Me("EavesBraceOthers").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The storage keys contain parentheses, such as "DiagonalBraceMaterial(DB)", while the
    ''' property names drop them and append DB. Any code that reads the entries by key must use the
    ''' bracketed form.
    ''' </summary>
    Public Property DiagonalBraceMaterialDB() As System.String
        Get
            Return Me("DiagonalBraceMaterial(DB)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceMaterial(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCoatingDB() As System.String
        Get
            Return Me("DiagonalBraceCoating(DB)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceCoating(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceNameDB() As System.String
        Get
            Return Me("DiagonalBraceName(DB)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceName(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCommodityDB() As System.String
        Get
            Return Me("DiagonalBraceCommodity(DB)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceCommodity(DB)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Model role name for the DB diagonal brace variant, stored under a bracketed key.
    ''' </summary>
    Public Property DiagonalBraceModelRoleNameDB() As System.String
        Get
            Return Me("DiagonalBraceModelRoleName(DB)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceModelRoleName(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBracePrefixDB() As System.String
        Get
            Return Me("DiagonalBracePrefix(DB)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBracePrefix(DB)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceOthersDB() As System.String
        Get
            Return Me("DiagonalBraceOthers(DB)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceOthers(DB)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Second diagonal brace group, with keys ending "(DB2E)". It is kept fully separate from the
    ''' "(DB)" entries, so setting one group never changes the other.
    ''' </summary>
    Public Property DiagonalBraceMaterialDB2E() As System.String
        Get
            Return Me("DiagonalBraceMaterial(DB2E)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceMaterial(DB2E)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCoatingDB2E() As System.String
        Get
            Return Me("DiagonalBraceCoating(DB2E)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceCoating(DB2E)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceNameDB2E() As System.String
        Get
            Return Me("DiagonalBraceName(DB2E)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceName(DB2E)").Value = value
        End Set
    End Property

    Public Property DiagonalBraceCommodityDB2E() As System.String
        Get
            Return Me("DiagonalBraceCommodity(DB2E)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceCommodity(DB2E)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Model role name for the DB2E variant, stored under its own bracketed key.
    ''' </summary>
    Public Property DiagonalBraceModelRoleNameDB2E() As System.String
        Get
            Return Me("DiagonalBraceModelRoleName(DB2E)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceModelRoleName(DB2E)").Value = value
        End Set
    End Property

    Public Property DiagonalBracePrefixDB2E() As System.String
        Get
            Return Me("DiagonalBracePrefix(DB2E)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBracePrefix(DB2E)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Catch-all text entry for the DB2E variant.
    ''' </summary>
    Public Property DiagonalBraceOthersDB2E() As System.String
        Get
            Return Me("DiagonalBraceOthers(DB2E)").Value
        End Get
        Set(ByVal value As System.String)
            Me("DiagonalBraceOthers(DB2E)").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property name repeats "EndCleat" but the key is "SRSEndCleatMaterial", so the property
    ''' and its key do not match one-for-one.
    ''' </summary>
    Public Property SRSEndCleatEndCleatMaterial() As System.String
        Get
            Return Me("SRSEndCleatMaterial").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSEndCleatMaterial").Value = value
        End Set
    End Property

    Public Property SRSEndCleatCoating() As System.String
        Get
            Return Me("SRSEndCleatCoating").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSEndCleatCoating").Value = value
        End Set
    End Property

    Public Property SRSEndCleatName() As System.String
        Get
            Return Me("SRSEndCleatName").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSEndCleatName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This group has material, coating, name, commodity, model role name and others, but no prefix
    ''' entry.
    ''' </summary>
    Public Property SRSEndCleatCommodity() As System.String
        Get
            Return Me("SRSEndCleatCommodity").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSEndCleatCommodity").Value = value
        End Set
    End Property

    Public Property SRSEndCleatModelRoleName() As System.String
        Get
            Return Me("SRSEndCleatModelRoleName").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSEndCleatModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Last entry of the SRS end cleat group, passed through unchanged.
    ''' </summary>
    Public Property SRSEndCleatOthers() As System.String
        Get
            Return Me("SRSEndCleatOthers").Value
        End Get
        Set(ByVal value As System.String)
            Me("SRSEndCleatOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The eaves brace end cleat group defines material, coating, name and commodity entries only.
    ''' </summary>
    Public Property EavesBraceEndCleatMaterial() As System.String
        Get
            Return Me("EavesBraceEndCleatMaterial").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceEndCleatMaterial").Value = value
        End Set
    End Property

    Public Property EavesBraceEndCleatCoating() As System.String
        Get
            Return Me("EavesBraceEndCleatCoating").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceEndCleatCoating").Value = value
        End Set
    End Property

    Public Property EavesBraceEndCleatName() As System.String
        Get
            Return Me("EavesBraceEndCleatName").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceEndCleatName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Commodity entry for the eaves brace end cleat, passed through as text like the other family
    ''' fields.
    ''' </summary>
    Public Property EavesBraceEndCleatCommodity() As System.String
        Get
            Return Me("EavesBraceEndCleatCommodity").Value
        End Get
        Set(ByVal value As System.String)
            Me("EavesBraceEndCleatCommodity").Value = value
        End Set
    End Property

End Class
