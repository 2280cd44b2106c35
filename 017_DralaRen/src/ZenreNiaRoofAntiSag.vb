' Defines a joint-configuration class, exposed to COM, that extends RoofAntiSagBase1 with a
' manufacturer's roof anti-sag settings. The constructor sets identity and table names and calls
' SupplyProperties. That method registers the base entries and then this class's sag bar, eaves
' brace, cleat and diagonal brace entries. The constructor then adds the diagonal brace profile
' and the rigid fix strut entries. Every typed property below reads or writes one entry through
' the default indexer Me(key).Value, so each key string must match the name used in the Add calls
' exactly. With Option Strict Off, Value is converted implicitly to String, Double or the integer
' flag.
Option Strict Off
Option Explicit On
Imports ASBaseLibrary


<ComClass(ZenreNiaRoofAntiSag.ClassId, ZenreNiaRoofAntiSag.InterfaceId, ZenreNiaRoofAntiSag.EventsId)>
Partial Public Class ZenreNiaRoofAntiSag
    Inherits RoofAntiSagBase1

    ''' <summary>
    ''' The ComClass attribute uses these three GUIDs as the class, interface and events identities
    ''' for COM registration, so COM clients bound to the registered class depend on them staying
    ''' unchanged.
    ''' </summary>
    Public Const ClassId As String = "0D602879-5164-460A-B6FD-36F5EE1215B6"
    Public Const InterfaceId As String = "cce72471-6a0b-497f-a858-29b7f993344e"
    Public Const EventsId As String = "6efe2bd5-50b3-4bcf-bd90-05bada5e3524"

#Region "Member Variables"
    ''' <summary>
    ''' Fixed-size array with indexes 0 to 3, so four Weld references, each Nothing until assigned.
    ''' </summary>
    Private m_FirstRowWelds(3) As AstSTEELAUTOMATIONLib.Weld
#End Region

