Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' What the roof restraint and apex tie rules share: the manufacturer, the objects created, the
''' setting-outs of the rows and the bolt and weld settings.
''' </summary>
Public MustInherit Class ColdRolledRuleBase
    Inherits ASRuleBase

    Protected m_RowCount As Integer
    Protected m_NumberOfRows As Integer
    Protected m_SettingOut() As Double
    Protected m_StrutData As New ColdRolledStrut
    Protected m_WeldRole As a.Role

    Private m_ManufacturerName As String = ""
    Private m_ResultObjects As a.AstObjectsArr

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Registers the setting-outs and the bolt and weld settings.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("SettingOut1", 0.0, ePersistency.Persistent, 1, New NonNegativeValidation, True, True)
            .Add("SettingOut2", 0.0, ePersistency.Persistent, 1, New NonNegativeValidation, True, True)
            .Add("SettingOut3", 0.0, ePersistency.Persistent, 1, New NonNegativeValidation, True, True)
            .Add("SettingOut4", 0.0, ePersistency.Persistent, 1, New NonNegativeValidation, True, True)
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
    ''' Starts ResultObjects and the row gaps empty; the derived rules create the objects after this call.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        m_ResultObjects = ThisJoint.CreateObjectsArray()
        m_WeldRole = ConstructionHelpers.ConstructRole("Weld", a.eClassType.kWeld, False)
        ' One row gap per setting-out (the rules use up to five), all 0 until the rule fills them.
        ReDim m_SettingOut(4)
        m_NumberOfRows = 0
    End Sub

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
