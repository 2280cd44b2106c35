' Sets up a side-rail anti-sag component that is visible to COM and builds on SideAntiSagBase2.
' The constructor fixes its identity, raises its version floor, names its defaults and template
' tables, and then calls SupplyProperties. Nearly all public properties are typed wrappers over
' one named entry in the inherited Item collection, so every get and set goes straight to that
' shared store. Many on/off flags are stored as the numbers 0 and 1, while a few are stored as the
' Boolean itself. The private fields hold steel automation roles, strut and brace data, and arrays
' of cleats and bolts as per-instance state.
Imports System.Math
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralFunctions.LogManagement


<Microsoft.VisualBasic.ComClass("8864f792-0c8e-4631-bcda-40961c4036e1", "90355ed1-3b57-4424-864e-3a44eae55992", "a10179d7-db21-4a6d-8734-951add458079")>
Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' These three GUIDs must stay equal to the three strings in the ComClass attribute above, in
    ''' the same order (class, interface, events). If either side changes alone, the COM identity
    ''' registered for the class no longer matches the published constants.
    ''' </summary>
    Public Const ClassId As String = "8864f792-0c8e-4631-bcda-40961c4036e1"
    Public Const InterfaceId As String = "90355ed1-3b57-4424-864e-3a44eae55992"
    Public Const EventsId As String = "a10179d7-db21-4a6d-8734-951add458079"

    ''' <summary>
    ''' Friend, so other code in the same assembly can read this row limit, but COM clients cannot
    ''' see it.
    ''' </summary>
    Friend Const MAX_NUM_ROWS As Integer = 4

    ''' <summary>
    ''' Role handles from the steel automation library, one per kind of part: bolts, braces, cleats,
    ''' welds, struts, rails and packing plates. Nothing here assigns them, so each stays Nothing
    ''' until some other member sets it.
    ''' </summary>
    Private m_BoltsRole As AstSTEELAUTOMATIONLib.Role
    Private m_DiagonalBraceRole As AstSTEELAUTOMATIONLib.Role
    Private m_EavesStiffenerCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_EavesBraceCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_WeldsRole As AstSTEELAUTOMATIONLib.Role
    Private m_StrutEndCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_DBEndCleatRole As AstSTEELAUTOMATIONLib.Role
    Private m_TSBoltsRole As AstSTEELAUTOMATIONLib.Role
    Private m_CSKBoltRole As AstSTEELAUTOMATIONLib.Role
    Private m_TSRole As AstSTEELAUTOMATIONLib.Role
    Private m_SRSRole As AstSTEELAUTOMATIONLib.Role
    Private m_VRRole As AstSTEELAUTOMATIONLib.Role
    Private m_PCSRole As AstSTEELAUTOMATIONLib.Role
    Private m_PCRRole As AstSTEELAUTOMATIONLib.Role
    Private m_PackingPlateRole As AstSTEELAUTOMATIONLib.Role

    ''' <summary>
    ''' Section data for each strut variant the component keeps separately: main, diagonal-brace,
    ''' alternate, PCR and eaves hanger. There is also one diagonal brace description.
    ''' </summary>
    Private m_StrutData As ColdRolledStrut
    Private m_DBStrutData As ColdRolledStrut
    Private m_AltStrutData As ColdRolledStrut
    Private m_PCRStrutData As ColdRolledStrut
    Private m_EavesHangerStrut As ColdRolledStrut
    Private m_DiagonalBrace As DiagonalBrace

    ''' <summary>
    ''' Collection of eaves brace cleat objects from the steel automation library. It stays Nothing
    ''' until it is assigned.
    ''' </summary>
    Private m_EavesBraceCleats As AstSTEELAUTOMATIONLib.AstObjectsArr

    ''' <summary>
    ''' Two-dimensional arrays declared without bounds. They must be sized with ReDim before any
    ''' element is indexed, or indexing fails.
    ''' </summary>
    Private m_BottomCleats(,) As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_TopCleats(,) As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_TSEndBolts(,) As AstSTEELAUTOMATIONLib.Bolt
    ''' <summary>
    ''' In VB a bound of 10 gives 11 slots, indices 0 to 10. These three arrays exist from
    ''' construction with every slot Nothing, unlike the unbounded arrays above.
    ''' </summary>
    Private m_EavesHangerUnderCleats(10) As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_CSKStrutTopCleats(10) As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_EavesHangerBolt(10) As AstSTEELAUTOMATIONLib.Bolt
    ''' <summary>
    ''' Unsized one-dimensional array of per-row counts. It has to be ReDim'd before use.
    ''' </summary>
    Private m_RowSetoutCount() As Integer
    ''' <summary>
    ''' These countersunk flags for the bottom and top positions are plain fields. They are not
    ''' items in the shared store, so they are not saved through the property mechanism.
    ''' </summary>
    Private m_IsBottomCSK As Boolean
    Private m_IsTopCSK As Boolean

    ''' <summary>
    ''' A second DiagonalBrace, kept apart from m_DiagonalBrace so the SRS and TS case has its own
    ''' brace data.
    ''' </summary>
    Private m_dbForSRSTS As DiagonalBrace 'DB For SRS and TS

    ''' <summary>
    ''' Order matters here: version, manufacturer, table names and prompt are all assigned before
    ''' SupplyProperties runs. Anything that call does with these values therefore sees them already
    ''' set.
    ''' </summary>
    Public Sub New()

        ' Only raises the version. A value of 4 becomes 6, while a value of 7 is left at 7, so an
        ' instance never reports a version below 6.
        If Version < 6 Then
            Version = 6
        End If
        ' The defaults and template table names are the keys that identify where default values
        ' and templates are looked up. Changing these strings points the component at different
        ' tables.
        ManufacturerName = "LorbeViaUltra"
        DefaultsTableName = "UK2_DFT_SSLCRAccessories"
        TemplateTableName = "UK2_TPT_PRIRORASideAntiSag"
        ' Prompt identifier given as a hexadecimal literal. Keep it exactly as written.
        ApplicationPrompt = &H1475B

        ' Called once at the end of construction, after every identity and table value above has
        ' been assigned.
        SupplyProperties()

    End Sub



