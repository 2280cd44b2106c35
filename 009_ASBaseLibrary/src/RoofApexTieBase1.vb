Imports d = DSCGEOMCOMLib
Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Base of the cold-rolled apex tie rules (ties between the two purlins on either side of the
''' ridge). Query selects the two apex purlins, then the existing ties to follow or, on Escape, the
''' two rafters of the bay. CreateObjects builds a roof system on each side of the apex (x along the
''' purlins, y up the slope towards the apex, z the roof normal pointing up; the origin lies under
''' the purlin, in the plane of the rafter or purlin end at the low x end), the slope, the width of
''' the bay and the points where the existing ties cross the first purlin.
''' </summary>
Public MustInherit Class RoofApexTieBase1
    Inherits ColdRolledRoofRuleBase

    Private Const PROMPT_FIRST_PURLIN As Integer = 83033
    Private Const PROMPT_SECOND_PURLIN As Integer = 83034
    Private Const PROMPT_EXISTING_TIES As Integer = 83035
    Private Const PROMPT_FIRST_RAFTER As Integer = 83036
    Private Const PROMPT_SECOND_RAFTER As Integer = 83037
    Private Const P_NUMBER_OF_EXISTING_ITEMS As String = "NumberOfExistingItems"

    ''' <summary>
    ''' The sections of restrained apex ties; the derived constructors set them.
    ''' </summary>
    Protected m_RestrainedNames() As String = New String() {}

    Private m_Purlin1 As a.StraightBeam
    Private m_Purlin2 As a.StraightBeam
    Private m_SystemCS1 As d.CS3d
    Private m_SystemCS2 As d.CS3d
    Private m_RoofSlope1 As Double
    Private m_RoofWidth As Double
    Private m_PurlinData As New ColdRolledSectionData
    Private m_ExistingItems As a.AstObjectsArr
    Private m_ExistingReferencePoints As d.Point3dArray

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Registers the keys of every apex tie rule; the derived constructors call it.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("ApexSystemType", "MidSpan", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("CladdingType", "Restrained", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("MirrorApexTie", False, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("RestraintType", "AN", ePersistency.Persistent, 1, Nothing, True, False)
            .Add("LotOrPhase", "", ePersistency.Persistent, 1, Nothing, True, False)
            .Add(P_NUMBER_OF_EXISTING_ITEMS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            ' The purlin's profile key selects the row of the template table.
            .Add("Purlin", "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.Table)
        End With
    End Sub

    ''' <summary>
    ''' "MidSpan", "ThirdSpan" or "UserDefined".
    ''' </summary>
    Public Property ApexSystemType() As String
        Get
            Return CStr(Me("ApexSystemType").Value)
        End Get
        Set(ByVal Value As String)
            Me("ApexSystemType").Value = Value
        End Set
    End Property

    Public Property CladdingType() As String
        Get
            Return CStr(Me("CladdingType").Value)
        End Get
        Set(ByVal Value As String)
            Me("CladdingType").Value = Value
        End Set
    End Property

    Public Property MirrorApexTie() As Boolean
        Get
            Return CBool(Me("MirrorApexTie").Value)
        End Get
        Set(ByVal Value As Boolean)
            Me("MirrorApexTie").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The restraint of the standard row: "AR" restrained or "AN" not restrained.
    ''' </summary>
    Public Property RestraintType() As String
        Get
            Return CStr(Me("RestraintType").Value)
        End Get
        Set(ByVal Value As String)
            Me("RestraintType").Value = Value
        End Set
    End Property

    Public Property LotOrPhase() As String
        Get
            Return CStr(Me("LotOrPhase").Value)
        End Get
        Set(ByVal Value As String)
            Me("LotOrPhase").Value = Value
        End Set
    End Property
#End Region

#Region "The apex found by CreateObjects"
    Public ReadOnly Property Purlin1() As a.StraightBeam
        Get
            Return m_Purlin1
        End Get
    End Property

    Public ReadOnly Property Purlin2() As a.StraightBeam
        Get
            Return m_Purlin2
        End Get
    End Property

    ''' <summary>
    ''' The roof system on the first purlin's side.
    ''' </summary>
    Public ReadOnly Property SystemCS1() As d.CS3d
        Get
            Return m_SystemCS1
        End Get
    End Property

    ''' <summary>
    ''' The roof system on the second purlin's side; its x runs against SystemCS1's.
    ''' </summary>
    Public ReadOnly Property SystemCS2() As d.CS3d
        Get
            Return m_SystemCS2
        End Get
    End Property

    ''' <summary>
    ''' The pitch on the first purlin's side in degrees.
    ''' </summary>
    Public ReadOnly Property RoofSlope1() As Double
        Get
            Return m_RoofSlope1
        End Get
    End Property

    ''' <summary>
    ''' The distance between the rafters, or the length of the first purlin when ties exist.
    ''' </summary>
    Public ReadOnly Property RoofWidth() As Double
        Get
            Return m_RoofWidth
        End Get
    End Property

    Public ReadOnly Property PurlinData() As ColdRolledSectionData
        Get
            Return m_PurlinData
        End Get
    End Property

    ''' <summary>
    ''' The existing ties in the order of SystemCS1's x.
    ''' </summary>
    Public ReadOnly Property ExistingItems() As a.AstObjectsArr
        Get
            Return m_ExistingItems
        End Get
    End Property

    Public ReadOnly Property NumberOfExistingItems() As Integer
        Get
            Return CInt(Me(P_NUMBER_OF_EXISTING_ITEMS).Value)
        End Get
    End Property

    ''' <summary>
    ''' Where each existing tie crosses the first purlin's system line, in the order of ExistingItems.
    ''' </summary>
    Public Property ExistingReferencePoints() As d.Point3dArray
        Get
            Return m_ExistingReferencePoints
        End Get
        Set(ByVal Value As d.Point3dArray)
            m_ExistingReferencePoints = Value
        End Set
    End Property
#End Region

#Region "Host calls"
    ''' <summary>
    ''' Selects the two apex purlins, then the existing ties, or (Escape) the two rafters; the template
    ''' row of the purlin section gives the inputs.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As a.AstUI)
        MyBase.Query(pAstUI)
        Dim Inputs As a.AstObjectsArr = ThisJoint.CreateObjectsArray()
        Dim Picked As Object = Nothing
        GeneralHelpers.SelectSingleObject(pAstUI, a.eClassType.kStraightBeamObject, Picked, PROMPT_FIRST_PURLIN, False)
        Inputs.Add(Picked)
        GeneralHelpers.SelectSingleObject(pAstUI, a.eClassType.kStraightBeamObject, Picked, PROMPT_SECOND_PURLIN, False)
        Inputs.Add(Picked)
        Dim Ties As a.AstObjectsArr = Nothing
        Dim NumberOfTies As Integer = 0
        Try
            GeneralHelpers.SelectMultipleObjects(pAstUI, a.eClassType.kStraightBeamObject, Ties, PROMPT_EXISTING_TIES, False)
            For Each Tie As Object In Ties
                Inputs.Add(Tie)
            Next
            NumberOfTies = Ties.Count
        Catch ex As System.Runtime.InteropServices.COMException When ex.ErrorCode = ASErrorCodes.InputAbortCode OrElse ex.ErrorCode = ASErrorCodes.SelectionCancelCode
            GeneralHelpers.SelectSingleObject(pAstUI, a.eClassType.kStraightBeamObject, Picked, PROMPT_FIRST_RAFTER, False)
            Inputs.Add(Picked)
            GeneralHelpers.SelectSingleObject(pAstUI, a.eClassType.kStraightBeamObject, Picked, PROMPT_SECOND_RAFTER, False)
            Inputs.Add(Picked)
        End Try
        ThisJoint.InputObjects = Inputs
        Me(P_NUMBER_OF_EXISTING_ITEMS).Value = NumberOfTies
        Me("Purlin").Value = CType(Inputs(0), a.IBeam).getProfType().getKey()
        CheckTemplateTable()
    End Sub

    ''' <summary>
    ''' Checks the purlins against the manufacturer's accessories and builds the two roof systems,
    ''' the slope, the width and the existing ties' points. The derived rules create the ties after this.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        Dim Inputs As a.AstObjectsArr = ThisJoint.InputObjects
        m_Purlin1 = Inputs(0)
        m_Purlin2 = Inputs(1)
        m_PurlinData = ColdRolledSectionData.Read(m_Purlin1, ManufacturerName, 11)
        ColdRolledSectionData.Read(m_Purlin2, ManufacturerName, 11)

        ' x follows from the first purlin's slope: y climbs to the apex and z points up.
        Dim Start As d.Point3d = GeometryHelpers.CrossSectionCentre(m_Purlin1, a.eBeamEnd.kStart)
        Dim XAxis As d.Vector3d = ApexSystem(m_Purlin1, m_Purlin2, m_Purlin1.getSysCSStart().XAxis, Start).XAxis
        m_ExistingItems = ThisJoint.CreateObjectsArray()
        If NumberOfExistingItems = 0 Then
            Dim FirstRafter As d.Point3d = GeometryHelpers.CrossSectionCentre(Inputs(2), a.eBeamEnd.kStart)
            Dim SecondRafter As d.Point3d = GeometryHelpers.CrossSectionCentre(Inputs(3), a.eBeamEnd.kStart)
            Dim Width As Double = SecondRafter.Subtract(FirstRafter).DotProduct(XAxis)
            m_RoofWidth = Math.Abs(Width)
            Start = IIf(Width < 0, SecondRafter, FirstRafter)
            SetStandardSettingOuts(ApexSystemType, m_RoofWidth)
        Else
            For Index As Integer = 2 To NumberOfExistingItems + 1
                m_ExistingItems.Add(Inputs(Index))
            Next
            m_RoofWidth = m_Purlin1.SysLength
            If XAxis.DotProduct(m_Purlin1.EndPoint.Subtract(m_Purlin1.StartPoint)) < 0 Then Start = GeometryHelpers.CrossSectionCentre(m_Purlin1, a.eBeamEnd.kEnd)
        End If

        m_SystemCS1 = ApexSystem(m_Purlin1, m_Purlin2, XAxis, Start)
        Dim Backwards As d.Vector3d = ConstructionHelpers.ConstructVector3d(XAxis)
        Backwards.Multiply(-1.0)
        m_SystemCS2 = ApexSystem(m_Purlin2, m_Purlin1, Backwards, Start)
        m_RoofSlope1 = Math.Asin(Math.Min(1.0, Math.Abs(m_SystemCS1.YAxis.z))) * 180.0 / Math.PI

        m_ExistingItems = SideAntiSagBase2.SortedBy(m_ExistingItems, m_SystemCS1, 0)
        m_ExistingReferencePoints = New d.Point3dArray
        For Each Tie As a.IBeam In m_ExistingItems
            Dim Centre As d.Point3d = ConstructionHelpers.ConstructPoint3d(Tie.PhysicalCSMid.Origin)
            m_ExistingReferencePoints.Add(m_Purlin1.BeamRefAxis(a.eProfRefAxis.kXAxis, CType(Centre, Object)))
        Next
    End Sub
#End Region

    ''' <summary>
    ''' The roof system of one purlin: x as given, z the purlin's height direction turned upwards,
    ''' y = z × x turned towards the other purlin, the origin on the purlin's centre line at its
    ''' mid-height (the section's centre), in the plane through Start normal to x.
    ''' </summary>
    Private Shared Function ApexSystem(ByVal Purlin As a.StraightBeam, ByVal Other As a.StraightBeam, ByVal XAxis As d.Vector3d, ByVal Start As d.Point3d) As d.CS3d
        Dim ZAxis As d.Vector3d = ConstructionHelpers.ConstructVector3d(Purlin.getSysCSStart().ZAxis)
        ZAxis = ZAxis.Add(VectorAlong(XAxis, -ZAxis.DotProduct(XAxis)))
        ZAxis.Normalize()
        If ZAxis.z < 0 Then ZAxis.Multiply(-1.0)
        Dim YAxis As d.Vector3d = ZAxis.CrossProduct(XAxis)
        Dim Centre As d.Point3d = GeometryHelpers.CrossSectionCentre(Purlin, a.eBeamEnd.kStart)
        If GeometryHelpers.CrossSectionCentre(Other, a.eBeamEnd.kStart).Subtract(Centre).DotProduct(YAxis) < 0 Then
            ' The other purlin lies behind: turn half about z, so x runs the other way.
            YAxis.Multiply(-1.0)
            XAxis = ConstructionHelpers.ConstructVector3d(XAxis)
            XAxis.Multiply(-1.0)
        End If
        Dim CS As New d.CS3d
        CS.XAxis = XAxis
        CS.YAxis = YAxis
        CS.ZAxis = ZAxis
        Centre.Add(VectorAlong(XAxis, Start.Subtract(Centre).DotProduct(XAxis)))
        CS.Origin = Centre
        Return CS
    End Function
End Class
