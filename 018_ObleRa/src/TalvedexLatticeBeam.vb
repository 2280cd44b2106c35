' Generates a lattice beam between two selected chord assemblies: diagonal lacings zig-zag from
' node to node along a row of set-out node lines, optional extra lacings cross the gap at chosen
' nodes, and one weld joins everything. Query collects the top chord, the bottom chord and the
' node lines, stores them as input objects in that order, and creates one entry per node in six
' per-node property lists, which InField and OutField persist. CreateObjects then runs a fixed
' pipeline: system coordinate system, node sorting along its X axis, chord face planes or arcs,
' node trimming, node points, gap points, diagonal lacings, extra lacings and the weld. Each step
' reads arrays and fields filled by the steps before it, so their order cannot be changed freely.
' Node index parity, inverted by SwapLacingSlopeDirection, decides which chord each node's lacing
' point sits on.
Imports System.Windows.Forms
Imports System.Drawing
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib
Imports DSCPROFILESACCESSCOMLib
Imports ASBaseLibrary
''' <summary>
''' The three GUID constants give the COM class, its interface and its events interface their
''' identity; changing them gives the class a different COM identity.
''' </summary>
<ComClass(TalvedexLatticeBeam.ClassId, TalvedexLatticeBeam.InterfaceId, TalvedexLatticeBeam.EventsId)> _
Public Class TalvedexLatticeBeam
    Inherits ASRuleBase
    Public Const ClassId As String = "54cbea41-8ffb-473a-baeb-494e98b69439"
    Public Const InterfaceId As String = "88e78ae9-638f-4d03-b42d-eac5dbe0a94d"
    Public Const EventsId As String = "dcddb1c8-1017-4c4a-944e-62efb338d440"

    ''' <summary>
    ''' Every property wrapper below reads Me(name), so SupplyProperties must register the names
    ''' here before any wrapper is used.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' InField compares each per-node entry's version against this value and does not read
        ' entries with a higher version.
        Version = 1
        ApplicationPrompt = 91701
        DefaultsTableName = "UK1_DFT_TalvedexLatticeBeam"
        TemplateTableName = "UK1_TPT_TalvedexLatticeBeam"
        SupplyProperties()
        m_LacingToChordGap = 1
    End Sub

#Region "Properties"

#Region "Lacing Profile"

    ''' <summary>
    ''' Lacing.
    ''' </summary>
    Public Property LacingProfile() As String
        Get
            ' Like all wrappers below, this reads or writes the joint property registered under
            ' the same string in SupplyProperties, so the two strings must match.
            Return Me("LacingProfile").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingProfile").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Lacing ClassName.
    ''' </summary>
    Public Property LacingProfileClassName() As String
        Get
            Return Me("LacingProfileClassName").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingProfileClassName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Lacing SectionName.
    ''' </summary>
    Public Property LacingProfileSectionName() As String
        Get
            Return Me("LacingProfileSectionName").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingProfileSectionName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Swap Lacing Slope Direction. The default behaviour is a CSC pattern 
    ''' </summary>
    Public Property SwapLacingSlopeDirection() As Boolean
        Get
            ' Stored as an integer: the setter writes -1 for True and 0 for False, and the getter
            ' treats any non-zero value as True. When True, even nodes take their lacing point on
            ' the bottom chord instead of the top one, and every parity test in the generation
            ' steps is inverted.
            If Me("SwapLacingSlopeDirection").Value = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal pValue As Boolean)
            If pValue Then
                Me("SwapLacingSlopeDirection").Value = -1
            Else
                Me("SwapLacingSlopeDirection").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Rotate Lacings About Lacing Longitudinal Axis.
    ''' </summary>
    Public Property RotateLacings() As Boolean
        Get
            ' Same -1/0 encoding as SwapLacingSlopeDirection. When True, diagonal lacings are
            ' created with the system CS turned a quarter turn about X, and their width is taken
            ' from profile geometric data 1 instead of 2.
            If Me("RotateLacings").Value = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal pValue As Boolean)
            If pValue Then
                Me("RotateLacings").Value = -1
            Else
                Me("RotateLacings").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gap between lacings
    ''' </summary>
    Public Property GapBetweenLacings() As Double
        Get
            ' Clear gap between neighbouring lacing ends at a node; CalculateGapPoints offsets
            ' each gap point by half of it, or by all of it plus half an extra lacing width where
            ' one is inserted.
            Return Me("GapBetweenLacings").Value
        End Get
        Set(ByVal pValue As Double)
            Me("GapBetweenLacings").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Gap between nodes and chords
    ''' </summary>
    Public Property FabricationTolerance() As Double
        Get
            ' Distance kept from the chord faces: node points and extra lacing ends are moved this
            ' far off the chord surface, and calculateInnerChordLines builds its offset planes and
            ' arcs with it.
            Return Me("FabricationTolerance").Value
        End Get
        Set(ByVal pValue As Double)
            Me("FabricationTolerance").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Trim CSL 'To Face of Chord
    ''' </summary>
    Public Property TrimSystemLinesToChordFace() As Boolean
        Get
            ' When True, diagonal and extra lacing axes end at the untoleranced chord face planes
            ' or arcs; when False, they end where they cross neighbouring axes.
            Return Me("TrimSystemLinesToChordFace").Value
        End Get
        Set(ByVal pValue As Boolean)
            Me("TrimSystemLinesToChordFace").Value = pValue
        End Set
    End Property
#End Region

#Region "Additional Lacing Profile"
    ''' <summary>
    ''' Additional Lacing profile. (the vertical lacings and the lacings between free end node line and chord)
    ''' </summary>
    Public Property AdditionalLacingProfile() As String
        Get
            ' Query copies this profile's class and section names into every node's entry, and
            ' CreateObjects stores the joined class and section string here.
            Return Me("AdditionalLacingProfile").Value
        End Get
        Set(ByVal pValue As String)
            Me("AdditionalLacingProfile").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Lacing ClassName.
    ''' </summary>
    Public Property AdditionalLacingProfileClassName() As String
        Get
            Return Me("AdditionalLacingProfileClassName").Value
        End Get
        Set(ByVal pValue As String)
            Me("AdditionalLacingProfileClassName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Lacing SectionName.
    ''' </summary>
    Public Property AdditionalLacingProfileSectionName() As String
        Get
            Return Me("AdditionalLacingProfileSectionName").Value
        End Get
        Set(ByVal pValue As String)
            Me("AdditionalLacingProfileSectionName").Value = pValue
        End Set
    End Property
#End Region