#Region "properties/methods inherited from the Underlying classes - Slightly Modified to suit our needs"
    ''' <summary>
    ''' Builds the complete property set: identity values first, then SupplyProperties, then extra
    ''' Add calls and the eaves brace cleat list, so every key the accessors below use exists once
    ''' construction finishes.
    ''' </summary>
    Public Sub New()

        ' Version and ApplicationPrompt are plain numeric settings passed to the base; they are
        ' assigned before any property is registered.
        Me.Version = 5
        Me.ApplicationPrompt = 83943
        Me.ManufacturerName = "ZenreNia"

        ' The defaults and template tables are named here, before SupplyProperties runs.
        Me.DefaultsTableName = "UK2_DFT_ZenreNiaCRAccessories"
        Me.TemplateTableName = "UK2_TPT_ZenreNiaRoofAntiSag"
        ' Set Non Default Values if Any
        Me.AllowSelectingMixedSections = False
        ' An empty hint, together with AllowSelectingMixedSections = False, replaces the base's
        ' default values for these two settings.
        Me.ReferenceProfileHint = ""

        ' Must run before the Add calls below and before any accessor is used, because the
        ' accessors look entries up by key and the base entries are registered inside this call.
        SupplyProperties()

        ' Both eaves stiffener selection flags are switched on after the property list is built.
        IsLowerEavesStiffenerSelectionRequired = True
        IsUpperEavesStiffenerSelectionRequired = True

        With Me.JointProperties
            ' Every Add call in this class has the same shape: key, default value, persistency, a
            ' numeric argument, an omitted optional argument and two Boolean flags.
            ' DiagonalBraceProfile defaults to "Wire" and is epSaved, and it is the only entry
            ' here whose final flag is True.
            .Add("DiagonalBraceProfile", "Wire", ePersistency.epSaved, 3, , True, True)

            ' The rigid fix strut group follows the pattern used by every part group: material,
            ' coating, name, commodity, prefix and others are epDesignRule, and only the model
            ' role name is epSaved.
            .Add("RigidFixStrutMaterial", "ColdRolled", ePersistency.epDesignRule, 4, , True, False)
            .Add("RigidFixStrutCoating", "Galvanised", ePersistency.epDesignRule, 4, , True, False)
            ' Name and commodity start empty; the accessors return whatever has been stored since.
            .Add("RigidFixStrutName", "", ePersistency.epDesignRule, 4, , True, False)
            .Add("RigidFixStrutCommodity", "", ePersistency.epDesignRule, 4, , True, False)
            .Add("RigidFixStrutModelRoleName", "Cold_Rolled_Strut", ePersistency.epSaved, 4, , True, False)
            ' Prefix "RF" sits alongside the "SG", "ER", "DB" and "DH" prefixes given to the bar
            ' groups in SupplyProperties.
            .Add("RigidFixStrutPrefix", "RF", ePersistency.epDesignRule, 4, , True, False)
            .Add("RigidFixStrutOthers", "", ePersistency.epDesignRule, 4, , True, False)
        End With
        ' ReDim without Preserve replaces any earlier contents with three empty slots, indexes 0
        ' to 2, which the next three lines fill in order.
        ReDim m_EavesBraceCleats(2)
        m_EavesBraceCleats(0) = "HIS EB20"
        m_EavesBraceCleats(1) = "HIS EB24"
        m_EavesBraceCleats(2) = "HIS EB28"
    End Sub

#End Region

#Region "Property Definitions"
    ''' <summary>
    ''' Calls MyBase.SupplyProperties first so the base entries are registered before these, then
    ''' adds the roof anti-sag selections followed by one group of entries per part. The constructor
    ''' calls this method and adds its own entries only after it returns.
    ''' </summary>
    Protected Overloads Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With Me.JointProperties
            ' These three selections are epSaved with default text values; SagbarType,
            ' CladdingType and EavesTieType read them, and the cladding key is "RoofCladdingType",
            ' not the property's name.
            .Add("SagBarType", "Springfix", ePersistency.epSaved, 1, , True, True)
            .Add("RoofCladdingType", "Restrained", ePersistency.epSaved, 1, , True, True)
            .Add("EavesTieType", "Standard", ePersistency.epSaved, 1, , True, True)

            ' Stored as the integer 1 or 0 rather than a Boolean. DiagonaBraceDesingRule converts
            ' it, so the default of 1 reads back as True. The key's spelling "Desing" must be kept
            ' wherever the key is used.
            .Add("DiagonalBraceUseDesingRule", 1, ePersistency.epSaved, 1, , True, True)
            '' Diagonal bar manually
            .Add("DiagonalBracePurlinLevels", New String(""), ePersistency.epSaved, 1, , True, True)
            .Add("DiagonalBraceType", "Standard", ePersistency.epSaved, 1, , True, True)

            ' The angle limits are numeric design-rule values, 27.5 and 47.5 by default, read back
            ' as Double by MinimumDiagonalBraceAngle and MaximumDiagonalBraceAngle.
            .Add("MinAngleOfDiagonalBrace", 27.5, ePersistency.epDesignRule, 1, , True, False)
            .Add("MaxAngleOfDiagonalBrace", 47.5, ePersistency.epDesignRule, 1, , True, False)

            ' The default "RigidFixStrut" matches the prefix of the rigid fix strut keys that the
            ' constructor adds later; CantileverType reads this key.
            .Add("CantileverPurlinRestraintType", "RigidFixStrut", ePersistency.epSaved, 1, , True, True)
            ' LotOrPhase defaults to empty and is the only entry in this method that uses 3 as its
            ' numeric argument instead of 1.
            .Add("LotOrPhase", "", ePersistency.epSaved, 3, , True, False)

            ' Sag bar group: prefix "SG" and model role "Cold_Rolled_Tie"; the Sagbar* properties
            ' map onto these keys.
            .Add("SagBarMaterial", "ColdRolled", ePersistency.epDesignRule, 1, , True, False)
            .Add("SagBarCoating", "Galvanised", ePersistency.epDesignRule, 1, , True, False)
            .Add("SagBarName", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("SagBarCommodity", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("SagBarModelRoleName", "Cold_Rolled_Tie", ePersistency.epSaved, 1, , True, False)
            .Add("SagBarPrefix", "SG", ePersistency.epDesignRule, 1, , True, False)
            .Add("SagBarOthers", "", ePersistency.epDesignRule, 1, , True, False)

            ' Eaves brace group: prefix "ER" and role "Cold_Rolled_Strut", the same role the
            ' constructor gives the rigid fix strut.
            .Add("EavesBraceMaterial", "ColdRolled", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceCoating", "Galvanised", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceName", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceCommodity", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceModelRoleName", "Cold_Rolled_Strut", ePersistency.epSaved, 1, , True, False)
            .Add("EavesBracePrefix", "ER", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceOthers", "", ePersistency.epDesignRule, 1, , True, False)

            ' The cleat groups that start here, from eaves brace cleat to strut end cleat, have no
            ' Prefix entry, unlike the bar and strut groups, and all use the role
            ' "Cold_Rolled_Acc".
            .Add("EavesBraceCleatMaterial", "ColdRolled", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceCleatCoating", "Galvanised", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceCleatName", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceCleatCommodity", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.epSaved, 1, , True, False)
            .Add("EavesBraceCleatOthers", "", ePersistency.epDesignRule, 1, , True, False)

            ' Keys say "BW1Angle", but the properties that expose them are named
            ' EavesBraceCleatBW1*, so search by key when tracing them.
            .Add("EavesBraceBW1AngleMaterial", "ColdRolled", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceBW1AngleCoating", "Galvanised", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceBW1AngleName", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceBW1AngleCommodity", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesBraceBW1AngleModelRoleName", "Cold_Rolled_Acc", ePersistency.epSaved, 1, , True, False)
            .Add("EavesBraceBW1AngleOthers", "", ePersistency.epDesignRule, 1, , True, False)

            ' Eaves stiffener cleat group, read through the EavesStiffenerCleat* properties.
            .Add("EavesStiffenerCleatMaterial", "ColdRolled", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesStiffenerCleatCoating", "Galvanised", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesStiffenerCleatName", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesStiffenerCleatCommodity", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("EavesStiffenerCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.epSaved, 1, , True, False)
            .Add("EavesStiffenerCleatOthers", "", ePersistency.epDesignRule, 1, , True, False)

            ' "FB" keys are exposed through the FixingBracketCleat* properties; FBCleatOthers has
            ' no typed property and is reached only through its key.
            .Add("FBCleatMaterial", "ColdRolled", ePersistency.epDesignRule, 1, , True, False)
            .Add("FBCleatCoating", "Galvanised", ePersistency.epDesignRule, 1, , True, False)
            .Add("FBCleatName", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("FBCleatCommodity", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("FBCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.epSaved, 1, , True, False)
            .Add("FBCleatOthers", "", ePersistency.epDesignRule, 1, , True, False)

            ' The strut end cleat entries have no typed property in this class; code reaches them
            ' only through Me("StrutEndCleat...").
            .Add("StrutEndCleatMaterial", "ColdRolled", ePersistency.epDesignRule, 1, , True, False)
            .Add("StrutEndCleatCoating", "Galvanised", ePersistency.epDesignRule, 1, , True, False)
            .Add("StrutEndCleatName", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("StrutEndCleatCommodity", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("StrutEndCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.epSaved, 1, , True, False)
            .Add("StrutEndCleatOthers", "", ePersistency.epDesignRule, 1, , True, False)

            ' Diagonal brace group with prefix "DB" and role "Cold_Rolled_Diag_Tie"; like the
            ' heavy group below, it is reached only by key string.
            .Add("DiagonalBraceMaterial", "ColdRolled", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBraceCoating", "Galvanised", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBraceName", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBraceCommodity", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBraceModelRoleName", "Cold_Rolled_Diag_Tie", ePersistency.epSaved, 1, , True, False)
            .Add("DiagonalBracePrefix", "DB", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBraceOthers", "", ePersistency.epDesignRule, 1, , True, False)

            ' The heavy diagonal brace keys contain parentheses, for example
            ' "DiagonalBrace(Heavy)Prefix" with default "DH", so any lookup must reproduce them
            ' character for character.
            .Add("DiagonalBrace(Heavy)Material", "ColdRolled", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBrace(Heavy)Coating", "Galvanised", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBrace(Heavy)Name", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBrace(Heavy)Commodity", "", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBrace(Heavy)ModelRoleName", "Cold_Rolled_Diag_Tie", ePersistency.epSaved, 1, , True, False)
            .Add("DiagonalBrace(Heavy)Prefix", "DH", ePersistency.epDesignRule, 1, , True, False)
            .Add("DiagonalBrace(Heavy)Others", "", ePersistency.epDesignRule, 1, , True, False)
        End With
    End Sub

    ''' <summary>
    ''' Assigning to the property name in the Get block returns that value, the same as Return. With
    ''' Option Strict Off, a stored value that cannot convert to String raises a conversion error at
    ''' run time.
    ''' </summary>
    Public Property DiagonalBraceProfile() As String
        Get
            DiagonalBraceProfile = Me("DiagonalBraceProfile").Value
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceProfile").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The eight RigidFixStrut* properties wrap the entries added in the constructor, so they work
    ''' only after the constructor has completed.
    ''' </summary>
    Public Property RigidFixStrutMaterial() As String
        Get
            Return Me("RigidFixStrutMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutMaterial").Value = Value
        End Set
    End Property

    Public Property RigidFixStrutCoating() As String
        Get
            Return Me("RigidFixStrutCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutCoating").Value = Value
        End Set
    End Property

    Public Property RigidFixStrutName() As String
        Get
            Return Me("RigidFixStrutName").Value
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutName").Value = Value
        End Set
    End Property

    Public Property RigidFixStrutCommodity() As String
        Get
            Return Me("RigidFixStrutCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutCommodity").Value = Value
        End Set
    End Property

    Public Property RigidFixStrutPrefix() As String
        Get
            Return Me("RigidFixStrutPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutPrefix").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The property is named ...RoleName but uses the key "RigidFixStrutModelRoleName", the only
    ''' epSaved entry in its group.
    ''' </summary>
    Public Property RigidFixStrutRoleName() As String
        Get
            Return Me("RigidFixStrutModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutModelRoleName").Value = Value
        End Set
    End Property

    Public Property RigidFixStrutOthers() As String
        Get
            Return Me("RigidFixStrutOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutOthers").Value = Value
        End Set
    End Property

#Region "Roof Anti Sag Specific Properties"

    ''' <summary>
    ''' Uses the key "SagBarType"; the capital B in the key differs from the property's spelling.
    ''' </summary>
    Public Property SagbarType() As String
        Get
            SagbarType = Me("SagBarType").Value
        End Get
        Set(ByVal Value As String)
            Me("SagBarType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps onto the key "RoofCladdingType", default "Restrained".
    ''' </summary>
    Public Property CladdingType() As String
        Get
            CladdingType = Me("RoofCladdingType").Value
        End Get
        Set(ByVal Value As String)
            Me("RoofCladdingType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the "EavesTieType" entry, default "Standard".
    ''' </summary>
    Public Property EavesTieType() As String
        Get
            EavesTieType = Me("EavesTieType").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesTieType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Get returns True only when the stored value equals 1, so 0 or any other number gives False.
    ''' Set writes only 1 or 0. Example: default 1 reads True; setting False stores 0, which then
    ''' reads False.
    ''' </summary>
    Public Property DiagonaBraceDesingRule() As Boolean
        Get
            If Me("DiagonalBraceUseDesingRule").Value = 1 Then
                DiagonaBraceDesingRule = True
            Else
                DiagonaBraceDesingRule = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me("DiagonalBraceUseDesingRule").Value = 1
            Else
                Me("DiagonalBraceUseDesingRule").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored and returned as free text; no parsing or validation of the levels happens here.
    ''' </summary>
    Public Property DiagonalBracePurlinLevels() As String
        Get
            DiagonalBracePurlinLevels = Me("DiagonalBracePurlinLevels").Value
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBracePurlinLevels").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the manual diagonal brace type, default "Standard".
    ''' </summary>
    Public Property DiagonalBraceType() As String
        Get
            DiagonalBraceType = Me("DiagonalBraceType").Value
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps onto "CantileverPurlinRestraintType", so renaming either side breaks the lookup.
    ''' </summary>
    Public Property CantileverType() As String
        Get
            CantileverType = Me("CantileverPurlinRestraintType").Value
        End Get
        Set(ByVal Value As String)
            Me("CantileverPurlinRestraintType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain text entry, empty by default.
    ''' </summary>
    Public Property LotOrPhase() As String
        Get
            LotOrPhase = Me("LotOrPhase").Value
        End Get
        Set(ByVal Value As String)
            Me("LotOrPhase").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The stored design-rule value is converted to Double on read, 27.5 by default; the setter
    ''' stores the number unchanged.
    ''' </summary>
    Public Property MinimumDiagonalBraceAngle() As Double
        Get
            MinimumDiagonalBraceAngle = Me("MinAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal Value As Double)
            Me("MinAngleOfDiagonalBrace").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Same conversion as the minimum, 47.5 by default.
    ''' </summary>
    Public Property MaximumDiagonalBraceAngle() As Double
        Get
            MaximumDiagonalBraceAngle = Me("MaxAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal Value As Double)
            Me("MaxAngleOfDiagonalBrace").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' The seven Sagbar* properties map onto the "SagBar..." keys added in SupplyProperties, one
    ''' property per key.
    ''' </summary>
    Public Property SagbarMaterial() As String
        Get
            SagbarMaterial = Me("SagBarMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("SagBarMaterial").Value = Value
        End Set
    End Property

    Public Property SagbarCoating() As String
        Get
            SagbarCoating = Me("SagBarCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("SagBarCoating").Value = Value
        End Set
    End Property

    Public Property SagbarName() As String
        Get
            SagbarName = Me("SagBarName").Value
        End Get
        Set(ByVal Value As String)
            Me("SagBarName").Value = Value
        End Set
    End Property

    Public Property SagbarCommodity() As String
        Get
            SagbarCommodity = Me("SagBarCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("SagBarCommodity").Value = Value
        End Set
    End Property

    Public Property SagbarPrefix() As String
        Get
            SagbarPrefix = Me("SagBarPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me("SagBarPrefix").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' RoleName maps to the key "SagBarModelRoleName", which is epSaved, unlike the other sag bar
    ''' entries.
    ''' </summary>
    Public Property SagbarRoleName() As String
        Get
            SagbarRoleName = Me("SagBarModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("SagBarModelRoleName").Value = Value
        End Set
    End Property

    Public Property SagbarOthers() As String
        Get
            SagbarOthers = Me("SagBarOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("SagBarOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The EavesBrace* properties wrap the "ER" group, following the same one-key-per-property
    ''' pattern.
    ''' </summary>
    Public Property EavesBraceMaterial() As String
        Get
            EavesBraceMaterial = Me("EavesBraceMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceMaterial").Value = Value
        End Set
    End Property

    Public Property EavesBraceCoating() As String
        Get
            EavesBraceCoating = Me("EavesBraceCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCoating").Value = Value
        End Set
    End Property

    Public Property EavesBraceName() As String
        Get
            EavesBraceName = Me("EavesBraceName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceName").Value = Value
        End Set
    End Property

    Public Property EavesBraceCommodity() As String
        Get
            EavesBraceCommodity = Me("EavesBraceCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCommodity").Value = Value
        End Set
    End Property

    Public Property EavesBracePrefix() As String
        Get
            EavesBracePrefix = Me("EavesBracePrefix").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBracePrefix").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps to "EavesBraceModelRoleName", default "Cold_Rolled_Strut".
    ''' </summary>
    Public Property EavesBraceRoleName() As String
        Get
            EavesBraceRoleName = Me("EavesBraceModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceModelRoleName").Value = Value
        End Set
    End Property

    Public Property EavesBraceOthers() As String
        Get
            EavesBraceOthers = Me("EavesBraceOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The EavesBraceCleat* properties cover the cleat group that has no Prefix key, so this set
    ''' has no prefix property.
    ''' </summary>
    Public Property EavesBraceCleatMaterial() As String
        Get
            EavesBraceCleatMaterial = Me("EavesBraceCleatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatMaterial").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatCoating() As String
        Get
            EavesBraceCleatCoating = Me("EavesBraceCleatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatCoating").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatName() As String
        Get
            EavesBraceCleatName = Me("EavesBraceCleatName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatName").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatCommodity() As String
        Get
            EavesBraceCleatCommodity = Me("EavesBraceCleatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatCommodity").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatRoleName() As String
        Get
            EavesBraceCleatRoleName = Me("EavesBraceCleatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatModelRoleName").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatOthers() As String
        Get
            EavesBraceCleatOthers = Me("EavesBraceCleatOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the key "EavesBraceBW1AngleMaterial"; the word Angle appears only in the key, not in
    ''' the property name.
    ''' </summary>
    Public Property EavesBraceCleatBW1Material() As String
        Get
            EavesBraceCleatBW1Material = Me("EavesBraceBW1AngleMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceBW1AngleMaterial").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatBW1Coating() As String
        Get
            EavesBraceCleatBW1Coating = Me("EavesBraceBW1AngleCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceBW1AngleCoating").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatBW1Name() As String
        Get
            EavesBraceCleatBW1Name = Me("EavesBraceBW1AngleName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceBW1AngleName").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatBW1Commodity() As String
        Get
            EavesBraceCleatBW1Commodity = Me("EavesBraceBW1AngleCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceBW1AngleCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps to "EavesBraceBW1AngleModelRoleName", default "Cold_Rolled_Acc".
    ''' </summary>
    Public Property EavesBraceCleatBW1RoleName() As String
        Get
            EavesBraceCleatBW1RoleName = Me("EavesBraceBW1AngleModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceBW1AngleModelRoleName").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatBW1Others() As String
        Get
            EavesBraceCleatBW1Others = Me("EavesBraceBW1AngleOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceBW1AngleOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The EavesStiffenerCleat* properties map directly onto keys of the same names.
    ''' </summary>
    Public Property EavesStiffenerCleatMaterial() As String
        Get
            EavesStiffenerCleatMaterial = Me("EavesStiffenerCleatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatMaterial").Value = Value
        End Set
    End Property

    Public Property EavesStiffenerCleatCoating() As String
        Get
            EavesStiffenerCleatCoating = Me("EavesStiffenerCleatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatCoating").Value = Value
        End Set
    End Property

    Public Property EavesStiffenerCleatName() As String
        Get
            EavesStiffenerCleatName = Me("EavesStiffenerCleatName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatName").Value = Value
        End Set
    End Property

    Public Property EavesStiffenerCleatCommodity() As String
        Get
            EavesStiffenerCleatCommodity = Me("EavesStiffenerCleatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatCommodity").Value = Value
        End Set
    End Property

    Public Property EavesStiffenerCleatRoleName() As String
        Get
            EavesStiffenerCleatRoleName = Me("EavesStiffenerCleatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatModelRoleName").Value = Value
        End Set
    End Property

    Public Property EavesStiffenerCleatOthers() As String
        Get
            EavesStiffenerCleatOthers = Me("EavesStiffenerCleatOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The FixingBracketCleat* properties map onto the shorter "FBCleat..." keys. This Get assigns
    ''' to the property name while the rest use Return; both return the same value.
    ''' </summary>
    Public Property FixingBracketCleatMaterial() As String
        Get
            FixingBracketCleatMaterial = Me("FBCleatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("FBCleatMaterial").Value = Value
        End Set
    End Property

    Public Property FixingBracketCleatCoating() As String
        Get
            Return Me("FBCleatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("FBCleatCoating").Value = Value
        End Set
    End Property

    Public Property FixingBracketCleatName() As String
        Get
            Return Me("FBCleatName").Value
        End Get
        Set(ByVal Value As String)
            Me("FBCleatName").Value = Value
        End Set
    End Property

    Public Property FixingBracketCleatCommodity() As String
        Get
            Return Me("FBCleatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("FBCleatCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps to "FBCleatModelRoleName", the epSaved entry of the FB cleat group.
    ''' </summary>
    Public Property FixingBracketCleatRoleName() As String
        Get
            Return Me("FBCleatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("FBCleatModelRoleName").Value = Value
        End Set
    End Property

#End Region
#End Region

End Class
