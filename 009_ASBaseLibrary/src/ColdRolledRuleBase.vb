Imports d = DSCGEOMCOMLib
Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' What the cold-rolled roof restraint, apex tie and side-rail restraint rules share: the
''' manufacturer, the objects created and the setting-outs of the rows.
''' </summary>
Public MustInherit Class ColdRolledRuleBase
    Inherits ASRuleBase

    Protected m_RowCount As Integer
    Protected m_NumberOfRows As Integer
    Protected m_SettingOut() As Double

    Private m_ManufacturerName As String = ""
    Private m_ResultObjects As a.AstObjectsArr
    Private m_AllowSelectingMixedSections As Boolean = False
    Private m_ReferenceProfileHint As String = ""

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Registers the setting-outs.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("SettingOut1", 0.0, ePersistency.Persistent, 1, New NonNegativeValidation, True, True)
            .Add("SettingOut2", 0.0, ePersistency.Persistent, 1, New NonNegativeValidation, True, True)
            .Add("SettingOut3", 0.0, ePersistency.Persistent, 1, New NonNegativeValidation, True, True)
            .Add("SettingOut4", 0.0, ePersistency.Persistent, 1, New NonNegativeValidation, True, True)
        End With
    End Sub

    ''' <summary>
    ''' Starts ResultObjects and the row gaps empty; the derived rules create the objects after this call.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        m_ResultObjects = ThisJoint.CreateObjectsArray()
        ' One row gap per setting-out (the rules use up to five), all 0 until the rule fills them.
        ReDim m_SettingOut(4)
    End Sub

    ''' <summary>
    ''' The setting-outs (the gaps between the rows, from the first rafter) of a standard system across
    ''' Width: one row at mid-span, or two at the thirds. Any other system keeps its own.
    ''' </summary>
    Protected Sub SetStandardSettingOuts(ByVal SystemType As String, ByVal Width As Double)
        Dim Rows As Integer
        Select Case SystemType
            Case "MidSpan"
                Rows = 2
            Case "ThirdSpan"
                Rows = 3
            Case Else
                Exit Sub
        End Select
        SettingOut1 = Width / Rows
        SettingOut2 = Width / Rows
        SettingOut3 = IIf(Rows = 3, Width / Rows, 0.0)
        SettingOut4 = 0.0
    End Sub

    ''' <summary>
    ''' Checks the purlins or rails against the manufacturer's accessories (FlagColumn as
    ''' ColdRolledSectionData.Read takes it) and, unless mixed sections are allowed, against the
    ''' first one's section. Gives the section data of the first member whose standard starts with
    ''' ReferenceProfileHint, or of the first member when none does or the hint is empty.
    ''' </summary>
    Protected Function ReferenceSectionData(ByVal Members As List(Of a.StraightBeam), ByVal FlagColumn As Short) As ColdRolledSectionData
        Dim Sections As New List(Of ColdRolledSectionData)
        For Each Member As a.StraightBeam In Members
            If Not AllowSelectingMixedSections AndAlso Member.getProfType().getKey() <> Members(0).getProfType().getKey() Then
                Throw New CancelRuleException("All purlins or rails must have the same section.")
            End If
            Sections.Add(ColdRolledSectionData.Read(Member, ManufacturerName, FlagColumn))
        Next
        If ReferenceProfileHint <> "" Then
            For Each Data As ColdRolledSectionData In Sections
                If Data.StandardKEY.StartsWith(ReferenceProfileHint, StringComparison.OrdinalIgnoreCase) Then Return Data
            Next
        End If
        Return Sections(0)
    End Function

    ''' <summary>
    ''' A new vector Length times Direction; the roof and wall systems are built with it.
    ''' </summary>
    Protected Shared Function VectorAlong(ByVal Direction As d.Vector3d, ByVal Length As Double) As d.Vector3d
        Dim Result As d.Vector3d = ConstructionHelpers.ConstructVector3d(Direction)
        Result.Multiply(Length)
        Return Result
    End Function

    ''' <summary>
    ''' Lets the user edit the attributes of the beams made with a beam role.
    ''' </summary>
    Public Shared Sub EnableBeamAttributes(ByRef BeamRole As a.Role)
        If BeamRole.ClassType <> a.eClassType.ctBeam Then Exit Sub
        For Each Code As a.eAttributeCodes In New a.eAttributeCodes() {a.eAttributeCodes.attrAxis, a.eAttributeCodes.attrDoNotSetHoles, _
                a.eAttributeCodes.attrActivateUnify, a.eAttributeCodes.attrBeam_WinHistory, a.eAttributeCodes.attrLinkingSysCS, _
                a.eAttributeCodes.attrUpdateBeam, a.eAttributeCodes.attrDoNotBack, a.eAttributeCodes.attrInputProfileAxis, _
                a.eAttributeCodes.attrBeam_BeamRotCs, a.eAttributeCodes.attrFlatInputProfileAxis, a.eAttributeCodes.attrFlatOutputProfileAxis}
            BeamRole.Attribute(Code) = 1
        Next
    End Sub

    ''' <summary>
    ''' Lets the user edit the attributes of the bolts made with a bolt role.
    ''' </summary>
    Public Shared Sub EnableBoltAttributes(ByRef BoltRole As a.Role)
        For Each Code As a.eAttributeCodes In New a.eAttributeCodes() {a.eAttributeCodes.attrBoltBoltCenteringMember, a.eAttributeCodes.attrDoNotSetBolt, _
                a.eAttributeCodes.attrBoltEquallySpaced, a.eAttributeCodes.attrBoltParallelToAxis, a.eAttributeCodes.attrBoltOffsetFromAxisOnX, _
                a.eAttributeCodes.attrBoltOffsetFromAxisOnZ}
            BoltRole.Attribute(Code) = 1
        Next
    End Sub

    ''' <summary>
    ''' When False every purlin or rail must have the section of the first; the roof and side-rail
    ''' rules set it.
    ''' </summary>
    Public Property AllowSelectingMixedSections() As Boolean
        Get
            Return m_AllowSelectingMixedSections
        End Get
        Set(ByVal Value As Boolean)
            m_AllowSelectingMixedSections = Value
        End Set
    End Property

    Public Property ReferenceProfileHint() As String
        Get
            Return m_ReferenceProfileHint
        End Get
        Set(ByVal Value As String)
            m_ReferenceProfileHint = Value
        End Set
    End Property

    Public Property ManufacturerName() As String
        Get
            Return m_ManufacturerName
        End Get
        Set(ByVal Value As String)
            m_ManufacturerName = Value
        End Set
    End Property

    ''' <summary>
    ''' The objects the rule creates; the base starts it empty on every build.
    ''' </summary>
    Public Property ResultObjects() As a.AstObjectsArr
        Get
            Return m_ResultObjects
        End Get
        Set(ByVal Value As a.AstObjectsArr)
            m_ResultObjects = Value
        End Set
    End Property

    Public Property SettingOut1() As Double
        Get
            Return CDbl(Me("SettingOut1").Value)
        End Get
        Set(ByVal Value As Double)
            Me("SettingOut1").Value = Value
        End Set
    End Property

    Public Property SettingOut2() As Double
        Get
            Return CDbl(Me("SettingOut2").Value)
        End Get
        Set(ByVal Value As Double)
            Me("SettingOut2").Value = Value
        End Set
    End Property

    Public Property SettingOut3() As Double
        Get
            Return CDbl(Me("SettingOut3").Value)
        End Get
        Set(ByVal Value As Double)
            Me("SettingOut3").Value = Value
        End Set
    End Property

    Public Property SettingOut4() As Double
        Get
            Return CDbl(Me("SettingOut4").Value)
        End Get
        Set(ByVal Value As Double)
            Me("SettingOut4").Value = Value
        End Set
    End Property
