' Defines a COM-exposed side-rail anti-sag component as one class, built from two partial
' declarations that both derive from SideAntiSagBase2. The constructor fills in the base-class
' configuration (mixed-section selection, version, manufacturer label, defaults and template table
' names, prompt and reference profile hint) and then calls SupplyProperties. Nearly all public
' members are typed properties that read and write a named entry through the class's default
' indexer. The entries, not private fields, hold the user's choices, so a value set through one
' property is seen by any code that reads the same key. Flags are stored as 1 or 0, text as
' strings and measurements as doubles, and each kind of part gets a run of text accessors built on
' a shared key stem.
Imports ASBaseLibrary
Imports AstSteelAutomationLib
Imports System.Drawing
Imports System.Windows.Forms
Partial Public Class ZenreNiaSideRailAntiSagNew
Inherits SideAntiSagBase2
    ''' <summary>
    ''' These three GUIDs are passed to the ComClass attribute on the second declaration of this
    ''' class, where they fix the COM identity of the class, its interface and its events interface.
    ''' Editing any of them means existing COM registrations no longer match this component.
    ''' </summary>
    Public Const ClassId As String = "6c375c7a-68d3-4980-b27a-ea93f57c970d"
    Public Const InterfaceId As String = "79d7cc54-c314-48a9-9541-6b9c905b29f4"
    Public Const EventsId As String = "16996602-49a5-46af-8dfd-c157ab74fe0b"

#Region "Variables Declaration for Roles"
    ''' <summary>
    ''' One AstSteelAutomationLib.Role handle per kind of generated part, including bolts, plates,
    ''' cleats, struts, sag bars, top hats and welds. Some field names are cased differently from
    ''' the matching property keys, for example m_CounterFormPlateRole against the CounterformPlate
    ''' keys.
    ''' </summary>
    Private  m_BoltsRole as AstSTEELAUTOMATIONLib.Role
    Private  m_ClampPlateRole as AstSTEELAUTOMATIONLib.Role
    Private  m_CounterFormPlateRole as AstSTEELAUTOMATIONLib.Role
    Private  m_DiagonalBraceRole as AstSTEELAUTOMATIONLib.Role
    Private  m_DiagonalBraceHeaRole as AstSTEELAUTOMATIONLib.Role
    Private  m_EavesBraceCleatRole as AstSTEELAUTOMATIONLib.Role
    Private  m_EavesHangerStrutRole as AstSTEELAUTOMATIONLib.Role
    Private  m_EavesStiffenerCleatRole as AstSTEELAUTOMATIONLib.Role
    Private  m_WeldsRole as AstSTEELAUTOMATIONLib.Role
    Private  m_RigidFixStrutRole as AstSTEELAUTOMATIONLib.Role
    Private  m_SagbarRole as AstSTEELAUTOMATIONLib.Role
    Private  m_StrutEndCleatRole as AstSTEELAUTOMATIONLib.Role
    Private  m_TopHatRole as AstSTEELAUTOMATIONLib.Role
    Private  m_TopHatSleeveRole as AstSTEELAUTOMATIONLib.Role
    Private  m_VCRRole as AstSTEELAUTOMATIONLib.Role
    Private  m_WCPRole as AstSTEELAUTOMATIONLib.Role

#End Region

#Region "Variables Declaration"
    ''' <summary>
    ''' Six fields in this region share the ColdRolledStrut type. Each is a separate reference, so
    ''' assigning one leaves the others as they were unless they are set to the same object.
    ''' </summary>
    Private m_StrutData As ColdRolledStrut
    Private m_DBStrutData As ColdRolledStrut

    Private m_DiagonalBrace As DiagonalBrace
    Private m_AltStrutData As ColdRolledStrut
    Private m_EavesHangerData As ColdRolledStrut
    Private m_TopHatData As ColdRolledStrut
    Private m_AltTopHatData As ColdRolledStrut
    ''' <summary>
    ''' Both arrays are declared without bounds, so each stays Nothing until it is assigned or
    ''' ReDim'd. Reading an element or taking its bounds before then raises an exception.
    ''' </summary>
    Private m_RelativeRailDistances() As Double
    Private m_TopHatLengths() As Double
    ''' <summary>
    ''' As an Integer field, this starts at 0, so any arithmetic that reads it before it is assigned
    ''' works with 0.
    ''' </summary>
    Private m_StrutStaggerFact As Integer
    Private m_EavesBraceCleats As AstSteelAutomationLib.AstObjectsArr 'Eaves brace cleats
#End Region
End Class

<ComClass(ZenreNiaSideRailAntiSagNew.ClassId, ZenreNiaSideRailAntiSagNew.InterfaceId, ZenreNiaSideRailAntiSagNew.EventsId)> _
Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits SideAntiSagBase2


#Region "ASTORIA required parameters"
    ''' <summary>
    ''' The base constructor runs first, so the assignments below replace anything it sets rather
    ''' than being replaced by it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Turns on the base-class AllowSelectingMixedSections setting. The assignments that follow
        ' hand the base class plain values through its properties: a version number, the
        ' manufacturer label, two table names, a prompt id and a profile hint.
        Me.AllowSelectingMixedSections = True
        Me.Version = 6
        Me.ManufacturerName = "ZenreNia"
        Me.DefaultsTableName = "UK2_DFT_ZenreNiaCRAccessories"
        Me.TemplateTableName = "UK2_TPT_ZenreNiaSideAntiSag"
        Me.ApplicationPrompt = 83944 ' "SideRailAntiSag"
        Me.ReferenceProfileHint = "ZenreNia_C"
        ' SupplyProperties is called last, after every setting above has been assigned. Whatever
        ' it does with those settings therefore sees this component's values, not the base-class
        ' ones, and moving the call earlier would change that.
        SupplyProperties()
    End Sub
