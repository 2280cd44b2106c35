' Exposes a COM-visible rule class that holds the settings for a trimmer connection joining one
' main beam to two secondary beams, built on ASBaseLibrary.ASRuleBase. The constructor names the
' defaults and template tables, sets the prompt, title and version, and then calls
' SupplyProperties. Almost every public property is a typed wrapper over one named entry reached
' through the base class's default indexer, Me("Name").Value. Getters convert with CStr, CBool,
' CDbl or CInt, and setters write the value back under the same key. The main beam, both secondary
' beams, the object arrays and a TrimmerConnection instance are kept as instance fields next to
' those entries.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing

Imports System


<ComClass("0443d1e4-ea85-41a5-b17d-36f2809fb57a", "c71468c7-7059-4de8-bcc4-3661baf0cae3", "6b7bbd66-ef3e-4a5a-a53c-cec5733af92a")> _
Partial Public Class TrimmerConnectionDouble
    Inherits ASBaseLibrary.ASRuleBase

#Region "Primary Identifiers"

       ''' <summary>
       ''' Holds the same GUID string as the first ComClass argument; if one is changed, change the
       ''' other to match.
       ''' </summary>
       Public Const ClassId As String = "0443d1e4-ea85-41a5-b17d-36f2809fb57a"
       ''' <summary>
       ''' Holds the same GUID string as the second ComClass argument, the COM interface identifier.
       ''' </summary>
       Public Const InterfaceId As String = "c71468c7-7059-4de8-bcc4-3661baf0cae3"
       ''' <summary>
       ''' Holds the same GUID string as the third ComClass argument, the COM events interface
       ''' identifier.
       ''' </summary>
       Public Const EventsId As String = "6b7bbd66-ef3e-4a5a-a53c-cec5733af92a"

#End Region

#Region "Const Values"

       ''' <summary>
       ''' Private rule version numbers, with 1 as the first and 2 as the current one; they sit
       ''' apart from the Version value set in the constructor.
       ''' </summary>
       Const RULE_FIRST_VERSION As Integer = 1
       Const CURRENT_RULE_VERSION As Integer = 2


#End Region

#Region "Class Data"
       ''' <summary>
       ''' The main beam and the two secondary beams are held as StraightBeam objects from the
       ''' automation library, with one field for each member of the double connection.
       ''' </summary>
       Private m_Main_Member As AstSTEELAUTOMATIONLib.StraightBeam
       Private m_Secondary_Member1 As AstSTEELAUTOMATIONLib.StraightBeam
       Private m_Secondary_Member2 As AstSTEELAUTOMATIONLib.StraightBeam
       ''' <summary>
       ''' The result and input object collections are kept as instance state, separate from the
       ''' named entries behind the properties.
       ''' </summary>
       Private m_ResultObjects As AstSTEELAUTOMATIONLib.AstObjectsArr
       Private m_InputObjects As AstSTEELAUTOMATIONLib.AstObjectsArr
       ''' <summary>
       ''' The field initializer runs after MyBase.New() returns and before the rest of the
       ''' constructor body, so each instance has its own TrimmerConnection before SupplyProperties
       ''' is called.
       ''' </summary>
       Private m_TCObject As TrimmerConnection = New TrimmerConnection
       ''' <summary>
       ''' Public field, not a named entry, so it lives only on this instance and never goes through
       ''' the base indexer.
       ''' </summary>
       Public BoltsArray As AstSTEELAUTOMATIONLib.AstObjectsArr

       ''' <summary>
       ''' These movement settings are plain public fields, not indexer-backed properties, so
       ''' assigning them writes nothing into the named entries read by the properties below.
       ''' </summary>
       Public Move As Boolean
       Public MoveFirst As Boolean
       Public MoveSecon As Boolean
       Public MoveDist As Double

       ''' <summary>
       ''' Dim at class level declares private instance fields; both thicknesses start at 0.0 until
       ''' something assigns them.
       ''' </summary>
       Dim thick1 As Double
       Dim thick2 As Double
#End Region

