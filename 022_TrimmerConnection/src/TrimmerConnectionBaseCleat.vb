' Builds a base cleat connection at one end of a single selected beam, as a rule object the host
' calls through COM. Query has the user pick the beam and end, then stores them in the joint's
' inputs and properties and checks the template table. CreateObjects later rebuilds every part
' from those stored values alone. All settings live as named entries registered by
' SupplyProperties, and each property reads or writes one entry by string key. CreateObjects works
' out base points from the member's end cross-section, then takes either a formed-end path for the
' "HIS WCP" section or a cleat path with optional packer, shortening, bolts or weld.
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.GeometryHelpers
Imports ASBaseLibrary.CreateASObjects

Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

''' <summary>
''' The three GUID constants below feed this attribute and give the class its COM class, interface
''' and events identities; changing any of them makes the host see a different registered class.
''' </summary>
<ComClass(TrimmerConnectionBaseCleat.ClassId, TrimmerConnectionBaseCleat.InterfaceId, TrimmerConnectionBaseCleat.EventsId)> _
Public Class TrimmerConnectionBaseCleat
    Inherits ASRuleBase
#Region "GUIDs"
    ''' <summary>
    ''' These strings must stay valid, distinct GUID text, because ComClass uses them verbatim as
    ''' registration identifiers.
    ''' </summary>
    Public Const ClassId As String = "de763822-03cc-476f-925b-353f6c7422e6"
    Public Const InterfaceId As String = "5527e4f2-42a6-4227-b363-1215d1381141"
    Public Const EventsId As String = "f099fcf6-20c8-4898-93a3-66f5d41cf16e"
#End Region

#Region " Class members "

    Const RULE_FIRST_VERSION As Integer = 1
    Const CURRENT_RULE_VERSION As Integer = 2

    ''' <summary>
    ''' Holds the member chosen in Query. CreateObjects does not rely on that value; it reloads the
    ''' member from ThisJoint.InputObjects(0), so a rebuild depends only on the stored input.
    ''' </summary>
    Private m_Main_Member As StraightBeam
    ''' <summary>
    ''' Used only by validation, which asks it through MemberAvailability whether the main member is
    ''' acceptable.
    ''' </summary>
    Dim m_TCObject As New TrimmerConnection
    ''' <summary>
    ''' Collects each created part, weld, bolt, shortening and notch. CreateObjects replaces it with
    ''' a new array at the start of every run and hands it to ThisJoint.CreatedObjects at the end.
    ''' CreateContour also appends to it, so it must exist before any notch is made.
    ''' </summary>
    Dim m_ResultObjects As AstObjectsArr
    Dim m_InputObjects As AstObjectsArr



#End Region
#Region " Constructor "
    ''' <summary>
    ''' Sets the identifiers the base class uses for the prompt, dialog title, version and the
    ''' defaults and template tables. It then registers the properties, so every accessor has an
    ''' entry to read from the moment the object exists.
    ''' </summary>
    Public Sub New()
        ApplicationPrompt = 91035
        Dialogs.MainTitle = ApplicationPrompt


        ' Each registration in SupplyProperties passes a number from 1 to 3 in its fourth
        ' argument, none above this value.
        Version = 3
        ' The template table named here is the one Query checks through CheckTemplateTable, after
        ' the main member's profile key has been written.
        DefaultsTableName = "UK2_DFT_TrimmerConnection"
        TemplateTableName = "UK2_TPT_TrimmerConnection_BaseCleat"

        ' Must come after the assignments above; every accessor below looks its value up by key
        ' among the entries this call adds.
        SupplyProperties()
    End Sub
