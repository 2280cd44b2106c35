' Generates a roof apex tie between two facing purlins: for each row it builds either a restrained
' assembly (two stiffener legs and a cross member welded together, or a single tie on flat roofs)
' or a non-restrained assembly (a cleat on each purlin joined by a rigid strut with slotted-hole
' bolts). CreateObjects decides the number and positions of the rows, either from setting-out
' distances across the roof width or from existing members. It looks up the restraint type and
' brace data in a database table and then calls one create method per row. The create methods
' share state through fields: m_RowCount selects the row's reference point and suffixes role
' names, and m_ApexStrutData supplies every dimension. All created objects collect in
' ResultObjects, which is handed to the joint and saved at the end.
Option Explicit On
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib

''' <summary>
''' Registers the class for COM under the three GUID constants declared below, so clients bound to
''' these identifiers depend on them staying unchanged.
''' </summary>
<ComClass(ZenreNiaRoofApexTie.ClassId, ZenreNiaRoofApexTie.InterfaceId, ZenreNiaRoofApexTie.EventsId)> _
Public Class ZenreNiaRoofApexTie
    Inherits RoofApexTieBase1

    Public Const ClassId As String = "b7d1beed-d522-4561-9c40-58a6705d4f56"
    Public Const InterfaceId As String = "eaac6e0d-afff-467f-8867-a87167b0fd4d"
    Public Const EventsId As String = "a856b8ef-fac4-49c1-98ee-985f3db2e207"

    ''' <summary>
    ''' Each of these roles is rebuilt for every member a create method makes, so the field only
    ''' holds the role of the last member built, not a record of all of them.
    ''' </summary>
    Private m_SagBarRole As Role
    Private m_RigidApexTieRole As Role
    Private m_ApexTieCleatRole As Role
    ''' <summary>
    ''' Built once per CreateObjects call and reused for every bolt in every row, so all bolts share
    ''' one role name ending in "#7".
    ''' </summary>
    Private m_BoltRole As Role
    ''' <summary>
    ''' Shared between CreateObjects, which sets its purlin fields and KEY before passing it to
    ''' GetEavesBraceData, and the two create methods, which read its offsets, cleat sizes, bolt
    ''' diameters and hole pitch for every row.
    ''' </summary>
    Private m_ApexStrutData As New EavesBrace

    ''' <summary>
    ''' Sets identity, prompt and defaults-table settings, then registers the material, coating,
    ''' name, commodity, role-name, prefix and note properties for the three member kinds, with
    ''' their initial values.
    ''' </summary>
    Public Sub New()
        Version = 2
        ManufacturerName = "ZenreNia"
        ApplicationPrompt = 83950
        DefaultsTableName = "UK2_DFT_ZenreNiaCRAccessories"


        ' Called before the Add calls, so the base properties exist before this class adds its own
        ' entries to JointProperties.
        SupplyProperties()

        With JointProperties
            ' Material, coating, name, commodity, prefix and note entries are AlwaysPersistent,
            ' while the three role-name entries are NeverPersistent.
            .Add(SAGBAR_MATERIAL, "ColdRolled", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(SAGBAR_COATING, "Galvanised", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(SAGBAR_NAME, "", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(SAGBAR_COMMODITY, "", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            ' The role name is combined with a "#n" tag and the row index in CreateApexRestraint,
            ' giving each sag bar member a distinct role per row.
            .Add(SAGBAR_ROLENAME, "Cold_Rolled_Tie", ePersistency.NeverPersistent, 1, Nothing, True, False)
            .Add(SAGBAR_PREFIX, "SG", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(SAGBAR_OTHERS, "", ePersistency.AlwaysPersistent, 1, Nothing, True, False)

            .Add(RIGID_APEX_MATERIAL, "ColdRolled", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(RIGID_APEX_COATING, "Galvanised", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(RIGID_APEX_NAME, "", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(RIGID_APEX_COMMODITY, "", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            ' Role name base for the rigid strut built in CreateApexNonRestraint; the strut also
            ' takes the "AT" prefix below as its main-part prefix.
            .Add(RIGID_APEX_ROLENAME, "Cold_Rolled_Strut", ePersistency.NeverPersistent, 1, Nothing, True, False)
            .Add(RIGID_APEX_PREFIX, "AT", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(RIGID_APEX_OTHERS, "", ePersistency.AlwaysPersistent, 1, Nothing, True, False)

            ' The cleat group has no prefix entry because cleats are never flagged as main parts;
            ' only the strut and the sag bar members set MainPartPrefix.
            .Add(APEX_TIE_CLEAT_MATERIAL, "ColdRolled", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_COATING, "Galvanised", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_NAME, "", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_COMMODITY, "", ePersistency.AlwaysPersistent, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_ROLENAME, "Cold_Rolled_Acc", ePersistency.NeverPersistent, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_OTHERS, "", ePersistency.AlwaysPersistent, 1, Nothing, True, False)

        End With

        ' ReDim with upper bound 2 gives exactly three entries, indexes 0 to 2, so adding a name
        ' requires raising the bound as well.
        ReDim m_RestrainedNames(2)
        m_RestrainedNames(0) = "HIS SF"
        m_RestrainedNames(1) = "HIS TSB20/20"
        m_RestrainedNames(2) = "HIS TSB20/32"
    End Sub

#Region "Property Declarations"
    ''' <summary>
    ''' Wrapper over m_ApexStrutData used when the brace record is passed to GetEavesBraceData; the
    ''' create methods read the field directly.
    ''' </summary>
    Private Property ApexStrutData() As EavesBrace
        Get

            Return m_ApexStrutData
        End Get
        Set(ByVal value As EavesBrace)
            m_ApexStrutData = value
        End Set
    End Property

#Region "Sagbar Material Properties"
    ''' <summary>
    ''' These keys must match the strings registered in the constructor exactly, because each
    ''' property below looks up its value through Me.Item with the same constant.
    ''' </summary>
    Private Const SAGBAR_MATERIAL As String = "SagBarMaterial"
    Private Const SAGBAR_COATING As String = "SagBarCoating"
    Private Const SAGBAR_NAME As String = "SagBarName"
    Private Const SAGBAR_COMMODITY As String = "SagBarCommodity"
    Private Const SAGBAR_ROLENAME As String = "SagBarModelRoleName"
    Private Const SAGBAR_PREFIX As String = "SagBarPrefix"
    Private Const SAGBAR_OTHERS As String = "SagBarOthers"

    ''' <summary>
    ''' Each property is a typed view over the joint property of the same key: the getter casts the
    ''' stored value to String and the setter writes straight back into the property collection.
    ''' </summary>
    Private Property SagBarMaterial() As String
        Get
            Return CType(Me.Item(SAGBAR_MATERIAL).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(SAGBAR_MATERIAL).Value = value
        End Set
    End Property
    Private Property SagBarCoating() As String
        Get
            Return CType(Me.Item(SAGBAR_COATING).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(SAGBAR_COATING).Value = value
        End Set
    End Property
    Private Property SagBarName() As String
        Get
            Return CType(Me.Item(SAGBAR_NAME).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(SAGBAR_NAME).Value = value
        End Set
    End Property
    Private Property SagBarCommodity() As String
        Get
            Return CType(Me.Item(SAGBAR_COMMODITY).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(SAGBAR_COMMODITY).Value = value
        End Set
    End Property
    Private Property SagBarRoleName() As String
        Get
            Return CType(Me.Item(SAGBAR_ROLENAME).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(SAGBAR_ROLENAME).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Read as MainPartPrefix for every sag bar member that CreateApexRestraint creates.
    ''' </summary>
    Private Property SagBarPrefix() As String
        Get
            Return CType(Me.Item(SAGBAR_PREFIX).Value, String)
        End Get
        Set(ByVal Value As String)
            Me.Item(SAGBAR_PREFIX).Value = Value
        End Set
    End Property
    Private Property SagBarOthers() As String
        Get
            Return CType(Me.Item(SAGBAR_OTHERS).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(SAGBAR_OTHERS).Value = value
        End Set
    End Property

#End Region
#Region "RigidApex Material Properties"
    ''' <summary>
    ''' Keys for the rigid strut created in CreateApexNonRestraint; the getters below supply its
    ''' material, coating, denotation, note, item number and main-part prefix.
    ''' </summary>
    Private Const RIGID_APEX_MATERIAL As String = "RigidApexMaterial"
    Private Const RIGID_APEX_COATING As String = "RigidApexCoating"
    Private Const RIGID_APEX_NAME As String = "RigidApexName"
    Private Const RIGID_APEX_COMMODITY As String = "RigidApexCommodity"
    Private Const RIGID_APEX_ROLENAME As String = "RigidApexModelRoleName"
    Private Const RIGID_APEX_PREFIX As String = "RigidApexPrefix"
    Private Const RIGID_APEX_OTHERS As String = "RigidApexOthers"

    Private Property RigidApexMaterial() As String
        Get
            Return CType(Me.Item(RIGID_APEX_MATERIAL).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(RIGID_APEX_MATERIAL).Value = value
        End Set
    End Property
    Private Property RigidApexCoating() As String
        Get
            Return CType(Me.Item(RIGID_APEX_COATING).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(RIGID_APEX_COATING).Value = value
        End Set
    End Property
    Private Property RigidApexName() As String
        Get
            Return CType(Me.Item(RIGID_APEX_NAME).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(RIGID_APEX_NAME).Value = value
        End Set
    End Property
    Private Property RigidApexCommodity() As String
        Get
            Return CType(Me.Item(RIGID_APEX_COMMODITY).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(RIGID_APEX_COMMODITY).Value = value
        End Set
    End Property
    Private Property RigidApexRoleName() As String
        Get
            Return CType(Me.Item(RIGID_APEX_ROLENAME).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(RIGID_APEX_ROLENAME).Value = value
        End Set
    End Property
    Private Property RigidApexPrefix() As String
        Get
            Return CType(Me.Item(RIGID_APEX_PREFIX).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(RIGID_APEX_PREFIX).Value = value
        End Set
    End Property
    Private Property RigidApexOthers() As String
        Get
            Return CType(Me.Item(RIGID_APEX_OTHERS).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(RIGID_APEX_OTHERS).Value = value
        End Set
    End Property
#End Region
#Region "Apex tie cleat material properties"
    ''' <summary>
    ''' Keys for the two cleats bolted to the purlin webs in CreateApexNonRestraint; no prefix key
    ''' exists because cleats are not main parts.
    ''' </summary>
    Private Const APEX_TIE_CLEAT_MATERIAL As String = "ApexTieCleatMaterial"
    Private Const APEX_TIE_CLEAT_COATING As String = "ApexTieCleatCoating"
    Private Const APEX_TIE_CLEAT_NAME As String = "ApexTieCleatName"
    Private Const APEX_TIE_CLEAT_COMMODITY As String = "ApexTieCleatCommodity"
    Private Const APEX_TIE_CLEAT_ROLENAME As String = "ApexTieCleatModelRoleName"
    Private Const APEX_TIE_CLEAT_OTHERS As String = "ApexTieCleatOthers"

    Private Property ApexTieCleatMaterial() As String
        Get
            Return CType(Me.Item(APEX_TIE_CLEAT_MATERIAL).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(APEX_TIE_CLEAT_MATERIAL).Value = value
        End Set
    End Property
    Private Property ApexTieCleatCoating() As String
        Get
            Return CType(Me.Item(APEX_TIE_CLEAT_COATING).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(APEX_TIE_CLEAT_COATING).Value = value
        End Set
    End Property
    Private Property ApexTieCleatName() As String
        Get
            Return CType(Me.Item(APEX_TIE_CLEAT_NAME).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(APEX_TIE_CLEAT_NAME).Value = value
        End Set
    End Property
    Private Property ApexTieCleatCommodity() As String
        Get
            Return CType(Me.Item(APEX_TIE_CLEAT_COMMODITY).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(APEX_TIE_CLEAT_COMMODITY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Combined with "#5" or "#6" and the row index to name the first and second cleat roles in
    ''' each row.
    ''' </summary>
    Private Property ApexTieCleatRoleName() As String
        Get
            Return CType(Me.Item(APEX_TIE_CLEAT_ROLENAME).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(APEX_TIE_CLEAT_ROLENAME).Value = value
        End Set
    End Property
    Private Property ApexTieCleatOthers() As String
        Get
            Return CType(Me.Item(APEX_TIE_CLEAT_OTHERS).Value, String)
        End Get
        Set(ByVal value As String)
            Me.Item(APEX_TIE_CLEAT_OTHERS).Value = value
        End Set
    End Property
#End Region
#End Region

    ''' <summary>
    ''' Resets mirroring before the base class runs its query, so a new query always starts
    ''' unmirrored; CreateObjects and both create methods read MirrorApexTie later.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        Me.MirrorApexTie = False
        Try
            ' A COM failure during the query is turned into CancelRuleException so the rule is
            ' abandoned; any other exception only shows its message, and the method returns
            ' normally.
            MyBase.Query(pAstUI)
        Catch Exp As System.Runtime.InteropServices.COMException
            Throw New CancelRuleException
        Catch exp As System.Exception
            MsgBox(exp.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Works out how many tie rows to make and where, reads the restraint type and brace data from
    ''' the database, builds a reference point for each row, and creates each row's members. Any
    ''' failure cancels the rule after it is reported, so the joint is never saved part-built.
    ''' </summary>
    Public Overrides Sub CreateObjects()

        Try
            ' Runs first so the base class can set up the purlins, coordinate systems, roof width,
            ' slope and existing-item data used in the rest of this method.
            MyBase.CreateObjects()

            Dim t As Integer
            Dim insertSag As Boolean = False

            ' With no existing items, new rows are laid out from the setting-out distances;
            ' otherwise the rows follow the existing members, one per item.
            If NumberOfExistingItems > 0 Then
                insertSag = False
            Else
                insertSag = True
            End If

            ' Must be created before any create method runs, because both create methods add every
            ' member, hole and bolt they make to ResultObjects.
            ResultObjects = ThisJoint.CreateObjectsArray()

            ' The bolt attributes are enabled on the role once here, before any bolt in any row is
            ' created with it.
            m_BoltRole = ConstructionHelpers.ConstructRole(Me.BoltRoleName & "#7", eClassType.BoltClassType, False)
            RoofAntiSagBase1.EnableBoltAttributes(m_BoltRole)

            ' Setting-out distances are only recomputed when new rows are laid out; a UserDefined
            ' system always recomputes the third bay from the first two.
            Select Case ApexSystemType
                Case "Standard"
                    If insertSag Then
                        ' Standard layout by roof width: from 4600 up to but not including 7600
                        ' the width is split into two equal bays, e.g. 6000 gives 3000 and 3000,
                        ' so a single row sits at mid-width.
                        If (RoofWidth >= 4600 AndAlso RoofWidth < 7600) Then
                            SettingOut1 = RoofWidth / 2
                            SettingOut2 = RoofWidth / 2
                            SettingOut3 = Nothing
                            SettingOut4 = Nothing
                        ElseIf (RoofWidth >= 7600 AndAlso RoofWidth < 10000) Then
                            SettingOut1 = RoofWidth / 3
                            SettingOut2 = RoofWidth / 3
                            SettingOut3 = RoofWidth / 3
                            SettingOut4 = Nothing
                        Else
                            ' Outside the standard range the system is switched to UserDefined and
                            ' given two equal bays, e.g. 12000 gives 6000 and 6000; the
                            ' GetGUIString text is then shown to the user.
                            ApexSystemType = "UserDefined"
                            SettingOut1 = RoofWidth / 2
                            SettingOut2 = RoofWidth / 2
                            SettingOut3 = Nothing
                            SettingOut4 = Nothing
                            ' inform the user that the standard setouts can only be
                            ' applied for roofwidth from 4600 to 10000
                            MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83569), MsgBoxStyle.OKOnly + MsgBoxStyle.Information, ApplicationTitle)
                        End If
                    End If
                Case "UserDefined"
                    ' The third bay is whatever remains of the width: RoofWidth 9000 with bays of
                    ' 3000 and 2500 gives a third bay of 3500.
                    SettingOut3 = RoofWidth - SettingOut1 - SettingOut2
            End Select

            ' Assigning Nothing sets the fourth distance to its default value of zero, so it is
            ' skipped by the positive-value test below.
            SettingOut4 = Nothing ' cannnot have 4 rows
            Dim SettingOutArr(3) As Double
            Dim numberofrows As Integer = 0

            If insertSag Then
                SettingOutArr(0) = SettingOut1
                SettingOutArr(1) = SettingOut2
                SettingOutArr(2) = SettingOut3
                SettingOutArr(3) = SettingOut4

                ' Only positive distances are compacted into m_SettingOut and counted, so a zero
                ' or negative bay is skipped rather than leaving a gap in the array.
                For i As Integer = 0 To 3
                    If SettingOutArr(i) > 0 Then
                        m_SettingOut(numberofrows) = SettingOutArr(i)
                        numberofrows += 1
                        m_NumberOfRows += 1
                    End If
                Next

                ' n bays produce n minus 1 rows between them: starting from zero, bays 3000, 3000
                ' and 0 count to 2, and this leaves one row.
                m_NumberOfRows -= 1
            Else
                ' Each existing item becomes one row, matching the one reference point per item
                ' added to ExistingReferencePoints below.
                m_NumberOfRows = NumberOfExistingItems
            End If

            ' Above 25 degrees of slope the cladding type is forced to NonRestrained, and that
            ' value is both stored on the joint and used as the table search key below.
            If Me.RoofSlope1 > 25 Then Me.CladdingType = "NonRestrained"

            Dim nonRes As String
            nonRes = Me.CladdingType

            Dim vPart1Data As String
            Dim oTable As OdbcTable
            oTable = New OdbcTableClass

            ' Finds the accessories row for this purlin standard, the apex tie entry and the
            ' cladding type; column 5 gives the brace data key and column 9 gives the restraint
            ' code.
            oTable.SetCurrent("UK_SPT_CR_Accessories_Stds")
            oTable.AddSearchCriteria(1, Me.PurlinData.StandardKEY)
            oTable.AddSearchCriteria(2, "Roof_Apex_Tie")
            oTable.AddSearchCriteria(3, nonRes)

            oTable.Search()

            vPart1Data = New String("")
            vPart1Data = CType(oTable.GetAt(5), String)
            Dim vPart10Data As String = CType(oTable.GetAt(9), String)
            ' The restraint code is stored before the loops below, which branch on it to choose
            ' the reference axis and to pick the create method for each row.
            Me.RestraintType = vPart10Data

            ' AR and AN override the restraint string passed to GetEavesBraceData; any other code
            ' leaves the cladding type in place, and no row members are created because the row
            ' loop only handles AR and AN.
            Select Case vPart10Data

                Case "AR"
                    nonRes = "Restrained"

                Case "AN"
                    nonRes = "NonRestrained"

            End Select

            ' The purlin's height, thickness and gauge lines are copied into the brace record
            ' before the lookup, so GetEavesBraceData receives them together with the KEY.
            m_ApexStrutData.EavesBeamHeight = PurlinData.Height
            m_ApexStrutData.EavesBeamThickness = PurlinData.Thickness
            m_ApexStrutData.EavesBeamGaugeLines = PurlinData.GaugeLines
            m_ApexStrutData.EavesBeamGaugeLine1 = PurlinData.GaugeLine1
            m_ApexStrutData.EavesBeamGaugeLine2 = PurlinData.GaugeLine2

            m_ApexStrutData.KEY = vPart1Data
            RoofAntiSagBase1.GetEavesBraceData(ApexStrutData, nonRes)

            Dim YUnitsFromFacadeToPurlin As Double = 0

            Dim XUnitsVector As New Vector3d
            Dim ExistingPoint3d As New Point3d
            Dim ExistingPoint3d1 As New Point3d
            Dim ExistingPointsPlane As New plane
            ExistingReferencePoints = New Point3dArray

            ' Row positions are cumulative sums of the bays along SystemCS1's X axis from its
            ' origin: bays 3000 and 2500 put rows at 3000 and 5500.
            If insertSag Then
                For t = 0 To m_NumberOfRows - 1
                    ExistingPoint3d = New Point3d
                    YUnitsFromFacadeToPurlin += m_SettingOut(t)
                    XUnitsVector.setFrom(Me.SystemCS1.XAxis)
                    XUnitsVector.Normalize()
                    XUnitsVector.Multiply(YUnitsFromFacadeToPurlin)
                    ExistingPoint3d.setFrom(Me.SystemCS1.Origin)
                    ExistingPoint3d.Add(XUnitsVector)

                    ' The vector is normalized again because it was just scaled to the cumulative
                    ' distance; each point is then pulled back by TieOffset along X, and the pull
                    ' is reversed when mirrored.
                    XUnitsVector.Normalize()
                    XUnitsVector.Multiply(Me.m_ApexStrutData.TieOffset * -1)

                    If Me.MirrorApexTie Then XUnitsVector.Multiply(-1)

                    ExistingPoint3d.Add(XUnitsVector)

                    ExistingReferencePoints.Add(ExistingPoint3d)
                Next

            Else

                ' The plane through SystemCS1's origin with normal along its Y axis is where each
                ' existing member's reference point is projected, giving points level with that
                ' origin along Y.
                ExistingPointsPlane.CreateFromPointAndNormal(Me.SystemCS1.Origin, Me.SystemCS1.YAxis)

                For Each existingObj As StraightBeam In ExistingItems
                    ExistingPoint3d1 = New Point3d

                    ' Non-restrained rows use the opposite web axis of the existing member,
                    ' restrained rows use the web axis; only the point is kept, because the vector
                    ' is overwritten just below.
                    If Me.RestraintType = "AN" Then
                        existingObj.getRefAxisWCS(eProfRefAxis.eProfOPPOSITEWEBAXIS, ExistingPoint3d, XUnitsVector)
                    Else
                        existingObj.getRefAxisWCS(eProfRefAxis.eProfWEBAXIS, ExistingPoint3d, XUnitsVector)
                    End If

                    ExistingPoint3d1.setFrom(ExistingPoint3d)
                    ExistingPoint3d1.orthoProject(ExistingPointsPlane)

                    XUnitsVector.setFrom(Me.SystemCS1.XAxis)
                    XUnitsVector.Normalize()

                    ' For non-restrained rows the point is shifted back along X by the cleat
                    ' thickness minus 1, e.g. a thickness of 3 moves it 2; mirrored rows are then
                    ' moved a further 2 × (SetoutDistance + BottomCleatThickness) the other way.
                    If Me.RestraintType = "AN" Then
                        XUnitsVector.Multiply((Me.m_ApexStrutData.BottomCleatThickness - 1) * -1)
                        ExistingPoint3d1.Add(XUnitsVector)

                        If Me.MirrorApexTie Then
                            XUnitsVector.Normalize()
                            XUnitsVector.Multiply(-1)
                            XUnitsVector.Multiply((Me.m_ApexStrutData.SetoutDistance + Me.m_ApexStrutData.BottomCleatThickness) * 2)
                            ExistingPoint3d1.Add(XUnitsVector)
                        End If
                    End If

                    ExistingReferencePoints.Add(ExistingPoint3d1)
                Next

            End If

            ' m_RowCount is a field, not a local: the create methods read it to pick
            ' ExistingReferencePoints.Item(m_RowCount) and to suffix every role name, so it must
            ' be the loop variable here.
            For m_RowCount = 0 To m_NumberOfRows - 1
                Select Case Me.RestraintType

                    Case "AR"
                        Me.CreateApexRestraint()
                    Case "AN"
                        Me.CreateApexNonRestraint()
                End Select
            Next

            ' Handing over the collected objects and saving only happens after every row
            ' succeeded; an exception in any row skips both.
            ThisJoint.CreatedObjects = ResultObjects
            ThisJoint.SaveData(Me)
            Dialogs.UpdateDisplays()
        Catch com As System.Runtime.InteropServices.COMException
            ' Only COM errors carrying the code 999999 have their message shown; every COM error,
            ' shown or not, cancels the rule.
            If com.ErrorCode = 999999 Then
                MessageBox.Show(com.Message, Me.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Throw New CancelRuleException
        Catch exp As System.Exception
            ' Non-COM failures are always shown and then cancel the rule, unlike in Query, where
            ' they are only shown.
            MsgBox(exp.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, ApplicationTitle)
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Always reports the same fixed feature name and success.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function
    ''' <summary>
    ''' Sets the dialog title, first-page bitmap and this joint's page before the base class adds
    ''' its own pages to pagesRet; any failure is shown with the full exception text and not
    ''' rethrown.
    ''' </summary>
    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            Me.ApplicationPrompt = 83950
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21042
            Dialogs.Add(New ZenreNiaRoofApexPage, 83951)
            MyBase.GetUserPages(pagesRet, pPropSheetData)
        Catch exp As System.Exception
            MsgBox(exp.ToString, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one non-restrained row: a cleat on each purlin, either holed (existing members) or
    ''' bolted to the purlin (new rows), then a rigid strut between the cleats fixed by two bolts at
    ''' each end through slotted holes. pattern flips every sideways offset when the row is
    ''' mirrored.
    ''' </summary>
    Private Sub CreateApexNonRestraint()
        Dim l_Sagbarobj As StraightBeam
        Dim resultObjects1 As AstObjectsArr
        Dim BottomObj1Bolt As Bolt
        Dim BottomObj1Bolt1 As Bolt
        Dim BottomObj1Bolt2 As Bolt
        Dim BottomObj1Bolt3 As Bolt
        Dim resultObjects2 As AstObjectsArr
        Dim Cleat1 As StraightBeam
        Dim Cleat2 As StraightBeam
        Dim ApexTieWidth As Double
        Dim l_bpoint As Point3d
        Dim l_bpoint1 As Point3d
        Dim holeRole As Role
        Dim Hole1 As Hole
        Dim Hole2 As Hole
        Dim pattern As Integer

        Dim Op1Point1 As New Point3d
        Dim Op1Point2 As New Point3d
        Dim Op2Point3 As New Point3d
        Dim Op2Point4 As New Point3d
        Dim locSys As CS3d
        Dim mirplane As plane
        Dim op3Point As Point3d
        Dim tempVector As New Vector3d
        op3Point = New Point3d
        mirplane = New plane

        ' pattern is +1 normally and -1 when mirrored, and it multiplies every X offset below so
        ' the whole row lands on the other side.
        pattern = 1
        If Me.MirrorApexTie Then pattern = -1

        Op1Point1.setFrom(Me.SystemCS1.Origin)

        tempVector.setFrom(Me.SystemCS1.XAxis())

        ' Projecting SystemCS1's origin onto the plane through the row's reference point with
        ' normal along X moves it along X into this row.
        mirplane.CreateFromPointAndNormal(Me.ExistingReferencePoints.Item(m_RowCount), tempVector)

        Op1Point1.orthoProject(mirplane)

        tempVector.setFrom(Me.SystemCS1.ZAxis())
        tempVector.Normalize()
        ' Moves from the purlin centre to midway between the two gauge lines: Height 200,
        ' GaugeLine1 40 and GaugeLine2 70 give 40 + 35 - 100 = -25. Op1Point2 keeps this midpoint
        ' for the strut.
        tempVector.Multiply(Me.PurlinData.GaugeLine1 + Me.PurlinData.GaugeLine2 / 2 - Me.PurlinData.Height / 2)
        Op1Point1.Add(tempVector)
        Op1Point2.setFrom(Op1Point1)

        'translation vector to apex bolts
        tempVector.setFrom(Me.SystemCS1.ZAxis)
        tempVector.Normalize()
        ' The cleat is centred on that midpoint: one end is half a cleat length up Z, and
        ' multiplying the half-length vector by -2 puts the other end a full length back, half a
        ' length below.
        tempVector.Multiply(Me.m_ApexStrutData.BottomCleatLength / 2)
        Op1Point1.Add(tempVector)

        Op2Point4.setFrom(Op1Point1)
        tempVector.Multiply(-2)
        Op2Point4.Add(tempVector)

        locSys = New CS3d

        ' Orientation for the cleat profile taken from SystemCS1 by a quarter turn about Y and
        ' then a reverse quarter turn about X.
        locSys.setFrom(Me.SystemCS1)
        locSys.RotateCSAroundY(Math.PI / 2)
        locSys.RotateCSAroundX(-Math.PI / 2)

        '----- Apex tie cleat

        m_ApexTieCleatRole = ConstructionHelpers.ConstructRole(Me.ApexTieCleatRoleName & "#5" & m_RowCount, eClassType.BeamClassType, False)

        RoofAntiSagBase1.EnableBeamAttributes(m_ApexTieCleatRole)

        ' Mirroring swaps the start and end points, so the profile is built in the opposite
        ' direction with the same coordinate system.
        If Me.MirrorApexTie Then
            Cleat1 = Me.ThisJoint.CreateStraightBeam(Me.m_ApexStrutData.BottomCleatClassName, Me.m_ApexStrutData.BottomCleatSectionName, Me.m_ApexTieCleatRole, Op2Point4, Op1Point1, locSys)
        Else
            Cleat1 = Me.ThisJoint.CreateStraightBeam(Me.m_ApexStrutData.BottomCleatClassName, Me.m_ApexStrutData.BottomCleatSectionName, Me.m_ApexTieCleatRole, Op1Point1, Op2Point4, locSys)
        End If

        Cleat1.refAxis = eProfRefAxis.eProfOPPOSITEWEBAXIS
        Cleat1.Material = Me.ApexTieCleatMaterial
        Cleat1.Coating = Me.ApexTieCleatCoating
        Cleat1.Denotation = Me.ApexTieCleatName
        Cleat1.Note = Me.ApexTieCleatOthers
        If Me.ApexTieCleatCommodity <> "" Then
            Cleat1.ItemNumber = Me.ApexTieCleatCommodity
        End If
        ResultObjects.Add(Cleat1)


        ' With existing members present the cleat only receives holes matching them; otherwise a
        ' bolt is created that joins the cleat to Purlin1.
        If Me.NumberOfExistingItems > 0 Then
            locSys.setFrom(Me.SystemCS1)
            ' Op1Point1 is still the upper cleat end, so stepping back half a cleat length along Z
            ' returns to the gauge-line midpoint before the X offset is applied.
            op3Point.setFrom(Op1Point1)
            tempVector.setFrom(locSys.ZAxis)
            tempVector.Normalize()
            tempVector.Multiply(Me.m_ApexStrutData.BottomCleatLength / -2)
            op3Point.Add(tempVector)
            tempVector.setFrom(locSys.XAxis)
            tempVector.Normalize()
            tempVector.Multiply((Me.m_ApexStrutData.SetoutDistance + Me.m_ApexStrutData.BottomCleatThickness) * pattern)
            op3Point.Add(tempVector)

            locSys.Origin = op3Point
            locSys.RotateCSAroundX(Math.PI / 2)

            Dim TmpHole1 As Hole
            Dim tmpRole As Role = ThisJoint.CreateRole("Hole#1")
            ' The hole diameter is the web bolt diameter plus 2, and the rectangular arranger is
            ' given GaugeLine2 as its spacing and the brace record's gauge-line count.
            TmpHole1 = Cleat1.CreateHolePattern(tmpRole, eHoleType.eBasicHoleHorizontalHole, ePatternArranger.eRectangularArranger, Me.m_ApexStrutData.WebBoltsDiameter + 2, eBeamEnd.eBeamOmEnd, locSys)
            TmpHole1.SetRectangularArrangerInfo(0, Me.PurlinData.GaugeLine2, 1, CInt(Me.m_ApexStrutData.EavesBeamGaugeLines))
            ResultObjects.Add(TmpHole1)
        Else

            '-Create bolt in C100
            locSys.setFrom(Me.SystemCS1)
            op3Point.setFrom(Op1Point1)
            tempVector.setFrom(locSys.ZAxis)
            tempVector.Normalize()
            tempVector.Multiply(Me.m_ApexStrutData.BottomCleatLength / -2)
            op3Point.Add(tempVector)
            tempVector.setFrom(locSys.XAxis)
            tempVector.Normalize()
            ' New rows use TieOffset for the bolt position, while the holed case above uses
            ' SetoutDistance + BottomCleatThickness.
            tempVector.Multiply(Me.m_ApexStrutData.TieOffset * pattern)
            op3Point.Add(tempVector)

            locSys.Origin = op3Point
            locSys.RotateCSAroundX(Math.PI / 2)

            ' One bolt group covers the gauge lines, spaced GaugeLine2, connecting the cleat and
            ' Purlin1 with a hole tolerance of 2.
            Dim purlinBolt As Bolt = ThisJoint.CreateBoltInfinitMid(Me.m_BoltRole, Me.BoltGrade, Me.BoltType, 0, Me.PurlinData.GaugeLine2, 1, Me.m_ApexStrutData.EavesBeamGaugeLines, Me.m_ApexStrutData.WebBoltsDiameter, locSys)
            purlinBolt.AssemblyLocation = eAssembleLocation.eAssembleMasterMaterial
            purlinBolt.BoltSet = Me.BoltAssembly
            purlinBolt.SetHoleTolerance(2, True)

            resultObjects1 = ThisJoint.CreateObjectsArray()
            resultObjects1.Add(Cleat1)
            resultObjects1.Add(Me.Purlin1)
            purlinBolt.Connect(resultObjects1, eAssembleLocation.eAssembleMasterMaterial)
            ResultObjects.Add(purlinBolt)
        End If

        '----- second Apex tie cleat
        Op2Point4.setFrom(Me.SystemCS2.Origin)
        ' The second cleat repeats the first on SystemCS2 and Purlin2; Op2Point3 keeps its
        ' gauge-line midpoint for the strut end.
        tempVector.setFrom(Me.SystemCS2.XAxis)

        mirplane.CreateFromPointAndNormal(Me.ExistingReferencePoints.Item(m_RowCount), tempVector)

        Op2Point4.orthoProject(mirplane)

        tempVector.setFrom(Me.SystemCS2.ZAxis)
        tempVector.Normalize()
        tempVector.Multiply(Me.PurlinData.GaugeLine1 + Me.PurlinData.GaugeLine2 / 2 - Me.PurlinData.Height / 2)
        Op2Point4.Add(tempVector)
        Op2Point3.setFrom(Op2Point4)

        'translation vector to apex bolts
        tempVector.setFrom(Me.SystemCS2.ZAxis)
        tempVector.Normalize()
        tempVector.Multiply(Me.m_ApexStrutData.BottomCleatLength / 2)
        Op2Point4.Add(tempVector)

        tempVector.Multiply(-2)
        ' Op1Point1 is reused here as the second cleat's upper end, overwriting the first cleat's
        ' value, which is no longer needed.
        Op1Point1.setFrom(Op2Point4)
        Op2Point4.Add(tempVector)

        ' A half turn about Z is added compared with the first cleat's orientation, and the start
        ' and end order is swapped for both the mirrored and the plain case.
        locSys.setFrom(Me.SystemCS2)
        locSys.RotateCSAroundZ(Math.PI)
        locSys.RotateCSAroundY(Math.PI / 2)
        locSys.RotateCSAroundX(Math.PI / 2)

        Me.m_ApexTieCleatRole = ConstructionHelpers.ConstructRole(Me.ApexTieCleatRoleName & "#6" & CStr(Me.m_RowCount), eClassType.BeamClassType, False)

        RoofAntiSagBase1.EnableBeamAttributes(Me.m_ApexTieCleatRole)

        If Me.MirrorApexTie Then
            Cleat2 = Me.ThisJoint.CreateStraightBeam(Me.m_ApexStrutData.BottomCleatClassName, Me.m_ApexStrutData.BottomCleatSectionName, Me.m_ApexTieCleatRole, Op1Point1, Op2Point4, locSys)
        Else
            Cleat2 = Me.ThisJoint.CreateStraightBeam(Me.m_ApexStrutData.BottomCleatClassName, Me.m_ApexStrutData.BottomCleatSectionName, Me.m_ApexTieCleatRole, Op2Point4, Op1Point1, locSys)
        End If

        Cleat2.refAxis = eProfRefAxis.eProfOPPOSITEWEBAXIS
        Cleat2.Material = Me.ApexTieCleatMaterial
        Cleat2.Coating = Me.ApexTieCleatCoating
        Cleat2.Denotation = Me.ApexTieCleatName
        Cleat2.Note = Me.ApexTieCleatOthers

        If Me.ApexTieCleatCommodity <> "" Then
            Cleat2.ItemNumber = Me.ApexTieCleatCommodity
        End If
        ResultObjects.Add(Cleat2)

        If Me.NumberOfExistingItems > 0 Then
            locSys.setFrom(Me.SystemCS2)
            op3Point.setFrom(Op1Point1)
            tempVector.setFrom(locSys.ZAxis)
            tempVector.Normalize()
            tempVector.Multiply(Me.m_ApexStrutData.BottomCleatLength / -2)
            op3Point.Add(tempVector)
            tempVector.setFrom(locSys.XAxis)
            tempVector.Normalize()
            ' The X offsets on this side carry an extra factor of -1 compared with the first
            ' cleat, for both the holes and the bolt below.
            tempVector.Multiply((Me.m_ApexStrutData.SetoutDistance + Me.m_ApexStrutData.BottomCleatThickness) * -1 * pattern)
            op3Point.Add(tempVector)

            locSys.Origin = op3Point
            locSys.RotateCSAroundX(Math.PI / 2)

            Dim TmpHole2 As Hole
            Dim tmpRole As Role = ThisJoint.CreateRole("Hole#1")

            TmpHole2 = Cleat2.CreateHolePattern(tmpRole, eHoleType.eBasicHoleHorizontalHole, ePatternArranger.eRectangularArranger, Me.m_ApexStrutData.WebBoltsDiameter + 2, eBeamEnd.eBeamOmEnd, locSys)
            TmpHole2.SetRectangularArrangerInfo(0, Me.PurlinData.GaugeLine2, 1, CInt(Me.m_ApexStrutData.EavesBeamGaugeLines))
            ResultObjects.Add(TmpHole2)
        Else

            '-Create bolt in C100

            locSys.setFrom(Me.SystemCS2)
            op3Point.setFrom(Op1Point1)
            tempVector.setFrom(locSys.ZAxis)
            tempVector.Normalize()
            tempVector.Multiply(Me.m_ApexStrutData.BottomCleatLength / -2)
            op3Point.Add(tempVector)
            tempVector.setFrom(locSys.XAxis)
            tempVector.Normalize()
            tempVector.Multiply(Me.m_ApexStrutData.TieOffset * -1 * pattern)
            op3Point.Add(tempVector)

            locSys.Origin = op3Point
            locSys.RotateCSAroundX(Math.PI / 2)
            Dim purlinBolt As Bolt = ThisJoint.CreateBoltInfinitMid(Me.m_BoltRole, Me.BoltGrade, Me.BoltType, 0, Me.PurlinData.GaugeLine2, 1, Me.m_ApexStrutData.EavesBeamGaugeLines, Me.m_ApexStrutData.WebBoltsDiameter, locSys)
            purlinBolt.AssemblyLocation = eAssembleLocation.eAssembleMasterMaterial
            purlinBolt.BoltSet = Me.BoltAssembly
            purlinBolt.SetHoleTolerance(2, True)
            resultObjects1 = ThisJoint.CreateObjectsArray()
            resultObjects1.Add(Cleat2)
            resultObjects1.Add(Me.Purlin2)
            purlinBolt.Connect(resultObjects1, eAssembleLocation.eAssembleMasterMaterial)
            ResultObjects.Add(purlinBolt)
        End If

        '-----RIGID APEX STRUT --------------------

        tempVector.setFrom(Me.SystemCS1.ZAxis)
        ' The strut ends start from the two gauge-line midpoints, moved up each purlin's Z by half
        ' a cleat length less WebBendDistance.
        tempVector.Normalize()
        tempVector.Multiply(Me.m_ApexStrutData.BottomCleatLength / 2 - Me.m_ApexStrutData.WebBendDistance)
        Op1Point2.Add(tempVector)
        tempVector.setFrom(Me.SystemCS2.ZAxis)
        tempVector.Normalize()
        tempVector.Multiply(Me.m_ApexStrutData.BottomCleatLength / 2 - Me.m_ApexStrutData.WebBendDistance)
        Op2Point3.Add(tempVector)

        ' The strut is pushed sideways along SystemCS1's X by the cleat's profile width, in the
        ' pattern's direction, and both ends use the same vector.
        ApexTieWidth = Cleat1.getProfType.getGeometricalData(eProfCommonData.eProfWidth)

        tempVector.setFrom(Me.SystemCS1.XAxis)
        tempVector.Normalize()
        tempVector.Multiply(ApexTieWidth * pattern)
        Op1Point2.Add(tempVector)
        Op2Point3.Add(tempVector)

        tempVector.setFrom(Me.SystemCS1.YAxis)
        tempVector.Normalize()
        ' Each end is raised along its own coordinate system's Y by BottomPointOffset.
        tempVector.Multiply(Me.m_ApexStrutData.BottomPointOffset)

        Op1Point2.Add(tempVector)
        tempVector.setFrom(Me.SystemCS2.YAxis)
        tempVector.Normalize()
        tempVector.Multiply(Me.m_ApexStrutData.BottomPointOffset)
        Op2Point3.Add(tempVector)


        l_bpoint = New Point3d
        l_bpoint1 = New Point3d

        ' The bolt centres are recorded before the ends are extended, so the holes and bolts stay
        ' at these points and not at the strut ends.
        l_bpoint.setFrom(Op1Point2)
        l_bpoint1.setFrom(Op2Point3)

        Dim pVector As New Vector3d
        ' Both ends are pushed outward along the strut line by BottomEndDistance, so the strut is
        ' 2 × BottomEndDistance longer than the distance between its bolt centres.
        tempVector = Op2Point3.Subtract(Op1Point2)
        tempVector.Normalize()
        tempVector.Multiply(Me.m_ApexStrutData.BottomEndDistance)
        Op2Point3.Add(tempVector)
        tempVector.Multiply(-1)
        Op1Point2.Add(tempVector)

        pVector.setFrom(Me.SystemCS1.ZAxis)
        mirplane.CreateFromPointAndNormal(Me.SystemCS1.Origin, tempVector)

        ' Projecting SystemCS1's Z onto the plane normal to the strut keeps only the part
        ' perpendicular to the strut, so adding TieOffset along it shifts the strut sideways
        ' without changing its length.
        pVector.Project(mirplane)
        pVector.Normalize()
        pVector.Multiply(Me.m_ApexStrutData.TieOffset)
        Op1Point2.Add(pVector)
        Op2Point3.Add(pVector)

        locSys.setFrom(Me.SystemCS1)
        locSys.RotateCSAroundZ(Math.PI / 2)

        ' Mirrored rows turn the profile a half turn about X instead of a quarter turn.
        If Me.MirrorApexTie Then
            locSys.RotateCSAroundX(Math.PI)
        Else
            locSys.RotateCSAroundX(Math.PI / 2)
        End If

        Me.m_RigidApexTieRole = ConstructionHelpers.ConstructRole(Me.RigidApexRoleName & "#4" & m_RowCount, eClassType.BeamClassType, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_RigidApexTieRole)
        l_Sagbarobj = Me.ThisJoint.CreateStraightBeam(Me.m_ApexStrutData.TieClassName, Me.m_ApexStrutData.TieSectionName, Me.m_RigidApexTieRole, Op1Point2, Op2Point3, locSys)

        l_Sagbarobj.refAxis = eProfRefAxis.eProfOPPOSITEWEBAXIS

        l_Sagbarobj.Material = Me.RigidApexMaterial
        l_Sagbarobj.Coating = Me.RigidApexCoating
        l_Sagbarobj.Denotation = Me.RigidApexName
        l_Sagbarobj.Note = Me.RigidApexOthers
        If Me.RigidApexCommodity <> "" Then
            l_Sagbarobj.ItemNumber = Me.RigidApexCommodity
        End If

        ' The strut is the main part of its assembly, carrying the rigid-apex prefix and the lot
        ' or phase.
        l_Sagbarobj.IsMainPart = True
        l_Sagbarobj.MainPartPrefix = RigidApexPrefix
        l_Sagbarobj.Assembly = Me.LotOrPhase
        ResultObjects.Add(l_Sagbarobj)

        locSys.setFrom(Me.SystemCS1)
        locSys.RotateCSAroundY(Math.PI / 2)
        locSys.Origin = l_bpoint
        ' The hole coordinate system is turned back 15 degrees, half of the 30-degree arc that the
        ' 2π/12 factor in the slot length below represents.
        locSys.RotateCSAroundZ(-15 * Math.PI / 180)

        holeRole = ThisJoint.CreateRole("Hole")

        Hole1 = Cleat1.CreateHolePattern(holeRole, eHoleType.eRotattingHole, ePatternArranger.eCircularArranger, Me.m_ApexStrutData.BottomBoltsDiameter + 2, eBeamEnd.eEndEndUp, locSys)

        Hole1.SetCircularArrangerInfo(Me.m_ApexStrutData.BottomHolesPitch, 1)

        ' Slot length is BottomHolesPitch × 2π/12 plus the diameter plus 2: pitch 50 and diameter
        ' 12 give about 26.2 + 14 = 40.2.
        Hole1.SetHoleSlotLength(Me.m_ApexStrutData.BottomHolesPitch * Math.PI * 2 / 12 + Me.m_ApexStrutData.BottomBoltsDiameter + 2)
        ResultObjects.Add(Hole1)
        ' Bolts take their orientation from the strut's middle coordinate system, with an extra
        ' turn for mirrored rows, but are centred on the recorded bolt centre.
        locSys.setFrom(l_Sagbarobj.getSysCSMid)

        If Me.MirrorApexTie Then
            locSys.RotateCSAroundX(Math.PI / 2)
            locSys.RotateCSAroundY(Math.PI)
        End If

        op3Point.setFrom(l_bpoint)
        locSys.Origin = op3Point

        ' The first bolt at each end joins the cleat and the strut.
        BottomObj1Bolt = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltRole, Me.BoltGrade, Me.BoltType, Me.m_ApexStrutData.BottomHolesPitch, 0, 1, 1, Me.m_ApexStrutData.BottomBoltsDiameter, locSys)
        BottomObj1Bolt.AssemblyLocation = eAssembleLocation.eAssembleSlaveMaterial1 ' first material is slave material1
        BottomObj1Bolt.BoltSet = Me.BoltAssembly
        BottomObj1Bolt.SetHoleTolerance(2, True)

        resultObjects2 = ThisJoint.CreateObjectsArray()
        resultObjects2.Add(Cleat1)
        resultObjects2.Add(l_Sagbarobj)
        BottomObj1Bolt.Connect(resultObjects2, eAssembleLocation.eAssembleSlaveMaterial1)
        ResultObjects.Add(BottomObj1Bolt)

        ' The second bolt is one BottomHolesPitch along the bolt X axis from the first, on the
        ' side chosen by mirroring, and it connects only the strut.
        tempVector.setFrom(locSys.XAxis)
        tempVector.Normalize()
        If Me.MirrorApexTie Then
            tempVector.Multiply(Me.m_ApexStrutData.BottomHolesPitch)
        Else
            tempVector.Multiply(Me.m_ApexStrutData.BottomHolesPitch * -1)
        End If

        op3Point.Add(tempVector)
        locSys.Origin = op3Point
        BottomObj1Bolt1 = ThisJoint.CreateBoltInfinitMid(Me.m_BoltRole, Me.BoltGrade, Me.BoltType, Me.m_ApexStrutData.BottomHolesPitch, 0, 1, 1, Me.m_ApexStrutData.BottomBoltsDiameter, locSys)
        BottomObj1Bolt1.AssemblyLocation = eAssembleLocation.eAssembleSlaveMaterial1 ' first material is slave material1
        BottomObj1Bolt1.BoltSet = Me.BoltAssembly
        BottomObj1Bolt1.SetHoleTolerance(2, True)
        ' These second bolts pass through the strut alone and get 3 added to their binding length.
        BottomObj1Bolt1.BindingLengthAddition = 3
        resultObjects2 = ThisJoint.CreateObjectsArray()
        resultObjects2.Add(l_Sagbarobj)

        BottomObj1Bolt1.Connect(resultObjects2, eAssembleLocation.eAssembleSlaveMaterial1)
        ResultObjects.Add(BottomObj1Bolt1)

        '  ---------------- locsys2
        locSys.setFrom(Me.SystemCS2)
        ' The same slotted hole and bolt pair is repeated on the second cleat, with the pitch
        ' offset sign reversed compared with the first end.
        locSys.RotateCSAroundY(Math.PI / 2)
        locSys.Origin = l_bpoint1
        locSys.RotateCSAroundZ(-15 * Math.PI / 180)

        Hole2 = Cleat2.CreateHolePattern(holeRole, eHoleType.eRotattingHole, ePatternArranger.eCircularArranger, Me.m_ApexStrutData.BottomBoltsDiameter + 2, eBeamEnd.eEndEndUp, locSys)
        Hole2.SetCircularArrangerInfo(Me.m_ApexStrutData.BottomHolesPitch, 1)
        Hole2.SetHoleSlotLength(Me.m_ApexStrutData.BottomHolesPitch * Math.PI * 2 / 12 + Me.m_ApexStrutData.BottomBoltsDiameter + 2)
        ResultObjects.Add(Hole2)
        locSys.setFrom(l_Sagbarobj.getSysCSMid)

        If Me.MirrorApexTie Then
            locSys.RotateCSAroundX(Math.PI / 2)
            locSys.RotateCSAroundY(Math.PI)
        End If

        op3Point.setFrom(l_bpoint1)
        locSys.Origin = op3Point

        BottomObj1Bolt2 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltRole, Me.BoltGrade, Me.BoltType, Me.m_ApexStrutData.BottomHolesPitch, 0, 1, 1, Me.m_ApexStrutData.BottomBoltsDiameter, locSys)
        BottomObj1Bolt2.AssemblyLocation = eAssembleLocation.eAssembleSlaveMaterial1 ' first material is slave material1
        BottomObj1Bolt2.BoltSet = Me.BoltAssembly
        BottomObj1Bolt2.SetHoleTolerance(2, True)
        resultObjects2 = ThisJoint.CreateObjectsArray()
        resultObjects2.Add(Cleat2)
        resultObjects2.Add(l_Sagbarobj)

        BottomObj1Bolt2.Connect(resultObjects2, eAssembleLocation.eAssembleSlaveMaterial1)
        ResultObjects.Add(BottomObj1Bolt2)

        tempVector.setFrom(locSys.XAxis)
        tempVector.Normalize()
        If Me.MirrorApexTie Then
            tempVector.Multiply(Me.m_ApexStrutData.BottomHolesPitch * -1)
        Else
            tempVector.Multiply(Me.m_ApexStrutData.BottomHolesPitch)

        End If
        op3Point.Add(tempVector)
        locSys.Origin = op3Point
        BottomObj1Bolt3 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltRole, Me.BoltGrade, Me.BoltType, Me.m_ApexStrutData.BottomHolesPitch, 0, 1, 1, Me.m_ApexStrutData.BottomBoltsDiameter, locSys)
        BottomObj1Bolt3.AssemblyLocation = eAssembleLocation.eAssembleSlaveMaterial1 ' first material is slave material1
        BottomObj1Bolt3.BoltSet = Me.BoltAssembly
        BottomObj1Bolt3.SetHoleTolerance(2, True)
        BottomObj1Bolt3.BindingLengthAddition = 3
        resultObjects2 = ThisJoint.CreateObjectsArray()
        resultObjects2.Add(l_Sagbarobj)
        BottomObj1Bolt3.Connect(resultObjects2, eAssembleLocation.eAssembleSlaveMaterial1)
        ResultObjects.Add(BottomObj1Bolt3)

    End Sub
    ''' <summary>
    ''' Builds one restrained row. Above 5 degrees of slope it makes two stiffener legs rising from
    ''' the purlins and a cross member between their tops, mitred and welded; at 5 degrees or less
    ''' it makes only a tie between the purlins. New rows also get holes in both purlins.
    ''' </summary>
    Private Sub CreateApexRestraint()
        Dim SagbarObj1 As StraightBeam
        Dim SagbarObj2 As StraightBeam
        Dim SagbarObj3 As StraightBeam
        Dim l_location1 As Point3d
        Dim l_locationvector As Vector3d
        Dim l_location2 As Point3d
        Dim l_location3 As Point3d
        Dim l_location4 As Point3d
        Dim TempPoint As Point3d
        Dim pattern As Integer
        Dim cutPlane As plane
        Dim locPlane As plane
        Dim locCS As CS3d
        Dim BeamShortening1 As BeamShortening
        Dim BeamShortening2 As BeamShortening
        Dim BeamShortening3 As BeamShortening
        Dim BeamShortening4 As BeamShortening
        Dim BeamShortening5 As BeamShortening
        Dim BeamShortening6 As BeamShortening
        Dim Weld As Weld
        Dim WeldObjectsArr As AstObjectsArr
        Dim weldpos As Point3d
        Dim holeRole As Role
        Dim hole1 As Hole
        Dim hole2 As Hole

        SagbarObj1 = Nothing
        SagbarObj2 = Nothing
        SagbarObj3 = Nothing

        l_location1 = New Point3d
        l_location2 = New Point3d
        l_location3 = New Point3d
        l_location4 = New Point3d
        l_locationvector = New Vector3d
        TempPoint = New Point3d
        locPlane = New plane

        pattern = 1
        If Me.RoofSlope1 <= 15 Then pattern = -1

        ' translation from Purlin 1 To Purlin 1 co-ordinates

        l_location1.setFrom(Me.SystemCS1.Origin)

        ' The start point sits one purlin thickness back along SystemCS1's Y from its origin
        ' before being moved into the row plane.
        l_locationvector.setFrom(Me.SystemCS1.YAxis)
        l_locationvector.Normalize()
        l_locationvector.Multiply(Me.PurlinData.Thickness * -1)
        l_location1.Add(l_locationvector)

        l_locationvector.setFrom(Me.SystemCS1.XAxis)

        locPlane.CreateFromPointAndNormal(Me.ExistingReferencePoints.Item(m_RowCount), l_locationvector)

        l_location1.orthoProject(locPlane)

        l_locationvector.setFrom(Me.SystemCS1.ZAxis)

        ' translate apex tie location to Flush Point on purlin
        l_locationvector.Normalize()

        ' Up to 15 degrees the point sits at the first gauge line, above that at the second:
        ' Height 200, GaugeLine1 40 and GaugeLine2 70 give -60 or +10 from the purlin centre.
        If Me.RoofSlope1 <= 15 Then
            l_locationvector.Multiply((Me.PurlinData.GaugeLine1) - (Me.PurlinData.Height / 2))
        Else
            l_locationvector.Multiply((Me.PurlinData.GaugeLine1 + Me.PurlinData.GaugeLine2) - (Me.PurlinData.Height / 2))
        End If

        l_location1.Add(l_locationvector)

        l_location2.setFrom(Me.SystemCS2.Origin)
        l_locationvector.setFrom(Me.SystemCS2.YAxis)
        l_locationvector.Normalize()
        l_locationvector.Multiply(Me.PurlinData.Thickness * -1)
        l_location2.Add(l_locationvector)

        l_locationvector.setFrom(Me.SystemCS2.XAxis)

        locPlane.CreateFromPointAndNormal(Me.ExistingReferencePoints.Item(m_RowCount), l_locationvector)

        l_location2.orthoProject(locPlane)

        l_locationvector.setFrom(Me.SystemCS2.ZAxis)
        l_locationvector.Normalize()
        If Me.RoofSlope1 <= 15 Then
            l_locationvector.Multiply((Me.PurlinData.GaugeLine1) - (Me.PurlinData.Height / 2))
        Else
            l_locationvector.Multiply((Me.PurlinData.GaugeLine1 + Me.PurlinData.GaugeLine2) - (Me.PurlinData.Height / 2))
        End If
        l_location2.Add(l_locationvector)

        l_location3.setFrom(l_location1)
        l_locationvector.setFrom(Me.SystemCS1.YAxis)
        l_locationvector.Normalize()
        ' The leg top is BottomPointOffset + Thickness up Y from a start that was Thickness below
        ' the origin, so it ends BottomPointOffset above the origin along Y.
        l_locationvector.Multiply(Me.m_ApexStrutData.BottomPointOffset + Me.PurlinData.Thickness)
        l_location3.Add(l_locationvector)

        ' The role is built and enabled even when no leg is created at this slope; the "#1", "#2"
        ' and "#3" tags plus the row index keep the roles distinct within and across rows.
        Me.m_SagBarRole = ConstructionHelpers.ConstructRole(Me.SagBarRoleName & "#1" & CStr(Me.m_RowCount), eClassType.BeamClassType, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_SagBarRole)

        '-- Bind Web to Existing Purlin Web
        If Me.RoofSlope1 > 5 Then
            SagbarObj1 = Me.ThisJoint.CreateStraightBeam(Me.m_ApexStrutData.StiffenerClassName, Me.m_ApexStrutData.StiffenerSectionName, Me.m_SagBarRole, l_location1, l_location3, Me.SystemCS1)
            SagbarObj1.Material = Me.SagBarMaterial
            SagbarObj1.Coating = Me.SagBarCoating
            SagbarObj1.Denotation = Me.SagBarName
            SagbarObj1.Note = Me.SagBarOthers

            If Me.SagBarCommodity <> "" Then

                SagbarObj1.ItemNumber = Me.SagBarCommodity
            End If

            SagbarObj1.IsMainPart = True
            SagbarObj1.MainPartPrefix = Me.SagBarPrefix

            SagbarObj1.Assembly = Me.LotOrPhase
            ResultObjects.Add(SagbarObj1)
        End If

        l_location4.setFrom(l_location2)

        l_locationvector.setFrom(Me.SystemCS2.YAxis)
        l_locationvector.Normalize()
        l_locationvector.Multiply(Me.m_ApexStrutData.BottomPointOffset + Me.PurlinData.Thickness)
        l_location4.Add(l_locationvector)

        Me.m_SagBarRole = ConstructionHelpers.ConstructRole(Me.SagBarRoleName & "#2" & CStr(Me.m_RowCount), eClassType.BeamClassType, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_SagBarRole)

        If Me.RoofSlope1 > 5 Then
            SagbarObj2 = Me.ThisJoint.CreateStraightBeam(Me.m_ApexStrutData.StiffenerClassName, Me.m_ApexStrutData.StiffenerSectionName, Me.m_SagBarRole, l_location2, l_location4, Me.SystemCS2)
            SagbarObj2.Material = Me.SagBarMaterial
            SagbarObj2.Coating = Me.SagBarCoating
            SagbarObj2.Denotation = Me.SagBarName
            SagbarObj2.Note = Me.SagBarOthers
            If Me.SagBarCommodity <> "" Then
                SagbarObj2.ItemNumber = Me.SagBarCommodity
            End If

            SagbarObj2.IsMainPart = True
            SagbarObj2.MainPartPrefix = Me.SagBarPrefix

            SagbarObj2.Assembly = Me.LotOrPhase
            ResultObjects.Add(SagbarObj2)
        Else

            ' Without legs the tie runs directly between the two purlin points, so the leg tops
            ' are reset to the start points.
            l_location3.setFrom(l_location1)
            l_location4.setFrom(l_location2)
        End If

        ' locating 3rd beam
        Me.m_SagBarRole = ConstructionHelpers.ConstructRole(Me.SagBarRoleName & "#3" & CStr(Me.m_RowCount), eClassType.BeamClassType, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_SagBarRole)

        ' Above 5 degrees the cross member uses the stiffener section; at 5 degrees or less it is
        ' the tie section.
        If Me.RoofSlope1 > 5 Then
            SagbarObj3 = Me.ThisJoint.CreateStraightBeam(Me.m_ApexStrutData.StiffenerClassName, Me.m_ApexStrutData.StiffenerSectionName, Me.m_SagBarRole, l_location3, l_location4, Me.SystemCS1)
        Else
            SagbarObj3 = Me.ThisJoint.CreateStraightBeam(Me.m_ApexStrutData.TieClassName, Me.m_ApexStrutData.TieSectionName, Me.m_SagBarRole, l_location3, l_location4, Me.SystemCS1)
        End If
        SagbarObj3.Material = Me.SagBarMaterial
        SagbarObj3.Coating = Me.SagBarCoating
        SagbarObj3.Denotation = Me.SagBarName
        SagbarObj3.Note = Me.SagBarOthers
        If Me.SagBarCommodity <> "" Then
            SagbarObj3.ItemNumber = Me.SagBarCommodity
        End If

        SagbarObj3.IsMainPart = True
        SagbarObj3.MainPartPrefix = Me.SagBarPrefix
        SagbarObj3.Assembly = Me.LotOrPhase
        ResultObjects.Add(SagbarObj3)

        locCS = New CS3d
        cutPlane = New plane


        If Me.RoofSlope1 > 5 Then
            cutPlane.CreateFromPointAndNormal(Me.SystemCS1.Origin, Me.SystemCS1.YAxis)
            ' Leg 1 is cut at its purlin end by the plane through SystemCS1's origin normal to its
            ' Y.
            BeamShortening2 = SagbarObj1.addBeamShortening(eBeamEnd.eEndEndUp, cutPlane)
            ResultObjects.Add(BeamShortening2)

            ' The miter between leg 1 and the cross member gives one cut plane that shortens both
            ' members, so they meet without overlap.
            locCS = SagbarObj1.GetMiterCS(SagbarObj3, eBeamEnd.eUpEndEnd)
            cutPlane.CreateFromPointAndNormal(locCS.Origin, locCS.ZAxis)
            BeamShortening1 = SagbarObj1.addBeamShortening(eBeamEnd.eUpEndEnd, cutPlane)
            ResultObjects.Add(BeamShortening1)

            BeamShortening4 = SagbarObj3.addBeamShortening(eBeamEnd.eEndEndUp, cutPlane)
            ResultObjects.Add(BeamShortening4)

            ' The miter between leg 2 and the cross member cuts the cross member's far end and leg
            ' 2's top.
            locCS = SagbarObj2.GetMiterCS(SagbarObj3, eBeamEnd.eEndEndUp)
            cutPlane.CreateFromPointAndNormal(locCS.Origin, locCS.ZAxis)
            BeamShortening5 = SagbarObj3.addBeamShortening(eBeamEnd.eUpEndEnd, cutPlane)
            ResultObjects.Add(BeamShortening5)
            BeamShortening3 = SagbarObj2.addBeamShortening(eBeamEnd.eUpEndEnd, cutPlane)
            ResultObjects.Add(BeamShortening3)

            ' Leg 2 is cut at its purlin end by the plane through SystemCS2's origin normal to its
            ' Y.
            cutPlane.CreateFromPointAndNormal(Me.SystemCS2.Origin, Me.SystemCS2.YAxis)
            BeamShortening6 = SagbarObj2.addBeamShortening(eBeamEnd.eEndEndUp, cutPlane)
            ResultObjects.Add(BeamShortening6)

            weldpos = New Point3d
            weldpos.setFrom(l_location3)

            WeldObjectsArr = ThisJoint.CreateObjectsArray()
            WeldObjectsArr.Add(SagbarObj1)
            WeldObjectsArr.Add(SagbarObj3)
            WeldObjectsArr.Add(SagbarObj2)

            ' The single weld is placed at leg 1's top but oriented by locCS, which at this point
            ' holds the second miter's coordinate system, and it connects all three members.
            Weld = Me.ThisJoint.CreateWeld(m_WeldRole, Me.UpperWeldType, Me.UpperWeldSize, weldpos, locCS)
            Weld.AssemblyLocation = eAssembleLocation.eAssembleSlaveMaterial1
            Weld.ChangeSeamType(eWeldSeam.eUpSeam, Me.UpperWeldType, Me.UpperWeldShape, Me.UpperWeldPreparation, Me.UpperWeldSize, Me.LowerWeldUpperDist)
            Weld.ChangeSeamType(eWeldSeam.eDownSeam, Me.LowerWeldType, Me.LowerWeldShape, Me.LowerWeldPreparation, Me.LowerWeldSize, Me.LowerWeldUpperDist)

            Weld.ChangeWeldInfos(Me.WeldSingleLength, Me.WeldContinuous, Me.WeldText)
            Weld.Connect(WeldObjectsArr, eAssembleLocation.eAssembleSlaveMaterial1)
            ResultObjects.Add(Weld)
        Else
            ' On shallow slopes the tie is trimmed back by Thickness + 1 at each end along its own
            ' axis: a thickness of 2 cuts 3 from each end point.
            l_locationvector.setFrom(l_location4.Subtract(l_location3))
            l_locationvector.Normalize()
            l_locationvector.Multiply(Me.PurlinData.Thickness + 1)
            TempPoint.setFrom(l_location3)
            TempPoint.Add(l_locationvector)
            cutPlane.CreateFromPointAndNormal(TempPoint, l_locationvector)
            BeamShortening4 = SagbarObj3.addBeamShortening(eBeamEnd.eEndEndUp, cutPlane)
            ResultObjects.Add(BeamShortening4)
            l_locationvector.Multiply(-1)
            TempPoint.setFrom(l_location4)
            TempPoint.Add(l_locationvector)
            cutPlane.CreateFromPointAndNormal(TempPoint, l_locationvector)
            BeamShortening5 = SagbarObj3.addBeamShortening(eBeamEnd.eUpEndEnd, cutPlane)
            ResultObjects.Add(BeamShortening5)

        End If

        ' Only new rows put holes in the purlins; rows placed on existing members skip this.
        If (Me.NumberOfExistingItems = 0) Then

            locCS.setFrom(Me.SystemCS1)
            l_locationvector.setFrom(locCS.ZAxis)
            l_locationvector.Normalize()
            l_locationvector.Multiply(Me.PurlinData.GaugeLine2 / 2)
            ' Stepping half of GaugeLine2 toward the midpoint undoes the slope-based gauge-line
            ' choice: at 10 degrees -60 + 35 and at 20 degrees +10 - 35 both give -25, midway
            ' between the gauge lines.
            If Me.RoofSlope1 > 15 Then l_locationvector.Multiply(-1)

            TempPoint.setFrom(l_location1)
            TempPoint.Add(l_locationvector)
            locCS.Origin = TempPoint
            locCS.RotateCSAroundX(Math.PI / 2)

            holeRole = ThisJoint.CreateRole("Hole#1")

            hole1 = Purlin1.CreateHolePattern(holeRole, eHoleType.eBasicHoleHorizontalHole, ePatternArranger.eRectangularArranger, Me.m_ApexStrutData.WebBoltsDiameter + 2, eBeamEnd.eBeamOmEnd, locCS)
            ' Two holes spaced GaugeLine2 about that midpoint, one per gauge line, sized to the
            ' web bolt diameter plus 2.
            hole1.SetRectangularArrangerInfo(0, Me.PurlinData.GaugeLine2, 1, 2)
            ResultObjects.Add(hole1)

            locCS.setFrom(Me.SystemCS2)
            l_locationvector.setFrom(locCS.ZAxis)
            l_locationvector.Normalize()
            l_locationvector.Multiply(Me.PurlinData.GaugeLine2 / 2)
            If Me.RoofSlope1 > 15 Then l_locationvector.Multiply(-1)
            TempPoint.setFrom(l_location2)
            TempPoint.Add(l_locationvector)
            locCS.Origin = TempPoint
            locCS.RotateCSAroundX(Math.PI / 2)

            hole2 = Purlin2.CreateHolePattern(holeRole, eHoleType.eBasicHoleHorizontalHole, ePatternArranger.eRectangularArranger, Me.m_ApexStrutData.WebBoltsDiameter + 2, eBeamEnd.eBeamOmEnd, locCS)
            hole2.SetRectangularArrangerInfo(0, Me.PurlinData.GaugeLine2, 1, 2)
            ResultObjects.Add(hole2)
        End If
    End Sub
End Class
