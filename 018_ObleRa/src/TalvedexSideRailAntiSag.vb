' Defines a COM-visible joint class derived from SideAntiSagBase2 whose constructor sets its
' version, manufacturer name, defaults table, template table and application prompt, then fills
' its property collection. SupplyProperties lets the base class add its entries first and then
' registers this joint's own named entries in JointProperties, each with a default value and an
' ePersistency setting. The public properties below are thin wrappers over that collection: each
' reads or writes Me(key).Value, and integer 1/0 flags are converted to and from Boolean. Every
' wrapper looks its entry up by a string key, so it relies on SupplyProperties having added that
' exact key.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
<ComClass("429249aa-909e-431d-819b-a7b2f8e57125", "99a54d68-25a5-425e-a5de-899440a699e0", "4e66b0fd-dfe9-44de-a693-b5c298cf913b")> Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Repeats the class GUID given first in the ComClass attribute; the attribute takes literal
    ''' strings, so this constant and the attribute must be edited together or they will disagree.
    ''' </summary>
    Public Const ClassId As String = "429249aa-909e-431d-819b-a7b2f8e57125"
    ''' <summary>
    ''' Repeats the interface GUID, the second argument of the ComClass attribute.
    ''' </summary>
    Public Const InterfaceId As String = "99a54d68-25a5-425e-a5de-899440a699e0"
    ''' <summary>
    ''' Repeats the events GUID, the third argument of the ComClass attribute.
    ''' </summary>
    Public Const EventsId As String = "4e66b0fd-dfe9-44de-a693-b5c298cf913b"
    ''' <summary>
    ''' Numeric prompt identifier that the constructor assigns to ApplicationPrompt; it is used only
    ''' as a number here.
    ''' </summary>
    Private Const ASTRHTPROMPT83966 As Integer = 83966

