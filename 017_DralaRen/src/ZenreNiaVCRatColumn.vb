' Exposes to COM a class that extends VCRAtColumnBase1. Its constructor fixes a version, a
' manufacturer name, two table names and a prompt number, then calls SupplyProperties. Every
' public property is a thin pass-through to the inherited keyed store Me.Item(key).Value, so the
' store holds the state that callers read and write, not any field declared here. Yes/no options
' are kept in the store as 1 or 0 and turned back into Boolean on read; other values come back as
' Double, Integer or String. The private Role, ColdRolledStrut and array fields sit beside that
' store and are reachable only from the class's own members.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ASBaseLibrary

Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib

<ComClass(ZenreNiaVCRatColumn.ClassId, ZenreNiaVCRatColumn.InterfaceId, ZenreNiaVCRatColumn.EventsId)> _
Partial Public Class ZenreNiaVCRatColumn
    Inherits VCRAtColumnBase1

#Region "Public"

#Region "COM GUIDs"
    ''' <summary>
    ''' The class's CLSID, given to COM by the ComClass attribute above the class. COM clients
    ''' registered against this value stop finding the class if it changes.
    ''' </summary>
    Public Const ClassId As String = "e9ccf241-8cce-4b90-a7ba-30c7dc5a476e"
    ''' <summary>
    ''' The ID that ComClass gives the class interface it builds from the public members. Like
    ''' ClassId, it has to stay fixed for COM clients already built against it.
    ''' </summary>
    Public Const InterfaceId As String = "7698d636-97ef-433e-b4f5-a1fb2a5aef81"
    ''' <summary>
    ''' The ID that ComClass uses for the source interface through which the class's events reach
    ''' COM clients. Keep it fixed alongside the other two.
    ''' </summary>
    Public Const EventsId As String = "dbc36333-8f9c-4677-b6bc-b96445a5ca03"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Sets this class's own identity values before the property set is supplied, so the order of
    ''' the statements below matters.
    ''' </summary>
    Public Sub New()
        ' VB requires the base constructor call to be the first statement, so the base class's own
        ' setup runs before any of the assignments that follow.
        MyBase.New()
        Version = 3
        m_ManufacturerName = "ZenreNia"
        DefaultsTableName = "UK2_DFT_ZenreNiaCRAccessories"
        TemplateTableName = "UK2_TPT_ZenreNiaCRVerticalRailatColumn"
        ApplicationPrompt = 83970
        ' Runs last, after the version, manufacturer name, both table names and the prompt are
        ' set. Anything it reads of them already holds this class's value rather than whatever the
        ' base constructor left.
        SupplyProperties()
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Stored under the key IsCSection as 1 or 0. Only a stored value equal to 1 reads as True; 0
    ''' or any other number, such as -1, reads as False. Code that writes the item directly must
    ''' therefore use 1, not a Boolean True, which VB converts to -1 when compared with a number.
    ''' </summary>
    Public Property IsCSection() As Boolean
        Get
            If Me.Item("IsCSection").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' Writes 1 or 0 rather than the Boolean itself, so the getter's comparison with 1
            ' holds for a value set through this property.
            If Value Then
                Me.Item("IsCSection").Value = 1
            Else
                Me.Item("IsCSection").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text goes straight through to the item LotOrPhase, with no check, trimming or default
    ''' applied in either direction.
    ''' </summary>
    Public Property LotOrPhase() As String
        Get
            Return Me.Item("LotOrPhase").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("LotOrPhase").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The property name and the store key differ: this reads and writes the item
    ''' VerticalRailatColumnFixingFace. Renaming the property leaves that key, and the data stored
    ''' under it, untouched.
    ''' </summary>
    Public Property VCRatColumnFixingFace() As String
        Get
            Return Me.Item("VerticalRailatColumnFixingFace").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailatColumnFixingFace").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same 1/0 encoding as IsCSection, under the key UseTopHat. A stored -1 or 2 reads
    ''' back as False.
    ''' </summary>
    Public Property UseTopHat() As Boolean
        Get
            If Me.Item("UseTopHat").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me.Item("UseTopHat").Value = 1
            Else
                Me.Item("UseTopHat").Value = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Inside Get, assigning to the property's own name sets its return value, the older VB form of
    ''' Return. The getter returns when End Get is reached.
    ''' </summary>
    Public Property TopHatLowerProjection() As Double
        Get
            TopHatLowerProjection = Me.Item("TopHatLowerProjection").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("TopHatLowerProjection").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same implicit-return form as TopHatLowerProjection and reads the item
    ''' TopHatUpperProjection. Neither getter compares the two projections or checks their sign.
    ''' </summary>
    Public Property TopHatUpperProjection() As Double
        Get
            TopHatUpperProjection = Me.Item("TopHatUpperProjection").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("TopHatUpperProjection").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The key carries the VerticalRailatColumn prefix while the property carries VCRatColumn. The
    ''' key, not the property name, decides which stored value is touched.
    ''' </summary>
    Public Property VCRatColumnFixingMethod() As String
        Get
            Return Me.Item("VerticalRailatColumnFixingMethod").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailatColumnFixingMethod").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses its own key, VerticalRailatColumnFixingMethodDummy, distinct from the key behind
    ''' VCRatColumnFixingMethod. Writing this property does not write that item.
    ''' </summary>
    Public Property VCRatColumnFixingMethodDummy() As String
        Get
            Return Me.Item("VerticalRailatColumnFixingMethodDummy").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VerticalRailatColumnFixingMethodDummy").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Encoded 1/0 like IsCSection. The setter's test Value = True is the same test as Value alone,
    ''' so True stores 1 and False stores 0.
    ''' </summary>
    Public Property VCRatColumnChangeHanding() As Boolean
        Get
            If Me.Item("VerticalRailatColumnChangeHanding").Value = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me.Item("VerticalRailatColumnChangeHanding").Value = 1
            Else
                Me.Item("VerticalRailatColumnChangeHanding").Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' If the stored Value isn't already a Double, it is converted here at run time, which the file
    ''' permits because only Option Explicit is set. Non-numeric text then fails with
    ''' InvalidCastException when it is read, not when it was written.
    ''' </summary>
    Public Property VCRatColumnOffset() As Double
        Get
            Return Me.Item("VerticalRailatColumnOffset").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("VerticalRailatColumnOffset").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The plate thickness, width and end distance, and the gap and end distance after them, are
    ''' plain Double pass-throughs. Nothing checks sign or range, so zero or a negative value is
    ''' stored and returned as given.
    ''' </summary>
    Public Property VCRatColumnPlateThickness() As Double
        Get
            Return Me.Item("VerticalRailatColumnPlateThickness").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("VerticalRailatColumnPlateThickness").Value = Value
        End Set
    End Property
    Public Property VCRatColumnPlateWidth() As Double
        Get
            Return Me.Item("VerticalRailatColumnPlateWidth").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("VerticalRailatColumnPlateWidth").Value = Value
        End Set
    End Property
    Public Property VCRatColumnPlateEndDistance() As Double
        Get
            Return Me.Item("VerticalRailatColumnPlateEndDistance").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("VerticalRailatColumnPlateEndDistance").Value = Value
        End Set
    End Property
    Public Property VCRatColumnGap() As Double
        Get
            Return Me.Item("VerticalRailatColumnGap").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("VerticalRailatColumnGap").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored under VerticalRailatColumnEndDistance, a different key from
    ''' VerticalRailatColumnPlateEndDistance. The two values are independent, and setting one leaves
    ''' the other unchanged.
    ''' </summary>
    Public Property VCRatColumnEndDistance() As Double
        Get
            Return Me.Item("VerticalRailatColumnEndDistance").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("VerticalRailatColumnEndDistance").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The fin plate weld values use their own FinPlate-prefixed keys. They are separate from the
    ''' WeldSize, WeldSingleLength, WeldContinuous and WeldText items that the general weld
    ''' properties further down use.
    ''' </summary>
    Public Property FinPlateWeldSize() As Double
        Get
            Return Me.Item("FinPlateWeldSize").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("FinPlateWeldSize").Value = Value
        End Set
    End Property
    Public Property FinPlateLowerWeldDistanceFromUpper() As Double
        Get
            Return Me.Item("FinPlateLowerWeldDistanceFromUpper").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("FinPlateLowerWeldDistanceFromUpper").Value = Value
        End Set
    End Property

    Public Property FinPlateWeldSingleLength() As Double
        Get
            Return Me.Item("FinPlateWeldSingleLength").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("FinPlateWeldSingleLength").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' An Integer rather than a 1/0 flag, so any whole number stored is returned as it is. A
    ''' fractional stored number is rounded by VB's conversion to the nearest integer, with halves
    ''' going to the even one, so 2.5 reads as 2.
    ''' </summary>
    Public Property FinPlateWeldContinuous() As Integer
        Get
            Return Me.Item("FinPlateWeldContinuous").Value
        End Get
        Set(ByVal Value As Integer)
            Me.Item("FinPlateWeldContinuous").Value = Value
        End Set
    End Property

    Public Property FinPlateWeldText() As String
        Get
            Return Me.Item("FinPlateWeldText").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("FinPlateWeldText").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' The VCR part is described by seven text items: material, coating, name, commodity, prefix,
    ''' model role name and others. CRail, TopHat and TopHatSleeve below carry the same seven under
    ''' their own key prefixes.
    ''' </summary>
    Public Property VCRMaterial() As String
        Get
            Return Me.Item("VCRMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VCRMaterial").Value = Value
        End Set
    End Property

    Public Property VCRCoating() As String
        Get
            Return Me.Item("VCRCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VCRCoating").Value = Value
        End Set
    End Property

    Public Property VCRName() As String
        Get
            Return Me.Item("VCRName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VCRName").Value = Value
        End Set
    End Property

    Public Property VCRCommodity() As String
        Get
            Return Me.Item("VCRCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VCRCommodity").Value = Value
        End Set
    End Property

    Public Property VCRPrefix() As String
        Get
            Return Me.Item("VCRPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VCRPrefix").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The property is VCRRoleName but the key is VCRModelRoleName. Each part's RoleName property
    ''' in this class follows that pattern; BoltsModelRoleName is the one whose property name
    ''' already matches its key.
    ''' </summary>
    Public Property VCRRoleName() As String
        Get
            Return Me.Item("VCRModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VCRModelRoleName").Value = Value
        End Set
    End Property

    Public Property VCROthers() As String
        Get
            Return Me.Item("VCROthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("VCROthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The CRail set mirrors the VCR set item for item. Only the CRail key prefix separates the
    ''' two, so a value written here never lands in a VCR item.
    ''' </summary>
    Public Property CRailMaterial() As String
        Get
            Return Me.Item("CRailMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("CRailMaterial").Value = Value
        End Set
    End Property

    Public Property CRailCoating() As String
        Get
            Return Me.Item("CRailCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("CRailCoating").Value = Value
        End Set
    End Property

    Public Property CRailName() As String
        Get
            Return Me.Item("CRailName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("CRailName").Value = Value
        End Set
    End Property

    Public Property CRailCommodity() As String
        Get
            Return Me.Item("CRailCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("CRailCommodity").Value = Value
        End Set
    End Property

    Public Property CRailPrefix() As String
        Get
            Return Me.Item("CRailPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("CRailPrefix").Value = Value
        End Set
    End Property

    Public Property CRailRoleName() As String
        Get
            Return Me.Item("CRailModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("CRailModelRoleName").Value = Value
        End Set
    End Property

    Public Property CRailOthers() As String
        Get
            Return Me.Item("CRailOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("CRailOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The fin plate has material, coating, name, commodity, model role name and others. No prefix
    ''' property is defined for it here, unlike VCR and CRail.
    ''' </summary>
    Public Property FinPlateMaterial() As String
        Get
            Return Me.Item("FinPlateMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("FinPlateMaterial").Value = Value
        End Set
    End Property

    Public Property FinPlateCoating() As String
        Get
            Return Me.Item("FinPlateCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("FinPlateCoating").Value = Value
        End Set
    End Property

    Public Property FinPlateName() As String
        Get
            Return Me.Item("FinPlateName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("FinPlateName").Value = Value
        End Set
    End Property

    Public Property FinPlateCommodity() As String
        Get
            Return Me.Item("FinPlateCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("FinPlateCommodity").Value = Value
        End Set
    End Property

    Public Property FinPlateRoleName() As String
        Get
            Return Me.Item("FinPlateModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("FinPlateModelRoleName").Value = Value
        End Set
    End Property

    Public Property FinPlateOthers() As String
        Get
            Return Me.Item("FinPlateOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("FinPlateOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Bolts are described by type, grade, assembly, coating and model role name, a different set
    ''' of items from the material, name and commodity set the plate parts use.
    ''' </summary>
    Public Property BoltsType() As String
        Get
            Return Me.Item("BoltsType").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("BoltsType").Value = Value
        End Set
    End Property

    Public Property BoltsGrade() As String
        Get
            Return Me.Item("BoltsGrade").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("BoltsGrade").Value = Value
        End Set
    End Property

    Public Property BoltsAssembly() As String
        Get
            Return Me.Item("BoltsAssembly").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("BoltsAssembly").Value = Value
        End Set
    End Property

    Public Property BoltsCoating() As String
        Get
            Return Me.Item("BoltsCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("BoltsCoating").Value = Value
        End Set
    End Property

    Public Property BoltsModelRoleName() As String
        Get
            Return Me.Item("BoltsModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("BoltsModelRoleName").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The weld type, surface shape and preparation for the upper and lower welds are Integer
    ''' codes, stored and returned as given with no check against a set of allowed values.
    ''' </summary>
    Public Property UpperWeldType() As Integer
        Get
            Return Me.Item("UpperWeldType").Value
        End Get
        Set(ByVal Value As Integer)
            Me.Item("UpperWeldType").Value = Value
        End Set
    End Property
    Public Property UpperWeldSurfaceShape() As Integer
        Get
            Return Me.Item("UpperWeldSurfaceShape").Value
        End Get
        Set(ByVal Value As Integer)
            Me.Item("UpperWeldSurfaceShape").Value = Value
        End Set
    End Property

    Public Property UpperWeldPreparation() As Integer
        Get
            Return Me.Item("UpperWeldPreparation").Value
        End Get
        Set(ByVal Value As Integer)
            Me.Item("UpperWeldPreparation").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' A Double stored under UpperWeldSize, apart from LowerWeldSize and FinPlateWeldSize. Each of
    ''' the three weld sizes is set on its own.
    ''' </summary>
    Public Property UpperWeldSize() As Double
        Get
            Return Me.Item("UpperWeldSize").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("UpperWeldSize").Value = Value
        End Set
    End Property

    Public Property LowerWeldType() As Integer
        Get
            Return Me.Item("LowerWeldType").Value
        End Get
        Set(ByVal Value As Integer)
            Me.Item("LowerWeldType").Value = Value
        End Set
    End Property

    Public Property LowerWeldSurfaceShape() As Integer
        Get
            Return Me.Item("LowerWeldSurfaceShape").Value
        End Get
        Set(ByVal Value As Integer)
            Me.Item("LowerWeldSurfaceShape").Value = Value
        End Set
    End Property

    Public Property LowerWeldPreparation() As Integer
        Get
            Return Me.Item("LowerWeldPreparation").Value
        End Get
        Set(ByVal Value As Integer)
            Me.Item("LowerWeldPreparation").Value = Value
        End Set
    End Property

    Public Property LowerWeldSize() As Double
        Get
            Return Me.Item("LowerWeldSize").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("LowerWeldSize").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Distinct from FinPlateLowerWeldDistanceFromUpper, which is stored under its own key. Setting
    ''' one leaves the other as it was.
    ''' </summary>
    Public Property LowerWeldDistanceFromUpper() As Double
        Get
            Return Me.Item("LowerWeldDistanceFromUpper").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("LowerWeldDistanceFromUpper").Value = Value
        End Set
    End Property

    Public Property WeldLocation() As String
        Get
            Return Me.Item("WeldLocation").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("WeldLocation").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The general weld's single length, continuous code and text mirror the three FinPlateWeld
    ''' properties above, under keys without the FinPlate prefix.
    ''' </summary>
    Public Property WeldSingleLength() As Double
        Get
            Return Me.Item("WeldSingleLength").Value
        End Get
        Set(ByVal Value As Double)
            Me.Item("WeldSingleLength").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' Integer like FinPlateWeldContinuous, with the same rounding of any fractional stored number
    ''' on read, but it uses the key WeldContinuous.
    ''' </summary>
    Public Property WeldContinuous() As Integer
        Get
            Return Me.Item("WeldContinuous").Value
        End Get
        Set(ByVal Value As Integer)
            Me.Item("WeldContinuous").Value = Value
        End Set
    End Property

    Public Property WeldText() As String
        Get
            Return Me.Item("WeldText").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("WeldText").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The TopHat part uses the same seven items as VCR. These are stored whatever the UseTopHat
    ''' flag holds, since no property here checks that flag.
    ''' </summary>
    Public Property TopHatMaterial() As String
        Get
            Return Me.Item("TopHatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatMaterial").Value = Value
        End Set
    End Property

    Public Property TopHatCoating() As String
        Get
            Return Me.Item("TopHatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatCoating").Value = Value
        End Set
    End Property

    Public Property TopHatName() As String
        Get
            Return Me.Item("TopHatName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatName").Value = Value
        End Set
    End Property

    Public Property TopHatCommodity() As String
        Get
            Return Me.Item("TopHatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatCommodity").Value = Value
        End Set
    End Property

    Public Property TopHatPrefix() As String
        Get
            Return Me.Item("TopHatPrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatPrefix").Value = Value
        End Set
    End Property

    Public Property TopHatRoleName() As String
        Get
            Return Me.Item("TopHatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatModelRoleName").Value = Value
        End Set
    End Property

    Public Property TopHatOthers() As String
        Get
            Return Me.Item("TopHatOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatOthers").Value = Value
        End Set
    End Property


    ''' <summary>
    ''' The TopHatSleeve set also has seven items. Its prefix property comes after the role name in
    ''' the source, but the order of declaration has no effect on which key each property uses.
    ''' </summary>
    Public Property TopHatSleeveMaterial() As String
        Get
            Return Me.Item("TopHatSleeveMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatSleeveMaterial").Value = Value
        End Set
    End Property

    Public Property TopHatSleeveCoating() As String
        Get
            Return Me.Item("TopHatSleeveCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatSleeveCoating").Value = Value
        End Set
    End Property

    Public Property TopHatSleeveName() As String
        Get
            Return Me.Item("TopHatSleeveName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatSleeveName").Value = Value
        End Set
    End Property

    Public Property TopHatSleeveCommodity() As String
        Get
            Return Me.Item("TopHatSleeveCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatSleeveCommodity").Value = Value
        End Set
    End Property

    Public Property TopHatSleeveRoleName() As String
        Get
            Return Me.Item("TopHatSleeveModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatSleeveModelRoleName").Value = Value
        End Set
    End Property

    Public Property TopHatSleevePrefix() As String
        Get
            Return Me.Item("TopHatSleevePrefix").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatSleevePrefix").Value = Value
        End Set
    End Property

    Public Property TopHatSleeveOthers() As String
        Get
            Return Me.Item("TopHatSleeveOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("TopHatSleeveOthers").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Only one set of StrutEndCleat items is defined here, even though separate left and right
    ''' strut end cleat role fields are declared below. It has six items and no prefix.
    ''' </summary>
    Public Property StrutEndCleatMaterial() As String
        Get
            Return Me.Item("StrutEndCleatMaterial").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("StrutEndCleatMaterial").Value = Value
        End Set
    End Property

    Public Property StrutEndCleatCoating() As String
        Get
            Return Me.Item("StrutEndCleatCoating").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("StrutEndCleatCoating").Value = Value
        End Set
    End Property

    Public Property StrutEndCleatName() As String
        Get
            Return Me.Item("StrutEndCleatName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("StrutEndCleatName").Value = Value
        End Set
    End Property

    Public Property StrutEndCleatCommodity() As String
        Get
            Return Me.Item("StrutEndCleatCommodity").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("StrutEndCleatCommodity").Value = Value
        End Set
    End Property

    Public Property StrutEndCleatRoleName() As String
        Get
            Return Me.Item("StrutEndCleatModelRoleName").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("StrutEndCleatModelRoleName").Value = Value
        End Set
    End Property

    Public Property StrutEndCleatOthers() As String
        Get
            Return Me.Item("StrutEndCleatOthers").Value
        End Get
        Set(ByVal Value As String)
            Me.Item("StrutEndCleatOthers").Value = Value
        End Set
    End Property
#End Region


#End Region

#Region "Roles"


    ''' <summary>
    ''' There is one private Role reference per part. The strut end cleats are split into left and
    ''' right, and the welds into general and fin plate welds. Until assigned, each field holds
    ''' Role's default value.
    ''' </summary>
    Private m_VCRRole As Role
    Private m_CRailRole As Role
    Private m_TopHatRole As Role
    Private m_TopHatSleeveRole As Role
    Private m_FinPlateRole As Role
    Private m_BoltsRole As Role
    Private m_LeftStrutEndCleatRole As Role
    Private m_RightStrutEndCleatRole As Role
    Private m_WeldsRole As Role
    Private m_FinPlateWeldsRole As Role

#End Region

#Region "Private"


    ''' <summary>
    ''' ColdRolledStrut values for the strut, the eaves hanger and the top hat. Because they are
    ''' private, only the class's own members can read or replace them.
    ''' </summary>
    Private m_StrutData As ColdRolledStrut
    Private m_EavesHangerData As ColdRolledStrut
    Private m_TopHatData As ColdRolledStrut
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is assigned or given a size with
    ''' ReDim. Reading its Length or any element before then throws NullReferenceException.
    ''' </summary>
    Private m_RelativeRailDistances() As Double
    ''' <summary>
    ''' Behaves like m_RelativeRailDistances: Nothing until it is given a size. Its length is not
    ''' tied to that array's length by any code here.
    ''' </summary>
    Private m_TopHatLengths() As Double

#End Region

End Class