#Region " Properties specific to Anti Sag "

    ''' <summary>
    ''' A flag read and written as the stored value itself, not mapped to 0 and 1. The getter relies
    ''' on VB's implicit conversion of the stored value to Boolean.
    ''' </summary>
    Public Property IsHDSDTB() As Boolean
        Get
            ' Uses the property name as the return variable, the classic VB form. The item's value
            ' is converted to Boolean when it is assigned.
            IsHDSDTB = Me.Item("IsHDSDTB").Value
        End Get
        Set(ByVal Value As Boolean)
            ' Stores the Boolean as is. The numeric flags further down instead store 1 or 0
            ' explicitly.
            Me.Item("IsHDSDTB").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Same direct Boolean storage as IsHDSDTB. The stored value is whatever Boolean was last set.
    ''' </summary>
    Public Property IsPCRdrawn() As Boolean
        Get
            IsPCRdrawn = Me.Item("IsPCRdrawn").Value
        End Get
        Set(ByVal Value As Boolean)
            Me.Item("IsPCRdrawn").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The item key must match the property name character for character. Renaming the property
    ''' without renaming the key string keeps it bound to the old item.
    ''' </summary>
    Public Property SideRailStrutType() As String
        Get
            SideRailStrutType = Me.Item("SideRailStrutType").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SideRailStrutType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' A separate item from SideRailStrutType. Setting one never updates the other, so keeping them
    ''' in step is up to the callers.
    ''' </summary>
    Public Property SideRailStrutTypeOld() As String
        Get
            SideRailStrutTypeOld = Me.Item("SideRailStrutTypeOld").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SideRailStrutTypeOld").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the other string properties, this hands the stored value back converted to String.
    ''' </summary>
    Public Property SideRailCladdingFixingType() As String
        Get
            SideRailCladdingFixingType = Me.Item("SideRailCladdingFixingType").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SideRailCladdingFixingType").Value = Value
        End Set
    End Property

    Public Property SideRailCladdingWt() As String
        Get
            SideRailCladdingWt = Me.Item("SideRailCladdingWt").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SideRailCladdingWt").Value = Value
        End Set
    End Property

    Public Property SideRailFlushWeb() As String
        Get
            SideRailFlushWeb = Me.Item("SideRailFlushWeb").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SideRailFlushWeb").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the "VerticalRailFixingFace" item with no checking. Any string is accepted
    ''' and stored.
    ''' </summary>
    Public Property VerticalRailFixingFace() As String
        Get
            VerticalRailFixingFace = Me.Item("VerticalRailFixingFace").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailFixingFace").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the section text for the vertical rail PCR as given. It is separate from the PCR
    ''' material, name and coating items further down.
    ''' </summary>
    Public Property VerticalRailPCRSection() As String
        Get
            VerticalRailPCRSection = Me.Item("VerticalRailPCRSection").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailPCRSection").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the number 0 or 1 rather than as a Boolean. This is one of several flags below
    ''' that follow the same mapping.
    ''' </summary>
    Public Property SwapFirstType() As Boolean
        Get
            ' Only an exact 0 reads as False, so any other stored number reads as True. For
            ' example, a stored 2 returns True, and setting True then writes 1.
            If Me.Item("SwapFirstType").Value = 0 Then
                SwapFirstType = False
            Else
                SwapFirstType = True
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' Writes 1 for True and 0 for False, so the stored item only ever holds one of those
            ' two numbers after a set through this property.
            If Value Then
                Me.Item("SwapFirstType").Value = 1
            Else
                Me.Item("SwapFirstType").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same 0/1 mapping as SwapFirstType: zero is False, anything else is True, and sets write 1 or
    ''' 0.
    ''' </summary>
    Public Property FactoryAssembledVRCleats() As Boolean
        Get
            If Me.Item("FactoryAssembledVRCleats").Value = 0 Then
                FactoryAssembledVRCleats = False
            Else
                FactoryAssembledVRCleats = True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me.Item("FactoryAssembledVRCleats").Value = 1
            Else
                Me.Item("FactoryAssembledVRCleats").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same 0/1 mapping. A missing-looking value of 0 means the support hanger is off.
    ''' </summary>
    Public Property SideRailSupportHanger() As Boolean
        Get
            If Me.Item("SideRailSupportHanger").Value = 0 Then
                SideRailSupportHanger = False
            Else
                SideRailSupportHanger = True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me.Item("SideRailSupportHanger").Value = 1
            Else
                Me.Item("SideRailSupportHanger").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same 0/1 mapping for the eaves brace cleat. It is read independently of the cleat hand flag,
    ''' EavesBraceCleatChangeHand.
    ''' </summary>
    Public Property EavesBraceCleat() As Boolean
        Get
            If Me.Item("EavesBraceCleat").Value = 0 Then
                EavesBraceCleat = False
            Else
                EavesBraceCleat = True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me.Item("EavesBraceCleat").Value = 1
            Else
                Me.Item("EavesBraceCleat").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same 0/1 mapping. This stored option is distinct from the m_IsBottomCSK and m_IsTopCSK
    ''' fields, which are plain members and not items.
    ''' </summary>
    Public Property CounterSunkBolts() As Boolean
        Get
            If Me.Item("CounterSunkBolts").Value = 0 Then
                CounterSunkBolts = False
            Else
                CounterSunkBolts = True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me.Item("CounterSunkBolts").Value = 1
            Else
                Me.Item("CounterSunkBolts").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same 0/1 mapping for the cleat hand. Zero keeps the default hand, and any non-zero value
    ''' reads True.
    ''' </summary>
    Public Property EavesBraceCleatChangeHand() As Boolean
        Get
            If Me.Item("EavesBraceCleatChangeHand").Value = 0 Then
                EavesBraceCleatChangeHand = False
            Else
                EavesBraceCleatChangeHand = True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me.Item("EavesBraceCleatChangeHand").Value = 1
            Else
                Me.Item("EavesBraceCleatChangeHand").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' The property and its item key both keep the spelling DiagonalBraceUseDesingRule. Both
    ''' spellings must change together, or the property will read a different item.
    ''' </summary>
    Public Property DiagonalBraceUseDesingRule() As Boolean

        Get
            If Me.Item("DiagonalBraceUseDesingRule").Value = 0 Then
                DiagonalBraceUseDesingRule = False
            Else
                DiagonalBraceUseDesingRule = True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me.Item("DiagonalBraceUseDesingRule").Value = 1
            Else
                Me.Item("DiagonalBraceUseDesingRule").Value = 0
            End If
        End Set
    End Property


    ''' <summary>
    ''' The rail levels are held as one string. This wrapper applies no parsing or validation.
    ''' </summary>
    Public Property DiagonalBraceRailLevels() As String
        Get
            DiagonalBraceRailLevels = Me.Item("DiagonalBraceRailLevels").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceRailLevels").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The Left and Right groups of diagonal brace fixing values are stored as fully separate
    ''' items. Changing one side leaves the other side untouched.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingLeft() As String
        Get
            SideDiagonalBraceTopFixingLeft = Me.Item("SideDiagonalBraceTopFixingLeft").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SideDiagonalBraceTopFixingLeft").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' A numeric Double item. The getter converts the stored value to Double, so a value that
    ''' cannot be converted fails at read time.
    ''' </summary>
    Public Property SideDiagonalBraceBoltPositionXLeft() As Double
        Get
            SideDiagonalBraceBoltPositionXLeft = Me.Item("SideDiagonalBraceBoltPositionXLeft").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("SideDiagonalBraceBoltPositionXLeft").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting-out X for the left brace, stored as its own Double item.
    ''' </summary>
    Public Property SideDiagonalBraceSettingOutXLeft() As Double
        Get
            SideDiagonalBraceSettingOutXLeft = Me.Item("SideDiagonalBraceSettingOutXLeft").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("SideDiagonalBraceSettingOutXLeft").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting-out Y for the left brace. It pairs with the X value above but is stored separately.
    ''' </summary>
    Public Property SideDiagonalBraceSettingOutYLeft() As Double
        Get
            SideDiagonalBraceSettingOutYLeft = Me.Item("SideDiagonalBraceSettingOutYLeft").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("SideDiagonalBraceSettingOutYLeft").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' This flag, like IsHDSDTB, stores the Boolean directly and does not use 0/1. Setting it does
    ''' not copy the Left values to the Right items; those keep their own stored values.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingEqualBothSides() As Boolean
        Get
            ' The value is returned through implicit conversion of the stored item to Boolean.
            SideDiagonalBraceTopFixingEqualBothSides = Me.Item("SideDiagonalBraceTopFixingEqualBothSides").Value
        End Get
        Set(ByVal Value As Boolean)
            Me.Item("SideDiagonalBraceTopFixingEqualBothSides").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' The right-hand counterpart of SideDiagonalBraceTopFixingLeft. It is read and written only
    ''' through its own key.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingRight() As String
        Get
            SideDiagonalBraceTopFixingRight = Me.Item("SideDiagonalBraceTopFixingRight").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SideDiagonalBraceTopFixingRight").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Bolt position X for the right brace, converted to Double in the same way as the left one.
    ''' </summary>
    Public Property SideDiagonalBraceBoltPositionXRight() As Double
        Get
            SideDiagonalBraceBoltPositionXRight = Me.Item("SideDiagonalBraceBoltPositionXRight").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("SideDiagonalBraceBoltPositionXRight").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting-out X for the right brace, held independently of the left value.
    ''' </summary>
    Public Property SideDiagonalBraceSettingOutXRight() As Double
        Get
            SideDiagonalBraceSettingOutXRight = Me.Item("SideDiagonalBraceSettingOutXRight").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("SideDiagonalBraceSettingOutXRight").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting-out Y for the right brace. It completes the right-hand set of four items.
    ''' </summary>
    Public Property SideDiagonalBraceSettingOutYRight() As Double
        Get
            SideDiagonalBraceSettingOutYRight = Me.Item("SideDiagonalBraceSettingOutYRight").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("SideDiagonalBraceSettingOutYRight").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Min and max brace angles are two independent Double items. Nothing here makes sure the
    ''' minimum stays at or below the maximum.
    ''' </summary>
    Public Property MinAngleOfDiagonalBrace() As Double
        Get
            MinAngleOfDiagonalBrace = Me.Item("MinAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("MinAngleOfDiagonalBrace").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Upper angle limit, stored as given with no range check.
    ''' </summary>
    Public Property MaxAngleOfDiagonalBrace() As Double
        Get
            MaxAngleOfDiagonalBrace = Me.Item("MaxAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("MaxAngleOfDiagonalBrace").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Free-text lot or phase value, stored and returned as a string.
    ''' </summary>
    Public Property LotOrPhase() As String
        Get
            LotOrPhase = Me.Item("LotOrPhase").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("LotOrPhase").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' A direct Boolean item, in the same storage style as IsHDSDTB and not the 0/1 style.
    ''' </summary>
    Public Property IsCSection() As Boolean
        Get
            IsCSection = Me.Item("IsCSection").Value
        End Get
        Set(ByVal Value As Boolean)
            Me.Item("IsCSection").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The SRS group has seven string items: material, coating, name, commodity, model role name,
    ''' prefix and others. They follow the same naming pattern as the tubular strut, PCR, PCS,
    ''' vertical rail and heavy-duty strut groups below.
    ''' </summary>
    Public Property SRSMaterial() As String
        Get
            SRSMaterial = Me.Item("SRSMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SRSMaterial").Value = Value
        End Set
    End Property


    Public Property SRSCoating() As String
        Get
            SRSCoating = Me.Item("SRSCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SRSCoating").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Name for the SRS part, held as a separate item from the SRS material and coating.
    ''' </summary>
    Public Property SRSName() As String
        Get
            SRSName = Me.Item("SRSName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SRSName").Value = Value
        End Set
    End Property


    Public Property SRSCommodity() As String
        Get
            SRSCommodity = Me.Item("SRSCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SRSCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Model role name kept as a plain string item. It is not tied to the m_SRSRole field declared
    ''' above.
    ''' </summary>
    Public Property SRSModelRoleName() As String
        Get
            SRSModelRoleName = Me.Item("SRSModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SRSModelRoleName").Value = Value
        End Set
    End Property

    Public Property SRSPrefix() As String
        Get
            SRSPrefix = Me.Item("SRSPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SRSPrefix").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Catch-all text for the SRS group, stored without any interpretation.
    ''' </summary>
    Public Property SRSOthers() As String
        Get
            SRSOthers = Me.Item("SRSOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("SRSOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The tubular strut group uses the same seven-item layout as the SRS group, with keys
    ''' beginning TubularStrut.
    ''' </summary>
    Public Property TubularStrutMaterial() As String
        Get
            TubularStrutMaterial = Me.Item("TubularStrutMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TubularStrutMaterial").Value = Value
        End Set
    End Property

    Public Property TubularStrutCoating() As String
        Get
            TubularStrutCoating = Me.Item("TubularStrutCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TubularStrutCoating").Value = Value
        End Set
    End Property

    Public Property TubularStrutName() As String
        Get
            TubularStrutName = Me.Item("TubularStrutName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TubularStrutName").Value = Value
        End Set
    End Property

    Public Property TubularStrutCommodity() As String
        Get
            TubularStrutCommodity = Me.Item("TubularStrutCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TubularStrutCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Model role name for the tubular strut, stored as text only.
    ''' </summary>
    Public Property TubularStrutModelRoleName() As String
        Get
            TubularStrutModelRoleName = Me.Item("TubularStrutModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TubularStrutModelRoleName").Value = Value
        End Set
    End Property

    Public Property TubularStrutPrefix() As String
        Get
            TubularStrutPrefix = Me.Item("TubularStrutPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TubularStrutPrefix").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Free text for the tubular strut group.
    ''' </summary>
    Public Property TubularStrutOthers() As String
        Get
            TubularStrutOthers = Me.Item("TubularStrutOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TubularStrutOthers").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' The PCR group has the same seven items with the PCR prefix. These items are separate from
    ''' VerticalRailPCRSection and from the IsPCRdrawn flag.
    ''' </summary>
    Public Property PCRMaterial() As String
        Get
            PCRMaterial = Me.Item("PCRMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCRMaterial").Value = Value
        End Set
    End Property


    Public Property PCRCoating() As String
        Get
            PCRCoating = Me.Item("PCRCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCRCoating").Value = Value
        End Set
    End Property


    Public Property PCRName() As String
        Get
            PCRName = Me.Item("PCRName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCRName").Value = Value
        End Set
    End Property


    Public Property PCRCommodity() As String
        Get
            PCRCommodity = Me.Item("PCRCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCRCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' PCR model role name, stored as text independently of the m_PCRRole field.
    ''' </summary>
    Public Property PCRModelRoleName() As String
        Get
            PCRModelRoleName = Me.Item("PCRModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCRModelRoleName").Value = Value
        End Set
    End Property


    Public Property PCRPrefix() As String
        Get
            PCRPrefix = Me.Item("PCRPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCRPrefix").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Free text for the PCR group.
    ''' </summary>
    Public Property PCROthers() As String
        Get
            PCROthers = Me.Item("PCROthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCROthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The PCS group repeats the seven-item pattern under keys beginning PCS.
    ''' </summary>
    Public Property PCSMaterial() As String
        Get
            PCSMaterial = Me.Item("PCSMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCSMaterial").Value = Value
        End Set
    End Property


    Public Property PCSCoating() As String
        Get
            PCSCoating = Me.Item("PCSCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCSCoating").Value = Value
        End Set
    End Property


    Public Property PCSName() As String
        Get
            PCSName = Me.Item("PCSName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCSName").Value = Value
        End Set
    End Property


    Public Property PCSCommodity() As String
        Get
            PCSCommodity = Me.Item("PCSCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCSCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' PCS model role name, stored as text only.
    ''' </summary>
    Public Property PCSModelRoleName() As String
        Get
            PCSModelRoleName = Me.Item("PCSModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCSModelRoleName").Value = Value
        End Set
    End Property


    Public Property PCSPrefix() As String
        Get
            PCSPrefix = Me.Item("PCSPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCSPrefix").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Free text for the PCS group.
    ''' </summary>
    Public Property PCSOthers() As String
        Get
            PCSOthers = Me.Item("PCSOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("PCSOthers").Value = Value
        End Set
    End Property



    ''' <summary>
    ''' The vertical rail group follows the same seven-item pattern, keyed by VerticalRail plus the
    ''' field name.
    ''' </summary>
    Public Property VerticalRailMaterial() As String
        Get
            VerticalRailMaterial = Me.Item("VerticalRailMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailMaterial").Value = Value
        End Set
    End Property


    Public Property VerticalRailCoating() As String
        Get
            VerticalRailCoating = Me.Item("VerticalRailCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailCoating").Value = Value
        End Set
    End Property


    Public Property VerticalRailName() As String
        Get
            VerticalRailName = Me.Item("VerticalRailName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailName").Value = Value
        End Set
    End Property


    Public Property VerticalRailCommodity() As String
        Get
            VerticalRailCommodity = Me.Item("VerticalRailCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Vertical rail model role name, kept as text.
    ''' </summary>
    Public Property VerticalRailModelRoleName() As String
        Get
            VerticalRailModelRoleName = Me.Item("VerticalRailModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailModelRoleName").Value = Value
        End Set
    End Property


    Public Property VerticalRailPrefix() As String
        Get
            VerticalRailPrefix = Me.Item("VerticalRailPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailPrefix").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Free text for the vertical rail group.
    ''' </summary>
    Public Property VerticalRailOthers() As String
        Get
            VerticalRailOthers = Me.Item("VerticalRailOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailOthers").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' The heavy-duty strut group again has material, coating, name, commodity, model role name,
    ''' prefix and others.
    ''' </summary>
    Public Property HeavyDutyStrutMaterial() As String
        Get
            HeavyDutyStrutMaterial = Me.Item("HeavyDutyStrutMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("HeavyDutyStrutMaterial").Value = Value
        End Set
    End Property


    Public Property HeavyDutyStrutCoating() As String
        Get
            HeavyDutyStrutCoating = Me.Item("HeavyDutyStrutCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("HeavyDutyStrutCoating").Value = Value
        End Set
    End Property


    Public Property HeavyDutyStrutName() As String
        Get
            HeavyDutyStrutName = Me.Item("HeavyDutyStrutName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("HeavyDutyStrutName").Value = Value
        End Set
    End Property


    Public Property HeavyDutyStrutCommodity() As String
        Get
            HeavyDutyStrutCommodity = Me.Item("HeavyDutyStrutCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("HeavyDutyStrutCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Heavy-duty strut model role name, kept as text.
    ''' </summary>
    Public Property HeavyDutyStrutModelRoleName() As String
        Get
            HeavyDutyStrutModelRoleName = Me.Item("HeavyDutyStrutModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("HeavyDutyStrutModelRoleName").Value = Value
        End Set
    End Property


    Public Property HeavyDutyStrutPrefix() As String
        Get
            HeavyDutyStrutPrefix = Me.Item("HeavyDutyStrutPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("HeavyDutyStrutPrefix").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Free text for the heavy-duty strut group.
    ''' </summary>
    Public Property HeavyDutyStrutOthers() As String
        Get
            HeavyDutyStrutOthers = Me.Item("HeavyDutyStrutOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("HeavyDutyStrutOthers").Value = Value
        End Set
    End Property




    ''' <summary>
    ''' Unlike every other group, the diagonal brace item keys end in "(DB)". The stored key
    ''' therefore differs from the property name, and both must be kept in mind when adding or
    ''' renaming members.
    ''' </summary>
    Public Property DiagonalBraceMaterial() As String
        Get
            ' The key used here is "DiagonalBraceMaterial(DB)", not "DiagonalBraceMaterial".
            ' Reading the plain name would address a different item.
            DiagonalBraceMaterial = Me.Item("DiagonalBraceMaterial(DB)").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceMaterial(DB)").Value = Value
        End Set
    End Property


    Public Property DiagonalBraceCoating() As String
        Get
            DiagonalBraceCoating = Me.Item("DiagonalBraceCoating(DB)").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceCoating(DB)").Value = Value
        End Set
    End Property


    Public Property DiagonalBraceName() As String
        Get
            DiagonalBraceName = Me.Item("DiagonalBraceName(DB)").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceName(DB)").Value = Value
        End Set
    End Property


    Public Property DiagonalBraceCommodity() As String
        Get
            DiagonalBraceCommodity = Me.Item("DiagonalBraceCommodity(DB)").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceCommodity(DB)").Value = Value
        End Set
    End Property

    Public Property DiagonalBraceModelRoleName() As String
        Get
            DiagonalBraceModelRoleName = Me.Item("DiagonalBraceModelRoleName(DB)").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceModelRoleName(DB)").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' A prefix item in the "(DB)" key style, like the rest of this group.
    ''' </summary>
    Public Property DiagonalBracePrefix() As String
        Get
            DiagonalBracePrefix = Me.Item("DiagonalBracePrefix(DB)").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBracePrefix(DB)").Value = Value
        End Set
    End Property


    Public Property DiagonalBraceOthers() As String
        Get
            DiagonalBraceOthers = Me.Item("DiagonalBraceOthers(DB)").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceOthers(DB)").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' The end cleat keys have no "(DB)" suffix. This group has six items and no prefix item.
    ''' </summary>
    Public Property DiagonalBraceEndCleatMaterial() As String
        Get
            DiagonalBraceEndCleatMaterial = Me.Item("DiagonalBraceEndCleatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceEndCleatMaterial").Value = Value
        End Set
    End Property


    Public Property DiagonalBraceEndCleatCoating() As String
        Get
            DiagonalBraceEndCleatCoating = Me.Item("DiagonalBraceEndCleatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceEndCleatCoating").Value = Value
        End Set
    End Property


    Public Property DiagonalBraceEndCleatName() As String
        Get
            DiagonalBraceEndCleatName = Me.Item("DiagonalBraceEndCleatName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceEndCleatName").Value = Value
        End Set
    End Property


    Public Property DiagonalBraceEndCleatCommodity() As String
        Get
            DiagonalBraceEndCleatCommodity = Me.Item("DiagonalBraceEndCleatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceEndCleatCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' End cleat model role name, held as text only, apart from the m_DBEndCleatRole field.
    ''' </summary>
    Public Property DiagonalBraceEndCleatModelRoleName() As String
        Get
            DiagonalBraceEndCleatModelRoleName = Me.Item("DiagonalBraceEndCleatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceEndCleatModelRoleName").Value = Value
        End Set
    End Property


    Public Property DiagonalBraceEndCleatOthers() As String
        Get
            DiagonalBraceEndCleatOthers = Me.Item("DiagonalBraceEndCleatOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("DiagonalBraceEndCleatOthers").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' The eaves stiffener cleat group has the same six items as the end cleat group, also without
    ''' a prefix item. Its keys match the property names exactly.
    ''' </summary>
    Public Property EavesStiffenerCleatMaterial() As String
        Get
            EavesStiffenerCleatMaterial = Me.Item("EavesStiffenerCleatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("EavesStiffenerCleatMaterial").Value = Value
        End Set
    End Property


    Public Property EavesStiffenerCleatCoating() As String
        Get
            EavesStiffenerCleatCoating = Me.Item("EavesStiffenerCleatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("EavesStiffenerCleatCoating").Value = Value
        End Set
    End Property


    Public Property EavesStiffenerCleatName() As String
        Get
            EavesStiffenerCleatName = Me.Item("EavesStiffenerCleatName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("EavesStiffenerCleatName").Value = Value
        End Set
    End Property


    Public Property EavesStiffenerCleatCommodity() As String
        Get
            EavesStiffenerCleatCommodity = Me.Item("EavesStiffenerCleatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("EavesStiffenerCleatCommodity").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Model role name for the eaves stiffener cleat, stored as text independently of the
    ''' m_EavesStiffenerCleatRole field.
    ''' </summary>
    Public Property EavesStiffenerCleatModelRoleName() As String
        Get
            EavesStiffenerCleatModelRoleName = Me.Item("EavesStiffenerCleatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("EavesStiffenerCleatModelRoleName").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' This is the last item of the region. Its key matches the property name exactly, like the
    ''' rest of the eaves stiffener group.
    ''' </summary>
    Public Property EavesStiffenerCleatOthers() As String
        Get
            EavesStiffenerCleatOthers = Me.Item("EavesStiffenerCleatOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("EavesStiffenerCleatOthers").Value = Value
        End Set
    End Property

#End Region

End Class