End Class

''' <summary>
''' What the roof restraint and apex tie rules share beyond that: the strut data, the weld role and
''' the bolt and weld settings.
''' </summary>
Public MustInherit Class ColdRolledRoofRuleBase
    Inherits ColdRolledRuleBase

    Protected m_StrutData As New ColdRolledStrut
    Protected m_WeldRole As a.Role

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Registers the bolt and weld settings after the setting-outs.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("BoltsType", "SET", ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("BoltsGrade", "8.8", ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("BoltsAssembly", "Standard", ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("BoltsModelRoleName", "Bolt", ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("UpperWeldType", 9, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("UpperWeldSurfaceShape", 0, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("UpperWeldPreparation", 0, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("UpperWeldSize", 6.0, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("LowerWeldType", 9, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("LowerWeldSurfaceShape", 0, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("LowerWeldPreparation", 0, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("LowerWeldSize", 6.0, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("LowerWeldDistanceFromUpper", 0.1, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("WeldSingleLength", 0.0, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("WeldContinuous", 0, ePersistency.Dynamic, 1, Nothing, True, False)
            .Add("WeldText", "", ePersistency.Dynamic, 1, Nothing, True, False)
        End With
    End Sub

    ''' <summary>
    ''' Creates the weld role and starts the row count at 0; the derived rules create the objects after this call.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        m_WeldRole = ConstructionHelpers.ConstructRole("Weld", a.eClassType.kWeld, False)
        m_NumberOfRows = 0
    End Sub

    Public Property BoltType() As String
        Get
            Return CStr(Me("BoltsType").Value)
        End Get
        Set(ByVal Value As String)
            Me("BoltsType").Value = Value
        End Set
    End Property

    Public Property BoltGrade() As String
        Get
            Return CStr(Me("BoltsGrade").Value)
        End Get
        Set(ByVal Value As String)
            Me("BoltsGrade").Value = Value
        End Set
    End Property

    Public Property BoltAssembly() As String
        Get
            Return CStr(Me("BoltsAssembly").Value)
        End Get
        Set(ByVal Value As String)
            Me("BoltsAssembly").Value = Value
        End Set
    End Property

    Public Property BoltRoleName() As String
        Get
            Return CStr(Me("BoltsModelRoleName").Value)
        End Get
        Set(ByVal Value As String)
            Me("BoltsModelRoleName").Value = Value
        End Set
    End Property

    Public ReadOnly Property UpperWeldType() As Integer
        Get
            Return CInt(Me("UpperWeldType").Value)
        End Get
    End Property

    Public ReadOnly Property UpperWeldShape() As Integer
        Get
            Return CInt(Me("UpperWeldSurfaceShape").Value)
        End Get
    End Property

    Public ReadOnly Property UpperWeldPreparation() As Integer
        Get
            Return CInt(Me("UpperWeldPreparation").Value)
        End Get
    End Property

    Public ReadOnly Property UpperWeldSize() As Double
        Get
            Return CDbl(Me("UpperWeldSize").Value)
        End Get
    End Property

    Public ReadOnly Property LowerWeldType() As Integer
        Get
            Return CInt(Me("LowerWeldType").Value)
        End Get
    End Property

    Public ReadOnly Property LowerWeldShape() As Integer
        Get
            Return CInt(Me("LowerWeldSurfaceShape").Value)
        End Get
    End Property

    Public ReadOnly Property LowerWeldPreparation() As Integer
        Get
            Return CInt(Me("LowerWeldPreparation").Value)
        End Get
    End Property

    Public ReadOnly Property LowerWeldSize() As Double
        Get
            Return CDbl(Me("LowerWeldSize").Value)
        End Get
    End Property

    Public ReadOnly Property LowerWeldUpperDist() As Double
        Get
            Return CDbl(Me("LowerWeldDistanceFromUpper").Value)
        End Get
    End Property

    Public ReadOnly Property WeldSingleLength() As Double
        Get
            Return CDbl(Me("WeldSingleLength").Value)
        End Get
    End Property

    Public ReadOnly Property WeldContinuous() As Integer
        Get
            Return CInt(Me("WeldContinuous").Value)
        End Get
    End Property

    Public ReadOnly Property WeldText() As String
        Get
            Return CStr(Me("WeldText").Value)
        End Get
    End Property
End Class