#End Region
#Region " Class properties "
    ''' <summary>
    ''' In CreateObjects, when this is true and UseCSKBoltSec is false, the secondary bolt
    ''' coordinate system gets two extra quarter turns about X, a half turn in total, which flips
    ''' its Y and Z axes.
    ''' </summary>
    Public Property BoltInvert() As Boolean
        Get
            Return CBool(Me("BoltInvert").Value)
        End Get
        Set(value As Boolean)
            Me("BoltInvert").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Written rather than read by CreateObjects, on the alternative-cleat path: true when the
    ''' created section's depth equals its width, compared exactly as doubles, and then saved with
    ''' the joint.
    ''' </summary>
    Public Property equalAngle() As Boolean
        Get
            Return CBool(Me("equalAngle").Value)
        End Get
        Set(value As Boolean)
            Me("equalAngle").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Set by CreateObjects to true when CleatMatch.PlateName is "none" and the section name does
    ''' not start with "ULT". It follows that test alone, even on runs where no packer is built.
    ''' </summary>
    Public Property PackPlateTabExist() As Boolean
        Get
            Return CBool(Me("PackPlateTabExist").Value)
        End Get
        Set(value As Boolean)
            Me("PackPlateTabExist").Value = value
        End Set
    End Property
    ''' <summary>
    ''' CreateObjects forces this to false whenever the main member's section name does not start
    ''' with "MET", and SaveData stores the forced value. A true setting therefore survives only on
    ''' such sections, and even then it affects bolting only when StandardCleat is also true.
    ''' </summary>
    Public Property UseRCR() As Boolean
        Get
            Return CBool(Me("UseRCR").Value)
        End Get
        Set(value As Boolean)
            Me("UseRCR").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by a stored joint entry rather than a field, despite its prefix. Query writes CInt of
    ''' the selected BeamEnd. CreateObjects tests it as 1 versus anything else in most places, tests
    ''' 2 explicitly for point swaps and cleat orientation, and casts it for PhysicalCSAt and
    ''' addBeamShortening.
    ''' </summary>
    Public Property m_BeamEnd() As Integer
        Get
            Return CInt(Me("m_BeamEnd").Value)
        End Get
        Set(value As Integer)
            Me("m_BeamEnd").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the entry keyed "MainMember", not "m_MainMemberName". Query stores the
    ''' profile key here before CheckTemplateTable. CreateObjects writes the section name twice and
    ''' then the key, so the key is what SaveData stores.
    ''' </summary>
    Public Property m_MainMemberName() As String
        Get
            Return CStr(Me("MainMember").Value)
        End Get
        Set(value As String)
            Me("MainMember").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as the integer 1 or 0 rather than a Boolean, matching the 0 default registered in
    ''' SupplyProperties. The getter compares with 1, so any other stored number reads as False.
    ''' </summary>
    Public Property WCPExist() As Boolean
        Get
            If Me("WCPExist").Value = 1 Then Return True
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                Me("WCPExist").Value = 1
            Else
                Me("WCPExist").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' When placing the shortening plane, CreateObjects compares this with "Enddiststd",
    ''' "EnddistNonStd" and "Clearance". Any other text, including empty, leaves the plane at the
    ''' bolt-line point shifted by the back mark only.
    ''' </summary>
    Public Property SecEndSetout() As String
        Get
            Return CStr(Me("SecEndSetout").Value)
        End Get
        Set(value As String)
            Me("SecEndSetout").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Integer offset used only when SecEndSetout is "Clearance". The shortening plane then moves
    ''' this far along the end coordinate system's X axis from the member end, negative at end 1,
    ''' with no back-mark shift.
    ''' </summary>
    Public Property Clearance() As Integer
        Get
            Return CInt(Me("Clearance").Value)
        End Get
        Set(value As Integer)
            Me("Clearance").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Distance stepped back from the back-mark point when SecEndSetout is "EnddistNonStd"; the
    ''' worked numbers are at the shortening plane in CreateObjects.
    ''' </summary>
    Public Property EndDist_Base() As Integer
        Get
            Return CInt(Me("EndDist_Base").Value)
        End Get
        Set(value As Integer)
            Me("EndDist_Base").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Starting value of the local packer flag in CreateObjects, which the bolted-plate,
    ''' SwapCleatSide or SwapCleatOrient options then clear. It also blocks the BoltInvert half
    ''' turn, even when no packer ends up being used.
    ''' </summary>
    Public Property UseCSKBoltSec() As Boolean
        Get
            Return CBool(Me("UseCSKBoltSec").Value)
        End Get
        Set(value As Boolean)
            Me("UseCSKBoltSec").Value = value
        End Set
    End Property
    Public Property AutoFormDirection() As String
        Get
            Return CStr(Me("AutoFormDirection").Value)
        End Get
        Set(value As String)
            Me("AutoFormDirection").Value = value
        End Set
    End Property

#Region " Where used and why "
    Public Property BoltArrangement() As String
        Get
            'Attribute Name is  BoltArrangement
            Return CStr(Me("BoltArrangement").Value)
        End Get
        Set(value As String)
            Me("BoltArrangement").Value = value
        End Set
    End Property
    Public Property TypePBoltDiameter() As String
        Get
            'Attribute Name is  TypePBoltDiameter
            Return CStr(Me("TypePBoltDiameter").Value)
        End Get
        Set(value As String)
            Me("TypePBoltDiameter").Value = value
        End Set
    End Property
    Public Property TypePBoltCentres() As String
        Get
            'Attribute Name is  TypePBoltCentres
            Return CStr(Me("TypePBoltCentres").Value)
        End Get
        Set(value As String)
            Me("TypePBoltCentres").Value = value
        End Set
    End Property
    Public Property TypeWNumberOfBolts() As String
        Get
            'Attribute Name is  TypeWNumberOfBolts
            Return CStr(Me("TypeWNumberOfBolts").Value)
        End Get
        Set(value As String)
            Me("TypeWNumberOfBolts").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Together with FixingBoltGrade, passed as the bolt type for the fixing bolts into the cleat
    ''' or formed end.
    ''' </summary>
    Public Property FixingBoltType() As String
        Get
            'Attribute Name is  FixingBoltType
            Return CStr(Me("FixingBoltType").Value)
        End Get
        Set(value As String)
            Me("FixingBoltType").Value = value
        End Set
    End Property
    Public Property FixingBoltGrade() As String
        Get
            'Attribute Name is  FixingBoltGrade
            Return CStr(Me("FixingBoltGrade").Value)
        End Get
        Set(value As String)
            Me("FixingBoltGrade").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Length of the fixing bolts. CreateObjects sets ScrewLength to it and makes
    ''' BindingLengthAddition the difference between it and the binding length read from the
    ''' connected part's bind mark.
    ''' </summary>
    Public Property FixingBoltLength() As Integer
        Get
            'Attribute Name is  FixingBoltLength
            Return CInt(Me("FixingBoltLength").Value)
        End Get
        Set(value As Integer)
            Me("FixingBoltLength").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Replaces CleatMatch.PPThickness as the packer thickness when CleatMatch.PlateName is "none"
    ''' and the section name does not start with "ULT". It then sets both the rectangular packer's
    ''' thickness and how far the base points move along the end Y axis.
    ''' </summary>
    Public Property HPlateThickness() As Double
        Get
            'Attribute Name is  HPlateThickness
            Return CDbl(Me("HPlateThickness").Value)
        End Get
        Set(value As Double)
            Me("HPlateThickness").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Width of the rectangular packer created when CleatMatch.PlateName is "none" and the section
    ''' is not "ULT"-prefixed.
    ''' </summary>
    Public Property HPlateWidth() As Double
        Get
            'Attribute Name is  HPlateWidth
            Return CDbl(Me("HPlateWidth").Value)
        End Get
        Set(value As Double)
            Me("HPlateWidth").Value = value
        End Set
    End Property
    Public Property HPlateEndDistance() As Double
        Get
            'Attribute Name is  HPlateEndDistance
            Return CDbl(Me("HPlateEndDistance").Value)
        End Get
        Set(value As Double)
            Me("HPlateEndDistance").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Hole size in the rectangular packer. The bolt's hole there gets a tolerance of this value
    ''' minus CleatMatch.BoltFlangeDia, so 22 against a 20 bolt gives 2.
    ''' </summary>
    Public Property HPlateHoleDia() As Double
        Get
            'Attribute Name is  HPlateHoleDia
            Return CDbl(Me("HPlateHoleDia").Value)
        End Get
        Set(value As Double)
            Me("HPlateHoleDia").Value = value
        End Set
    End Property


#End Region


#Region "Rule properties without any where used"
    ''' <summary>
    ''' Applied as MainPartPrefix to the cleat on both the standard and the alternative path.
    ''' </summary>
    Public Property CleatPrefix() As String
        Get
            'Attribute Name is  CleatPrefix
            Return CStr(Me("CleatPrefix").Value)
        End Get
        Set(value As String)
            Me("CleatPrefix").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Applied as MainPartPrefix to both packer kinds, the catalogue plate and the rectangular
    ''' plate. Each still takes its other attributes from its own PackPlate or NSPackPlate set.
    ''' </summary>
    Public Property PackPlatePrefix() As String
        Get
            'Attribute Name is  PackPlatePrefix
            Return CStr(Me("PackPlatePrefix").Value)
        End Get
        Set(value As String)
            Me("PackPlatePrefix").Value = value
        End Set
    End Property

    Public Property Lot_Phase() As String
        Get
            'Attribute Name is  Lot_Phase
            Return CStr(Me("Lot_Phase").Value)
        End Get
        Set(value As String)
            Me("Lot_Phase").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The material, coating, name, commodity and note entries in this Cleat group go to the
    ''' standard cleat. An empty commodity leaves the part's ItemNumber untouched, because
    ''' CreateObjects assigns it only for non-empty text.
    ''' </summary>
    Public Property CleatMaterial() As String
        Get
            'Attribute Name is  CleatMaterial
            Return CStr(Me("CleatMaterial").Value)
        End Get
        Set(value As String)
            Me("CleatMaterial").Value = value
        End Set
    End Property
    Public Property CleatCoating() As String
        Get
            'Attribute Name is  CleatCoating
            Return CStr(Me("CleatCoating").Value)
        End Get
        Set(value As String)
            Me("CleatCoating").Value = value
        End Set
    End Property
    Public Property CleatName() As String
        Get
            'Attribute Name is  CleatName
            Return CStr(Me("CleatName").Value)
        End Get
        Set(value As String)
            Me("CleatName").Value = value
        End Set
    End Property
    Public Property CleatCommodity() As String
        Get
            'Attribute Name is  CleatCommodity
            Return CStr(Me("CleatCommodity").Value)
        End Get
        Set(value As String)
            Me("CleatCommodity").Value = value
        End Set
    End Property
    Public Property CleatModelRole() As String
        Get
            'Attribute Name is  CleatModelRole
            Return CStr(Me("CleatModelRole").Value)
        End Get
        Set(value As String)
            Me("CleatModelRole").Value = value
        End Set
    End Property
    Public Property CleatOthers() As String
        Get
            'Attribute Name is  CleatOthers
            Return CStr(Me("CleatOthers").Value)
        End Get
        Set(value As String)
            Me("CleatOthers").Value = value
        End Set
    End Property
    Public Property SpecialPartMaterial() As String
        Get
            'Attribute Name is  SpecialPartMaterial
            Return CStr(Me("SpecialPartMaterial").Value)
        End Get
        Set(value As String)
            Me("SpecialPartMaterial").Value = value
        End Set
    End Property
    Public Property SpecialPartCoating() As String
        Get
            'Attribute Name is  SpecialPartCoating
            Return CStr(Me("SpecialPartCoating").Value)
        End Get
        Set(value As String)
            Me("SpecialPartCoating").Value = value
        End Set
    End Property
    Public Property SpecialPartName() As String
        Get
            'Attribute Name is  SpecialPartName
            Return CStr(Me("SpecialPartName").Value)
        End Get
        Set(value As String)
            Me("SpecialPartName").Value = value
        End Set
    End Property
    Public Property SpecialPartCommodity() As String
        Get
            'Attribute Name is  SpecialPartCommodity
            Return CStr(Me("SpecialPartCommodity").Value)
        End Get
        Set(value As String)
            Me("SpecialPartCommodity").Value = value
        End Set
    End Property
    Public Property SpecialPartModelRole() As String
        Get
            'Attribute Name is  SpecialPartModelRole
            Return CStr(Me("SpecialPartModelRole").Value)
        End Get
        Set(value As String)
            Me("SpecialPartModelRole").Value = value
        End Set
    End Property
    Public Property SpecialPartOthers() As String
        Get
            'Attribute Name is  SpecialPartOthers
            Return CStr(Me("SpecialPartOthers").Value)
        End Get
        Set(value As String)
            Me("SpecialPartOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' This group is applied to the formed end created on the "HIS WCP" path; FormedEndModelRole
    ''' names its role.
    ''' </summary>
    Public Property FormedEndMaterial() As String
        Get
            'Attribute Name is  FormedEndMaterial
            Return CStr(Me("FormedEndMaterial").Value)
        End Get
        Set(value As String)
            Me("FormedEndMaterial").Value = value
        End Set
    End Property
    Public Property FormedEndCoating() As String
        Get
            'Attribute Name is  FormedEndCoating
            Return CStr(Me("FormedEndCoating").Value)
        End Get
        Set(value As String)
            Me("FormedEndCoating").Value = value
        End Set
    End Property
    Public Property FormedEndName() As String
        Get
            'Attribute Name is  FormedEndName
            Return CStr(Me("FormedEndName").Value)
        End Get
        Set(value As String)
            Me("FormedEndName").Value = value
        End Set
    End Property
    Public Property FormedEndCommodity() As String
        Get
            'Attribute Name is  FormedEndCommodity
            Return CStr(Me("FormedEndCommodity").Value)
        End Get
        Set(value As String)
            Me("FormedEndCommodity").Value = value
        End Set
    End Property
    Public Property FormedEndModelRole() As String
        Get
            'Attribute Name is  FormedEndModelRole
            Return CStr(Me("FormedEndModelRole").Value)
        End Get
        Set(value As String)
            Me("FormedEndModelRole").Value = value
        End Set
    End Property
    Public Property FormedEndOthers() As String
        Get
            'Attribute Name is  FormedEndOthers
            Return CStr(Me("FormedEndOthers").Value)
        End Get
        Set(value As String)
            Me("FormedEndOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This group is applied to the catalogue packer built from CleatMatch.PlateClassName and
    ''' PlateName; PackPlateModelRole names its role.
    ''' </summary>
    Public Property PackPlateMaterial() As String
        Get
            'Attribute Name is  PackPlateMaterial
            Return CStr(Me("PackPlateMaterial").Value)
        End Get
        Set(value As String)
            Me("PackPlateMaterial").Value = value
        End Set
    End Property
    Public Property PackPlateCoating() As String
        Get
            'Attribute Name is  PackPlateCoating
            Return CStr(Me("PackPlateCoating").Value)
        End Get
        Set(value As String)
            Me("PackPlateCoating").Value = value
        End Set
    End Property
    Public Property PackPlateName() As String
        Get
            'Attribute Name is  PackPlateName
            Return CStr(Me("PackPlateName").Value)
        End Get
        Set(value As String)
            Me("PackPlateName").Value = value
        End Set
    End Property
    Public Property PackPlateCommodity() As String
        Get
            'Attribute Name is  PackPlateCommodity
            Return CStr(Me("PackPlateCommodity").Value)
        End Get
        Set(value As String)
            Me("PackPlateCommodity").Value = value
        End Set
    End Property
    Public Property PackPlateModelRole() As String
        Get
            'Attribute Name is  PackPlateModelRole
            Return CStr(Me("PackPlateModelRole").Value)
        End Get
        Set(value As String)
            Me("PackPlateModelRole").Value = value
        End Set
    End Property
    Public Property PackPlateOthers() As String
        Get
            'Attribute Name is  PackPlateOthers
            Return CStr(Me("PackPlateOthers").Value)
        End Get
        Set(value As String)
            Me("PackPlateOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Bolt type for the bolts through the cleat. When the packer flag is active on a member that
    ''' is not "HIS WCP", the literal "CSK" is used instead.
    ''' </summary>
    Public Property BoltType() As String
        Get
            'Attribute Name is  BoltType
            Return CStr(Me("BoltType").Value)
        End Get
        Set(value As String)
            Me("BoltType").Value = value
        End Set
    End Property
    Public Property BoltGrade() As String
        Get
            'Attribute Name is  BoltGrade
            Return CStr(Me("BoltGrade").Value)
        End Get
        Set(value As String)
            Me("BoltGrade").Value = value
        End Set
    End Property
    Public Property BoltAssembly() As String
        Get
            'Attribute Name is  BoltAssembly
            Return CStr(Me("BoltAssembly").Value)
        End Get
        Set(value As String)
            Me("BoltAssembly").Value = value
        End Set
    End Property
    Public Property BoltCoating() As String
        Get
            'Attribute Name is  BoltCoating
            Return CStr(Me("BoltCoating").Value)
        End Get
        Set(value As String)
            Me("BoltCoating").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Base of both bolt role names: "#1" is appended for the bolts through the cleat and "#2" for
    ''' the fixing bolts.
    ''' </summary>
    Public Property BoltModelRole() As String
        Get
            'Attribute Name is  BoltModelRole
            Return CStr(Me("BoltModelRole").Value)
        End Get
        Set(value As String)
            Me("BoltModelRole").Value = value
        End Set
    End Property


    ''' <summary>
    ''' Written by CreateObjects from whether the section name starts with "MET", then saved with
    ''' the joint.
    ''' </summary>
    Public Property TalvedexExist() As Boolean
        Get
            'Attribute Name is TalvedexExist
            Return CBool(Me("TalvedexExist").Value)
        End Get
        Set(value As Boolean)
            Me("TalvedexExist").Value = value
        End Set
    End Property
    ''' <summary>
    ''' This NSPackPlate group styles the rectangular packer built when CleatMatch.PlateName is
    ''' "none" and the section is not "ULT"-prefixed.
    ''' </summary>
    Public Property NSPackPlateMaterial() As String
        Get
            'Attribute Name is  NSPackPlateMaterial
            Return CStr(Me("NSPackPlateMaterial").Value)
        End Get
        Set(value As String)
            Me("NSPackPlateMaterial").Value = value
        End Set
    End Property
    Public Property NSPackPlateCoating() As String
        Get
            'Attribute Name is  NSPackPlateCoating
            Return CStr(Me("NSPackPlateCoating").Value)
        End Get
        Set(value As String)
            Me("NSPackPlateCoating").Value = value
        End Set
    End Property
    Public Property NSPackPlateName() As String
        Get
            'Attribute Name is  NSPackPlateName
            Return CStr(Me("NSPackPlateName").Value)
        End Get
        Set(value As String)
            Me("NSPackPlateName").Value = value
        End Set
    End Property
    Public Property NSPackPlateCommodity() As String
        Get
            'Attribute Name is  NSPackPlateCommodity
            Return CStr(Me("NSPackPlateCommodity").Value)
        End Get
        Set(value As String)
            Me("NSPackPlateCommodity").Value = value
        End Set
    End Property
    Public Property NSPackPlateModelRole() As String
        Get
            'Attribute Name is  NSPackPlateModelRole
            Return CStr(Me("NSPackPlateModelRole").Value)
        End Get
        Set(value As String)
            Me("NSPackPlateModelRole").Value = value
        End Set
    End Property
    Public Property NSPackPlateOthers() As String
        Get
            'Attribute Name is  NSPackPlateOthers
            Return CStr(Me("NSPackPlateOthers").Value)
        End Get
        Set(value As String)
            Me("NSPackPlateOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Converted with CType to eWeldType for the top fillet seam of the cleat weld. The stored text
    ''' must be numeric, since a string reaches an enum through its integer type. Other text makes
    ''' the cast throw, and the Catch in CreateObjects turns that into a cancelled rule.
    ''' </summary>
    Public Property UW_WeldType() As String
        Get
            'Attribute Name is UW_WeldType
            Return CStr(Me("UW_WeldType").Value)
        End Get
        Set(value As String)
            Me("UW_WeldType").Value = value
        End Set
    End Property
    Public Property UW_SurfaceShape() As String
        Get
            'Attribute Name is UW_SurfaceShape
            Return CStr(Me("UW_SurfaceShape").Value)
        End Get
        Set(value As String)
            Me("UW_SurfaceShape").Value = value
        End Set
    End Property
    Public Property UW_WeldPreparation() As String
        Get
            'Attribute Name is UW_WeldPreparation
            Return CStr(Me("UW_WeldPreparation").Value)
        End Get
        Set(value As String)
            Me("UW_WeldPreparation").Value = value
        End Set
    End Property
    Public Property UW_Thickness() As Double
        Get
            'Attribute Name is UW_Thickness
            Return CDbl(Me("UW_Thickness").Value)
        End Get
        Set(value As Double)
            Me("UW_Thickness").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The LW entries feed the second fillet seam in the same way that the UW entries feed the top
    ''' one.
    ''' </summary>
    Public Property LW_WeldType() As String
        Get
            'Attribute Name is LW_WeldType
            Return CStr(Me("LW_WeldType").Value)
        End Get
        Set(value As String)
            Me("LW_WeldType").Value = value
        End Set
    End Property
    Public Property LW_SurfaceShape() As String
        Get
            'Attribute Name is LW_SurfaceShape
            Return CStr(Me("LW_SurfaceShape").Value)
        End Get
        Set(value As String)
            Me("LW_SurfaceShape").Value = value
        End Set
    End Property
    Public Property LW_WeldPreparation() As String
        Get
            'Attribute Name is LW_WeldPreparation
            Return CStr(Me("LW_WeldPreparation").Value)
        End Get
        Set(value As String)
            Me("LW_WeldPreparation").Value = value
        End Set
    End Property
    Public Property LW_Thickness() As Double
        Get
            'Attribute Name is LW_Thickness
            Return CDbl(Me("LW_Thickness").Value)
        End Get
        Set(value As Double)
            Me("LW_Thickness").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Passed as the last argument of both ChangeSeamType calls, for the top fillet and the second
    ''' fillet alike.
    ''' </summary>
    Public Property LW_DistFromUpper() As Double
        Get
            'Attribute Name is LW_DistFromUpper
            Return CDbl(Me("LW_DistFromUpper").Value)
        End Get
        Set(value As Double)
            Me("LW_DistFromUpper").Value = value
        End Set
    End Property
    Public Property WeldLocation() As String
        Get
            'Attribute Name is  WeldLocation
            Return CStr(Me("WeldLocation").Value)
        End Get
        Set(value As String)
            Me("WeldLocation").Value = value
        End Set
    End Property
    ''' <summary>
    ''' With WeldContinuous and WeldText, passed to ChangeWeldInfos on the cleat weld that is used
    ''' when the bolted-plate option is active.
    ''' </summary>
    Public Property WeldSingleLength() As Double
        Get
            'Attribute Name is WeldSingleLength
            Return CDbl(Me("WeldSingleLength").Value)
        End Get
        Set(value As Double)
            Me("WeldSingleLength").Value = value
        End Set
    End Property
    Public Property WeldContinuous() As Integer
        Get
            'Attribute Name is WeldContinuous
            Return CInt(Me("WeldContinuous").Value)
        End Get
        Set(value As Integer)
            Me("WeldContinuous").Value = value
        End Set
    End Property
    Public Property WeldText() As String
        Get
            'Attribute Name is WeldText
            Return CStr(Me("WeldText").Value)
        End Get
        Set(value As String)
            Me("WeldText").Value = value
        End Set

    End Property
    ''' <summary>
    ''' When StandardCleat is true, CreateObjects overwrites this with CleatMatch.BoltWebDia before
    ''' saving. A user value therefore lasts only while StandardCleat is false.
    ''' </summary>
    Public Property FixingBoltDiameter() As Double
        Get
            'Attribute Name is  FixingBoltDiameter
            Return CDbl(Me("FixingBoltDiameter").Value)
        End Get
        Set(value As Double)
            Me("FixingBoltDiameter").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Used only for non-standard cleats. It is the fixing bolt spacing, and half of it is part of
    ''' the offset that places the two base points.
    ''' </summary>
    Public Property FixingBoltCentres() As Double
        Get
            'Attribute Name is FixingBoltCentres
            Return CDbl(Me("FixingBoltCentres").Value)
        End Get
        Set(value As Double)
            Me("FixingBoltCentres").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Chooses between CleatMatch dimensions and the user's own values throughout CreateObjects.
    ''' That covers gauge lines versus FixingBoltCentres and EdgeDistance, CltGuageLineWeb versus
    ''' VerticalBackMark, CltGuageLineFlang versus BackMark, and the CleatMatch section versus
    ''' TrimmerBaseCleatClass and Size. It also gates the bolted-plate option.
    ''' </summary>
    Public Property StandardCleat() As Boolean
        Get
            'Attribute Name is StandardCleat
            Return CBool(Me("StandardCleat").Value)
        End Get
        Set(value As Boolean)
            Me("StandardCleat").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Class and size of the alternative cleat section passed to CreateStraightBeam when
    ''' StandardCleat is false. The created profile's depth and width then decide equalAngle.
    ''' </summary>
    Public Property TrimmerBaseCleatClass() As String
        Get
            'Attribute Name is TrimmerBaseCleatClass
            Return CStr(Me("TrimmerBaseCleatClass").Value)
        End Get
        Set(value As String)
            Me("TrimmerBaseCleatClass").Value = value
        End Set
    End Property
    Public Property TrimmerBaseCleatSize() As String
        Get
            'Attribute Name is TrimmerBaseCleatSize
            Return CStr(Me("TrimmerBaseCleatSize").Value)
        End Get
        Set(value As String)
            Me("TrimmerBaseCleatSize").Value = value
        End Set
    End Property
    ''' <summary>
    ''' For non-standard cleats, pushes each base point out beyond half the bolt spacing, so the two
    ''' points end up FixingBoltCentres plus twice this value apart.
    ''' </summary>
    Public Property EdgeDistance() As Double
        Get
            'Attribute Name is EdgeDistance
            Return CDbl(Me("EdgeDistance").Value)
        End Get
        Set(value As Double)
            Me("EdgeDistance").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Offset along the end coordinate system's X axis for non-standard cleats, with a negative
    ''' sign at end 1. It moves the packer, the bolts through the cleat and the shortening plane by
    ''' the same amount.
    ''' </summary>
    Public Property VerticalBackMark() As Double
        Get
            'Attribute Name is VerticalBackMark
            Return CDbl(Me("VerticalBackMark").Value)
        End Get
        Set(value As Double)
            Me("VerticalBackMark").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Offset of the fixing bolts along their coordinate system's X axis for non-standard cleats.
    ''' Its sign depends on CrossSectionMirrored and SwapCleatSide.
    ''' </summary>
    Public Property BackMark() As Double
        Get
            'Attribute Name is BackMark
            Return CDbl(Me("BackMark").Value)
        End Get
        Set(value As Double)
            Me("BackMark").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Stops the flange-thickness shift of the base points and swaps the cleat's start and end. It
    ''' also clears the packer flag, zeroes the rectangular packer's Z shift and reverses the
    ''' fixing-bolt offset sign.
    ''' </summary>
    Public Property SwapCleatSide() As Boolean
        Get
            'Attribute Name is SwapCleatSide
            Return CBool(Me("SwapCleatSide").Value)
        End Get
        Set(value As Boolean)
            Me("SwapCleatSide").Value = value
        End Set
    End Property
    ''' <summary>
    ''' For the alternative cleat, adds a rotation about X and swaps the cleat's start and end. It
    ''' also clears the packer flag.
    ''' </summary>
    Public Property SwapCleatOrient() As Boolean
        Get
            'Attribute Name is SwapCleatOrient
            Return CBool(Me("SwapCleatOrient").Value)
        End Get
        Set(value As Boolean)
            Me("SwapCleatOrient").Value = value
        End Set
    End Property
    ''' <summary>
    ''' This CleatAlt group styles the alternative cleat, and CleatAltModelRole names its role;
    ''' CleatPrefix still supplies its prefix.
    ''' </summary>
    Public Property CleatAltMaterial() As String
        Get
            'Attribute Name is CleatAltMaterial
            Return CStr(Me("CleatAltMaterial").Value)
        End Get
        Set(value As String)
            Me("CleatAltMaterial").Value = value
        End Set
    End Property
    Public Property CleatAltCoating() As String
        Get
            'Attribute Name is CleatAltCoating
            Return CStr(Me("CleatAltCoating").Value)
        End Get
        Set(value As String)
            Me("CleatAltCoating").Value = value
        End Set
    End Property
    Public Property CleatAltName() As String
        Get
            'Attribute Name is CleatAltName
            Return CStr(Me("CleatAltName").Value)
        End Get
        Set(value As String)
            Me("CleatAltName").Value = value
        End Set
    End Property
    Public Property CleatAltCommodity() As String
        Get
            'Attribute Name is CleatAltCommodity
            Return CStr(Me("CleatAltCommodity").Value)
        End Get
        Set(value As String)
            Me("CleatAltCommodity").Value = value
        End Set
    End Property
    Public Property CleatAltModelRole() As String
        Get
            'Attribute Name is CleatAltModelRole
            Return CStr(Me("CleatAltModelRole").Value)
        End Get
        Set(value As String)
            Me("CleatAltModelRole").Value = value
        End Set
    End Property
    Public Property CleatAltOthers() As String
        Get
            'Attribute Name is CleatAltOthers
            Return CStr(Me("CleatAltOthers").Value)
        End Get
        Set(value As String)
            Me("CleatAltOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' BoltFixingAssembly and BoltFixingCoating go to the fixing bolts, whose role name comes from
    ''' BoltModelRole with "#2" appended.
    ''' </summary>
    Public Property BoltFixingAssembly() As String
        Get
            'Attribute Name is BoltFixingAssembly
            Return CStr(Me("BoltFixingAssembly").Value)

        End Get
        Set(value As String)
            Me("BoltFixingAssembly").Value = value
        End Set
    End Property
    Public Property BoltFixingCoating() As String
        Get
            'Attribute Name is BoltFixingCoating
            Return CStr(Me("BoltFixingCoating").Value)
        End Get
        Set(value As String)
            Me("BoltFixingCoating").Value = value
        End Set
    End Property
    Public Property BoltFixingModelRole() As String
        Get
            'Attribute Name is BoltFixingModelRole
            Return CStr(Me("BoltFixingModelRole").Value)
        End Get
        Set(value As String)
            Me("BoltFixingModelRole").Value = value
        End Set
    End Property

#End Region
#End Region

    ''' <summary>
    ''' Registers every entry the accessors use. Keys here must match the literals in the accessors
    ''' exactly. The default's type sets what a fresh joint holds, so WCPExist starts as the integer
    ''' 0. The base registration runs first so that its entries exist alongside these.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            ' MainMember is the only entry registered with eTemplateMatching.Size. Query writes
            ' the member's profile key into it before calling CheckTemplateTable.
            .Add("MainMember", "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.Size)
            ' Registered with only four arguments, as are equalAngle, BoltInvert, m_BeamEnd,
            ' PackPlateTabExist and TalvedexExist. All of these except BoltInvert are written by
            ' Query or CreateObjects.
            .Add("WCPExist", 0, ePersistency.Persistent, 1)
            .Add("equalAngle", 0, ePersistency.Persistent, 2)
            .Add("SecEndSetout", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("Clearance", 0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("EndDist_Base", 0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("UseCSKBoltSec", False, ePersistency.Persistent, 1, Nothing, True, True)

            .Add("UseRCR", False, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("BoltInvert", False, ePersistency.Persistent, 1)
            .Add("VerticalBackMark", 0.0, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("AutoFormDirection", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("BoltArrangement", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("TypePBoltDiameter", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("TypePBoltCentres", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("TypeWNumberOfBolts", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("FixingBoltType", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("FixingBoltGrade", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("FixingBoltLength", 0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("FixingBoltDiameter", 0.0, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("BoltFixingAssembly", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("FixingBoltCentres", 0.0, ePersistency.Persistent, 2, Nothing, True, True)

            .Add("EdgeDistance", 0.0, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("BackMark", 0.0, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("StandardCleat", False, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("TrimmerBaseCleatClass", "", ePersistency.Persistent, 3, Nothing, True, True)
            .Add("TrimmerBaseCleatSize", "", ePersistency.Persistent, 3, Nothing, True, True)
            .Add("SwapCleatSide", False, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("SwapCleatOrient", False, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("CleatPrefix", "", ePersistency.Data, 1, Nothing, True)
            .Add("PackPlatePrefix", "", ePersistency.Data, 1, Nothing, True)
            .Add("Lot_Phase", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatMaterial", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatCoating", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatName", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatCommodity", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatModelRole", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatOthers", "", ePersistency.Data, 1, Nothing, True)
            .Add("SpecialPartMaterial", "", ePersistency.Data, 1, Nothing, True)
            .Add("SpecialPartCoating", "", ePersistency.Data, 1, Nothing, True)
            .Add("SpecialPartName", "", ePersistency.Data, 1, Nothing, True)
            .Add("SpecialPartCommodity", "", ePersistency.Data, 1, Nothing, True)
            .Add("SpecialPartModelRole", "", ePersistency.Data, 1, Nothing, True)
            .Add("SpecialPartOthers", "", ePersistency.Data, 1, Nothing, True)
            .Add("FormedEndMaterial", "", ePersistency.Data, 1, Nothing, True)
            .Add("FormedEndCoating", "", ePersistency.Data, 1, Nothing, True)
            .Add("FormedEndName", "", ePersistency.Data, 1, Nothing, True)
            .Add("FormedEndCommodity", "", ePersistency.Data, 1, Nothing, True)
            .Add("FormedEndModelRole", "", ePersistency.Data, 1, Nothing, True)
            .Add("FormedEndOthers", "", ePersistency.Data, 1, Nothing, True)
            .Add("PackPlateMaterial", "", ePersistency.Data, 1, Nothing, True)
            .Add("PackPlateCoating", "", ePersistency.Data, 1, Nothing, True)
            .Add("PackPlateName", "", ePersistency.Data, 1, Nothing, True)
            .Add("PackPlateCommodity", "", ePersistency.Data, 1, Nothing, True)
            .Add("PackPlateModelRole", "", ePersistency.Data, 1, Nothing, True)
            .Add("PackPlateOthers", "", ePersistency.Data, 1, Nothing, True)
            .Add("BoltType", "", ePersistency.Data, 1, Nothing, True)
            .Add("BoltGrade", "", ePersistency.Data, 1, Nothing, True)
            .Add("BoltAssembly", "", ePersistency.Data, 1, Nothing, True)
            .Add("BoltCoating", "", ePersistency.Data, 1, Nothing, True)
            .Add("BoltModelRole", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatAltMaterial", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatAltCoating", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatAltName", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatAltCommodity", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatAltModelRole", "", ePersistency.Data, 1, Nothing, True)
            .Add("CleatAltOthers", "", ePersistency.Data, 1, Nothing, True)
            .Add("BoltFixingCoating", "", ePersistency.Data, 1, Nothing, True)
            .Add("BoltFixingModelRole", "", ePersistency.Data, 1, Nothing, True)
            .Add("HPlateThickness", 0.0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("HPlateWidth", 0.0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("HPlateEndDistance", 0.0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("HPlateHoleDia", 0.0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("NSPackPlateMaterial", "", ePersistency.Data, 1, Nothing, True)
            .Add("NSPackPlateCoating", "", ePersistency.Data, 1, Nothing, True)
            .Add("NSPackPlateName", "", ePersistency.Data, 1, Nothing, True)
            .Add("NSPackPlateCommodity", "", ePersistency.Data, 1, Nothing, True)
            .Add("NSPackPlateModelRole", "", ePersistency.Data, 1, Nothing, True)
            .Add("NSPackPlateOthers", "", ePersistency.Data, 1, Nothing, True)
            .Add("UW_WeldType", "", ePersistency.Data, 1, Nothing, True)
            .Add("UW_SurfaceShape", "", ePersistency.Data, 1, Nothing, True)
            .Add("UW_WeldPreparation", "", ePersistency.Data, 1, Nothing, True)
            .Add("UW_Thickness", 0.0, ePersistency.Data, 1, Nothing, True)
            .Add("LW_WeldType", "", ePersistency.Data, 1, Nothing, True)
            .Add("LW_SurfaceShape", "", ePersistency.Data, 1, Nothing, True)
            .Add("LW_WeldPreparation", "", ePersistency.Data, 1, Nothing, True)
            .Add("LW_Thickness", 0.0, ePersistency.Data, 1, Nothing, True)
            .Add("LW_DistFromUpper", 0.0, ePersistency.Data, 1, Nothing, True)
            .Add("WeldLocation", "", ePersistency.Data, 1, Nothing, True)
            .Add("WeldSingleLength", 0.0, ePersistency.Data, 1, Nothing, True)
            .Add("WeldContinuous", 0, ePersistency.Data, 1, Nothing, True)
            .Add("WeldText", "", ePersistency.Data, 1, Nothing, True)
            ' Holds the end number Query stores. CreateObjects reads it back on each run, so an
            ' existing joint rebuilds at the same end.
            .Add("m_BeamEnd", 0, ePersistency.Persistent, 1)
            .Add("PackPlateTabExist", False, ePersistency.Persistent, 1)
            .Add("TalvedexExist", False, ePersistency.Persistent, 1)

        End With
    End Sub

    '-------------------------------------------------------------------
    Public Overrides Sub Query(ByVal pAstUI As AstUI)
        ' Every exception passes through the Catch below, including the CancelRuleException thrown
        ' when the user declines to retry. The Catch prints the message and throws a fresh
        ' CancelRuleException.
        Try
            'Perform base class's query
            MyBase.Query(pAstUI)
            Dim BeamEnd As BeamEnd
            Dim WhyMemberIsInvalid As String
            Dim ErrorMsgBoxCaption As String
            Dim InputMembers As AstObjectsArr

            WhyMemberIsInvalid = ""
            ErrorMsgBoxCaption = ""
            ' Only a member that passes validation is added, so after the loop this array holds
            ' one object, the one CreateObjects reads at index 0.
            InputMembers = ThisJoint.CreateObjectsArray()

            ' Repeats the selection until the picked beam passes validation; the loop is left only
            ' through Exit Do or an exception.
            Do
                Dim AstClassTypeToBeSelected As eClassType = eClassType.eClsBeam
                ' The picked beam and end come back through the m_Main_Member and BeamEnd
                ' arguments, which the code below reads on each pass.
                SelectSingleBeamWihtEnd(pAstUI, AstClassTypeToBeSelected, m_Main_Member, BeamEnd, 91034, True)

                'Write profile name of main member to variable m_MainMemberName
                m_MainMemberName = m_Main_Member.getProfType.getKey

                ' The exact section name "HIS WCP" selects the formed-end path; CreateObjects
                ' repeats the same test on every rebuild.
                If m_Main_Member.getProfType.getSectionName = "HIS WCP" Then
                    WCPExist = True
                Else
                    WCPExist = False
                End If

                ' On failure, the message box offers two custom buttons. Custom1 restarts the loop
                ' for a new pick, and any other result cancels the rule.
                If validation(m_Main_Member, ErrorMsgBoxCaption, WhyMemberIsInvalid) Then
                    InputMembers.Add(m_Main_Member)
                    Exit Do
                ElseIf ASMessageBox.Show(WhyMemberIsInvalid & vbNewLine & DatabaseUtilities.GetGUIString(83562), ErrorMsgBoxCaption, _
                              Windows.Forms.MessageBoxIcon.Exclamation, DatabaseUtilities.GetGUIString(83567), DatabaseUtilities.GetGUIString(83568)) = ASMessageBoxResults.Custom1 Then
                    Continue Do
                Else
                    Throw New CancelRuleException
                End If
            Loop

            ' The end number and the input array are stored only after a valid pick.
            m_BeamEnd = CInt(BeamEnd)
            ThisJoint.InputObjects = InputMembers
            ' Runs after MainMember has been given the profile key, since that entry is the one
            ' registered for size template matching.
            CheckTemplateTable()


        Catch ex As Exception
            ' The message is printed to the command line before cancelling, so a refused retry and
            ' an unexpected error both end the same way.
            AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub
    '-----------------------------------------------------------------------------
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        ' The ByRef argument is the output; the function always returns True with the same fixed
        ' name.
        FeatureName = "HSConnections"
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the whole connection from the stored input member and properties. The steps run in
    ''' a fixed order: flags, base points, optional packer, formed end or cleat, shortening,
    ''' secondary bolts or weld, fixing bolts, then the result list and SaveData. Later steps read
    ''' points and parts set by earlier ones.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        ' Called outside the Try, so an exception from the base class reaches the caller
        ' unchanged. Any exception below becomes a bare CancelRuleException.
        MyBase.CreateObjects()
        Try

            Dim PackerSpecial As Plate
            Dim MainBoltCS As CS3d
            Dim NewSecMem As Boolean
            Dim CleatSide As StraightBeam
            Dim CleatRole As Role
            Dim CleatTopn As Point3d
            Dim BasePtC As Point3d
            Dim WhyMemberIsInvalid As String
            Dim CSKPlate As StraightBeam
            Dim FormedEnd As StraightBeam
            Dim PackPlatethick As Double
            Dim UsePlateForCSK As Boolean
            Dim UsePlateForBolted As Boolean
            Dim MetsectionName As String
            Dim BaseVector As Vector3d
            Dim CSModel As CS3d
            Dim CSKPlateCS As CS3d
            Dim NewMemberCS As CS3d
            Dim MainMemberProfileWidth As Double
            Dim CSKSectionName As String
            Dim ProfileName As String
            Dim BasePtB As Point3d
            Dim CleatBtn As Point3d
            Dim CrossSectionAtBeamEnd As CS3d
            Dim ModelOrigin As Point3d
            Dim VectorB As Vector3d
            Dim StrBtn As Point3d
            Dim BeamPoint As Point3d
            Dim BeamVect As Vector3d
            Dim BoltConnect As Point3d

            ' The packer and bolted-plate paths are decided only by these local copies. UseRCR is
            ' the one input option that the narrowing below also writes back.
            UsePlateForCSK = UseCSKBoltSec
            UsePlateForBolted = UseRCR
            WhyMemberIsInvalid = ""
            m_ResultObjects = ThisJoint.CreateObjectsArray()
            ' The first input object, stored by Query, is the member everything is built on.
            m_Main_Member = ThisJoint.InputObjects(0)
            m_MainMemberName = m_Main_Member.getProfType.getSectionName

            ' Failure shows the reason in a message box. The CancelRuleException thrown then is
            ' caught below and thrown again as a new one.
            If validation(m_Main_Member, , WhyMemberIsInvalid) = False Then
                MsgBox(WhyMemberIsInvalid)
                Throw New CancelRuleException
            End If
            m_MainMemberName = m_Main_Member.getProfType.getSectionName

            If m_MainMemberName = "HIS WCP" Then
                WCPExist = True
            Else
                WCPExist = False
            End If

            ' Of the three writes to m_MainMemberName, this last one wins, so the stored
            ' MainMember entry holds the profile key, as it does after Query.
            m_MainMemberName = m_Main_Member.getProfType.getKey

            CrossSectionAtBeamEnd = New CS3d
            StrBtn = New Point3d
            BoltConnect = New Point3d
            CSModel = New CS3d
            CSKPlateCS = New CS3d
            MainBoltCS = New CS3d
            BasePtB = New Point3d
            BasePtC = New Point3d
            BeamPoint = New Point3d
            BeamVect = New Vector3d

            ProfileName = "Short"
            ' Afterwards the code reads CleatMatch fields such as gauge lines, end distances,
            ' thicknesses, bolt diameters and section and plate names. This call must therefore
            ' come before any of them is used.
            CleatMatch.getCleat(m_Main_Member, m_Main_Member, ProfileName)

            ' Default packer thickness. Further down it is replaced by HPlateThickness when the
            ' plate name is "none" and the section is not "ULT"-prefixed.
            PackPlatethick = CleatMatch.PPThickness

            MetsectionName = m_Main_Member.getProfType.getSectionName
            ' Requires a section name of at least three characters. A shorter name makes Substring
            ' throw, and the rule is cancelled through the Catch.
            If MetsectionName.Substring(0, 3) = "MET" Then
                TalvedexExist = True

            Else
                TalvedexExist = False
                UseRCR = False
            End If
            ' UsePlateForBolted is true only when StandardCleat and UseRCR are both true, and
            ' UseRCR survives only on "MET" sections. UsePlateForCSK keeps UseCSKBoltSec only when
            ' the bolted plate and both swap options are off. Example: StandardCleat, a "MET"
            ' section and UseRCR true give a welded cleat and no packer.
            If StandardCleat Then
                UsePlateForBolted = UseRCR
            Else
                UsePlateForBolted = False
            End If

            If UsePlateForBolted Or SwapCleatSide Then
                UsePlateForCSK = False
            Else
                UsePlateForCSK = UseCSKBoltSec
            End If
            If SwapCleatOrient Then
                UsePlateForCSK = False
            End If

            ' Build cross-section at short end of main member.
            CrossSectionAtBeamEnd = CType(m_Main_Member.PhysicalCSAt(CType(m_BeamEnd, eBeamEnd)), DSCGEOMCOMLib.CS3d)
            ' CSModel takes the physical end cross-section before its origin is moved. The packer
            ' branch later moves its origin and then resets it from the member's system end
            ' coordinate system.
            CSModel.setFrom(CrossSectionAtBeamEnd)
            'Build origin at datum end of main member
            m_Main_Member.getRefAxisWCS(eProfRefAxis.eRefAxis, BeamPoint, BeamVect)

            ' Starts at the point that getRefAxisWCS returned for the reference axis.
            ModelOrigin = New Point3d
            ModelOrigin.setFrom(BeamPoint)

            'Determine origin for cleat material in flange CS at the end of main member
            If m_BeamEnd = 1 Then
                ' End 1 keeps that point as origin. Any other end adds BeamVect as returned, so
                ' the result depends on BeamVect's length rather than on a unit step.
                CrossSectionAtBeamEnd.Origin = ModelOrigin
            Else
                'Beam End 2 is taken to be the DatumEnd
                ModelOrigin.Add(BeamVect)
                CrossSectionAtBeamEnd.Origin = ModelOrigin
            End If
            ' StrBtn begins at this end origin and later becomes the point the shortening plane
            ' passes through.
            StrBtn.setFrom(ModelOrigin)
            BaseVector = New Vector3d

            ' Despite the variable name, this is the profile depth, read through epcProfDepth.
            MainMemberProfileWidth = m_Main_Member.getProfType.getGeometricalData(eProfCommonData.epcProfDepth)

            ' This vector points along −Z of the end cross-section with a length equal to the
            ' depth. It first takes both base points to the far side of the profile.
            BaseVector.setFrom(CrossSectionAtBeamEnd.ZAxis)
            BaseVector.Normalize()
            BaseVector.Multiply(-1)
            BaseVector.Multiply(MainMemberProfileWidth)

            'Determine points for base cleat centreline
            BasePtB.setFrom(CrossSectionAtBeamEnd.Origin)
            ' Both base points start at the end origin and move the full depth along −Z. The
            ' Normalize and negate steps then turn the vector to +Z, so each point is brought back
            ' by its own distance.
            BasePtC.setFrom(CrossSectionAtBeamEnd.Origin)
            BasePtB.Add(BaseVector)
            BasePtC.Add(BaseVector)
            BaseVector.Normalize()
            BaseVector.Multiply(-1)

            ' Example for a non-standard cleat with depth 200, FixingBoltCentres 100 and
            ' EdgeDistance 30: B comes back 180 and C 20, ending at −20 and −180 along Z, 160
            ' apart. Standard cleats use GaugeLineWeb2 + EndDistTop for B and GaugeLineWeb1 −
            ' EndDistBot for C.
            If StandardCleat Then
                BaseVector.Multiply(CleatMatch.GaugeLineWeb2 + CleatMatch.EndDistTop)
            Else
                BaseVector.Multiply(MainMemberProfileWidth / 2 + FixingBoltCentres / 2 + EdgeDistance)
            End If

            BasePtB.Add(BaseVector)
            ' Renormalizing the already scaled vector keeps it along +Z only while the first
            ' multiplier is positive; a negative one sends C's step the other way.
            BaseVector.Normalize()

            If StandardCleat Then
                BaseVector.Multiply(CleatMatch.GaugeLineWeb1 - CleatMatch.EndDistBot)
            Else
                BaseVector.Multiply(MainMemberProfileWidth / 2 - FixingBoltCentres / 2 - EdgeDistance)
            End If

            BasePtC.Add(BaseVector)

            CleatBtn = New Point3d
            CleatTopn = New Point3d
            ' CleatBtn and CleatTopn keep the base points as they are here, before the
            ' flange-thickness shift, the packer shift and the swaps. The rectangular packer and
            ' the welded-cleat reference point are placed from their midpoint.
            CleatBtn.setFrom(BasePtB)
            CleatTopn.setFrom(BasePtC)


            'Determine cleat CS to divide base between the webs
            NewMemberCS = New CS3d
            ' From here on, the cleat orientation comes from the member's system end coordinate
            ' system moved to the end origin, not from the physical cross-section.
            NewMemberCS = CType(m_Main_Member.getSysCSEnd, CS3d)
            NewMemberCS.Origin = CrossSectionAtBeamEnd.Origin
            CrossSectionAtBeamEnd.setFrom(NewMemberCS)
            'this vector  will be used to move to divide base between the two web of the main member
            VectorB = New Vector3d


            ' A mirrored cross-section and end 1 each add a half turn about Z. A mirrored member
            ' at end 1 therefore gets a full turn and keeps its starting orientation before the
            ' quarter turn about Y.
            If m_Main_Member.CrossSectionMirrored Then
                CrossSectionAtBeamEnd.RotateCSAroundZ(Math.PI)

            End If
            If m_BeamEnd = 1 Then
                CrossSectionAtBeamEnd.RotateCSAroundZ(Math.PI)
            End If

            'Rotate the Main member Cs so the x-axis of the Cs is
            'perpendicular to the main member x-axis
            CrossSectionAtBeamEnd.RotateCSAroundY(Math.PI / 2)

            'This will be used to add the flange thickness of the main member
            ' to the centreline of the cleat
            VectorB.setFrom(NewMemberCS.YAxis)
            ' Without SwapCleatSide, both base points move by SecMemThick along the end Y axis;
            ' with it, they stay where they are.
            VectorB.Normalize()
            If SwapCleatSide = False Then
                VectorB.Multiply(CleatMatch.SecMemThick)

                BasePtC.Add(VectorB)
                BasePtB.Add(VectorB)

            End If


            'modify basic datum points: the change due to this is that the base cleats were on the
            'the wrong points(i.e top earlier and bottom now). It is changes due to the chnage in construction of the main
            'member when 3 web is considered.( When the datum is referred to as the web toe and the beam is constructed
            'correspondingly  and when the 3 web was introduced things got messed up with the cleat orientation too)
            'the cleats orientaion wasconsidered to be based on the y-axis of the cs of the main  member at its ends
            'in case of 3 web when I used to build cleat with the cs(with rotation modifications about z-axis) the orientaion
            'became diagonally different and the final modification about the z-axis is done to make it in the different
            'orientation(which I have actually done later in the last lines).

            If m_BeamEnd = 2 Then
                ' End 2 swaps B and C, and a mirrored section swaps them again. A mirrored member
                ' at end 2 therefore keeps the starting order, and only one of the two conditions
                ' alone leaves the points exchanged.
                Dim BtnSame As Point3d

                BtnSame = New Point3d
                BtnSame.setFrom(BasePtB)
                BasePtB.setFrom(BasePtC)
                BasePtC.setFrom(BtnSame)

            End If
            If m_Main_Member.CrossSectionMirrored Then
                'just flip the lable for Btn & Topn
                Dim TopnSame As Point3d
                TopnSame = New Point3d
                TopnSame.setFrom(BasePtB)
                BasePtB.setFrom(BasePtC)
                BasePtC.setFrom(TopnSame)
            End If

            NewSecMem = False
            'Find whether section is built up sections or not
            CSKSectionName = m_Main_Member.getProfType.getSectionName
            ' Like the "MET" test, this requires a section name of at least three characters.
            If CSKSectionName.Substring(0, 3) = "ULT" Then
                NewSecMem = True
            Else
                NewSecMem = False
            End If

            ' PackPlateTabExist follows this plate-name and section test on every run, whether or
            ' not a packer is created below.
            If CleatMatch.PlateName = "none" And Not NewSecMem Then
                PackPlatethick = HPlateThickness
                PackPlateTabExist = True
            Else
                PackPlateTabExist = False
            End If
            ' The packer step applies only to members off the "HIS WCP" path, and only while the
            ' narrowed packer flag is still set.
            If Not WCPExist Then

                If UsePlateForCSK Then
                    ' For "ULT" sections whose plate name is "none", no plate is created. The base
                    ' points are only moved by the packer thickness, which here is still
                    ' CleatMatch.PPThickness.
                    If CleatMatch.PlateName = "none" And NewSecMem Then
                        Dim VectorOppPPThick As Vector3d
                        VectorOppPPThick = New Vector3d

                        VectorOppPPThick.setFrom(NewMemberCS.YAxis)
                        VectorOppPPThick.Normalize()

                        VectorOppPPThick.Multiply(PackPlatethick)
                        BasePtB.Add(VectorOppPPThick)
                        BasePtC.Add(VectorOppPPThick)

                    Else

                        ' This branch builds the end points of a packer and moves the cleat base
                        ' points out by the packer thickness, placing the cleat beyond the packer.
                        Dim CSKBoltPos1 As Point3d
                        Dim CSKBoltPos As Point3d
                        Dim PackerTranslation As Vector3d
                        Dim PackerOrigin As Point3d
                        Dim PackerVectorB As Vector3d
                        Dim PackCS As CS3d
                        Dim PlateSide As Vector3d
                        Dim PackerX As Vector3d
                        Dim PackerRole As Role

                        CSKBoltPos1 = New Point3d
                        CSKBoltPos = New Point3d
                        PackerTranslation = New Vector3d

                        ' The sign follows SwapCleatSide. Both base points move along +Y or −Y of
                        ' the system end coordinate system by the packer thickness.
                        PackerTranslation.setFrom(NewMemberCS.YAxis)

                        PackerTranslation.Normalize()

                        If SwapCleatSide Then
                            PackerTranslation.Multiply(-PackPlatethick)
                        Else

                            PackerTranslation.Multiply(PackPlatethick)
                        End If
                        BasePtB.Add(PackerTranslation)
                        BasePtC.Add(PackerTranslation)

                        ' Rebuilt from the same reference-axis point and vector as ModelOrigin,
                        ' using the same rule for each end.
                        PackerOrigin = New Point3d
                        PackerOrigin.setFrom(BeamPoint)
                        If m_BeamEnd = 1 Then
                            CSModel.Origin = PackerOrigin
                        Else
                            PackerOrigin.Add(BeamVect)
                            CSModel.Origin = PackerOrigin
                        End If

                        ' Mirrors the base-point construction: both packer points first go the
                        ' full depth along −Z of CSModel.
                        PackerVectorB = New Vector3d
                        PackerVectorB.setFrom(CSModel.ZAxis)
                        PackerVectorB.Normalize()
                        PackerVectorB.Multiply(-1)
                        PackerVectorB.Multiply(MainMemberProfileWidth)

                        CSKBoltPos.setFrom(CSModel.Origin)
                        CSKBoltPos1.setFrom(CSModel.Origin)

                        CSKBoltPos.Add(PackerVectorB)
                        CSKBoltPos1.Add(PackerVectorB)

                        PackerVectorB.Normalize()
                        PackerVectorB.Multiply(-1)
                        PackerVectorB.Multiply(CleatMatch.GaugeLineWeb2 + CleatMatch.PPBotEndDist)
                        CSKBoltPos.Add(PackerVectorB)

                        PackerVectorB.Normalize()

                        PackerVectorB.Multiply(CleatMatch.GaugeLineWeb1 - CleatMatch.PPBotEndDist)

                        CSKBoltPos1.Add(PackerVectorB)


                        PackCS = New CS3d
                        ' CSModel takes the system end coordinate system at the packer origin and
                        ' receives the same Z and Y turns as the cleat system.
                        PackCS = CType(m_Main_Member.getSysCSEnd, CS3d)
                        PackCS.Origin = CSModel.Origin
                        CSModel.setFrom(PackCS)

                        PlateSide = New Vector3d
                        ' For a mirrored section, the Y axis is negated here, where the cleat
                        ' system received a half turn about Z.
                        If m_Main_Member.CrossSectionMirrored Then
                            PlateSide.setFrom(CSModel.YAxis)
                            PlateSide.Multiply(-1)
                            CSModel.YAxis = PlateSide
                        End If
                        If m_BeamEnd = 1 Then
                            CSModel.RotateCSAroundZ(Math.PI)

                        End If

                        'Rotate the Main member Cs so the x-axis of the Cs is
                        'perpendicular to the main member x-axis
                        CSModel.RotateCSAroundY(Math.PI / 2)

                        If Not SwapCleatSide Then

                            'This vector will be used to add the flange thickness of the main member 
                            'to the centreline of the cleat
                            PlateSide.setFrom(PackCS.YAxis)
                            ' The same flange-thickness shift the base points received, applied to
                            ' the packer points when SwapCleatSide is off.
                            PlateSide.Normalize()

                            PlateSide.Multiply(CleatMatch.SecMemThick)


                            CSKBoltPos1.Add(PlateSide)
                            CSKBoltPos.Add(PlateSide)

                        End If

                        ' End 1 swaps the two packer points, and a mirrored section swaps them
                        ' again. The base points, by contrast, swap at end 2.
                        If m_BeamEnd = 1 Then

                            Dim CSKTCside As Point3d
                            CSKTCside = New Point3d

                            CSKTCside.setFrom(CSKBoltPos)
                            CSKBoltPos.setFrom(CSKBoltPos1)
                            CSKBoltPos1.setFrom(CSKTCside)
                        End If

                        If m_Main_Member.CrossSectionMirrored Then
                            Dim CSKplateside As Point3d
                            CSKplateside = New Point3d
                            CSKplateside.setFrom(CSKBoltPos)
                            CSKBoltPos.setFrom(CSKBoltPos1)
                            CSKBoltPos1.setFrom(CSKplateside)
                        End If

                        PackerX = New Vector3d
                        ' Moves both packer points along the end X axis by CltGuageLineWeb for
                        ' standard cleats or VerticalBackMark otherwise, negative at end 1. This
                        ' is the same offset used for the secondary bolts and the shortening
                        ' plane.
                        PackerX.setFrom(PackCS.XAxis)
                        PackerX.Normalize()
                        If m_BeamEnd = 1 Then
                            If StandardCleat Then
                                PackerX.Multiply(-CleatMatch.CltGuageLineWeb)
                            Else
                                PackerX.Multiply(-VerticalBackMark)
                            End If
                        ElseIf StandardCleat Then
                            PackerX.Multiply(CleatMatch.CltGuageLineWeb)
                        Else
                            PackerX.Multiply(VerticalBackMark)
                        End If
                        CSKBoltPos1.Add(PackerX)
                        CSKBoltPos.Add(PackerX)

                        ' Half the packer thickness along Y places the two points midway through
                        ' the thickness that the base points were moved by.
                        PackerX.setFrom(PackCS.YAxis)
                        PackerX.Normalize()
                        If SwapCleatSide Then
                            PackerX.Multiply(-PackPlatethick / 2)
                        Else
                            PackerX.Multiply(PackPlatethick / 2)
                        End If
                        CSKBoltPos.Add(PackerX)
                        CSKBoltPos1.Add(PackerX)

                        ' The catalogue packer is oriented by the system end coordinate system
                        ' turned a quarter turn about Z.
                        CSKPlateCS.setFrom(PackCS)
                        CSKPlateCS.RotateCSAroundZ(Math.PI / 2)

                        ' With plate name "none" on a non-"ULT" section, a rectangular plate is
                        ' built in place of the catalogue packer. The two branches set
                        ' PackerSpecial or CSKPlate, and the bolt code later adds whichever one
                        ' these same conditions created.
                        If CleatMatch.PlateName = "none" And Not NewSecMem Then
                            Dim PackerSpecialCS As CS3d
                            Dim PackerSpecialVector As Vector3d
                            Dim PackerLength As Double
                            Dim PackerWidth As Double
                            Dim PackerThickness As Double
                            Dim PackerSpecialPoint As Point3d
                            Dim PackerSpecialShift As Vector3d
                            Dim PackerSpecialRole As Role

                            PackerSpecialCS = New CS3d
                            PackerSpecialVector = New Vector3d
                            PackerLength = CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1 + HPlateEndDistance + HPlateEndDistance
                            PackerWidth = HPlateWidth
                            PackerThickness = PackPlatethick
                            PackerSpecialCS = CType(m_Main_Member.getSysCSEnd, CS3d)
                            ' Quarter turns about X and then Z set the plate's orientation; the
                            ' welded-cleat coordinate system uses the same two turns.
                            PackerSpecialCS.RotateCSAroundX(Math.PI / 2)
                            PackerSpecialCS.RotateCSAroundZ(Math.PI / 2)
                            ' Centred between the unshifted base points kept in CleatBtn and
                            ' CleatTopn.
                            PackerSpecialPoint = RelativePoint(CleatBtn, CleatTopn, 0.5)
                            PackerSpecialShift = New Vector3d
                            PackerSpecialShift.setFrom(PackerSpecialCS.YAxis)
                            ' The Y shift is positive for end 1 unmirrored and for other ends
                            ' mirrored, and negative in the other two cases. Its size is
                            ' CltGuageLineWeb for standard cleats and VerticalBackMark otherwise.
                            If m_BeamEnd = 1 Then
                                If m_Main_Member.CrossSectionMirrored Then
                                    If StandardCleat Then
                                        PackerSpecialShift.Multiply(-CleatMatch.CltGuageLineWeb)
                                    Else
                                        PackerSpecialShift.Multiply(-VerticalBackMark)
                                    End If
                                ElseIf StandardCleat Then
                                    PackerSpecialShift.Multiply(CleatMatch.CltGuageLineWeb)
                                Else
                                    PackerSpecialShift.Multiply(VerticalBackMark)
                                End If
                            ElseIf m_Main_Member.CrossSectionMirrored Then
                                If StandardCleat Then
                                    PackerSpecialShift.Multiply(CleatMatch.CltGuageLineWeb)
                                Else
                                    PackerSpecialShift.Multiply(VerticalBackMark)
                                End If
                            ElseIf StandardCleat Then
                                PackerSpecialShift.Multiply(-CleatMatch.CltGuageLineWeb)
                            Else
                                PackerSpecialShift.Multiply(-VerticalBackMark)
                            End If
                            PackerSpecialPoint.Add(PackerSpecialShift)
                            PackerSpecialShift.setFrom(PackerSpecialCS.ZAxis)
                            PackerSpecialShift.Normalize()
                            ' With SwapCleatSide, the plate stays in the base-point plane.
                            ' Otherwise it moves SecMemThick plus the packer thickness along Z,
                            ' positive when mirrored and negative otherwise.
                            If m_Main_Member.CrossSectionMirrored Then
                                If SwapCleatSide Then
                                    PackerSpecialShift.Multiply(0)
                                Else
                                    PackerSpecialShift.Multiply(CleatMatch.SecMemThick + PackPlatethick)
                                End If
                            ElseIf SwapCleatSide Then
                                PackerSpecialShift.Multiply(0)
                            Else
                                PackerSpecialShift.Multiply(-CleatMatch.SecMemThick - PackPlatethick)
                            End If
                            PackerSpecialPoint.Add(PackerSpecialShift)
                            PackerSpecialCS.Origin = PackerSpecialPoint

                            ' The plate role is made visible, selectable and modifiable by setting
                            ' each of those attributes to 1.
                            PackerSpecialRole = ConstructRole("Plate", eClassType.eClsPlate, False)
                            PackerSpecialRole.Attribute(eAttributeCodes.ezModelRoleVisible) = 1
                            PackerSpecialRole.Attribute(eAttributeCodes.ezPartSelectable) = 1
                            PackerSpecialRole.Attribute(eAttributeCodes.ezPartModifiable) = 1
                            PackerSpecial = ThisJoint.CreatePlateRectangular(PackerSpecialRole, PackerLength, PackerWidth, PackerThickness, PackerSpecialCS)
                            PackerSpecial.Material = NSPackPlateMaterial
                            PackerSpecial.Coating = NSPackPlateCoating
                            PackerSpecial.Denotation = NSPackPlateName
                            ' ItemNumber is assigned only for non-empty commodity text, so an
                            ' empty field leaves the plate's own value.
                            If NSPackPlateCommodity <> "" Then PackerSpecial.ItemNumber = NSPackPlateCommodity
                            PackerSpecial.Note = NSPackPlateOthers
                            PackerSpecial.MainPartPrefix = PackPlatePrefix
                            m_ResultObjects.Add(PackerSpecial)
                        Else
                            'Define plate 
                            PackerRole = ConstructRole(PackPlateModelRole, eClassType.eClsStraightBeam, False)
                            ' Turns on the beam attributes for the packer role through the
                            ' TrimmerConnection helper before the beam is created with that role.
                            TrimmerConnection.EnableBeamAttributes(PackerRole)
                            ' The catalogue packer is a beam from CSKBoltPos1 to CSKBoltPos using
                            ' CleatMatch's plate class and name, so its length is the distance
                            ' between those points.
                            CSKPlate = ThisJoint.CreateStraightBeam(CleatMatch.PlateClassName, CleatMatch.PlateName, PackerRole, CSKBoltPos1, CSKBoltPos, CSKPlateCS)
                            CSKPlate.Material = PackPlateMaterial
                            CSKPlate.Coating = PackPlateCoating
                            CSKPlate.Denotation = PackPlateName
                            If PackPlateCommodity <> "" Then CSKPlate.ItemNumber = PackPlateCommodity
                            CSKPlate.Note = PackPlateOthers
                            CSKPlate.MainPartPrefix = PackPlatePrefix
                            m_ResultObjects.Add(CSKPlate)
                        End If

                    End If
                End If

            End If


            ' The "HIS WCP" path creates no cleat. It builds a formed end from CleatMatch's
            ' section, welds it to the main member and notches the member on both sides of it.
            If WCPExist Then
                'creating formed end of WCP
                Dim PlateAngleCSt As CS3d
                Dim FormedEndBtn As Point3d
                Dim FormedEndTopn As Point3d
                Dim PlateVector As Vector3d
                Dim PlateTemp As Point3d
                Dim PlateTempB As Point3d
                Dim PlateTempS As Point3d
                Dim FormedEndRole As Role

                FormedEndBtn = New Point3d
                FormedEndTopn = New Point3d
                PlateAngleCSt = New CS3d
                ' The formed-end points start at the adjusted base points and then move
                ' SecMemThick along −Y of the system end coordinate system.
                FormedEndBtn.setFrom(BasePtB)
                FormedEndTopn.setFrom(BasePtC)

                PlateAngleCSt = CType(m_Main_Member.getSysCSEnd, CS3d)
                'creating the beam is not in the netterway and need to be translated to the correct location.
                PlateVector = New Vector3d
                PlateVector.setFrom(PlateAngleCSt.YAxis)
                PlateVector.Multiply(-CleatMatch.SecMemThick)
                FormedEndBtn.Add(PlateVector)
                FormedEndTopn.Add(PlateVector)

                'these two points swapped since x -axis reversed.
                PlateTemp = New Point3d
                ' The swap reassigns object references. Afterwards FormedEndBtn is the point
                ' derived from BasePtC and FormedEndTopn is the one derived from BasePtB.
                PlateTemp = FormedEndBtn
                FormedEndBtn = FormedEndTopn
                FormedEndTopn = PlateTemp

                ' Only end 1 turns this orientation; mirroring leaves it unchanged.
                If m_BeamEnd = 1 Then
                    PlateAngleCSt.RotateCSAroundZ(Math.PI)
                End If

                PlateTempB = New Point3d
                PlateTempS = New Point3d

                ' PlateTempB keeps the BasePtC-derived point and PlateTempS the BasePtB-derived
                ' one. The weld point and the notch origins are picked from these two.
                PlateTempB.setFrom(FormedEndBtn)
                PlateTempS.setFrom(FormedEndTopn)

                FormedEndRole = ConstructRole(FormedEndModelRole, eClassType.eClsStraightBeam, False)
                TrimmerConnection.EnableBeamAttributes(FormedEndRole)
                ' The formed end runs from the BasePtB-derived point to the BasePtC-derived one.
                FormedEnd = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, FormedEndRole, FormedEndTopn, FormedEndBtn, PlateAngleCSt)

                FormedEnd.Material = FormedEndMaterial
                FormedEnd.Coating = FormedEndCoating
                FormedEnd.Denotation = FormedEndName
                If FormedEndCommodity <> "" Then FormedEnd.ItemNumber = FormedEndCommodity
                FormedEnd.Note = FormedEndOthers

                ' Set after creation: an X offset of 2 and the attach line as reference axis.
                FormedEnd.BeamOffsetX = 2
                FormedEnd.SetBeamRefAxis(eProfRefAxis.epaAttachLine)
                m_ResultObjects.Add(FormedEnd)

                Dim WeldSourcePoint As Point3d

                WeldSourcePoint = New Point3d
                ' Picks the weld point: PlateTempS for unmirrored end 1 and PlateTempB for
                ' unmirrored end 2. For mirrored members the choice reverses, because the later
                ' checks override the first.
                If m_BeamEnd = 1 Then
                    WeldSourcePoint.setFrom(PlateTempS)

                Else
                    WeldSourcePoint.setFrom(PlateTempB)
                End If
                If m_Main_Member.CrossSectionMirrored Then
                    WeldSourcePoint.setFrom(PlateTempB)
                End If
                If m_Main_Member.CrossSectionMirrored And m_BeamEnd = 2 Then
                    WeldSourcePoint.setFrom(PlateTempS)
                End If
                Dim PBackCS As CS3d
                Dim DisB As Vector3d
                PBackCS = New CS3d
                DisB = New Vector3d

                ' Moves the weld point SecMemThick along +Y, undoing the shift the formed-end
                ' points received.
                PBackCS = CType(m_Main_Member.getSysCSEnd, CS3d)
                DisB.setFrom(PBackCS.YAxis)
                DisB.Multiply(CleatMatch.SecMemThick)
                WeldSourcePoint.Add(DisB)

                Dim RoleWeld As Role
                Dim WeldDefineBack As Weld
                Dim WeldObjectsArrBack As AstObjectsArr

                RoleWeld = ConstructRole("weld", eClassType.eClsWeld)

                ' A construction weld at that point, oriented by the formed end's coordinate
                ' system with its end 1 turn.
                WeldDefineBack = ThisJoint.CreateWeld(RoleWeld, eWeldType.ewtConstruction, 6, WeldSourcePoint, PlateAngleCSt)

                WeldObjectsArrBack = ThisJoint.CreateObjectsArray()
                WeldObjectsArrBack.Add(m_Main_Member)
                WeldObjectsArrBack.Add(FormedEnd)

                ' Joins the main member and the formed end for shop assembly; the weld is then
                ' recorded with the results.
                WeldDefineBack.Connect(WeldObjectsArrBack, eAssembleLocation.eAssembleLocInShop)

                m_ResultObjects.Add(WeldDefineBack)

                'Notch the main member at both sides of the formed end
                Dim ContourCS As CS3d
                Dim CentreEnd1 As Point3d
                Dim CentreEnd2 As Point3d
                Dim MemberDirection As Vector3d
                Dim MemberYAxis As Vector3d
                Dim ContourZ As Vector3d
                Dim ContourOrigin As Point3d
                Dim ContourShift As Vector3d
                Dim Bendextent As Double

                ContourCS = New CS3d
                CentreEnd1 = New Point3d
                CentreEnd2 = New Point3d
                MemberDirection = New Vector3d
                MemberYAxis = New Vector3d
                ContourZ = New Vector3d
                ' The direction runs between the two cross-section centres, with the operands
                ' reversed between end 1 and other ends so that it follows whichever end carries
                ' the connection.
                CentreEnd1 = CrossSectionCentre(m_Main_Member, eBeamEnd.eBeamStart)
                CentreEnd2 = CrossSectionCentre(m_Main_Member, eBeamEnd.eBeamEnd)
                If m_BeamEnd = 1 Then
                    MemberDirection = CentreEnd1.Subtract(CentreEnd2)
                Else
                    MemberDirection = CentreEnd2.Subtract(CentreEnd1)
                End If
                MemberDirection.Normalize()
                ' X is that direction, Y is the main member's system end Z axis, and Z is their
                ' cross product, giving the notch coordinate system.
                ContourCS.XAxis = MemberDirection
                MemberYAxis.setFrom(m_Main_Member.getSysCSEnd.ZAxis)
                ContourCS.YAxis = MemberYAxis
                ContourCS.ZAxis = ContourCS.XAxis.CrossProduct(ContourCS.YAxis)

                ContourOrigin = New Point3d
                ContourShift = New Vector3d
                ' The first notch origin follows the same table as the weld point. Unmirrored end
                ' 1 uses PlateTempS, mirrored end 1 PlateTempB, unmirrored end 2 PlateTempB and
                ' mirrored end 2 PlateTempS.
                ContourOrigin.setFrom(PlateTempS)
                If m_BeamEnd = 1 Then
                    ContourOrigin.setFrom(PlateTempS)
                End If
                If m_Main_Member.CrossSectionMirrored And m_BeamEnd = 1 Then
                    ContourOrigin.setFrom(PlateTempB)
                End If
                If m_BeamEnd = 2 Then
                    ContourOrigin.setFrom(PlateTempB)
                End If
                If m_Main_Member.CrossSectionMirrored And m_BeamEnd = 2 Then
                    ContourOrigin.setFrom(PlateTempS)
                End If
                ' The origin moves 6 back along −X, so the 6-wide rectangle from CreateContour
                ' ends at the chosen point; its 25 depth runs along +Y.
                Bendextent = 6
                ContourShift.setFrom(ContourCS.XAxis)
                ContourShift.Normalize()
                ContourShift.Multiply(-Bendextent)
                ContourOrigin.Add(ContourShift)
                ContourCS.Origin = ContourOrigin
                CreateContour(m_Main_Member, Bendextent, 25, ContourCS, CType(m_BeamEnd, BeamEnd))

                ' The second notch starts from the other point of each pair. Unmirrored end 1 uses
                ' PlateTempB, mirrored end 1 PlateTempS, unmirrored end 2 PlateTempS and mirrored
                ' end 2 PlateTempB.
                If m_Main_Member.CrossSectionMirrored Or m_BeamEnd = 2 Then
                    ContourOrigin.setFrom(PlateTempS)
                Else
                    ContourOrigin.setFrom(PlateTempB)
                End If
                If m_BeamEnd = 2 And m_Main_Member.CrossSectionMirrored Then
                    ContourOrigin.setFrom(PlateTempB)
                End If
                ContourShift.setFrom(ContourCS.XAxis)
                ContourShift.Normalize()
                ContourShift.Multiply(-6)
                ContourOrigin.Add(ContourShift)
                ContourCS.Origin = ContourOrigin
                ' The half turn about X flips Y, so after the same back-shift of 6 the second
                ' notch's depth of 25 runs opposite to the first.
                ContourCS.RotateCSAroundX(Math.PI)
                CreateContour(m_Main_Member, 6, 25, ContourCS, CType(m_BeamEnd, BeamEnd))

            Else

                ' On the cleat path, the cleat runs between the base points, reversed when
                ' SwapCleatSide is set.
                Dim CleatStart As Point3d
                Dim CleatEnd As Point3d
                Dim CleatSwap As Point3d

                CleatStart = New Point3d
                CleatEnd = New Point3d
                CleatSwap = New Point3d
                CleatStart.setFrom(BasePtB)
                CleatEnd.setFrom(BasePtC)
                If SwapCleatSide Then
                    CleatSwap.setFrom(CleatStart)
                    CleatStart.setFrom(CleatEnd)
                    CleatEnd.setFrom(CleatSwap)
                End If

                If StandardCleat Then
                    CleatRole = ConstructRole(CleatModelRole, eClassType.eClsStraightBeam, False)
                    ' The standard cleat uses CleatMatch's class and section with the turned cleat
                    ' coordinate system.
                    CleatSide = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, CleatRole, CleatStart, CleatEnd, CrossSectionAtBeamEnd)
                    CleatSide.Material = CleatMaterial
                    CleatSide.Coating = CleatCoating
                    CleatSide.Denotation = CleatName
                    If CleatCommodity <> "" Then CleatSide.ItemNumber = CleatCommodity
                    CleatSide.Note = CleatOthers
                    CleatSide.MainPartPrefix = CleatPrefix
                Else
                    Dim CleatAltCS As CS3d
                    Dim LegA As Double
                    Dim LegB As Double

                    CleatRole = ConstructRole(CleatAltModelRole, eClassType.eClsStraightBeam, False)
                    CleatAltCS = New CS3d
                    ' Starts from the cleat coordinate system. SwapCleatOrient adds a quarter turn
                    ' about X for end 1 without SwapCleatSide and for end 2 with it, three quarter
                    ' turns for the other two pairings, and swaps start and end in all four. End
                    ' numbers other than 1 and 2 get neither.
                    CleatAltCS.setFrom(CrossSectionAtBeamEnd)
                    If SwapCleatOrient Then
                        If m_BeamEnd = 1 And Not SwapCleatSide And SwapCleatOrient Then
                            CleatAltCS.RotateCSAroundX(Math.PI / 2)
                            Dim SwapPoint1 As Point3d
                            SwapPoint1 = New Point3d
                            SwapPoint1.setFrom(CleatStart)
                            CleatStart.setFrom(CleatEnd)
                            CleatEnd.setFrom(SwapPoint1)
                        End If
                        If m_BeamEnd = 1 And SwapCleatSide And SwapCleatOrient Then
                            CleatAltCS.RotateCSAroundX(Math.PI)
                            CleatAltCS.RotateCSAroundX(Math.PI / 2)
                            Dim SwapPoint2 As Point3d
                            SwapPoint2 = New Point3d
                            SwapPoint2.setFrom(CleatStart)
                            CleatStart.setFrom(CleatEnd)
                            CleatEnd.setFrom(SwapPoint2)
                        End If
                        If m_BeamEnd = 2 And Not SwapCleatSide And SwapCleatOrient Then
                            CleatAltCS.RotateCSAroundX(Math.PI)
                            CleatAltCS.RotateCSAroundX(Math.PI / 2)
                            Dim SwapPoint3 As Point3d
                            SwapPoint3 = New Point3d
                            SwapPoint3.setFrom(CleatStart)
                            CleatStart.setFrom(CleatEnd)
                            CleatEnd.setFrom(SwapPoint3)
                        End If
                        If m_BeamEnd = 2 And SwapCleatSide And SwapCleatOrient Then
                            CleatAltCS.RotateCSAroundX(Math.PI / 2)
                            Dim SwapPoint4 As Point3d
                            SwapPoint4 = New Point3d
                            SwapPoint4.setFrom(CleatStart)
                            CleatStart.setFrom(CleatEnd)
                            CleatEnd.setFrom(SwapPoint4)
                        End If
                    End If
                    ' Built from the user's class and size; its profile dimensions are then read
                    ' back for equalAngle.
                    CleatSide = ThisJoint.CreateStraightBeam(TrimmerBaseCleatClass, TrimmerBaseCleatSize, CleatRole, CleatStart, CleatEnd, CleatAltCS)
                    LegA = CleatSide.getProfType.getGeometricalData(eProfCommonData.epcProfDepth)
                    LegB = CleatSide.getProfType.getGeometricalData(eProfCommonData.epcProfWidth)
                    ' Exact equality of the two doubles decides the flag: legs of 100 and 100 give
                    ' True, while 100 and 75 give False.
                    If LegA = LegB Then
                        equalAngle = True
                    Else
                        equalAngle = False
                    End If
                    CleatSide.Material = CleatAltMaterial
                    CleatSide.Coating = CleatAltCoating
                    CleatSide.Denotation = CleatAltName
                    If CleatAltCommodity <> "" Then CleatSide.ItemNumber = CleatAltCommodity
                    CleatSide.Note = CleatAltOthers
                    CleatSide.MainPartPrefix = CleatPrefix
                End If
                ' Both cleat kinds take the attach line as reference axis after creation.
                CleatSide.SetBeamRefAxis(eProfRefAxis.epaAttachLine)
                m_ResultObjects.Add(CleatSide)
            End If

            ' On the cleat path, the main member end is cut back by a plane normal to the system
            ' end X axis; the "HIS WCP" path is notched instead.
            If Not WCPExist Then

                Dim ContouredCleatCS As CS3d
                Dim CreatePlane As plane
                Dim CreatePoint As Point3d
                Dim tran As Vector3d
                Dim TempPoint As Point3d
                Dim Beamshortendefine As BeamShortening

                ContouredCleatCS = New CS3d
                CreatePlane = New planeClass
                CreatePoint = New Point3d
                tran = New Vector3d
                TempPoint = New Point3d
                TempPoint.setFrom(StrBtn)

                ' StrBtn moves along X to the bolt line, by CltGuageLineWeb or VerticalBackMark,
                ' negative at end 1.
                ContouredCleatCS = CType(m_Main_Member.getSysCSEnd, CS3d)
                tran.setFrom(ContouredCleatCS.XAxis)
                If StandardCleat Then
                    If m_BeamEnd = 1 Then
                        tran.Multiply(-CleatMatch.CltGuageLineWeb)
                    Else
                        tran.Multiply(CleatMatch.CltGuageLineWeb)
                    End If
                Else
                    If m_BeamEnd = 1 Then
                        tran.Multiply(-VerticalBackMark)
                    Else
                        tran.Multiply(VerticalBackMark)
                    End If
                End If
                StrBtn.Add(tran)
                ' The end-distance options step back toward the end origin. At end 2 with
                ' VerticalBackMark 50 and EndDist_Base 30, tran becomes −30 along the unit X axis
                ' after normalising and negating, so the plane sits at 50 − 30 = 20. At end 1 the
                ' signs flip: −50 + 30 = −20.
                If SecEndSetout = "Enddiststd" Then
                    tran.Normalize()
                    tran.Multiply(-1)
                    tran.Multiply(CleatMatch.SecMemEndDist)
                    StrBtn.Add(tran)
                End If
                If SecEndSetout = "EnddistNonStd" Then
                    tran.Normalize()
                    tran.Multiply(-1)
                    tran.Multiply(EndDist_Base)
                    StrBtn.Add(tran)

                End If
                ' Clearance ignores the back mark. It starts from TempPoint, the unshifted end
                ' origin, and moves Clearance along X, negative at end 1.
                If SecEndSetout = "Clearance" Then
                    Dim Clearangle As Vector3d
                    Clearangle = New Vector3d
                    Clearangle.setFrom(ContouredCleatCS.XAxis)
                    Clearangle.Normalize()
                    If m_BeamEnd = 1 Then
                        Clearangle.Multiply(-Clearance)
                    Else
                        Clearangle.Multiply(Clearance)
                    End If
                    TempPoint.Add(Clearangle)

                    CreatePoint.setFrom(TempPoint)
                Else
                    CreatePoint.setFrom(StrBtn)
                End If

                ' The plane passes through the chosen point with the end X axis as its normal, and
                ' it shortens the member at the stored end.
                CreatePlane.CreateFromPointAndNormal(CreatePoint, ContouredCleatCS.XAxis)
                Beamshortendefine = m_Main_Member.addBeamShortening(CType(m_BeamEnd, eBeamEnd), CreatePlane)
                m_ResultObjects.Add(Beamshortendefine)
            End If

            '**-----------Creating bolts------------------------**'

            If CleatMatch.BoltExistOnSecondary Then

                ' Without the bolted-plate option, bolts pass through the main member, any packer
                ' and the cleat. With it, the cleat is welded instead.
                If Not UsePlateForBolted Then

                    Dim MainBoltPoint As Point3d
                    Dim BoltRole As Role
                    Dim Main_Member_bolt As Bolt
                    Dim SecBoltType As String
                    Dim BoltVector As Vector3d
                    Dim BoltOffset As Double

                    ' The origin is the midpoint of the final base points, taken after the
                    ' thickness shifts and the swaps.
                    MainBoltCS = CType(m_Main_Member.getSysCSEnd, CS3d)

                    MainBoltPoint = RelativePoint(BasePtB, BasePtC, 0.5)

                    MainBoltCS.Origin = MainBoltPoint
                    ' BoltModelRole with "#1" names this bolt role, while the fixing bolts use
                    ' "#2".
                    BoltRole = ConstructRole(BoltModelRole & "#1", eClassType.eClsBolt, False)
                    TrimmerConnection.EnableBoltAttributes(BoltRole)
                    BoltVector = New Vector3d

                    ' The offset matches in size and sign the one used for the packer and the
                    ' shortening plane. It goes in as the first component of the translation
                    ' vector.
                    If StandardCleat Then
                        If m_BeamEnd = 1 Then
                            BoltOffset = -CleatMatch.CltGuageLineWeb
                        Else
                            BoltOffset = CleatMatch.CltGuageLineWeb
                        End If
                    ElseIf m_BeamEnd = 1 Then
                        BoltOffset = -VerticalBackMark
                    Else
                        BoltOffset = VerticalBackMark
                    End If
                    BoltVector.Create(BoltOffset, 0, 0)
                    MainBoltCS.TranslateCS(BoltVector)

                    ' This repeats the packer conditions without the plate-name test, so the "CSK"
                    ' type is also used for "ULT" sections whose packer is only a point shift.
                    If UsePlateForCSK And Not WCPExist Then
                        SecBoltType = "CSK"
                    Else
                        SecBoltType = BoltType
                    End If

                    ' A quarter turn about X orients the bolt; BoltInvert adds a half turn unless
                    ' UseCSKBoltSec is set.
                    MainBoltCS.RotateCSAroundX(Math.PI / 2)
                    If BoltInvert And Not UseCSKBoltSec Then
                        MainBoltCS.RotateCSAroundX(Math.PI / 2)
                        MainBoltCS.RotateCSAroundX(Math.PI / 2)
                    End If

                    ' The spacing argument is GaugeLineWeb2 − GaugeLineWeb1, the same gauge that
                    ' the packer length uses, and the diameter is CleatMatch.BoltFlangeDia.
                    Main_Member_bolt = ThisJoint.CreateBoltInfinitMid _
                        (BoltRole, _
                         BoltGrade, _
                         SecBoltType, _
                         0, _
                         CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1, _
                         1, _
                         2, _
                         CleatMatch.BoltFlangeDia, _
                         MainBoltCS)
                    Main_Member_bolt.BoltSet = BoltAssembly
                    Main_Member_bolt.Coating = BoltCoating
                    Main_Member_bolt.AssemblyLocation = eAssembleLocation.eAssembleLocDefault
                    Main_Member_bolt.BoltSet = BoltAssembly
                    ' A tolerance of 2 is applied first; any packer hole then receives its own
                    ' tolerance below.
                    Main_Member_bolt.SetHoleTolerance(2, True)

                    Dim objectsarrforbolt As AstObjectsArr
                    objectsarrforbolt = ThisJoint.CreateObjectsArray()
                    objectsarrforbolt.Add(m_Main_Member)
                    ' These two checks repeat the creation conditions of CSKPlate and
                    ' PackerSpecial exactly. They must stay in step, or an unassigned part
                    ' reference is added to the bolt.
                    If UsePlateForCSK And Not WCPExist And Not (CleatMatch.PlateName = "none") Then
                        objectsarrforbolt.Add(CSKPlate)
                    End If

                    If UsePlateForCSK And Not WCPExist And CleatMatch.PlateName = "none" And Not NewSecMem Then
                        objectsarrforbolt.Add(PackerSpecial)
                    End If

                    ' Within this branch the cleat is last in the list, after the main member and
                    ' any packer.
                    objectsarrforbolt.Add(CleatSide)

                    Main_Member_bolt.Connect(objectsarrforbolt, eAssembleLocation.eAssembleLocDefault)

                    m_ResultObjects.Add(Main_Member_bolt)

                    Dim BoltHolePM As BoltHoleDefinition
                    Dim BoltHoleAng As BoltHoleDefinition

                    If UsePlateForCSK And Not WCPExist And Not (CleatMatch.PlateName = "none") Then
                        BoltHolePM = ThisJoint.CreateBoltHoleParameter()
                        ' The packer hole tolerance is the hole diameter minus the bolt diameter:
                        ' PPHoledia 22 with BoltFlangeDia 20 gives 2.
                        BoltHolePM.HoleTolerance = CleatMatch.PPHoledia - CleatMatch.BoltFlangeDia
                        Main_Member_bolt.ChangeHole(CSKPlate, BoltHolePM)
                    End If

                    If UsePlateForCSK And Not WCPExist And CleatMatch.PlateName = "none" And Not NewSecMem Then
                        BoltHoleAng = ThisJoint.CreateBoltHoleParameter()
                        BoltHoleAng.HoleTolerance = HPlateHoleDia - CleatMatch.BoltFlangeDia
                        Main_Member_bolt.ChangeHole(PackerSpecial, BoltHoleAng)
                    End If

                Else
                    ' use cleat plate
                    Dim WeldCS As CS3d
                    Dim ReferencePoint As Point3d
                    Dim WeldShift As Vector3d

                    WeldCS = New CS3d
                    ' The same two quarter turns as the rectangular packer's coordinate system.
                    WeldCS = CType(m_Main_Member.getSysCSEnd, CS3d)
                    WeldCS.RotateCSAroundX(Math.PI / 2)
                    WeldCS.RotateCSAroundZ(Math.PI / 2)
                    ' From the midpoint of CleatBtn and CleatTopn, the point moves CleatHeight
                    ' along Y, signed by the same table as the packer. It then moves SecMemThick
                    ' along Z, positive when mirrored.
                    ReferencePoint = RelativePoint(CleatBtn, CleatTopn, 0.5)
                    WeldShift = New Vector3d
                    WeldShift.setFrom(WeldCS.YAxis)
                    If m_BeamEnd = 1 Then
                        If m_Main_Member.CrossSectionMirrored Then
                            WeldShift.Multiply(-CleatMatch.CleatHeight)
                        Else
                            WeldShift.Multiply(CleatMatch.CleatHeight)
                        End If
                    Else
                        If m_Main_Member.CrossSectionMirrored Then
                            WeldShift.Multiply(CleatMatch.CleatHeight)
                        Else
                            WeldShift.Multiply(-CleatMatch.CleatHeight)
                        End If
                    End If
                    ReferencePoint.Add(WeldShift)
                    WeldShift.setFrom(WeldCS.ZAxis)
                    WeldShift.Normalize()
                    If m_Main_Member.CrossSectionMirrored Then
                        WeldShift.Multiply(CleatMatch.SecMemThick)
                    Else
                        WeldShift.Multiply(-CleatMatch.SecMemThick)
                    End If
                    ReferencePoint.Add(WeldShift)
                    BoltConnect.setFrom(ReferencePoint)
                    Dim WeldRole As Role
                    Dim WeldDefine As Weld
                    Dim ObjectsArr As AstObjectsArr
                    ' A weld pattern role, built with True as its third argument, unlike the part
                    ' roles.
                    WeldRole = ConstructRole("Weld", eClassType.eClsWeldPattern, True)
                    WeldDefine = ThisJoint.CreateWeld(WeldRole, eWeldType.ewtConstruction, 6, BoltConnect, WeldCS)
                    WeldDefine.AssemblyLocation = eAssembleLocation.eAssembleLocInShop

                    ' The stored UW and LW entries become enum values here, and the same
                    ' numeric-text rule applies to each of them.
                    WeldDefine.ChangeSeamType _
                        (eWeldSeam.ewsTopFillet, _
                        CType(UW_WeldType, eWeldType), _
                        CType(UW_SurfaceShape, eWeldSurface), _
                        CType(UW_WeldPreparation, eWeldSeamExecType), _
                        UW_Thickness, LW_DistFromUpper)

                    WeldDefine.ChangeSeamType _
                        (eWeldSeam.ewsSecondFillet, _
                         CType(LW_WeldType, eWeldType), _
                         CType(LW_SurfaceShape, eWeldSurface), _
                         CType(LW_WeldPreparation, eWeldSeamExecType), _
                         LW_Thickness, LW_DistFromUpper)

                    WeldDefine.ChangeWeldInfos _
                        (WeldSingleLength, _
                         WeldContinuous, _
                         WeldText)

                    ObjectsArr = ThisJoint.CreateObjectsArray()
                    ObjectsArr.Add(m_Main_Member)
                    ObjectsArr.Add(CleatSide)
                    ' Joins the main member and the cleat for shop assembly.
                    WeldDefine.Connect(ObjectsArr, eAssembleLocation.eAssembleLocInShop)

                    m_ResultObjects.Add(WeldDefine)


                End If
            End If

            'Bolts to main member
            If CleatMatch.BoltExistOnMain Then

                ' Fixing bolts connect only the cleat or, on the "HIS WCP" path, the formed end;
                ' the main member is not in their list.
                Dim MainMemberBolt As Bolt
                Dim MainMemberBoltCS As CS3d
                Dim MainMemberBoltPoint As Point3d
                Dim MainMemberBoltRole As Role
                Dim MainMemberBoltVector As Vector3d
                Dim FixingDia As Double
                Dim Z As Double


                MainMemberBoltCS = New CS3d

                ' Top washers, bottom washers and counterbore are all set to 0 for these bolts.
                MainMemberBoltRole = ConstructRole(BoltModelRole & "#2", eClassType.eClsBolt, False)
                TrimmerConnection.EnableBoltAttributes(MainMemberBoltRole)
                MainMemberBoltRole.Attribute(eAttributeCodes.ezTopWashers) = 0
                MainMemberBoltRole.Attribute(eAttributeCodes.ezBottomWashers) = 0
                MainMemberBoltRole.Attribute(eAttributeCodes.ezCounterBoredBolt) = 0

                MainMemberBoltCS = CType(m_Main_Member.getSysCSEnd, CS3d)
                ' Quarter turns about Y and then Z; once the origin is set, end 1 gets a further
                ' half turn about Y.
                MainMemberBoltCS.RotateCSAroundY(Math.PI / 2)
                MainMemberBoltCS.RotateCSAroundZ(Math.PI / 2)

                MainMemberBoltPoint = New Point3d
                ' The same midpoint of the final base points that the secondary bolts use.
                MainMemberBoltPoint = RelativePoint(BasePtB, BasePtC, 0.5)

                MainMemberBoltVector = New Vector3d
                MainMemberBoltVector.setFrom(MainMemberBoltCS.XAxis)
                MainMemberBoltVector.Normalize()
                'SwapCleatside means when it is no web to main member contour but web to contour in main beam

                If StandardCleat Then
                    ' The offset along the bolt X axis is positive when mirrored with
                    ' SwapCleatSide or unmirrored without it, and negative otherwise. Its size is
                    ' CltGuageLineFlang for standard cleats and BackMark otherwise.
                    If m_Main_Member.CrossSectionMirrored Then
                        If SwapCleatSide Then
                            'Get the value from the rule(DFT) (31.7 to 44)
                            MainMemberBoltVector.Multiply(CleatMatch.CltGuageLineFlang)
                        Else

                            'Get the value from the rule(DFT) (31.7 to 44)
                            MainMemberBoltVector.Multiply(-CleatMatch.CltGuageLineFlang)

                        End If
                    Else
                        If SwapCleatSide Then

                            'Get the value from the rule(DFT) (31.7 to 44)
                            MainMemberBoltVector.Multiply(-CleatMatch.CltGuageLineFlang)
                        Else

                            'Get the value from the rule(DFT)
                            MainMemberBoltVector.Multiply(CleatMatch.CltGuageLineFlang)
                        End If

                    End If
                Else
                    If m_Main_Member.CrossSectionMirrored Then
                        If SwapCleatSide Then
                            MainMemberBoltVector.Multiply(BackMark)
                        Else
                            MainMemberBoltVector.Multiply(-BackMark)

                        End If
                    Else
                        If SwapCleatSide Then
                            MainMemberBoltVector.Multiply(-BackMark)
                        Else
                            MainMemberBoltVector.Multiply(BackMark)
                        End If

                    End If
                End If
                MainMemberBoltPoint.Add(MainMemberBoltVector)

                MainMemberBoltCS.Origin = MainMemberBoltPoint
                If m_BeamEnd = 1 Then
                    MainMemberBoltCS.RotateCSAroundY(Math.PI)
                End If
                ' For standard cleats, the CleatMatch web bolt diameter is used and also written
                ' back into FixingBoltDiameter, which SaveData then stores.
                If StandardCleat Then
                    FixingDia = CleatMatch.BoltWebDia
                    FixingBoltDiameter = CleatMatch.BoltWebDia
                Else
                    FixingDia = FixingBoltDiameter
                End If
                ' Bolt spacing is the CleatMatch gauge difference for standard cleats and
                ' FixingBoltCentres otherwise.
                If StandardCleat Then
                    Z = (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1)
                Else
                    Z = FixingBoltCentres
                End If

                MainMemberBolt = ThisJoint.CreateBoltInfinitMid _
                                (MainMemberBoltRole, _
                                FixingBoltGrade, _
                                FixingBoltType, _
                                0, _
                                Z, _
                                1, _
                                2, _
                                FixingDia, _
                                MainMemberBoltCS)

                MainMemberBolt.BoltSet = BoltFixingAssembly
                MainMemberBolt.Coating = BoltFixingCoating
                MainMemberBolt.AssemblyLocation = eAssembleLocation.eAssembleLocDefault
                MainMemberBolt.BoltSet = BoltFixingAssembly
                MainMemberBolt.SetHoleTolerance(2, True)

                Dim MainMemberObjectsArray As AstObjectsArr
                MainMemberObjectsArray = ThisJoint.CreateObjectsArray()
                ' The binding length is taken from the connected part's bind mark and is set
                ' before Connect.
                If WCPExist Then
                    MainMemberObjectsArray.Add(FormedEnd)
                    MainMemberBolt.BindingLength = FormedEnd.getProfType.getGeometricalData(eProfCommonData.epcBeamBindMark)
                Else
                    MainMemberObjectsArray.Add(CleatSide)
                    MainMemberBolt.BindingLength = CleatSide.getProfType.getGeometricalData(eProfCommonData.epcBeamBindMark)
                End If

                MainMemberBolt.Connect(MainMemberObjectsArray, eAssembleLocation.eAssembleLocDefault)
                ' BindingLength is read after Connect, and the addition brings the total up to
                ' FixingBoltLength: 50 with a bind mark of 12 gives 38.
                MainMemberBolt.BindingLengthAddition = FixingBoltLength - MainMemberBolt.BindingLength
                'set the value of screw length
                MainMemberBolt.ScrewLength = FixingBoltLength

                ' Recorded before the holes are changed. ChangeBoltHolesToCSK receives the single
                ' connected part at index 0.
                m_ResultObjects.Add(MainMemberBolt)
                ChangeBoltHolesToCSK(MainMemberBolt, MainMemberObjectsArray(0), ThisJoint)

            End If
            ' This runs after all the property write-backs above, such as WCPExist, TalvedexExist,
            ' UseRCR, equalAngle, PackPlateTabExist and FixingBoltDiameter.
            ThisJoint.CreatedObjects = m_ResultObjects
            ThisJoint.SaveData(Me)

            Dialogs.UpdateDisplays()
        Catch ex As Exception
            ' The caught exception and its message are dropped here. Query and GetUserPages, by
            ' contrast, print the message first.
            Throw New CancelRuleException
        End Try
    End Sub


    '-------------------------------------------------------------------------------------------
    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)

        Try

            ' Resets the prompt and title as the constructor does, then adds five rule pages in
            ' the order of the Add calls before handing over to the base implementation.
            ApplicationPrompt = 91035
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21510


            Dialogs.Add(New SettingOutBaseCleatPage, 91013)
            Dialogs.Add(New PackerBasePage, 91032)



            Dialogs.Add(New AutoFormBaseCleatPage, 91024)

            Dialogs.Add(New FixingBoltsPage, 71082)
            Dialogs.Add(New CleatPage, 83477)
            MyBase.GetUserPages(pagesRet, pPropSheetData)
        Catch ex As Exception
            ' Any failure prints its message and cancels the rule.
            AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try


    End Sub
    '----------------------------------------------------------------------
    Public Function validation(ByVal MainMember As StraightBeam, _
                       Optional ByRef ErrorMsgBoxCaption As String = "", _
                       Optional ByRef ErrorString As String = "") As Boolean


        ' Returns True unless the TrimmerConnection helper rejects the member. The ByRef caption
        ' and message are written only on rejection, so callers pre-set them, as Query and
        ' CreateObjects do with empty strings. The message joins two GUI strings around the
        ' section name with single spaces.
        Dim SecMemberProfile As String

        SecMemberProfile = MainMember.getProfType.getSectionName

        If m_TCObject.MemberAvailability(MainMember) = False Then
            ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(83563)
            ErrorString = DatabaseUtilities.GetGUIString(83039) & " " & SecMemberProfile & " " & DatabaseUtilities.GetGUIString(91037)
            Return False
        End If

        Return True
    End Function
    '-------------------------------------------------------------------------------------------------------------------------
    'Draw contour notch on the member
    '-------------------------------------------------------------------------------------------------------------------------
    Private Sub CreateContour(ByVal SecMem As StraightBeam, _
                              ByVal Width As Double, _
                              ByVal Depth As Double, _
                              ByVal CS As CS3d, _
                              ByVal tempEnd As BeamEnd)

        ' Builds a Width by Depth rectangle in the XY plane of CS with corners (0,0), (Width,0),
        ' (Width,Depth) and (0,Depth). It moves the rectangle into model space with CS.Matrix3d
        ' and notches SecMem along CS.ZAxis at the given end; 6 and 25 give a notch 6 along X and
        ' 25 along Y.
        Dim ShapePoints As Point3dArray
        ShapePoints = New Point3dArray
        Dim Contournotch As BeamContourNotch
        Dim ContourRole As Role
        Dim cnr1 As Point3d
        Dim cnr2 As Point3d
        Dim cnr3 As Point3d
        Dim cnr4 As Point3d
        cnr1 = New Point3d
        cnr2 = New Point3d
        cnr3 = New Point3d
        cnr4 = New Point3d

        cnr1.Create(0, 0, 0)
        cnr2.Create(Width, 0, 0)
        cnr3.Create(Width, Depth, 0)
        cnr4.Create(0, Depth, 0)
        cnr1.TransformBy(CS.Matrix3d)
        cnr2.TransformBy(CS.Matrix3d)
        cnr3.TransformBy(CS.Matrix3d)
        cnr4.TransformBy(CS.Matrix3d)

        ShapePoints.Add(cnr1)
        ShapePoints.Add(cnr2)
        ShapePoints.Add(cnr3)
        ShapePoints.Add(cnr4)

        ' The notch role is built from "Not_Visible" with the contour notch class.
        ContourRole = ConstructRole("Not_Visible", eClassType.eClsContourNotch)

        Contournotch = SecMem.addBeamContourNotch _
            (ContourRole, _
            tempEnd, _
            ShapePoints, _
            CS.ZAxis)
        ' The notch is appended to m_ResultObjects, so this may only run after CreateObjects has
        ' created that array.
        m_ResultObjects.Add(Contournotch)

    End Sub
End Class
