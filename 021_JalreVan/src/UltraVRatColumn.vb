' Provides a COM-creatable object, derived from VCRAtColumnBase1, whose settings live as named
' entries reached through the inherited Item indexer. The constructor raises Version to at least
' 3, sets the manufacturer name, the defaults and template table names and the prompt identifier,
' and only then calls SupplyProperties. Each property in the region wraps one key: its getter
' returns Item(key).Value and its setter writes that same key, so the named entries, not fields,
' hold the state. Boolean flags are stored as 1 or 0, except FactoryAssembledVRCleats, which
' passes its Boolean straight through. The private role, strut, side-rail, beam and bolt fields
' are not touched by any of the properties.
Imports System
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports AstSTEELAUTOMATIONLib.DSC_PLACEMENT_TYPE
Imports AstSTEELAUTOMATIONLib.DSC_PLATE_WELD_TYPE
Imports AstSTEELAUTOMATIONLib.DSC_PROPERTY_SET
Imports AstSTEELAUTOMATIONLib.DSC_LOADING_TYPE
Imports AstSTEELAUTOMATIONLib.ApplicationConstants

<ComClass(UltraVRatColumn.ClassId, UltraVRatColumn.InterfaceId, UltraVRatColumn.EventsId)>
Partial Public Class UltraVRatColumn
    Inherits ASBaseLibrary.VCRAtColumnBase1


    ''' <summary>
    ''' These three GUIDs feed the ComClass attribute as the class, interface and events
    ''' identifiers, so changing any of them changes the COM identity clients use to create and bind
    ''' to this class.
    ''' </summary>
    Public Const ClassId As String = "f1dcdd39-8e15-427d-9051-0693cd289b51"
    Public Const InterfaceId As String = "f9e6f0db-03c4-4945-8e77-9e886b0a3446"
    Public Const EventsId As String = "95b09792-9a38-44e3-bee0-d3331ed1201d"

    ''' <summary>
    ''' Role references for the rail, fin plate, bolts, end cleats and welds; each starts as
    ''' Nothing, and none is read or assigned by the constructor or any property here.
    ''' </summary>
    Private m_PCRRole As Role
    Private m_PCSRole As Role
    Private m_VRRole As Role
    Private m_FinPlateRole As Role
    Private m_BoltsRole As Role
    Private m_LeftStrutEndCleatRole As Role
    Private m_RightStrutEndCleatRole As Role
    Private m_WeldsRole As Role
    Private m_FinPlateWeldsRole As Role
    ''' <summary>
    ''' The rail and the eaves hanger both use the ColdRolledStrut type, held as separate references
    ''' so each can carry its own data.
    ''' </summary>
    Private m_StrutData As ColdRolledStrut
    Private m_EavesHangerData As ColdRolledStrut
    ''' <summary>
    ''' Side rail objects are kept in an AstObjectsArr collection, and the field stays Nothing until
    ''' something assigns it.
    ''' </summary>
    Private m_SideRails As AstObjectsArr
    Private m_EavesBeam As StraightBeam
    ''' <summary>
    ''' These arrays are declared without bounds, so the left and right bolt arrays are Nothing
    ''' rather than empty until allocated, and any loop over them must check for Nothing before
    ''' reading Length.
    ''' </summary>
    Private m_StrutFixingBoltsLeft() As Bolt
    Private m_StrutFixingBoltsRight() As Bolt


    ''' <summary>
    ''' The constructor fixes the version floor and the table and prompt settings before
    ''' SupplyProperties runs, so that call sees these values rather than whatever the base
    ''' constructor left.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Version is only raised, never lowered: a stored 2 becomes 3, while a 5 stays 5.
        If Version < 3 Then
            Version = 3
        End If

        ' This manufacturer name is written to the inherited field, overriding any value the base
        ' constructor set.
        m_ManufacturerName = "LorbeViaUltra"
        ' The defaults table and the template table are named separately, so defaults and template
        ' rows can come from different tables.
        DefaultsTableName = "UK2_DFT_ZENLATROAccessories"
        TemplateTableName = "UK2_TPT_ZENLATROVerticalRailatColumn"


        ' The prompt is identified by a number passed to the base class, not by text.
        ApplicationPrompt = 83997
        ' This call comes last so it runs after every assignment above it; moving it earlier would
        ' let it run against the base-class values instead.
        SupplyProperties()

    End Sub