#End Region


#Region "ASTORIA REQUIRED CODING"

    ''' <summary>
    ''' Reads the IsCSection entry as a flag, where only a stored value equal to 1 gives True, so 0,
    ''' 2 or -1 all read as False. Example: after IsCSection = True, the entry holds 1 and the
    ''' getter returns True.
    ''' </summary>
    Public Property IsCSection() As Boolean
        Get
            If Me("IsCSection").Value = 1 Then
                IsCSection = True
            Else
                IsCSection = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' The setter writes only 1 or 0, which keeps the entry inside the range the getter
            ' tests for.
            If Value Then
                Me("IsCSection").Value = 1
            Else
                Me("IsCSection").Value = 0
            End If
        End Set
    End Property


    ''Other Sidetab

    Public Property SideRailRestraintType() As String
        Get
            ' String properties like this one pass the entry through CStr on the way out and store
            ' incoming text unchanged. There is no trimming, case change or check against a list
            ' of allowed values.
            Return CStr(Me("SideRailRestraintType").Value)
        End Get
        Set(ByVal Value As String)
            Me("SideRailRestraintType").Value = Value
        End Set
    End Property

    Public Property SideRailCladdingType() As String
        Get
            Return CStr(Me("SideRailCladdingType").Value)
        End Get
        Set(ByVal Value As String)
            Me("SideRailCladdingType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' SideRailFlushWeb is kept as text rather than as a 1/0 flag, so code reading it has to
    ''' compare strings instead of testing True or False.
    ''' </summary>
    Public Property SideRailFlushWeb() As String
        Get
            Return CStr(Me("SideRailFlushWeb").Value)
        End Get
        Set(ByVal Value As String)
            Me("SideRailFlushWeb").Value = Value
        End Set
    End Property

    Public Property VerticalRailFixingFace() As String
        Get
            Return CStr(Me("VerticalRailFixingFace").Value)
        End Get
        Set(ByVal Value As String)
            Me("VerticalRailFixingFace").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' SwapFirstType follows the same 1/0 scheme as IsCSection. The Boolean is worked out on every
    ''' read, so a change made to the entry by key shows up here at once.
    ''' </summary>
    Public Property SwapFirstType() As Boolean
        Get
            If Me("SwapFirstType").Value = 1 Then
                SwapFirstType = True
            Else
                SwapFirstType = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me("SwapFirstType").Value = 1
            Else
                Me("SwapFirstType").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' UseTopHat is another 1/0 flag that sits beside TopHatLowerProjection and
    ''' TopHatUpperProjection. None of these accessors checks the others, so the projections can be
    ''' set while UseTopHat reads False.
    ''' </summary>
    Public Property UseTopHat() As Boolean
        Get
            If Me("UseTopHat").Value = 1 Then
                UseTopHat = True
            Else
                UseTopHat = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me("UseTopHat").Value = 1
            Else
                Me("UseTopHat").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' CDbl turns the stored entry into a Double on each read. A stored 25 or the text "25" both
    ''' read as 25.0, while text that is not numeric makes CDbl throw an InvalidCastException.
    ''' </summary>
    Public Property TopHatLowerProjection() As Double
        Get
            Return CDbl(Me("TopHatLowerProjection").Value)
        End Get
        Set(ByVal Value As Double)
            ' The setter stores the Double as given; zero and negative values are not rejected
            ' here.
            Me("TopHatLowerProjection").Value = Value
        End Set
    End Property

    Public Property TopHatUpperProjection() As Double
        Get
            Return CDbl(Me("TopHatUpperProjection").Value)
        End Get
        Set(ByVal Value As Double)
            Me("TopHatUpperProjection").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The EavesHangerStrut flag and the EavesHangerStrut text properties further down use
    ''' different keys. Clearing the flag therefore leaves the material, name and other text entries
    ''' as they were.
    ''' </summary>
    Public Property EavesHangerStrut() As Boolean
        Get
            If Me("EavesHangerStrut").Value = 1 Then
                EavesHangerStrut = True
            Else
                EavesHangerStrut = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me("EavesHangerStrut").Value = 1
            Else
                Me("EavesHangerStrut").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' EavesBraceCleat uses the same 1/0 scheme. The eaves brace cleat objects themselves are kept
    ''' in m_EavesBraceCleats, which this accessor neither reads nor changes.
    ''' </summary>
    Public Property EavesBraceCleat() As Boolean
        Get
            If Me("EavesBraceCleat").Value = 1 Then
                EavesBraceCleat = True
            Else
                EavesBraceCleat = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me("EavesBraceCleat").Value = 1
            Else
                Me("EavesBraceCleat").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' EavesBraceCleatChangeHand is stored apart from EavesBraceCleat, and neither setter looks at
    ''' the other entry. Setting this one to True writes 1 even while EavesBraceCleat reads False.
    ''' </summary>
    Public Property EavesBraceCleatChangeHand() As Boolean
        Get
            If Me("EavesBraceCleatChangeHand").Value = 1 Then
                EavesBraceCleatChangeHand = True
            Else
                EavesBraceCleatChangeHand = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me("EavesBraceCleatChangeHand").Value = 1
            Else
                Me("EavesBraceCleatChangeHand").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter both use the key "DiagonalBraceUseDesingRule", spelled exactly as the
    ''' property is. Renaming the key in only one of them would split the value across two entries.
    ''' </summary>
    Public Property DiagonalBraceUseDesingRule() As Boolean
        Get
            If Me("DiagonalBraceUseDesingRule").Value = 1 Then
                DiagonalBraceUseDesingRule = True
            Else
                DiagonalBraceUseDesingRule = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me("DiagonalBraceUseDesingRule").Value = 1
            Else
                Me("DiagonalBraceUseDesingRule").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' DiagonalBraceRailLevels holds its levels as a single string, and these accessors neither
    ''' split it nor parse it into numbers.
    ''' </summary>
    Public Property DiagonalBraceRailLevels() As String
        Get
            Return CStr(Me("DiagonalBraceRailLevels").Value)
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceRailLevels").Value = Value
        End Set
    End Property

    Public Property DiagonalBraceProfile() As String
        Get
            Return CStr(Me("DiagonalBraceProfile").Value)
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceProfile").Value = Value
        End Set
    End Property

    Public Property DiagonalBraceType() As String
        Get
            Return CStr(Me("DiagonalBraceType").Value)
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The Left and Right top-fixing and bolt-position properties use four separate keys. Setting
    ''' SideDiagonalBraceTopFixingEqualBothSides to True does not copy the Left values into the
    ''' Right ones, because its setter writes only its own entry.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingLeft() As String
        Get
            Return CStr(Me("SideDiagonalBraceTopFixingLeft").Value)
        End Get
        Set(ByVal Value As String)
            Me("SideDiagonalBraceTopFixingLeft").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Bolt positions go through CDbl like the other measurements. A blank or non-numeric entry
    ''' here throws instead of reading as zero.
    ''' </summary>
    Public Property SideDiagonalBraceBoltPositionXLeft() As Double
        Get
            Return CDbl(Me("SideDiagonalBraceBoltPositionXLeft").Value)
        End Get
        Set(ByVal Value As Double)
            Me("SideDiagonalBraceBoltPositionXLeft").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the 1/0 flags, this property stores the Boolean itself and reads it back with CBool,
    ''' which treats any nonzero number as True. Example: a stored 2 reads True here, but would read
    ''' False through a getter that tests for 1, such as IsCSection.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingEqualBothSides() As Boolean
        Get
            Return CBool(Me("SideDiagonalBraceTopFixingEqualBothSides").Value)
        End Get
        Set(ByVal Value As Boolean)
            Me("SideDiagonalBraceTopFixingEqualBothSides").Value = Value
        End Set
    End Property

    Public Property SideDiagonalBraceTopFixingRight() As String
        Get
            Return CStr(Me("SideDiagonalBraceTopFixingRight").Value)
        End Get
        Set(ByVal Value As String)
            Me("SideDiagonalBraceTopFixingRight").Value = Value
        End Set
    End Property

    Public Property SideDiagonalBraceBoltPositionXRight() As Double
        Get
            Return CDbl(Me("SideDiagonalBraceBoltPositionXRight").Value)
        End Get
        Set(ByVal Value As Double)
            Me("SideDiagonalBraceBoltPositionXRight").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' MinAngleOfDiagonalBrace and MaxAngleOfDiagonalBrace are independent entries that neither
    ''' setter compares. A minimum larger than the maximum is accepted and kept exactly as given.
    ''' </summary>
    Public Property MinAngleOfDiagonalBrace() As Double
        Get
            Return CDbl(Me("MinAngleOfDiagonalBrace").Value)
        End Get
        Set(ByVal Value As Double)
            Me("MinAngleOfDiagonalBrace").Value = Value
        End Set
    End Property

    Public Property MaxAngleOfDiagonalBrace() As Double
        Get
            Return CDbl(Me("MaxAngleOfDiagonalBrace").Value)
        End Get
        Set(ByVal Value As Double)
            Me("MaxAngleOfDiagonalBrace").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' LotOrPhase is returned through CStr, so a numeric entry such as 3 comes back as the text
    ''' "3".
    ''' </summary>
    Public Property LotOrPhase() As String
        Get
            Return CStr(Me("LotOrPhase").Value)
        End Get
        Set(ByVal Value As String)
            Me("LotOrPhase").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The sag bar family opens a run of part families, each keyed by a family stem plus a suffix
    ''' such as Material, Coating, Name, Commodity, Prefix, ModelRoleName or Others. Keeping each
    ''' key's stem in step with its property name is the only thing that ties a property to its
    ''' entry.
    ''' </summary>
    Public Property SagbarMaterial() As String
        Get
            Return CStr(Me("SagbarMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("SagbarMaterial").Value = Value
        End Set
    End Property

    Public Property SagbarCoating() As String
        Get
            Return CStr(Me("SagbarCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("SagbarCoating").Value = Value
        End Set
    End Property

    Public Property SagbarName() As String
        Get
            Return CStr(Me("SagbarName").Value)
        End Get
        Set(ByVal value As String)
            Me("SagbarName").Value = value
        End Set
    End Property

    Public Property SagbarCommodity() As String
        Get
            Return CStr(Me("SagbarCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("SagbarCommodity").Value = Value
        End Set
    End Property

    Public Property SagbarPrefix() As String
        Get
            Return CStr(Me("SagbarPrefix").Value)
        End Get
        Set(ByVal Value As String)
            Me("SagbarPrefix").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' The property is called SagbarRoleName, but its key is "SagbarModelRoleName". Code that reads
    ''' the entry by key must use the longer name, and the same inserted "Model" recurs in every
    ''' RoleName property below.
    ''' </summary>
    Public Property SagbarRoleName() As String
        Get
            Return CStr(Me("SagbarModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("SagbarModelRoleName").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The Others entry is free text. Nothing here splits it or checks it against the other Sagbar
    ''' entries.
    ''' </summary>
    Public Property SagbarOthers() As String
        Get
            Return CStr(Me("SagbarOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("SagbarOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The rigid fix strut entries mirror the sag bar ones key for key, with "RigidFixStrut" in
    ''' place of "Sagbar". Values in one family do not affect the other.
    ''' </summary>
    Public Property RigidFixStrutMaterial() As String
        Get
            Return CStr(Me("RigidFixStrutMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutMaterial").Value = Value
        End Set
    End Property

    Public Property RigidFixStrutCoating() As String
        Get
            Return CStr(Me("RigidFixStrutCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutCoating").Value = Value
        End Set
    End Property

    Public Property RigidFixStrutName() As String
        Get
            Return CStr(Me("RigidFixStrutName").Value)
        End Get
        Set(ByVal value As String)
            Me("RigidFixStrutName").Value = value
        End Set
    End Property


    Public Property RigidFixStrutCommodity() As String
        Get
            Return CStr(Me("RigidFixStrutCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutCommodity").Value = Value
        End Set
    End Property

    Public Property RigidFixStrutPrefix() As String
        Get
            Return CStr(Me("RigidFixStrutPrefix").Value)
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutPrefix").Value = Value
        End Set
    End Property


    Public Property RigidFixStrutRoleName() As String
        Get
            Return CStr(Me("RigidFixStrutModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutModelRoleName").Value = Value
        End Set
    End Property

    Public Property RigidFixStrutOthers() As String
        Get
            Return CStr(Me("RigidFixStrutOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("RigidFixStrutOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' VCR is used as it stands in both the property names and the keys. The seven VCR accessors
    ''' follow the rigid fix strut pattern exactly.
    ''' </summary>
    Public Property VCRMaterial() As String
        Get
            Return CStr(Me("VCRMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("VCRMaterial").Value = Value
        End Set
    End Property

    Public Property VCRCoating() As String
        Get
            Return CStr(Me("VCRCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("VCRCoating").Value = Value
        End Set
    End Property

    Public Property VCRName() As String
        Get
            Return CStr(Me("VCRName").Value)
        End Get
        Set(ByVal value As String)
            Me("VCRName").Value = value
        End Set
    End Property


    Public Property VCRCommodity() As String
        Get
            Return CStr(Me("VCRCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("VCRCommodity").Value = Value
        End Set
    End Property

    Public Property VCRPrefix() As String
        Get
            Return CStr(Me("VCRPrefix").Value)
        End Get
        Set(ByVal Value As String)
            Me("VCRPrefix").Value = Value
        End Set
    End Property


    Public Property VCRRoleName() As String
        Get
            Return CStr(Me("VCRModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("VCRModelRoleName").Value = Value
        End Set
    End Property

    Public Property VCROthers() As String
        Get
            Return CStr(Me("VCROthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("VCROthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The WCP accessors repeat the same seven suffixes on the WCP stem. A value written through
    ''' WCPName, for example, is read back unchanged by WCPName and by no other property in this
    ''' class.
    ''' </summary>
    Public Property WCPMaterial() As String
        Get
            Return CStr(Me("WCPMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("WCPMaterial").Value = Value
        End Set
    End Property

    Public Property WCPCoating() As String
        Get
            Return CStr(Me("WCPCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("WCPCoating").Value = Value
        End Set
    End Property

    Public Property WCPName() As String
        Get
            Return CStr(Me("WCPName").Value)
        End Get
        Set(ByVal value As String)
            Me("WCPName").Value = value
        End Set
    End Property

    Public Property WCPCommodity() As String
        Get
            Return CStr(Me("WCPCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("WCPCommodity").Value = Value
        End Set
    End Property

    Public Property WCPPrefix() As String
        Get
            Return CStr(Me("WCPPrefix").Value)
        End Get
        Set(ByVal Value As String)
            Me("WCPPrefix").Value = Value
        End Set
    End Property

    Public Property WCPRoleName() As String
        Get
            Return CStr(Me("WCPModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("WCPModelRoleName").Value = Value
        End Set
    End Property

    Public Property WCPOthers() As String
        Get
            Return CStr(Me("WCPOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("WCPOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' These TopHat text entries are stored whether or not UseTopHat reads True, because no
    ''' accessor consults the flag.
    ''' </summary>
    Public Property TopHatMaterial() As String
        Get
            Return CStr(Me("TopHatMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatMaterial").Value = Value
        End Set
    End Property

    Public Property TopHatCoating() As String
        Get
            Return CStr(Me("TopHatCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatCoating").Value = Value
        End Set
    End Property

    Public Property TopHatName() As String
        Get
            Return CStr(Me("TopHatName").Value)
        End Get
        Set(ByVal value As String)
            Me("TopHatName").Value = value
        End Set
    End Property

    Public Property TopHatCommodity() As String
        Get
            Return CStr(Me("TopHatCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatCommodity").Value = Value
        End Set
    End Property

    Public Property TopHatPrefix() As String
        Get
            Return CStr(Me("TopHatPrefix").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatPrefix").Value = Value
        End Set
    End Property

    Public Property TopHatRoleName() As String
        Get
            Return CStr(Me("TopHatModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatModelRoleName").Value = Value
        End Set
    End Property

    Public Property TopHatOthers() As String
        Get
            Return CStr(Me("TopHatOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The sleeve family uses its own "TopHatSleeve" keys, separate from the "TopHat" ones even
    ''' though one stem begins the other. Setting TopHatMaterial therefore leaves
    ''' TopHatSleeveMaterial untouched.
    ''' </summary>
    Public Property TopHatSleeveMaterial() As String
        Get
            Return CStr(Me("TopHatSleeveMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatSleeveMaterial").Value = Value
        End Set
    End Property

    Public Property TopHatSleeveCoating() As String
        Get
            Return CStr(Me("TopHatSleeveCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatSleeveCoating").Value = Value
        End Set
    End Property

    Public Property TopHatSleeveName() As String
        Get
            Return CStr(Me("TopHatSleeveName").Value)
        End Get
        Set(ByVal value As String)
            Me("TopHatSleeveName").Value = value
        End Set
    End Property

    Public Property TopHatSleeveCommodity() As String
        Get
            Return CStr(Me("TopHatSleeveCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatSleeveCommodity").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' In this family, RoleName is declared before Prefix. Declaration order has no effect on which
    ''' key each property uses.
    ''' </summary>
    Public Property TopHatSleeveRoleName() As String
        Get
            Return CStr(Me("TopHatSleeveModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatSleeveModelRoleName").Value = Value
        End Set
    End Property

    Public Property TopHatSleevePrefix() As String
        Get
            Return CStr(Me("TopHatSleevePrefix").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatSleevePrefix").Value = Value
        End Set
    End Property

    Public Property TopHatSleeveOthers() As String
        Get
            Return CStr(Me("TopHatSleeveOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("TopHatSleeveOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The ClampPlate keys pair with m_ClampPlateRole by name only; nothing in these accessors
    ''' links the entries to the role field.
    ''' </summary>
    Public Property ClampPlateMaterial() As String
        Get
            Return CStr(Me("ClampPlateMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("ClampPlateMaterial").Value = Value
        End Set
    End Property

    Public Property ClampPlateCoating() As String
        Get
            Return CStr(Me("ClampPlateCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("ClampPlateCoating").Value = Value
        End Set
    End Property

    Public Property ClampPlateName() As String
        Get
            Return CStr(Me("ClampPlateName").Value)
        End Get
        Set(ByVal Value As String)
            Me("ClampPlateName").Value = Value
        End Set
    End Property

    Public Property ClampPlateCommodity() As String
        Get
            Return CStr(Me("ClampPlateCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("ClampPlateCommodity").Value = Value
        End Set
    End Property

    Public Property ClampPlatePrefix() As String
        Get
            Return CStr(Me("ClampPlatePrefix").Value)
        End Get
        Set(ByVal Value As String)
            Me("ClampPlatePrefix").Value = Value
        End Set
    End Property

    Public Property ClampPlateRoleName() As String
        Get
            Return CStr(Me("ClampPlateModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("ClampPlateModelRoleName").Value = Value
        End Set
    End Property

    Public Property ClampPlateOthers() As String
        Get
            Return CStr(Me("ClampPlateOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("ClampPlateOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' These keys use "Counterform" with a lower-case f, while the role field is
    ''' m_CounterFormPlateRole. VB identifiers ignore case, but the key strings reach the indexer
    ''' exactly as written, so copy them from here rather than retyping them from the field name.
    ''' </summary>
    Public Property CounterformPlateMaterial() As String
        Get
            Return CStr(Me("CounterformPlateMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("CounterformPlateMaterial").Value = Value
        End Set
    End Property

    Public Property CounterformPlateCoating() As String
        Get
            Return CStr(Me("CounterformPlateCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("CounterformPlateCoating").Value = Value
        End Set
    End Property

    Public Property CounterformPlateName() As String
        Get
            Return CStr(Me("CounterformPlateName").Value)
        End Get
        Set(ByVal value As String)
            Me("CounterformPlateName").Value = value
        End Set
    End Property

    Public Property CounterformPlateCommodity() As String
        Get
            Return CStr(Me("CounterformPlateCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("CounterformPlateCommodity").Value = Value
        End Set
    End Property

    Public Property CounterformPlatePrefix() As String
        Get
            Return CStr(Me("CounterformPlatePrefix").Value)
        End Get
        Set(ByVal Value As String)
            Me("CounterformPlatePrefix").Value = Value
        End Set
    End Property

    Public Property CounterformPlateRoleName() As String
        Get
            Return CStr(Me("CounterformPlateModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("CounterformPlateModelRoleName").Value = Value
        End Set
    End Property

    Public Property CounterformPlateOthers() As String
        Get
            Return CStr(Me("CounterformPlateOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("CounterformPlateOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' m_EavesHangerData is a ColdRolledStrut field in the first declaration, and these text
    ''' accessors neither read nor fill it.
    ''' </summary>
    Public Property EavesHangerStrutMaterial() As String
        Get
            Return CStr(Me("EavesHangerStrutMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesHangerStrutMaterial").Value = Value
        End Set
    End Property

    Public Property EavesHangerStrutCoating() As String
        Get
            Return CStr(Me("EavesHangerStrutCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesHangerStrutCoating").Value = Value
        End Set
    End Property

    Public Property EavesHangerStrutName() As String
        Get
            Return CStr(Me("EavesHangerStrutName").Value)
        End Get
        Set(ByVal value As String)
            Me("EavesHangerStrutName").Value = value
        End Set
    End Property

    Public Property EavesHangerStrutCommodity() As String
        Get
            Return CStr(Me("EavesHangerStrutCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesHangerStrutCommodity").Value = Value
        End Set
    End Property

    Public Property EavesHangerStrutPrefix() As String
        Get
            Return CStr(Me("EavesHangerStrutPrefix").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesHangerStrutPrefix").Value = Value
        End Set
    End Property

    Public Property EavesHangerStrutRoleName() As String
        Get
            Return CStr(Me("EavesHangerStrutModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesHangerStrutModelRoleName").Value = Value
        End Set
    End Property

    Public Property EavesHangerStrutOthers() As String
        Get
            Return CStr(Me("EavesHangerStrutOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesHangerStrutOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The stiffener cleat family has six accessors in all, Material, Coating, Name, Commodity,
    ''' RoleName and Others, each keyed with "EavesStiffenerCleat".
    ''' </summary>
    Public Property EavesStiffenerCleatMaterial() As String
        Get
            Return CStr(Me("EavesStiffenerCleatMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatMaterial").Value = Value
        End Set
    End Property

    Public Property EavesStiffenerCleatCoating() As String
        Get
            Return CStr(Me("EavesStiffenerCleatCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatCoating").Value = Value
        End Set
    End Property

    Public Property EavesStiffenerCleatName() As String
        Get
            Return CStr(Me("EavesStiffenerCleatName").Value)
        End Get
        Set(ByVal value As String)
            Me("EavesStiffenerCleatName").Value = value
        End Set
    End Property

    Public Property EavesStiffenerCleatCommodity() As String
        Get
            Return CStr(Me("EavesStiffenerCleatCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatCommodity").Value = Value
        End Set
    End Property

    Public Property EavesStiffenerCleatRoleName() As String
        Get
            Return CStr(Me("EavesStiffenerCleatModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatModelRoleName").Value = Value
        End Set
    End Property

    Public Property EavesStiffenerCleatOthers() As String
        Get
            Return CStr(Me("EavesStiffenerCleatOthers").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesStiffenerCleatOthers").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' These text entries share the "EavesBraceCleat" stem with the EavesBraceCleat and
    ''' EavesBraceCleatChangeHand flags, but every key is a different string. The text entries and
    ''' the flags never overwrite each other.
    ''' </summary>
    Public Property EavesBraceCleatMaterial() As String
        Get
            Return CStr(Me("EavesBraceCleatMaterial").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatMaterial").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatCoating() As String
        Get
            Return CStr(Me("EavesBraceCleatCoating").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatCoating").Value = Value
        End Set
    End Property

    Public Property EavesBraceCleatName() As String
        Get
            Return CStr(Me("EavesBraceCleatName").Value)
        End Get
        Set(ByVal value As String)
            Me("EavesBraceCleatName").Value = value
        End Set
    End Property


    ''' <summary>
    ''' Like the other Commodity properties, this one converts the entry with CStr on read and
    ''' writes the incoming text without checking it.
    ''' </summary>
    Public Property EavesBraceCleatCommodity() As String
        Get
            Return CStr(Me("EavesBraceCleatCommodity").Value)
        End Get
        Set(ByVal Value As String)
            Me("EavesBraceCleatCommodity").Value = Value
        End Set
    End Property

#End Region


End Class
'End of Namespace