#Region "Lacing Attributes"
    ''' <summary>
    ''' Lot Or Phase.
    ''' </summary>
    Public Property LotOrPhase() As String
        Get
            Return Me("LotOrPhase").Value
        End Get
        Set(ByVal pValue As String)
            Me("LotOrPhase").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Material.
    ''' </summary>
    Public Property LacingMaterial() As String
        Get
            Return Me("LacingMaterial").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingMaterial").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Coating.
    ''' </summary>
    Public Property LacingCoating() As String
        Get
            Return Me("LacingCoating").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingCoating").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Name.
    ''' </summary>
    Public Property LacingName() As String
        Get
            Return Me("LacingName").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Commodity.
    ''' </summary>
    Public Property LacingCommodity() As String
        Get
            Return Me("LacingCommodity").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingCommodity").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Lacing Left ModelRole.
    ''' </summary>
    Public Property LacingLeftModelRoleName() As String
        Get
            ' Even-indexed diagonal lacings get a role named from this value plus "#1" and the
            ' lacing index written three times.
            Return Me("LacingLeftModelRoleName").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingLeftModelRoleName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Lacing Middle ModelRole.
    ''' </summary>
    Public Property LacingMiddleModelRoleName() As String
        Get
            ' Extra lacings get a role named from this value plus "#3" and the node index written
            ' three times.
            Return Me("LacingMiddleModelRoleName").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingMiddleModelRoleName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Lacing Right ModelRole.
    ''' </summary>
    Public Property LacingRightModelRoleName() As String
        Get
            ' Odd-indexed diagonal lacings get a role named from this value plus "#2" and the
            ' lacing index written three times.
            Return Me("LacingRightModelRoleName").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingRightModelRoleName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Others.
    ''' </summary>
    Public Property LacingOthers() As String
        Get
            Return Me("LacingOthers").Value
        End Get
        Set(ByVal pValue As String)
            Me("LacingOthers").Value = pValue
        End Set
    End Property
#End Region

#Region "Set-out member Attributes"
    ''' <summary>
    ''' Material.
    ''' </summary>
    Public Property SetOutMemberMaterial() As String
        Get
            Return Me("SetOutMemberMaterial").Value
        End Get
        Set(ByVal pValue As String)
            Me("SetOutMemberMaterial").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Coating.
    ''' </summary>
    Public Property SetOutMemberCoating() As String
        Get
            Return Me("SetOutMemberCoating").Value
        End Get
        Set(ByVal pValue As String)
            Me("SetOutMemberCoating").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Name.
    ''' </summary>
    Public Property SetOutMemberName() As String
        Get
            Return Me("SetOutMemberName").Value
        End Get
        Set(ByVal pValue As String)
            Me("SetOutMemberName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Commodity.
    ''' </summary>
    Public Property SetOutMemberCommodity() As String
        Get
            Return Me("SetOutMemberCommodity").Value
        End Get
        Set(ByVal pValue As String)
            Me("SetOutMemberCommodity").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Set-out member top ModelRole.
    ''' </summary>
    Public Property SetOutMemberTopModelRoleName() As String
        Get
            ' Role given to node lines whose lacing point is on the top chord, the even nodes
            ' unless SwapLacingSlopeDirection is set.
            Return Me("SetOutMemberTopModelRoleName").Value
        End Get
        Set(ByVal pValue As String)
            Me("SetOutMemberTopModelRoleName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Set-out member bottom ModelRole.
    ''' </summary>
    Public Property SetOutMemberBottomModelRoleName() As String
        Get
            ' Role given to node lines whose lacing point is on the bottom chord, the odd nodes
            ' unless SwapLacingSlopeDirection is set.
            Return Me("SetOutMemberBottomModelRoleName").Value
        End Get
        Set(ByVal pValue As String)
            Me("SetOutMemberBottomModelRoleName").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Others.
    ''' </summary>
    Public Property SetOutMemberOthers() As String
        Get
            Return Me("SetOutMemberOthers").Value
        End Get
        Set(ByVal pValue As String)
            Me("SetOutMemberOthers").Value = pValue
        End Set
    End Property
#End Region

#Region "Upper Chord Weld Band"
    ''' <summary>
    ''' Upper chord Weld type.
    ''' </summary>
    Public Property UpperWeldType() As Integer
        Get
            Return Me("UpperWeldType").Value
        End Get
        Set(ByVal pValue As Integer)
            Me("UpperWeldType").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Upper chord Weld surface shape.
    ''' </summary>
    Public Property UpperWeldSurfaceShape() As Integer
        Get
            Return Me("UpperWeldSurfaceShape").Value
        End Get
        Set(ByVal pValue As Integer)
            Me("UpperWeldSurfaceShape").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Upper chord weld preparation.
    ''' </summary>
    Public Property UpperWeldPreparation() As Integer
        Get
            Return Me("UpperWeldPreparation").Value
        End Get
        Set(ByVal pValue As Integer)
            Me("UpperWeldPreparation").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Weld size for upper weld seam.
    ''' </summary>
    Public Property UpperWeldSize() As Double
        Get
            Return Me("UpperWeldSize").Value
        End Get
        Set(ByVal pValue As Double)
            Me("UpperWeldSize").Value = pValue
        End Set
    End Property
#End Region

#Region "Lower Chord Weld Band"
    ''' <summary>
    ''' Lower chord Weld type.
    ''' </summary>
    Public Property LowerWeldType() As Integer
        Get
            Return Me("LowerWeldType").Value
        End Get
        Set(ByVal pValue As Integer)
            Me("LowerWeldType").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Lower chord Weld surface shape.
    ''' </summary>
    Public Property LowerWeldSurfaceShape() As Integer
        Get
            Return Me("LowerWeldSurfaceShape").Value
        End Get
        Set(ByVal pValue As Integer)
            Me("LowerWeldSurfaceShape").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Lower chord weld preparation.
    ''' </summary>
    Public Property LowerWeldPreparation() As String
        Get
            ' Kept as a String; CreateObjects converts it with CInt for the last seam, so a
            ' non-numeric value throws there and the rule is cancelled.
            Return Me("LowerWeldPreparation").Value
        End Get
        Set(ByVal pValue As String)
            Me("LowerWeldPreparation").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Weld size for LOWER weld seam.
    ''' </summary>
    Public Property LowerWeldSize() As Double
        Get
            Return Me("LowerWeldSize").Value
        End Get
        Set(ByVal pValue As Double)
            Me("LowerWeldSize").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Distance between upper and lower weld seam.
    ''' </summary>
    Public Property LowerWeldDistanceFromUpper() As String
        Get
            ' A String passed straight to both ChangeSeamType calls as the seam distance; its
            ' registered default is 0.1.
            Return Me("LowerWeldDistanceFromUpper").Value
        End Get
        Set(ByVal pValue As String)
            Me("LowerWeldDistanceFromUpper").Value = pValue
        End Set
    End Property
#End Region

#Region "Weld Infos"
    ''' <summary>
    ''' Location.
    ''' </summary>
    Public Property WeldLocation() As String
        Get
            Return Me("WeldLocation").Value
        End Get
        Set(ByVal pValue As String)
            Me("WeldLocation").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Single lenght.
    ''' </summary>
    Public Property WeldSingleLength() As Double
        Get
            Return Me("WeldSingleLength").Value
        End Get
        Set(ByVal pValue As Double)
            Me("WeldSingleLength").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Continuous.
    ''' </summary>
    Public Property WeldContinuous() As Integer
        Get
            Return Me("WeldContinuous").Value
        End Get
        Set(ByVal pValue As Integer)
            Me("WeldContinuous").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Weld Text.
    ''' </summary>
    Public Property WeldText() As String
        Get
            Return Me("WeldText").Value
        End Get
        Set(ByVal pValue As String)
            Me("WeldText").Value = pValue
        End Set
    End Property
#End Region

#Region "ExtChord Properties"
    ''' <summary>
    ''' Set by Query to the number of selected node lines; it sizes every per-node array and list
    ''' and fixes how many input objects after the two chords CreateObjects reads back.
    ''' </summary>
    Public Property NumberOfNodes() As Integer
        Get
            Return Me("NumberOfNodes").Value
        End Get
        Set(ByVal pValue As Integer)
            Me("NumberOfNodes").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Bot Cord Profile
    ''' </summary>
    Public Property BottomChord() As String
        Get
            Return Me("BottomChord").Value
        End Get
        Set(ByVal pValue As String)
            Me("BottomChord").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Top Cord Profile
    ''' </summary>
    Public Property TopChord() As String
        Get
            Return Me("TopChord").Value
        End Get
        Set(ByVal pValue As String)
            Me("TopChord").Value = pValue
        End Set
    End Property
    Public Property TemplateType() As String
        Get
            ' Backed by the property registered as "Type"; CreateObjects always sets it to the
            ' literal "Type".
            Return Me("Type").Value
        End Get
        Set(ByVal pValue As String)
            Me("Type").Value = pValue
        End Set
    End Property
    ''' <summary>
    ''' Top Chord End.
    ''' </summary>
    Public Property TopChordEnd() As eBeamEnd
        Get
            ' The end picked when the top chord was selected; CalculateCS puts the system origin
            ' at the bottom chord end nearer to it.
            Return Me("TopChordEnd").Value
        End Get
        Set(ByVal pValue As eBeamEnd)
            Me("TopChordEnd").Value = pValue
        End Set
    End Property
#End Region

#End Region

#Region "Methods"

#Region "Overriden Methods"
    ''' <summary>
    ''' Registers every property with its default, persistency and version; the name strings must
    ''' match the wrappers. SavedInModel is used for the lacing inputs and chord data, Calculable
    ''' for the attribute, role and weld values.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        'BASE DATA
        MyBase.SupplyProperties()
        With JointProperties
            'Lacing
            .Add("LacingProfileClassName", "", ePersistency.SavedInModel, 1, , True, False)
            .Add("LacingProfileSectionName", "", ePersistency.SavedInModel, 1, , True, False)
            .Add("LacingProfile", "", ePersistency.SavedInModel, 1, , False, True)
            ' SwapLacingSlopeDirection and RotateLacings get integer 0 defaults to match the -1/0
            ' encoding in their wrappers, while TrimSystemLinesToChordFace is stored as a Boolean.
            .Add("SwapLacingSlopeDirection", 0, ePersistency.SavedInModel, 1, , True, True)
            .Add("RotateLacings", 0, ePersistency.SavedInModel, 1, , True, True)
            .Add("GapBetweenLacings", 0.0, ePersistency.SavedInModel, 1, , True, True)
            .Add("FabricationTolerance", 1.0, ePersistency.SavedInModel, 1, , True, True)
            .Add("TrimSystemLinesToChordFace", False, ePersistency.SavedInModel, 1, , True, True)

            '-------Additional Lacings-------
            .Add("AdditionalLacingProfileClassName", "", ePersistency.SavedInModel, 1, , True, False)
            .Add("AdditionalLacingProfileSectionName", "", ePersistency.SavedInModel, 1, , True, False)
            .Add("AdditionalLacingProfile", "", ePersistency.SavedInModel, 1, , False, True)

            'Lacing Attributes
            .Add("LotOrPhase", "", ePersistency.SavedInModel, 1, , True, False)
            ' From here on the attribute, role and weld values are registered as Calculable rather
            ' than SavedInModel.
            .Add("LacingMaterial", "", ePersistency.Calculable, 1, , True, False)
            .Add("LacingCoating", "", ePersistency.Calculable, 1, , True, False)
            .Add("LacingName", "", ePersistency.Calculable, 1, , True, False)
            .Add("LacingCommodity", "", ePersistency.Calculable, 1, , True, False)
            .Add("LacingLeftModelRoleName", "", ePersistency.Calculable, 1, , True, False)
            .Add("LacingMiddleModelRoleName", "", ePersistency.Calculable, 1, , True, False)
            .Add("LacingRightModelRoleName", "", ePersistency.Calculable, 1, , True, False)
            .Add("LacingOthers", "", ePersistency.Calculable, 1, , True, False)

            'set-out member
            .Add("SetOutMemberMaterial", "", ePersistency.Calculable, 1, , True, False)
            .Add("SetOutMemberCoating", "", ePersistency.Calculable, 1, , True, False)
            .Add("SetOutMemberName", "", ePersistency.Calculable, 1, , True, False)
            .Add("SetOutMemberCommodity", "", ePersistency.Calculable, 1, , True, False)
            .Add("SetOutMemberTopModelRoleName", "", ePersistency.Calculable, 1, , True, False)
            .Add("SetOutMemberBottomModelRoleName", "", ePersistency.Calculable, 1, , True, False)
            .Add("SetOutMemberOthers", "", ePersistency.Calculable, 1, , True, False)

            'Upper Chord Weld Band
            .Add("UpperWeldType", 9, ePersistency.Calculable, 1, , True, False)
            .Add("UpperWeldSurfaceShape", 0, ePersistency.Calculable, 1, , True, False)
            .Add("UpperWeldPreparation", 0, ePersistency.Calculable, 1, , True, False)
            .Add("UpperWeldSize", 6.0, ePersistency.Calculable, 1, , True, False)

            'Lower Chord Weld Band
            .Add("LowerWeldType", 9, ePersistency.Calculable, 1, , True, False)
            .Add("LowerWeldSurfaceShape", 0, ePersistency.Calculable, 1, , True, False)
            .Add("LowerWeldPreparation", 0, ePersistency.Calculable, 1, , True, False)
            .Add("LowerWeldSize", 6.0, ePersistency.Calculable, 1, , True, False)
            .Add("LowerWeldDistanceFromUpper", 0.1, ePersistency.Calculable, 1, , True, False)

            'Weld Infos
            .Add("WeldLocation", "Shop", ePersistency.Calculable, 1, , True, False)
            .Add("WeldSingleLength", 0.0, ePersistency.Calculable, 1, , True, False)
            .Add("WeldContinuous", 0, ePersistency.Calculable, 1, , True, False)
            .Add("WeldText", "", ePersistency.Calculable, 1, , True, False)

            'ExtChord Properties
            .Add("BottomChord", "", ePersistency.SavedInModel, 1, , False, True, eTemplateMatching.TPCLMatchingInstruction)
            .Add("TopChord", "", ePersistency.SavedInModel, 1, , False, True, eTemplateMatching.TPClInstruction)
            .Add("Type", "", ePersistency.SavedInModel, 1, , False, False)
            .Add("NumberOfNodes", 0, ePersistency.SavedInModel, 1, , False, False)
            ' vTopChordEnd is never assigned, so the default stored for TopChordEnd is the enum's
            ' zero value.
            Dim vTopChordEnd As eBeamEnd
            .Add("TopChordEnd", vTopChordEnd, ePersistency.SavedInModel, 1, , False, False)
        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the six per-node lists with default values, one entry per node as counted by
    ''' NumberOfNodes after MyBase.InField, then reads each list from the filer in turn. The list
    ''' order and the entry order must match OutField exactly, or values land in the wrong entries.
    ''' With NumberOfNodes at zero the lists stay empty and nothing is read.
    ''' </summary>
    Public Overrides Sub InField(ByVal pFiler As AstSTEELAUTOMATIONLib.IFiler)
        MyBase.InField(pFiler)
        m_LacingInserted = New JointPropertyList
        m_FreeEdnDistances = New JointPropertyList
        m_AdditionalLaceClassNames = New JointPropertyList
        m_AdditionalLaceSectionNames = New JointPropertyList
        m_AdditionalLacingWidths = New JointPropertyList
        m_RotateAdditionalLacings = New JointPropertyList
        Dim i As Integer
        ' Entry names carry the zero-based node index, matching the names and order Query creates.
        For i = 0 To CInt(NumberOfNodes - 1)
            m_LacingInserted.Add("LacingInserted_" & i, False, ePersistency.[Global], 1, , False, False)
            m_FreeEdnDistances.Add("FreeEndDistances_" & i, 0.0, ePersistency.[Global], 1, , False, False)
            m_AdditionalLaceClassNames.Add("AdditionalLaceClassName_" & i, "", ePersistency.[Global], 1, , False, False)
            m_AdditionalLaceSectionNames.Add("AdditionalLaceSectionName_" & i, "", ePersistency.[Global], 1, , False, False)
            m_AdditionalLacingWidths.Add("AdditionalLaceWidth_" & i, "", ePersistency.[Global], 1, , False, False)
            m_RotateAdditionalLacings.Add("RotateAdditionalLacings_" & i, False, ePersistency.[Global], 1, , False, False)
        Next

        Dim lVersion As Integer
        lVersion = Version
        ' Only Global entries are persisted, and every entry created here is Global.
        For Each lJointProperty As JointProperty In m_LacingInserted
            If lJointProperty.Persistent = ePersistency.[Global] Then
                ' Entries newer than the rule's version are skipped and keep their defaults.
                If lJointProperty.Version <= lVersion Then
                    lJointProperty.ReadFromFiler(pFiler)
                End If
            End If
        Next
        For Each lJointProperty As JointProperty In m_FreeEdnDistances
            If lJointProperty.Persistent = ePersistency.[Global] Then
                If lJointProperty.Version <= lVersion Then
                    lJointProperty.ReadFromFiler(pFiler)
                End If
            End If
        Next
        For Each lJointProperty As JointProperty In m_AdditionalLaceClassNames
            If lJointProperty.Persistent = ePersistency.[Global] Then
                If lJointProperty.Version <= lVersion Then
                    lJointProperty.ReadFromFiler(pFiler)
                End If
            End If
        Next
        For Each lJointProperty As JointProperty In m_AdditionalLaceSectionNames
            If lJointProperty.Persistent = ePersistency.[Global] Then
                If lJointProperty.Version <= lVersion Then
                    lJointProperty.ReadFromFiler(pFiler)
                End If
            End If
        Next
        For Each lJointProperty As JointProperty In m_AdditionalLacingWidths
            If lJointProperty.Persistent = ePersistency.[Global] Then
                If lJointProperty.Version <= lVersion Then
                    lJointProperty.ReadFromFiler(pFiler)
                End If
            End If
        Next
        For Each lJointProperty As JointProperty In m_RotateAdditionalLacings
            If lJointProperty.Persistent = ePersistency.[Global] Then
                If lJointProperty.Version <= lVersion Then
                    lJointProperty.ReadFromFiler(pFiler)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the six per-node lists in the same order InField reads them; reordering either method
    ''' makes previously saved joints read back into the wrong entries.
    ''' </summary>
    Public Overrides Sub OutField(ByVal pFiler As AstSTEELAUTOMATIONLib.IFiler)
        MyBase.OutField(pFiler)
        For Each lJointProperty As JointProperty In m_LacingInserted
            If lJointProperty.Persistent = ePersistency.[Global] Then
                lJointProperty.WriteToFiler(pFiler)
            End If
        Next
        For Each lJointProperty As JointProperty In m_FreeEdnDistances
            If lJointProperty.Persistent = ePersistency.[Global] Then
                lJointProperty.WriteToFiler(pFiler)
            End If
        Next
        For Each lJointProperty As JointProperty In m_AdditionalLaceClassNames
            If lJointProperty.Persistent = ePersistency.[Global] Then
                lJointProperty.WriteToFiler(pFiler)
            End If
        Next
        For Each lJointProperty As JointProperty In m_AdditionalLaceSectionNames
            If lJointProperty.Persistent = ePersistency.[Global] Then
                lJointProperty.WriteToFiler(pFiler)
            End If
        Next
        For Each lJointProperty As JointProperty In m_AdditionalLacingWidths
            If lJointProperty.Persistent = ePersistency.[Global] Then
                lJointProperty.WriteToFiler(pFiler)
            End If
        Next
        For Each lJointProperty As JointProperty In m_RotateAdditionalLacings
            If lJointProperty.Persistent = ePersistency.[Global] Then
                lJointProperty.WriteToFiler(pFiler)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the selection dialogue: top chord with its end, bottom chord, then node lines until
    ''' they all pass ValidateNodeLines or the user cancels. It stores the input objects as bottom
    ''' chord, top chord, then node lines in selection order, which CreateObjects reads back by
    ''' position, and starts the per-node lists with default values taken from the joint-wide extra
    ''' lacing profile. Any exception is shown when its message is non-empty and turned into
    ''' CancelRuleException.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        Dim bottomChordEnd As eBeamEnd
        Try
            MyBase.Query(pAstUI)
            m_NodeLines = ThisJoint.CreateObjectsArray
            'Select a beam from the model preselection
            GeneralHelpers.SelectSingleBeamWihtEnd(pAstUI, eClassType.clsBeamAssembly, m_TopChord, TopChordEnd, 91702, True) ' Please select the top chord.
            GeneralHelpers.SelectSingleBeamWihtEnd(pAstUI, eClassType.clsBeamAssembly, m_BottomChord, bottomChordEnd, 91701, True) ' Please select the bottom chord.
            ' Loops until the node lines pass validation; Yes on the warning reselects and any
            ' other answer cancels the rule.
            Do While True
                GeneralHelpers.SelectMultipleObjects(pAstUI, eClassType.clsStraightBeam, m_NodeLines, 91703, True) 'Please select Nodelines.
                Dim noSectionName As String = ""
                If Not ValidateNodeLines(m_NodeLines, noSectionName) Then
                    If ASMessageBox.Show(String.Format(GeneralHelpers.DatabaseUtilities.GetGUIString(91704), noSectionName, vbNewLine), ApplicationTitle, MessageBoxIcon.Warning, GeneralHelpers.DatabaseUtilities.GetGUIString(83567), GeneralHelpers.DatabaseUtilities.GetGUIString(83568), "") = ASMessageBoxResults.Yes Then
                        'Reselect nodelines.
                        Continue Do
                    Else
                        'Cancel the rule.
                        Throw New CancelRuleException
                    End If
                Else
                    Exit Do
                End If
            Loop
            ' NumberOfNodes is set from the selection count before the per-node lists are sized
            ' from it.
            NumberOfNodes = m_NodeLines.Count

            'Check direction of the two chord axes.
            Dim bChordVector As New DSCGEOMCOMLib.Vector3dClass
            Dim tCHordVector As New DSCGEOMCOMLib.Vector3dClass
            bChordVector.setFrom(m_BottomChord.getSysCSMid().XAxis)
            tCHordVector.setFrom(m_TopChord.getSysCSMid().XAxis)

            Dim resultPoints As AstObjectsArr
            resultPoints = ThisJoint.CreateObjectsArray
            resultPoints.Add(m_BottomChord)
            resultPoints.Add(m_TopChord)

            ' The lists are recreated so entries from InField or an earlier query do not survive;
            ' each node gets one entry in each list.
            m_LacingInserted = New JointPropertyList
            m_FreeEdnDistances = New JointPropertyList
            m_AdditionalLaceClassNames = New JointPropertyList
            m_AdditionalLaceSectionNames = New JointPropertyList
            m_AdditionalLacingWidths = New JointPropertyList
            m_RotateAdditionalLacings = New JointPropertyList
            Dim count As Integer
            For count = 0 To CInt(NumberOfNodes - 1)
                resultPoints.Add(m_NodeLines(count))
                m_LacingInserted.Add("LacingInserted_" & count, False, ePersistency.[Global], 1, , False, False) 'True : An additional lacing will be inserted to fill the gap between node lines.
                m_FreeEdnDistances.Add("FreeEndDistances_" & count, 0.0, ePersistency.[Global], 1, , False, False) 'Additional lace length
                ' Each node starts with the joint-wide extra lacing class and section names;
                ' CreateObjects reads them back per node.
                m_AdditionalLaceClassNames.Add("AdditionalLaceClassName_" & count, AdditionalLacingProfileClassName, ePersistency.[Global], 1, , False, False)
                m_AdditionalLaceSectionNames.Add("AdditionalLaceSectionName_" & count, AdditionalLacingProfileSectionName, ePersistency.[Global], 1, , False, False)
                ' The width starts empty; CreateObjects overwrites it with the profile dimension
                ' before CalculateGapPoints reads it as a number.
                m_AdditionalLacingWidths.Add("AdditionalLaceWidth_" & count, "", ePersistency.[Global], 1, , False, False)
                m_RotateAdditionalLacings.Add("RotateAdditionalLacings_" & count, False, ePersistency.[Global], 1, , False, False)
            Next
            ' CreateObjects relies on this order: position 0 is the bottom chord, 1 the top chord
            ' and 2 to NumberOfNodes + 1 the node lines.
            ThisJoint.InputObjects = resultPoints
        Catch ex As Exception
            ' The message box is skipped for an empty message, but the rule is cancelled either
            ' way.
            If ex.Message <> "" Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            End If
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Registers the two property pages under the joint's main title and bitmap before the base
    ''' class builds the sheet; failures cancel the rule the same way as in Query.
    ''' </summary>
    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            ApplicationPrompt = 91701
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21058
            Dialogs.Add(New TalvedexLatticeBeamPage1, 91702)
            Dialogs.Add(New TalvedexLatticeBeamPage2, 91710)
            MyBase.GetUserPages(pagesRet, pPropSheetData)
        Catch ex As Exception
            If ex.Message <> "" Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            End If
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Reports a fixed feature name and always succeeds.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the whole lattice from the stored inputs, repeating the Query validation on the
    ''' stored node lines. A failed check or any other exception in the pipeline ends in
    ''' CancelRuleException, after a message box when the message is non-empty. The created objects
    ''' are the diagonal lacings followed by everything gathered in m_ResultObjects: the diagonal
    ''' lacing shortenings, extra lacings with their shortenings, and the weld.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        Try
            MyBase.CreateObjects()
            Dim i As Integer
            m_ResultObjects = ThisJoint.CreateObjectsArray

            'Retrieving the selections from the model
            m_BottomChord = ThisJoint.InputObjects(0)
            m_TopChord = ThisJoint.InputObjects(1)
            m_NodeLines = ThisJoint.CreateObjectsArray
            ' Node lines follow the two chords in InputObjects, so node k is at position k + 2;
            ' with 4 nodes that is positions 2 to 5.
            For i = 2 To CInt(NumberOfNodes + 1)
                m_NodeLines.Add(ThisJoint.InputObjects(i))
            Next
            Dim noSectionName As String
            If Not ValidateNodeLines(m_NodeLines, noSectionName) Then
                Throw New CancelRuleException(String.Format(GeneralHelpers.DatabaseUtilities.GetGUIString(91704), noSectionName, vbNewLine))
            End If
            ' The chord profile keys and the joined profile strings are written back into the
            ' saved properties on every run.
            BottomChord = m_BottomChord.getProfType.getKey
            TopChord = m_TopChord.getProfType.getKey
            TemplateType = "Type"
            ' Class and section names are joined with a fixed separator into one string.
            LacingProfile = LacingProfileClassName & "#@§@#" & LacingProfileSectionName
            AdditionalLacingProfile = AdditionalLacingProfileClassName & "#@§@#" & AdditionalLacingProfileSectionName
            'construct corresponding roles
            m_WeldRole = ConstructionHelpers.ConstructRole("Weld", eClassType.clsWeld, False)
            With m_WeldRole
                .Attribute(143) = 1
                .Attribute(149) = 1
                .Attribute(148) = 1
            End With
            ' Order matters: CalculateCS sets m_SystemCS and m_TopChordDirection for every later
            ' step; sorting must come before trimming and node points because index parity decides
            ' which chord each node meets; calculateInnerChordLines must run before anything that
            ' calls IntersectWithChords.
            CalculateCS()
            SortingNodeLines()
            calculateInnerChordLines()
            TrimmingNodeLines()
            CalculateNodesOnChords()
            Dim lCStempProftype1 As ProfType = New ProfTypeClass
            Dim lCStempProftype2 As ProfType = New ProfTypeClass
            ' m_LacingWidth becomes the tangent circle radius in CreateLacings, so it must be set
            ' before that call.
            lCStempProftype1.createProfType(LacingProfileClassName, LacingProfileSectionName)
            If RotateLacings Then
                m_LacingWidth = lCStempProftype1.getGeometricalData(1)  'LacingProfile.Height
            Else
                m_LacingWidth = lCStempProftype1.getGeometricalData(2) 'LacingProfile.Width
            End If

            ' Node i, counted from zero, is read at entry i + 1 of the per-node lists, here as 1
            ' to NumberOfNodes, and later steps use i + 1 the same way. The computed width
            ' replaces the empty string Query stored.
            For i = 1 To CInt(NumberOfNodes)
                lCStempProftype2.createProfType(CStr(m_AdditionalLaceClassNames(i).Value), CStr(m_AdditionalLaceSectionNames(i).Value))
                If CBool(m_RotateAdditionalLacings(i).Value) Then
                    m_AdditionalLacingWidths(i).Value = lCStempProftype2.getGeometricalData(1) 'LacingProfile.Height
                Else
                    m_AdditionalLacingWidths(i).Value = lCStempProftype2.getGeometricalData(2) 'LacingProfile.Width
                End If
            Next
            m_VerticalLacings = ThisJoint.CreateObjectsArray
            ' CalculateGapPoints needs m_InnerNodes and the extra lacing widths; CreateLacings
            ' needs the gap points; CreateVerticalLacings needs m_Lacings and the free end points
            ' stored during CalculateGapPoints.
            CalculateGapPoints()
            CreateLacings() 'm_Lacings collection will be instantiated here
            CreateVerticalLacings()
            ' The weld connects both chords, every diagonal and extra lacing, and every node line.
            Dim tempObjets As AstObjectsArr
            tempObjets = ThisJoint.CreateObjectsArray
            tempObjets.Add(m_TopChord)
            tempObjets.Add(m_BottomChord)
            For Each str As StraightBeam In m_Lacings
                tempObjets.Add(str)
            Next
            For Each str As StraightBeam In m_VerticalLacings
                tempObjets.Add(str)
            Next
            For Each str As StraightBeam In m_NodeLines
                tempObjets.Add(str)
            Next
            Dim tempWeld As Weld
            ' The weld sits at m_WeldPoint, a gap point of lacing 0 chosen in CreateLacings, uses
            ' the system CS, and then has both seams set explicitly from the upper and lower band
            ' settings.
            tempWeld = ThisJoint.CreateWeld(m_WeldRole, UpperWeldType, UpperWeldSize, m_WeldPoint, m_SystemCS)
            tempWeld.AssemblyLocation = eAssembleLocation.eAssembleFirstMember
            tempWeld.ChangeSeamType(eWeldSeam.eFirstSeam, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
            tempWeld.ChangeSeamType(eWeldSeam.eLastSeam, LowerWeldType, LowerWeldSurfaceShape, CInt(LowerWeldPreparation), LowerWeldSize, LowerWeldDistanceFromUpper)
            tempWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
            tempWeld.Connect(tempObjets, eAssembleLocation.eAssembleFirstMember)
            m_ResultObjects.Add(tempWeld)

            ' Shortenings, extra lacings and the weld are appended after the diagonal lacings, so
            ' all of them are reported as created objects.
            For Each tempObj As IAstObject In m_ResultObjects
                m_Lacings.Add(tempObj)
            Next
            ThisJoint.CreatedObjects = m_Lacings
            ' Called last, after every property for this run has been set.
            ThisJoint.SaveData(Me)
        Catch ex As Exception
            If ex.Message <> "" Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            End If
            Throw New CancelRuleException
        End Try


    End Sub
#End Region

#Region "New Methods"
    ''' <summary>
    ''' Builds m_SystemCS from the cross-section centres at the four chord ends. X runs along the
    ''' bottom chord from its start to its end, Z is the normal of the plane through the top chord's
    ''' end and both bottom chord ends, and Y is Z × X. The origin and X direction are then tied to
    ''' the top chord end the user picked, and m_TopChordDirection is oriented against the resulting
    ''' X.
    ''' </summary>
    Private Sub CalculateCS()
        Dim vAxis_x As Vector3d = New Vector3dClass
        Dim vAxis_z As Vector3d = New Vector3dClass
        Dim vAxis_y As Vector3d = New Vector3dClass
        Dim directionVec As Vector3d = New Vector3dClass
        Dim pnt As Point3d = New Point3dClass
        Dim pln As plane = New planeClass
        Dim tempPoint As Point3d
        Dim leftBotPoint As Point3d = New Point3dClass
        Dim rightBotPoint As Point3d = New Point3dClass
        Dim rightTopPoint As Point3d = New Point3dClass
        Dim leftTopPoint As Point3d = New Point3dClass

        leftBotPoint = GeometryHelpers.CrossSectionCentre(m_BottomChord, eBeamEnd.be_Start)
        rightBotPoint = GeometryHelpers.CrossSectionCentre(m_BottomChord, eBeamEnd.be_End)
        rightTopPoint = GeometryHelpers.CrossSectionCentre(m_TopChord, eBeamEnd.be_End)
        leftTopPoint = GeometryHelpers.CrossSectionCentre(m_TopChord, eBeamEnd.be_Start)
        pln.CreateFromPoints(rightTopPoint, rightBotPoint, leftBotPoint)
        vAxis_x = rightBotPoint.Subtract(leftBotPoint)
        vAxis_x.Normalize()
        vAxis_z.setFrom(pln.Normal)
        vAxis_z.Normalize()
        vAxis_y = vAxis_z.CrossProduct(vAxis_x)
        vAxis_y.Normalize()
        m_SystemCS = New CS3dClass
        m_SystemCS.XAxis = vAxis_x
        m_SystemCS.YAxis = vAxis_y
        m_SystemCS.ZAxis = vAxis_z


        tempPoint = New Point3dClass
        tempPoint = m_TopChord.getSysCSAt(TopChordEnd).Origin
        ' The origin goes to the bottom chord end nearer the picked top chord end. When that is
        ' the bottom chord's end point, the half turn about Y reverses X and Z while keeping Y, so
        ' X still runs from the origin along the chord; for example, with the pick nearest
        ' rightBotPoint, X then points toward leftBotPoint.
        If leftBotPoint.DistanceTo(tempPoint) < rightBotPoint.DistanceTo(tempPoint) Then
            m_SystemCS.Origin = leftBotPoint
        Else
            m_SystemCS.Origin = rightBotPoint
            m_SystemCS.RotateCSAroundY(System.Math.PI)
        End If

        m_TopChordDirection = New Vector3dClass

        ' Top chord start-to-end direction, reversed when GetAngleWithReference reports more than
        ' π/2 from X about Z; calculateInnerChordLines and CalculateFreeEndOffset use it in place
        ' of X along the top chord.
        m_TopChordDirection = rightTopPoint.Subtract(leftTopPoint)
        m_TopChordDirection.Normalize()
        If m_SystemCS.XAxis.GetAngleWithReference(m_TopChordDirection, m_SystemCS.ZAxis) > System.Math.PI / 2 Then
            m_TopChordDirection.Multiply(-1)
        End If
    End Sub

    ''' <summary>
    ''' Reorders m_NodeLines by distance from the system origin to each node line's centre point,
    ''' measured after projecting out the Y component, so only the X and Z parts count. Distances
    ''' are lengths, so a node line behind the origin sorts by its absolute distance. An exchange
    ''' sort runs over parallel arrays of distances and beams. Example: distances 3000, 1000, 2000
    ''' give the order 1000, 2000, 3000. Every later step relies on index order matching position
    ''' along the lattice.
    ''' </summary>
    Private Sub SortingNodeLines()
        Dim tBeam As StraightBeam
        Dim arrSort(CInt(NumberOfNodes - 1)) As StraightBeam
        Dim arrXPos(CInt(NumberOfNodes - 1)) As Double
        Dim pln As plane
        pln = New planeClass
        pln.CreateFromPointAndNormal(m_SystemCS.Origin, m_SystemCS.YAxis)
        Dim tmpVec As Vector3d
        tmpVec = New Vector3dClass
        Dim objAt3Pts As DSCGEOMCOMLib.Point3d
        objAt3Pts = New DSCGEOMCOMLib.Point3dClass
        objAt3Pts.setFrom(m_SystemCS.Origin)
        Dim i As Integer, j As Integer
        For i = 0 To CInt(NumberOfNodes - 1)
            tBeam = m_NodeLines(i)
            arrSort(i) = tBeam
            ' ObjAt3Pts has Origin of Local Coordinate
            tmpVec = objAt3Pts.Subtract(tBeam.CenterPoint)
            tmpVec.Project(pln)
            ' get the distances from origin
            arrXPos(i) = tmpVec.Length
        Next
        For i = 0 To CInt(NumberOfNodes - 2)
            For j = i + 1 To CInt(NumberOfNodes - 1)
                If arrXPos(i) > arrXPos(j) Then
                    ' Swaps the two distances by addition and subtraction without a temporary; for
                    ' a = 3 and b = 1 the steps give a = 4, then b = 3, then a = 1.
                    arrXPos(i) = arrXPos(i) + arrXPos(j)
                    arrXPos(j) = arrXPos(i) - arrXPos(j)
                    arrXPos(i) = arrXPos(i) - arrXPos(j)

                    tBeam = arrSort(i)
                    arrSort(i) = arrSort(j)
                    arrSort(j) = tBeam
                End If
            Next
        Next
        'empty the nodelines array and replace the sorted array instead
        m_NodeLines = ThisJoint.CreateObjectsArray
        For i = 0 To CInt(NumberOfNodes - 1)
            m_NodeLines.Add(arrSort(i))
        Next
    End Sub

    ''' <summary>
    ''' Trims each node line to run from the bottom chord face to the top chord face (the
    ''' untoleranced planes or arcs), takes it out of BOM and numbering, and gives it the top or
    ''' bottom set-out role by index parity. Without SwapLacingSlopeDirection even nodes get the top
    ''' role, matching CalculateNodesOnChords, which puts their lacing points on the top chord; the
    ''' flag reverses both.
    ''' </summary>
    Private Sub TrimmingNodeLines()
        Dim nodeAssembly As Role = ConstructionHelpers.ConstructRole(SetOutMemberBottomModelRoleName, eClassType.clsStraightBeam, False)
        Dim nodeAssembly2 As Role = ConstructionHelpers.ConstructRole(SetOutMemberTopModelRoleName, eClassType.clsStraightBeam, False)
        nodeAssembly.Attribute(14) = eAttributeTypes.eDatabase_Roles
        nodeAssembly2.Attribute(14) = eAttributeTypes.eDatabase_Roles
        Dim tBeam As StraightBeam
        Dim i As Integer
        Dim startInsideCSL As Point3d = New Point3dClass
        Dim endInsideCSL As Point3d = New Point3dClass
        Dim startOutsideCSL As Point3d = New Point3dClass
        Dim tmpVec As Vector3d = New Vector3dClass
        For i = 0 To CInt(NumberOfNodes - 1)

            tBeam = m_NodeLines(i)
            ' Trimming
            IntersectWithChords(m_BottomChord, tBeam, startInsideCSL, True)
            IntersectWithChords(m_TopChord, tBeam, endInsideCSL)
            ' The start is always the bottom chord point and the end the top chord point, whatever
            ' the node line's original direction.
            tBeam.StartPoint = startInsideCSL
            tBeam.EndPoint = endInsideCSL

            ' Node lines stay as set-out geometry but are excluded from BOM and numbering and are
            ' not main parts.
            tBeam.SinglePartUsedForBOM = False
            tBeam.SinglePartUsedForNumbering = False
            tBeam.MainPartUsedForBOM = False
            tBeam.MainPartUsedForNumbering = False
            tBeam.IsMainPart = False


            If SwapLacingSlopeDirection Then
                If i Mod 2 = 0 Then
                    tBeam.RoleObject = nodeAssembly
                Else
                    tBeam.RoleObject = nodeAssembly2
                End If
            Else
                If i Mod 2 = 0 Then
                    tBeam.RoleObject = nodeAssembly2
                Else
                    tBeam.RoleObject = nodeAssembly
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills m_InnerNodes with each node's lacing point, where the node line's projected axis meets
    ''' the tolerance-offset face of one chord. Nodes alternate between chords by index: with 4
    ''' nodes and no swap flag, nodes 0 and 2 land on the top chord and nodes 1 and 3 on the bottom
    ''' chord.
    ''' </summary>
    Private Sub CalculateNodesOnChords()
        m_OuterNodes = New Point3d(CInt(NumberOfNodes - 1)) {}
        m_InnerNodes = New Point3d(CInt(NumberOfNodes - 1)) {}
        Dim tempNode As StraightBeam
        Dim i As Integer
        Dim startIndex As Integer = 0
        If SwapLacingSlopeDirection Then
            startIndex = 1
        End If
        For i = startIndex To CInt(NumberOfNodes - 1) Step 2
            tempNode = m_NodeLines(i)
            IntersectWithChords(m_TopChord, tempNode, m_InnerNodes(i), False, True)
        Next
        startIndex = 1
        If SwapLacingSlopeDirection Then
            startIndex = 0
        End If
        For i = startIndex To CInt(NumberOfNodes - 1) Step 2
            tempNode = m_NodeLines(i)
            IntersectWithChords(m_BottomChord, tempNode, m_InnerNodes(i), True, True)
        Next
    End Sub

    ''' <summary>
    ''' Creates one diagonal lacing between each pair of neighbouring nodes, then trims it. Lacing k
    ''' runs from node k's right gap point to node k + 1's left gap point, with its ends moved half
    ''' a lacing width toward tangent points on alternating sides so the lattice zig-zags. The
    ''' second pass sets each axis length and adds two beam shortenings per lacing, cut against the
    ''' chord each end meets. N nodes give N − 1 lacings; a single node gives none.
    ''' </summary>
    Private Sub CreateLacings()
        m_Lacings = ThisJoint.CreateObjectsArray
        Dim tempLacing As StraightBeam
        Dim tempPoint As Point3d = New Point3dClass
        Dim tempPoint2 As Point3d = New Point3dClass
        Dim lacingRole As Role
        Dim lacingRole1 As Role
        Dim lacingRole2 As Role
        Dim tempLacing1 As StraightBeam
        Dim tempLacing2 As StraightBeam
        Dim tempCSEnd As CS3d = New CS3dClass
        Dim tmpPlane As plane
        tmpPlane = New planeClass
        Dim beamShort As BeamShortening
        Dim beamShort1 As BeamShortening
        ' tempCSEnd is the creation CS for every lacing; the trimming pass later passes it to
        ' getCutOuterCS and builds cut planes from its Z axis, after all lacings exist.
        tempCSEnd.setFrom(m_SystemCS)
        If RotateLacings Then
            tempCSEnd.RotateCSAroundX(System.Math.PI / 2)
        End If
        ' m_WeldPoint is set once, to a gap point of lacing 0: its start without
        ' SwapLacingSlopeDirection, its end with it.
        m_WeldPoint = New Point3dClass
        With Me
            ' m_Count, a class field, serves as the loop counter for both passes.
            For .m_Count = 0 To CInt(NumberOfNodes - 2)
                'Create Lacing Point
                Dim lacingStartArc As Arc3d
                lacingStartArc = New Arc3dClass
                Dim lacingEndArc As Arc3d
                lacingEndArc = New Arc3dClass
                Dim lacingStartPoint As Point3d
                lacingStartPoint = New Point3dClass
                Dim lacingEndPoint As Point3d
                lacingEndPoint = New Point3dClass
                lacingStartPoint.setFrom(m_RightGapPoints(.m_Count))
                lacingEndPoint.setFrom(m_LeftGapPoints(.m_Count + 1))
                ' Circles of radius m_LacingWidth in the system XY plane around both gap points;
                ' GetTanIntersections gives the points where lines from the opposite gap point
                ' touch each circle, two when that point lies outside the circle.
                lacingStartArc.CreateFromPointAndNormal(lacingStartPoint, m_SystemCS.ZAxis, .m_LacingWidth)
                lacingEndArc.CreateFromPointAndNormal(lacingEndPoint, m_SystemCS.ZAxis, .m_LacingWidth)

                Dim startCircleIntersectionPnts As Point3dArray = New Point3dArrayClass
                Dim endCircleIntersectionPnts As Point3dArray = New Point3dArrayClass
                startCircleIntersectionPnts = lacingStartArc.GetTanIntersections(lacingEndPoint, True)
                endCircleIntersectionPnts = lacingEndArc.GetTanIntersections(lacingStartPoint, True)

                Dim startTempPoint As Point3d = New Point3dClass
                Dim endTempPoint As Point3d = New Point3dClass
                ' Upper and lower are judged by local Y in m_SystemCS. Without the swap flag an
                ' even lacing takes the upper tangent point at its start and the lower one at its
                ' end and an odd lacing the reverse; the flag inverts the parity test.
                If SwapLacingSlopeDirection Then
                    If .m_Count Mod 2 = 1 Then
                        startTempPoint = getUpperPoint(startCircleIntersectionPnts)
                        endTempPoint = getLowerPoint(endCircleIntersectionPnts)
                        If .m_Count = 0 Then
                            m_WeldPoint.setFrom(lacingStartPoint)
                        End If
                    Else
                        endTempPoint = getUpperPoint(endCircleIntersectionPnts)
                        startTempPoint = getLowerPoint(startCircleIntersectionPnts)
                        If .m_Count = 0 Then
                            m_WeldPoint.setFrom(lacingEndPoint)
                        End If
                    End If
                Else
                    If .m_Count Mod 2 = 0 Then
                        startTempPoint = getUpperPoint(startCircleIntersectionPnts)
                        endTempPoint = getLowerPoint(endCircleIntersectionPnts)
                        If .m_Count = 0 Then
                            m_WeldPoint.setFrom(lacingStartPoint)
                        End If
                    Else
                        endTempPoint = getUpperPoint(endCircleIntersectionPnts)
                        startTempPoint = getLowerPoint(startCircleIntersectionPnts)
                        If .m_Count = 0 Then
                            m_WeldPoint.setFrom(lacingEndPoint)
                        End If
                    End If
                End If
                ' Each end is the midpoint between the gap point and its chosen tangent point, so
                ' it lies half a lacing width from the gap point.
                tempPoint = GeometryHelpers.RelativePoint(startTempPoint, lacingStartPoint, 0.5)
                tempPoint2 = GeometryHelpers.RelativePoint(endTempPoint, lacingEndPoint, 0.5)

                ' Both candidate roles are built on every pass; even lacings take the left role
                ' and odd ones the right. Example for lacing 2: the left name plus "#1222".
                lacingRole1 = ConstructionHelpers.ConstructRole(LacingLeftModelRoleName & "#1" & .m_Count & .m_Count & .m_Count, eClassType.clsStraightBeam, False)
                RoofAntiSagBase1.EnableBeamAttributes(lacingRole1) 'Make beam-role attributes enabled.
                lacingRole2 = ConstructionHelpers.ConstructRole(LacingRightModelRoleName & "#2" & .m_Count & .m_Count & .m_Count, eClassType.clsStraightBeam, False)
                RoofAntiSagBase1.EnableBeamAttributes(lacingRole2) 'Make beam-role attributes enabled.
                If .m_Count Mod 2 < 1 Then
                    lacingRole = lacingRole1
                Else
                    lacingRole = lacingRole2
                End If
                tempLacing = ThisJoint.CreateStraightBeam(LacingProfileClassName, LacingProfileSectionName, lacingRole, tempPoint, tempPoint2, tempCSEnd)
                tempLacing.Material = LacingMaterial
                tempLacing.Coating = LacingCoating
                tempLacing.Denotation = LacingName
                tempLacing.Note = LacingOthers
                ' ItemNumber is only written when a commodity is given, so an empty commodity
                ' leaves the beam's own value.
                If LacingCommodity <> "" Then
                    tempLacing.ItemNumber = LacingCommodity
                End If
                tempLacing.Assembly = LotOrPhase
                m_Lacings.Add(tempLacing)
            Next
            'trimming Lacings
            For .m_Count = 0 To CInt(NumberOfNodes - 2)
                ' Every lacing already exists in this pass, so neighbouring axes are available for
                ' intersection in any order.
                tempLacing = m_Lacings(.m_Count)
                ' Trimming
                Dim tmpLine As Line3d
                tmpLine = New Line3dClass
                ' tmpLine is the lacing's own axis, used only by the neighbour-intersection
                ' branch.
                tmpLine.CreateFromVectorAndPoint(tempLacing.StartPoint, tempLacing.getSysCSStart.XAxis)

                Dim pnts As Point3dArray
                pnts = New Point3dArrayClass

                tempPoint = New Point3dClass
                tempPoint2 = New Point3dClass
                If TrimSystemLinesToChordFace Then
                    IntersectWithChords(m_TopChord, tempLacing, tempPoint)
                    IntersectWithChords(m_BottomChord, tempLacing, tempPoint2, True)
                Else
                    If .m_Count = 0 Then
                        tempLacing1 = m_NodeLines(.m_Count)
                        If .m_Count = CInt(NumberOfNodes - 2) Then
                            tempLacing2 = m_NodeLines(.m_Count + 1)
                        Else
                            tempLacing2 = m_Lacings(.m_Count + 1)
                        End If
                    ElseIf .m_Count = CInt(NumberOfNodes - 2) Then
                        tempLacing1 = m_Lacings(.m_Count - 1)
                        tempLacing2 = m_NodeLines(.m_Count + 1)
                    Else
                        tempLacing1 = m_Lacings(.m_Count - 1)
                        tempLacing2 = m_Lacings(.m_Count + 1)
                    End If
                    Dim tempLine1 As Line3d
                    tempLine1 = New Line3dClass
                    Dim tempLine2 As Line3d
                    tempLine2 = New Line3dClass
                    tempLine1.CreateFromVectorAndPoint(tempLacing1.StartPoint, tempLacing1.getSysCSStart.XAxis)
                    tempLine2.CreateFromVectorAndPoint(tempLacing2.StartPoint, tempLacing2.getSysCSStart.XAxis)
                    ' The first point from IntersectCurve is taken, so neighbouring axes must
                    ' intersect; an empty result throws and cancels the rule.
                    pnts = tempLine1.IntersectCurve(tmpLine)
                    tempPoint = pnts(0)
                    pnts = tmpLine.IntersectCurve(tempLine2)
                    tempPoint2 = pnts(0)
                End If


                ' The first computed point replaces whichever current end is nearer to it, so the
                ' lacing keeps its start and end sides.
                If getNearestEnd(tempLacing, tempPoint) = eBeamEnd.be_Start Then
                    tempLacing.StartPoint = tempPoint
                    tempLacing.EndPoint = tempPoint2
                Else
                    tempLacing.StartPoint = tempPoint2
                    tempLacing.EndPoint = tempPoint
                End If

                Dim csTempStart As CS3d = New CS3dClass
                Dim pntAtStart As eBeamEnd
                Dim pntAtEnd As eBeamEnd

                ' Each end is cut by a plane through its node point, using the Z axis of the CS
                ' getCutOuterCS returns for the chord at that node. The chord alternates with the
                ' lacing's parity, the swap flag exchanges which node gets the first cut, and
                ' EndAt picks the lacing end nearest the node point.
                If SwapLacingSlopeDirection Then
                    If .m_Count Mod 2 = 0 Then
                        tempLacing.getCutOuterCS(True, m_TopChord, tempCSEnd, csTempStart, pntAtStart, pntAtEnd, True)
                    Else
                        tempLacing.getCutOuterCS(True, m_BottomChord, tempCSEnd, csTempStart, pntAtStart, pntAtEnd, True)
                    End If

                    ' Now trim the Start
                    tmpPlane.CreateFromPointAndNormal(m_InnerNodes(.m_Count + 1), tempCSEnd.ZAxis)
                    beamShort = tempLacing.addBeamShortening(tempLacing.EndAt(m_InnerNodes(.m_Count + 1)), tmpPlane)

                    If .m_Count Mod 2 = 0 Then
                        tempLacing.getCutOuterCS(True, m_BottomChord, tempCSEnd, csTempStart, pntAtStart, pntAtEnd, True)
                    Else
                        tempLacing.getCutOuterCS(True, m_TopChord, tempCSEnd, csTempStart, pntAtStart, pntAtEnd, True)
                    End If

                    ' Now trim the End
                    tmpPlane.CreateFromPointAndNormal(m_InnerNodes(.m_Count), tempCSEnd.ZAxis)
                    beamShort1 = tempLacing.addBeamShortening(tempLacing.EndAt(m_InnerNodes(.m_Count)), tmpPlane)
                Else
                    If .m_Count Mod 2 = 0 Then
                        tempLacing.getCutOuterCS(True, m_TopChord, tempCSEnd, csTempStart, pntAtStart, pntAtEnd, True)
                    Else
                        tempLacing.getCutOuterCS(True, m_BottomChord, tempCSEnd, csTempStart, pntAtStart, pntAtEnd, True)
                    End If

                    ' Now trim the Start
                    tmpPlane.CreateFromPointAndNormal(m_InnerNodes(.m_Count), tempCSEnd.ZAxis)
                    beamShort = tempLacing.addBeamShortening(tempLacing.EndAt(m_InnerNodes(.m_Count)), tmpPlane)

                    If .m_Count Mod 2 = 0 Then
                        tempLacing.getCutOuterCS(True, m_BottomChord, tempCSEnd, csTempStart, pntAtStart, pntAtEnd, True)
                    Else
                        tempLacing.getCutOuterCS(True, m_TopChord, tempCSEnd, csTempStart, pntAtStart, pntAtEnd, True)
                    End If

                    ' Now trim the End
                    tmpPlane.CreateFromPointAndNormal(m_InnerNodes(.m_Count + 1), tempCSEnd.ZAxis)
                    beamShort1 = tempLacing.addBeamShortening(tempLacing.EndAt(m_InnerNodes(.m_Count + 1)), tmpPlane)
                End If

                ' Both shortenings join m_ResultObjects so CreateObjects reports them as created
                ' objects.
                m_ResultObjects.Add(beamShort)
                m_ResultObjects.Add(beamShort1)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Bottom chord, read from InputObjects position 0 where Query stored it.
    ''' </summary>
    Private m_BottomChord As IBeam

    ''' <summary>
    ''' Top chord, read from InputObjects position 1.
    ''' </summary>
    Private m_TopChord As IBeam

    ''' <summary>
    ''' Node lines, in position order along the lattice once SortingNodeLines has run; index parity
    ''' decides which chord each one meets.
    ''' </summary>
    Private m_NodeLines As AstObjectsArr

    ''' <summary>
    ''' Shortenings, extra lacings and the weld; CreateObjects appends them to m_Lacings.
    ''' </summary>
    Private m_ResultObjects As AstObjectsArr

    Private m_OuterNodes() As Point3d

    ''' <summary>
    ''' Per-node lacing points on the tolerance-offset chord geometry, filled by
    ''' CalculateNodesOnChords.
    ''' </summary>
    Private m_InnerNodes() As Point3d

    ''' <summary>
    ''' Per-node gap points on the negative side of the node point; lacing k ends at entry k + 1.
    ''' </summary>
    Private m_LeftGapPoints() As Point3d

    ''' <summary>
    ''' Per-node gap points on the positive side of the node point; lacing k starts at entry k.
    ''' </summary>
    Private m_RightGapPoints() As Point3d

    ''' <summary>
    ''' Per-node extra lacing end points, set only for nodes with a non-zero free end distance.
    ''' </summary>
    Private m_VerticalLaceEndPnts() As Point3d

    Private m_Count As Integer

    ''' <summary>
    ''' Diagonal lacing width or height depending on RotateLacings, used as the tangent circle
    ''' radius.
    ''' </summary>
    Private m_LacingWidth As Double

    Private m_LacingToChordGap As Double

    ''' <summary>
    ''' Per-node extra lacing widths; empty until CreateObjects stores each profile's dimension.
    ''' </summary>
    Private m_AdditionalLacingWidths As JointPropertyList

    ''' <summary>
    ''' Friend access lets other types in the assembly read and change the per-node extra lacing
    ''' profiles.
    ''' </summary>
    Friend m_AdditionalLaceClassNames As JointPropertyList

    Friend m_AdditionalLaceSectionNames As JointPropertyList

    ''' <summary>
    ''' Per-node flags: True inserts an extra lacing at that node and widens its gap.
    ''' </summary>
    Friend m_LacingInserted As JointPropertyList

    ''' <summary>
    ''' Per-node free end distance; a non-zero value moves the extra lacing's far end that far along
    ''' the opposite chord.
    ''' </summary>
    Friend m_FreeEdnDistances As JointPropertyList

    ''' <summary>
    ''' Per-node flags turning the extra lacing a quarter turn about its axis and switching its
    ''' width to the profile's other dimension.
    ''' </summary>
    Friend m_RotateAdditionalLacings As JointPropertyList

    ''' <summary>
    ''' Diagonal lacings in creation order, followed by the other created objects that CreateObjects
    ''' appends.
    ''' </summary>
    Private m_Lacings As AstObjectsArr

    ''' <summary>
    ''' Extra lacings, kept so the weld can connect them.
    ''' </summary>
    Private m_VerticalLacings As AstObjectsArr

    Private m_WeldRole As Role

    ''' <summary>
    ''' Location of the single weld, set from lacing 0 in CreateLacings.
    ''' </summary>
    Private m_WeldPoint As Point3d

    ''' <summary>
    ''' Places a right and a left gap point on either side of each node point, along the system X
    ''' axis projected onto the cross-section plane of the chord that node meets. The offset is half
    ''' GapBetweenLacings at a plain node, and GapBetweenLacings plus half the extra lacing's width
    ''' where one is inserted, or what CalculateFreeEndOffset derives when a free end distance is
    ''' set. Example: gap 20 with no extra lacing gives points 10 either side; with a 60-wide extra
    ''' lacing they are 50 either side, leaving 20 clear of each lacing face.
    ''' </summary>
    Private Sub CalculateGapPoints()
        m_LeftGapPoints = New Point3d(CInt(NumberOfNodes - 1)) {}
        m_RightGapPoints = New Point3d(CInt(NumberOfNodes - 1)) {}
        m_VerticalLaceEndPnts = New Point3d(CInt(NumberOfNodes - 1)) {}
        Dim tempLacingNode As StraightBeam
        Dim tempJoint As BentBeam
        Dim tBeam As IBeam
        Dim i As Integer
        Dim beForChord As eBeamEnd
        Dim start As Boolean
        Dim startIndex As Integer
        Dim gapDirection As Vector3d = New Vector3dClass
        Dim opChord As IBeam
        Dim sectCs As CS3d
        Dim tempCs As CS3d
        Dim foreChord As eBeamEnd
        Dim perpendicularPlane As plane
        Dim startPoint As Point3d = New Point3dClass
        Dim endPoint As Point3d = New Point3dClass
        sectCs = New CS3dClass

        startIndex = 0
        If SwapLacingSlopeDirection Then
            startIndex = 1
            tBeam = m_BottomChord
            opChord = m_TopChord
        Else
            tBeam = m_TopChord
            opChord = m_BottomChord
        End If
        tempCs = New CS3dClass
        perpendicularPlane = New planeClass

        ' start is True only when the bottom chord is bent; CalculateFreeEndOffset then aims along
        ' the bottom arc's radius instead of Y.
        start = False
        If m_BottomChord.Type = eClassType.clsBentBeamAssembly Then
            start = True
            tempJoint = m_BottomChord
        End If
        ' This loop handles nodes on the top chord (even ones, or odd ones with the swap flag);
        ' the second loop handles the rest against the bottom chord, so together every node is
        ' covered.
        For i = startIndex To CInt(NumberOfNodes - 1) Step 2
            tempLacingNode = m_NodeLines(i)
            ' sectCs receives the cut CS for the node line against this chord; its origin and Z
            ' axis define the plane the offset direction is projected into.
            tempLacingNode.getCutOuterCS(True, m_TopChord, sectCs, tempCs, foreChord, beForChord, True)
            gapDirection.setFrom(m_SystemCS.XAxis)
            perpendicularPlane.CreateFromPointAndNormal(sectCs.Origin, sectCs.ZAxis)
            gapDirection.Project(perpendicularPlane)
            gapDirection.Normalize()
            ' Node i's flag and distance are read at entry i + 1.
            If m_LacingInserted(i + 1).Value = True Then
                If Math.Abs(CDbl(m_FreeEdnDistances(i + 1).Value)) > 0.0 Then
                    CalculateFreeEndOffset(i, perpendicularPlane, gapDirection, start, tempJoint)
                Else
                    ' The width is read with CType to Double, so the entry must already hold the
                    ' number CreateObjects stored.
                    gapDirection.Multiply(GapBetweenLacings + (CType(m_AdditionalLacingWidths(i + 1).Value, Double) / 2))
                End If
            Else
                gapDirection.Multiply(GapBetweenLacings / 2)
            End If

            startPoint = New Point3dClass
            startPoint.setFrom(m_InnerNodes(i))
            startPoint.Add(gapDirection)
            m_RightGapPoints(i) = startPoint
            ' Reversing the same vector places the left point at the same distance on the other
            ' side.
            gapDirection.Multiply(-1)
            endPoint = New Point3dClass
            endPoint.setFrom(m_InnerNodes(i))
            endPoint.Add(gapDirection)
            m_LeftGapPoints(i) = endPoint
        Next

        startIndex = 1
        If SwapLacingSlopeDirection Then
            startIndex = 0
        End If
        For i = startIndex To CInt(NumberOfNodes - 1) Step 2
            tempLacingNode = m_NodeLines(i)
            tempLacingNode.getCutOuterCS(True, m_BottomChord, sectCs, tempCs, foreChord, beForChord, True)
            gapDirection.setFrom(m_SystemCS.XAxis)
            perpendicularPlane.CreateFromPointAndNormal(sectCs.Origin, sectCs.ZAxis)
            gapDirection.Project(perpendicularPlane)
            gapDirection.Normalize()
            If m_LacingInserted(i + 1).Value = True Then
                If Math.Abs(CDbl(m_FreeEdnDistances(i + 1).Value)) > 0.0 Then
                    CalculateFreeEndOffset(i, perpendicularPlane, gapDirection, start, tempJoint)
                Else
                    gapDirection.Multiply(GapBetweenLacings + (CType(m_AdditionalLacingWidths(i + 1).Value, Double) / 2))
                End If
            Else
                gapDirection.Multiply(GapBetweenLacings / 2)
            End If

            startPoint = New Point3dClass
            startPoint.setFrom(m_InnerNodes(i))
            startPoint.Add(gapDirection)
            m_RightGapPoints(i) = startPoint
            gapDirection.Multiply(-1)
            endPoint = New Point3dClass
            endPoint.setFrom(m_InnerNodes(i))
            endPoint.Add(gapDirection)
            m_LeftGapPoints(i) = endPoint
        Next
    End Sub

    ''' <summary>
    ''' Returns the point with the greatest Y in m_SystemCS local coordinates, found by transforming
    ''' each point with the inverse system matrix. The search starts at 0, so only points with
    ''' positive local Y qualify; if none does, the point created at the start is returned.
    ''' </summary>
    Private Function getUpperPoint(ByVal pnts As Point3dArray) As Point3d
        Dim tempPoint As Point3d = New Point3dClass
        Dim upperPoint As Point3d = New Point3dClass
        Dim tmpY As Double
        Dim i As Integer
        tmpY = 0
        For i = 0 To pnts.Count - 1
            tempPoint.setFrom(pnts(i))
            tempPoint.TransformBy(m_SystemCS.Matrix3d.Inverse)
            If tempPoint.y > tmpY Then
                upperPoint.setFrom(pnts(i))
                tmpY = tempPoint.y
            End If
        Next
        Return upperPoint
    End Function

    ''' <summary>
    ''' Returns the point with the smallest local Y; starting from Double.MaxValue lets any point
    ''' qualify, and an empty array returns the point created at the start.
    ''' </summary>
    Private Function getLowerPoint(ByVal pnts As Point3dArray) As Point3d
        Dim tempPoint As Point3d = New Point3dClass
        Dim lowerPoint As Point3d = New Point3dClass
        Dim tmpY As Double
        Dim i As Integer
        tmpY = Double.MaxValue
        For i = 0 To pnts.Count - 1
            tempPoint.setFrom(pnts(i))
            tempPoint.TransformBy(m_SystemCS.Matrix3d.Inverse)
            If tempPoint.y < tmpY Then
                lowerPoint.setFrom(pnts(i))
                tmpY = tempPoint.y
            End If
        Next
        Return lowerPoint
    End Function

    ''' <summary>
    ''' Returns be_Start unless refPoint is strictly closer to the end point, so a tie goes to the
    ''' start.
    ''' </summary>
    Private Function getNearestEnd(ByVal tBeam As StraightBeam, ByVal refPoint As Point3d) As eBeamEnd
        Dim distance As Vector3d = New Vector3dClass
        Dim distance2 As Vector3d = New Vector3dClass
        distance = refPoint.Subtract(tBeam.StartPoint)
        distance2 = refPoint.Subtract(tBeam.EndPoint)
        If distance.Length > distance2.Length Then
            Return eBeamEnd.be_End
        Else
            Return eBeamEnd.be_Start
        End If
    End Function

    ''' <summary>
    ''' Finds where a member's axis, projected into the system XY plane, meets one chord's face
    ''' geometry and returns it through innerPoint. IsBottom picks the bottom or top chord geometry
    ''' and FabTolRequired picks the tolerance-offset version; the chord argument only decides
    ''' between arc (bent assembly) and plane. When an arc gives two hits, the one nearest the
    ''' member's centre point wins. No hit throws CancelRuleException; otherwise the result is
    ''' always True.
    ''' </summary>
    Private Function IntersectWithChords(ByVal chord As IBeam, ByVal setoutNode As StraightBeam, ByRef innerPoint As Point3d, Optional ByVal IsBottom As Boolean = False, Optional ByVal FabTolRequired As Boolean = False) As Boolean
        Dim aLine As Line3d = New Line3dClass
        Dim start As Point3d = New Point3dClass
        Dim [end] As Point3d = New Point3dClass
        Dim outerPoint As Point3d
        Dim pnts As Point3dArray
        Dim tmpDistance As Double
        Dim resultPoint As Point3d ' result Point

        ' The axis runs from the member's centre point toward its end point and is then stretched
        ' 99999 units each way, so it reaches the chord geometry even for a short member.
        start.setFrom(setoutNode.CenterPoint)
        [end].setFrom(setoutNode.EndPoint)

        outerPoint = New Point3dClass
        ' outerPoint keeps the unmoved centre point, the reference for choosing among several
        ' hits.
        outerPoint.setFrom(start)

        Dim intersectPlane As plane
        Dim resultPoint1 As Point3d = New Point3dClass
        Dim tmpvec As Vector3d = New Vector3dClass

        tmpvec = [end].Subtract(start)
        tmpvec.Normalize()
        tmpvec.Multiply(99999)
        [end].Add(tmpvec)
        tmpvec.Multiply(-1)
        start.Add(tmpvec)
        intersectPlane = New planeClass
        ' Both stretched points are projected orthogonally onto the system XY plane, so members
        ' out of that plane are measured in the lattice plane.
        intersectPlane.CreateFromPointAndNormal(m_SystemCS.Origin, m_SystemCS.ZAxis)
        start.orthoProject(intersectPlane)
        [end].orthoProject(intersectPlane)
        aLine.CreateFromPoints(start, [end])

        pnts = New Point3dArrayClass
        If chord.IsKindOf(eClassType.clsBentBeamAssembly) Then
            If IsBottom Then
                If FabTolRequired = False Then
                    pnts = m_BtmChordInnerArcNoFabTol.IntersectCurve(aLine)
                Else
                    pnts = m_BtmChordInnerArc.IntersectCurve(aLine)
                End If
            Else
                If FabTolRequired = False Then
                    pnts = m_TopChordInnerArcNoFabTol.IntersectCurve(aLine)
                Else
                    pnts = m_TopChordInnerArc.IntersectCurve(aLine)
                End If
            End If
        Else

            ' For a straight chord the stretched start point is projected along the axis direction
            ' onto the face plane, giving exactly one candidate.
            If IsBottom Then
                resultPoint1.setFrom(start)
                tmpvec = start.Subtract([end])
                If FabTolRequired = False Then
                    resultPoint1.Project(m_BtmChordPlaneNoFabTol, tmpvec)
                Else
                    resultPoint1.Project(m_BtmChordPlane, tmpvec)
                End If
                pnts.Add(resultPoint1)
            Else
                resultPoint1.setFrom(start)
                tmpvec = start.Subtract([end])
                If FabTolRequired = False Then
                    resultPoint1.Project(m_TopChordPlaneNoFabTol, tmpvec)
                Else
                    resultPoint1.Project(m_TopChordPlane, tmpvec)
                End If
                pnts.Add(resultPoint1)
            End If
        End If

        ' An arc that the line misses yields no candidates and cancels the rule with a
        ' chord-specific message.
        If pnts.Count = 0 Then
            If IsBottom Then
                Throw New CancelRuleException("The Set-out member is not intersect with BOTTOM CHORD")
            Else
                Throw New CancelRuleException("The Set-out member is not intersect with TOP CHORD")
            End If
        End If
        resultPoint = New Point3dClass
        tmpDistance = Double.MaxValue
        resultPoint1 = New Point3dClass
        ' Keeps the candidate closest to the member's original centre point.
        For Each resultPoint1 In pnts
            If tmpDistance > resultPoint1.DistanceTo(outerPoint) Then
                tmpDistance = resultPoint1.DistanceTo(outerPoint)
                resultPoint.setFrom(resultPoint1)
            End If
        Next
        innerPoint = resultPoint
        Return True
    End Function

    ''' <summary>
    ''' For each node flagged in m_LacingInserted, builds an extra lacing from the node point across
    ''' to the opposite chord, trims it and adds two shortenings. The direction is system Y, or the
    ''' radius from the bottom arc's centre when the bottom chord is bent; the far end is where that
    ''' line meets the opposite chord's steel, pulled back by FabricationTolerance, unless a free
    ''' end distance supplies the point from CalculateFreeEndOffset. The neighbour branch reads
    ''' m_Lacings(0), which exists only with two or more nodes.
    ''' </summary>
    Private Sub CreateVerticalLacings()
        Dim tempJoint As BentBeam
        Dim gapDirection As Vector3d
        Dim perJointAxis As Axis
        Dim isTempCurved As Boolean = False
        If m_BottomChord.Type = eClassType.clsBentBeamAssembly Then
            isTempCurved = True
            tempJoint = m_BottomChord
        End If
        perJointAxis = New Axis
        gapDirection = New Vector3dClass
        gapDirection.setFrom(m_SystemCS.YAxis)
        gapDirection.Normalize()
        Dim finalLaceStartPnt As Point3d = New Point3dClass
        Dim dirVec As Vector3d = New Vector3dClass
        Dim tempLine As New Line3dClass
        Dim tempLine1 As New Line3dClass
        Dim tempLine2 As New Line3dClass
        Dim pnts As Point3dArray = New Point3dArrayClass
        Dim PrevLaceEndPnt As New Point3dClass
        Dim StartPoint As Point3d = New Point3dClass
        Dim EndPoint As Point3d = New Point3dClass
        Dim EndJoint As StraightBeam
        Dim PrevEndJoint As StraightBeam
        Dim crntCS As CS3d = New CS3dClass
        Dim TempLaceAssembly As Role
        Dim i As Integer
        Dim TempLace As StraightBeam
        Dim IntersectPlane As plane
        Dim TempBeamShrt As BeamShortening
        Dim tempCs As CS3d
        Dim pntAtStart As eBeamEnd
        Dim pntAtEnd As eBeamEnd

        m_VerticalLacings = ThisJoint.CreateObjectsArray
        Dim rotateLaceToAxis As Double
        For i = 0 To CInt(NumberOfNodes - 1)
            ' Node i's flag is read at entry i + 1; unflagged nodes get no extra lacing.
            If Me.m_LacingInserted(i + 1).Value = False Then
                Continue For
            End If
            StartPoint.setFrom(m_InnerNodes(i))
            gapDirection.setFrom(m_SystemCS.YAxis)
            If isTempCurved Then
                finalLaceStartPnt.setFrom(tempJoint.ArcCenter(True))
                gapDirection = StartPoint.Subtract(finalLaceStartPnt)
                gapDirection.Normalize()
            End If
            Dim isStart As Boolean = False
            Dim gapEndPoint As IBeam
            ' A node on the top chord (even without the swap flag) aims its line toward the bottom
            ' chord by reversing the direction, and isStart marks that the ends must be swapped
            ' afterwards.
            If SwapLacingSlopeDirection Then
                If i Mod 2 = 0 Then
                    gapEndPoint = m_TopChord
                Else
                    gapDirection.Multiply(-1)
                    gapEndPoint = m_BottomChord
                    isStart = True
                End If
            Else
                If i Mod 2 = 0 Then
                    gapDirection.Multiply(-1)
                    gapEndPoint = m_BottomChord
                    isStart = True
                Else
                    gapEndPoint = m_TopChord
                End If
            End If
            perJointAxis = New Axis(gapDirection, StartPoint)
            perJointAxis.IntersectWithBeam(gapEndPoint, EndPoint, eBodyContext.eSteel, True, False)
            ' The end is pulled back from the chord face toward the node by FabricationTolerance;
            ' a face hit 500 from the node with tolerance 1 gives an end 499 from it.
            dirVec = StartPoint.Subtract(EndPoint)
            dirVec.Normalize()
            dirVec.Multiply(FabricationTolerance)
            EndPoint.Add(dirVec)
            ' A non-zero free end distance overrides the end with the point CalculateFreeEndOffset
            ' stored while CalculateGapPoints ran.
            If Math.Abs(CDbl(m_FreeEdnDistances(i + 1).Value)) > 0.0 Then
                EndPoint.setFrom(m_VerticalLaceEndPnts(i))
            End If
            ' After this swap the start is on the bottom chord side and the end on the top chord
            ' side, matching the shortenings below, which cut the start against the bottom chord.
            If isStart Then
                finalLaceStartPnt.setFrom(StartPoint)
                StartPoint.setFrom(EndPoint)
                EndPoint.setFrom(finalLaceStartPnt)
            End If
            ' crntCS is the system CS turned about Z by the angle from X to the lacing direction,
            ' so its X axis runs along the lacing.
            crntCS.setFrom(m_SystemCS)
            dirVec = EndPoint.Subtract(StartPoint)
            rotateLaceToAxis = crntCS.XAxis.GetAngleWithReference(dirVec, crntCS.ZAxis)
            crntCS.RotateCSAroundZ(rotateLaceToAxis)

            If CBool(m_RotateAdditionalLacings(i + 1).Value) Then
                ' Rotate Code
                crntCS.RotateCSAroundX(System.Math.PI / 2)
            End If

            ' The role name is the middle role name plus "#3" and the node index three times; node
            ' 4 gives "#3444".
            TempLaceAssembly = ConstructionHelpers.ConstructRole(LacingMiddleModelRoleName & "#3" & i & i & i, eClassType.clsStraightBeam, False)
            RoofAntiSagBase1.EnableBeamAttributes(TempLaceAssembly) 'Make beam-role attributes enabled.
            TempLace = ThisJoint.CreateStraightBeam(CStr(m_AdditionalLaceClassNames(i + 1).Value), CStr(m_AdditionalLaceSectionNames(i + 1).Value), TempLaceAssembly, StartPoint, EndPoint, crntCS)
            TempLace.Material = LacingMaterial
            TempLace.Coating = LacingCoating
            TempLace.Denotation = LacingName
            TempLace.Note = LacingOthers
            If LacingCommodity <> "" Then
                TempLace.ItemNumber = LacingCommodity
            End If
            TempLace.Assembly = LotOrPhase
            ' The lacing goes into m_ResultObjects, so it becomes a created object, and into
            ' m_VerticalLacings, so the weld connects it.
            m_ResultObjects.Add(TempLace)

            m_VerticalLacings.Add(TempLace)
            ' With face trimming both ends move to the untoleranced chord faces, and the local
            ' points are swapped when needed so StartPoint still names the beam's start.
            If TrimSystemLinesToChordFace Then
                IntersectWithChords(m_TopChord, TempLace, StartPoint)

                IntersectWithChords(m_BottomChord, TempLace, EndPoint, True)
                If TempLace.EndAt(StartPoint) = eBeamEnd.be_Start Then
                    TempLace.StartPoint = StartPoint
                    TempLace.EndPoint = EndPoint
                Else
                    TempLace.StartPoint = EndPoint
                    TempLace.EndPoint = StartPoint
                    Dim swapPnt As Point3d = StartPoint
                    StartPoint = EndPoint
                    EndPoint = swapPnt
                End If

            Else
                ' Without face trimming only ends meeting diagonals move: at the first node the
                ' axis is cut by lacing 0, at the last node by the last lacing, and in between by
                ' both neighbouring lacings.
                dirVec = StartPoint.Subtract(EndPoint)
                tempLine.CreateFromVectorAndPoint(StartPoint, dirVec)
                If i = 0 Then
                    EndJoint = m_Lacings(i)
                    PrevLaceEndPnt.setFrom(EndJoint.StartPoint)
                    dirVec = PrevLaceEndPnt.Subtract(EndJoint.EndPoint)
                    tempLine1.CreateFromVectorAndPoint(PrevLaceEndPnt, dirVec)
                    pnts = tempLine.IntersectCurve(tempLine1)
                    EndPoint = pnts(0)
                    If TempLace.EndAt(EndPoint) = eBeamEnd.be_Start Then
                        TempLace.StartPoint = EndPoint
                    Else
                        TempLace.EndPoint = EndPoint
                    End If
                ElseIf i = CInt(NumberOfNodes - 1) Then
                    PrevEndJoint = m_Lacings(i - 1)
                    PrevLaceEndPnt.setFrom(PrevEndJoint.StartPoint)
                    dirVec = PrevLaceEndPnt.Subtract(PrevEndJoint.EndPoint)
                    tempLine2.CreateFromVectorAndPoint(PrevLaceEndPnt, dirVec)
                    pnts = tempLine.IntersectCurve(tempLine2)
                    StartPoint = pnts(0)
                    If TempLace.EndAt(StartPoint) = eBeamEnd.be_Start Then
                        TempLace.StartPoint = StartPoint
                    Else
                        TempLace.EndPoint = StartPoint
                    End If
                Else
                    PrevEndJoint = m_Lacings(i - 1)
                    EndJoint = m_Lacings(i)
                    PrevLaceEndPnt.setFrom(PrevEndJoint.StartPoint)
                    dirVec = PrevLaceEndPnt.Subtract(PrevEndJoint.EndPoint)
                    tempLine2.CreateFromVectorAndPoint(PrevLaceEndPnt, dirVec)
                    PrevLaceEndPnt.setFrom(EndJoint.StartPoint)
                    dirVec = PrevLaceEndPnt.Subtract(EndJoint.EndPoint)
                    tempLine1.CreateFromVectorAndPoint(PrevLaceEndPnt, dirVec)
                    pnts = tempLine.IntersectCurve(tempLine2)
                    StartPoint = pnts(0)
                    pnts = tempLine.IntersectCurve(tempLine1)
                    EndPoint = pnts(0)
                    ' For a middle node one end moves, to whichever of the two neighbour
                    ' intersections is closer to the lacing's opposite end.
                    If TempLace.EndAt(StartPoint) = eBeamEnd.be_Start Then
                        PrevLaceEndPnt.setFrom(TempLace.EndPoint)
                        If PrevLaceEndPnt.DistanceTo(StartPoint) < PrevLaceEndPnt.DistanceTo(EndPoint) Then
                            TempLace.StartPoint = StartPoint
                        Else
                            TempLace.StartPoint = EndPoint
                        End If
                    Else
                        PrevLaceEndPnt.setFrom(TempLace.StartPoint)
                        If PrevLaceEndPnt.DistanceTo(StartPoint) < PrevLaceEndPnt.DistanceTo(EndPoint) Then
                            TempLace.EndPoint = StartPoint
                        Else
                            TempLace.EndPoint = EndPoint
                        End If
                    End If
                End If
                ' End TempLine

            End If

            ' Each end is then shortened by a plane through the current end point, using the Z
            ' axis of the CS getCutOuterCS returns: the start against the bottom chord and the end
            ' against the top chord.
            tempCs = New CS3dClass
            ' Now Trim the First Beam
            TempLace.getCutOuterCS(True, m_BottomChord, crntCS, tempCs, pntAtStart, pntAtEnd, True)
            IntersectPlane = New planeClass
            IntersectPlane.CreateFromPointAndNormal(StartPoint, crntCS.ZAxis)
            TempBeamShrt = TempLace.addBeamShortening(eBeamEnd.be_Start, IntersectPlane)
            m_ResultObjects.Add(TempBeamShrt)

            TempLace.getCutOuterCS(True, m_TopChord, crntCS, tempCs, pntAtStart, pntAtEnd, True)
            IntersectPlane.CreateFromPointAndNormal(EndPoint, crntCS.ZAxis)
            TempBeamShrt = TempLace.addBeamShortening(eBeamEnd.be_End, IntersectPlane)
            m_ResultObjects.Add(TempBeamShrt)
        Next
    End Sub

    ''' <summary>
    ''' For a node with an extra lacing and a free end distance d, finds the extra lacing's far end
    ''' and the matching gap offset. A line from the node point to the opposite chord (system Y, or
    ''' the bottom arc radius) hits the steel, the hit is pulled back by FabricationTolerance and
    ''' then moved d along that chord: rotated about the arc centre for a bent chord, otherwise
    ''' along the top chord direction or system X. The end goes to m_VerticalLaceEndPnts, and
    ''' offsetVec, a unit vector on entry, is scaled to GapBetweenLacings plus the projected half
    ''' width.
    ''' </summary>
    Private Sub CalculateFreeEndOffset(ByVal i As Integer, ByVal tempPlane As plane, ByRef offsetVec As Vector3d, ByVal IsBotChordCurved As Boolean, ByVal curveBotChord As BentBeam)
        Dim perpVec As Vector3d = New Vector3dClass
        Dim tmpVec As Vector3d = New Vector3dClass
        Dim tmpPnt As Point3d = New Point3dClass
        Dim vacantPnt As Point3d = New Point3dClass
        Dim perAxis As Axis = New Axis
        Dim isStart As Boolean
        Dim tempCurve As IBeam
        Dim nodeOffset As Vector3d = New Vector3dClass
        Dim resultVec As Vector3d
        Dim circleCen As Point3d
        tmpPnt.setFrom(m_InnerNodes(i))
        tmpVec.setFrom(m_SystemCS.YAxis)
        tmpVec.Normalize()
        circleCen = New Point3dClass

        If IsBotChordCurved Then
            circleCen.setFrom(curveBotChord.ArcCenter(True))
            tmpVec = tmpPnt.Subtract(circleCen)
            tmpVec.Normalize()
        End If
        isStart = False
        ' isStart here means the target is the top chord, which selects m_TopChordDirection for
        ' the straight chord move.
        If SwapLacingSlopeDirection = True Then
            If i Mod 2 = 0 Then
                tempCurve = m_TopChord
                isStart = True
            Else
                tmpVec.Multiply(-1)
                tempCurve = m_BottomChord
            End If
        Else
            If i Mod 2 = 0 Then
                tmpVec.Multiply(-1)
                tempCurve = m_BottomChord
            Else
                tempCurve = m_TopChord
                isStart = True
            End If
        End If
        perAxis = New Axis(tmpVec, tmpPnt)
        perAxis.IntersectWithBeam(tempCurve, vacantPnt, eBodyContext.eSteel, True, False)
        perpVec = tmpPnt.Subtract(vacantPnt)
        perpVec.Normalize()
        perpVec.Multiply(FabricationTolerance)
        vacantPnt.Add(perpVec)
        If tempCurve.IsKindOf(eClassType.clsBentBeamAssembly) Then
            Dim tempCrvJont As BentBeam
            tempCrvJont = tempCurve
            Dim radiusRef As Double
            Dim circleCenter As Point3d = New Point3dClass
            circleCenter = tempCrvJont.ArcCenter(True)
            radiusRef = circleCenter.DistanceTo(vacantPnt)

            Dim vacantPnts1 As Point3dArray = New Point3dArrayClass
            ' The point is rotated about the arc centre by −2·asin(d/2 / r), keeping it on the
            ' circle with exactly d between the old and new positions. Example: d = 500, r = 5000
            ' gives asin(0.05) ≈ 0.05002 and a rotation of about −0.1000 rad. d must not exceed
            ' 2r, since Math.Asin returns NaN outside −1 to 1.
            Dim tempAngle As Double = Math.Asin((CDbl(m_FreeEdnDistances(i + 1).Value) / 2) / radiusRef) * -2
            perpVec = vacantPnt.Subtract(circleCenter)
            perpVec.RotateBy(m_SystemCS.ZAxis, tempAngle)
            vacantPnt.setFrom(circleCenter)
            vacantPnt.Add(perpVec)
        Else
            ' On a straight chord the point moves d along the top chord direction or system X; a
            ' negative d moves it the other way.
            If isStart Then
                nodeOffset.setFrom(Me.m_TopChordDirection)
            Else

                nodeOffset.setFrom(m_SystemCS.XAxis)
            End If
            nodeOffset.Normalize()
            nodeOffset.Multiply(CDbl(m_FreeEdnDistances(i + 1).Value))
            vacantPnt.Add(nodeOffset)
        End If
        m_VerticalLaceEndPnts(i) = New Point3dClass
        m_VerticalLaceEndPnts(i).setFrom(vacantPnt)

        ' The half width is laid perpendicular to the node-to-end direction in the lattice plane,
        ' then projected along that direction onto the gap plane, so the offset covers the width
        ' measured in that plane. If the projection keeps its length, a 60-wide lacing with gap 20
        ' gives an offset of 50.
        perpVec = tmpPnt.Subtract(vacantPnt)
        perpVec.Normalize()
        nodeOffset.setFrom(perpVec)
        perpVec.Multiply(CDbl(m_AdditionalLacingWidths(i + 1).Value) / 2)
        perpVec.RotateBy(m_SystemCS.ZAxis, Math.PI / 2)
        resultVec = perpVec.ProjectByDir(tempPlane, nodeOffset)
        offsetVec.Multiply(Me.GapBetweenLacings + resultVec.Length)
    End Sub
    Private Function ValidateNodeLines(ByVal nodeLines As AstObjectsArr, ByRef noSectionName As String) As Boolean
        Dim itm As StraightBeam
        For Each itm In nodeLines
            If itm.getProfType().getSectionName <> "MET Setout0.1" Then
                noSectionName = itm.Name
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Lattice coordinate system from CalculateCS: origin at a bottom chord end, X along the bottom
    ''' chord, Z normal to the lattice plane.
    ''' </summary>
    Private m_SystemCS As CS3d

    ''' <summary>
    ''' Unit top chord direction, oriented against the system X axis by CalculateCS.
    ''' </summary>
    Private m_TopChordDirection As Vector3d

    ''' <summary>
    ''' Builds the face geometry IntersectWithChords cuts against. A line through the midpoint
    ''' between both chords' mid-length origins, along the vector between them, is intersected with
    ''' each chord's steel, and the hits are projected onto the system XY plane. A bent chord gets
    ''' circles about its projected arc centre, the tolerance one with radius reduced by
    ''' FabricationTolerance for the top chord and increased for the bottom. A straight chord gets a
    ''' plane through the hit plus a copy moved by the tolerance: the top along its direction turned
    ''' −90° about Z (−Y when that direction equals X), the bottom along +Y.
    ''' </summary>
    Private Sub calculateInnerChordLines()
        Dim tPoint As Point3d = New Point3dClass
        Dim bPoint As Point3d = New Point3dClass

        tPoint = m_TopChord.getSysCSMid().Origin
        bPoint = m_BottomChord.getSysCSMid().Origin


        Dim sPln As plane = New planeClass
        sPln.CreateFromPointAndNormal(m_SystemCS.Origin, m_SystemCS.ZAxis)

        Dim cenPnt As Point3d = New Point3dClass

        cenPnt = GeometryHelpers.RelativePoint(tPoint, bPoint, 0.5)

        Dim vec As Vector3d = New Vector3dClass
        vec = tPoint.Subtract(bPoint)

        Dim tempAxis As Axis = New Axis(vec, cenPnt)
        Dim tpnt As Point3d = New Point3dClass
        Dim btmpnt As Point3d = New Point3dClass

        tempAxis.IntersectWithBeam(m_TopChord, tpnt, eBodyContext.eSteel, True, False)
        tempAxis.IntersectWithBeam(m_BottomChord, btmpnt, eBodyContext.eSteel, True, False)

        tpnt.orthoProject(sPln)
        btmpnt.orthoProject(sPln)

        Dim resultPnt As Point3d = New Point3dClass
        m_TopChordPlane = New planeClass
        m_BtmChordPlane = New planeClass
        m_TopChordInnerArc = New Arc3dClass
        m_BtmChordInnerArc = New Arc3dClass
        m_TopChordPlaneNoFabTol = New planeClass
        m_BtmChordPlaneNoFabTol = New planeClass
        m_TopChordInnerArcNoFabTol = New Arc3dClass
        m_BtmChordInnerArcNoFabTol = New Arc3dClass
        Dim radius As Double
        Dim tempBentJoint As BentBeam

        cenPnt = New Point3dClass

        If (m_TopChord.IsKindOf(eClassType.clsBentBeamAssembly)) Then
            tempBentJoint = m_TopChord
            cenPnt = tempBentJoint.ArcCenter(True)
            cenPnt.orthoProject(sPln)
            radius = cenPnt.DistanceTo(tpnt)
            ' Example: a hit 4000 from the centre with tolerance 1 gives radius 3999 for the
            ' tolerance arc and 4000 without.
            m_TopChordInnerArc.CreateFromPointAndNormal(cenPnt, m_SystemCS.ZAxis, radius - Me.FabricationTolerance)
            m_TopChordInnerArcNoFabTol.CreateFromPointAndNormal(cenPnt, m_SystemCS.ZAxis, radius)
        Else
            vec.setFrom(m_TopChordDirection)
            vec.RotateBy(m_SystemCS.ZAxis, -Math.PI / 2)
            vec.Normalize()
            Dim vec2 As Vector3d = New Vector3dClass
            vec2.setFrom(vec)
            m_TopChordPlaneNoFabTol.CreateFromPointAndNormal(tpnt, vec)

            ' The tolerance plane keeps the untoleranced normal vec2 and only its position moves.
            vec.Multiply(Me.FabricationTolerance)
            tpnt.Add(vec)
            m_TopChordPlane.CreateFromPointAndNormal(tpnt, vec2)
        End If

        If (m_BottomChord.IsKindOf(eClassType.clsBentBeamAssembly)) Then
            tempBentJoint = m_BottomChord
            cenPnt = tempBentJoint.ArcCenter(True)
            cenPnt.orthoProject(sPln)
            radius = cenPnt.DistanceTo(btmpnt)
            ' Example: a hit 4000 from the centre with tolerance 1 gives radius 4001 for the
            ' tolerance arc and 4000 without.
            m_BtmChordInnerArc.CreateFromPointAndNormal(cenPnt, m_SystemCS.ZAxis, radius + FabricationTolerance)
            m_BtmChordInnerArcNoFabTol.CreateFromPointAndNormal(cenPnt, m_SystemCS.ZAxis, radius)

        Else
            vec.setFrom(m_SystemCS.YAxis)
            vec.Normalize()
            vec.Multiply(Me.FabricationTolerance)
            m_BtmChordPlaneNoFabTol.CreateFromPointAndNormal(btmpnt, m_SystemCS.YAxis)
            btmpnt.Add(vec)
            m_BtmChordPlane.CreateFromPointAndNormal(btmpnt, m_SystemCS.YAxis)

        End If
    End Sub
    ''' <summary>
    ''' Planes describe straight chord faces and arcs bent ones; only the kind matching each chord
    ''' is built, the other remains a new empty object.
    ''' </summary>
    Private m_TopChordPlane As plane
    Private m_BtmChordPlane As plane
    Private m_TopChordInnerArc As Arc3d
    Private m_BtmChordInnerArc As Arc3d
    Private m_TopChordPlaneNoFabTol As plane
    Private m_BtmChordPlaneNoFabTol As plane
    Private m_TopChordInnerArcNoFabTol As Arc3d
    Private m_BtmChordInnerArcNoFabTol As Arc3d
#End Region
#End Region
End Class