#Region "Properties"

    ''' <summary>
    ''' The getter returns True only when the stored value equals exactly 1, so 0, 2 or -1 all read
    ''' as False, and the setter writes back only 1 or 0.
    ''' </summary>
    Public Property EnableRailEndGap() As Boolean
        Get
            ' Comparing to 1 instead of converting to Boolean is what makes a stored 2 read as
            ' False here.
            If Me.Item("EnableRailEndGap").Value = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Writing 1 or 0, not True or False, keeps the stored entry numeric so the equality
            ' test in the getter matches.
            If value Then
                Me.Item("EnableRailEndGap").Value = 1
            Else
                Me.Item("EnableRailEndGap").Value = 0
            End If
        End Set
    End Property


    ''' <summary>
    ''' This property uses the same exact-1 rule as EnableRailEndGap: only a stored 1 reads True,
    ''' and writes are always 1 or 0.
    ''' </summary>
    Public Property IsCSection() As Boolean
        Get
            If Me.Item("IsCSection").Value = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.Item("IsCSection").Value = 1
            Else
                Me.Item("IsCSection").Value = 0
            End If
        End Set
    End Property


    ''' <summary>
    ''' String properties like this one return the stored value unchanged and convert it implicitly
    ''' to String, with no trimming or validation.
    ''' </summary>
    Public Property LotOrPhase() As String
        Get
            Return Me.Item("LotOrPhase").Value
        End Get
        Set(ByVal value As String)
            Me.Item("LotOrPhase").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property name and its storage key differ: VRatColumnFixingFace reads and writes
    ''' "VerticalRailatColumnFixingFace", so a rename of either must keep the key string intact.
    ''' </summary>
    Public Property VRatColumnFixingFace() As String
        Get
            Return Me.Item("VerticalRailatColumnFixingFace").Value
        End Get
        Set(ByVal value As String)
            Me.Item("VerticalRailatColumnFixingFace").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike its neighbours, this property calls Item without Me; it still resolves to the same
    ''' inherited indexer.
    ''' </summary>
    Public Property VerticalRailPCRSection() As String
        Get
            Return Item("VerticalRailPCRSection").Value
        End Get
        Set(ByVal value As String)
            Item("VerticalRailPCRSection").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is read and written as a Boolean with no 1-or-0 mapping. If the stored value is
    ''' numeric, Visual Basic's implicit conversion makes any nonzero number read True, unlike the
    ''' exact-1 test used by the other flags.
    ''' </summary>
    Public Property FactoryAssembledVRCleats() As Boolean
        Get
            ' The stored value is returned as is and converted to Boolean, so a stored 2 reads
            ' True here even though it would read False in EnableRailEndGap.
            Return Item("FactoryAssembledVRCleats").Value
        End Get
        Set(ByVal value As Boolean)
            Item("FactoryAssembledVRCleats").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The key "VerticalRailatColumnFixingMethod" is spelled out in full while the property name is
    ''' shortened, and the key must stay as written.
    ''' </summary>
    Public Property VRatColumnFixingMethod() As String
        Get
            Return Me.Item("VerticalRailatColumnFixingMethod").Value
        End Get
        Set(ByVal value As String)
            Me.Item("VerticalRailatColumnFixingMethod").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This handing flag uses the exact-1 rule: only a stored 1 reads True, and the setter writes 1
    ''' or 0.
    ''' </summary>
    Public Property VRatColumnChangeHanding() As Boolean
        Get
            If Me.Item("VerticalRailatColumnChangeHanding").Value = 1 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.Item("VerticalRailatColumnChangeHanding").Value = 1
            Else
                Me.Item("VerticalRailatColumnChangeHanding").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Numeric properties such as this offset return the stored value converted to Double, with no
    ''' range check on either read or write.
    ''' </summary>
    Public Property VRatColumnOffset() As Double
        Get
            Return Me.Item("VerticalRailatColumnOffset").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("VerticalRailatColumnOffset").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The plate thickness, width and end distance below are independent Double entries, and no
    ''' property ties them together or checks one against another.
    ''' </summary>
    Public Property VRatColumnPlateThickness() As Double
        Get
            Return Me.Item("VerticalRailatColumnPlateThickness").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("VerticalRailatColumnPlateThickness").Value = value
        End Set
    End Property

    Public Property VRatColumnPlateWidth() As Double
        Get
            Return Me.Item("VerticalRailatColumnPlateWidth").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("VerticalRailatColumnPlateWidth").Value = value
        End Set
    End Property

    Public Property VRatColumnPlateEndDistance() As Double
        Get
            Return Me.Item("VerticalRailatColumnPlateEndDistance").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("VerticalRailatColumnPlateEndDistance").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The gap and end distance follow the same pattern: a plain Double stored under a
    ''' "VerticalRailatColumn" key.
    ''' </summary>
    Public Property VRatColumnGap() As Double
        Get
            Return Me.Item("VerticalRailatColumnGap").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("VerticalRailatColumnGap").Value = value
        End Set
    End Property

    Public Property VRatColumnEndDistance() As Double
        Get
            Return Me.Item("VerticalRailatColumnEndDistance").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("VerticalRailatColumnEndDistance").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The fin plate weld entries are kept separately from the general weld entries further down,
    ''' each under its own "FinPlate" prefixed key.
    ''' </summary>
    Public Property FinPlateWeldSize() As Double
        Get
            Return Me.Item("FinPlateWeldSize").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("FinPlateWeldSize").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This distance is stored and returned as a plain Double, with nothing here relating it to the
    ''' upper weld.
    ''' </summary>
    Public Property FinPlateLowerWeldDistanceFromUpper() As Double
        Get
            Return Me.Item("FinPlateLowerWeldDistanceFromUpper").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("FinPlateLowerWeldDistanceFromUpper").Value = value
        End Set
    End Property

    Public Property FinPlateWeldSingleLength() As Double
        Get
            Return Me.Item("FinPlateWeldSingleLength").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("FinPlateWeldSingleLength").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This value is typed Integer, not Boolean, so it is stored and returned as a number with no
    ''' mapping to 1 or 0. A fractional stored value would be rounded by Visual Basic's conversion,
    ''' for example 2.5 to 2.
    ''' </summary>
    Public Property FinPlateWeldContinuous() As Integer
        Get
            Return Me.Item("FinPlateWeldContinuous").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("FinPlateWeldContinuous").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The weld text is free text stored as given.
    ''' </summary>
    Public Property FinPlateWeldText() As String
        Get
            Return Me.Item("FinPlateWeldText").Value
        End Get
        Set(ByVal value As String)
            Me.Item("FinPlateWeldText").Value = value
        End Set
    End Property

    Public Property FinPlateMaterial() As String
        Get
            Return Me.Item("FinPlateMaterial").Value
        End Get
        Set(ByVal value As String)
            Me.Item("FinPlateMaterial").Value = value
        End Set
    End Property

    Public Property FinPlateCoating() As String
        Get
            Return Me.Item("FinPlateCoating").Value
        End Get
        Set(ByVal value As String)
            Me.Item("FinPlateCoating").Value = value
        End Set
    End Property

    Public Property FinPlateName() As String
        Get
            Return Me.Item("FinPlateName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("FinPlateName").Value = value
        End Set
    End Property

    Public Property FinPlateCommodity() As String
        Get
            Return Me.Item("FinPlateCommodity").Value
        End Get
        Set(ByVal value As String)
            Me.Item("FinPlateCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property name and its key differ: FinPlateRoleName reads and writes
    ''' "FinPlateModelRoleName", so code looking up the key by the property name will not find it.
    ''' </summary>
    Public Property FinPlateRoleName() As String
        Get
            Return Me.Item("FinPlateModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("FinPlateModelRoleName").Value = value
        End Set
    End Property

    Public Property FinPlateOthers() As String
        Get
            Return Me.Item("FinPlateOthers").Value
        End Get
        Set(ByVal value As String)
            Me.Item("FinPlateOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows hides the base member of the same name, so code holding a VCRAtColumnBase1 reference
    ''' reaches the base member, not this one, even though both use the "BoltsType" entry here. The
    ''' same applies to BoltsGrade, BoltsAssembly and BoltsCoating.
    ''' </summary>
    Public Shadows Property BoltsType() As String
        Get
            Return Me.Item("BoltsType").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsType").Value = value
        End Set
    End Property

    Public Shadows Property BoltsGrade() As String
        Get
            Return Me.Item("BoltsGrade").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsGrade").Value = value
        End Set
    End Property

    Public Shadows Property BoltsAssembly() As String
        Get
            Return Me.Item("BoltsAssembly").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsAssembly").Value = value
        End Set
    End Property

    Public Shadows Property BoltsCoating() As String
        Get
            Return Me.Item("BoltsCoating").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the four bolt properties above it, this one is not marked Shadows, so it adds a
    ''' member rather than hiding one.
    ''' </summary>
    Public Property BoltsModelRoleName() As String
        Get
            Return Me.Item("BoltsModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The upper weld type, surface shape and preparation are stored as Integer codes; their
    ''' meaning is not defined by the code here.
    ''' </summary>
    Public Property UpperWeldType() As Integer
        Get
            Return Me.Item("UpperWeldType").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("UpperWeldType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' A stored non-integer value would be rounded when converted to Integer, as with the other
    ''' code-valued weld entries.
    ''' </summary>
    Public Property UpperWeldSurfaceShape() As Integer
        Get
            Return Me.Item("UpperWeldSurfaceShape").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("UpperWeldSurfaceShape").Value = value
        End Set
    End Property

    Public Property UpperWeldPreparation() As Integer
        Get
            Return Me.Item("UpperWeldPreparation").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("UpperWeldPreparation").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Weld sizes are Doubles, so fractional sizes pass through unchanged, unlike the Integer code
    ''' fields next to them.
    ''' </summary>
    Public Property UpperWeldSize() As Double
        Get
            Return Me.Item("UpperWeldSize").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("UpperWeldSize").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The lower weld entries mirror the upper ones key for key, with "Lower" in place of "Upper".
    ''' </summary>
    Public Property LowerWeldType() As Integer
        Get
            Return Me.Item("LowerWeldType").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("LowerWeldType").Value = value
        End Set
    End Property

    Public Property LowerWeldSurfaceShape() As Integer
        Get
            Return Me.Item("LowerWeldSurfaceShape").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("LowerWeldSurfaceShape").Value = value
        End Set
    End Property

    Public Property LowerWeldPreparation() As Integer
        Get
            Return Me.Item("LowerWeldPreparation").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("LowerWeldPreparation").Value = value
        End Set
    End Property

    Public Property LowerWeldSize() As Double
        Get
            Return Me.Item("LowerWeldSize").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("LowerWeldSize").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This distance uses its own key, separate from "FinPlateLowerWeldDistanceFromUpper", so
    ''' setting one does not change the other.
    ''' </summary>
    Public Property LowerWeldDistanceFromUpper() As Double
        Get
            Return Me.Item("LowerWeldDistanceFromUpper").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("LowerWeldDistanceFromUpper").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The location is held as a string, not as a numeric code like the weld types.
    ''' </summary>
    Public Property WeldLocation() As String
        Get
            Return Me.Item("WeldLocation").Value
        End Get
        Set(ByVal value As String)
            Me.Item("WeldLocation").Value = value
        End Set
    End Property

    Public Property WeldSingleLength() As Double
        Get
            Return Me.Item("WeldSingleLength").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("WeldSingleLength").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is stored as an Integer, like FinPlateWeldContinuous, and is not mapped to 1 or 0.
    ''' </summary>
    Public Property WeldContinuous() As Integer
        Get
            Return Me.Item("WeldContinuous").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("WeldContinuous").Value = value
        End Set
    End Property

    Public Property WeldText() As String
        Get
            Return Me.Item("WeldText").Value
        End Get
        Set(ByVal value As String)
            Me.Item("WeldText").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The PCR group (material, coating, name, commodity, model role name, prefix, others) is a set
    ''' of plain string pass-throughs, each under a key that matches its property name.
    ''' </summary>
    Public Property PCRMaterial() As String
        Get
            Return Me.Item("PCRMaterial").Value
        End Get
        Set(value As String)
            Me.Item("PCRMaterial").Value = value
        End Set
    End Property

    Public Property PCRCoating() As String
        Get
            Return Me.Item("PCRCoating").Value
        End Get
        Set(value As String)
            Me.Item("PCRCoating").Value = value
        End Set
    End Property

    Public Property PCRName() As String
        Get
            Return Me.Item("PCRName").Value
        End Get
        Set(value As String)
            Me.Item("PCRName").Value = value
        End Set
    End Property

    Public Property PCRCommodity() As String
        Get
            Return Me.Item("PCRCommodity").Value
        End Get
        Set(value As String)
            Me.Item("PCRCommodity").Value = value
        End Set
    End Property

    Public Property PCRModelRoleName() As String
        Get
            Return Me.Item("PCRModelRoleName").Value
        End Get
        Set(value As String)
            Me.Item("PCRModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The prefix is stored as given; nothing here combines it with the name.
    ''' </summary>
    Public Property PCRPrefix() As String
        Get
            Return Me.Item("PCRPrefix").Value
        End Get
        Set(value As String)
            Me.Item("PCRPrefix").Value = value
        End Set
    End Property

    Public Property PCROthers() As String
        Get
            Return Me.Item("PCROthers").Value
        End Get
        Set(value As String)
            Me.Item("PCROthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The PCS group uses the same seven string entries as the PCR group, keyed with "PCS" instead
    ''' of "PCR", so the two sets can be changed independently.
    ''' </summary>
    Public Property PCSMaterial() As String
        Get
            Return Me.Item("PCSMaterial").Value
        End Get
        Set(value As String)
            Me.Item("PCSMaterial").Value = value
        End Set
    End Property

    Public Property PCSCoating() As String
        Get
            Return Me.Item("PCSCoating").Value
        End Get
        Set(value As String)
            Me.Item("PCSCoating").Value = value
        End Set
    End Property

    Public Property PCSName() As String
        Get
            Return Me.Item("PCSName").Value
        End Get
        Set(value As String)
            Me.Item("PCSName").Value = value
        End Set
    End Property

    Public Property PCSCommodity() As String
        Get
            Return Me.Item("PCSCommodity").Value
        End Get
        Set(value As String)
            Me.Item("PCSCommodity").Value = value
        End Set
    End Property

    Public Property PCSModelRoleName() As String
        Get
            Return Me.Item("PCSModelRoleName").Value
        End Get
        Set(value As String)
            Me.Item("PCSModelRoleName").Value = value
        End Set
    End Property

    Public Property PCSPrefix() As String
        Get
            Return Me.Item("PCSPrefix").Value
        End Get
        Set(value As String)
            Me.Item("PCSPrefix").Value = value
        End Set
    End Property

    Public Property PCSOthers() As String
        Get
            Return Me.Item("PCSOthers").Value
        End Get
        Set(value As String)
            Me.Item("PCSOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The vertical rail group has the same seven string entries again, under "VerticalRail" keys.
    ''' </summary>
    Public Property VerticalRailMaterial() As String
        Get
            Return Me.Item("VerticalRailMaterial").Value
        End Get
        Set(value As String)
            Me.Item("VerticalRailMaterial").Value = value
        End Set
    End Property

    Public Property VerticalRailCoating() As String
        Get
            Return Me.Item("VerticalRailCoating").Value
        End Get
        Set(value As String)
            Me.Item("VerticalRailCoating").Value = value
        End Set
    End Property

    Public Property VerticalRailName() As String
        Get
            Return Me.Item("VerticalRailName").Value
        End Get
        Set(value As String)
            Me.Item("VerticalRailName").Value = value
        End Set
    End Property

    Public Property VerticalRailCommodity() As String
        Get
            Return Me.Item("VerticalRailCommodity").Value
        End Get
        Set(value As String)
            Me.Item("VerticalRailCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The key matches the property name here, unlike FinPlateRoleName, whose key adds "Model".
    ''' </summary>
    Public Property VerticalRailModelRoleName() As String
        Get
            Return Me.Item("VerticalRailModelRoleName").Value
        End Get
        Set(value As String)
            Me.Item("VerticalRailModelRoleName").Value = value
        End Set
    End Property

    Public Property VerticalRailPrefix() As String
        Get
            Return Me.Item("VerticalRailPrefix").Value
        End Get
        Set(value As String)
            Me.Item("VerticalRailPrefix").Value = value
        End Set
    End Property

    Public Property VerticalRailOthers() As String
        Get
            Return Me.Item("VerticalRailOthers").Value
        End Get
        Set(value As String)
            Me.Item("VerticalRailOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The end cleat group has only six entries, with no prefix property, unlike the PCR, PCS and
    ''' vertical rail groups.
    ''' </summary>
    Public Property EndCleatMaterial() As String
        Get
            Return Me.Item("EndCleatMaterial").Value
        End Get
        Set(value As String)
            Me.Item("EndCleatMaterial").Value = value
        End Set
    End Property

    Public Property EndCleatCoating() As String
        Get
            Return Me.Item("EndCleatCoating").Value
        End Get
        Set(value As String)
            Me.Item("EndCleatCoating").Value = value
        End Set
    End Property

    Public Property EndCleatName() As String
        Get
            Return Me.Item("EndCleatName").Value
        End Get
        Set(value As String)
            Me.Item("EndCleatName").Value = value
        End Set
    End Property

    Public Property EndCleatCommodity() As String
        Get
            Return Me.Item("EndCleatCommodity").Value
        End Get
        Set(value As String)
            Me.Item("EndCleatCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' One model role name serves the end cleats; no left or right key is kept for it, even though
    ''' left and right cleat roles are kept as separate fields.
    ''' </summary>
    Public Property EndCleatModelRoleName() As String
        Get
            Return Me.Item("EndCleatModelRoleName").Value
        End Get
        Set(value As String)
            Me.Item("EndCleatModelRoleName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the last end cleat entry, a free-form string stored as given, like the other
    ''' "Others" properties.
    ''' </summary>
    Public Property EndCleatOthers() As String
        Get
            Return Me.Item("EndCleatOthers").Value
        End Get
        Set(value As String)
            Me.Item("EndCleatOthers").Value = value
        End Set
    End Property
#End Region




End Class
