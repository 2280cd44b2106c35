' Defines a COM-visible roof anti-sag joint on top of RoofAntiSagBase1, and keeps all of its
' settings as named entries in the inherited JointProperties collection rather than in fields. The
' constructor sets the base identity values and table names, then calls SupplyProperties to
' register the sag bar, eaves brace, cleat and diagonal brace entries. After that it registers the
' angle strut, eaves strut and packing plate entries and fills the eaves brace cleat list. Each
' public property afterwards reads or writes one entry by its string key, so a key must be
' registered before its property is touched. Query sets the roof system type on the base and then
' hands control to the base Query.
Imports System.Runtime.InteropServices
Imports ASBaseLibrary

<ComClass(TalvedexRoofAntiSag.ClassId, TalvedexRoofAntiSag.InterfaceId, TalvedexRoofAntiSag.EventsId)> _
Partial Public Class TalvedexRoofAntiSag
    Inherits RoofAntiSagBase1

#Region "COM GUIDs"
    ''' <summary>
    ''' These are declared Const because attribute arguments must be compile-time constants, which
    ''' lets the ComClass attribute reference them.
    ''' </summary>
    Public Const ClassId As String = "b3840c43-ad24-4371-b4c3-ea7189a8e77d"
    Public Const InterfaceId As String = "53dbec0c-9bf0-47df-9629-41d16241e911"
    Public Const EventsId As String = "7eecb4e8-d934-4ccf-b3cd-44740cc114a7"