#Region "Private Member variables"
    ''' <summary>
    ''' Role references, one field per component group whose entries are registered in
    ''' SupplyProperties.
    ''' </summary>
    Private m_BoltsRole As Role
    Private m_DiagonalBraceRole As Role
    Private m_EavesStiffenerCleatRole As Role
    Private m_EavesBraceCleatRole As Role
    Private m_WeldsRole As Role
    Private m_StrutEndCleatRole As Role
    Private m_SRSRole As Role
    Private m_HCSRole As Role
    Private m_PackingPlateRole As Role

    ''' <summary>
    ''' Cold rolled strut data held by the joint instance; a second field of the same type follows.
    ''' </summary>
    Private m_StrutData As ColdRolledStrut
    Private m_AltStrutData As ColdRolledStrut

    ''' <summary>
    ''' Diagonal brace object and an AstObjectsArr collection, both held per instance of this joint.
    ''' </summary>
    Private m_DiagonalBrace As DiagonalBrace
    Private m_EavesBraceCleats As AstObjectsArr
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The base constructor runs first, then these assignments, then SupplyProperties, so the table
    ''' names and prompt are already set when the property entries are registered.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Version number of this joint class, set after the base constructor so this value is the
        ' one that remains.
        Version = 6
        ManufacturerName = "Talvedex"
        ' Name of the table that this joint's defaults are read from, as distinct from the
        ' template table on the next line.
        DefaultsTableName = "UK2_DFT_TalvedexCRAccessories"
        TemplateTableName = "UK2_TPT_TalvedexSideAntiSag"

        ' Uses the class constant so the prompt number is defined in one place.
        ApplicationPrompt = ASTRHTPROMPT83966
        ' Populates JointProperties when the object is created; the wrappers below look entries up
        ' by key and depend on this call having added them.
        SupplyProperties()
    End Sub
#End Region

#Region "Supply Properties"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' SupplyProperties adds all the standard data attributes
    ''' This can of course be overriden and then properties added to the collection
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub SupplyProperties()

        ' Base entries are added before this class's own, so each key below is registered after
        ' those the base supplies.
        MyBase.SupplyProperties()

        ' Every entry passes the same pattern: key, default value, ePersistency, an integer, an
        ' omitted optional argument, and two Boolean flags.
        With JointProperties
            ' String-valued rail settings start empty; an empty default is what the matching
            ' wrapper returns until a value is written.
            .Add("SideRailRestraintType", "", ePersistency.SavedInModel, 1, , True, True)
            .Add("SideRailFlushWeb", "", ePersistency.SavedInModel, 1, , True, True)
            ' Flags are stored as integers, so 1 here makes UseTurnedSRS read True by default,
            ' while SwapFirstType below defaults to 0 and reads False.
            .Add("UseTurnedSRS", 1, ePersistency.SavedInModel, 1, , True, True)
            .Add("VerticalRailFixingFace", "", ePersistency.SavedInModel, 1, , True, True)
            .Add("SwapFirstType", 0, ePersistency.SavedInModel, 1, , True, True)

            ' EavesHangerStrut, EavesBraceCleat and CounterSunkBolts all default to 1, so each of
            ' their Boolean wrappers reads True on a new joint.
            .Add("EavesHangerStrut", 1, ePersistency.SavedInModel, 1, , True, True)
            .Add("EavesBraceCleat", 1, ePersistency.SavedInModel, 1, , True, True)
            .Add("CounterSunkBolts", 1, ePersistency.SavedInModel, 1, , True, True)

            ' Unlike the entries around it, this flag passes False for both trailing Boolean
            ' arguments, as IsCSection does further down.
            .Add("EavesBraceCleatChangeHand", 0, ePersistency.SavedInModel, 1, , False, False)

            ' The key is spelled DiagonalBraceUseDesingRule, and the wrapper of the same name uses
            ' that exact spelling; a corrected spelling in only one place would break the lookup.
            .Add("DiagonalBraceUseDesingRule", 1, ePersistency.SavedInModel, 1, , True, True)
            .Add("DiagonalBraceRailLevels", "", ePersistency.SavedInModel, 1, , True, True)
            ' The diagonal brace fixing and bolt position entries pass 5 as the fourth argument,
            ' and the EqualBothSides entry passes 6, where every other entry in this method passes
            ' 1.
            .Add("SideDiagonalBraceTopFixingLeft", "RailCleatStandard", ePersistency.SavedInModel, 5, , True, True)
            ' Left and right bolt positions share the default 33.0, so both sides start identical.
            .Add("SideDiagonalBraceBoltPositionXLeft", 33.0, ePersistency.SavedInModel, 5, , True, True)
            ' This flag is stored as a Boolean False rather than as 0/1, and its wrapper passes
            ' the value straight through without conversion.
            .Add("SideDiagonalBraceTopFixingEqualBothSides", False, ePersistency.SavedInModel, 6, , True, True)
            .Add("SideDiagonalBraceTopFixingRight", "RailCleatStandard", ePersistency.SavedInModel, 5, , True, True)
            .Add("SideDiagonalBraceBoltPositionXRight", 33.0, ePersistency.SavedInModel, 5, , True, True)
            ' Minimum and maximum brace angles both default to 0.0 and, like LotOrPhase, pass True
            ' then False as the trailing flags.
            .Add("MinAngleOfDiagonalBrace", 0.0, ePersistency.SavedInModel, 1, , True, False)
            .Add("MaxAngleOfDiagonalBrace", 0.0, ePersistency.SavedInModel, 1, , True, False)


            .Add("LotOrPhase", "", ePersistency.SavedInModel, 1, , True, False)
            ' Stored as an integer 0/1 and read through the IsCSection wrapper, which maps 1 to
            ' True.
            .Add("IsCSection", 0, ePersistency.SavedInModel, 1, , False, False)

            ' Each of the SRS, PJR and HCS groups (and RCR below) registers the same seven keys:
            ' Material, Coating, Name, Commodity, ModelRoleName, Prefix and Others, all starting
            ' empty.
            .Add("SRSMaterial", "", ePersistency.Calculable, 1, , True, False)
            .Add("SRSCoating", "", ePersistency.Calculable, 1, , True, False)
            .Add("SRSName", "", ePersistency.Calculable, 1, , True, False)
            .Add("SRSCommodity", "", ePersistency.Calculable, 1, , True, False)
            ' Within each group only the ModelRoleName entry is ePersistency.SavedInModel; the
            ' other six are ePersistency.Calculable.
            .Add("SRSModelRoleName", "", ePersistency.SavedInModel, 1, , True, False)
            .Add("SRSPrefix", "", ePersistency.Calculable, 1, , True, False)
            .Add("SRSOthers", "", ePersistency.Calculable, 1, , True, False)

            .Add("PJRMaterial", "", ePersistency.Calculable, 1, , True, False)
            .Add("PJRCoating", "", ePersistency.Calculable, 1, , True, False)
            .Add("PJRName", "", ePersistency.Calculable, 1, , True, False)
            .Add("PJRCommodity", "", ePersistency.Calculable, 1, , True, False)
            .Add("PJRModelRoleName", "", ePersistency.SavedInModel, 1, , True, False)
            .Add("PJRPrefix", "", ePersistency.Calculable, 1, , True, False)
            .Add("PJROthers", "", ePersistency.Calculable, 1, , True, False)

            .Add("HCSMaterial", "", ePersistency.Calculable, 1, , True, False)
            .Add("HCSCoating", "", ePersistency.Calculable, 1, , True, False)
            .Add("HCSName", "", ePersistency.Calculable, 1, , True, False)
            .Add("HCSCommodity", "", ePersistency.Calculable, 1, , True, False)
            .Add("HCSModelRoleName", "", ePersistency.SavedInModel, 1, , True, False)
            .Add("HCSPrefix", "", ePersistency.Calculable, 1, , True, False)
            .Add("HCSOthers", "", ePersistency.Calculable, 1, , True, False)

            .Add("RCRMaterial", "", ePersistency.Calculable, 1, , True, False)
            .Add("RCRCoating", "", ePersistency.Calculable, 1, , True, False)
            .Add("RCRName", "", ePersistency.Calculable, 1, , True, False)
            .Add("RCRCommodity", "", ePersistency.Calculable, 1, , True, False)
            .Add("RCRModelRoleName", "", ePersistency.SavedInModel, 1, , True, False)
            .Add("RCRPrefix", "", ePersistency.Calculable, 1, , True, False)
            .Add("RCROthers", "", ePersistency.Calculable, 1, , True, False)


            ' The eaves stiffener cleat, eaves brace cleat, packing plate and strut end cleat
            ' groups register no Prefix key and default to ColdRolled material with Galvanised
            ' coating.
            .Add("EavesStiffenerCleatMaterial", "ColdRolled", ePersistency.Calculable, 1, , True, False)
            .Add("EavesStiffenerCleatCoating", "Galvanised", ePersistency.Calculable, 1, , True, False)
            .Add("EavesStiffenerCleatName", "", ePersistency.Calculable, 1, , True, False)
            .Add("EavesStiffenerCleatCommodity", "", ePersistency.Calculable, 1, , True, False)
            ' Role name defaults are non-empty for these accessory groups, unlike the SRS, PJR,
            ' HCS and RCR groups above, which start empty.
            .Add("EavesStiffenerCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.SavedInModel, 1, , True, False)
            .Add("EavesStiffenerCleatOthers", "", ePersistency.Calculable, 1, , True, False)

            .Add("EavesBraceCleatMaterial", "ColdRolled", ePersistency.Calculable, 1, , True, False)
            .Add("EavesBraceCleatCoating", "Galvanised", ePersistency.Calculable, 1, , True, False)
            .Add("EavesBraceCleatName", "", ePersistency.Calculable, 1, , True, False)
            .Add("EavesBraceCleatCommodity", "", ePersistency.Calculable, 1, , True, False)
            .Add("EavesBraceCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.SavedInModel, 1, , True, False)
            .Add("EavesBraceCleatOthers", "", ePersistency.Calculable, 1, , True, False)

            .Add("PackingPlateMaterial", "ColdRolled", ePersistency.Calculable, 1, , True, False)
            .Add("PackingPlateCoating", "Galvanised", ePersistency.Calculable, 1, , True, False)
            .Add("PackingPlateName", "", ePersistency.Calculable, 1, , True, False)
            .Add("PackingPlateCommodity", "", ePersistency.Calculable, 1, , True, False)
            ' The packing plate uses the Cold_Rolled_Strut role name, where the cleat groups use
            ' Cold_Rolled_Acc.
            .Add("PackingPlateModelRoleName", "Cold_Rolled_Strut", ePersistency.SavedInModel, 1, , True, False)
            .Add("PackingPlateOthers", "", ePersistency.Calculable, 1, , True, False)

            .Add("StrutEndCleatMaterial", "ColdRolled", ePersistency.Calculable, 1, , True, False)
            .Add("StrutEndCleatCoating", "Galvanised", ePersistency.Calculable, 1, , True, False)
            .Add("StrutEndCleatName", "", ePersistency.Calculable, 1, , True, False)
            .Add("StrutEndCleatCommodity", "", ePersistency.Calculable, 1, , True, False)
            .Add("StrutEndCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.SavedInModel, 1, , True, False)
            .Add("StrutEndCleatOthers", "", ePersistency.Calculable, 1, , True, False)

            .Add("DiagonalBraceMaterial", "ColdRolled", ePersistency.Calculable, 1, , True, False)
            .Add("DiagonalBraceCoating", "Galvanised", ePersistency.Calculable, 1, , True, False)
            .Add("DiagonalBraceName", "", ePersistency.Calculable, 1, , True, False)
            .Add("DiagonalBraceCommodity", "", ePersistency.Calculable, 1, , True, False)
            ' The diagonal brace is the only accessory group here with both a Prefix key and a
            ' non-empty prefix default.
            .Add("DiagonalBraceModelRoleName", "Cold_Rolled_Tie", ePersistency.SavedInModel, 1, , True, False)
            .Add("DiagonalBracePrefix", "SG", ePersistency.Calculable, 1, , True, False)
            .Add("DiagonalBraceOthers", "", ePersistency.Calculable, 1, , True, False)

            ' Bolt entries are all ePersistency.Calculable, including BoltsModelRoleName, unlike
            ' the role names of the other groups.
            .Add("BoltsType", "SET", ePersistency.Calculable, 1, , True, False)
            .Add("BoltsGrade", "8.8", ePersistency.Calculable, 1, , True, False)
            .Add("BoltsAssembly", "Standard", ePersistency.Calculable, 1, , True, False)
            .Add("BoltsCoating", "BZP", ePersistency.Calculable, 1, , True, False)
            .Add("BoltsModelRoleName", "Bolt", ePersistency.Calculable, 1, , True, False)

            ' Upper and lower weld entries share the same defaults for type, surface shape,
            ' preparation and size, so both welds start identical.
            .Add("UpperWeldType", 9, ePersistency.Calculable, 1, , True, False)
            .Add("UpperWeldSurfaceShape", 0, ePersistency.Calculable, 1, , True, False)
            .Add("UpperWeldPreparation", 0, ePersistency.Calculable, 1, , True, False)
            .Add("UpperWeldSize", 6.0, ePersistency.Calculable, 1, , True, False)

            .Add("LowerWeldType", 9, ePersistency.Calculable, 1, , True, False)
            .Add("LowerWeldSurfaceShape", 0, ePersistency.Calculable, 1, , True, False)
            .Add("LowerWeldPreparation", 0, ePersistency.Calculable, 1, , True, False)
            .Add("LowerWeldSize", 6.0, ePersistency.Calculable, 1, , True, False)
            ' Only the lower weld has a distance-from-upper entry, defaulting to 0.1.
            .Add("LowerWeldDistanceFromUpper", 0.1, ePersistency.Calculable, 1, , True, False)

            ' Shared weld settings apply to the joint as a whole rather than to the upper or lower
            ' weld separately.
            .Add("WeldLocation", "Shop", ePersistency.Calculable, 1, , True, False)
            .Add("WeldSingleLength", 0.0, ePersistency.Calculable, 1, , True, False)
            .Add("WeldContinuous", 0, ePersistency.Calculable, 1, , True, False)
            .Add("WeldText", "", ePersistency.Calculable, 1, , True, False)

        End With
    End Sub
#End Region

#Region " IDispatch Properties "
    ''' <summary>
    ''' Converts the stored integer flag to Boolean: only a stored value equal to 1 reads as True,
    ''' and 0 or any other number, such as 2, reads as False.
    ''' </summary>
    Public Property IsCSection() As Boolean
        Get
            If Me("IsCSection").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' Writes 1 or 0 rather than the Boolean itself, so a value read back through the
            ' getter round-trips exactly.
            If Value = True Then
                Me("IsCSection").Value = 1
            Else
                Me("IsCSection").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Plain string pass-through; the value returned is whatever was last stored, or the empty
    ''' default.
    ''' </summary>
    Public Property SideRailRestraintType() As String
        Get
            Return Me("SideRailRestraintType").Value
        End Get
        Set(ByVal Value As String)
            Me("SideRailRestraintType").Value = Value
        End Set
    End Property
    Public Property SideRailFlushWeb() As String
        Get
            Return Me("SideRailFlushWeb").Value
        End Get
        Set(ByVal Value As String)
            Me("SideRailFlushWeb").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Same 1/0 conversion as IsCSection; with the default of 1 this reads True on a new joint.
    ''' </summary>
    Public Property UseTurnedSRS() As Boolean
        Get
            If Me("UseTurnedSRS").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me("UseTurnedSRS").Value = 1
            Else
                Me("UseTurnedSRS").Value = 0
            End If
        End Set
    End Property
    Public Property VerticalRailFixingFace() As String
        Get
            Return Me("VerticalRailFixingFace").Value
        End Get
        Set(ByVal Value As String)
            Me("VerticalRailFixingFace").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0 in SupplyProperties, so this reads False until set.
    ''' </summary>
    Public Property SwapFirstType() As Boolean
        Get
            If Me("SwapFirstType").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me("SwapFirstType").Value = 1
            Else
                Me("SwapFirstType").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same 1/0 mapping as the other flags; the default of 1 makes it True initially.
    ''' </summary>
    Public Property EavesHangerStrut() As Boolean
        Get
            If Me("EavesHangerStrut").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me("EavesHangerStrut").Value = 1
            Else
                Me("EavesHangerStrut").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1, so countersunk bolts read True unless cleared.
    ''' </summary>
    Public Property CounterSunkBolts() As Boolean
        Get
            If Me("CounterSunkBolts").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me("CounterSunkBolts").Value = 1
            Else
                Me("CounterSunkBolts").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1; writing False stores 0.
    ''' </summary>
    Public Property EavesBraceCleat() As Boolean
        Get
            If Me("EavesBraceCleat").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me("EavesBraceCleat").Value = 1
            Else
                Me("EavesBraceCleat").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0, so a new joint reads False.
    ''' </summary>
    Public Property EavesBraceCleatChangeHand() As Boolean
        Get
            If Me("EavesBraceCleatChangeHand").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me("EavesBraceCleatChangeHand").Value = 1
            Else
                Me("EavesBraceCleatChangeHand").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the key as spelled in SupplyProperties; defaults to 1, so it reads True.
    ''' </summary>
    Public Property DiagonalBraceUseDesingRule() As Boolean
        Get
            If Me("DiagonalBraceUseDesingRule").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me("DiagonalBraceUseDesingRule").Value = 1
            Else
                Me("DiagonalBraceUseDesingRule").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' String pass-through over an entry that starts empty.
    ''' </summary>
    Public Property DiagonalBraceRailLevels() As String
        Get
            Return Me("DiagonalBraceRailLevels").Value
        End Get
        Set(ByVal Value As String)
            Me("DiagonalBraceRailLevels").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to RailCleatStandard; the right-hand setting below has the same default and is
    ''' stored as a separate entry.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingLeft() As String
        Get
            Return Me("SideDiagonalBraceTopFixingLeft").Value
        End Get
        Set(ByVal Value As String)
            Me("SideDiagonalBraceTopFixingLeft").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored value as Double; the default is 33.0.
    ''' </summary>
    Public Property SideDiagonalBraceBoltPositionXLeft() As Double
        Get
            Return Me("SideDiagonalBraceBoltPositionXLeft").Value
        End Get
        Set(ByVal Value As Double)
            Me("SideDiagonalBraceBoltPositionXLeft").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other Boolean wrappers, no 1/0 conversion is applied, because SupplyProperties
    ''' stores this entry as a Boolean.
    ''' </summary>
    Public Property SideDiagonalBraceTopFixingEqualBothSides() As Boolean
        Get
            Return Me("SideDiagonalBraceTopFixingEqualBothSides").Value
        End Get
        Set(ByVal Value As Boolean)
            Me("SideDiagonalBraceTopFixingEqualBothSides").Value = Value
        End Set
    End Property

    Public Property SideDiagonalBraceTopFixingRight() As String
        Get
            Return Me("SideDiagonalBraceTopFixingRight").Value
        End Get
        Set(ByVal Value As String)
            Me("SideDiagonalBraceTopFixingRight").Value = Value
        End Set
    End Property

    Public Property SideDiagonalBraceBoltPositionXRight() As Double
        Get
            Return Me("SideDiagonalBraceBoltPositionXRight").Value
        End Get
        Set(ByVal Value As Double)
            Me("SideDiagonalBraceBoltPositionXRight").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Both angle limits start at 0.0, so any use as a range sees an empty range until they are
    ''' set.
    ''' </summary>
    Public Property MinAngleOfDiagonalBrace() As Double
        Get
            Return Me("MinAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal Value As Double)
            Me("MinAngleOfDiagonalBrace").Value = Value
        End Set
    End Property

    Public Property MaxAngleOfDiagonalBrace() As Double
        Get
            Return Me("MaxAngleOfDiagonalBrace").Value
        End Get
        Set(ByVal Value As Double)
            Me("MaxAngleOfDiagonalBrace").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' String pass-through over an entry that starts empty.
    ''' </summary>
    Public Property LotOrPhase() As String
        Get
            Return Me("LotOrPhase").Value
        End Get
        Set(ByVal Value As String)
            Me("LotOrPhase").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' SRS wrappers map one to one onto the SRS keys registered in SupplyProperties.
    ''' </summary>
    Public Property SRSMaterial() As String
        Get
            Return Me("SRSMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("SRSMaterial").Value = Value
        End Set
    End Property
    Public Property SRSCoating() As String
        Get
            Return Me("SRSCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("SRSCoating").Value = Value
        End Set
    End Property
    Public Property SRSName() As String
        Get
            Return Me("SRSName").Value
        End Get
        Set(ByVal Value As String)
            Me("SRSName").Value = Value
        End Set
    End Property
    Public Property SRSCommodity() As String
        Get
            Return Me("SRSCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("SRSCommodity").Value = Value
        End Set
    End Property
    Public Property SRSPrefix() As String
        Get
            Return Me("SRSPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me("SRSPrefix").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The property is named SRSRoleName, but the key it uses is SRSModelRoleName; renaming either
    ''' side alone would break the lookup.
    ''' </summary>
    Public Property SRSRoleName() As String
        Get
            Return Me("SRSModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("SRSModelRoleName").Value = Value
        End Set
    End Property
    Public Property SRSOthers() As String
        Get
            Return Me("SRSOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("SRSOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' PJR wrappers follow the same pattern as the SRS group.
    ''' </summary>
    Public Property PJRMaterial() As String
        Get
            Return Me("PJRMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("PJRMaterial").Value = Value
        End Set
    End Property
    Public Property PJRCoating() As String
        Get
            Return Me("PJRCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("PJRCoating").Value = Value
        End Set
    End Property
    Public Property PJRName() As String
        Get
            Return Me("PJRName").Value
        End Get
        Set(ByVal Value As String)
            Me("PJRName").Value = Value
        End Set
    End Property
    Public Property PJRCommodity() As String
        Get
            Return Me("PJRCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("PJRCommodity").Value = Value
        End Set
    End Property
    Public Property PJRPrefix() As String
        Get
            Return Me("PJRPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me("PJRPrefix").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to the PJRModelRoleName key, mirroring SRSRoleName.
    ''' </summary>
    Public Property PJRRoleName() As String
        Get
            Return Me("PJRModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("PJRModelRoleName").Value = Value
        End Set
    End Property
    Public Property PJROthers() As String
        Get
            Return Me("PJROthers").Value
        End Get
        Set(ByVal Value As String)
            Me("PJROthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' HCS wrappers follow the same pattern as the SRS and PJR groups.
    ''' </summary>
    Public Property HCSMaterial() As String
        Get
            Return Me("HCSMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("HCSMaterial").Value = Value
        End Set
    End Property
    Public Property HCSCoating() As String
        Get
            Return Me("HCSCoating").Value
        End Get
        Set(ByVal Value As String)
            Me("HCSCoating").Value = Value
        End Set
    End Property
    Public Property HCSName() As String
        Get
            Return Me("HCSName").Value
        End Get
        Set(ByVal Value As String)
            Me("HCSName").Value = Value
        End Set
    End Property
    Public Property HCSCommodity() As String
        Get
            Return Me("HCSCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me("HCSCommodity").Value = Value
        End Set
    End Property
    Public Property HCSPrefix() As String
        Get
            Return Me("HCSPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me("HCSPrefix").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to the HCSModelRoleName key, mirroring SRSRoleName.
    ''' </summary>
    Public Property HCSRoleName() As String
        Get
            Return Me("HCSModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me("HCSModelRoleName").Value = Value
        End Set
    End Property
    Public Property HCSOthers() As String
        Get
            Return Me("HCSOthers").Value
        End Get
        Set(ByVal Value As String)
            Me("HCSOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the RCRMaterial entry, which SupplyProperties registers as
    ''' ePersistency.Calculable with an empty default.
    ''' </summary>
    Public Property RCRMaterial() As String
        Get
            Return Me("RCRMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me("RCRMaterial").Value = Value
        End Set
    End Property
#End Region

End Class
