' Builds a trimmer connection between a main member and a secondary straight beam, as a rule on
' the ASBaseLibrary.ASRuleBase base. Query picks and checks the two members, then stores them as
' the joint's inputs in a fixed order. CreateObjects reads them back by index 0 and 1, matches a
' cleat through CleatMatch, and builds pack plates, a cleat or formed end, notches, end cuts,
' bolts and welds. Every setting lives in the joint property table filled by SupplyProperties and
' is reached through the typed properties, so a value written in one method is seen by the others
' and is stored by SaveData at the end of CreateObjects. MemberAvailability classifies sections
' from a profile table, which chooses between the hot-rolled and cold-rolled paths. Created items
' collect in m_ResultObjects, which CreateContour also appends to.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports AstSTEELAUTOMATIONLib

''' <summary>
''' The ComClass attribute ties the class to the three GUID constants below, which give the class,
''' interface and events their COM identities; changing any of them registers a different COM
''' identity.
''' </summary>
<ComClass(TrimmerConnection.ClassId, TrimmerConnection.InterfaceId, TrimmerConnection.EventsId)> _
Public Class TrimmerConnection
	Inherits ASBaseLibrary.ASRuleBase

    Public Const ClassId As String = "214ef697-c57e-4344-b314-15e186143ada"
    Public Const InterfaceId As String = "9dd277bb-5017-4731-8bfd-e0905472b130"
    Public Const EventsId As String = "592da945-ed07-414e-a2ce-a883a72580cf"

    Private Const RULE_FIRST_VERSION As Integer = 1
    Private Const CURRENT_RULE_VERSION As Integer = 2
    ''' <summary>
    ''' Key of the joint property that holds the secondary's profile. Query stores the profile key
    ''' there and CreateObjects overwrites it with the section name, so each "HIS WCP" test compares
    ''' against whichever of the two it holds at that moment.
    ''' </summary>
    Public Const COLD_ROLL_PROFILE_NAME As String = "SecondaryMember"
    ''' <summary>
    ''' Key of the joint property for the main member's profile, written in the same two ways as the
    ''' secondary's key.
    ''' </summary>
    Public Const MAIN_PROFILE_NAME As String = "MainMember"
    ''' <summary>
    ''' Set by Query from the user's pick and by CreateObjects from input object 0; the secondary
    ''' field comes from input object 1.
    ''' </summary>
    Private m_Main_Member As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_Secondary_Member As AstSTEELAUTOMATIONLib.StraightBeam
    ''' <summary>
    ''' Collects every part, feature, bolt and weld that CreateObjects makes. It gets a fresh array
    ''' at the start of each CreateObjects run, and CreateContour appends to it, so CreateContour
    ''' must only run after that point.
    ''' </summary>
    Private m_ResultObjects As AstSTEELAUTOMATIONLib.AstObjectsArr
    ''' <summary>
    ''' Copy of ThisJoint.InputObjects taken in CreateObjects after validation; index 0 is the main
    ''' member and index 1 the secondary, the order in which Query adds them.
    ''' </summary>
    Private m_InputObjects As AstSTEELAUTOMATIONLib.AstObjectsArr
    Private m_StrutEndCleatRole As AstSTEELAUTOMATIONLib.Role

    ''' <summary>
    ''' Sets the prompt, dialog title, version and the defaults and template table names on the base
    ''' before SupplyProperties registers the properties; the numeric values are identifiers handed
    ''' to the base as they stand.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ApplicationPrompt = 91012
        Dialogs.MainTitle = ApplicationPrompt
        Version = 4
        DefaultsTableName = "UK2_DFT_TrimmerConnection"
        TemplateTableName = "UK2_TPT_TrimmerConnection_Single"
        SupplyProperties()
    End Sub

    ''' <summary>
    ''' Each property below reads or writes one entry of the joint property table by its string key,
    ''' so the key must match the one registered in SupplyProperties; because Option Strict is off,
    ''' the stored value is converted implicitly on return. OffsetCleat moves a swapped non-standard
    ''' cleat on a hot-rolled main member back along X, together with its pack plate and the main
    ''' bolts.
    ''' </summary>
    Property OffsetCleat() As Double
        Get
            Return Me("OffsetCleat").Value
        End Get
        Set(ByVal value As Double)
            Me("OffsetCleat").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Copied into CleatMatch.CltGuageLineWeb for non-standard cleats, so it then drives the
    ''' secondary-side pack offsets, the end cut and the secondary bolt positions.
    ''' </summary>
    Property BackMarkSecondary() As Double
        Get
            Return Me("BackMarkSecondary").Value
        End Get
        Set(ByVal value As Double)
            Me("BackMarkSecondary").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Copied into CleatMatch.CltGuageLineFlang for non-standard cleats, so it then drives the
    ''' flange-side pack offsets and the main bolt positions.
    ''' </summary>
    Property BackMarkMain() As Double
        Get
            Return Me("BackMarkMain").Value
        End Get
        Set(ByVal value As Double)
            Me("BackMarkMain").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The CleatAlt values name and describe the non-standard cleat, while the Cleat values further
    ''' down describe the standard one; both kinds take CleatPrefix as their main part prefix.
    ''' </summary>
    Property CleatAltMaterial() As String
        Get
            Return Me("CleatAltMaterial").Value
        End Get
        Set(ByVal value As String)
            Me("CleatAltMaterial").Value = value
        End Set
    End Property

    Property CleatAltCoating() As String
        Get
            Return Me("CleatAltCoating").Value
        End Get
        Set(ByVal value As String)
            Me("CleatAltCoating").Value = value
        End Set
    End Property

    Property CleatAltName() As String
        Get
            Return Me("CleatAltName").Value
        End Get
        Set(ByVal value As String)
            Me("CleatAltName").Value = value
        End Set
    End Property

    Property CleatAltCommodity() As String
        Get
            Return Me("CleatAltCommodity").Value
        End Get
        Set(ByVal value As String)
            Me("CleatAltCommodity").Value = value
        End Set
    End Property

    Property CleatAltModelRole() As String
        Get
            Return Me("CleatAltModelRole").Value
        End Get
        Set(ByVal value As String)
            Me("CleatAltModelRole").Value = value
        End Set
    End Property

    Property CleatAltOthers() As String
        Get
            Return Me("CleatAltOthers").Value
        End Get
        Set(ByVal value As String)
            Me("CleatAltOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Written by CreateObjects after a non-standard cleat is created: True when the created
    ''' section's width and height are equal.
    ''' </summary>
    Property IsEqualAngle() As Boolean
        Get
            Return Me("IsEqualAngle").Value
        End Get
        Set(ByVal value As Boolean)
            Me("IsEqualAngle").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses between the matched cleat section (True) and the user's TrimmerCleatClass and
    ''' TrimmerCleatSize (False). False also turns UseRCR off and makes the back marks, and on
    ''' hot-rolled main members the edge distances, replace the matched values.
    ''' </summary>
    Property StandardCleat() As Boolean
        Get
            Return Me("StandardCleat").Value
        End Get
        Set(ByVal value As Boolean)
            Me("StandardCleat").Value = value
        End Set
    End Property

    Property TrimmerCleatClass() As String
        Get
            Return Me("TrimmerCleatClass").Value
        End Get
        Set(ByVal value As String)
            Me("TrimmerCleatClass").Value = value
        End Set
    End Property

    Property TrimmerCleatSize() As String
        Get
            Return Me("TrimmerCleatSize").Value
        End Get
        Set(ByVal value As String)
            Me("TrimmerCleatSize").Value = value
        End Set
    End Property

    ''' <summary>
    ''' When True, CreateObjects turns UseCSKBoltSec off, moves the cleat, its pack plate and the
    ''' main bolts across the secondary's web, and reverses the cleat's start and end points.
    ''' </summary>
    Property SwapCleatSide() As Boolean
        Get
            Return Me("SwapCleatSide").Value
        End Get
        Set(ByVal value As Boolean)
            Me("SwapCleatSide").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read only for non-standard cleats: it turns the creation frame a quarter turn about X so the
    ''' angle is laid the other way round.
    ''' </summary>
    Property SwapCleatOrient() As Boolean
        Get
            Return Me("SwapCleatOrient").Value
        End Get
        Set(ByVal value As Boolean)
            Me("SwapCleatOrient").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Used only for a non-standard cleat on a hot-rolled main member, as the spacing of the main
    ''' bolts and to size the cleat around the middle of the gauge lines.
    ''' </summary>
    Property FixingBoltCentres() As Double
        Get
            Return Me("FixingBoltCentres").Value
        End Get
        Set(ByVal value As Double)
            Me("FixingBoltCentres").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Copied into CleatMatch.EndDistTop, and EdgeDistanceBottom into EndDistBot, only for a
    ''' non-standard cleat on a hot-rolled main member.
    ''' </summary>
    Property EdgeDistanceTop() As Double
        Get
            Return Me("EdgeDistanceTop").Value
        End Get
        Set(ByVal value As Double)
            Me("EdgeDistanceTop").Value = value
        End Set
    End Property

    Property EdgeDistanceBottom() As Double
        Get
            Return Me("EdgeDistanceBottom").Value
        End Get
        Set(ByVal value As Double)
            Me("EdgeDistanceBottom").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Has effect only on main bolts that are not countersunk: it turns their frame half round
    ''' about Y and reverses the sign of their offsets.
    ''' </summary>
    Property BoltInvertMain() As Boolean
        Get
            Return Me("BoltInvertMain").Value
        End Get
        Set(ByVal value As Boolean)
            Me("BoltInvertMain").Value = value
        End Set
    End Property

    Property BoltInvertSec() As Boolean
        Get
            Return Me("BoltInvertSec").Value
        End Get
        Set(ByVal value As Boolean)
            Me("BoltInvertSec").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Set by CreateObjects for hot-rolled main members from the web thickness test.
    ''' </summary>
    Property HotRollPlateExist() As Boolean
        Get
            Return Me("HotRollPlateExist").Value
        End Get
        Set(ByVal value As Boolean)
            Me("HotRollPlateExist").Value = value
        End Set
    End Property

    ''' <summary>
    ''' True when MemberAvailability returns False for the main member. Query and CreateObjects both
    ''' recompute it, so any stored value is overwritten on every run.
    ''' </summary>
    Property HotRolledExist() As Boolean
        Get
            Return Me("HotRolledExist").Value
        End Get
        Set(ByVal value As Boolean)
            Me("HotRolledExist").Value = value
        End Set
    End Property

    ''' <summary>
    ''' True when the secondary's profile property equals "HIS WCP". A formed end then replaces the
    ''' cleat, and no secondary pack plate or secondary end cut is made.
    ''' </summary>
    Property WCPExist() As Boolean
        Get
            Return Me("WCPExist").Value
        End Get
        Set(ByVal value As Boolean)
            Me("WCPExist").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Read by the end-cut step as one of "Enddiststd", "EnddistNonStd" or "Clearance"; any other
    ''' text leaves the cut plane on the point where the secondary's top edge meets the main member.
    ''' </summary>
    Property SecEndSetout() As String
        Get
            Return Me("SecEndSetout").Value
        End Get
        Set(ByVal value As String)
            Me("SecEndSetout").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Whole-number distance used only when SecEndSetout is "Clearance"; the cut plane moves by
    ''' this amount along the outer frame's minus Z axis.
    ''' </summary>
    Property Clearance() As Integer
        Get
            Return Me("Clearance").Value
        End Get
        Set(ByVal value As Integer)
            Me("Clearance").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Requests countersunk bolts on the main member. CreateObjects clears a working copy when a
    ''' hot-rolled web needs no pack, which also skips the main-side pack plate, while the main bolt
    ''' type still follows this stored value.
    ''' </summary>
    Property UseCSKBoltMain() As Boolean
        Get
            Return Me("UseCSKBoltMain").Value
        End Get

        Set(ByVal value As Boolean)
            Me("UseCSKBoltMain").Value = value
        End Set

    End Property

    ''' <summary>
    ''' Registered under the key "EndDist", not under the property name.
    ''' </summary>
    Property EndDistance() As Integer
        Get
            Return Me("EndDist").Value
        End Get
        Set(ByVal value As Integer)
            Me("EndDist").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Cleared by SwapCleatSide; its working copy is also ignored when RCR is on, and no secondary
    ''' pack is built for WCP secondaries.
    ''' </summary>
    Property UseCSKBoltSec() As Boolean
        Get
            Return Me("UseCSKBoltSec").Value
        End Get
        Set(ByVal value As Boolean)
            Me("UseCSKBoltSec").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Forced to False when StandardCleat is False or the secondary's section name does not start
    ''' with "MET". When it stays True, the secondary gets a weld instead of bolts and its
    ''' countersunk flag is ignored.
    ''' </summary>
    Property UseRCR() As Boolean
        Get
            Return Me("UseRCR").Value
        End Get
        Set(ByVal value As Boolean)
            Me("UseRCR").Value = value
        End Set
    End Property


    ''' <summary>
    ''' Compared with "AutoformOut" and "AutoformIn". AutoformOut shortens the matched flange gauge
    ''' line by the secondary thickness and reverses several offsets and bolt turns; AutoformIn
    ''' shifts the formed-end points on WCP secondaries.
    ''' </summary>
    Property AutoFormDirection() As String
        Get
            Return Me("AutoFormDirection").Value
        End Get
        Set(ByVal value As String)
            Me("AutoFormDirection").Value = value
        End Set
    End Property

    Property BoltArrangement() As String
        Get
            Return Me("BoltArrangement").Value
        End Get
        Set(ByVal value As String)
            Me("BoltArrangement").Value = value
        End Set
    End Property

    Property TypePBoltDiameter() As String
        Get
            Return Me("TypePBoltDiameter").Value
        End Get
        Set(ByVal value As String)
            Me("TypePBoltDiameter").Value = value
        End Set
    End Property

    Property TypePBoltCentres() As String
        Get
            Return Me("TypePBoltCentres").Value
        End Get
        Set(ByVal value As String)
            Me("TypePBoltCentres").Value = value
        End Set
    End Property

    Property TypeWNumberOfBolts() As String
        Get
            Return Me("TypeWNumberOfBolts").Value
        End Get
        Set(ByVal value As String)
            Me("TypeWNumberOfBolts").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the matched pack thickness when no plate section is matched ("none") and the
    ''' secondary is not a "ULT" section; the HPlate values then size the rectangular pack plates
    ''' and their holes.
    ''' </summary>
    Property HPlateThickness() As Double
        Get
            Return Me("HPlateThickness").Value
        End Get
        Set(ByVal value As Double)
            Me("HPlateThickness").Value = value
        End Set
    End Property

    Property HPlateWidth() As Double
        Get
            Return Me("HPlateWidth").Value
        End Get
        Set(ByVal value As Double)
            Me("HPlateWidth").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Added at both ends of the rectangular pack plate's length, beyond the two gauge lines.
    ''' </summary>
    Property HPlateEndDistance() As Double
        Get
            Return Me("HPlateEndDistance").Value
        End Get
        Set(ByVal value As Double)
            Me("HPlateEndDistance").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Gives the rectangular plates' hole tolerance as this diameter less the matched bolt
    ''' diameter.
    ''' </summary>
    Property HPlateHoleDia() As Double
        Get
            Return Me("HPlateHoleDia").Value
        End Get
        Set(ByVal value As Double)
            Me("HPlateHoleDia").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the main part prefix of both cleat kinds; PackPlatePrefix is used for every pack
    ''' plate, whether rectangular or of a matched section.
    ''' </summary>
    Property CleatPrefix() As String
        Get
            Return Me("CleatPrefix").Value
        End Get
        Set(ByVal value As String)
            Me("CleatPrefix").Value = value
        End Set
    End Property

    Property PackPlatePrefix() As String
        Get
            Return Me("PackPlatePrefix").Value
        End Get
        Set(ByVal value As String)
            Me("PackPlatePrefix").Value = value
        End Set
    End Property

    Property Lot_Phase() As String
        Get
            Return Me("Lot_Phase").Value
        End Get
        Set(ByVal value As String)
            Me("Lot_Phase").Value = value
        End Set
    End Property

    Property CleatMaterial() As String
        Get
            Return Me("CleatMaterial").Value
        End Get
        Set(ByVal value As String)
            Me("CleatMaterial").Value = value
        End Set
    End Property

    Property CleatCoating() As String
        Get
            Return Me("CleatCoating").Value
        End Get
        Set(ByVal value As String)
            Me("CleatCoating").Value = value
        End Set
    End Property

    Property CleatName() As String
        Get
            Return Me("CleatName").Value
        End Get
        Set(ByVal value As String)
            Me("CleatName").Value = value
        End Set
    End Property

    Property CleatCommodity() As String
        Get
            Return Me("CleatCommodity").Value
        End Get
        Set(ByVal value As String)
            Me("CleatCommodity").Value = value
        End Set
    End Property

    Property CleatModelRole() As String
        Get
            Return Me("CleatModelRole").Value
        End Get
        Set(ByVal value As String)
            Me("CleatModelRole").Value = value
        End Set
    End Property

    Property CleatOthers() As String
        Get
            Return Me("CleatOthers").Value
        End Get
        Set(ByVal value As String)
            Me("CleatOthers").Value = value
        End Set
    End Property

    Property SpecialPartMaterial() As String
        Get
            Return Me("SpecialPartMaterial").Value
        End Get
        Set(ByVal value As String)
            Me("SpecialPartMaterial").Value = value
        End Set
    End Property

    Property SpecialPartCoating() As String
        Get
            Return Me("SpecialPartCoating").Value
        End Get
        Set(ByVal value As String)
            Me("SpecialPartCoating").Value = value
        End Set
    End Property

    Property SpecialPartName() As String
        Get
            Return Me("SpecialPartName").Value
        End Get
        Set(ByVal value As String)
            Me("SpecialPartName").Value = value
        End Set
    End Property

    Property SpecialPartCommodity() As String
        Get
            Return Me("SpecialPartCommodity").Value
        End Get
        Set(ByVal value As String)
            Me("SpecialPartCommodity").Value = value
        End Set
    End Property

    Property SpecialPartModelRole() As String
        Get
            Return Me("SpecialPartModelRole").Value
        End Get
        Set(ByVal value As String)
            Me("SpecialPartModelRole").Value = value
        End Set
    End Property

    Property SpecialPartOthers() As String
        Get
            Return Me("SpecialPartOthers").Value
        End Get
        Set(ByVal value As String)
            Me("SpecialPartOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Naming for the WCP formed end; no main part prefix is assigned to it.
    ''' </summary>
    Property FormedEndMaterial() As String
        Get
            Return Me("FormedEndMaterial").Value
        End Get
        Set(ByVal value As String)
            Me("FormedEndMaterial").Value = value
        End Set
    End Property

    Property FormedEndCoating() As String
        Get
            Return Me("FormedEndCoating").Value
        End Get
        Set(ByVal value As String)
            Me("FormedEndCoating").Value = value
        End Set
    End Property

    Property FormedEndName() As String
        Get
            Return Me("FormedEndName").Value
        End Get
        Set(ByVal value As String)
            Me("FormedEndName").Value = value
        End Set
    End Property

    Property FormedEndCommodity() As String
        Get
            Return Me("FormedEndCommodity").Value
        End Get
        Set(ByVal value As String)
            Me("FormedEndCommodity").Value = value
        End Set
    End Property

    Property FormedEndModelRole() As String
        Get
            Return Me("FormedEndModelRole").Value
        End Get
        Set(ByVal value As String)
            Me("FormedEndModelRole").Value = value
        End Set
    End Property

    Property FormedEndOthers() As String
        Get
            Return Me("FormedEndOthers").Value
        End Get
        Set(ByVal value As String)
            Me("FormedEndOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Naming for the matched-section pack plates on both sides of the cleat.
    ''' </summary>
    Property PackPlateMaterial() As String
        Get
            Return Me("PackPlateMaterial").Value
        End Get
        Set(ByVal value As String)
            Me("PackPlateMaterial").Value = value
        End Set
    End Property

    Property PackPlateCoating() As String
        Get
            Return Me("PackPlateCoating").Value
        End Get
        Set(ByVal value As String)
            Me("PackPlateCoating").Value = value
        End Set
    End Property

    Property PackPlateName() As String
        Get
            Return Me("PackPlateName").Value
        End Get
        Set(ByVal value As String)
            Me("PackPlateName").Value = value
        End Set
    End Property

    Property PackPlateCommodity() As String
        Get
            Return Me("PackPlateCommodity").Value
        End Get
        Set(ByVal value As String)
            Me("PackPlateCommodity").Value = value
        End Set
    End Property

    Property PackPlateModelRole() As String
        Get
            Return Me("PackPlateModelRole").Value
        End Get
        Set(ByVal value As String)
            Me("PackPlateModelRole").Value = value
        End Set
    End Property

    Property PackPlateOthers() As String
        Get
            Return Me("PackPlateOthers").Value
        End Get
        Set(ByVal value As String)
            Me("PackPlateOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' BoltType is replaced by "CSK" for countersunk bolts; grade, assembly, coating and model role
    ''' apply to both bolt groups.
    ''' </summary>
    Property BoltType() As String
        Get
            Return Me("BoltType").Value
        End Get
        Set(ByVal value As String)
            Me("BoltType").Value = value
        End Set
    End Property

    Property BoltGrade() As String
        Get
            Return Me("BoltGrade").Value
        End Get
        Set(ByVal value As String)
            Me("BoltGrade").Value = value
        End Set
    End Property

    Property BoltAssembly() As String
        Get
            Return Me("BoltAssembly").Value
        End Get
        Set(ByVal value As String)
            Me("BoltAssembly").Value = value
        End Set
    End Property

    Property BoltCoating() As String
        Get
            Return Me("BoltCoating").Value
        End Get
        Set(ByVal value As String)
            Me("BoltCoating").Value = value
        End Set
    End Property

    Property BoltModelRole() As String
        Get
            Return Me("BoltModelRole").Value
        End Get
        Set(ByVal value As String)
            Me("BoltModelRole").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text from the profile's geometric data in CreateObjects and turned back into
    ''' Double with CDbl where used, so by then it must hold a number.
    ''' </summary>
    Property MainProfHeight() As String
        Get
            Return Me("MainProfHeight").Value
        End Get
        Set(ByVal value As String)
            Me("MainProfHeight").Value = value
        End Set
    End Property

    Property SecProfHeight() As String
        Get
            Return Me("SecProfHeight").Value
        End Get
        Set(ByVal value As String)
            Me("SecProfHeight").Value = value
        End Set
    End Property

    Property MainProfWidth() As String
        Get
            Return Me("MainProfWidth").Value
        End Get
        Set(ByVal value As String)
            Me("MainProfWidth").Value = value
        End Set
    End Property

    ''' <summary>
    ''' True when a rectangular pack is in use, that is when no plate section is matched and the
    ''' secondary is not "ULT".
    ''' </summary>
    Property PackPlateTabExist() As Boolean
        Get
            Return Me("PackPlateTabExist").Value
        End Get
        Set(ByVal value As Boolean)
            Me("PackPlateTabExist").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Naming for the rectangular pack plates. Only the main-side one takes its role from
    ''' NSPackPlateModelRole.
    ''' </summary>
    Property NSPackPlateMaterial() As String
        Get
            Return Me("NSPackPlateMaterial").Value
        End Get
        Set(ByVal value As String)
            Me("NSPackPlateMaterial").Value = value
        End Set
    End Property

    Property NSPackPlateCoating() As String
        Get
            Return Me("NSPackPlateCoating").Value
        End Get
        Set(ByVal value As String)
            Me("NSPackPlateCoating").Value = value
        End Set
    End Property

    Property NSPackPlateName() As String
        Get
            Return Me("NSPackPlateName").Value
        End Get
        Set(ByVal value As String)
            Me("NSPackPlateName").Value = value
        End Set
    End Property

    Property NSPackPlateCommodity() As String
        Get
            Return Me("NSPackPlateCommodity").Value
        End Get
        Set(ByVal value As String)
            Me("NSPackPlateCommodity").Value = value
        End Set
    End Property

    Property NSPackPlateModelRole() As String
        Get
            Return Me("NSPackPlateModelRole").Value
        End Get
        Set(ByVal value As String)
            Me("NSPackPlateModelRole").Value = value
        End Set
    End Property

    Property NSPackPlateOthers() As String
        Get
            Return Me("NSPackPlateOthers").Value
        End Get
        Set(ByVal value As String)
            Me("NSPackPlateOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Upper seam data for the RCR weld; the LW_ values set the lower seam, and LW_DistFromUpper is
    ''' passed with both seams.
    ''' </summary>
    Property UW_WeldType() As String
        Get
            Return Me("UW_WeldType").Value
        End Get
        Set(ByVal value As String)
            Me("UW_WeldType").Value = value
        End Set
    End Property

    Property UW_SurfaceShape() As String
        Get
            Return Me("UW_SurfaceShape").Value
        End Get
        Set(ByVal value As String)
            Me("UW_SurfaceShape").Value = value
        End Set
    End Property

    Property UW_WeldPreparation() As String
        Get
            Return Me("UW_WeldPreparation").Value
        End Get
        Set(ByVal value As String)
            Me("UW_WeldPreparation").Value = value
        End Set
    End Property

    Property UW_Thickness() As Double
        Get
            Return Me("UW_Thickness").Value
        End Get
        Set(ByVal value As Double)
            Me("UW_Thickness").Value = value
        End Set
    End Property

    Property LW_WeldType() As String
        Get
            Return Me("LW_WeldType").Value
        End Get
        Set(ByVal value As String)
            Me("LW_WeldType").Value = value
        End Set
    End Property

    Property LW_SurfaceShape() As String
        Get
            Return Me("LW_SurfaceShape").Value
        End Get
        Set(ByVal value As String)
            Me("LW_SurfaceShape").Value = value
        End Set
    End Property

    Property LW_WeldPreparation() As String
        Get
            Return Me("LW_WeldPreparation").Value
        End Get
        Set(ByVal value As String)
            Me("LW_WeldPreparation").Value = value
        End Set
    End Property

    Property LW_Thickness() As Double
        Get
            Return Me("LW_Thickness").Value
        End Get
        Set(ByVal value As Double)
            Me("LW_Thickness").Value = value
        End Set
    End Property

    Property LW_DistFromUpper() As Double
        Get
            Return Me("LW_DistFromUpper").Value
        End Get
        Set(ByVal value As Double)
            Me("LW_DistFromUpper").Value = value
        End Set
    End Property

    Property WeldLocation() As String
        Get
            Return Me("WeldLocation").Value
        End Get
        Set(ByVal value As String)
            Me("WeldLocation").Value = value
        End Set
    End Property

    Property WeldSingleLength() As Double
        Get
            Return Me("WeldSingleLength").Value
        End Get
        Set(ByVal value As Double)
            Me("WeldSingleLength").Value = value
        End Set
    End Property

    Property WeldContinuous() As Integer
        Get
            Return Me("WeldContinuous").Value
        End Get
        Set(ByVal value As Integer)
            Me("WeldContinuous").Value = value
        End Set
    End Property

    Property WeldText() As String
        Get
            Return Me("WeldText").Value
        End Get
        Set(ByVal value As String)
            Me("WeldText").Value = value
        End Set
    End Property

    ''' <summary>
    ''' True when the secondary's section name starts with "MET"; set in CreateObjects.
    ''' </summary>
    Property TalvedexExist() As Boolean
        Get
            Return Me("TalvedexExist").Value
        End Get
        Set(ByVal value As Boolean)
            Me("TalvedexExist").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Registers every joint property, with its default value and persistency, after the base has
    ''' registered its own. Entries are split between Local and Global persistency, and the two
    ''' profile entries are the only ones given a template-table matching mode; the remaining
    ''' numeric and Boolean arguments are passed to JointProperties.Add as they stand.
    ''' </summary>
    Protected Overloads Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("HotRollPlateExist", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, False, False)
            .Add("HotRolledExist", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, False, False)
            .Add("WCPExist", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, False, False)
            .Add("SecEndSetout", "", ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("Clearance", 0, ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            ' Key used by the EndDistance property.
            .Add("EndDist", 0, ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("UseCSKBoltMain", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("UseCSKBoltSec", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("UseRCR", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("BoltInvertMain", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, False, False)
            .Add("BoltInvertSec", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, False, False)
            .Add("HPlateThickness", 0.0, ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("HPlateWidth", 0.0, ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("HPlateEndDistance", 0.0, ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("HPlateHoleDia", 0.0, ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("AutoFormDirection", "", ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("BoltArrangement", "", ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("TypePBoltDiameter", "", ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("TypePBoltCentres", "", ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("TypeWNumberOfBolts", "", ASBaseLibrary.ePersistency.Local, 1, Nothing, True, True)
            .Add("StandardCleat", False, ASBaseLibrary.ePersistency.Local, 2, Nothing, True, True)
            .Add("TrimmerCleatClass", "", ASBaseLibrary.ePersistency.Local, 4, Nothing, True, True)
            .Add("TrimmerCleatSize", "", ASBaseLibrary.ePersistency.Local, 4, Nothing, True, True)
            .Add("SwapCleatSide", False, ASBaseLibrary.ePersistency.Local, 2, Nothing, True, True)
            .Add("SwapCleatOrient", False, ASBaseLibrary.ePersistency.Local, 2, Nothing, True, True)
            .Add("FixingBoltCentres", 0.0, ASBaseLibrary.ePersistency.Local, 2, Nothing, True, True)
            .Add("BackMarkMain", 0.0, ASBaseLibrary.ePersistency.Local, 3, Nothing, True, True)
            .Add("BackMarkSecondary", 0.0, ASBaseLibrary.ePersistency.Local, 3, Nothing, True, True)
            .Add("EdgeDistanceTop", 0.0, ASBaseLibrary.ePersistency.Local, 3, Nothing, True, True)
            .Add("EdgeDistanceBottom", 0.0, ASBaseLibrary.ePersistency.Local, 3, Nothing, True, True)
            .Add("OffsetCleat", 0.0, ASBaseLibrary.ePersistency.Local, 3, Nothing, True, True)
            .Add("IsEqualAngle", False, ASBaseLibrary.ePersistency.Local, 2, Nothing, False, False)
            ' The CleatAlt naming values are Global, like the other naming and weld groups below,
            ' while the geometric and flag settings above are Local.
            .Add("CleatAltMaterial", "", ASBaseLibrary.ePersistency.Global, 2, Nothing, True, False)
            .Add("CleatAltCoating", "", ASBaseLibrary.ePersistency.Global, 2, Nothing, True, False)
            .Add("CleatAltName", "", ASBaseLibrary.ePersistency.Global, 2, Nothing, True, False)
            .Add("CleatAltCommodity", "", ASBaseLibrary.ePersistency.Global, 2, Nothing, True, False)
            .Add("CleatAltModelRole", "", ASBaseLibrary.ePersistency.Global, 2, Nothing, True, False)
            .Add("CleatAltOthers", "", ASBaseLibrary.ePersistency.Global, 2, Nothing, True, False)
            ' Both profile keys use eTemplateMatching.AsTemplateTable; CreateObjects later writes
            ' section names into them.
            .Add(COLD_ROLL_PROFILE_NAME, "", ASBaseLibrary.ePersistency.Local, 1, Nothing, False, True, ASBaseLibrary.eTemplateMatching.AsTemplateTable)
            .Add(MAIN_PROFILE_NAME, "", ASBaseLibrary.ePersistency.Local, 1, Nothing, False, True, ASBaseLibrary.eTemplateMatching.AsTemplateTable)
            .Add("CleatPrefix", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("PackPlatePrefix", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("Lot_Phase", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("CleatMaterial", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("CleatCoating", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("CleatName", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("CleatCommodity", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("CleatModelRole", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("CleatOthers", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("SpecialPartMaterial", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("SpecialPartCoating", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("SpecialPartName", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("SpecialPartCommodity", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("SpecialPartModelRole", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("SpecialPartOthers", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("FormedEndMaterial", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("FormedEndCoating", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("FormedEndName", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("FormedEndCommodity", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("FormedEndModelRole", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("FormedEndOthers", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("PackPlateMaterial", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("PackPlateCoating", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("PackPlateName", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("PackPlateCommodity", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("PackPlateModelRole", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("PackPlateOthers", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("BoltType", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("BoltGrade", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("BoltAssembly", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("BoltCoating", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("BoltModelRole", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("NSPackPlateMaterial", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("NSPackPlateCoating", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("NSPackPlateName", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("NSPackPlateCommodity", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("NSPackPlateModelRole", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("NSPackPlateOthers", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("UW_WeldType", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("UW_SurfaceShape", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("UW_WeldPreparation", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("UW_Thickness", 0.0, ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("LW_WeldType", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("LW_SurfaceShape", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("LW_WeldPreparation", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("LW_Thickness", 0.0, ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("LW_DistFromUpper", 0.0, ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("WeldLocation", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("WeldSingleLength", 0.0, ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("WeldContinuous", 0, ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("WeldText", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, True, False)
            .Add("TalvedexExist", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, False, False)
            .Add("MainProfHeight", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, False, False)
            .Add("SecProfHeight", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, False, False)
            .Add("MainProfWidth", "", ASBaseLibrary.ePersistency.Global, 1, Nothing, False, False)
            .Add("PackPlateTabExist", False, ASBaseLibrary.ePersistency.Local, 1, Nothing, False, False)
        End With
    End Sub

    ''' <summary>
    ''' Lets the user pick the main member and then the secondary, validates the pair, and stores
    ''' both as ThisJoint.InputObjects in that order, which CreateObjects depends on. After a failed
    ''' check, answering YES picks only the secondary again; any other answer, or any exception,
    ''' ends in CancelRuleException.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        MyBase.Query(pAstUI)

        Dim ErrorString As String
        Dim strErrorMsg As String
        Dim InputObjs As AstSTEELAUTOMATIONLib.AstObjectsArr

        Try
            strErrorMsg = ""
            ErrorString = ""

            ' The main member is added first, so it becomes input index 0.
            InputObjs = ThisJoint.CreateObjectsArray()
            SelectSingleObject(pAstUI, AstSTEELAUTOMATIONLib.eClassType.ClassBeam, m_Main_Member, 83501, True)
            InputObjs.Add(m_Main_Member)
            ' A True result from MemberAvailability marks the main member as not hot rolled; the
            ' flag feeds Validations and is stored on the joint.
            If MemberAvailability(m_Main_Member) = True Then
                HotRolledExist = False
            Else
                HotRolledExist = True
            End If
            ' Stores the profile key, not the section name; CreateObjects replaces it with the
            ' section name.
            Me(MAIN_PROFILE_NAME).Value = m_Main_Member.getProfType.getKey
' Target of the retry jump below. Returning here repeats only the secondary pick and keeps the
' main member and the HotRolledExist result.
WeldStrategy:
            SelectSingleObject(pAstUI, AstSTEELAUTOMATIONLib.eClassType.ClassBeam, m_Secondary_Member, 83502, True)
            Me(COLD_ROLL_PROFILE_NAME).Value = m_Secondary_Member.getProfType.getKey
            ' WCPExist is decided from the stored key text, compared here with "HIS WCP".
            If Me(COLD_ROLL_PROFILE_NAME).Value = "HIS WCP" Then
                WCPExist = True
            Else
                WCPExist = False
            End If
            ' Passes the flags just computed; on failure the caption and message are filled in by
            ' reference.
            If Validations(m_Main_Member, m_Secondary_Member, HotRolledExist, WCPExist, ErrorString, strErrorMsg) = False Then

                ' The check's message is followed by a further prompt text; a YES answer jumps
                ' back to pick the secondary again.
                If ASMessageBox.Show(strErrorMsg & vbCrLf & DatabaseUtilities.GetGUIString(83562), ErrorString, System.Windows.Forms.MessageBoxIcon.Warning, DatabaseUtilities.GetGUIString(83567), DatabaseUtilities.GetGUIString(83568), "") = ASBaseLibrary.ASMessageBoxResults.YES Then
                    GoTo WeldStrategy
                End If
                ' Any answer other than YES cancels the rule.
                Throw New CancelRuleException
            Else
                ' The secondary is added only after it passes, so repeated picks never add a
                ' second copy; it becomes input index 1.
                InputObjs.Add(m_Secondary_Member)
            End If
            ' CreateObjects reads this two-object array back.
            ThisJoint.InputObjects = InputObjs
            ' Runs after the inputs and both profile properties are set.
            CheckTemplateTable()

        Catch exc As Exception
            ' Exceptions raised in the block reach this handler, which prints the message and
            ' raises a fresh CancelRuleException.
            AsBaseAcadCommandPrompt(exc.Message)
            Throw New CancelRuleException
        End Try

    End Sub

    ''' <summary>
    ''' Reports the fixed feature name "HSConnections" and always returns True.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSConnections"
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds all created objects from the two inputs. It normalises flags, classifies the
    ''' members, sets out a frame at the connected end and matches the cleat. It then builds the
    ''' pack plates, either a formed end (WCP) or a cleat, the end cut, bolts on the main member,
    ''' and bolts or a weld on the secondary, hands m_ResultObjects to the joint and saves the
    ''' properties. Steps share the points ptc1 and ptc2 and several frames copied from Con_MainMem,
    ''' so the order of the shifts below matters.
    ''' </summary>
    Public Overrides Sub CreateObjects()

        ' Plate and Plate2 are rectangular pack plates, packPlate and PackPlate2 are
        ' matched-section pack plates, Cleat1 is the cleat and m_FormBeam the WCP formed end; each
        ' stays Nothing when its branch is skipped.
        Dim Plate As AstSTEELAUTOMATIONLib.Plate = Nothing
        Dim Plate2 As AstSTEELAUTOMATIONLib.Plate = Nothing
        Dim Cleat1 As AstSTEELAUTOMATIONLib.StraightBeam = Nothing
        Dim packPlate As AstSTEELAUTOMATIONLib.StraightBeam = Nothing
        Dim PackPlate2 As AstSTEELAUTOMATIONLib.StraightBeam = Nothing
        Dim m_FormBeam As AstSTEELAUTOMATIONLib.StraightBeam = Nothing
        ' Given no value here; it is passed to GetOuterCS and afterwards compared with 1 and 2 as
        ' the secondary's connected end throughout the method.
        Dim BeamEndM1 As AstSTEELAUTOMATIONLib.eBeamEnd

        Try
            MyBase.CreateObjects()

            If StandardCleat = False Then 'If only the rectangular cleat is applicable, the RCR should
                UseRCR = False            'not be applicable
            End If

            ' A swapped cleat side never uses countersunk bolts on the secondary; like the rule
            ' above, this writes the joint property itself, so the change is saved.
            If SwapCleatSide = True Then
                UseCSKBoltSec = False
            End If

            ' Working copies: later steps switch them off for this run only (no hot-roll pack
            ' needed, RCR welding) without changing the stored UseCSKBoltMain and UseCSKBoltSec.
            Dim TempUseCSKBoltMain As Boolean = UseCSKBoltMain
            Dim TempUseCSKBoltSec As Boolean = UseCSKBoltSec

            m_ResultObjects = ThisJoint.CreateObjectsArray()
            ' Input order comes from Query: index 0 is the main member and index 1 the secondary.
            m_Main_Member = CType(ThisJoint.InputObjects.Item(0), AstSTEELAUTOMATIONLib.StraightBeam)
            ' The section name now replaces the profile key that Query stored.
            Me(MAIN_PROFILE_NAME).Value = m_Main_Member.getProfType.getSectionName

            m_Secondary_Member = CType(ThisJoint.InputObjects.Item(1), AstSTEELAUTOMATIONLib.StraightBeam)
            Me(COLD_ROLL_PROFILE_NAME).Value = m_Secondary_Member.getProfType.getSectionName

            ' Heights and width are kept as text properties and read back later through CDbl.
            MainProfHeight = m_Main_Member.getProfType.getGeometricalData(eProfCommonData.Height)
            SecProfHeight = m_Secondary_Member.getProfType.getGeometricalData(eProfCommonData.Height)
            MainProfWidth = m_Main_Member.getProfType.getGeometricalData(eProfCommonData.Width)

            ' Recomputed on every run, so the hot-rolled path always follows the current main
            ' section.
            If MemberAvailability(m_Main_Member) = True Then
                HotRolledExist = False
            Else
                HotRolledExist = True
            End If

            Dim strErrorMsg As String
            strErrorMsg = ""

            Dim tempString As String = m_Secondary_Member.getProfType.getSectionName

            ' Substring(0, 3) needs at least three characters; a shorter name throws, and the
            ' handler at the end turns that into CancelRuleException.
            If tempString.Substring(0, 3) = "MET" Then
                TalvedexExist = True
            Else
                TalvedexExist = False
                ' Only "MET" sections keep RCR, and this also writes the joint property.
                UseRCR = False
            End If

            ' With RCR the secondary is welded, so no countersunk secondary pack or bolt is set
            ' up.
            If UseRCR = True Then
                TempUseCSKBoltSec = False
            Else
                TempUseCSKBoltSec = UseCSKBoltSec
            End If

            ' The caption argument is omitted, so only the message is shown. WCPExist here still
            ' holds the value stored before this point, because it is recomputed just below.
            If Validations(m_Main_Member, m_Secondary_Member, HotRolledExist, WCPExist, , strErrorMsg) = False Then
                MsgBox(strErrorMsg)
                Throw New CancelRuleException()
            End If

            ' Later steps read the members from this copy rather than from the fields.
            m_InputObjects = ThisJoint.InputObjects
            If Me(COLD_ROLL_PROFILE_NAME).Value = "HIS WCP" Then
                WCPExist = True
            Else
                WCPExist = False
            End If

            ' Create Secondary Beam
            Dim parentBeam As AstSTEELAUTOMATIONLib.StraightBeam
            Dim Sec_Beam As AstSTEELAUTOMATIONLib.StraightBeam
            ' parentBeam and Sec_Beam are the same two objects as m_Main_Member and
            ' m_Secondary_Member, read again from the copy.
            parentBeam = CType(m_InputObjects.Item(0), AstSTEELAUTOMATIONLib.StraightBeam)
            Sec_Beam = CType(m_InputObjects.Item(1), AstSTEELAUTOMATIONLib.StraightBeam)
            ' CS_SecMem keeps the original outer frame so its origin can be tested against planes
            ' later; the other frames are filled from Con_MainMem once it has been set out.
            Dim CS_SecMem As DSCGEOMCOMLib.CS3d
            CS_SecMem = New DSCGEOMCOMLib.CS3d
            Dim CS_Cleat As DSCGEOMCOMLib.CS3d
            CS_Cleat = New DSCGEOMCOMLib.CS3d
            Dim CS_Plate As DSCGEOMCOMLib.CS3d
            CS_Plate = New DSCGEOMCOMLib.CS3d
            Dim CS_BoltCleat As DSCGEOMCOMLib.CS3d
            CS_BoltCleat = New DSCGEOMCOMLib.CS3d
            Dim CS_BoltPP As DSCGEOMCOMLib.CS3d
            CS_BoltPP = New DSCGEOMCOMLib.CS3d
            Dim CS_BoltFix As DSCGEOMCOMLib.CS3d
            CS_BoltFix = New DSCGEOMCOMLib.CS3d
            Dim CS_Trimmer As DSCGEOMCOMLib.CS3d
            CS_Trimmer = New DSCGEOMCOMLib.CS3d
            Dim CS_Weld As DSCGEOMCOMLib.CS3d
            CS_Weld = New DSCGEOMCOMLib.CS3d

            Dim Con_MainMem As DSCGEOMCOMLib.CS3d

            ' GetOuterCS gives the secondary's frame at the main member; CS_SecMem copies it
            ' before Con_MainMem's origin is moved.
            Con_MainMem = CType(Sec_Beam.GetOuterCS(parentBeam, BeamEndM1), DSCGEOMCOMLib.CS3d)
            CS_SecMem.setFrom(Con_MainMem)
            Dim BeamEnd As AstSTEELAUTOMATIONLib.eBeamEnd
            Dim Vector1 As DSCGEOMCOMLib.Vector3d
            Dim ptc1 As DSCGEOMCOMLib.Point3d
            Dim ptc2 As DSCGEOMCOMLib.Point3d
            Dim ec1 As DSCGEOMCOMLib.Point3d
            Dim pt1 As DSCGEOMCOMLib.Point3d
            Dim vec4 As DSCGEOMCOMLib.Vector3d
            BeamEnd = BeamEndM1
            Vector1 = New DSCGEOMCOMLib.Vector3d
            ptc1 = New DSCGEOMCOMLib.Point3d
            ptc2 = New DSCGEOMCOMLib.Point3d
            ec1 = New DSCGEOMCOMLib.Point3d
            pt1 = New DSCGEOMCOMLib.Point3d
            vec4 = New DSCGEOMCOMLib.Vector3d
            ' Cross-section centres at both ends of the secondary, used to get its direction.
            ptc1 = GeometryHelpers.CrossSectionCentre(Sec_Beam, 1)
            ptc2 = GeometryHelpers.CrossSectionCentre(Sec_Beam, 2)

            ' Get Web/Rollerflange Point on SecBeam
            Sec_Beam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.gpWebRollerFlange, pt1, vec4)

            ' Calculation of ContourCutPoints
            Dim vXS As DSCGEOMCOMLib.Vector3d
            Dim axisref As ASBaseLibrary.Axis
            Dim pxi As DSCGEOMCOMLib.Point3d
            Dim plane1 As DSCGEOMCOMLib.plane
            Dim LengthOfSBeam As String

            ' vXS points from the free end towards the connected end: with BeamEndM1 = 1 it runs
            ' from the end-2 centre towards the end-1 centre and the axis starts at the end-2
            ' centre; otherwise the reverse.
            If BeamEndM1 = 1 Then
                vXS = ptc1.Subtract(ptc2)
                ec1.setFrom(ptc2)
            Else
                vXS = ptc2.Subtract(ptc1)
                ec1.setFrom(ptc1)
            End If
            ' The axis along the secondary is intersected with the main member to find pxi, where
            ' the secondary meets it.
            axisref = New ASBaseLibrary.Axis(vXS, ec1)

            pxi = New DSCGEOMCOMLib.Point3d
            axisref.IntersectWithBeam(parentBeam, pxi, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, True)
            plane1 = New DSCGEOMCOMLib.plane

            ' The plane through pxi, square to the secondary, holds the setting-out origin: the
            ' web/roller-flange point is projected onto it and becomes Con_MainMem's origin.
            plane1.CreateFromPointAndNormal(pxi, vXS)
            ec1.setFrom(pt1)
            ec1.orthoProject(plane1)
            Con_MainMem.Origin = ec1

            ' The secondary counts as "short" when the original outer-frame origin lies within 1.0
            ' of that plane, otherwise "long"; CleatMatch and the WCP notch widths use this.
            If plane1.PointIsOnPlaneTol(CS_SecMem.Origin, 1.0) = True Then    'FOR LENGTH OF THE SECONDARY BEAM
                LengthOfSBeam = "short"
            Else
                LengthOfSBeam = "long"
            End If

            ' For a hot-rolled main member the test is redone with a plane found from the
            ' secondary's top edge, and the sense is reversed: a point off that plane gives
            ' "short".
            If HotRolledExist = True Then   'create plane for Trimmer if no plane passes through the web fillet
                Dim Point13d As DSCGEOMCOMLib.Point3d
                Dim SCS As DSCGEOMCOMLib.CS3d
                Dim VecAxis As DSCGEOMCOMLib.Vector3d
                Dim F5 As DSCGEOMCOMLib.CS3d
                Dim ptCopy As DSCGEOMCOMLib.Point3d
                Dim ptCopy2 As DSCGEOMCOMLib.Point3d
                Dim Vxy As DSCGEOMCOMLib.Vector3d
                Dim Vxz As DSCGEOMCOMLib.Vector3d
                Dim Vx As DSCGEOMCOMLib.Vector3d
                Point13d = New DSCGEOMCOMLib.Point3d
                SCS = New DSCGEOMCOMLib.CS3d
                VecAxis = New DSCGEOMCOMLib.Vector3d
                F5 = New DSCGEOMCOMLib.CS3d
                ptCopy = New DSCGEOMCOMLib.Point3d
                ptCopy2 = New DSCGEOMCOMLib.Point3d
                Vxy = New DSCGEOMCOMLib.Vector3d
                Vxz = New DSCGEOMCOMLib.Vector3d
                Vx = New DSCGEOMCOMLib.Vector3d

                ptCopy = GeometryHelpers.CrossSectionCentre(Sec_Beam, 1)
                ptCopy2 = GeometryHelpers.CrossSectionCentre(Sec_Beam, 2)

                If BeamEndM1 = 1 Then
                    Vxy = ptCopy.Subtract(ptCopy2)
                Else
                    Vxy = ptCopy2.Subtract(ptCopy)
                End If

                Vxy.Normalize()

                ' F5 has X along the secondary towards the connected end and Y along the end
                ' frame's Z axis; Z completes it by the cross product.
                F5.XAxis = Vxy

                Vxz.setFrom(CType(Sec_Beam.getSysCSEnd.ZAxis, DSCGEOMCOMLib.Vector3d))

                F5.YAxis = Vxz
                F5.ZAxis = F5.XAxis.CrossProduct(F5.YAxis)

                ' Plane is created in SecondaryBeam
                Dim Axis As ASBaseLibrary.Axis
                Dim SecPlane As DSCGEOMCOMLib.plane

                SCS.setFrom(F5)
                VecAxis.setFrom(SCS.YAxis)
                VecAxis.Normalize()

                ' Moves from the centre by half the secondary height along Y to reach the top
                ' edge, for example 100 for a 200 deep section.
                VecAxis.Multiply(CDbl(SecProfHeight) / 2.0)

                Point13d.setFrom(GeometryHelpers.CrossSectionCentre(m_Secondary_Member, AstSTEELAUTOMATIONLib.eBeamEnd.gBEnd))
                Point13d.Add(VecAxis)

                Axis = New ASBaseLibrary.Axis(SCS.XAxis, Point13d)

                pxi = New DSCGEOMCOMLib.Point3d

                ' The axis from that top point along the secondary finds where the top edge meets
                ' the main member; the plane there is square to the secondary.
                Axis.IntersectWithBeam(parentBeam, pxi, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, True)

                SecPlane = New DSCGEOMCOMLib.plane
                SecPlane.CreateFromPointAndNormal(pxi, SCS.XAxis)
                Point13d.orthoProject(SecPlane)
                SCS.Origin = Point13d

                'End of Plane creation
                If Not SecPlane.PointIsOnPlaneTol(CS_SecMem.Origin, 1.0) = True Then    'FOR LENGTH OF THE SECONDARY BEAM
                    LengthOfSBeam = "short"
                Else
                    LengthOfSBeam = "long"
                End If
            End If

            'Standard or Non-standard Cleat
            'Match Cleat
            CleatMatch.getCleat(m_Main_Member, m_Secondary_Member, LengthOfSBeam)

            ' Check if a Packplate has been matched
            Dim PackPlatePrec As Double
            ' The pack thickness comes from the cleat just matched for these members and
            ' LengthOfSBeam. Every later CleatMatch value is read from that match, some of them
            ' after the edits below.
            PackPlatePrec = CleatMatch.PPThickness

            ' A hot-rolled main member needs a pack only when its web is thinner than the bolt
            ' radius less half the hole clearance. With BoltWebDia 12 and WebHoleDia 14 the limit
            ' is 6 - 1 = 5, so a 6 thick web gives no plate and no countersunk main bolts this
            ' run, while a 4 thick web gives a plate.
            If HotRolledExist = True Then
                Dim gapHotRollerPlate As Double
                gapHotRollerPlate = m_Main_Member.getProfType.getGeometricalData(eProfCommonData.WebThick)
                Dim webHoleDiaSmallestBolt As Double = (CleatMatch.BoltWebDia / 2.0) - ((CleatMatch.WebHoleDia - CleatMatch.BoltWebDia) / 2.0)
                If gapHotRollerPlate >= webHoleDiaSmallestBolt Then
                    HotRollPlateExist = False
                    TempUseCSKBoltMain = False
                Else
                    HotRollPlateExist = True
                End If
            End If

            ' AutoformOut shortens the matched flange gauge line by the secondary thickness, for
            ' example 35 to 32 for a 3 thick section. This edits CleatMatch itself, so every later
            ' read sees the shorter value.
            If Me.AutoFormDirection = "AutoformOut" Then
                CleatMatch.CltGuageLineFlang = CleatMatch.CltGuageLineFlang - CleatMatch.SecMemThick
            End If


            'Saving the matched vaules.
            Dim cltGLineWeb As Double
            Dim cltGLineFlng As Double
            Dim CleatMatchEndDistTop As Double
            Dim CleatMatchEndDistBot As Double

            cltGLineWeb = CleatMatch.CltGuageLineWeb
            cltGLineFlng = CleatMatch.CltGuageLineFlang
            CleatMatchEndDistTop = CleatMatch.EndDistTop
            CleatMatchEndDistBot = CleatMatch.EndDistBot


            ' Non-standard cleats take their gauge lines from the back marks, and on hot-rolled
            ' main members their end distances from the edge distances, again by writing into
            ' CleatMatch.
            If StandardCleat = False Then
                'Non Standard Cleat
                CleatMatch.CltGuageLineWeb = Me.BackMarkSecondary
                CleatMatch.CltGuageLineFlang = Me.BackMarkMain
                If HotRolledExist = True Then
                    CleatMatch.EndDistTop = Me.EdgeDistanceTop
                    CleatMatch.EndDistBot = Me.EdgeDistanceBottom
                End If
            End If

            'Main and Secondary member set out
            '------------------------------------------------------------------------------
            Con_MainMem.RotateCSAroundZ(PI / 2)
            ' Together with the quarter turn about Z just above, this half turn about X gives the
            ' frame that CS_Cleat, CS_Plate, CS_BoltPP, CS_BoltFix and CS_Weld copy next; those
            ' copies keep this orientation after Con_MainMem is replaced.
            Con_MainMem.RotateCSAroundX(PI)

            ' Cleat and PP Plan placing
            CS_Cleat.setFrom(Con_MainMem)
            CS_Plate.setFrom(Con_MainMem)
            CS_BoltPP.setFrom(Con_MainMem)
            CS_BoltFix.setFrom(Con_MainMem)
            CS_Weld.setFrom(Con_MainMem)

            ' ptc1 and ptc2 start at the setting-out origin and are pushed along the frame's X
            ' axis to the two ends of the cleat.
            Vector1.setFrom(Con_MainMem.XAxis)

            ptc1.setFrom(Con_MainMem.Origin)
            ptc2.setFrom(Con_MainMem.Origin)

            'Placement from the point at the outer cross section beam to the point on the Web/rollerflange of the SecondaryMember
            'Standard cleat is in here always the same, the Connectiondialog will be preset
            If StandardCleat = True OrElse HotRolledExist = False Then
                ' Standard or cold-rolled case: ptc1 sits EndDistTop beyond the upper gauge line
                ' and ptc2 EndDistBot below the lower one. With GaugeLineWeb2 100, GaugeLineWeb1
                ' 40 and 30 for both end distances, the ends are at 130 and 10, giving a 120 long
                ' cleat. Each Multiply scales the freshly normalised vector, not the vector
                ' already scaled.
                Vector1.Normalize()
                Vector1.Multiply(CleatMatch.GaugeLineWeb2 + CleatMatch.EndDistTop) 'Make Vector Long
                ptc1.Add(Vector1)
                Vector1.Normalize()
                Vector1.Multiply(CleatMatch.GaugeLineWeb1 - CleatMatch.EndDistBot)

                ptc2.Add(Vector1)
            Else
                'Trimmer with different bolt pattern
                Dim NewGaugeLineWeb As Double
                ' Hot-rolled non-standard case: the bolts are recentred on the middle of the two
                ' gauge lines at FixingBoltCentres spacing. With 100, 40, FixingBoltCentres 80 and
                ' end distances of 30: NewGaugeLineWeb is 60, ptc1 is at 100 - 30 + 40 + 30 = 140
                ' and ptc2 at 40 + 30 - 40 - 30 = 0, so the cleat is 140 long and centred on 70.
                NewGaugeLineWeb = CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1
                Vector1.Normalize()
                Vector1.Multiply(CleatMatch.GaugeLineWeb2 - (NewGaugeLineWeb / 2.0) + (FixingBoltCentres / 2.0) + CleatMatch.EndDistTop) 'Make Vector Long
                ptc1.Add(Vector1)
                Vector1.Normalize()
                Vector1.Multiply(CleatMatch.GaugeLineWeb1 + (NewGaugeLineWeb / 2.0) - (FixingBoltCentres / 2.0) - CleatMatch.EndDistBot)

                ptc2.Add(Vector1)
            End If

            Dim FS3 As DSCGEOMCOMLib.CS3d
            FS3 = New DSCGEOMCOMLib.CS3d
            ' FS3 takes the secondary's end system frame with its origin moved to the setting-out
            ' point, and Con_MainMem is set from it; the cleat-side frames copied above keep the
            ' earlier orientation.
            FS3 = CType(Sec_Beam.getSysCSEnd, DSCGEOMCOMLib.CS3d)
            FS3.Origin = Con_MainMem.Origin 'punkt, der auf dem Schnitt der zwei Achsen liegt.
            Con_MainMem.setFrom(FS3)

            Dim vMirroredMainMem As DSCGEOMCOMLib.Vector3d
            vMirroredMainMem = New DSCGEOMCOMLib.Vector3d

            ' For a mirrored cross-section the Y axis is reversed so the frame follows the
            ' mirrored web.
            If Sec_Beam.CrossSectionMirrored Then

                vMirroredMainMem.setFrom(Con_MainMem.YAxis)
                vMirroredMainMem.Multiply(-1.0)
                Con_MainMem.YAxis = vMirroredMainMem

            End If

            ' At end 1 the frame turns half round about Z, then for both ends a quarter turn about
            ' Y; the pack plates, the cleat and the formed end are created in this frame.
            If BeamEndM1 = 1 Then
                Con_MainMem.RotateCSAroundZ(PI)
            End If

            Con_MainMem.RotateCSAroundY(PI / 2.0)

            'placement 1 and 2 beam thickness of main member
            vMirroredMainMem.setFrom(FS3.YAxis)
            ' Both cleat points move one secondary thickness along FS3's Y axis, off the web face.
            vMirroredMainMem.Normalize()
            vMirroredMainMem.Multiply(CleatMatch.SecMemThick)


            ptc2.Add(vMirroredMainMem)
            ptc1.Add(vMirroredMainMem)

            Dim TrimmerBeamType As Boolean
            TrimmerBeamType = False
            Dim SecBeamPrefix As String

            ' A section name starting with "ULT" sets TrimmerBeamType; as above, Substring needs
            ' at least three characters.
            SecBeamPrefix = m_Secondary_Member.getProfType.getSectionName
            '*********MINISECTION OR TRISECTION OR PROPRIETARY SECTION*********
            If (SecBeamPrefix.Substring(0, 3) = "ULT") Then
                TrimmerBeamType = True
            Else
                TrimmerBeamType = False
            End If

            ' No matched plate section on a non-"ULT" secondary means a flat rectangular pack: its
            ' thickness comes from HPlateThickness and PackPlateTabExist is set. In every other
            ' case PackPlatePrec keeps the matched thickness.
            If CleatMatch.PlateName = "none" And Not TrimmerBeamType Then
                PackPlatePrec = HPlateThickness
                PackPlateTabExist = True
            Else
                PackPlateTabExist = False
            End If

            'Create PackPlate on the bottom
            If TempUseCSKBoltMain = True Then

                ' Countersunk main bolts need a pack under the cleat. A "ULT" secondary without a
                ' matched plate gets no plate part; the cleat points just move by the pack
                ' thickness along FS3's X axis, reversed at end 1.
                If CleatMatch.PlateName = "none" And TrimmerBeamType Then
                    Dim m_vecPP As DSCGEOMCOMLib.Vector3d

                    m_vecPP = New DSCGEOMCOMLib.Vector3d

                    m_vecPP.setFrom(FS3.XAxis)
                    m_vecPP.Normalize()

                    If BeamEndM1 = 1 Then
                        m_vecPP.Multiply(-1)
                    End If

                    m_vecPP.Multiply(PackPlatePrec)

                    ptc1.Add(m_vecPP)
                    ptc2.Add(m_vecPP)

                Else

                    'create here the points for unicalculation
                    Dim USp1 As DSCGEOMCOMLib.Point3d
                    Dim USp2 As DSCGEOMCOMLib.Point3d
                    Dim USV1 As DSCGEOMCOMLib.Vector3d

                    USp1 = New DSCGEOMCOMLib.Point3d
                    USp2 = New DSCGEOMCOMLib.Point3d
                    USV1 = New DSCGEOMCOMLib.Vector3d

                    ' Otherwise the cleat points move in the same way, and USp1 and USp2 become
                    ' the pack's ends: along the cleat frame's X from GaugeLineWeb1 - PPBotEndDist
                    ' to GaugeLineWeb2 + PPTopEndDist, then half the pack thickness along FS3's X,
                    ' so the centre line lies at mid-thickness.
                    USV1.setFrom(FS3.XAxis)
                    USV1.Normalize()
                    If BeamEndM1 = 1 Then
                        USV1.Multiply(-1)
                    End If
                    USV1.Multiply(PackPlatePrec)
                    ptc1.Add(USV1)
                    ptc2.Add(USV1)

                    USV1.setFrom(CS_Cleat.XAxis)
                    USp2.setFrom(CS_Cleat.Origin)
                    USp1.setFrom(CS_Cleat.Origin)
                    USV1.Normalize()
                    USV1.Multiply((CleatMatch.GaugeLineWeb2 + CleatMatch.PPTopEndDist))
                    USp2.Add(USV1)
                    USV1.Normalize()
                    USV1.Multiply(((CleatMatch.GaugeLineWeb1 - CleatMatch.PPBotEndDist)))
                    USp1.Add(USV1)
                    'OffSet of the PPlate
                    USV1.setFrom(FS3.XAxis)
                    USV1.Normalize()

                    If BeamEndM1 = 1 Then
                        USV1.Multiply(-1)
                    End If

                    USV1.Multiply(PackPlatePrec / 2.0)

                    USp2.Add(USV1)
                    USp1.Add(USV1)

                    USV1.setFrom(FS3.YAxis)
                    USV1.Normalize()

                    ' Across the web the pack sits at the flange gauge line plus the secondary
                    ' thickness, plus one more pack thickness when the secondary also gets a
                    ' countersunk pack (not for WCP); AutoformOut reverses the direction.
                    If TempUseCSKBoltSec = True And Not WCPExist Then
                        USV1.Multiply(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick + PackPlatePrec)
                    Else
                        USV1.Multiply(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick)
                    End If

                    If Me.AutoFormDirection = "AutoformOut" Then
                        USV1.Multiply(-1)
                    End If

                    USp1.Add(USV1)
                    USp2.Add(USV1)

                    'create the packplate
                    If CleatMatch.PlateName = "none" And Not TrimmerBeamType Then

                        'packplate
                        Dim PlacementPlateCntr As DSCGEOMCOMLib.CS3d
                        Dim PlacementPlateDs As DSCGEOMCOMLib.Vector3d

                        PlacementPlateCntr = New DSCGEOMCOMLib.CS3d
                        PlacementPlateDs = New DSCGEOMCOMLib.Vector3d


                        PlacementPlateCntr.setFrom(Con_MainMem)

                        Dim PlateLength As Double
                        Dim PlateWidth As Double
                        Dim PlateThick As Double
                        Dim PlatePosiW As Double

                        PlateLength = CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1 + (HPlateEndDistance) + (HPlateEndDistance)
                        PlateWidth = Me.HPlateWidth
                        PlateThick = PackPlatePrec
                        PlatePosiW = 0

                        ' The two tests combine so that the frame ends up turned half round about
                        ' X, with a -PackPlatePrec offset, exactly when one of "mirrored" and "end
                        ' 2" holds; when both or neither hold, the turns cancel and the offset is
                        ' 0.
                        If m_Secondary_Member.CrossSectionMirrored = True Then
                            PlacementPlateCntr.RotateCSAroundX(PI)
                            PlatePosiW = -1 * PackPlatePrec
                        End If


                        If Not BeamEndM1 = 1 Then
                            If m_Secondary_Member.CrossSectionMirrored = True Then
                                PlacementPlateCntr.RotateCSAroundX(PI)
                                PlatePosiW = 0
                            Else
                                PlacementPlateCntr.RotateCSAroundX(PI)
                                PlatePosiW = -1 * PackPlatePrec
                            End If
                        End If


                        ' X = GaugeLineWeb2 - (GaugeLineWeb2 - GaugeLineWeb1) / 2 =
                        ' (GaugeLineWeb1 + GaugeLineWeb2) / 2, the middle of the bolt group (70
                        ' for 100 and 40) up from the trimmer's bottom. When the secondary also
                        ' gets a countersunk pack plate and is not a WCP, this plate moves out by
                        ' one more PackPlatePrec.
                        If TempUseCSKBoltSec = True And Not WCPExist Then
                            PlacementPlateDs.Create(CleatMatch.GaugeLineWeb2 - (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, -(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick + PackPlatePrec), PlatePosiW)
                        Else
                            PlacementPlateDs.Create(CleatMatch.GaugeLineWeb2 - (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, -(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick), PlatePosiW)
                        End If


                        PlacementPlateCntr.TranslateCS(PlacementPlateDs)

                        Dim RoleofPlate As Role

                        ' The role comes from NSPackPlateModelRole and has its start, end and side
                        ' attributes enabled before the plate is created.
                        RoleofPlate = ConstructionHelpers.ConstructRole(NSPackPlateModelRole, AstSTEELAUTOMATIONLib.eClassType.ClassPlate, False)
                        RoleofPlate.Attribute(eAttributeCodes.CreateStart) = 1
                        RoleofPlate.Attribute(eAttributeCodes.CreateEnd) = 1
                        RoleofPlate.Attribute(eAttributeCodes.CreateSide) = 1

                        Plate = ThisJoint.CreatePlateRectangular(RoleofPlate, PlateLength, PlateWidth, PlateThick, PlacementPlateCntr)

                        Plate.Material = NSPackPlateMaterial
                        Plate.Coating = NSPackPlateCoating
                        Plate.Denotation = NSPackPlateName
                        ' An empty commodity leaves the item number as the created part has it;
                        ' the same rule applies to every part below.
                        If Me.NSPackPlateCommodity <> "" Then Plate.ItemNumber = NSPackPlateCommodity
                        Plate.Note = NSPackPlateOthers
                        Plate.MainPartPrefix = PackPlatePrefix

                        m_ResultObjects.Add(Plate)

                    Else
                        ' Otherwise the pack is a straight beam of the matched plate section,
                        ' running between USp1 and USp2.
                        Dim Role1 As Role
                        Role1 = ConstructionHelpers.ConstructRole(PackPlateModelRole, AstSTEELAUTOMATIONLib.eClassType.ClassStraightBeam, False)
                        EnableBeamAttributes(Role1)
                        ' With the cleat swapped across the web, the pack moves along Y by twice
                        ' the flange gauge line plus the thickness, for example 2 x 35 + 3 = 73.
                        ' For a hot-rolled non-standard cleat it also moves back by OffsetCleat
                        ' along X, matching the shift the cleat gets later.
                        If SwapCleatSide = True Then
                            vMirroredMainMem.setFrom(Con_MainMem.YAxis)
                            vMirroredMainMem.Normalize()
                            vMirroredMainMem.Multiply(CleatMatch.CltGuageLineFlang * 2.0 + CleatMatch.SecMemThick)
                            USp1.Add(vMirroredMainMem)
                            USp2.Add(vMirroredMainMem)
                            If HotRolledExist = True AndAlso StandardCleat = False Then
                                vMirroredMainMem.setFrom(Con_MainMem.XAxis)
                                vMirroredMainMem.Normalize()
                                vMirroredMainMem.Multiply(-OffsetCleat)
                                USp1.Add(vMirroredMainMem)
                                USp2.Add(vMirroredMainMem)
                            End If
                        End If

                        packPlate = ThisJoint.CreateStraightBeam(CleatMatch.PlateClassName, CleatMatch.PlateName, Role1, CType(USp1, AstSTEELAUTOMATIONLib.IPoint3d), CType(USp2, AstSTEELAUTOMATIONLib.IPoint3d), Con_MainMem)

                        ' Name section
                        packPlate.Material = PackPlateMaterial
                        packPlate.Coating = PackPlateCoating
                        packPlate.Denotation = PackPlateName
                        If Me.PackPlateCommodity <> "" Then packPlate.ItemNumber = PackPlateCommodity
                        packPlate.Note = PackPlateOthers
                        packPlate.MainPartPrefix = PackPlatePrefix

                        m_ResultObjects.Add(packPlate)
                    End If

                End If
            End If

            'If exist then create PestPlate on Secondary Beam
            '-------------------------------------------------
            If WCPExist = False Then
                ' The pack between cleat and secondary is built only for non-WCP secondaries whose
                ' working countersunk flag survived the RCR and swap rules. For "ULT" without a
                ' plate, only the cleat points move by the pack thickness along FS3's Y axis.
                If TempUseCSKBoltSec = True Then
                    If CleatMatch.PlateName = "none" And TrimmerBeamType Then
                        Dim m_vecPP As DSCGEOMCOMLib.Vector3d
                        m_vecPP = New DSCGEOMCOMLib.Vector3d

                        m_vecPP.setFrom(FS3.YAxis)
                        m_vecPP.Normalize()

                        m_vecPP.Multiply(PackPlatePrec)

                        ptc1.Add(m_vecPP)
                        ptc2.Add(m_vecPP)

                    Else
                        'create here the points for unicalculation
                        Dim USp12 As DSCGEOMCOMLib.Point3d
                        Dim USp22 As DSCGEOMCOMLib.Point3d
                        Dim USV12 As DSCGEOMCOMLib.Vector3d

                        USp12 = New DSCGEOMCOMLib.Point3d
                        USp22 = New DSCGEOMCOMLib.Point3d
                        USV12 = New DSCGEOMCOMLib.Vector3d

                        ' Otherwise the cleat points move in the same way, and USp12 and USp22 are
                        ' laid out from CS_Plate along its X axis between the same gauge-line
                        ' limits as the main-side pack.
                        USV12.setFrom(FS3.YAxis)
                        USV12.Normalize()
                        USV12.Multiply(PackPlatePrec)
                        ptc1.Add(USV12)
                        ptc2.Add(USV12)

                        USV12.setFrom(CS_Plate.XAxis)
                        USp22.setFrom(CS_Plate.Origin)
                        USp12.setFrom(CS_Plate.Origin)
                        USV12.Normalize()
                        USV12.Multiply((CleatMatch.GaugeLineWeb2 + CleatMatch.PPTopEndDist))
                        USp22.Add(USV12)
                        USV12.Normalize()
                        USV12.Multiply(((CleatMatch.GaugeLineWeb1 - CleatMatch.PPBotEndDist)))
                        USp12.Add(USV12)
                        'OffSet of the PPlate
                        USV12.setFrom(FS3.YAxis)

                        USV12.Normalize()
                        ' The pack's centre line lies half its thickness plus the secondary
                        ' thickness off the web, along FS3's Y.
                        USV12.Multiply(PackPlatePrec / 2.0 + CleatMatch.SecMemThick)
                        USp22.Add(USV12)
                        USp12.Add(USV12)
                        ' CS_Plate is replaced by the current Con_MainMem only now; its origin and
                        ' X axis were read just before, from the earlier copy.
                        CS_Plate.setFrom(Con_MainMem)

                        USV12.setFrom(FS3.XAxis)

                        USV12.Normalize()

                        If BeamEndM1 = 1 Then
                            USV12.Multiply(-1)
                        End If

                        ' Along FS3's X (reversed at end 1) the pack sits at the web gauge line,
                        ' plus the main-side pack thickness when that pack exists.
                        If TempUseCSKBoltMain = True Then
                            USV12.Multiply(CleatMatch.CltGuageLineWeb + PackPlatePrec)
                        Else
                            USV12.Multiply(CleatMatch.CltGuageLineWeb)
                        End If

                        USp12.Add(USV12)
                        USp22.Add(USV12)

                        ' The quarter turn about X gives the frame in which this pack is created.
                        CS_Plate.RotateCSAroundX(PI / 2.0)

                        'check the corssection form and add plate
                        If CleatMatch.PlateName = "none" And Not TrimmerBeamType Then

                            'packplate
                            Dim PlacementPlateCntr As DSCGEOMCOMLib.CS3d
                            Dim PlacementPlateDs As DSCGEOMCOMLib.Vector3d

                            PlacementPlateCntr = New DSCGEOMCOMLib.CS3d
                            PlacementPlateDs = New DSCGEOMCOMLib.Vector3d


                            PlacementPlateCntr.setFrom(CS_Plate)

                            Dim PlateLength As Double
                            Dim PlateWidth As Double
                            Dim PlateThick As Double
                            Dim PlatePosiW As Double

                            PlateLength = CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1 + (HPlateEndDistance) + (HPlateEndDistance)
                            PlateWidth = Me.HPlateWidth
                            PlateThick = PackPlatePrec
                            PlatePosiW = 0

                            ' The same combination rule as on the main side sets the offset
                            ' (-PackPlatePrec when exactly one of mirrored and end 2 holds), but
                            ' no turn is made here. The offset then grows by the secondary
                            ' thickness away from zero: 0 becomes +SecMemThick and -PackPlatePrec
                            ' becomes -PackPlatePrec - SecMemThick.
                            If m_Secondary_Member.CrossSectionMirrored = True Then
                                PlatePosiW = -1 * PackPlatePrec
                            End If


                            If Not BeamEndM1 = 1 Then
                                If m_Secondary_Member.CrossSectionMirrored = True Then
                                    PlatePosiW = 0
                                Else
                                    PlatePosiW = -1 * PackPlatePrec
                                End If
                            End If


                            If PlatePosiW = 0 Then
                                PlatePosiW = PlatePosiW + CleatMatch.SecMemThick
                            Else
                                PlatePosiW = PlatePosiW - CleatMatch.SecMemThick
                            End If

                            If TempUseCSKBoltMain = True Then
                                PlacementPlateDs.Create(CleatMatch.GaugeLineWeb2 - (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, CleatMatch.CltGuageLineWeb + PackPlatePrec, PlatePosiW)
                            Else
                                PlacementPlateDs.Create(CleatMatch.GaugeLineWeb2 - (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, CleatMatch.CltGuageLineWeb, PlatePosiW)
                            End If


                            PlacementPlateCntr.TranslateCS(PlacementPlateDs)

                            Dim RoleofPlate As Role

                            ' The role name here is the literal "Plate"; material, coating and
                            ' naming come from the NSPackPlate properties.
                            RoleofPlate = ConstructionHelpers.ConstructRole("Plate", AstSTEELAUTOMATIONLib.eClassType.ClassPlate, False)
                            RoleofPlate.Attribute(eAttributeCodes.CreateStart) = 1
                            RoleofPlate.Attribute(eAttributeCodes.CreateEnd) = 1
                            RoleofPlate.Attribute(eAttributeCodes.CreateSide) = 1

                            Plate2 = ThisJoint.CreatePlateRectangular(RoleofPlate, PlateLength, PlateWidth, PlateThick, PlacementPlateCntr)
                            Plate2.Material = NSPackPlateMaterial
                            Plate2.Coating = NSPackPlateCoating
                            Plate2.Denotation = NSPackPlateName
                            If Me.NSPackPlateCommodity <> "" Then Plate2.ItemNumber = NSPackPlateCommodity
                            Plate2.Note = NSPackPlateOthers
                            Plate2.MainPartPrefix = PackPlatePrefix

                            m_ResultObjects.Add(Plate2)

                        Else
                            'create here the beam packplate 
                            Dim Role2 As Role
                            Role2 = ConstructionHelpers.ConstructRole(PackPlateModelRole, AstSTEELAUTOMATIONLib.eClassType.ClassStraightBeam, False)
                            EnableBeamAttributes(Role2)

                            ' Matched-section pack between USp12 and USp22, created in the turned
                            ' CS_Plate.
                            PackPlate2 = ThisJoint.CreateStraightBeam(CleatMatch.PlateClassName, CleatMatch.PlateName, Role2, CType(USp12, AstSTEELAUTOMATIONLib.IPoint3d), CType(USp22, AstSTEELAUTOMATIONLib.IPoint3d), CS_Plate)

                            'Name Section
                            PackPlate2.Material = PackPlateMaterial
                            PackPlate2.Coating = PackPlateCoating
                            PackPlate2.Denotation = PackPlateName
                            If Me.PackPlateCommodity <> "" Then PackPlate2.ItemNumber = PackPlateCommodity
                            PackPlate2.Note = PackPlateOthers
                            PackPlate2.MainPartPrefix = PackPlatePrefix

                            m_ResultObjects.Add(PackPlate2)
                        End If

                    End If
                End If
            End If

            ' Switch point, if CrossSectionMirrored = TRUE or ConnectedObjectEnd = gBEnd
            If BeamEndM1 = 1 Then
                ' This swap and the one below exchange ptc1 and ptc2 exactly when one of "end 1"
                ' and "mirrored" holds; when both hold, they cancel.
                Dim pointsave As DSCGEOMCOMLib.Point3d
                pointsave = New DSCGEOMCOMLib.Point3d
                pointsave.setFrom(ptc1)
                ptc1.setFrom(ptc2)
                ptc2.setFrom(pointsave)
            End If
            ' Switch Point2 and Point1
            If Sec_Beam.CrossSectionMirrored = True Then

                Dim Pointsave2 As DSCGEOMCOMLib.Point3d
                Pointsave2 = New DSCGEOMCOMLib.Point3d
                Pointsave2.setFrom(ptc1)
                ptc1.setFrom(ptc2)
                ptc2.setFrom(Pointsave2)
            End If

            Dim TrimmerBeamPoint As DSCGEOMCOMLib.Point3d
            TrimmerBeamPoint = New DSCGEOMCOMLib.Point3d

            ' TrimmerBeamPoint takes ptc1's position at this point, before any cleat shift, as the
            ' base for the secondary end cut.
            TrimmerBeamPoint.setFrom(ptc1)

            ' For a WCP secondary no cleat is made: a formed end of the matched section is built
            ' on the secondary and welded to it, and the secondary is cut back and notched to fit.
            If WCPExist = True Then
                '****************HIS_WCP_CODE!********(Trimmer=SecMem
                Dim PointCon1 As DSCGEOMCOMLib.Point3d
                Dim PointCon2 As DSCGEOMCOMLib.Point3d
                Dim FS As DSCGEOMCOMLib.CS3d

                PointCon1 = New DSCGEOMCOMLib.Point3d
                PointCon2 = New DSCGEOMCOMLib.Point3d
                FS = New DSCGEOMCOMLib.CS3d

                PointCon1.setFrom(ptc1)
                PointCon2.setFrom(ptc2)
                FS.setFrom(Con_MainMem)

                ' AutoformIn moves both points back one secondary thickness along FS3's Y axis.
                If Me.AutoFormDirection = "AutoformIn" Then
                    vMirroredMainMem.setFrom(FS3.YAxis)
                    vMirroredMainMem.Normalize()
                    vMirroredMainMem.Multiply(-CleatMatch.SecMemThick)
                    PointCon2.Add(vMirroredMainMem)
                    PointCon1.Add(vMirroredMainMem)
                End If
                Dim ContourPointM1 As DSCGEOMCOMLib.Point3d
                Dim ContourPointM2 As DSCGEOMCOMLib.Point3d
                ContourPointM1 = New DSCGEOMCOMLib.Point3d
                ContourPointM2 = New DSCGEOMCOMLib.Point3d
                ' ContourPointM1 and ContourPointM2 keep the points as they are before the swap
                ' below; the weld and notch corners are chosen from them.
                ContourPointM1.setFrom(PointCon1)
                ContourPointM2.setFrom(PointCon2)

                ' Any direction other than AutoformIn swaps the formed end's two points.
                If Not Me.AutoFormDirection = "AutoformIn" Then
                    'switch the points
                    Dim Pointsave As DSCGEOMCOMLib.Point3d
                    Pointsave = New DSCGEOMCOMLib.Point3d
                    Pointsave.setFrom(PointCon1)
                    PointCon1.setFrom(PointCon2)
                    PointCon2.setFrom(Pointsave)
                End If
                Dim RoleofForm As Role
                RoleofForm = ConstructionHelpers.ConstructRole(FormedEndModelRole, AstSTEELAUTOMATIONLib.eClassType.ClassStraightBeam, False)

                EnableBeamAttributes(RoleofForm)

                'last parameter if start and end is changed
                If SwapCleatSide = True Then
                    ' SwapCleatSide decides which point becomes the formed end's start.
                    m_FormBeam = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, RoleofForm, CType(PointCon1, AstSTEELAUTOMATIONLib.IPoint3d), CType(PointCon2, AstSTEELAUTOMATIONLib.IPoint3d), FS)
                Else
                    m_FormBeam = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, RoleofForm, CType(PointCon2, AstSTEELAUTOMATIONLib.IPoint3d), CType(PointCon1, AstSTEELAUTOMATIONLib.IPoint3d), FS)
                End If

                'Naming of Trimmer
                m_FormBeam.Material = FormedEndMaterial
                m_FormBeam.Coating = FormedEndCoating
                m_FormBeam.Denotation = FormedEndName
                If FormedEndCommodity <> "" Then m_FormBeam.ItemNumber = FormedEndCommodity
                m_FormBeam.Note = FormedEndOthers
                ' The formed end is offset by 2.0 along X and referenced to its web/roller-flange
                ' axis.
                m_FormBeam.BeamOffsetX = 2.0

                'This to set the refereces point. Web/Rollerflange , in the form
                m_FormBeam.SetBeamRefAxis(eProfRefAxis.gpWebRollerFlange)
                m_ResultObjects.Add(m_FormBeam)

                Dim PointWeld As DSCGEOMCOMLib.Point3d
                PointWeld = New DSCGEOMCOMLib.Point3d

                ' Weld point by case: end 1 not mirrored uses ContourPointM2, end 2 not mirrored
                ' uses ContourPointM1, mirrored at end 1 uses ContourPointM1, and mirrored at end
                ' 2 uses ContourPointM2.
                If BeamEndM1 = 1 Then
                    PointWeld.setFrom(ContourPointM2)
                Else
                    PointWeld.setFrom(ContourPointM1)
                End If

                ' checking, if Looseangle is changed (only the Trimmer is changed on
                ' the TrimmerBeam
                If Sec_Beam.CrossSectionMirrored = True Then

                    PointWeld.setFrom(ContourPointM1)

                End If

                If Sec_Beam.CrossSectionMirrored = True And BeamEndM1 = 2 Then

                    PointWeld.setFrom(ContourPointM2)

                End If

                Dim Role3 As Role
                Dim weld As AstSTEELAUTOMATIONLib.Weld
                Dim Objekte5 As AstSTEELAUTOMATIONLib.AstObjectsArr

                Role3 = ConstructionHelpers.ConstructRole("weld", AstSTEELAUTOMATIONLib.eClassType.ClassWeld, False)
                ' A 6.0 fillet weld at that point joins the secondary and the formed end in
                ' assembly.
                weld = ThisJoint.CreateWeld(Role3, AstSTEELAUTOMATIONLib.eWeldType.fFillet, 6.0, CType(PointWeld, AstSTEELAUTOMATIONLib.IPoint3d), FS)

                Objekte5 = ThisJoint.CreateObjectsArray

                Objekte5.Add(m_Secondary_Member)
                Objekte5.Add(m_FormBeam)

                weld.Connect(Objekte5, AstSTEELAUTOMATIONLib.eAssembleLocation.gAssyAssm)


                m_ResultObjects.Add(weld)

                Dim ContourCutPlane As DSCGEOMCOMLib.plane
                Dim FS2 As DSCGEOMCOMLib.CS3d
                Dim ContourCutNotch As AstSTEELAUTOMATIONLib.BeamShortening

                ContourCutPlane = New DSCGEOMCOMLib.plane
                FS2 = New DSCGEOMCOMLib.CS3d

                ' The secondary is shortened at its connected end by a plane through PointCon2,
                ' square to the outer frame's Z axis.
                FS2 = CType(Sec_Beam.GetOuterCS(parentBeam, BeamEndM1), DSCGEOMCOMLib.CS3d)

                ContourCutPlane.CreateFromPointAndNormal(PointCon2, FS2.ZAxis)

                ContourCutNotch = Sec_Beam.addBeamShortening(BeamEndM1, CType(ContourCutPlane, AstSTEELAUTOMATIONLib.IPlane))
                m_ResultObjects.Add(ContourCutNotch)

                ' Create Contour for TrimmerMemberTop
                ' calculation of line in fact of the Trimmer
                Dim ptc3 As DSCGEOMCOMLib.Point3d
                Dim ptc4 As DSCGEOMCOMLib.Point3d
                Dim vXS1 As DSCGEOMCOMLib.Vector3d
                Dim vXS21 As DSCGEOMCOMLib.Vector3d
                Dim Vector3a As DSCGEOMCOMLib.Vector3d

                ptc3 = New DSCGEOMCOMLib.Point3d
                ptc4 = New DSCGEOMCOMLib.Point3d
                vXS1 = New DSCGEOMCOMLib.Vector3d
                vXS21 = New DSCGEOMCOMLib.Vector3d
                Vector3a = New DSCGEOMCOMLib.Vector3d

                ptc3 = GeometryHelpers.CrossSectionCentre(Sec_Beam, 1)
                ptc4 = GeometryHelpers.CrossSectionCentre(Sec_Beam, 2)

                ' CS_Trimmer gets X along the secondary towards the connected end, Y along the end
                ' frame's Z axis, and Z by the cross product; both notches are placed in it.
                If BeamEndM1 = 1 Then
                    vXS1 = ptc3.Subtract(ptc4)
                Else
                    vXS1 = ptc4.Subtract(ptc3)
                End If
                vXS1.Normalize()

                'NOW CreateCoordinateSystem for Trimmer
                CS_Trimmer.XAxis = vXS1
                vXS21.setFrom(CType(Sec_Beam.getSysCSEnd.ZAxis, DSCGEOMCOMLib.Vector3d))
                CS_Trimmer.YAxis = vXS21
                CS_Trimmer.ZAxis = CS_Trimmer.XAxis.CrossProduct(CS_Trimmer.YAxis)

                'point of the line in fact of the Trimmer
                'derived from the notch point..of the secondary beam.
                Dim pContTopTr As DSCGEOMCOMLib.Point3d
                Dim vectc As DSCGEOMCOMLib.Vector3d
                pContTopTr = New DSCGEOMCOMLib.Point3d
                vectc = New DSCGEOMCOMLib.Vector3d
                ' First notch corner: end 1 not mirrored uses ContourPointM2, mirrored at end 1
                ' ContourPointM1, end 2 not mirrored ContourPointM1, and mirrored at end 2
                ' ContourPointM2; each later test overwrites the earlier ones.
                pContTopTr.setFrom(ContourPointM2)

                If BeamEndM1 = 1 Then
                    pContTopTr.setFrom(ContourPointM2)
                End If

                ' checking, if Looseangle is changed (only the Trimmer is changed on
                ' the TrimmerBeam
                If Sec_Beam.CrossSectionMirrored = True And BeamEndM1 = 1 Then

                    pContTopTr.setFrom(ContourPointM1)

                End If

                If BeamEndM1 = 2 Then

                    pContTopTr.setFrom(ContourPointM1)

                End If

                If Sec_Beam.CrossSectionMirrored = True And BeamEndM1 = 2 Then

                    pContTopTr.setFrom(ContourPointM2)

                End If

                ' Point on the flange of the main member for a correct placement
                Dim PointD As Double

                ' trimmer member positioned on the flange of the Main Member
                ' check depth of Choldrolled member with the height of the main member
                If LengthOfSBeam = "short" Then
                    ' A short secondary gets a notch 6.0 wide.
                    PointD = 6.0  'contour notch
                End If

                ' For a long secondary, the plane where its top edge meets the main member is
                ' rebuilt. If the original outer origin lies off that plane, the width is 6.0;
                ' otherwise it is 90.0 when the main height exceeds 206 or the main width exceeds
                ' 70, else 70.0. For example, a 254 high main gives 90 and a 203 high, 60 wide
                ' main gives 70.
                If LengthOfSBeam = "long" Then

                    Dim PTT As DSCGEOMCOMLib.Point3d
                    Dim CSS As DSCGEOMCOMLib.CS3d
                    Dim VectorY As DSCGEOMCOMLib.Vector3d

                    PTT = New DSCGEOMCOMLib.Point3d
                    CSS = New DSCGEOMCOMLib.CS3d
                    VectorY = New DSCGEOMCOMLib.Vector3d

                    ' distance beammid secondary member to main member
                    CSS.setFrom(CS_Trimmer)
                    VectorY.setFrom(CSS.YAxis)
                    VectorY.Normalize()
                    VectorY.Multiply(CDbl(SecProfHeight) / 2.0)
                    PTT.setFrom(GeometryHelpers.CrossSectionCentre(m_Secondary_Member, AstSTEELAUTOMATIONLib.eBeamEnd.gBEnd))

                    ' PTT on the Cold formed member on the CS
                    PTT.Add(VectorY)

                    Dim axisref12 As ASBaseLibrary.Axis
                    Dim PK1 As DSCGEOMCOMLib.Point3d
                    Dim SP1 As DSCGEOMCOMLib.plane

                    axisref12 = New ASBaseLibrary.Axis(CSS.XAxis, PTT)
                    PK1 = New DSCGEOMCOMLib.Point3d
                    axisref12.IntersectWithBeam(parentBeam, PK1, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, True)
                    SP1 = New DSCGEOMCOMLib.plane
                    SP1.CreateFromPointAndNormal(PK1, CSS.XAxis)
                    ' Projektion nach der Höhe auf diesen Punkt
                    PTT.orthoProject(SP1)
                    'Ortho projection used on the Secondary Beam Coordinatesystem
                    CSS.Origin = PTT

                    If Not SP1.PointIsOnPlaneTol(CS_SecMem.Origin, 1.0) = True Then
                        PointD = 6.0
                    Else
                        If CDbl(MainProfHeight) > 206.0 Or CDbl(MainProfWidth) > 70.0 Then
                            PointD = 90.0
                        Else
                            PointD = 70.0
                        End If
                    End If
                End If

                ' The corner point moves back along the secondary by the width, so the 25 deep
                ' rectangle that CreateContour draws from there ends exactly at the corner.
                vectc.setFrom(CS_Trimmer.XAxis)
                vectc.Normalize()
                vectc.Multiply(-PointD)

                pContTopTr.Add(vectc)

                CS_Trimmer.Origin = pContTopTr

                'create contour cut in edge
                Me.CreateContour(m_Secondary_Member, PointD, 25.0, CS_Trimmer, BeamEndM1)

                ' ### SECOND PLACEMENT OF THE TRIMMER CONTOURCUT POINTS
                If Sec_Beam.CrossSectionMirrored = True Or BeamEndM1 = 2 Then
                    ' Second notch corner, always the other contour point from the first: end 1
                    ' not mirrored ContourPointM1, mirrored at end 1 ContourPointM2, end 2 not
                    ' mirrored ContourPointM2, and mirrored at end 2 ContourPointM1.
                    pContTopTr.setFrom(ContourPointM2)
                Else
                    pContTopTr.setFrom(ContourPointM1)
                End If

                If BeamEndM1 = 2 And Sec_Beam.CrossSectionMirrored = True Then
                    pContTopTr.setFrom(ContourPointM1)
                End If

                ' Point on the flange of the main member for a correct placement
                Dim pointDb As Double

                ' trimmer member positioned on the second flange of main member
                If LengthOfSBeam = "short" Then
                    pointDb = 6.0  'end distance
                End If

                ' Same width rule as the first notch, but the point is taken at minus half the
                ' height, on the opposite edge.
                If LengthOfSBeam = "long" Then

                    Dim PTT As DSCGEOMCOMLib.Point3d
                    Dim CSS As DSCGEOMCOMLib.CS3d
                    Dim VectorY As DSCGEOMCOMLib.Vector3d
                    PTT = New DSCGEOMCOMLib.Point3d
                    CSS = New DSCGEOMCOMLib.CS3d
                    VectorY = New DSCGEOMCOMLib.Vector3d

                    ' distance beammid secondary member to main member
                    CSS.setFrom(CS_Trimmer)
                    VectorY.setFrom(CSS.YAxis)

                    VectorY.Normalize()
                    VectorY.Multiply(-CDbl(SecProfHeight) / 2.0)
                    PTT.setFrom(GeometryHelpers.CrossSectionCentre(m_Secondary_Member, AstSTEELAUTOMATIONLib.eBeamEnd.gBEnd))
                    ' PTT on the Cold formed member on the CS
                    PTT.Add(VectorY)

                    Dim axisref13 As ASBaseLibrary.Axis
                    Dim PK1 As DSCGEOMCOMLib.Point3d
                    Dim SP1 As DSCGEOMCOMLib.plane
                    axisref13 = New ASBaseLibrary.Axis(CSS.XAxis, PTT)
                    PK1 = New DSCGEOMCOMLib.Point3d
                    axisref13.IntersectWithBeam(parentBeam, PK1, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, True)
                    SP1 = New DSCGEOMCOMLib.plane
                    SP1.CreateFromPointAndNormal(PK1, CSS.XAxis)
                    ' Projektion nach der Höhe auf diesen Punkt
                    PTT.orthoProject(SP1)
                    'Ortho projection used on the Secondary Beam Coordinatesystem
                    CSS.Origin = PTT

                    If Not SP1.PointIsOnPlaneTol(CS_SecMem.Origin, 1.0) = True Then
                        pointDb = 6.0
                    Else
                        If CDbl(MainProfHeight) > 206.0 Or CDbl(MainProfWidth) > 70.0 Then
                            pointDb = 90.0
                        Else
                            pointDb = 70.0
                        End If
                    End If

                End If

                vectc.setFrom(CS_Trimmer.XAxis)
                vectc.Normalize()
                vectc.Multiply(-pointDb)
                pContTopTr.Add(vectc)

                CS_Trimmer.Origin = pContTopTr
                ' The half turn about X makes the 25 depth run the other way, into the section
                ' from that opposite edge.
                CS_Trimmer.RotateCSAroundX(PI)

                'create contour cut in edge
                Me.CreateContour(m_Secondary_Member, pointDb, 25.0, CS_Trimmer, BeamEndM1)
                ' ############# END CREATION OF TRIMMER CONTOUR
            Else
                'Change of the beam ends and the contour cuts when the looseangle is located at the first end (beamend = beamend2)
                Dim beamEndMirror As Integer = 1

                ' beamEndMirror is -1 when exactly one of "mirrored" and "end 2" holds, else 1; it
                ' sets the sign of the cross-web shift and of the quarter turns below. BeamEnd
                ' holds the value copied from BeamEndM1 earlier.
                If Sec_Beam.CrossSectionMirrored = True Then
                    beamEndMirror = -1
                End If

                If BeamEnd = 2 Then
                    beamEndMirror = beamEndMirror * -1
                End If

                'Create Cleat on Main Member-- Cleat is always mirrored at Web or RollerPoint of MainMember
                If StandardCleat = True Then
                    Dim RoleofcleatBeam As Role
                    ' Standard cleat of the matched class and section. With SwapCleatSide, the
                    ' points move one secondary thickness along Y, signed by beamEndMirror, and
                    ' start and end are taken in the opposite order.
                    RoleofcleatBeam = ConstructionHelpers.ConstructRole(Me.CleatModelRole, AstSTEELAUTOMATIONLib.eClassType.ClassStraightBeam, False)
                    EnableBeamAttributes(RoleofcleatBeam)
                    If SwapCleatSide = True Then

                        vMirroredMainMem.setFrom(Con_MainMem.YAxis)
                        vMirroredMainMem.Normalize()

                        vMirroredMainMem.Multiply(CleatMatch.SecMemThick * beamEndMirror)

                        ptc1.Add(vMirroredMainMem)
                        ptc2.Add(vMirroredMainMem)

                        Cleat1 = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, RoleofcleatBeam, CType(ptc1, AstSTEELAUTOMATIONLib.IPoint3d), CType(ptc2, AstSTEELAUTOMATIONLib.IPoint3d), Con_MainMem)
                    Else
                        Cleat1 = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, RoleofcleatBeam, CType(ptc2, AstSTEELAUTOMATIONLib.IPoint3d), CType(ptc1, AstSTEELAUTOMATIONLib.IPoint3d), Con_MainMem)
                    End If

                    Cleat1.Material = CleatMaterial
                    Cleat1.Coating = CleatCoating
                    Cleat1.Denotation = CleatName
                    If CleatCommodity <> "" Then Cleat1.ItemNumber = CleatCommodity
                    Cleat1.Note = CleatOthers
                    Cleat1.MainPartPrefix = CleatPrefix
                Else
                    Dim RoleofcleatBeam As Role
                    ' Non-standard cleat of the user's TrimmerCleatClass and TrimmerCleatSize.
                    RoleofcleatBeam = ConstructionHelpers.ConstructRole(Me.CleatAltModelRole, AstSTEELAUTOMATIONLib.eClassType.ClassStraightBeam, False)
                    EnableBeamAttributes(RoleofcleatBeam)
                    ' On a hot-rolled main member a swapped cleat also moves back by OffsetCleat
                    ' along X, like its pack plate and the main bolts.
                    If SwapCleatSide = True AndAlso HotRolledExist = True Then
                        vMirroredMainMem.setFrom(Con_MainMem.XAxis)
                        vMirroredMainMem.Normalize()
                        vMirroredMainMem.Multiply(-OffsetCleat)
                        ptc1.Add(vMirroredMainMem)
                        ptc2.Add(vMirroredMainMem)
                    End If
                    ' SwapCleatOrient turns the frame a quarter turn about X for creation. The
                    ' second turn by the same angle leaves Con_MainMem a half turn from where it
                    ' started, and it is replaced by the outer frame before it is used again.
                    If SwapCleatOrient = True Then
                        'Simulate the member not mirrored
                        If SwapCleatSide = True Then
                            vMirroredMainMem.setFrom(Con_MainMem.YAxis)
                            vMirroredMainMem.Normalize()
                            vMirroredMainMem.Multiply(CleatMatch.SecMemThick * beamEndMirror)

                            ptc1.Add(vMirroredMainMem)
                            ptc2.Add(vMirroredMainMem)
                            Con_MainMem.RotateCSAroundX((PI / 2.0) * -beamEndMirror)
                            Cleat1 = ThisJoint.CreateStraightBeam(TrimmerCleatClass, TrimmerCleatSize, RoleofcleatBeam, CType(ptc2, AstSTEELAUTOMATIONLib.IPoint3d), CType(ptc1, AstSTEELAUTOMATIONLib.IPoint3d), Con_MainMem)
                            Con_MainMem.RotateCSAroundX((PI / 2.0) * -beamEndMirror)
                        Else
                            Con_MainMem.RotateCSAroundX((PI / 2.0) * beamEndMirror)
                            Cleat1 = ThisJoint.CreateStraightBeam(TrimmerCleatClass, TrimmerCleatSize, RoleofcleatBeam, CType(ptc1, AstSTEELAUTOMATIONLib.IPoint3d), CType(ptc2, AstSTEELAUTOMATIONLib.IPoint3d), Con_MainMem)
                            Con_MainMem.RotateCSAroundX((PI / 2.0) * beamEndMirror)
                        End If
                    Else
                        If SwapCleatSide = True Then
                            vMirroredMainMem.setFrom(Con_MainMem.YAxis)
                            vMirroredMainMem.Normalize()
                            vMirroredMainMem.Multiply(CleatMatch.SecMemThick * beamEndMirror)

                            ptc1.Add(vMirroredMainMem)
                            ptc2.Add(vMirroredMainMem)
                            Cleat1 = ThisJoint.CreateStraightBeam(TrimmerCleatClass, TrimmerCleatSize, RoleofcleatBeam, CType(ptc1, AstSTEELAUTOMATIONLib.IPoint3d), CType(ptc2, AstSTEELAUTOMATIONLib.IPoint3d), Con_MainMem)
                        Else
                            Cleat1 = ThisJoint.CreateStraightBeam(TrimmerCleatClass, TrimmerCleatSize, RoleofcleatBeam, CType(ptc2, AstSTEELAUTOMATIONLib.IPoint3d), CType(ptc1, AstSTEELAUTOMATIONLib.IPoint3d), Con_MainMem)
                        End If
                    End If

                    ' Name section
                    Cleat1.Material = CleatAltMaterial
                    Cleat1.Coating = CleatAltCoating
                    Cleat1.Denotation = CleatAltName
                    If CleatAltCommodity <> "" Then Cleat1.ItemNumber = CleatAltCommodity
                    Cleat1.Note = CleatAltOthers
                    Cleat1.MainPartPrefix = CleatPrefix

                    Dim web As Double
                    Dim flange As Double
                    ' IsEqualAngle compares the created section's width and height exactly.
                    web = Cleat1.getProfType.getGeometricalData(eProfCommonData.Width)
                    flange = Cleat1.getProfType.getGeometricalData(eProfCommonData.Height)
                    If web = flange Then
                        IsEqualAngle = True
                    Else
                        IsEqualAngle = False
                    End If
                End If
                CS_BoltCleat.setFrom(Con_MainMem)

                ' The cleat is referenced to its web/roller-flange axis once it has been created.
                Cleat1.SetBeamRefAxis(eProfRefAxis.gpWebRollerFlange)

                m_ResultObjects.Add(Cleat1)

            End If

            ' Create the end cut on the Secondary Beam
            '----------------------------------
            If WCPExist = False Then
                ' End cut for non-WCP secondaries. TrimmerBeamPoint first moves by the web gauge
                ' line along FS3's X, reversed at end 1.
                Dim vectordistance2 As DSCGEOMCOMLib.Vector3d
                vectordistance2 = New DSCGEOMCOMLib.Vector3d
                vectordistance2.setFrom(FS3.XAxis)
                vectordistance2.Normalize()

                If BeamEndM1 = 1 Then
                    vectordistance2.Multiply(-1)
                End If

                Dim ptcCS As DSCGEOMCOMLib.Point3d
                Dim CS1 As DSCGEOMCOMLib.CS3d
                Dim vectorHight As DSCGEOMCOMLib.Vector3d

                ptcCS = New DSCGEOMCOMLib.Point3d
                CS1 = New DSCGEOMCOMLib.CS3d
                vectorHight = New DSCGEOMCOMLib.Vector3d

                CS1.setFrom(CType(Sec_Beam.getSysCSEnd, DSCGEOMCOMLib.CS3d))
                vectorHight.setFrom(CS1.ZAxis)
                vectorHight.Normalize()
                vectorHight.Multiply(CDbl(SecProfHeight) / 2.0)

                ' PC is where a line from the secondary's top edge (centre plus half the height
                ' along the end frame's Z) meets the main member, running along the secondary.
                ptcCS.setFrom(GeometryHelpers.CrossSectionCentre(m_Secondary_Member, AstSTEELAUTOMATIONLib.eBeamEnd.gBEnd))

                ptcCS.Add(vectorHight)

                Dim axisref14 As ASBaseLibrary.Axis

                axisref14 = New ASBaseLibrary.Axis(CS1.XAxis, ptcCS)
                Dim PC As DSCGEOMCOMLib.Point3d
                PC = New DSCGEOMCOMLib.Point3d

                axisref14.IntersectWithBeam(parentBeam, PC, AstSTEELAUTOMATIONLib.eBodyContext.kNormal, True, True)

                vectordistance2.Multiply(CleatMatch.CltGuageLineWeb)
                TrimmerBeamPoint.Add(vectordistance2)

                Dim ptsectontrans As DSCGEOMCOMLib.Point3d
                Dim Plane2 As DSCGEOMCOMLib.plane

                ptsectontrans = New DSCGEOMCOMLib.Point3d
                Plane2 = New DSCGEOMCOMLib.plane

                ' Con_MainMem is reset to the secondary's outer frame; the cut plane uses its Z
                ' axis as normal.
                Con_MainMem = CType(Sec_Beam.GetOuterCS(parentBeam, BeamEndM1), DSCGEOMCOMLib.CS3d)

                ptsectontrans.setFrom(PC)

                vMirroredMainMem.setFrom(Con_MainMem.ZAxis)
                vMirroredMainMem.Normalize()
                vMirroredMainMem.Multiply(-1)
                ' vMirroredMainMem starts as minus Z. For "Enddiststd" the two sign changes give
                ' plus Z scaled by the matched SecMemEndDist, added to TrimmerBeamPoint, which
                ' becomes the plane point; "EnddistNonStd" does the same with EndDistance. For
                ' "Clearance" the plane point is PC moved by Clearance along minus Z, for example
                ' 10. Any other value keeps PC.
                If SecEndSetout = "Enddiststd" Then
                    vMirroredMainMem.Multiply(-1)
                    vMirroredMainMem.Multiply(CleatMatch.SecMemEndDist)
                    TrimmerBeamPoint.Add(vMirroredMainMem)

                    ptsectontrans.setFrom(TrimmerBeamPoint)

                End If

                If SecEndSetout = "EnddistNonStd" Then
                    vMirroredMainMem.Multiply(-1)
                    vMirroredMainMem.Multiply(EndDistance)
                    TrimmerBeamPoint.Add(vMirroredMainMem)

                    ptsectontrans.setFrom(TrimmerBeamPoint)
                End If

                If SecEndSetout = "Clearance" Then
                    vMirroredMainMem.Multiply(Clearance)
                    ptsectontrans.Add(vMirroredMainMem)

                End If

                Plane2.CreateFromPointAndNormal(ptsectontrans, Con_MainMem.ZAxis)

                Dim ContourCutNotch1 As AstSTEELAUTOMATIONLib.BeamShortening
                ' The shortening plane is square to the outer frame's Z axis.
                ContourCutNotch1 = Sec_Beam.addBeamShortening(BeamEndM1, CType(Plane2, AstSTEELAUTOMATIONLib.IPlane))
                m_ResultObjects.Add(ContourCutNotch1)
            End If

            'Check beam end for bolt CS is correct RCZ
            'NSCR--------------------------------------
            If CleatMatch.BoltExistOnMain Then
                ' Main-member bolts, made only when the match reports them. CS_BoltPP, the
                ' cleat-side copy, gets a quarter turn about Z, then a half turn about Y for
                ' inverted non-countersunk bolts and one for each of mirrored, end 2 and
                ' AutoformOut.
                CS_BoltPP.RotateCSAroundZ(PI / 2.0)

                If BoltInvertMain = True And UseCSKBoltMain = False Then
                    CS_BoltPP.RotateCSAroundY(PI)
                End If

                If Sec_Beam.CrossSectionMirrored = True Then
                    CS_BoltPP.RotateCSAroundY(PI)
                End If

                If BeamEndM1 <> 1 Then
                    CS_BoltPP.RotateCSAroundY(PI)
                End If

                If Me.AutoFormDirection = "AutoformOut" Then
                    'CS_BoltPP placement for Fixing Bolt-head on Cleat
                    CS_BoltPP.RotateCSAroundY(PI)
                End If

                Dim RoleOfBoltPP As Role
                'Fixing Bolt using Street Set Screw Nut and Bolt
                '----------------------------------------------
                RoleOfBoltPP = ConstructionHelpers.ConstructRole(Me.BoltModelRole, AstSTEELAUTOMATIONLib.eClassType.ClassBolt, False)
                EnableBoltAttributes(RoleOfBoltPP)
                'CS_BoltPP placement
                Dim vectorbolt As DSCGEOMCOMLib.Vector3d
                vectorbolt = New DSCGEOMCOMLib.Vector3d


                ' Translation in that frame: X is the flange gauge line plus the secondary
                ' thickness, plus the pack when the secondary has a countersunk pack (not WCP),
                ' negated for inverted non-countersunk bolts. Y is -GaugeLineWeb2 + (GaugeLineWeb2
                ' - GaugeLineWeb1) / 2, that is -(GaugeLineWeb1 + GaugeLineWeb2) / 2, or -70 for
                ' 100 and 40.
                If TempUseCSKBoltSec = True And Not WCPExist Then
                    If BoltInvertMain = True And UseCSKBoltMain = False Then
                        vectorbolt.Create(-(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick + PackPlatePrec), -CleatMatch.GaugeLineWeb2 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, 0)
                    Else
                        vectorbolt.Create(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick + PackPlatePrec, -CleatMatch.GaugeLineWeb2 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, 0)
                    End If
                Else
                    If BoltInvertMain = True And UseCSKBoltMain = False Then
                        vectorbolt.Create(-(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick), -CleatMatch.GaugeLineWeb2 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, 0)
                    Else
                        vectorbolt.Create(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick, -CleatMatch.GaugeLineWeb2 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, 0)
                    End If
                End If


                CS_BoltPP.TranslateCS(vectorbolt)

                'Translation in Y here
                If SwapCleatSide = True Then
                    ' With the cleat swapped, the bolts move by minus twice the flange gauge line
                    ' minus the thickness (-73 for 35 and 3), and for a hot-rolled non-standard
                    ' cleat by -OffsetCleat in Y; inverted non-countersunk bolts take the opposite
                    ' sign.
                    If HotRolledExist = True AndAlso StandardCleat = False Then
                        vMirroredMainMem.Create(CleatMatch.CltGuageLineFlang * -2.0 - CleatMatch.SecMemThick, -OffsetCleat, 0)
                    Else
                        vMirroredMainMem.Create(CleatMatch.CltGuageLineFlang * -2.0 - CleatMatch.SecMemThick, 0, 0)
                    End If


                    If BoltInvertMain = True And UseCSKBoltMain = False Then
                        vMirroredMainMem.Multiply(-1)
                    End If


                    CS_BoltPP.TranslateCS(vMirroredMainMem)
                End If

                Dim BoltorCSKBolt As String          'if UseCSKBoltMain then BoltOrCSKBolt= CSK,else BoltOrCSKBolt= BoltType
                ' The main bolt type follows the stored UseCSKBoltMain, not the working copy.
                If UseCSKBoltMain = True Then
                    BoltorCSKBolt = "CSK"
                Else
                    BoltorCSKBolt = Me.BoltType
                End If

                ' These half turns about Y repeat the mirrored, end 2 and AutoformOut turns made
                ' before the translation. Those pairs cancel in the final orientation and only
                ' steer the translation, so the frame keeps the Z quarter turn, the invert turn
                ' and this one extra half turn.
                CS_BoltPP.RotateCSAroundY(PI)

                If Sec_Beam.CrossSectionMirrored = True Then
                    CS_BoltPP.RotateCSAroundY(PI)
                End If
                If BeamEndM1 <> 1 Then
                    CS_BoltPP.RotateCSAroundY(PI)
                End If
                If Me.AutoFormDirection = "AutoformOut" Then
                    CS_BoltPP.RotateCSAroundY(PI)
                End If

                Dim InfixBolt As AstSTEELAUTOMATIONLib.Bolt

                'Create Fixing Bolt
                If StandardCleat = True OrElse HotRolledExist = False Then
                    ' The spacing passed is the gauge-line difference (60 for 100 and 40), or
                    ' FixingBoltCentres for a non-standard cleat on a hot-rolled main member, the
                    ' same choice that sized the cleat.
                    InfixBolt = ThisJoint.CreateBoltInfinitMid(RoleOfBoltPP, BoltGrade, BoltorCSKBolt, 0, (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1), 1, 2, CleatMatch.BoltFlangeDia, CS_BoltPP)
                Else
                    InfixBolt = ThisJoint.CreateBoltInfinitMid(RoleOfBoltPP, BoltGrade, BoltorCSKBolt, 0, Me.FixingBoltCentres, 1, 2, CleatMatch.BoltFlangeDia, CS_BoltPP)
                End If

                'Return to the Main CS
                CS_BoltPP.RotateCSAroundY(PI)


                InfixBolt.BoltSet = BoltAssembly
                InfixBolt.Coating = BoltCoating
                InfixBolt.AssemblyLocation = eAssembleLocation.gAssyNone
                InfixBolt.BoltSet = BoltAssembly

                ' Tolerance 2.0 is set for the bolt's holes; ChangeHole below replaces it for the
                ' pack plates.
                InfixBolt.SetHoleTolerance(2.0, True)

                Dim ObjektHoleDia As AstSTEELAUTOMATIONLib.AstObjectsArr

                ObjektHoleDia = ThisJoint.CreateObjectsArray

                ' Hole list: the main member, then the matched or rectangular pack under the same
                ' conditions that created them, then the formed end for WCP or the cleat
                ' otherwise.
                ObjektHoleDia.Add(parentBeam)
                If TempUseCSKBoltMain = True And Not (CleatMatch.PlateName = "none") Then
                    ObjektHoleDia.Add(packPlate)
                End If
                ' create Bolt if Cleat is mounted on the MainMember
                If TempUseCSKBoltMain = True And CleatMatch.PlateName = "none" And Not TrimmerBeamType Then
                    ObjektHoleDia.Add(Plate)
                End If
                'If WCP then bolt the formed end, otherwise the cleat : WCP has no cleat
                If WCPExist = True Then
                    ObjektHoleDia.Add(m_FormBeam)
                Else
                    ObjektHoleDia.Add(Cleat1)
                End If

                'Connect Bolt to the new created Section
                InfixBolt.Connect(ObjektHoleDia, eAssembleLocation.gAssyNone)
                m_ResultObjects.Add(InfixBolt)

                'Change of the boltholediameter for new packplate
                If TempUseCSKBoltMain = True And Not (CleatMatch.PlateName = "none") Then
                    Dim ptPPhyp As AstSTEELAUTOMATIONLib.BoltHoleDefinition
                    'Hole bei PackPlate
                    ptPPhyp = ThisJoint.CreateBoltHoleParameter
                    ' The pack's hole is the matched hole diameter less the bolt diameter, for
                    ' example 15 - 12 = 3.
                    ptPPhyp.HoleTolerance = (CleatMatch.PPHoledia - CleatMatch.BoltFlangeDia)
                    InfixBolt.ChangeHole(packPlate, ptPPhyp)
                End If
                ' change of the bolt hole diameter if there is no plate and therefore no
                'hole defined.
                If TempUseCSKBoltMain = True And CleatMatch.PlateName = "none" And Not TrimmerBeamType Then
                    Dim holedefinition As AstSTEELAUTOMATIONLib.BoltHoleDefinition
                    holedefinition = ThisJoint.CreateBoltHoleParameter
                    ' The tolerance is HPlateHoleDia less the bolt: 14 with BoltFlangeDia 12 gives 2.
                    holedefinition.HoleTolerance = (HPlateHoleDia - CleatMatch.BoltFlangeDia)
                    InfixBolt.ChangeHole(Plate, holedefinition)
                End If

            End If

            ' ### END OF CreateBolts  on MainMember ###
            '*****************************************
            ' Create Bolts on the Secondary member.
            If CleatMatch.BoltExistOnSecondary = True Then
                ' Secondary side: bolts unless RCR is on, in which case the cleat is welded to the
                ' secondary instead.
                If UseRCR = False Then
                    'CS_BoltFix on the secondary beam the holes in the flange are always rotated by 90deg

                    If BoltInvertSec = True And TempUseCSKBoltSec = False Then
                        CS_BoltFix.RotateCSAroundZ(PI)
                    End If

                    ' CS_BoltFix, the earlier cleat-side copy, gets a quarter turn about Y and
                    ' then about X, after a half turn about Z for inverted non-countersunk bolts.
                    CS_BoltFix.RotateCSAroundY(PI / 2.0)
                    CS_BoltFix.RotateCSAroundX(PI / 2.0) 'heißt eigentlich Z

                    Dim BoltRole As AstSTEELAUTOMATIONLib.Role
                    BoltRole = ConstructionHelpers.ConstructRole(Me.BoltModelRole, AstSTEELAUTOMATIONLib.eClassType.ClassBolt, False)
                    EnableBoltAttributes(BoltRole)

                    'CS_BoltFix placement
                    Dim vectorbolt9 As DSCGEOMCOMLib.Vector3d
                    vectorbolt9 = New DSCGEOMCOMLib.Vector3d

                    ' Translation: X is minus the web gauge line, less the main pack thickness
                    ' when that pack exists. Y is GaugeLineWeb1 + (GaugeLineWeb2 - GaugeLineWeb1)
                    ' / 2, the middle of the bolt group (70 for 100 and 40), negated for inverted
                    ' non-countersunk bolts.
                    If TempUseCSKBoltMain = True Then
                        If BoltInvertSec = True And TempUseCSKBoltSec = False Then
                            vectorbolt9.Create(-(CleatMatch.CltGuageLineWeb + PackPlatePrec), -(CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0), 0)
                        Else
                            vectorbolt9.Create(-(CleatMatch.CltGuageLineWeb + PackPlatePrec), (CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0), 0)
                        End If
                    Else
                        If BoltInvertSec = True And TempUseCSKBoltSec = False Then
                            vectorbolt9.Create(-(CleatMatch.CltGuageLineWeb), -(CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0), 0)
                        Else
                            vectorbolt9.Create(-(CleatMatch.CltGuageLineWeb), (CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0), 0)
                        End If
                    End If

                    CS_BoltFix.TranslateCS(vectorbolt9)

                    'create bolt
                    Dim BoltorCSKBolt As String
                    ' The secondary bolt type follows the working copy, so a swapped cleat side,
                    ' which clears UseCSKBoltSec, leads to BoltType.
                    If TempUseCSKBoltSec = True And Not WCPExist Then
                        BoltorCSKBolt = "CSK"
                    Else
                        BoltorCSKBolt = Me.BoltType
                    End If

                    ' These half turns come after the translation, so they change only the final
                    ' orientation.
                    If Sec_Beam.CrossSectionMirrored = True Then
                        CS_BoltFix.RotateCSAroundY(PI)
                    End If
                    If BeamEndM1 <> 1 Then
                        CS_BoltFix.RotateCSAroundY(PI)
                    End If

                    Dim Infixbolt1 As AstSTEELAUTOMATIONLib.Bolt

                    ' The spacing here is always the gauge-line difference; FixingBoltCentres
                    ' plays no part on the secondary side.
                    Infixbolt1 = ThisJoint.CreateBoltInfinitMid(BoltRole, BoltGrade, BoltorCSKBolt, 0, (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1), 1, 2, CleatMatch.BoltFlangeDia, CS_BoltFix)


                    Infixbolt1.BoltSet = BoltAssembly
                    Infixbolt1.Coating = BoltCoating
                    Infixbolt1.AssemblyLocation = eAssembleLocation.gAssyNone
                    Infixbolt1.BoltSet = BoltAssembly

                    Infixbolt1.SetHoleTolerance(2.0, True)

                    Dim ObjektHoleDia As AstSTEELAUTOMATIONLib.AstObjectsArr

                    ObjektHoleDia = ThisJoint.CreateObjectsArray
                    ' Hole list: the secondary, the matched or rectangular secondary pack when
                    ' countersunk, then Cleat1.
                    ObjektHoleDia.Add(Sec_Beam)

                    If TempUseCSKBoltSec = True And Not (CleatMatch.PlateName = "none") Then
                        ObjektHoleDia.Add(PackPlate2)
                    End If

                    If TempUseCSKBoltSec = True And CleatMatch.PlateName = "none" And Not TrimmerBeamType Then
                        ObjektHoleDia.Add(Plate2)
                    End If

                    ObjektHoleDia.Add(Cleat1)

                    Infixbolt1.Connect(ObjektHoleDia, eAssembleLocation.gAssyNone)
                    m_ResultObjects.Add(Infixbolt1)


                    If TempUseCSKBoltSec = True And Not (CleatMatch.PlateName = "none") Then
                        Dim ptHole As AstSTEELAUTOMATIONLib.BoltHoleDefinition
                        ptHole = ThisJoint.CreateBoltHoleParameter
                        ptHole.HoleTolerance = (CleatMatch.PPHoledia - CleatMatch.BoltFlangeDia)
                        Infixbolt1.ChangeHole(PackPlate2, ptHole)
                    End If
                    ' change of the bolt hole diameter if there is no plate and therefore no
                    'hole defined.
                    If TempUseCSKBoltSec = True And CleatMatch.PlateName = "none" And Not TrimmerBeamType Then
                        Dim holedefinition As AstSTEELAUTOMATIONLib.BoltHoleDefinition
                        holedefinition = ThisJoint.CreateBoltHoleParameter
                        holedefinition.HoleTolerance = HPlateHoleDia - CleatMatch.BoltFlangeDia
                        Infixbolt1.ChangeHole(Plate2, holedefinition)
                    End If
                Else ' RCR

                    ' RCR: CS_Weld, the cleat-side copy, gets a quarter turn about Y and then
                    ' about X and is moved to the weld point.
                    CS_Weld.RotateCSAroundY(PI / 2.0)
                    CS_Weld.RotateCSAroundX(PI / 2.0)

                    Dim vec As DSCGEOMCOMLib.Vector3d
                    vec = New DSCGEOMCOMLib.Vector3d
                    Dim webDist As Double
                    ' webDist is SecMemThick, negated when the secondary is not mirrored and
                    ' negated again at end 2; for example, 3 becomes -3 at end 1 unmirrored and 3
                    ' at end 2 unmirrored.
                    webDist = CleatMatch.SecMemThick
                    If Not m_Secondary_Member.CrossSectionMirrored Then
                        webDist = webDist * -1
                    End If
                    If BeamEndM1 <> 1 Then
                        webDist = webDist * -1
                    End If
                    If TempUseCSKBoltMain = True Then
                        ' X moves back by the cleat height (plus the main pack when present), Y to
                        ' the middle of the bolt group, and Z across the web by webDist.
                        vec.Create(-(CleatMatch.CleatHeight + PackPlatePrec), CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, webDist)
                    Else
                        vec.Create(-(CleatMatch.CleatHeight), CleatMatch.GaugeLineWeb1 + (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2.0, webDist)
                    End If
                    CS_Weld.TranslateCS(vec)

                    'Create Weld between secMember and cleat
                    Dim ptWeld As DSCGEOMCOMLib.Point3d
                    ptWeld = New DSCGEOMCOMLib.Point3d
                    ptWeld.setFrom(CS_Weld.Origin)
                    Dim RoleOfWeld As Role = ConstructionHelpers.ConstructRole("Weld", AstSTEELAUTOMATIONLib.eClassType.ClassWeldPoint, True)
                    Dim WeldLastCreated As AstSTEELAUTOMATIONLib.Weld
                    ' Fillet weld of size 6, joined to the secondary and the cleat in assembly.
                    ' The upper and lower seams then take their type, shape, preparation and
                    ' thickness from the UW_ and LW_ properties, both with LW_DistFromUpper.
                    WeldLastCreated = ThisJoint.CreateWeld(RoleOfWeld, AstSTEELAUTOMATIONLib.eWeldType.fFillet, 6, CType(ptWeld, AstSTEELAUTOMATIONLib.IPoint3d), CS_Weld)
                    WeldLastCreated.AssemblyLocation = eAssembleLocation.gAssyAssm

                    WeldLastCreated.ChangeSeamType(eWeldSeam.gUpperWeld, UW_WeldType, UW_SurfaceShape, UW_WeldPreparation, UW_Thickness, LW_DistFromUpper)

                    WeldLastCreated.ChangeSeamType(eWeldSeam.gLowerWeld, LW_WeldType, LW_SurfaceShape, LW_WeldPreparation, LW_Thickness, LW_DistFromUpper)

                    ' Length, continuity and text come from the weld properties.
                    WeldLastCreated.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

                    Dim objectsArray As AstSTEELAUTOMATIONLib.AstObjectsArr
                    objectsArray = ThisJoint.CreateObjectsArray
                    objectsArray.Add(m_Secondary_Member)
                    objectsArray.Add(Cleat1)
                    WeldLastCreated.Connect(objectsArray, eAssembleLocation.gAssyAssm)

                    m_ResultObjects.Add(WeldLastCreated)

                End If
            End If

            ' Hands all results to the joint, then stores the current property values, including
            ' the flags rewritten during this run.
            ThisJoint.CreatedObjects = m_ResultObjects

            ThisJoint.SaveData(Me)

            ' Refreshes the dialogs with the values just saved.
            Dialogs.UpdateDisplays()

        Catch ex As Exception
            ' Any exception becomes CancelRuleException; unlike Query, the message is not printed.
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Sets the prompt, title and first-page bitmap identifiers, adds the four rule pages with
    ''' their title identifiers, then lets the base build the pages; failures are printed and turned
    ''' into CancelRuleException.
    ''' </summary>
    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            ApplicationPrompt = 91012
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21501
            Dialogs.Add(New SettingOutPage, 91013)
            Dialogs.Add(New PackerPage, 91032)
            Dialogs.Add(New AutoFormPage, 91024)
            Dialogs.Add(New SingleCleatPage, 83477)
            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch ex As Exception
            AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure, filling in the caption and message.
    ''' The secondary must be found as a cold-rolled section. A section-name comparison follows when
    ''' the HotRolledExist property is False and the secondary is no HIS WCP. Both members' X axes
    ''' must be perpendicular. For a cold-rolled main member without WCP, the tops must be flush.
    ''' Returns True when all checks pass.
    ''' </summary>
    Public Function Validations(ByVal MainMember As AstSTEELAUTOMATIONLib.StraightBeam, ByVal SecondaryMember As AstSTEELAUTOMATIONLib.StraightBeam, Optional ByVal HotRolledExist As Boolean = False, Optional ByVal WCPExist As Boolean = False, Optional ByRef ErrorMsgBoxCaption As String = "", Optional ByRef ErrorString As String = "") As Boolean

        ' Both names are read up front; the Substring test below needs at least four characters in
        ' each.
        Dim trimmerName As String = SecondaryMember.getProfType.getSectionName
        Dim m_Main_Name As String = MainMember.getProfType.getSectionName

        'Trimmer must be cold rolled profile
        If Not MemberAvailability(SecondaryMember) Then
            ' A secondary that MemberAvailability rejects fails first; the message puts its
            ' section name between two GUI strings.
            ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(83563)
            ErrorString = DatabaseUtilities.GetGUIString(83039) + " " + trimmerName + " " + DatabaseUtilities.GetGUIString(91014)
            Return False
        End If

        'Main Member must be equal to the Cold Roll Member
        If Not Me.HotRolledExist And Not trimmerName = "HIS WCP" Then
            ' This test reads the joint property Me.HotRolledExist, not the parameter of the same
            ' name used further down. It compares characters two to four: "ABCD" and "XBCE" pass,
            ' while "ABCD" and "ABXD" fail.
            If Not m_Main_Name.Substring(1, 3) = trimmerName.Substring(1, 3) Then
                ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
                ErrorString = DatabaseUtilities.GetGUIString(91016)
                Return False
            End If
        End If

        Dim zAxis As AstSTEELAUTOMATIONLib.ICS3d
        Dim vCSM As DSCGEOMCOMLib.Vector3d

        ' Perpendicularity is tested on the X axes of each member's end system frame.
        zAxis = MainMember.getSysCSEnd
        vCSM = CType(zAxis.XAxis, DSCGEOMCOMLib.Vector3d)

        Dim zAxis2 As AstSTEELAUTOMATIONLib.ICS3d
        Dim vCSS As DSCGEOMCOMLib.Vector3d

        zAxis2 = SecondaryMember.getSysCSEnd
        vCSS = CType(zAxis2.XAxis, DSCGEOMCOMLib.Vector3d)

        'If secondary and main member are not perpendicular
        If Not vCSM.IsPerpendicularTo(vCSS) Then
            ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
            ErrorString = DatabaseUtilities.GetGUIString(91018)
            Return False
        End If

        If Not HotRolledExist Then
            If Not WCPExist Then
                'Cold Formed member in the CS of the main member must be on the flange
                Dim vZ As DSCGEOMCOMLib.Vector3d
                Dim vZ3 As DSCGEOMCOMLib.Vector3d
                Dim CS As DSCGEOMCOMLib.CS3d

                ' For a cold-rolled main member and non-WCP secondary, the plane through the main
                ' member's top (end centre plus half its height along its Z) must contain the
                ' secondary's top point, found with the main member's Z axis and half the
                ' secondary height, within 1.0. A 200 high main and a 150 high secondary with
                ' centres at one level miss by 25 and fail.
                vZ = New DSCGEOMCOMLib.Vector3d
                vZ3 = New DSCGEOMCOMLib.Vector3d
                CS = CType(MainMember.getSysCSEnd, DSCGEOMCOMLib.CS3d)
                vZ.setFrom(CS.ZAxis)
                Dim pTCentreMember As DSCGEOMCOMLib.Point3d
                pTCentreMember = New DSCGEOMCOMLib.Point3d 'Translating point

                vZ3.setFrom(CS.ZAxis)
                pTCentreMember = GeometryHelpers.CrossSectionCentre(MainMember, AstSTEELAUTOMATIONLib.eBeamEnd.gBEnd)
                vZ3.Normalize()
                vZ3.Multiply(CDbl(MainMember.getProfType.getGeometricalData(eProfCommonData.Height)) / 2.0)
                pTCentreMember.Add(vZ3)
                Dim sPlane As DSCGEOMCOMLib.plane

                sPlane = New DSCGEOMCOMLib.plane
                sPlane.CreateFromPointAndNormal(pTCentreMember, vZ)
                Dim pTCentreTrimmerGE As DSCGEOMCOMLib.Point3d
                pTCentreTrimmerGE = New DSCGEOMCOMLib.Point3d
                'Relation Trimmer/PrimaryBeam Points into Main Member
                pTCentreTrimmerGE = GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.gBEnd)
                vZ3.setFrom(CS.ZAxis)
                vZ3.Normalize()
                vZ3.Multiply(CDbl(SecondaryMember.getProfType.getGeometricalData(eProfCommonData.Height)) / 2.0)
                pTCentreTrimmerGE.Add(vZ3)
                If Not (sPlane.PointIsOnPlaneTol(pTCentreTrimmerGE, 1.0)) Then

                    ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
                    ErrorString = DatabaseUtilities.GetGUIString(91019)
                    Return False
                End If
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Looks up the section name in column 2 of the "UK_SPT_ColdRolled_Profiles" table and returns
    ''' True only when a row is found and its column 8 holds 1; no row, or any other value, gives
    ''' False. Query and CreateObjects set HotRolledExist to the opposite of this result, and
    ''' Validations requires True for the secondary.
    ''' </summary>
    Public Function MemberAvailability(ByVal ColdRolledMember As AstSTEELAUTOMATIONLib.StraightBeam) As Boolean
        Dim sectionName As String = ColdRolledMember.getProfType.getSectionName
        Dim myOdbcTable As DSCODBCCOMLib.OdbcTable
        Dim name As String = "UK_SPT_ColdRolled_Profiles"
        myOdbcTable = New DSCODBCCOMLib.OdbcTable
        Dim index As Object
        Dim ProfType As Object
        myOdbcTable.SetCurrent((name))

        myOdbcTable.AddSearchCriteria(2, (sectionName))
        index = myOdbcTable.Search()
        ' Search returns a negative index when nothing matches.
        If index < 0 Then
            MemberAvailability = False
            Exit Function
        End If
        myOdbcTable.SetCurrentKey(index)
        ' With Option Strict off, the comparison with 1 is late-bound on whatever GetAt returns.
        ProfType = myOdbcTable.GetAt(8)

        If (ProfType = 1) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Adds a rectangular contour notch to SecMem at tempEnd, Width along CS's X and Depth along
    ''' its Y from CS's origin, with CS's Z as normal, and appends it to m_ResultObjects, which must
    ''' already exist. With Width 90 and Depth 25 the corners are (0,0), (90,0), (90,25) and (0,25)
    ''' in CS.
    ''' </summary>
    Private Sub CreateContour(ByVal SecMem As AstSTEELAUTOMATIONLib.StraightBeam, ByVal Width As Double, ByVal Depth As Double, ByVal CS As DSCGEOMCOMLib.CS3d, ByVal tempEnd As AstSTEELAUTOMATIONLib.BeamEnd)

        Dim pa As DSCGEOMCOMLib.Point3dArray
        pa = New DSCGEOMCOMLib.Point3dArray
        Dim contour1 As AstSTEELAUTOMATIONLib.BeamContourNotch
        Dim roleofNotch As Role
        Dim p1 As DSCGEOMCOMLib.Point3d
        p1 = New DSCGEOMCOMLib.Point3d
        Dim p2 As DSCGEOMCOMLib.Point3d
        p2 = New DSCGEOMCOMLib.Point3d
        Dim p3 As DSCGEOMCOMLib.Point3d
        p3 = New DSCGEOMCOMLib.Point3d
        Dim p4 As DSCGEOMCOMLib.Point3d
        p4 = New DSCGEOMCOMLib.Point3d

        p1.Create(0, 0, 0)
        p2.Create(Width, 0, 0)
        p3.Create(Width, Depth, 0)
        p4.Create(0, Depth, 0)
        ' Corners are built in local coordinates and moved to world coordinates with the frame's
        ' matrix.
        p1.TransformBy(CS.Matrix3d)
        p2.TransformBy(CS.Matrix3d)
        p3.TransformBy(CS.Matrix3d)
        p4.TransformBy(CS.Matrix3d)

        pa.Add(p1)
        pa.Add(p2)
        pa.Add(p3)
        pa.Add(p4)

        ' The notch role is named "Not_Visible".
        roleofNotch = ConstructionHelpers.ConstructRole("Not_Visible", AstSTEELAUTOMATIONLib.eClassType.ClassBeamContourNotch, False)
        contour1 = SecMem.addBeamContourNotch(roleofNotch, tempEnd, pa, CS.ZAxis)
        m_ResultObjects.Add(contour1)

    End Sub

#Region "Begin Weld 20030603"


    ''' <summary>
    ''' Sets a fixed list of attribute codes to 1 on a straight-beam role and leaves roles of any
    ''' other class unchanged; used for the matched pack plates, the formed end and the cleat.
    ''' </summary>
    Public Shared Sub EnableBeamAttributes(ByRef BeamRole As Role)

        If BeamRole.ClassType <> eClassType.ClassStraightBeam Then
            Exit Sub
        End If

        BeamRole.Attribute(eAttributeCodes.EndPreparation) = 1
        BeamRole.Attribute(eAttributeCodes.StartWeldsComplete) = 1
        BeamRole.Attribute(eAttributeCodes.EndWeldsComplete) = 1
        BeamRole.Attribute(eAttributeCodes.StartSwallowedFaceCut) = 1
        BeamRole.Attribute(eAttributeCodes.EndSwallowedFaceCut) = 1
        BeamRole.Attribute(eAttributeCodes.StartTransitionCut) = 1
        BeamRole.Attribute(eAttributeCodes.EndTransitionCut) = 1
        BeamRole.Attribute(eAttributeCodes.StartHoleBoltAssembly) = 1
        BeamRole.Attribute(eAttributeCodes.StartHoleBoltSize) = 1
        BeamRole.Attribute(eAttributeCodes.StartHoleBoltAssemblyLotNo) = 1
        BeamRole.Attribute(eAttributeCodes.EndHoleBoltAssembly) = 1
        BeamRole.Attribute(eAttributeCodes.EndHoleBoltSize) = 1
        BeamRole.Attribute(eAttributeCodes.EndHoleBoltAssemblyLotNo) = 1
        BeamRole.Attribute(eAttributeCodes.StartSealRed) = 1
        BeamRole.Attribute(eAttributeCodes.StartSealGrooved) = 1
        BeamRole.Attribute(eAttributeCodes.EndSealRed) = 1
        BeamRole.Attribute(eAttributeCodes.EndSealGrooved) = 1
        BeamRole.Attribute(eAttributeCodes.StartSealedProfile) = 1
        BeamRole.Attribute(eAttributeCodes.EndSealedProfile) = 1
        BeamRole.Attribute(eAttributeCodes.StartTransitionedProfile) = 1

    End Sub

    ''' <summary>
    ''' Sets the listed bolt attribute codes to 1 and HoleToleranceX to 0 without checking the
    ''' role's class; used for both bolt groups.
    ''' </summary>
    Public Shared Sub EnableBoltAttributes(ByRef BoltRole As Role)
        BoltRole.Attribute(eAttributeCodes.BoltAssemblyCoating) = 1
        BoltRole.Attribute(eAttributeCodes.BoltAssemblyLotNo) = 1
        BoltRole.Attribute(eAttributeCodes.BoltSize) = 1
        BoltRole.Attribute(eAttributeCodes.BoltAssemblyMaterial) = 1
        BoltRole.Attribute(eAttributeCodes.BoltThreadType) = 1
        BoltRole.Attribute(eAttributeCodes.Pattern) = 1
        BoltRole.Attribute(eAttributeCodes.BoltLength) = 1
        BoltRole.Attribute(eAttributeCodes.CapTolerance) = 1
        BoltRole.Attribute(eAttributeCodes.HoleToleranceX) = 0
    End Sub

#End Region


End Class