#Region "Constructor"
       ''' <summary>
       ''' Calls the base constructor first, fills in the rule's identity and table names, and then
       ''' calls SupplyProperties.
       ''' </summary>
       Public Sub New()
           MyBase.New()

           ' The same prompt number is reused as the dialog's main title.
           ApplicationPrompt = 91030
           Dialogs.MainTitle = ApplicationPrompt
           Version = 5
           ' The defaults table name differs from the template table name, which carries a
           ' "_Double" suffix.
           DefaultsTableName = "UK2_DFT_TrimmerConnection"
           TemplateTableName = "UK2_TPT_TrimmerConnection_Double"
           ' Runs only after the prompt, title, version and both table names are assigned. Moving
           ' it above them would run it while those members still hold whatever the base
           ' constructor left.
           SupplyProperties()
       End Sub
#End Region

#Region "Properties"

       ''' <summary>
       ''' Each property here reads and writes one named entry through the base default indexer,
       ''' with the key equal to the property name unless noted. CStr turns whatever the entry holds
       ''' into text; for example, a stored Double 12.5 comes back as "12.5" under the current
       ''' culture.
       ''' </summary>
       Public Property CleatAltMaterial() As String
           Get
               Return CStr(Me("CleatAltMaterial").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatAltMaterial").Value = value
           End Set
       End Property

       Public Property CleatAltCoating() As String
           Get
               Return CStr(Me("CleatAltCoating").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatAltCoating").Value = value
           End Set
       End Property

       Public Property CleatAltName() As String
           Get
               Return CStr(Me("CleatAltName").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatAltName").Value = value
           End Set
       End Property

       Public Property CleatAltCommodity() As String
           Get
               Return CStr(Me("CleatAltCommodity").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatAltCommodity").Value = value
           End Set
       End Property

       Public Property CleatAltModelRole() As String
           Get
               Return CStr(Me("CleatAltModelRole").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatAltModelRole").Value = value
           End Set
       End Property

       Public Property CleatAltOthers() As String
           Get
               Return CStr(Me("CleatAltOthers").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatAltOthers").Value = value
           End Set
       End Property

       ''' <summary>
       ''' CBool turns a stored number into a Boolean, where 0 gives False and any other number
       ''' gives True; for example, 2 reads back as True. The setter stores the Boolean as given.
       ''' </summary>
       Public Property IsEqualAngle() As Boolean
           Get
               Return CBool(Me("IsEqualAngle").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("IsEqualAngle").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The entry with the "2" suffix is kept apart from IsEqualAngle, so the two can differ; the
       ''' same pattern of paired keys repeats for the cleat class, size, orientation and back mark
       ''' below.
       ''' </summary>
       Public Property IsEqualAngle2() As Boolean
           Get
               Return CBool(Me("IsEqualAngle2").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("IsEqualAngle2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Converted with CBool like the other plain flags; an entry holding Nothing reads as False.
       ''' </summary>
       Public Property StandardCleat() As Boolean
           Get
               Return CBool(Me("StandardCleat").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("StandardCleat").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The class and size are held as text, so any numeric sizing must be parsed by the caller
       ''' from the returned string.
       ''' </summary>
       Public Property TrimmerCleatClass() As String
           Get
               Return CStr(Me("TrimmerCleatClass").Value)
           End Get
           Set(ByVal value As String)
               Me("TrimmerCleatClass").Value = value
           End Set
       End Property

       Public Property TrimmerCleatClass2() As String
           Get
               Return CStr(Me("TrimmerCleatClass2").Value)
           End Get
           Set(ByVal value As String)
               Me("TrimmerCleatClass2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' TrimmerCleatSize and TrimmerCleatSize2 use separate keys, so writing one never changes
       ''' the other.
       ''' </summary>
       Public Property TrimmerCleatSize() As String
           Get
               Return CStr(Me("TrimmerCleatSize").Value)
           End Get
           Set(ByVal value As String)
               Me("TrimmerCleatSize").Value = value
           End Set
       End Property

       Public Property TrimmerCleatSize2() As String
           Get
               Return CStr(Me("TrimmerCleatSize2").Value)
           End Get
           Set(ByVal value As String)
               Me("TrimmerCleatSize2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Only the orientation flag has a "2" twin; SwapCleatSide has a single entry.
       ''' </summary>
       Public Property SwapCleatSide() As Boolean
           Get
               Return CBool(Me("SwapCleatSide").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("SwapCleatSide").Value = value
           End Set
       End Property

       Public Property SwapCleatOrient() As Boolean
           Get
               Return CBool(Me("SwapCleatOrient").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("SwapCleatOrient").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Orientation flag kept in its own entry, separate from SwapCleatOrient.
       ''' </summary>
       Public Property SwapCleatOrient2() As Boolean
           Get
               Return CBool(Me("SwapCleatOrient2").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("SwapCleatOrient2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' CDbl turns the entry into a Double; an entry holding Nothing reads as 0.0, so a missing
       ''' value shows up as zero distance rather than an error.
       ''' </summary>
       Public Property FixingBoltCentres() As Double
           Get
               Return CDbl(Me("FixingBoltCentres").Value)
           End Get
           Set(ByVal value As Double)
               Me("FixingBoltCentres").Value = value
           End Set
       End Property

       Public Property OffsetCleat() As Double
           Get
               Return CDbl(Me("OffsetCleat").Value)
           End Get
           Set(ByVal value As Double)
               Me("OffsetCleat").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The back marks for the secondary members use two keys, BackMarkSecondary and
       ''' BackMarkSecondary2, while BackMarkMain uses one.
       ''' </summary>
       Public Property BackMarkSecondary() As Double
           Get
               Return CDbl(Me("BackMarkSecondary").Value)
           End Get
           Set(ByVal value As Double)
               Me("BackMarkSecondary").Value = value
           End Set
       End Property

       Public Property BackMarkSecondary2() As Double
           Get
               Return CDbl(Me("BackMarkSecondary2").Value)
           End Get
           Set(ByVal value As Double)
               Me("BackMarkSecondary2").Value = value
           End Set
       End Property

       Public Property BackMarkMain() As Double
           Get
               Return CDbl(Me("BackMarkMain").Value)
           End Get
           Set(ByVal value As Double)
               Me("BackMarkMain").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Top and bottom edge distances are stored as separate Double entries, with nothing in the
       ''' code tying one to the other.
       ''' </summary>
       Public Property EdgeDistanceTop() As Double
           Get
               Return CDbl(Me("EdgeDistanceTop").Value)
           End Get
           Set(ByVal value As Double)
               Me("EdgeDistanceTop").Value = value
           End Set
       End Property

       Public Property EdgeDistanceBottom() As Double
           Get
               Return CDbl(Me("EdgeDistanceBottom").Value)
           End Get
           Set(ByVal value As Double)
               Me("EdgeDistanceBottom").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Four independent invert flags, two labelled Main and two labelled Sec, each read with
       ''' CBool; setting one leaves the other three as they were.
       ''' </summary>
       Public Property BoltInvertMain1() As Boolean
           Get
               Return CBool(Me("BoltInvertMain1").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("BoltInvertMain1").Value = value
           End Set
       End Property

       Public Property BoltInvertMain2() As Boolean
           Get
               Return CBool(Me("BoltInvertMain2").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("BoltInvertMain2").Value = value
           End Set
       End Property

       Public Property BoltInvertSec1() As Boolean
           Get
               Return CBool(Me("BoltInvertSec1").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("BoltInvertSec1").Value = value
           End Set
       End Property

       Public Property BoltInvertSec2() As Boolean
           Get
               Return CBool(Me("BoltInvertSec2").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("BoltInvertSec2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The property name and the key differ here: MainMemberName reads and writes the entry
       ''' "MainMember", so any code that uses the key directly must use "MainMember".
       ''' </summary>
       Public Property MainMemberName() As String
           Get
               Return CStr(Me("MainMember").Value)
           End Get
           Set(ByVal value As String)
               Me("MainMember").Value = value
           End Set
       End Property

       ''' <summary>
       ''' SecMember1Name is stored under "SecondaryMember1" and SecMember2Name under
       ''' "SecondaryMember2"; the keys do not match the property names.
       ''' </summary>
       Public Property SecMember1Name() As String
           Get
               Return CStr(Me("SecondaryMember1").Value)
           End Get
           Set(ByVal value As String)
               Me("SecondaryMember1").Value = value
           End Set
       End Property

       Public Property SecMember2Name() As String
           Get
               Return CStr(Me("SecondaryMember2").Value)
           End Get
           Set(ByVal value As String)
               Me("SecondaryMember2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Unlike the CBool flags, this one is stored as the integer 1 or 0 and is True only when
       ''' the entry equals 1. For example, a stored 2 reads back as False here, though CBool would
       ''' give True. Option Strict Off allows the late-bound comparison of the Object value with 1;
       ''' an entry holding Nothing compares as 0 and reads as False.
       ''' </summary>
       Public Property HotRolledExist() As Boolean
           Get
               If Me("HotRolledExist").Value = 1 Then
                   Return True
               End If
               Return False
           End Get
           Set(ByVal value As Boolean)
               ' The setter always writes 1 or 0, never True or False, so a value written through
               ' this property reads back the same way through the getter.
               If value Then
                   Me("HotRolledExist").Value = 1
               Else
                   Me("HotRolledExist").Value = 0
               End If
           End Set
       End Property

       ''' <summary>
       ''' Uses the same 1-or-0 storage and the same strict "equals 1" test as HotRolledExist, under
       ''' the key "WCPExist1".
       ''' </summary>
       Public Property WCPExist1() As Boolean
           Get
               If Me("WCPExist1").Value = 1 Then
                   Return True
               End If
               Return False
           End Get
           Set(ByVal value As Boolean)
               If value Then
                   Me("WCPExist1").Value = 1
               Else
                   Me("WCPExist1").Value = 0
               End If
           End Set
       End Property

       ''' <summary>
       ''' Same 1-or-0 storage as WCPExist1, under its own key "WCPExist2", so the two flags stay
       ''' independent.
       ''' </summary>
       Public Property WCPExist2() As Boolean
           Get
               If Me("WCPExist2").Value = 1 Then
                   Return True
               End If
               Return False
           End Get
           Set(ByVal value As Boolean)
               If value Then
                   Me("WCPExist2").Value = 1
               Else
                   Me("WCPExist2").Value = 0
               End If
           End Set
       End Property

       ''' <summary>
       ''' The property name carries a "1" but the key has none: SecEndSetout1 maps to
       ''' "SecEndSetout", while SecEndSetout2 maps to "SecEndSetout2".
       ''' </summary>
       Public Property SecEndSetout1() As String
           Get
               Return CStr(Me("SecEndSetout").Value)
           End Get
           Set(ByVal value As String)
               Me("SecEndSetout").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Stored under "Clearance". CInt rounds to the nearest integer and sends halves to the even
       ''' neighbour, so a stored 2.5 reads as 2 and a stored 3.5 reads as 4.
       ''' </summary>
       Public Property Clearance1() As Integer
           Get
               Return CInt(Me("Clearance").Value)
           End Get
           Set(ByVal value As Integer)
               Me("Clearance").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Stored under "EndDist" and returned as a String, while EndDistance2 uses "EndDist2" and
       ''' returns an Integer. Callers get different types for the two sides.
       ''' </summary>
       Public Property EndDistance1() As String
           Get
               Return CStr(Me("EndDist").Value)
           End Get
           Set(ByVal value As String)
               Me("EndDist").Value = value
           End Set
       End Property

       ''' <summary>
       ''' These two flags are read with CBool, so any non-zero stored number counts as True.
       ''' </summary>
       Public Property UseCSKBoltSec() As Boolean
           Get
               Return CBool(Me("UseCSKBoltSec").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("UseCSKBoltSec").Value = value
           End Set
       End Property

       Public Property UseRCR() As Boolean
           Get
               Return CBool(Me("UseRCR").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("UseRCR").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Second-side setout text under the key "SecEndSetout2".
       ''' </summary>
       Public Property SecEndSetout2() As String
           Get
               Return CStr(Me("SecEndSetout2").Value)
           End Get
           Set(ByVal value As String)
               Me("SecEndSetout2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Stored under "Clearance2" and rounded by CInt in the same way as Clearance1, so
       ''' fractional values read back as whole numbers.
       ''' </summary>
       Public Property Clearance2() As Integer
           Get
               Return CInt(Me("Clearance2").Value)
           End Get
           Set(ByVal value As Integer)
               Me("Clearance2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Stored under "EndDist2" and converted with CInt, so a stored 12.5 reads back as 12 and
       ''' 13.5 as 14 because halves go to the even integer.
       ''' </summary>
       Public Property EndDistance2() As Integer
           Get
               Return CInt(Me("EndDist2").Value)
           End Get
           Set(ByVal value As Integer)
               Me("EndDist2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Separate from UseCSKBoltSec, so each side's countersunk-bolt flag is set on its own.
       ''' </summary>
       Public Property UseCSKBoltSec2() As Boolean
           Get
               Return CBool(Me("UseCSKBoltSec2").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("UseCSKBoltSec2").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The four plate dimensions are plain Double entries read with CDbl; nothing here checks
       ''' their range or their relation to one another.
       ''' </summary>
       Public Property HPlateThickness() As Double
           Get
               Return CDbl(Me("HPlateThickness").Value)
           End Get
           Set(ByVal value As Double)
               Me("HPlateThickness").Value = value
           End Set
       End Property

       Public Property HPlateWidth() As Double
           Get
               Return CDbl(Me("HPlateWidth").Value)
           End Get
           Set(ByVal value As Double)
               Me("HPlateWidth").Value = value
           End Set
       End Property

       Public Property HPlateEndDistance() As Double
           Get
               Return CDbl(Me("HPlateEndDistance").Value)
           End Get
           Set(ByVal value As Double)
               Me("HPlateEndDistance").Value = value
           End Set
       End Property

       Public Property HPlateHoleDia() As Double
           Get
               Return CDbl(Me("HPlateHoleDia").Value)
           End Get
           Set(ByVal value As Double)
               Me("HPlateHoleDia").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Direction is held as free text and is passed through without any check against a set of
       ''' allowed values.
       ''' </summary>
       Public Property AutoFormDirection() As String
           Get
               Return CStr(Me("AutoFormDirection").Value)
           End Get
           Set(ByVal value As String)
               Me("AutoFormDirection").Value = value
           End Set
       End Property

       Public Property BoltArrangement() As String
           Get
               Return CStr(Me("BoltArrangement").Value)
           End Get
           Set(ByVal value As String)
               Me("BoltArrangement").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Diameter, centres and bolt count are all stored and returned as String, so callers that
       ''' need numbers must convert them themselves and deal with text that does not parse.
       ''' </summary>
       Public Property TypePBoltDiameter() As String
           Get
               Return CStr(Me("TypePBoltDiameter").Value)
           End Get
           Set(ByVal value As String)
               Me("TypePBoltDiameter").Value = value
           End Set
       End Property

       Public Property TypePBoltCentres() As String
           Get
               Return CStr(Me("TypePBoltCentres").Value)
           End Get
           Set(ByVal value As String)
               Me("TypePBoltCentres").Value = value
           End Set
       End Property

       Public Property TypeWNumberOfBolts() As String
           Get
               Return CStr(Me("TypeWNumberOfBolts").Value)
           End Get
           Set(ByVal value As String)
               Me("TypeWNumberOfBolts").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The two prefixes are text entries read and written as given; the code does not join them
       ''' to any other name.
       ''' </summary>
       Public Property CleatPrefix() As String
           Get
               Return CStr(Me("CleatPrefix").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatPrefix").Value = value
           End Set
       End Property

       Public Property PackPlatePrefix() As String
           Get
               Return CStr(Me("PackPlatePrefix").Value)
           End Get
           Set(ByVal value As String)
               Me("PackPlatePrefix").Value = value
           End Set
       End Property

       Public Property Lot_Phase() As String
           Get
               Return CStr(Me("Lot_Phase").Value)
           End Get
           Set(ByVal value As String)
               Me("Lot_Phase").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The main cleat keeps the same six text attributes (material, coating, name, commodity,
       ''' model role, others) as the CleatAlt group above, each under a key equal to its property
       ''' name.
       ''' </summary>
       Public Property CleatMaterial() As String
           Get
               Return CStr(Me("CleatMaterial").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatMaterial").Value = value
           End Set
       End Property

       Public Property CleatCoating() As String
           Get
               Return CStr(Me("CleatCoating").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatCoating").Value = value
           End Set
       End Property

       Public Property CleatName() As String
           Get
               Return CStr(Me("CleatName").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatName").Value = value
           End Set
       End Property

       Public Property CleatCommodity() As String
           Get
               Return CStr(Me("CleatCommodity").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatCommodity").Value = value
           End Set
       End Property

       Public Property CleatModelRole() As String
           Get
               Return CStr(Me("CleatModelRole").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatModelRole").Value = value
           End Set
       End Property

       Public Property CleatOthers() As String
           Get
               Return CStr(Me("CleatOthers").Value)
           End Get
           Set(ByVal value As String)
               Me("CleatOthers").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The special part uses the same six-attribute text pattern, stored under keys that begin
       ''' with "SpecialPart".
       ''' </summary>
       Public Property SpecialPartMaterial() As String
           Get
               Return CStr(Me("SpecialPartMaterial").Value)
           End Get
           Set(ByVal value As String)
               Me("SpecialPartMaterial").Value = value
           End Set
       End Property

       Public Property SpecialPartCoating() As String
           Get
               Return CStr(Me("SpecialPartCoating").Value)
           End Get
           Set(ByVal value As String)
               Me("SpecialPartCoating").Value = value
           End Set
       End Property

       Public Property SpecialPartName() As String
           Get
               Return CStr(Me("SpecialPartName").Value)
           End Get
           Set(ByVal value As String)
               Me("SpecialPartName").Value = value
           End Set
       End Property

       Public Property SpecialPartCommodity() As String
           Get
               Return CStr(Me("SpecialPartCommodity").Value)
           End Get
           Set(ByVal value As String)
               Me("SpecialPartCommodity").Value = value
           End Set
       End Property

       Public Property SpecialPartModelRole() As String
           Get
               Return CStr(Me("SpecialPartModelRole").Value)
           End Get
           Set(ByVal value As String)
               Me("SpecialPartModelRole").Value = value
           End Set
       End Property

       Public Property SpecialPartOthers() As String
           Get
               Return CStr(Me("SpecialPartOthers").Value)
           End Get
           Set(ByVal value As String)
               Me("SpecialPartOthers").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The formed end follows the same six-attribute pattern under keys that begin with
       ''' "FormedEnd".
       ''' </summary>
       Public Property FormedEndMaterial() As String
           Get
               Return CStr(Me("FormedEndMaterial").Value)
           End Get
           Set(ByVal value As String)
               Me("FormedEndMaterial").Value = value
           End Set
       End Property

       Public Property FormedEndCoating() As String
           Get
               Return CStr(Me("FormedEndCoating").Value)
           End Get
           Set(ByVal value As String)
               Me("FormedEndCoating").Value = value
           End Set
       End Property

       Public Property FormedEndName() As String
           Get
               Return CStr(Me("FormedEndName").Value)
           End Get
           Set(ByVal value As String)
               Me("FormedEndName").Value = value
           End Set
       End Property

       Public Property FormedEndCommodity() As String
           Get
               Return CStr(Me("FormedEndCommodity").Value)
           End Get
           Set(ByVal value As String)
               Me("FormedEndCommodity").Value = value
           End Set
       End Property

       Public Property FormedEndModelRole() As String
           Get
               Return CStr(Me("FormedEndModelRole").Value)
           End Get
           Set(ByVal value As String)
               Me("FormedEndModelRole").Value = value
           End Set
       End Property

       Public Property FormedEndOthers() As String
           Get
               Return CStr(Me("FormedEndOthers").Value)
           End Get
           Set(ByVal value As String)
               Me("FormedEndOthers").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The pack plate follows the same six-attribute pattern under keys that begin with
       ''' "PackPlate", separate from the NSPackPlate group further down.
       ''' </summary>
       Public Property PackPlateMaterial() As String
           Get
               Return CStr(Me("PackPlateMaterial").Value)
           End Get
           Set(ByVal value As String)
               Me("PackPlateMaterial").Value = value
           End Set
       End Property

       Public Property PackPlateCoating() As String
           Get
               Return CStr(Me("PackPlateCoating").Value)
           End Get
           Set(ByVal value As String)
               Me("PackPlateCoating").Value = value
           End Set
       End Property

       Public Property PackPlateName() As String
           Get
               Return CStr(Me("PackPlateName").Value)
           End Get
           Set(ByVal value As String)
               Me("PackPlateName").Value = value
           End Set
       End Property

       Public Property PackPlateCommodity() As String
           Get
               Return CStr(Me("PackPlateCommodity").Value)
           End Get
           Set(ByVal value As String)
               Me("PackPlateCommodity").Value = value
           End Set
       End Property

       Public Property PackPlateModelRole() As String
           Get
               Return CStr(Me("PackPlateModelRole").Value)
           End Get
           Set(ByVal value As String)
               Me("PackPlateModelRole").Value = value
           End Set
       End Property

       Public Property PackPlateOthers() As String
           Get
               Return CStr(Me("PackPlateOthers").Value)
           End Get
           Set(ByVal value As String)
               Me("PackPlateOthers").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The bolt settings are five text entries: type, grade, assembly, coating and model role.
       ''' Each getter returns CStr of the stored value and each setter stores the string as given.
       ''' </summary>
       Public Property BoltType() As String
           Get
               Return CStr(Me("BoltType").Value)
           End Get
           Set(ByVal value As String)
               Me("BoltType").Value = value
           End Set
       End Property

       Public Property BoltGrade() As String
           Get
               Return CStr(Me("BoltGrade").Value)
           End Get
           Set(ByVal value As String)
               Me("BoltGrade").Value = value
           End Set
       End Property

       Public Property BoltAssembly() As String
           Get
               Return CStr(Me("BoltAssembly").Value)
           End Get
           Set(ByVal value As String)
               Me("BoltAssembly").Value = value
           End Set
       End Property

       Public Property BoltCoating() As String
           Get
               Return CStr(Me("BoltCoating").Value)
           End Get
           Set(ByVal value As String)
               Me("BoltCoating").Value = value
           End Set
       End Property

       Public Property BoltModelRole() As String
           Get
               Return CStr(Me("BoltModelRole").Value)
           End Get
           Set(ByVal value As String)
               Me("BoltModelRole").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The NSPackPlate entries mirror the PackPlate group key by key but use their own keys, so
       ''' changing one group never changes the other.
       ''' </summary>
       Public Property NSPackPlateMaterial() As String
           Get
               Return CStr(Me("NSPackPlateMaterial").Value)
           End Get
           Set(ByVal value As String)
               Me("NSPackPlateMaterial").Value = value
           End Set
       End Property

       Public Property NSPackPlateCoating() As String
           Get
               Return CStr(Me("NSPackPlateCoating").Value)
           End Get
           Set(ByVal value As String)
               Me("NSPackPlateCoating").Value = value
           End Set
       End Property

       Public Property NSPackPlateName() As String
           Get
               Return CStr(Me("NSPackPlateName").Value)
           End Get
           Set(ByVal value As String)
               Me("NSPackPlateName").Value = value
           End Set
       End Property

       Public Property NSPackPlateCommodity() As String
           Get
               Return CStr(Me("NSPackPlateCommodity").Value)
           End Get
           Set(ByVal value As String)
               Me("NSPackPlateCommodity").Value = value
           End Set
       End Property

       Public Property NSPackPlateModelRole() As String
           Get
               Return CStr(Me("NSPackPlateModelRole").Value)
           End Get
           Set(ByVal value As String)
               Me("NSPackPlateModelRole").Value = value
           End Set
       End Property

       Public Property NSPackPlateOthers() As String
           Get
               Return CStr(Me("NSPackPlateOthers").Value)
           End Get
           Set(ByVal value As String)
               Me("NSPackPlateOthers").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Upper weld settings use the "UW_" key prefix: three text attributes plus a Double
       ''' thickness.
       ''' </summary>
       Public Property UW_WeldType() As String
           Get
               Return CStr(Me("UW_WeldType").Value)
           End Get
           Set(ByVal value As String)
               Me("UW_WeldType").Value = value
           End Set
       End Property

       Public Property UW_SurfaceShape() As String
           Get
               Return CStr(Me("UW_SurfaceShape").Value)
           End Get
           Set(ByVal value As String)
               Me("UW_SurfaceShape").Value = value
           End Set
       End Property

       Public Property UW_WeldPreparation() As String
           Get
               Return CStr(Me("UW_WeldPreparation").Value)
           End Get
           Set(ByVal value As String)
               Me("UW_WeldPreparation").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Converted with CDbl, so an entry holding Nothing reads as a thickness of 0.0.
       ''' </summary>
       Public Property UW_Thickness() As Double
           Get
               Return CDbl(Me("UW_Thickness").Value)
           End Get
           Set(ByVal value As Double)
               Me("UW_Thickness").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Lower weld settings mirror the upper ones under the "LW_" prefix, with one extra Double
       ''' for the distance from the upper weld.
       ''' </summary>
       Public Property LW_WeldType() As String
           Get
               Return CStr(Me("LW_WeldType").Value)
           End Get
           Set(ByVal value As String)
               Me("LW_WeldType").Value = value
           End Set
       End Property

       Public Property LW_SurfaceShape() As String
           Get
               Return CStr(Me("LW_SurfaceShape").Value)
           End Get
           Set(ByVal value As String)
               Me("LW_SurfaceShape").Value = value
           End Set
       End Property

       Public Property LW_WeldPreparation() As String
           Get
               Return CStr(Me("LW_WeldPreparation").Value)
           End Get
           Set(ByVal value As String)
               Me("LW_WeldPreparation").Value = value
           End Set
       End Property

       Public Property LW_Thickness() As Double
           Get
               Return CDbl(Me("LW_Thickness").Value)
           End Get
           Set(ByVal value As Double)
               Me("LW_Thickness").Value = value
           End Set
       End Property

       ''' <summary>
       ''' This Double is read with CDbl on its own and is not checked against either weld
       ''' thickness.
       ''' </summary>
       Public Property LW_DistFromUpper() As Double
           Get
               Return CDbl(Me("LW_DistFromUpper").Value)
           End Get
           Set(ByVal value As Double)
               Me("LW_DistFromUpper").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Location and text are free-form strings, while the single length is a Double.
       ''' </summary>
       Public Property WeldLocation() As String
           Get
               Return CStr(Me("WeldLocation").Value)
           End Get
           Set(ByVal value As String)
               Me("WeldLocation").Value = value
           End Set
       End Property

       Public Property WeldSingleLength() As Double
           Get
               Return CDbl(Me("WeldSingleLength").Value)
           End Get
           Set(ByVal value As Double)
               Me("WeldSingleLength").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Stored as an Integer through CInt, so a fractional stored value such as 0.5 reads back as
       ''' 0 because halves go to the even integer.
       ''' </summary>
       Public Property WeldContinuous() As Integer
           Get
               Return CInt(Me("WeldContinuous").Value)
           End Get
           Set(ByVal value As Integer)
               Me("WeldContinuous").Value = value
           End Set
       End Property

       Public Property WeldText() As String
           Get
               Return CStr(Me("WeldText").Value)
           End Get
           Set(ByVal value As String)
               Me("WeldText").Value = value
           End Set
       End Property

       ''' <summary>
       ''' These two flags use CBool, not the 1-or-0 test of HotRolledExist, so any non-zero stored
       ''' number reads as True.
       ''' </summary>
       Public Property TalvedexExist() As Boolean
           Get
               Return CBool(Me("TalvedexExist").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("TalvedexExist").Value = value
           End Set
       End Property

       ''' <summary>
       ''' Same CBool pattern as TalvedexExist; writing False stores the Boolean False under
       ''' "PackPlateTabExist".
       ''' </summary>
       Public Property PackPlateTabExist() As Boolean
           Get
               Return CBool(Me("PackPlateTabExist").Value)
           End Get
           Set(ByVal value As Boolean)
               Me("PackPlateTabExist").Value = value
           End Set
       End Property

#End Region

End Class