#End Region

    ''' <summary>
    ''' The base constructor runs first and the class-specific values come after it.
    ''' SupplyProperties and the later Add calls both write into the same JointProperties
    ''' collection.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Version, ApplicationPrompt and ManufacturerName are assigned straight to inherited
        ' members with no checks, so the base class decides how each is used.
        Version = 5

        ApplicationPrompt = 83945

        ManufacturerName = "Talvedex"

        ' Defaults and templates are looked up under two separate table names, so renaming one
        ' table means changing only its own assignment.
        DefaultsTableName = "UK2_DFT_TalvedexCRAccessories"
        TemplateTableName = "UK2_TPT_TalvedexRoofAntiSag"

        Me.AllowSelectingMixedSections = False

        ' An empty string is assigned explicitly, so this replaces any hint the base constructor
        ' set before this line.
        Me.ReferenceProfileHint = ""

        ' This is called explicitly so that the overriding SupplyProperties, which runs the base
        ' version first, registers its entries before the angle strut, eaves strut and packing
        ' plate entries are added below.
        SupplyProperties()

        ' These are plain assignments to inherited flags: both eaves stiffener selections are
        ' marked required and the cantilever flag is set False.
        Me.IsLowerEavesStiffenerSelectionRequired = True
        Me.IsUpperEavesStiffenerSelectionRequired = True
        IsCantileverRoofConditionTobeChange = False

        With Me.JointProperties
            ' This entry starts at the integer 1, which EavesBeamCSKbolt reads as True. Like the
            ' first four entries in SupplyProperties, it passes Nothing and two trailing True
            ' arguments.
            .Add("EavesBraceCSKBolt", 1, ePersistency.ePersistent_No, 1, Nothing, True, True)
            'material 
            .Add("AngleStrutMaterial", "ColdRolled", , 4)
            ' Every angle strut entry passes 4 as the fourth argument, while the eaves strut and
            ' packing plate role names pass 1. The Add method of JointProperties gives that
            ' argument its meaning.
            .Add("AngleStrutCoating", "Galvanised", , 4)
            .Add("AngleStrutName", "", , 4)
            .Add("AngleStrutCommodity", "", , 4)
            ' The model role name is the only angle strut entry that passes ePersistent_No
            ' explicitly. The other entries leave persistency to the Add method's default.
            .Add("AngleStrutModelRoleName", "Cold_Rolled_Strut", ePersistency.ePersistent_No, 4)
            .Add("AngleStrutPrefix", "RF", , 4)
            .Add("AngleStrutOthers", "", , 4)

            ' Only the material, coating, role name and prefix get explicit defaults here. The
            ' Name, Commodity and Others entries pass just a key, so all their other arguments
            ' fall to the Add method's optional defaults.
            .Add("EavesStrutMaterial", "ColdRolled")
            .Add("EavesStrutCoating", "Galvanised")
            .Add("EavesStrutName")
            .Add("EavesStrutCommodity")
            .Add("EavesStrutModelRoleName", "Cold_Rolled_Strut", ePersistency.ePersistent_No, 1)
            ' The default ER is the same as the EavesBracePrefix default registered in
            ' SupplyProperties, so eaves struts and eaves braces start with the same prefix.
            .Add("EavesStrutPrefix", "ER")
            .Add("EavesStrutOthers")

            ' The packing plate group follows the eaves strut group but registers no prefix entry,
            ' and no packing plate prefix property exists further down.
            .Add("PackingPlateMaterial", "ColdRolled")
            .Add("PackingPlateCoating", "Galvanised")
            .Add("PackingPlateName")
            .Add("PackingPlateCommodity")
            ' Cold_Rolled_Strut is the same role default used for angle struts, eaves struts and
            ' eaves braces.
            .Add("PackingPlateModelRoleName", "Cold_Rolled_Strut", ePersistency.ePersistent_No, 1)
            .Add("PackingPlateOthers")


        End With

        ' ReDim with an upper bound of 3 creates four slots, indexes 0 to 3, and the next four
        ' lines fill them. Adding a fifth cleat needs the bound raised to 4, or the assignment to
        ' index 4 throws IndexOutOfRangeException.
        ReDim m_EavesBraceCleats(3)
        m_EavesBraceCleats(0) = "MET EBC170"
        m_EavesBraceCleats(1) = "MET EBC230"
        m_EavesBraceCleats(2) = "MET EBC270"
        m_EavesBraceCleats(3) = "MET EBC330"
    End Sub

    ''' <summary>
    ''' MyBase.SupplyProperties runs first so the base entries exist. This override then adds this
    ''' joint's sag bar, brace and cleat entries to the same collection.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()

        MyBase.SupplyProperties()

        With Me.JointProperties
            ' The first four entries pass ePersistent_No, 1, Nothing and two True flags.
            ' DiagonalBraceUseDesingRule holds 1 or 0, and DiagonaBraceDesingRule exposes it as a
            ' Boolean.
            .Add("SagBarType", "Springfix", ePersistency.ePersistent_No, 1, Nothing, True, True)
            .Add("RoofCladdingType", "Restrained", ePersistency.ePersistent_No, 1, Nothing, True, True)
            .Add("DiagonalBraceUseDesingRule", 1, ePersistency.ePersistent_No, 1, Nothing, True, True)
            ' The purlin levels default to an empty string, and DiagonalBracePurlinLevels passes
            ' the text through without parsing it.
            .Add("DiagonalBracePurlinLevels", "", ePersistency.ePersistent_No, 1, Nothing, True, True)

            ' The two angle limits are stored as Double defaults of 27.5 and 47.5. They are
            ' separate entries, so changing one leaves the other unchanged.
            .Add("MinAngleOfDiagonalBrace", 27.5)
            .Add("MaxAngleOfDiagonalBrace", 47.5)


            ' LotOrPhase is the only entry here that passes 3 as the fourth argument.
            .Add("LotOrPhase", "", ePersistency.ePersistent_No, 3)

            ' From here on, each component gets Material, Coating, Name, Commodity, ModelRoleName
            ' and Others entries, and sag bars, eaves braces and diagonal braces also get a
            ' Prefix. Material and coating default to ColdRolled and Galvanised throughout.
            .Add("SagBarMaterial", "ColdRolled")
            .Add("SagBarCoating", "Galvanised")
            .Add("SagBarName")
            .Add("SagBarCommodity")
            ' The sag bar role default Cold_Rolled_Tie differs from the strut, accessory and
            ' diagonal tie role defaults used for the other components.
            .Add("SagBarModelRoleName", "Cold_Rolled_Tie", ePersistency.ePersistent_No, 1)
            .Add("SagBarPrefix", "SG")

            .Add("SagBarOthers")

            .Add("EavesBraceMaterial", "ColdRolled")
            .Add("EavesBraceCoating", "Galvanised")
            .Add("EavesBraceName")
            .Add("EavesBraceCommodity")
            .Add("EavesBraceModelRoleName", "Cold_Rolled_Strut", ePersistency.ePersistent_No, 1)
            .Add("EavesBracePrefix", "ER")
            .Add("EavesBraceOthers")


            ' Eaves brace cleats and strut end cleats register no prefix, and their role default
            ' is Cold_Rolled_Acc.
            .Add("EavesBraceCleatMaterial", "ColdRolled")
            .Add("EavesBraceCleatCoating", "Galvanised")
            .Add("EavesBraceCleatName")
            .Add("EavesBraceCleatCommodity")
            .Add("EavesBraceCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.ePersistent_No, 1)

            .Add("EavesBraceCleatOthers")

            .Add("StrutEndCleatMaterial", "ColdRolled")
            .Add("StrutEndCleatCoating", "Galvanised")
            .Add("StrutEndCleatName")
            .Add("StrutEndCleatCommodity")
            .Add("StrutEndCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.ePersistent_No, 1)

            .Add("StrutEndCleatOthers")


            .Add("DiagonalBraceMaterial", "ColdRolled")
            .Add("DiagonalBraceCoating", "Galvanised")
            .Add("DiagonalBraceName")
            .Add("DiagonalBraceCommodity")
            ' The diagonal brace has its own role default, Cold_Rolled_Diag_Tie, and its prefix
            ' defaults to DB.
            .Add("DiagonalBraceModelRoleName", "Cold_Rolled_Diag_Tie", ePersistency.ePersistent_No, 1)
            .Add("DiagonalBracePrefix", "DB")
            .Add("DiagonalBraceOthers")

        End With




    End Sub

#Region " ANTI SAG SPECIFIC INTERFACE "

    ''' <summary>
    ''' Each property in this region is a thin wrapper: the getter returns Me(key).Value and the
    ''' setter assigns it, with no validation or caching. A read therefore returns whatever the
    ''' collection holds at that moment, and an unregistered key fails at the indexer.
    ''' </summary>
    Public Property SagbarType() As String
        Get

            Return Me("SagBarType").Value
        End Get
        Set(ByVal value As String)

            Me("SagBarType").Value = value

        End Set
    End Property

    ''' <summary>
    ''' The property name and the key differ here: CladdingType reads and writes the
    ''' RoofCladdingType entry.
    ''' </summary>
    Public Property CladdingType() As String
        Get

            Return Me("RoofCladdingType").Value
        End Get
        Set(ByVal value As String)

            Me("RoofCladdingType").Value = value

        End Set
    End Property

    ''' <summary>
    ''' The value is stored as an integer. The getter returns True only when it equals 1, so a
    ''' stored 0 or 2 reads as False. The setter writes only 1 or 0.
    ''' </summary>
    Public Property DiagonaBraceDesingRule() As Boolean
        Get

            If (Me("DiagonalBraceUseDesingRule").Value = 1) Then

                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)

            If value Then
                Me("DiagonalBraceUseDesingRule").Value = 1
            Else
                Me("DiagonalBraceUseDesingRule").Value = 0
            End If

        End Set
    End Property

    Public Property DiagonalBracePurlinLevels() As String
        Get

            Return Me("DiagonalBracePurlinLevels").Value
        End Get
        Set(ByVal value As String)

            Me("DiagonalBracePurlinLevels").Value = value

        End Set
    End Property


    ''' <summary>
    ''' LotOrPhase starts as an empty string and is stored and returned unchanged.
    ''' </summary>
    Public Property LotOrPhase() As String
        Get

            Return Me("LotOrPhase").Value
        End Get
        Set(ByVal value As String)

            Me("LotOrPhase").Value = value

        End Set
    End Property

    ''' <summary>
    ''' The stored Value is converted to Double on read, so the entry must hold something
    ''' convertible, such as the default 27.5.
    ''' </summary>
    Public Property MinimumDiagonalBraceAngle() As Double
        Get

            Return Me("MinAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal value As Double)

            Me("MinAngleOfDiagonalBrace").Value = value

        End Set
    End Property

    ''' <summary>
    ''' This reads the MaxAngleOfDiagonalBrace entry, whose default is 47.5, and the setter stores
    ''' any Double it is given.
    ''' </summary>
    Public Property MaximumDiagonalBraceAngle() As Double
        Get

            Return Me("MaxAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal value As Double)

            Me("MaxAngleOfDiagonalBrace").Value = value

        End Set
    End Property

    Public Property SagbarMaterial() As String
        Get

            Return Me("SagBarMaterial").Value
        End Get
        Set(ByVal value As String)

            Me("SagBarMaterial").Value = value

        End Set
    End Property

    Public Property SagbarCoating() As String
        Get

            Return Me("SagBarCoating").Value
        End Get
        Set(ByVal value As String)

            Me("SagBarCoating").Value = value

        End Set
    End Property

    Public Property SagbarName() As String
        Get
            Return Me("SagBarName").Value
        End Get
        Set(ByVal value As String)

            Me("SagBarName").Value = value

        End Set
    End Property

    Public Property SagbarCommodity() As String
        Get
            Return Me("SagBarCommodity").Value
        End Get
        Set(ByVal value As String)

            Me("SagBarCommodity").Value = value

        End Set
    End Property

    Public Property SagbarPrefix() As String
        Get

            Return Me("SagBarPrefix").Value
        End Get
        Set(ByVal value As String)

            Me("SagBarPrefix").Value = value

        End Set
    End Property


    ''' <summary>
    ''' SagbarRoleName maps to the SagBarModelRoleName key, so renaming either side means keeping
    ''' this mapping in step.
    ''' </summary>
    Public Property SagbarRoleName() As String
        Get

            Return Me("SagBarModelRoleName").Value
        End Get
        Set(ByVal value As String)

            Me("SagBarModelRoleName").Value = value

        End Set
    End Property

    Public Property SagbarOthers() As String
        Get
            Return Me("SagBarOthers").Value
        End Get
        Set(ByVal value As String)

            Me("SagBarOthers").Value = value

        End Set
    End Property


    ''' <summary>
    ''' The eaves brace properties map directly onto EavesBrace* keys, and only the role name
    ''' property drops Model from its name.
    ''' </summary>
    Public Property EavesBraceMaterial() As String
        Get
            Return Me("EavesBraceMaterial").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceMaterial").Value = value

        End Set
    End Property

    Public Property EavesBraceCoating() As String
        Get
            Return Me("EavesBraceCoating").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceCoating").Value = value

        End Set
    End Property

    Public Property EavesBraceName() As String
        Get

            Return Me("EavesBraceName").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceName").Value = value

        End Set
    End Property

    Public Property EavesBraceCommodity() As String
        Get
            Return Me("EavesBraceCommodity").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceCommodity").Value = value

        End Set
    End Property

    Public Property EavesBracePrefix() As String
        Get

            Return Me("EavesBracePrefix").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBracePrefix").Value = value

        End Set
    End Property

    ''' <summary>
    ''' This returns the Cold_Rolled_Strut default until a caller assigns a different role name.
    ''' </summary>
    Public Property EavesBraceRoleName() As String
        Get

            Return Me("EavesBraceModelRoleName").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceModelRoleName").Value = value

        End Set
    End Property

    Public Property EavesBraceOthers() As String
        Get
            Return Me("EavesBraceOthers").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceOthers").Value = value

        End Set
    End Property


    ''' <summary>
    ''' The eaves brace cleat properties have no Prefix member, which matches the missing cleat
    ''' prefix entry in SupplyProperties.
    ''' </summary>
    Public Property EavesBraceCleatMaterial() As String
        Get
            Return Me("EavesBraceCleatMaterial").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceCleatMaterial").Value = value

        End Set
    End Property

    Public Property EavesBraceCleatCoating() As String
        Get
            Return Me("EavesBraceCleatCoating").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceCleatCoating").Value = value

        End Set
    End Property

    Public Property EavesBraceCleatName() As String
        Get
            Return Me("EavesBraceCleatName").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceCleatName").Value = value

        End Set
    End Property

    Public Property EavesBraceCleatCommodity() As String
        Get
            Return Me("EavesBraceCleatCommodity").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceCleatCommodity").Value = value

        End Set
    End Property



    ''' <summary>
    ''' This maps to EavesBraceCleatModelRoleName, whose default is Cold_Rolled_Acc.
    ''' </summary>
    Public Property EavesBraceCleatRoleName() As String
        Get

            Return Me("EavesBraceCleatModelRoleName").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceCleatModelRoleName").Value = value

        End Set
    End Property

    Public Property EavesBraceCleatOthers() As String
        Get
            Return Me("EavesBraceCleatOthers").Value
        End Get
        Set(ByVal value As String)

            Me("EavesBraceCleatOthers").Value = value

        End Set
    End Property


    ''' <summary>
    ''' The strut end cleat properties follow the same pattern as the eaves brace cleat ones and
    ''' likewise have no prefix.
    ''' </summary>
    Public Property StrutEndCleatMaterial() As String
        Get
            Return Me("StrutEndCleatMaterial").Value
        End Get
        Set(ByVal value As String)

            Me("StrutEndCleatMaterial").Value = value

        End Set
    End Property

    Public Property StrutEndCleatCoating() As String
        Get
            Return Me("StrutEndCleatCoating").Value
        End Get
        Set(ByVal value As String)

            Me("StrutEndCleatCoating").Value = value

        End Set
    End Property

    Public Property StrutEndCleatName() As String
        Get

            Return Me("StrutEndCleatName").Value
        End Get
        Set(ByVal value As String)

            Me("StrutEndCleatName").Value = value

        End Set
    End Property

    Public Property StrutEndCleatCommodity() As String
        Get

            Return Me("StrutEndCleatCommodity").Value
        End Get
        Set(ByVal value As String)

            Me("StrutEndCleatCommodity").Value = value

        End Set
    End Property

    Public Property StrutEndCleatRoleName() As String
        Get

            Return Me("StrutEndCleatModelRoleName").Value
        End Get
        Set(ByVal value As String)

            Me("StrutEndCleatModelRoleName").Value = value

        End Set
    End Property

    Public Property StrutEndCleatOthers() As String
        Get
            Return Me("StrutEndCleatOthers").Value
        End Get
        Set(ByVal value As String)

            Me("StrutEndCleatOthers").Value = value

        End Set
    End Property


    ''' <summary>
    ''' The diagonal brace properties read entries registered in SupplyProperties, including the DB
    ''' prefix exposed by DiagonalBracePrefix.
    ''' </summary>
    Public Property DiagonalBraceMaterial() As String
        Get
            Return Me("DiagonalBraceMaterial").Value
        End Get
        Set(ByVal value As String)

            Me("DiagonalBraceMaterial").Value = value

        End Set
    End Property

    Public Property DiagonalBraceCoating() As String
        Get
            Return Me("DiagonalBraceCoating").Value
        End Get
        Set(ByVal value As String)

            Me("DiagonalBraceCoating").Value = value

        End Set
    End Property

    Public Property DiagonalBraceName() As String
        Get
            Return Me("DiagonalBraceName").Value
        End Get
        Set(ByVal value As String)

            Me("DiagonalBraceName").Value = value

        End Set
    End Property

    Public Property DiagonalBraceCommodity() As String
        Get
            Return Me("DiagonalBraceCommodity").Value
        End Get
        Set(ByVal value As String)

            Me("DiagonalBraceCommodity").Value = value

        End Set
    End Property

    Public Property DiagonalBracePrefix() As String
        Get

            Return Me("DiagonalBracePrefix").Value
        End Get
        Set(ByVal value As String)

            Me("DiagonalBracePrefix").Value = value

        End Set
    End Property


    Public Property DiagonalBraceRoleName() As String
        Get

            Return Me("DiagonalBraceModelRoleName").Value
        End Get
        Set(ByVal value As String)

            Me("DiagonalBraceModelRoleName").Value = value

        End Set
    End Property

    Public Property DiagonalBraceOthers() As String
        Get

            Return Me("DiagonalBraceOthers").Value
        End Get
        Set(ByVal value As String)

            Me("DiagonalBraceOthers").Value = value

        End Set
    End Property


    ''' <summary>
    ''' The angle strut properties read entries that the constructor adds, not SupplyProperties, so
    ''' they are available only after construction finishes.
    ''' </summary>
    Public Property AngleStrutMaterial() As String
        Get
            Return Me("AngleStrutMaterial").Value
        End Get
        Set(ByVal value As String)

            Me("AngleStrutMaterial").Value = value

        End Set
    End Property

    Public Property AngleStrutCoating() As String
        Get
            Return Me("AngleStrutCoating").Value
        End Get
        Set(ByVal value As String)

            Me("AngleStrutCoating").Value = value

        End Set
    End Property

    Public Property AngleStrutName() As String
        Get
            Return Me("AngleStrutName").Value
        End Get
        Set(ByVal value As String)

            Me("AngleStrutName").Value = value

        End Set
    End Property

    Public Property AngleStrutCommodity() As String
        Get
            Return Me("AngleStrutCommodity").Value
        End Get
        Set(ByVal value As String)

            Me("AngleStrutCommodity").Value = value

        End Set
    End Property

    Public Property AngleStrutPrefix() As String
        Get
            Return Me("AngleStrutPrefix").Value
        End Get
        Set(ByVal value As String)

            Me("AngleStrutPrefix").Value = value

        End Set
    End Property

    ''' <summary>
    ''' Unlike the other role name properties, this name keeps ModelRoleName, matching its key
    ''' AngleStrutModelRoleName.
    ''' </summary>
    Public Property AngleStrutModelRoleName() As String
        Get
            Return Me("AngleStrutModelRoleName").Value
        End Get
        Set(ByVal value As String)

            Me("AngleStrutModelRoleName").Value = value

        End Set
    End Property

    Public Property AngleStrutOthers() As String
        Get
            Return Me("AngleStrutOthers").Value
        End Get
        Set(ByVal value As String)

            Me("AngleStrutOthers").Value = value

        End Set
    End Property

    ''' <summary>
    ''' EavesBeamCSKbolt reads the EavesBraceCSKBolt key. A stored 1 reads as True and any other
    ''' value as False, and the setter writes only 1 or 0.
    ''' </summary>
    Public Property EavesBeamCSKbolt() As Boolean
        Get

            If (Me("EavesBraceCSKBolt").Value = 1) Then

                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)

            If value Then
                Me("EavesBraceCSKBolt").Value = 1
            Else
                Me("EavesBraceCSKBolt").Value = 0
            End If

        End Set

    End Property

    ''' <summary>
    ''' The eaves strut properties wrap entries added in the constructor, and their prefix defaults
    ''' to ER.
    ''' </summary>
    Public Property EavesStrutMaterial() As String
        Get
            Return Me("EavesStrutMaterial").Value
        End Get
        Set(ByVal value As String)

            Me("EavesStrutMaterial").Value = value

        End Set
    End Property

    Public Property EavesStrutCoating() As String
        Get
            Return Me("EavesStrutCoating").Value
        End Get
        Set(ByVal value As String)

            Me("EavesStrutCoating").Value = value

        End Set
    End Property

    Public Property EavesStrutName() As String
        Get
            Return Me("EavesStrutName").Value
        End Get
        Set(ByVal value As String)

            Me("EavesStrutName").Value = value

        End Set
    End Property

    Public Property EavesStrutCommodity() As String
        Get
            Return Me("EavesStrutCommodity").Value
        End Get
        Set(ByVal value As String)

            Me("EavesStrutCommodity").Value = value

        End Set
    End Property

    ''' <summary>
    ''' This maps to EavesStrutModelRoleName, whose default is Cold_Rolled_Strut.
    ''' </summary>
    Public Property EavesStrutRoleName() As String
        Get
            Return Me("EavesStrutModelRoleName").Value
        End Get
        Set(ByVal value As String)

            Me("EavesStrutModelRoleName").Value = value

        End Set
    End Property


    Public Property EavesStrutPrefix() As String
        Get
            Return Me("EavesStrutPrefix").Value
        End Get
        Set(ByVal value As String)

            Me("EavesStrutPrefix").Value = value

        End Set
    End Property

    Public Property EavesStrutOthers() As String
        Get
            Return Me("EavesStrutOthers").Value
        End Get
        Set(ByVal value As String)

            Me("EavesStrutOthers").Value = value

        End Set
    End Property

    ''' <summary>
    ''' The packing plate properties wrap entries added in the constructor, and no prefix property
    ''' is provided.
    ''' </summary>
    Public Property PackingPlateMaterial() As String
        Get
            Return Me("PackingPlateMaterial").Value
        End Get
        Set(ByVal value As String)

            Me("PackingPlateMaterial").Value = value

        End Set
    End Property

    Public Property PackingPlateCoating() As String
        Get
            Return Me("PackingPlateCoating").Value
        End Get
        Set(ByVal value As String)

            Me("PackingPlateCoating").Value = value

        End Set
    End Property

    Public Property PackingPlateName() As String
        Get
            Return Me("PackingPlateName").Value
        End Get
        Set(ByVal value As String)

            Me("PackingPlateName").Value = value

        End Set
    End Property

    Public Property PackingPlateCommodity() As String
        Get
            Return Me("PackingPlateCommodity").Value
        End Get
        Set(ByVal value As String)

            Me("PackingPlateCommodity").Value = value

        End Set
    End Property


    ''' <summary>
    ''' PackingPlateRoleName maps to the PackingPlateModelRoleName key, whose default is
    ''' Cold_Rolled_Strut.
    ''' </summary>
    Public Property PackingPlateRoleName() As String
        Get
            Return Me("PackingPlateModelRoleName").Value
        End Get
        Set(ByVal value As String)

            Me("PackingPlateModelRoleName").Value = value

        End Set
    End Property

    Public Property PackingPlateOthers() As String
        Get
            Return Me("PackingPlateOthers").Value
        End Get
        Set(ByVal value As String)

            Me("PackingPlateOthers").Value = value

        End Set
    End Property



#End Region
    ''' <summary>
    ''' RoofSystemType is assigned MidSpan on every call before MyBase.Query runs, so the base query
    ''' sees that type. Moving the assignment after the call would leave the base using whatever
    ''' value it held before.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        MyBase.RoofSystemType = "MidSpan"


        MyBase.Query(pAstUI)


    End Sub

End Class
