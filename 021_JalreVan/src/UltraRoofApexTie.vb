' Builds the apex restraint between two roof purlins as a joint of the steel automation library.
' The class keeps its settings as joint properties, works out where each restraint row sits, and
' looks up which restraint system and brace data apply. It then creates the beams, cleats, bolts,
' holes, notches and welds. CreateObjects drives the run: it fills ExistingReferencePoints,
' m_ApexStrutData, m_BoltRole and m_NumberOfRows, then sets the shared field m_RowCount and calls
' CreateApexRestraint or CreateApexAngleStrut once per row, and each appends its objects to
' ResultObjects. SupplyProperties must register every property before an accessor is read, and
' ResultObjects must exist before the creation routines run, since CreateObjects stores it in the
' joint at the end.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ASBaseLibrary

''' <summary>
''' The ComClass attribute exposes this class to COM under the three identifiers declared below, so
''' registered clients depend on those values staying unchanged.
''' </summary>
<ComClass(UltraRoofApexTie.ClassId, UltraRoofApexTie.InterfaceId, UltraRoofApexTie.EventsId)> _
Public Class UltraRoofApexTie
	Inherits RoofApexTieBase1

	Public Const ClassId As String = "767af3b6-05b3-452f-a8a4-66963ae51d04"
	Public Const InterfaceId As String = "8dcf74b1-b709-4846-9b9b-c26a3d16329a"
	Public Const EventsId As String = "e556ee56-1adf-4b28-9de8-949620fc5132"

	'relevant objects
	Dim m_ApexTieRole As AstSTEELAUTOMATIONLib.Role
	''' <summary>
	''' The role fields are rebuilt on every run; the strut and cleat roles are reassigned per row
	''' and per side, so after a run they hold only the last role built.
	''' </summary>
	Dim m_TubularStrutRole As AstSTEELAUTOMATIONLib.Role
	Dim m_ApexStrutRole As AstSTEELAUTOMATIONLib.Role
	Dim m_ApexStrutCleatRole As AstSTEELAUTOMATIONLib.Role
	''' <summary>
	''' Built once per CreateObjects call with the "#5" suffix and shared by every bolt that
	''' CreateApexAngleStrut places, across all rows.
	''' </summary>
	Dim m_BoltRole As AstSTEELAUTOMATIONLib.Role
	'data
	Dim m_ApexStrutData As New EavesBrace

	''' <summary>
	''' Fifth spacing along the apex; only the last width band of ArrangeStandardRoofApexSystem
	''' gives it a non-zero value, and CreateObjects reads it as the last entry packed into
	''' m_SettingOut.
	''' </summary>
	Public Property SettingOut5() As Double
        Get
            SettingOut5 = Me.Item("SettingOut5").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("SettingOut5").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' "ScrewFix" sets the tie level just above the top flange in CreateApexRestraint; any other
    ''' value uses the higher hook-bolt level. For joints that already have items, CreateObjects
    ''' overwrites this from the existing geometry.
    ''' </summary>
    Public Property CladdingFixing() As String
        Get
            CladdingFixing = Me.Item("CladdingFixing").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("CladdingFixing").Value = Value
        End Set
    End Property

	''' <summary>
	''' The ApexTie* values go onto the tie and the two vertical members built in
	''' CreateApexRestraint; Commodity is written to ItemNumber only when it is non-empty, so an
	''' empty value leaves the library's item number as it is.
	''' </summary>
	Public Property ApexTieMaterial() As String
        Get
            ApexTieMaterial = Me.Item("ApexTieMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexTieMaterial").Value = Value
        End Set
    End Property

    Public Property ApexTieCoating() As String
        Get
            ApexTieCoating = Me.Item("ApexTieCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexTieCoating").Value = Value
        End Set
    End Property

    Public Property ApexTieName() As String
        Get
            ApexTieName = Me.Item("ApexTieName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexTieName").Value = Value
        End Set
    End Property

    Public Property ApexTieCommodity() As String
        Get
            ApexTieCommodity = Me.Item("ApexTieCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexTieCommodity").Value = Value
        End Set
    End Property

	Public Property ApexTieModelRoleName() As String
        Get
            ApexTieModelRoleName = Me.Item("ApexTieModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexTieModelRoleName").Value = Value
        End Set
    End Property

	Public Property ApexTiePrefix() As String
        Get
            ApexTiePrefix = Me.Item("ApexTiePrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexTiePrefix").Value = Value
        End Set
    End Property

    Public Property ApexTieOthers() As String
        Get
            ApexTieOthers = Me.Item("ApexTieOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexTieOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' TubularStrutModelRoleName gives the name of the role built near the start of CreateObjects,
    ''' which adds the "#3" suffix.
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

    Public Property TubularStrutOthers() As String
        Get
            TubularStrutOthers = Me.Item("TubularStrutOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TubularStrutOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The ApexStrut* values go onto the angle strut made by CreateApexAngleStrut; its role name
    ''' gets "#2" plus the row index, so each row has its own role.
    ''' </summary>
    Public Property ApexStrutMaterial() As String
        Get
            ApexStrutMaterial = Me.Item("ApexStrutMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutMaterial").Value = Value
        End Set
    End Property

    Public Property ApexStrutCoating() As String
        Get
            ApexStrutCoating = Me.Item("ApexStrutCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutCoating").Value = Value
        End Set
    End Property

    Public Property ApexStrutName() As String
        Get
            ApexStrutName = Me.Item("ApexStrutName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutName").Value = Value
        End Set
    End Property

    Public Property ApexStrutCommodity() As String
        Get
            ApexStrutCommodity = Me.Item("ApexStrutCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutCommodity").Value = Value
        End Set
    End Property

	Public Property ApexStrutModelRoleName() As String
        Get
            ApexStrutModelRoleName = Me.Item("ApexStrutModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutModelRoleName").Value = Value
        End Set
    End Property

    Public Property ApexStrutPrefix() As String
        Get
            ApexStrutPrefix = Me.Item("ApexStrutPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutPrefix").Value = Value
        End Set
    End Property

	Public Property ApexStrutOthers() As String
        Get
            ApexStrutOthers = Me.Item("ApexStrutOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The ApexStrutCleat* values go onto both angle cleats in CreateApexAngleStrut;
    ''' ApexStrutCleatModelRoleName also names the role of the second vertical member in
    ''' CreateApexRestraint.
    ''' </summary>
    Public Property ApexStrutCleatMaterial() As String
        Get
            ApexStrutCleatMaterial = Me.Item("ApexStrutCleatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutCleatMaterial").Value = Value
        End Set
    End Property

    Public Property ApexStrutCleatCoating() As String
        Get
            ApexStrutCleatCoating = Me.Item("ApexStrutCleatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutCleatCoating").Value = Value
        End Set
    End Property

    Public Property ApexStrutCleatName() As String
        Get
            ApexStrutCleatName = Me.Item("ApexStrutCleatName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutCleatName").Value = Value
        End Set
    End Property

    Public Property ApexStrutCleatCommodity() As String
        Get
            ApexStrutCleatCommodity = Me.Item("ApexStrutCleatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutCleatCommodity").Value = Value
        End Set
    End Property

	Public Property ApexStrutCleatModelRoleName() As String
        Get
            ApexStrutCleatModelRoleName = Me.Item("ApexStrutCleatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutCleatModelRoleName").Value = Value
        End Set
    End Property

    Public Property ApexStrutCleatOthers() As String
        Get
            ApexStrutCleatOthers = Me.Item("ApexStrutCleatOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("ApexStrutCleatOthers").Value = Value
        End Set
    End Property

	''' <summary>
	''' Sets the class identity used for prompts, defaults and templates, then registers the joint
	''' properties so the accessors above can resolve their items.
	''' </summary>
	Sub New()
        MyBase.New()
		' Version is raised to at least 11, the version given to SettingOut5 when it is
		' registered, so stored joints carry that property.
		If Me.Version < 11 Then
			Me.Version = 11
		End If

		'Localized Name
		Me.ApplicationPrompt = 80312

		'manufacturer where this company are related
		Me.ManufacturerName = "LorbeViaUltra"

		'name of defaults and template tables on Databas
		Me.DefaultsTableName = "UK2_DFT_SSLCRAccessories"
		Me.TemplateTableName = "UK2_TPT_PRIRORARoofApexTie"

		' This must run before any property accessor is used, since each accessor looks its item
		' up by name in the registered set.
		SupplyProperties()

		'When called by the interface, these do not have values
		CladdingType = ""
	End Sub

	''' <summary>
	''' Calls the base first so inherited properties exist, then adds this joint's own entries; each
	''' name must match the string used by its accessor, or Me.Item will not find it.
	''' </summary>
	Protected Overrides Sub SupplyProperties()
		MyBase.SupplyProperties()
		With JointProperties
			' SettingOut5 is the only numeric entry here, defaulting to 0.0 and carrying 11 where
			' the other entries carry 1.
			.Add("SettingOut5", 0.0, ePersistency.Required, 11, Nothing, False, False)
			.Add("CladdingFixing", "", ePersistency.Required, 1, Nothing, True, True)
			.Add("ApexTieMaterial", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexTieCoating", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexTieName", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexTieCommodity", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexTieModelRoleName", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexTiePrefix", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexTieOthers", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("TubularStrutMaterial", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("TubularStrutCoating", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("TubularStrutName", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("TubularStrutCommodity", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("TubularStrutModelRoleName", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("TubularStrutPrefix", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("TubularStrutOthers", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutMaterial", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutCoating", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutName", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutCommodity", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutModelRoleName", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutPrefix", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutOthers", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutCleatMaterial", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutCleatCoating", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutCleatName", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutCleatCommodity", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutCleatModelRoleName", "", ePersistency.Required, 1, Nothing, True, False)
			.Add("ApexStrutCleatOthers", "", ePersistency.Required, 1, Nothing, True, False)
		End With

		' Three entries, indices 0 to 2, are stored in the inherited m_RestrainedNames array.
		ReDim m_RestrainedNames(2)
		m_RestrainedNames(0) = "ULT ThreadedRod 12"
		m_RestrainedNames(1) = "ULT TubularStrut 1F"
		m_RestrainedNames(2) = "ULT PurlinTie"
	End Sub

    ''' <summary>
    ''' Runs the base selection and turns every failure into CancelRuleException, so callers see a
    ''' single cancel outcome.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        Try
            MyBase.Query(pAstUI)
        Catch caught As System.Runtime.InteropServices.COMException
            Dim s As String = caught.Message

            ' Abort, input-error and selection-cancel codes come from the user stopping the input,
            ' so they cancel without showing a message box.
            If caught.ErrorCode = ASErrorCodes.InputAbortCode _
                OrElse caught.ErrorCode = ASErrorCodes.InputErrorCode _
                OrElse caught.ErrorCode = ASErrorCodes.SelectionCancelCode Then
                Throw (New CancelRuleException)
            Else
                ' Other COM errors are shown with the text looked up for ApplicationPrompt as the
                ' title, then cancel the same way.
                MsgBox(s, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, GeneralHelpers.DatabaseUtilities.GetUPSString(Me.ApplicationPrompt))
                Throw (New CancelRuleException)
            End If
        Catch caught As System.Exception
            MsgBox(caught.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.ApplicationTitle)
            Throw (New CancelRuleException)
        End Try
    End Sub

	''' <summary>
	''' Sets the dialog title, first-page bitmap and the restraint-system page before handing over
	''' to the base, which builds the pages from Dialogs.
	''' </summary>
	Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
		Try
			Me.ApplicationPrompt = 80312
			Me.Dialogs.MainTitle = Me.ApplicationPrompt
			Me.Dialogs.FirstPageBitmap = 21001
			Me.Dialogs.Add(New UltraRoofApexTieRestraintSystemPage, 83951)

			MyBase.GetUserPages(pagesRet, pPropSheetData)
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Always reports the same feature name and returns True.
	''' </summary>
	Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
		FeatureName = "HSColdRolledJoints"
		Return True
	End Function

	''' <summary>
	''' Main build routine. The order matters: work out the spacings, pick the restraint system from
	''' the table, load the brace data, place one reference point per row, then call a creation
	''' routine per row and save ResultObjects into the joint.
	''' </summary>
	Public Overrides Sub CreateObjects()
		Try

			'call base class
			MyBase.CreateObjects()

			'ECR-415
			If CladdingType = "Restrained" Then
				' Older cladding names are mapped to the current ones before any comparison, so
				' ArrangeStandardRoofApexSystem and the table lookup only ever see "Restraining"
				' or "NonRestraining".
				CladdingType = "Restraining"
			ElseIf CladdingType = "NonRestrained" Then
				CladdingType = "NonRestraining"
			End If

			' True only when the joint has no existing items; this picks between computing
			' positions from spacings and reading them back from the existing beams.
			Dim bIsCreate As Boolean = False
			'check if should weld the element or switch on the drawing cutting plane
			If NumberOfExistingItems > 0 Then
				bIsCreate = False
			Else
				bIsCreate = True
			End If

			'create the resulting objects array
			ResultObjects = ThisJoint.CreateObjectsArray

            'create roles for strutCleat
			m_TubularStrutRole = ConstructionHelpers.ConstructRole(TubularStrutModelRoleName + "#3", AstSTEELAUTOMATIONLib.eClassType.ClassProfileSect, False)

			RoofAntiSagBase1.EnableBeamAttributes(m_TubularStrutRole)

            'create bolt role
			m_BoltRole = ConstructionHelpers.ConstructRole(BoltRoleName + "#5", AstSTEELAUTOMATIONLib.eClassType.ClassBolt, False)

			' The bolt role is shared by all bolts of all rows, unlike the beam roles, which carry
			' the row index in their names.
			RoofAntiSagBase1.EnableBoltAttributes(m_BoltRole)

			'arrange the settingOut for Standard Apex System
			Select Case ApexSystemType
				' Standard spacings are recomputed only on first creation, so on later runs the
				' stored SettingOut values are reused as they are.
				Case "Standard"
					If bIsCreate Then ArrangeStandardRoofApexSystem()
				Case "UserDefined"
					' For a user-defined system the third spacing takes the remainder, e.g.
					' RoofWidth 9000 with SettingOut1 3000 and SettingOut2 2500 gives SettingOut3
					' 3500.
					SettingOut3 = RoofWidth - SettingOut1 - SettingOut2
			End Select

			Dim tmp() As Double
			' m_SettingOut receives the positive spacings packed to the front, while tmp holds all
			' five in order.
			ReDim m_SettingOut(4)
			ReDim tmp(4)
			Dim k As Integer = 0
			If bIsCreate Then
				tmp(0) = SettingOut1
				tmp(1) = SettingOut2
                tmp(2) = SettingOut3
                tmp(3) = SettingOut4
				tmp(4) = SettingOut5
				' Zero or negative spacings are skipped, e.g. 3000, 3000, 3000, 0, 0 becomes
				' m_SettingOut 3000, 3000, 3000 with three rows counted.
				For i As Integer = 0 To 4
					If tmp(i) > 0 Then
						m_SettingOut(k) = tmp(i)
						k += 1
						m_NumberOfRows += 1
					End If
				Next i
				' One row less than the number of positive spacings: the last spacing reaches the
				' far side and gets no tie. With a counter starting at zero, three spacings give
				' two rows.
				m_NumberOfRows -= 1
			Else
				' On later runs there is one row per existing item, and its position is read from
				' that item's geometry below.
				m_NumberOfRows = NumberOfExistingItems()
			End If

			Dim CladdingTypeCriteria As String = CladdingType
			' Roofs wider than 10000 are always looked up as non-restraining, whatever
			' CladdingType holds; the standard spacings above still use CladdingType.
			If Me.RoofWidth > 10000 Then
				CladdingTypeCriteria = "NonRestraining"
			End If

			'------------------------
			'get the family of accessories
			'----------------------
			Dim Table As New DSCODBCCOMLib.OdbcTable
			' The search keys are column 1 the purlin standard key, column 2 the accessory kind,
			' column 3 the cladding criterion and column 4 a slope band.
			Table.SetCurrent("UK_SPT_CR_Accessories_Stds")

			Table.AddSearchCriteria(1, PurlinData.StandardKEY)
			Table.AddSearchCriteria(2, "Roof_Apex_Tie")
			Table.AddSearchCriteria(3, CladdingTypeCriteria)
			' Slope bands: up to 3 is band 1, up to 20 band 2, up to 30 band 3; steeper slopes add
			' no column-4 criterion, so the search is not limited by slope.
			If RoofSlope1 <= 3 Then
				Table.AddSearchCriteria(4, 1)
			ElseIf RoofSlope1 <= 20 Then
				Table.AddSearchCriteria(4, 2)
			ElseIf RoofSlope1 <= 30 Then
				Table.AddSearchCriteria(4, 3)
			End If
			Table.Search()

			'get Eaves Brace KEY
			Dim EavesBraceKEY As String
			Dim ApexRestraintType As String
			EavesBraceKEY = New String("")
			' Column 5 of the first match gives the brace key and column 9 the restraint system
			' code, which later picks the creation routine for every row.
			EavesBraceKEY = CStr(Table.GetAt(5))
			ApexRestraintType = Table.GetAt(9)
			Me.RestraintType = ApexRestraintType


			'----------------------
			'get the Eaves Brace data
			'---------------------
			m_ApexStrutData = New EavesBrace
			' The brace data needs the purlin's height, thickness and gauge lines as well as the
			' key before GetEavesBraceData can fill in the rest.
			With m_ApexStrutData
				.EavesBeamHeight = PurlinData.Height
				.EavesBeamThickness = PurlinData.Thickness
				.EavesBeamGaugeLines = PurlinData.GaugeLines
				.EavesBeamGaugeLine1 = PurlinData.GaugeLine1
				.EavesBeamGaugeLine2 = PurlinData.GaugeLine2
				.KEY = EavesBraceKEY
			End With
			RoofAntiSagBase1.GetEavesBraceData(m_ApexStrutData, "NA")

			Dim TmpDistance As Double = 0

			Dim TmpVector As New DSCGEOMCOMLib.Vector3d

			Dim TmpLineOrigin As New DSCGEOMCOMLib.Point3d
			Dim Point1Standard As New DSCGEOMCOMLib.Point3d

			'create the plane containing the web	
			Dim PlaneWeb As New DSCGEOMCOMLib.plane

			'get point on apex
			Me.ExistingReferencePoints = New DSCGEOMCOMLib.Point3dArray
			' Each point lies at the running total of spacings along SystemCS1's X axis from its
			' origin, e.g. spacings 3000 and 3000 give points at 3000 and 6000.
			If bIsCreate Then
				For i As Integer = 0 To m_NumberOfRows - 1

					TmpLineOrigin = New DSCGEOMCOMLib.Point3d

					TmpDistance += m_SettingOut(i)

					'calculate the point 1 of the line
					TmpVector.setFrom(Me.SystemCS1.XAxis)
					TmpVector.Normalize()
					TmpVector.Multiply(TmpDistance)
					TmpLineOrigin.setFrom(Me.SystemCS1.Origin)
					TmpLineOrigin.Add(TmpVector)
					TmpVector.Normalize()
					' The point is then pulled back by TieOffset, or pushed forward when mirrored:
					' with TieOffset 10, a distance of 3000 gives 2990, or 3010 when mirrored.
					TmpVector.Multiply(m_ApexStrutData.TieOffset * -1)
					If Me.MirrorApexTie Then TmpVector.Multiply(-1)
					TmpLineOrigin.Add(TmpVector)
					Me.ExistingReferencePoints.Add(TmpLineOrigin)

				Next i
			Else
				' For existing items, each item's reference axis point is projected onto the plane
				' through SystemCS1's origin with normal along its Y axis, which puts every point
				' on that plane.
				PlaneWeb.CreateFromPointAndNormal(Me.SystemCS1.Origin, Me.SystemCS1.YAxis)
				Dim StrutBeam As AstSTEELAUTOMATIONLib.StraightBeam
				For Each StrutBeam In Me.ExistingItems

					Point1Standard = New DSCGEOMCOMLib.Point3d
					' Angle struts are located by their bottom-centre axis and the other systems
					' by their neutral axis, matching the reference axes used when they were
					' created.
					If ApexRestraintType = "APEX_AS" Then
						StrutBeam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.eAxisBotCentre1, TmpLineOrigin, TmpVector)
					Else
						StrutBeam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.eAxisNC, TmpLineOrigin, TmpVector)
					End If

					Point1Standard.setFrom(TmpLineOrigin)

					'project the base origin of the HUC onto 'PlaneWeb' defined by the web
					Point1Standard.orthoProject(PlaneWeb)

					'calculate the point of the line shifting by half thickness
					TmpVector.setFrom(Me.SystemCS1.XAxis)
					TmpVector.Normalize()
					' For angle struts the X shift is -(BottomCleatThickness - 1.5); when
					' mirrored, a further shift of 2 x (SetoutDistance + BottomCleatThickness)
					' follows in the opposite direction, e.g. 6 and 20 give -4.5 then +52 when
					' BottomCleatThickness is above 1.5.
					If ApexRestraintType = "APEX_AS" Then
						TmpVector.Multiply((m_ApexStrutData.BottomCleatThickness - 1.5) * -1)
						Point1Standard.Add(TmpVector)
						If Me.MirrorApexTie Then
							TmpVector.Normalize()
							TmpVector.Multiply(-1)
							TmpVector.Multiply((m_ApexStrutData.SetoutDistance + m_ApexStrutData.BottomCleatThickness) * 2)
							Point1Standard.Add(TmpVector)
						End If
					Else
						' The point is taken into SystemCS1 local coordinates: a positive local Z
						' means the tie sits above the origin level, so hook bolts are inferred,
						' otherwise screw fixing, and CreateApexRestraint then reads this value.
						TmpLineOrigin.setFrom(Point1Standard)
						TmpLineOrigin.TransformBy(Me.SystemCS1.Matrix3d.Inverse)
						If TmpLineOrigin.z > 0 Then
							CladdingFixing = "HookBolts"
						Else
							CladdingFixing = "ScrewFix"
						End If
					End If

					Me.ExistingReferencePoints.Add(Point1Standard)
				Next
			End If
			'set start and end points for the line

			For m_RowCount = 0 To m_NumberOfRows - 1
				' m_RowCount is a field, not a local, because the creation routines read it to
				' pick their reference point and to give each role a unique name; unknown system
				' codes create nothing for that row.
				Select Case ApexRestraintType
					Case "APEX_TS"
						CreateApexRestraint(ApexRestraintType)
					Case "APEX_PT"
						CreateApexRestraint(ApexRestraintType)
					Case "APEX_TRC"
						CreateApexRestraint(ApexRestraintType)
					Case "APEX_AS"
						CreateApexAngleStrut()
				End Select
			Next

			'save the result array
			ThisJoint.CreatedObjects = ResultObjects
			' The joint keeps only what was added to ResultObjects, so any object created but not
			' added there is not tracked by the joint.
			ThisJoint.SaveData(Me)

			Me.Dialogs.UpdateDisplays()
		Catch comexc As System.Runtime.InteropServices.COMException
			' COM errors with empty text cancel without a message; every error ends as
			' CancelRuleException, as in Query.
			If comexc.Message <> "" Then
				MsgBox(comexc.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.ApplicationTitle)
			End If
			Throw (New CancelRuleException)
		Catch UserExc As System.Exception
			MsgBox(UserExc.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.ApplicationTitle)
			Throw (New CancelRuleException)
		End Try
	End Sub

	''' <summary>
	''' Builds one angle-strut row: a cleat on each purlin, fixed by bolts on first creation or by
	''' holes when items already exist, an angle strut between the cleats with two bolts at each
	''' end, and a weld joining the three members.
	''' </summary>
	Private Sub CreateApexAngleStrut()

		Dim CreationMidBeamEngineering As AstSTEELAUTOMATIONLib.StraightBeam
		Dim CreationHUCBottomCleat1 As AstSTEELAUTOMATIONLib.StraightBeam
		Dim CreationHUCBottomCleat2 As AstSTEELAUTOMATIONLib.StraightBeam
		Dim MidLineBoltObject As AstSTEELAUTOMATIONLib.Bolt
		Dim BottomBoltObject1 As AstSTEELAUTOMATIONLib.Bolt
		Dim BottomBoltObject2 As AstSTEELAUTOMATIONLib.Bolt
		Dim BottomBoltObject11 As AstSTEELAUTOMATIONLib.Bolt
		Dim BottomBoltObject21 As AstSTEELAUTOMATIONLib.Bolt
		Dim CreationHoleObject2 As AstSTEELAUTOMATIONLib.Hole
		Dim ConnectionObjects As AstSTEELAUTOMATIONLib.AstObjectsArr

		'variables to create bolts
		Dim Point1Standard As New DSCGEOMCOMLib.Point3d
		Dim PointBottomCleat11 As New DSCGEOMCOMLib.Point3d
		Dim Point1_2 As New DSCGEOMCOMLib.Point3d
		Dim Point2_2 As New DSCGEOMCOMLib.Point3d
		Dim HoleRole As AstSTEELAUTOMATIONLib.Role
		Dim Hole1 As AstSTEELAUTOMATIONLib.Hole

		'vector and point used for construction
		Dim TmpVector As New DSCGEOMCOMLib.Vector3d
		Dim TmpPoint As New DSCGEOMCOMLib.Point3d
		Dim TmpPlane As New DSCGEOMCOMLib.plane

		' Mirror sign applied to the X offsets below; mirroring also swaps cleat end order and
		' changes bolt orientation.
		Dim t As Integer = 1
		If Me.MirrorApexTie Then t = -1
		'get apex point
		Point1Standard.setFrom(Me.SystemCS1.Origin)
		TmpVector.setFrom(Me.SystemCS1.XAxis)
		' Projecting the origin onto a plane normal to X through the row point keeps the origin's
		' Y and Z but takes the row point's X position.
		TmpPlane.CreateFromPointAndNormal(Me.ExistingReferencePoints.Item(m_RowCount), TmpVector)
		Point1Standard.orthoProject(TmpPlane)

		'go down on the apex
		TmpVector.setFrom(Me.SystemCS1.ZAxis)
		TmpVector.Normalize()
		' Moves to midway between the two gauge lines, measured from half the purlin height, e.g.
		' height 170, GaugeLine1 40, GaugeLine2 60 gives 40 + 30 - 85 = -15 along Z.
		TmpVector.Multiply(PurlinData.GaugeLine1 + (PurlinData.GaugeLine2 / 2) - (PurlinData.Height / 2))
		Point1Standard.Add(TmpVector)

		'got to the back of the angle
		Point1_2.setFrom(Point1Standard)
		TmpVector.setFrom(Me.SystemCS1.ZAxis)
		TmpVector.Normalize()
		' Point1_2 keeps this level for the strut line; the cleat is centred on it, running from
		' +BottomCleatLength/2 to -BottomCleatLength/2, e.g. +70 to -70 for length 140.
		TmpVector.Multiply(m_ApexStrutData.BottomCleatLength / 2)
		Point1Standard.Add(TmpVector)

		PointBottomCleat11.setFrom(Point1Standard)
		' The vector holds +BottomCleatLength/2, so multiplying by -2 gives -BottomCleatLength and
		' puts the second end on the opposite side.
		TmpVector.Multiply(-2)
		PointBottomCleat11.Add(TmpVector)

		'create the coordinate system for creation mid-God
		'-------------------------------------------
		Dim CreationSystemCs3d As New DSCGEOMCOMLib.CS3d

		'transform the CS3d in local syst
		CreationSystemCs3d.setFrom(Me.SystemCS1)
		CreationSystemCs3d.RotateCSAroundY(Math.PI / 2)
		CreationSystemCs3d.RotateCSAroundX(-(Math.PI / 2))

		'create role for mid half god engineering
		m_ApexStrutCleatRole = ConstructionHelpers.ConstructRole(ApexStrutCleatModelRoleName + "#4" & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.ClassProfileSect, False)

		RoofAntiSagBase1.EnableBeamAttributes(m_ApexStrutCleatRole)

		'create the mid half HUC and create the HUC for base under mid god
		If MirrorApexTie Then
			' When mirrored the end points are swapped, which flips the cleat's direction and so
			' the side its legs face.
			CreationMidBeamEngineering = ThisJoint.CreateStraightBeam(m_ApexStrutData.BottomCleatClassName, m_ApexStrutData.BottomCleatSectionName, m_ApexStrutCleatRole, PointBottomCleat11, Point1Standard, CreationSystemCs3d)
		Else
			CreationMidBeamEngineering = ThisJoint.CreateStraightBeam(m_ApexStrutData.BottomCleatClassName, m_ApexStrutData.BottomCleatSectionName, m_ApexStrutCleatRole, Point1Standard, PointBottomCleat11, CreationSystemCs3d)
		End If
		CreationMidBeamEngineering.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.eAxisBotCentre1
		CreationMidBeamEngineering.Material = ApexStrutCleatMaterial
		CreationMidBeamEngineering.Coating = ApexStrutCleatCoating
		CreationMidBeamEngineering.Denotation = ApexStrutCleatName
		CreationMidBeamEngineering.Note = ApexStrutCleatOthers
		' ItemNumber is set only when a commodity is given.
		If ApexStrutCleatCommodity <> "" Then
			CreationMidBeamEngineering.ItemNumber = ApexStrutCleatCommodity
		End If
		ResultObjects.Add(CType(CreationMidBeamEngineering, AstSTEELAUTOMATIONLib.IAstObject))

		' When items already exist, a rectangular hole pattern is cut in the cleat instead of
		' bolting it to the purlin; the bolt branch below connects the cleat to Purlin1.
		If NumberOfExistingItems > 0 Then
			CreationSystemCs3d.setFrom(Me.SystemCS1)
			TmpPoint.setFrom(Point1Standard)
			TmpVector.setFrom(CreationSystemCs3d.ZAxis)
			TmpVector.Normalize()
			' Point1Standard is +BottomCleatLength/2 above the gauge midpoint, so
			' -BottomCleatLength/2 brings the pattern back to that midpoint.
			TmpVector.Multiply(m_ApexStrutData.BottomCleatLength / -2)
			TmpPoint.Add(TmpVector)

			TmpVector.setFrom(CreationSystemCs3d.XAxis)
			TmpVector.Normalize()
			' The hole pattern is offset by (SetoutDistance + BottomCleatThickness) times the
			' mirror sign, e.g. 20 + 6 = 26 along X or -26 when mirrored.
			TmpVector.Multiply((m_ApexStrutData.SetoutDistance + m_ApexStrutData.BottomCleatThickness) * t)
			TmpPoint.Add(TmpVector)
			CreationSystemCs3d.Origin = TmpPoint
			CreationSystemCs3d.RotateCSAroundX(Math.PI / 2)

			'create hole to accomodate plate fix
			HoleRole = ThisJoint.CreateRole("Hole#1")

			' The hole diameter is the web bolt diameter plus 2, and the pattern uses GaugeLine2
			' spacing with one entry per eaves-beam gauge line.
			Hole1 = CreationMidBeamEngineering.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.RECTANGULAR_HOLE, AstSTEELAUTOMATIONLib.ePatternArranger.RECTANGULAR_ARRANGER, m_ApexStrutData.WebBoltsDiameter + 2, CType(0, AstSTEELAUTOMATIONLib.eBeamEnd), CreationSystemCs3d)
			Hole1.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, CInt(m_ApexStrutData.EavesBeamGaugeLines))
			ResultObjects.Add(CType(Hole1, AstSTEELAUTOMATIONLib.IAstObject))
		Else
			'get coordinate system for bolt to connect cleat angle to apex tie plate
			CreationSystemCs3d.setFrom(Me.SystemCS1)
			TmpPoint.setFrom(Point1Standard)

			TmpVector.setFrom(CreationSystemCs3d.ZAxis)
			TmpVector.Normalize()
			TmpVector.Multiply(m_ApexStrutData.BottomCleatLength / -2)
			TmpPoint.Add(TmpVector)

			TmpVector.setFrom(CreationSystemCs3d.XAxis)
			TmpVector.Normalize()
			' New bolts sit TieOffset along X, times the mirror sign, instead of the setout offset
			' used for holes.
			TmpVector.Multiply(m_ApexStrutData.TieOffset * t)
			TmpPoint.Add(TmpVector)

			CreationSystemCs3d.Origin = TmpPoint
			CreationSystemCs3d.RotateCSAroundX(Math.PI / 2)
			' One bolt row, spaced by GaugeLine2, with as many bolts as the eaves beam has gauge
			' lines, using the web bolt diameter.
			MidLineBoltObject = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, 0, PurlinData.GaugeLine2, 1, m_ApexStrutData.EavesBeamGaugeLines, m_ApexStrutData.WebBoltsDiameter, CreationSystemCs3d)
			MidLineBoltObject.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK

			MidLineBoltObject.BoltSet = BoltAssembly
			MidLineBoltObject.SetHoleTolerance(2.0#, True)

			'connect bolt to tube and plate
			ConnectionObjects = ThisJoint.CreateObjectsArray()
			ConnectionObjects.Add(CType(CreationMidBeamEngineering, AstSTEELAUTOMATIONLib.IAstObject))
			ConnectionObjects.Add(CType(Purlin1, AstSTEELAUTOMATIONLib.IAstObject))
			' The bolt clamps the cleat to Purlin1 and is assembled on the back of the first part.
			MidLineBoltObject.Connect(ConnectionObjects, AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK)
			ResultObjects.Add(CType(MidLineBoltObject, AstSTEELAUTOMATIONLib.IAstObject))
		End If

		'create the coordinate system for creation base piece
		'----------------------------------------------
		'get base point
		PointBottomCleat11.setFrom(Me.SystemCS2.Origin)
		TmpVector.setFrom(Me.SystemCS2.XAxis)
		' Second side: the same construction from SystemCS2, so the row's X position is found on
		' the other purlin.
		TmpPlane.CreateFromPointAndNormal(Me.ExistingReferencePoints.Item(m_RowCount), TmpVector)
		PointBottomCleat11.orthoProject(TmpPlane)

		'go down on the apex
		TmpVector.setFrom(Me.SystemCS2.ZAxis)
		TmpVector.Normalize()
		TmpVector.Multiply(PurlinData.GaugeLine1 + (PurlinData.GaugeLine2 / 2) - (PurlinData.Height / 2))
		PointBottomCleat11.Add(TmpVector)

		'got to the back of the angle
		Point2_2.setFrom(PointBottomCleat11)
		TmpVector.setFrom(Me.SystemCS2.ZAxis)
		TmpVector.Normalize()
		TmpVector.Multiply(m_ApexStrutData.BottomCleatLength / 2)
		PointBottomCleat11.Add(TmpVector)
		' Point1Standard is reused for this side's upper cleat end, so the values from the first
		' side are no longer available after this.
		TmpVector.Multiply(-2)
		Point1Standard.setFrom(PointBottomCleat11)
		PointBottomCleat11.Add(TmpVector)

		'create the coordinate system for creation mid-God
		'-------------------------------------------
		CreationSystemCs3d.setFrom(Me.SystemCS2)
		'transform the CS3d in local syst
		CreationSystemCs3d.RotateCSAroundZ(Math.PI)
		' The extra half-turn about Z, compared with the first side, makes this cleat face back
		' toward the first one.
		CreationSystemCs3d.RotateCSAroundY(Math.PI / 2)
		CreationSystemCs3d.RotateCSAroundX(Math.PI / 2)

		'create role for mid half god engineering
		m_ApexStrutCleatRole = ConstructionHelpers.ConstructRole(ApexStrutCleatModelRoleName + "#14" & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.ClassProfileSect, False)
		RoofAntiSagBase1.EnableBeamAttributes(m_ApexStrutCleatRole)

		'create the mid half HUC and create the HUC for base under mid god
		If MirrorApexTie Then
			' End order is the reverse of the first side's for the same mirror state, so the two
			' cleats mirror each other.
			CreationHUCBottomCleat2 = ThisJoint.CreateStraightBeam(m_ApexStrutData.BottomCleatClassName, m_ApexStrutData.BottomCleatSectionName, m_ApexStrutCleatRole, Point1Standard, PointBottomCleat11, CreationSystemCs3d)
		Else
			CreationHUCBottomCleat2 = ThisJoint.CreateStraightBeam(m_ApexStrutData.BottomCleatClassName, m_ApexStrutData.BottomCleatSectionName, m_ApexStrutCleatRole, PointBottomCleat11, Point1Standard, CreationSystemCs3d)
		End If
		CreationHUCBottomCleat2.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.eAxisBotCentre1
		CreationHUCBottomCleat2.Material = ApexStrutCleatMaterial
		CreationHUCBottomCleat2.Coating = ApexStrutCleatCoating
		CreationHUCBottomCleat2.Denotation = ApexStrutCleatName
		CreationHUCBottomCleat2.Note = ApexStrutCleatOthers
		If ApexStrutCleatCommodity <> "" Then
			CreationHUCBottomCleat2.ItemNumber = ApexStrutCleatCommodity
		End If
		ResultObjects.Add(CType(CreationHUCBottomCleat2, AstSTEELAUTOMATIONLib.IAstObject))

		If NumberOfExistingItems > 0 Then
			CreationSystemCs3d.setFrom(Me.SystemCS2)
			TmpPoint.setFrom(Point1Standard)
			TmpVector.setFrom(CreationSystemCs3d.ZAxis)
			TmpVector.Normalize()
			TmpVector.Multiply(m_ApexStrutData.BottomCleatLength / -2)
			TmpPoint.Add(TmpVector)

			TmpVector.setFrom(CreationSystemCs3d.XAxis)
			TmpVector.Normalize()
			' The offset sign is reversed relative to the first side, so both hole patterns move
			' in opposite X directions.
			TmpVector.Multiply((m_ApexStrutData.SetoutDistance + m_ApexStrutData.BottomCleatThickness) * -1 * t)
			TmpPoint.Add(TmpVector)
			CreationSystemCs3d.Origin = TmpPoint
			CreationSystemCs3d.RotateCSAroundX(Math.PI / 2)

			'create hole to accomodate plate fix
			HoleRole = ThisJoint.CreateRole("Hole#1")

			Hole1 = CreationHUCBottomCleat2.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.RECTANGULAR_HOLE, AstSTEELAUTOMATIONLib.ePatternArranger.RECTANGULAR_ARRANGER, m_ApexStrutData.WebBoltsDiameter + 2, CType(0, AstSTEELAUTOMATIONLib.eBeamEnd), CreationSystemCs3d)
			Hole1.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, CInt(m_ApexStrutData.EavesBeamGaugeLines))
			ResultObjects.Add(CType(Hole1, AstSTEELAUTOMATIONLib.IAstObject))
		Else
			'get coordinate system for bolt to connect cleat angle to apex tie plate
			CreationSystemCs3d.setFrom(Me.SystemCS2)
			TmpPoint.setFrom(Point1Standard)

			TmpVector.setFrom(CreationSystemCs3d.ZAxis)
			TmpVector.Normalize()
			TmpVector.Multiply(m_ApexStrutData.BottomCleatLength / -2)
			TmpPoint.Add(TmpVector)

			TmpVector.setFrom(CreationSystemCs3d.XAxis)
			TmpVector.Normalize()
			' For bolts the TieOffset is negated as well, giving the opposite-hand position from
			' the first side.
			TmpVector.Multiply(m_ApexStrutData.TieOffset * -1 * t)
			TmpPoint.Add(TmpVector)

			CreationSystemCs3d.Origin = TmpPoint
			CreationSystemCs3d.RotateCSAroundX(Math.PI / 2)
			MidLineBoltObject = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, 0, PurlinData.GaugeLine2, 1, m_ApexStrutData.EavesBeamGaugeLines, m_ApexStrutData.WebBoltsDiameter, CreationSystemCs3d)
			MidLineBoltObject.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK

			MidLineBoltObject.BoltSet = BoltAssembly
			MidLineBoltObject.SetHoleTolerance(2.0#, True)

			'connect bolt to tube and plate
			ConnectionObjects = ThisJoint.CreateObjectsArray()
			ConnectionObjects.Add(CType(CreationHUCBottomCleat2, AstSTEELAUTOMATIONLib.IAstObject))
			' This side's bolt clamps the second cleat to Purlin2.
			ConnectionObjects.Add(CType(Purlin2, AstSTEELAUTOMATIONLib.IAstObject))
			MidLineBoltObject.Connect(ConnectionObjects, AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK)
			ResultObjects.Add(CType(MidLineBoltObject, AstSTEELAUTOMATIONLib.IAstObject))
		End If

		'use the mid-HUC length to draw the line for the base angle strut
		TmpVector.setFrom(Me.SystemCS1.ZAxis)
		TmpVector.Normalize()
		' Both strut ends are raised along their own side's Z axis by BottomCleatLength/2 minus
		' WebBendDistance, e.g. 70 - 15 = 55.
		TmpVector.Multiply((m_ApexStrutData.BottomCleatLength / 2) - (m_ApexStrutData.WebBendDistance))
		Point1_2.Add(TmpVector)
		TmpVector.setFrom(Me.SystemCS2.ZAxis)
		TmpVector.Normalize()
		TmpVector.Multiply((m_ApexStrutData.BottomCleatLength / 2) - (m_ApexStrutData.WebBendDistance))
		Point2_2.Add(TmpVector)

		'use the profile width to determine the point where staddle-God to dead loaded to top flange
		Dim TmpDistance As Double = CType(CreationMidBeamEngineering.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.eAngleWidth), Double)
		'-----------------create the coordinate for the bottom mid-HUC
		'calculate the lines for the mid-HUC
		TmpVector.setFrom(Me.SystemCS1.XAxis)
		' The strut is moved across by the cleat's angle width times the mirror sign, using
		' SystemCS1's X axis for both ends so the line stays parallel.
		TmpVector.Normalize()
		TmpVector.Multiply(TmpDistance * t)
		Point1_2.Add(TmpVector)
		Point2_2.Add(TmpVector)

		TmpVector.setFrom(Me.SystemCS1.YAxis)
		TmpVector.Normalize()
		' Each end is offset by BottomPointOffset along its own side's Y axis.
		TmpVector.Multiply(m_ApexStrutData.BottomPointOffset)
		Point1_2.Add(TmpVector)
		TmpVector.setFrom(Me.SystemCS2.YAxis)
		TmpVector.Normalize()
		TmpVector.Multiply(m_ApexStrutData.BottomPointOffset)
		Point2_2.Add(TmpVector)

		Dim StartPoint As New DSCGEOMCOMLib.Point3d
		Dim EndPoint As New DSCGEOMCOMLib.Point3d
		' StartPoint and EndPoint record the positions before the extension below; the end holes
		' and bolts are placed at these positions.
		StartPoint.setFrom(Point1_2)
		EndPoint.setFrom(Point2_2)
		Dim TmpToEdge As New DSCGEOMCOMLib.Vector3d
		TmpVector = Point2_2.Subtract(Point1_2)
		'trim the angle by the end distance
		TmpVector.Normalize()
		' Each end moves outward by BottomEndDistance along the strut line, e.g. ends 4000 apart
		' with 25 become 4050 apart.
		TmpVector.Multiply(m_ApexStrutData.BottomEndDistance)
		Point2_2.Add(TmpVector)
		TmpVector.Multiply(-1)
		Point1_2.Add(TmpVector)
		'set the start point of the beam at -10 on the x axes of the mid element
		TmpToEdge.setFrom(Me.SystemCS1.ZAxis)
		' SystemCS1's Z is projected onto a plane normal to the strut line, giving a direction
		' square to the strut; both ends shift by -TieOffset along it.
		TmpPlane.CreateFromPointAndNormal(Me.SystemCS1.Origin, TmpVector)
		TmpToEdge.Project(TmpPlane)
		TmpToEdge.Normalize()
		TmpToEdge.Multiply(-m_ApexStrutData.TieOffset)

		Point1_2.Add(TmpToEdge)
		Point2_2.Add(TmpToEdge)

		' When mirrored the strut's section is rotated a further quarter-turn about X.
		CreationSystemCs3d.setFrom(Me.SystemCS1)
		CreationSystemCs3d.RotateCSAroundZ(Math.PI / 2)
		If MirrorApexTie Then
			CreationSystemCs3d.RotateCSAroundX(-(Math.PI / 2))
		End If

		'create role for  half god engineering
		m_ApexStrutRole = ConstructionHelpers.ConstructRole(ApexStrutModelRoleName + "#2" & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.ClassProfileSect, False)
		RoofAntiSagBase1.EnableBeamAttributes(m_ApexStrutRole)
        ' The strut uses the tie section from the brace data with its bottom-centre axis, the same
        ' axis the existing-item branch of CreateObjects reads back.
        CreationHUCBottomCleat1 = ThisJoint.CreateStraightBeam(m_ApexStrutData.TieClassName, m_ApexStrutData.TieSectionName, m_ApexStrutRole, Point1_2, Point2_2, CreationSystemCs3d)
        CreationHUCBottomCleat1.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.eAxisBotCentre1


        CreationHUCBottomCleat1.Material = ApexStrutMaterial
        CreationHUCBottomCleat1.Coating = ApexStrutCoating
        CreationHUCBottomCleat1.Denotation = ApexStrutName
        CreationHUCBottomCleat1.Note = ApexStrutOthers
        If ApexStrutCommodity <> "" Then
            CreationHUCBottomCleat1.ItemNumber = ApexStrutCommodity
        End If
        ' Only the strut is marked as a main part with a prefix and assembly, so the cleats and
        ' bolts group under it.
        CreationHUCBottomCleat1.IsMainPart = True
        CreationHUCBottomCleat1.MainPartPrefix = ApexStrutPrefix
        CreationHUCBottomCleat1.Assembly = LotOrPhase
        ResultObjects.Add(CType(CreationHUCBottomCleat1, AstSTEELAUTOMATIONLib.IAstObject))

		'holes for bottom
		'hole
		CreationSystemCs3d.setFrom(Me.SystemCS1)
		CreationSystemCs3d.RotateCSAroundY(Math.PI / 2)

		CreationSystemCs3d.Origin = StartPoint
		HoleRole = ThisJoint.CreateRole("Hole")

		' An oblong hole in the first cleat at the strut's start point, circular arranger with
		' radius BottomHolesPitch and one hole.
		Hole1 = CreationMidBeamEngineering.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.OBLONG_HOLE, AstSTEELAUTOMATIONLib.ePatternArranger.CIRCULAR_ARRANGER, m_ApexStrutData.BottomBoltsDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.END1, CreationSystemCs3d)
		Hole1.SetCircularArrangerInfo(m_ApexStrutData.BottomHolesPitch, 1)
		' The slot length is one 4.5th of the circle circumference plus the bolt diameter plus 2,
		' e.g. pitch 40 and diameter 12 give 251.33 / 4.5 + 14 = 69.85.
		Hole1.SetHoleSlotLength(((m_ApexStrutData.BottomHolesPitch * Math.PI * 2) / 4.5) + m_ApexStrutData.BottomBoltsDiameter + 2)
		ResultObjects.Add(CType(Hole1, AstSTEELAUTOMATIONLib.IAstObject))

		'bolt
		CreationSystemCs3d.setFrom(CreationHUCBottomCleat1.getSysCSMid)
		' The bolt frame starts from the strut's mid frame and is turned so the bolt axis goes
		' through the strut and cleat; mirroring needs a different turn sequence.
		CreationSystemCs3d.RotateCSAroundX(Math.PI / 2)
		If MirrorApexTie Then
			CreationSystemCs3d.RotateCSAroundX((Math.PI / 2))
			CreationSystemCs3d.RotateCSAroundY(Math.PI)
		Else
			CreationSystemCs3d.RotateCSAroundX(Math.PI)
		End If
		TmpPoint.setFrom(StartPoint)
		CreationSystemCs3d.Origin = TmpPoint
		' First end bolt at StartPoint, clamping the first cleat to the strut.
		BottomBoltObject1 = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, m_ApexStrutData.BottomHolesPitch, 0, 1, 1, m_ApexStrutData.BottomBoltsDiameter, CreationSystemCs3d)
		BottomBoltObject1.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK

		BottomBoltObject1.BoltSet = BoltAssembly
		BottomBoltObject1.SetHoleTolerance(2.0#, True)

		'connect bolt to mid-HUC
		ConnectionObjects = ThisJoint.CreateObjectsArray()
		ConnectionObjects.Add(CType(CreationMidBeamEngineering, AstSTEELAUTOMATIONLib.IAstObject))
		ConnectionObjects.Add(CType(CreationHUCBottomCleat1, AstSTEELAUTOMATIONLib.IAstObject))
		BottomBoltObject1.Connect(ConnectionObjects, AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK)
		ResultObjects.Add(CType(BottomBoltObject1, AstSTEELAUTOMATIONLib.IAstObject))


		'bolt
		TmpVector.setFrom(CreationSystemCs3d.XAxis)
		TmpVector.Normalize()
		' The second bolt sits one BottomHolesPitch further along the frame's X axis, in the
		' opposite direction when mirrored.
		If MirrorApexTie Then
			TmpVector.Multiply(m_ApexStrutData.BottomHolesPitch)
		Else
			TmpVector.Multiply(m_ApexStrutData.BottomHolesPitch * -1)
		End If
		TmpPoint.Add(TmpVector)
		CreationSystemCs3d.Origin = TmpPoint
		BottomBoltObject2 = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, m_ApexStrutData.BottomHolesPitch, 0, 1, 1, m_ApexStrutData.BottomBoltsDiameter, CreationSystemCs3d)
		BottomBoltObject2.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK

		BottomBoltObject2.BoltSet = BoltAssembly
		BottomBoltObject2.SetHoleTolerance(2.0#, True)
		' This bolt holds only the strut, so its grip is lengthened by the cleat thickness to
		' match the bolt beside it.
		BottomBoltObject2.BindingLengthAddition = m_ApexStrutData.BottomCleatThickness

		'connect bolt to mid-HUC
		ConnectionObjects = ThisJoint.CreateObjectsArray()
		ConnectionObjects.Add(CType(CreationHUCBottomCleat1, AstSTEELAUTOMATIONLib.IAstObject))
		BottomBoltObject2.Connect(ConnectionObjects, AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK)
		ResultObjects.Add(CType(BottomBoltObject2, AstSTEELAUTOMATIONLib.IAstObject))

		'--------------------------------------------------
		'--------------Base Part Bolts
		'----------------------------------------------------

		'create the coordinate system for bolts
		'-----------------------------------------------------
		CreationSystemCs3d.setFrom(Me.SystemCS2)
		' Same hole construction on the second cleat at EndPoint, reusing the same hole role.
		CreationSystemCs3d.RotateCSAroundY(Math.PI / 2)

		'create the hole
		CreationSystemCs3d.Origin = EndPoint

		CreationHoleObject2 = CreationHUCBottomCleat2.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.OBLONG_HOLE, AstSTEELAUTOMATIONLib.ePatternArranger.CIRCULAR_ARRANGER, m_ApexStrutData.BottomBoltsDiameter + 2, AstSTEELAUTOMATIONLib.eBeamEnd.END1, CreationSystemCs3d)
		CreationHoleObject2.SetCircularArrangerInfo(m_ApexStrutData.BottomHolesPitch, 1)
		CreationHoleObject2.SetHoleSlotLength(((m_ApexStrutData.BottomHolesPitch * Math.PI * 2) / 4.5) + m_ApexStrutData.BottomBoltsDiameter + 2)
		ResultObjects.Add(CType(CreationHoleObject2, AstSTEELAUTOMATIONLib.IAstObject))

		'bolt
		CreationSystemCs3d.setFrom(CreationHUCBottomCleat1.getSysCSMid)
		CreationSystemCs3d.RotateCSAroundX(Math.PI / 2)
		If MirrorApexTie Then
			CreationSystemCs3d.RotateCSAroundX((Math.PI / 2))
			CreationSystemCs3d.RotateCSAroundY(Math.PI)
		Else
			CreationSystemCs3d.RotateCSAroundX(Math.PI)
		End If
		TmpPoint.setFrom(EndPoint)
		CreationSystemCs3d.Origin = TmpPoint
		' First bolt at the far end, clamping the second cleat to the strut.
		BottomBoltObject11 = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, m_ApexStrutData.BottomHolesPitch, 0, 1, 1, m_ApexStrutData.BottomBoltsDiameter, CreationSystemCs3d)
		BottomBoltObject11.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK

		BottomBoltObject11.BoltSet = BoltAssembly
		BottomBoltObject11.SetHoleTolerance(2.0#, True)

		'connect bolt to mid-HUC
		ConnectionObjects = ThisJoint.CreateObjectsArray()
		ConnectionObjects.Add(CType(CreationHUCBottomCleat2, AstSTEELAUTOMATIONLib.IAstObject))
		ConnectionObjects.Add(CType(CreationHUCBottomCleat1, AstSTEELAUTOMATIONLib.IAstObject))
		BottomBoltObject11.Connect(ConnectionObjects, AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK)
		ResultObjects.Add(CType(BottomBoltObject11, AstSTEELAUTOMATIONLib.IAstObject))


		'bolt
		TmpVector.setFrom(CreationSystemCs3d.XAxis)
		TmpVector.Normalize()
		' The pitch direction is the reverse of the near end's, so each pair grows away from the
		' cleat in a consistent way.
		If MirrorApexTie Then
			TmpVector.Multiply(m_ApexStrutData.BottomHolesPitch * -1)
		Else
			TmpVector.Multiply(m_ApexStrutData.BottomHolesPitch)
		End If
		TmpPoint.Add(TmpVector)
		CreationSystemCs3d.Origin = TmpPoint
		BottomBoltObject21 = ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, m_ApexStrutData.BottomHolesPitch, 0, 1, 1, m_ApexStrutData.BottomBoltsDiameter, CreationSystemCs3d)
		BottomBoltObject21.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK

		BottomBoltObject21.BoltSet = BoltAssembly
		BottomBoltObject21.SetHoleTolerance(2.0#, True)
		BottomBoltObject21.BindingLengthAddition = m_ApexStrutData.BottomCleatThickness

		'connect bolt to mid-HUC
		ConnectionObjects = ThisJoint.CreateObjectsArray()
		ConnectionObjects.Add(CType(CreationHUCBottomCleat1, AstSTEELAUTOMATIONLib.IAstObject))
		BottomBoltObject21.Connect(ConnectionObjects, AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART1_BACK)
		ResultObjects.Add(CType(BottomBoltObject21, AstSTEELAUTOMATIONLib.IAstObject))

		'-----------------------
		'plate fix to tie web

		Dim PostStart As New DSCGEOMCOMLib.Point3d
		' The weld starts at the strut's adjusted start point and joins both cleats and the strut
		' in one group.
		PostStart.setFrom(Point1_2)
		Dim tmpGroup As AstSTEELAUTOMATIONLib.AstObjectsArr
        tmpGroup = ThisJoint.CreateObjectsArray
        tmpGroup.Add(CType(CreationMidBeamEngineering, AstSTEELAUTOMATIONLib.IAstObject))
        tmpGroup.Add(CType(CreationHUCBottomCleat2, AstSTEELAUTOMATIONLib.IAstObject))
        tmpGroup.Add(CType(CreationHUCBottomCleat1, AstSTEELAUTOMATIONLib.IAstObject))
        Dim Weld As AstSTEELAUTOMATIONLib.Weld
        ' The weld frame is the last bolt frame, so moving or removing the bolt steps above
        ' changes the weld's orientation.
        Weld = ThisJoint.CreateWeld(m_WeldRole, CType(Me.UpperWeldType, AstSTEELAUTOMATIONLib.eWeldType), Me.UpperWeldSize, PostStart, CreationSystemCs3d)
        Weld.AssemblyLocation = 1 'AssembleOnPart2
        ' Seam 0 uses the upper settings and seam 1 the lower ones; both pass LowerWeldUpperDist
        ' as the last value.
        Weld.ChangeSeamType(0, CType(Me.UpperWeldType, AstSTEELAUTOMATIONLib.eWeldType), CType(Me.UpperWeldShape, AstSTEELAUTOMATIONLib.eWeldSurface), CType(Me.UpperWeldPreparation, AstSTEELAUTOMATIONLib.eWeldSeamExecType), Me.UpperWeldSize, Me.LowerWeldUpperDist)
        Weld.ChangeSeamType(1, CType(Me.LowerWeldType, AstSTEELAUTOMATIONLib.eWeldType), CType(Me.LowerWeldShape, AstSTEELAUTOMATIONLib.eWeldSurface), CType(Me.LowerWeldPreparation, AstSTEELAUTOMATIONLib.eWeldSeamExecType), Me.LowerWeldSize, Me.LowerWeldUpperDist)
        Weld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        Weld.Connect(tmpGroup, AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART2)
        ResultObjects.Add(CType(Weld, AstSTEELAUTOMATIONLib.IAstObject))

    End Sub

	''' <summary>
	''' Builds one tie row for the TS, PT and TRC systems: finds the tie level on each purlin, adds
	''' a vertical member at each end for TRC, creates the tie, trims or notches its ends, and on
	''' first creation cuts matching holes in both purlins.
	''' </summary>
	Private Sub CreateApexRestraint(ByVal strutType As String)

		Dim ApexTieTRCObject1 As AstSTEELAUTOMATIONLib.StraightBeam
		Dim ApexTieTRCObject2 As AstSTEELAUTOMATIONLib.StraightBeam
		Dim ApexTieObject1 As AstSTEELAUTOMATIONLib.StraightBeam
		Dim Point11 As New DSCGEOMCOMLib.Point3d
		Dim Point12 As New DSCGEOMCOMLib.Point3d
		Dim Point21 As New DSCGEOMCOMLib.Point3d
		Dim Point22 As New DSCGEOMCOMLib.Point3d
		Dim CreationCS3d As DSCGEOMCOMLib.CS3d
		Dim HoleRole As AstSTEELAUTOMATIONLib.Role
		Dim Hole1 As AstSTEELAUTOMATIONLib.Hole
		Dim Hole2 As AstSTEELAUTOMATIONLib.Hole

		'vector and point used for construction
		Dim TmpVector As New DSCGEOMCOMLib.Vector3d
		Dim TmpPoint As New DSCGEOMCOMLib.Point3d
		Dim TmpPlane As New DSCGEOMCOMLib.plane

		'get points on apexes for the connection tie
		Point11.setFrom(Me.SystemCS1.Origin)
		'project the base origin of the tie onto 'Plane1top' defined by the top of left apex
		TmpVector.setFrom(Me.SystemCS1.YAxis)
		TmpVector.Normalize()
		' Moves one purlin thickness back along Y before projecting, so the point sits on the far
		' face of the web.
		TmpVector.Multiply(PurlinData.Thickness * -1)
		Point11.Add(TmpVector)

		TmpVector.setFrom(Me.SystemCS1.XAxis)
		TmpPlane.CreateFromPointAndNormal(Me.ExistingReferencePoints.Item(m_RowCount), TmpVector)
		' The projection keeps that Y and Z but takes the row reference point's X position.
		Point11.orthoProject(TmpPlane)

		TmpVector.setFrom(Me.SystemCS1.ZAxis)
		TmpVector.Normalize()
		'if screw fixed is just above top flange
		If CladdingFixing = "ScrewFix" Then
			' Screw fixing uses GaugeLine1 - Height/2 and hook bolts use GaugeLine1 + GaugeLine2 -
			' Height/2, e.g. 40, 60, 170 give -45 and +15.
			TmpVector.Multiply(PurlinData.GaugeLine1 - (PurlinData.Height / 2))
		Else 'for hooked bolt is above purlinweb of GL2
			TmpVector.Multiply(PurlinData.GaugeLine1 + PurlinData.GaugeLine2 - (PurlinData.Height / 2))
		End If
		Point11.Add(TmpVector)

		' The same construction on the second purlin from SystemCS2.
		Point21.setFrom(Me.SystemCS2.Origin)
		'project the base origin of the tie onto 'Plane2top' defined by the top of right apex
		TmpVector.setFrom(Me.SystemCS2.YAxis)
		TmpVector.Normalize()
		TmpVector.Multiply(PurlinData.Thickness * -1)
		Point21.Add(TmpVector)

		TmpVector.setFrom(Me.SystemCS2.XAxis)
		TmpPlane.CreateFromPointAndNormal(Me.ExistingReferencePoints.Item(m_RowCount), TmpVector)
		Point21.orthoProject(TmpPlane)

		TmpVector.setFrom(Me.SystemCS2.ZAxis)
		TmpVector.Normalize()
		'if screw fixed is just above top flange
		If CladdingFixing = "ScrewFix" Then
			TmpVector.Multiply(PurlinData.GaugeLine1 - (PurlinData.Height / 2))
		Else 'for hooked bolt is above purlinweb of GL2
			TmpVector.Multiply(PurlinData.GaugeLine1 + PurlinData.GaugeLine2 - (PurlinData.Height / 2))
		End If
		Point21.Add(TmpVector)

		'set start and end points for the stiffener
		Point12.setFrom(Point11)
		TmpVector.setFrom(Me.SystemCS1.YAxis)
		TmpVector.Normalize()
		' The net offset from the origin's Y level is BottomPointOffset, e.g. -2 then +52 with
		' thickness 2 and offset 50 gives 50.
		TmpVector.Multiply(m_ApexStrutData.BottomPointOffset + PurlinData.Thickness)
		Point12.Add(TmpVector)

		'create the mid UC stiffener
		CreationCS3d = New DSCGEOMCOMLib.CS3d
		CreationCS3d.setFrom(Me.SystemCS1)
		' Both vertical members and the tie share this frame, built from SystemCS1.
		CreationCS3d.RotateCSAroundZ(Math.PI / 2)
		CreationCS3d.RotateCSAroundX(Math.PI / 2)
        'create role for stiffener
        m_ApexTieRole = ConstructionHelpers.ConstructRole(ApexTieModelRoleName + "#1" & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.ClassProfileSect, False)
		RoofAntiSagBase1.EnableBeamAttributes(m_ApexTieRole)

		ApexTieTRCObject1 = Nothing
		' For TRC the lower end of the vertical drops a further BottomEndDistance, so it spans
		' BottomPointOffset + Thickness + BottomEndDistance.
		If strutType = "APEX_TRC" Then
			TmpVector.setFrom(Me.SystemCS1.YAxis)
			TmpVector.Normalize()
			TmpVector.Multiply(-m_ApexStrutData.BottomEndDistance)
			Point11.Add(TmpVector)
			ApexTieTRCObject1 = ThisJoint.CreateStraightBeam(m_ApexStrutData.StiffenerClassName, m_ApexStrutData.StiffenerSectionName, m_ApexTieRole,
													Point11, Point12, CreationCS3d)
			ApexTieTRCObject1.Material = ApexTieMaterial
			ApexTieTRCObject1.Coating = ApexTieCoating
			ApexTieTRCObject1.Denotation = ApexTieName
			ApexTieTRCObject1.Note = ApexTieOthers
			If ApexTieCommodity <> "" Then
				ApexTieTRCObject1.ItemNumber = ApexTieCommodity
			End If
			ApexTieTRCObject1.IsMainPart = True
			ApexTieTRCObject1.MainPartPrefix = ApexTiePrefix
			ApexTieTRCObject1.Assembly = LotOrPhase
			ResultObjects.Add(CType(ApexTieTRCObject1, AstSTEELAUTOMATIONLib.IAstObject))
		End If

		Point22.setFrom(Point21)
		TmpVector.setFrom(Me.SystemCS2.YAxis)
		TmpVector.Normalize()
		TmpVector.Multiply(m_ApexStrutData.BottomPointOffset + PurlinData.Thickness)
		Point22.Add(TmpVector)
		'create the mid UC stiffener
		'-------------------------------------------

		'create role for stiffener
		m_ApexStrutRole = ConstructionHelpers.ConstructRole(ApexStrutCleatModelRoleName + "#2" & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.ClassProfileSect, False)
		' The second vertical's role is named from the cleat role name with "#2" and the row
		' index.
		RoofAntiSagBase1.EnableBeamAttributes(m_ApexStrutRole)

		ApexTieTRCObject2 = Nothing
		If strutType = "APEX_TRC" Then
			TmpVector.setFrom(Me.SystemCS2.YAxis)
			TmpVector.Normalize()
			TmpVector.Multiply(-m_ApexStrutData.BottomEndDistance)
			Point21.Add(TmpVector)
			ApexTieTRCObject2 = ThisJoint.CreateStraightBeam(m_ApexStrutData.StiffenerClassName, m_ApexStrutData.StiffenerSectionName, m_ApexStrutRole,
													Point21, Point22, CreationCS3d)
			ApexTieTRCObject2.Material = ApexTieMaterial
			ApexTieTRCObject2.Coating = ApexTieCoating
			ApexTieTRCObject2.Denotation = ApexTieName
			ApexTieTRCObject2.Note = ApexTieOthers
			If ApexTieCommodity <> "" Then
				ApexTieTRCObject2.ItemNumber = ApexTieCommodity
			End If
			ApexTieTRCObject2.IsMainPart = True
			ApexTieTRCObject2.MainPartPrefix = ApexTiePrefix
			ApexTieTRCObject2.Assembly = LotOrPhase
			ResultObjects.Add(CType(ApexTieTRCObject2, AstSTEELAUTOMATIONLib.IAstObject))
		Else
			' Without verticals the tie runs between the purlin points themselves instead of the
			' raised points.
			Point12.setFrom(Point11)
			Point22.setFrom(Point21)
		End If
		'create role for stiffener
		m_ApexTieRole = ConstructionHelpers.ConstructRole(ApexTieModelRoleName + "#1" & CStr(m_RowCount), AstSTEELAUTOMATIONLib.eClassType.ClassProfileSect, False)
		' The tie role is built again with the same name as the first vertical's role, so both
		' share the name pattern "#1" plus the row index.
		RoofAntiSagBase1.EnableBeamAttributes(m_ApexTieRole)

		'create a beam on the dead load plane for the apex tie
		If strutType = "APEX_TRC" Then
			' TRC ties use the stiffener section so they match the verticals; the other systems
			' use the tie section.
			ApexTieObject1 = ThisJoint.CreateStraightBeam(m_ApexStrutData.StiffenerClassName, m_ApexStrutData.StiffenerSectionName, m_ApexTieRole,
				Point12, Point22, CreationCS3d)
		Else
			ApexTieObject1 = ThisJoint.CreateStraightBeam(m_ApexStrutData.TieClassName, m_ApexStrutData.TieSectionName, m_ApexTieRole,
				Point12, Point22, CreationCS3d)
		End If
		' Purlin ties are placed by their top-left axis and moved back by TieOffset along the
		' beam's X.
		If strutType = "APEX_PT" Then
			ApexTieObject1.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.eAxisTopLeft1)
			ApexTieObject1.BeamOffsetX = -m_ApexStrutData.TieOffset
		End If
		ApexTieObject1.Material = ApexTieMaterial
		ApexTieObject1.Coating = ApexTieCoating
		ApexTieObject1.Denotation = ApexTieName
		ApexTieObject1.Note = ApexTieOthers
		If ApexTieCommodity <> "" Then
			ApexTieObject1.ItemNumber = ApexTieCommodity
		End If
		ApexTieObject1.IsMainPart = True
		ApexTieObject1.MainPartPrefix = ApexTiePrefix
		ApexTieObject1.Assembly = LotOrPhase
		ResultObjects.Add(CType(ApexTieObject1, AstSTEELAUTOMATIONLib.IAstObject))

		'create notching to adjust length
		Dim PlaneWeb As New DSCGEOMCOMLib.plane

		Dim CreationNotching1, CreationNotching11 As AstSTEELAUTOMATIONLib.BeamShortening
		CreationNotching1 = Nothing : CreationNotching11 = Nothing
		Dim CreationNotching2, CreationNotching21 As AstSTEELAUTOMATIONLib.BeamShortening

		' For TRC, each vertical and the tie are cut at their miter plane so the corners meet,
		' then all three are welded together.
		If strutType = "APEX_TRC" Then


			' The miter frame's origin and Z axis define the plane used to shorten both the
			' vertical and the tie end that meets it.
			CreationCS3d = CType(ApexTieTRCObject1.GetMiterCS(ApexTieObject1, AstSTEELAUTOMATIONLib.eBeamEnd.END2), DSCGEOMCOMLib.CS3d)
			PlaneWeb.CreateFromPointAndNormal(CreationCS3d.Origin, CreationCS3d.ZAxis)
			CreationNotching1 = ApexTieTRCObject1.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.END2, PlaneWeb)
			ResultObjects.Add(CType(CreationNotching1, AstSTEELAUTOMATIONLib.IAstObject))

			CreationNotching11 = ApexTieObject1.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.END1, PlaneWeb)
			ResultObjects.Add(CType(CreationNotching11, AstSTEELAUTOMATIONLib.IAstObject))

			CreationCS3d = CType(ApexTieTRCObject2.GetMiterCS(ApexTieObject1, AstSTEELAUTOMATIONLib.eBeamEnd.END2), DSCGEOMCOMLib.CS3d)
			PlaneWeb.CreateFromPointAndNormal(CreationCS3d.Origin, CreationCS3d.ZAxis)
			CreationNotching2 = ApexTieObject1.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.END2, PlaneWeb)
			ResultObjects.Add(CType(CreationNotching2, AstSTEELAUTOMATIONLib.IAstObject))
			CreationNotching21 = ApexTieTRCObject2.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.END2, PlaneWeb)
			ResultObjects.Add(CType(CreationNotching21, AstSTEELAUTOMATIONLib.IAstObject))

			Dim PostStart As New DSCGEOMCOMLib.Point3d
			' The weld starts at the first vertical's top and uses the second miter frame, the
			' last value held in CreationCS3d.
			PostStart.setFrom(Point12)
			Dim tmpGroup As AstSTEELAUTOMATIONLib.AstObjectsArr
			tmpGroup = ThisJoint.CreateObjectsArray
			tmpGroup.Add(CType(ApexTieTRCObject1, AstSTEELAUTOMATIONLib.IAstObject))
			tmpGroup.Add(CType(ApexTieObject1, AstSTEELAUTOMATIONLib.IAstObject))
			tmpGroup.Add(CType(ApexTieTRCObject2, AstSTEELAUTOMATIONLib.IAstObject))
			Dim Weld As AstSTEELAUTOMATIONLib.Weld
			Weld = ThisJoint.CreateWeld(m_WeldRole, CType(Me.UpperWeldType, AstSTEELAUTOMATIONLib.eWeldType), Me.UpperWeldSize, PostStart, CreationCS3d)
			Weld.AssemblyLocation = 1 'AssembleOnPart2
			Weld.ChangeSeamType(0, CType(Me.UpperWeldType, AstSTEELAUTOMATIONLib.eWeldType), CType(Me.UpperWeldShape, AstSTEELAUTOMATIONLib.eWeldSurface), CType(Me.UpperWeldPreparation, AstSTEELAUTOMATIONLib.eWeldSeamExecType), Me.UpperWeldSize, Me.LowerWeldUpperDist)
			Weld.ChangeSeamType(1, CType(Me.LowerWeldType, AstSTEELAUTOMATIONLib.eWeldType), CType(Me.LowerWeldShape, AstSTEELAUTOMATIONLib.eWeldSurface), CType(Me.LowerWeldPreparation, AstSTEELAUTOMATIONLib.eWeldSeamExecType), Me.LowerWeldSize, Me.LowerWeldUpperDist)
			Weld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
			Weld.Connect(tmpGroup, AstSTEELAUTOMATIONLib.eAssembleLocation.AST_ASSEMBLE_PART2)
			ResultObjects.Add(CType(Weld, AstSTEELAUTOMATIONLib.IAstObject))

		Else
			' The direction runs from the tie start toward its end.
			TmpVector.setFrom(Point22.Subtract(Point12))
			TmpVector.Normalize()

			'Lines of tie and muffler HUC for all but the tied go through, where the tied goes to final cutting plane
			If strutType = "APEX_PT" Then
				' Purlin ties are notched at each end against their purlin's frame, with the
				' thickness passed negative at the start and positive at the end.
				TmpVector.Multiply(PurlinData.Thickness - m_ApexStrutData.BottomEndDistance)
				UltraRoofAntiSag.CreatePurlinTieNotch(ApexTieObject1, AstSTEELAUTOMATIONLib.eBeamEnd.END1, Me.SystemCS1, ResultObjects, -PurlinData.Thickness)
				UltraRoofAntiSag.CreatePurlinTieNotch(ApexTieObject1, AstSTEELAUTOMATIONLib.eBeamEnd.END2, Me.SystemCS2, ResultObjects, PurlinData.Thickness)

			Else
				' Other ties are cut square at Thickness + BottomEndDistance inside each end, e.g.
				' 2 + 25 shortens a 4000 tie to 3946.
				TmpVector.Multiply(PurlinData.Thickness + m_ApexStrutData.BottomEndDistance)
				TmpPoint.setFrom(Point12)
				TmpPoint.Add(TmpVector)
				PlaneWeb.CreateFromPointAndNormal(TmpPoint, TmpVector)
				'plate fix
				CreationNotching1 = ApexTieObject1.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.END1, PlaneWeb)
				ResultObjects.Add(CType(CreationNotching1, AstSTEELAUTOMATIONLib.IAstObject))

				' Reversing the vector places the second plane the same distance in from the far
				' end.
				TmpVector.Multiply(-1)
				TmpPoint.setFrom(Point22)
				TmpPoint.Add(TmpVector)
				PlaneWeb.CreateFromPointAndNormal(TmpPoint, TmpVector)
				CreationNotching2 = ApexTieObject1.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.END2, PlaneWeb)
				ResultObjects.Add(CType(CreationNotching2, AstSTEELAUTOMATIONLib.IAstObject))

			End If
		End If

		'create the holes in the purlins
		If NumberOfExistingItems = 0 Then

			'set the Start point to the CoG of the top angle
			CreationCS3d.setFrom(Me.SystemCS1)
			'check if the Cog is where it is expected to be
			TmpVector.setFrom(CreationCS3d.ZAxis)
			' For both fixings the hole centre lands at GaugeLine1 + GaugeLine2/2 - Height/2:
			' screw fixing adds GaugeLine2/2 to the lower tie level, hook bolts subtract it from
			' the higher one.
			TmpVector.Normalize()
			TmpVector.Multiply(PurlinData.GaugeLine2 / 2)
			'if screw fixed is just above top flange
			If CladdingFixing <> "ScrewFix" Then
				TmpVector.Multiply(-1)
			End If
			TmpPoint.setFrom(Point11)
			TmpPoint.Add(TmpVector)
			CreationCS3d.Origin = TmpPoint
			CreationCS3d.RotateCSAroundX(Math.PI / 2)

			'create role for hole
			HoleRole = ThisJoint.CreateRole("Hole#1")
			' Two rectangular holes spaced by GaugeLine2, with the web bolt diameter plus 2; they
			' are cut only on first creation.
			Hole1 = Me.Purlin1.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.RECTANGULAR_HOLE, AstSTEELAUTOMATIONLib.ePatternArranger.RECTANGULAR_ARRANGER, m_ApexStrutData.WebBoltsDiameter + 2, CType(0, AstSTEELAUTOMATIONLib.eBeamEnd), CreationCS3d)
			Hole1.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, 2)
			ResultObjects.Add(CType(Hole1, AstSTEELAUTOMATIONLib.IAstObject))

			CreationCS3d.setFrom(Me.SystemCS2)
			'check if the Cog is where it is expected to be
			TmpVector.setFrom(CreationCS3d.ZAxis)
			TmpVector.Normalize()
			TmpVector.Multiply(PurlinData.GaugeLine2 / 2)
			'if screw fixed is just above top flange
			If CladdingFixing <> "ScrewFix" Then
				TmpVector.Multiply(-1)
			End If
			TmpPoint.setFrom(Point21)
			TmpPoint.Add(TmpVector)
			CreationCS3d.Origin = TmpPoint
			CreationCS3d.RotateCSAroundX(Math.PI / 2)

			'create the hole pattern
			Hole2 = Me.Purlin2.CreateHolePattern(HoleRole, AstSTEELAUTOMATIONLib.eHoleType.RECTANGULAR_HOLE, AstSTEELAUTOMATIONLib.ePatternArranger.RECTANGULAR_ARRANGER, m_ApexStrutData.WebBoltsDiameter + 2, CType(0, AstSTEELAUTOMATIONLib.eBeamEnd), CreationCS3d)
			' The second purlin gets the matching pattern, reusing the hole role.
			Hole2.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, 2)
			ResultObjects.Add(CType(Hole2, AstSTEELAUTOMATIONLib.IAstObject))

		End If
	End Sub

	''' <summary>
	''' Sets SettingOut1 to SettingOut4 from tables keyed by cladding type, slope and roof width;
	''' pairs, thirds, quarters or fifths of the width give equal bays.
	''' </summary>
	Private Sub ArrangeStandardRoofApexSystem()

		' SettingOut5 is cleared first, so only the widest band of the last branch gives it a
		' value.
		SettingOut5 = 0

		If CladdingType = "Restraining" Then
			If RoofSlope1 <= 3 Then
				' Widths up to 4500 at slopes up to 3 leave no positive spacing, so no row is
				' built. Widths over 10000 in this band, and slopes over 65, set nothing and keep
				' the previous values.
				If RoofWidth <= 4500 Then
					SettingOut1 = 0
                    SettingOut2 = 0
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 6100 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 7600 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 10000 Then
                    SettingOut1 = RoofWidth / 3
                    SettingOut2 = RoofWidth / 3
                    SettingOut3 = RoofWidth / 3
					SettingOut4 = 0
				End If
			ElseIf RoofSlope1 <= 20 Then
				' Example: slope 10 and width 8000 give three bays of 2666.67, so CreateObjects
				' places ties at 2666.67 and 5333.33.
				If RoofWidth <= 6100 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 7600 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 10000 Then
                    SettingOut1 = RoofWidth / 3
                    SettingOut2 = RoofWidth / 3
                    SettingOut3 = RoofWidth / 3
					SettingOut4 = 0
                Else
                    SettingOut1 = RoofWidth / 3
                    SettingOut2 = RoofWidth / 3
                    SettingOut3 = RoofWidth / 3
                    SettingOut4 = 0
                End If
            ElseIf RoofSlope1 <= 30 Then
                If RoofWidth <= 6100 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 7600 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 10000 Then
                    SettingOut1 = RoofWidth / 3
                    SettingOut2 = RoofWidth / 3
                    SettingOut3 = RoofWidth / 3
                    SettingOut4 = 0
                Else
                    SettingOut1 = RoofWidth / 3
                    SettingOut2 = RoofWidth / 3
                    SettingOut3 = RoofWidth / 3
                    SettingOut4 = 0
                End If
            ElseIf RoofSlope1 <= 45 Then
                ' In the 30 to 65 slope bands, widths over 9000 use quarters, which gives three
                ' rows.
                If RoofWidth <= 6100 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 9000 Then
                    SettingOut1 = RoofWidth / 3
                    SettingOut2 = RoofWidth / 3
                    SettingOut3 = RoofWidth / 3
                    SettingOut4 = 0
                Else
                    SettingOut1 = RoofWidth / 4
                    SettingOut2 = RoofWidth / 4
                    SettingOut3 = RoofWidth / 4
                    SettingOut4 = RoofWidth / 4
                End If
            ElseIf RoofSlope1 <= 65 Then
                If RoofWidth <= 6100 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 9000 Then
                    SettingOut1 = RoofWidth / 3
                    SettingOut2 = RoofWidth / 3
                    SettingOut3 = RoofWidth / 3
                    SettingOut4 = 0
                Else
                    SettingOut1 = RoofWidth / 4
                    SettingOut2 = RoofWidth / 4
                    SettingOut3 = RoofWidth / 4
                    SettingOut4 = RoofWidth / 4
                End If
            End If
        ElseIf CladdingType = "TiledSteelDeck" Then
            ' Tiled steel deck covers widths up to 9000 only; wider roofs and slopes over 65 keep
            ' their previous values.
            If RoofSlope1 <= 25 Then
                If RoofWidth <= 6100 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 9000 Then
                    SettingOut1 = RoofWidth / 3
                    SettingOut2 = RoofWidth / 3
                    SettingOut3 = RoofWidth / 3
                    SettingOut4 = 0
                End If
			ElseIf RoofSlope1 <= 65 Then
                If RoofWidth <= 6100 Then
                    SettingOut1 = RoofWidth / 2
                    SettingOut2 = RoofWidth / 2
                    SettingOut3 = 0
                    SettingOut4 = 0
                ElseIf RoofWidth <= 9000 Then
                    SettingOut1 = RoofWidth / 3
                    SettingOut2 = RoofWidth / 3
                    SettingOut3 = RoofWidth / 3
                    SettingOut4 = 0
                End If
			End If
		Else
			' Other cladding: width 12000 gives five bays of 2400, which makes four rows at 2400,
			' 4800, 7200 and 9600.
			If RoofWidth <= 6100 Then
                SettingOut1 = RoofWidth / 2
                SettingOut2 = RoofWidth / 2
                SettingOut3 = 0
                SettingOut4 = 0
            ElseIf RoofWidth <= 7600 Then
                SettingOut1 = RoofWidth / 3
                SettingOut2 = RoofWidth / 3
                SettingOut3 = RoofWidth / 3
                SettingOut4 = 0
            ElseIf RoofWidth <= 10000 Then
                SettingOut1 = RoofWidth / 4
                SettingOut2 = RoofWidth / 4
                SettingOut3 = RoofWidth / 4
                SettingOut4 = RoofWidth / 4
            Else
                SettingOut1 = RoofWidth / 5
                SettingOut2 = RoofWidth / 5
                SettingOut3 = RoofWidth / 5
                SettingOut4 = RoofWidth / 5
                SettingOut5 = RoofWidth / 5
            End If
        End If

	End Sub

End Class
