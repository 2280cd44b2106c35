Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Whether a joint property is saved with the joint. Each rule folder spells the two kinds in its
''' own words, so every name the rules use is listed here under the kind it means.
''' </summary>
Public Enum ePersistency
    ''' <summary>
    ''' Saved with the joint: OutField writes it and InField reads it back.
    ''' </summary>
    Persistent = 0
    Click = 0
    kSPersistent = 0
    epSaved = 0
    Joint = 0
    AlwaysPersistent = 0
    SavedInModel = 0
    eModelProperty = 0
    Saved = 0
    ePropertyPersistent = 0
    perInstance = 0
    Local = 0
    adOnlyDefinition = 0

    ''' <summary>
    ''' Not saved with the joint. CreateObjects fills it again from the defaults table when that
    ''' table has a column of the same name; otherwise the rule recalculates it.
    ''' </summary>
    Dynamic = 1
    [Static] = 1
    kSNonPersistent = 1
    Telescopic = 1
    epDesignRule = 1
    adOptional = 1
    NeverPersistent = 1
    Calculable = 1
    eUserProperty = 1
    ePersistent_No = 1
    Hidden = 1
    Required = 1
    ePropertyNotPersistent = 1
    perSession = 1
    Data = 1
    Session = 1
    [Global] = 1
End Enum

''' <summary>
''' Marks a property whose value selects the row of the template table: CheckTemplateTable looks
''' for the row whose column of that name holds the property's value. The rules use these names
''' for the same purpose; 0 (not given) means the property is no matching key.
''' </summary>
Public Enum eTemplateMatching
    AsTemplateTable = 1
    ByValue = 1
    Size = 1
    Table = 1
    Position = 1
    eTemplateMatchingFamily = 1
    eTemplateMatchingShape = 1
    TPCLMatchingInstruction = 1
    TPClInstruction = 1
End Enum

''' <summary>
''' Checks a value before JointProperty.Value takes it. A failed check throws an exception whose
''' message the property pages show next to the control.
''' </summary>
Public MustInherit Class PropertyValidation
    Public MustOverride Sub Validate(ByVal PropertyName As String, ByVal Value As Object)
End Class

''' <summary>
''' Accepts numbers of zero or more.
''' </summary>
Public Class NonNegativeValidation
    Inherits PropertyValidation

    Public Overrides Sub Validate(ByVal PropertyName As String, ByVal Value As Object)
        NumericValidation.CheckNumeric(PropertyName, Value)
        If CDbl(Value) < 0 Then
            Throw New ArgumentException("The value of " & PropertyName & " must not be negative.")
        End If
    End Sub
End Class

''' <summary>
''' Accepts any number, negative ones too.
''' </summary>
Public Class NumericValidation
    Inherits PropertyValidation

    Public Overrides Sub Validate(ByVal PropertyName As String, ByVal Value As Object)
        CheckNumeric(PropertyName, Value)
    End Sub

    Friend Shared Sub CheckNumeric(ByVal PropertyName As String, ByVal Value As Object)
        If Value Is Nothing OrElse Not IsNumeric(Value) Then
            Throw New ArgumentException("The value of " & PropertyName & " must be a number.")
        End If
    End Sub
End Class

''' <summary>
''' One named value of a rule. The value keeps the type it is given; values read from the
''' database tables take the type of the current value.
''' </summary>
Public Class JointProperty
    Private m_Name As String
    Private m_Value As Object
    Private m_Persistent As ePersistency
    Private m_Version As Integer
    Private m_Validation As PropertyValidation
    Private m_IsInput As Boolean
    Private m_TemplateMatching As eTemplateMatching

    Friend Sub New(ByVal Name As String, ByVal DefaultValue As Object, ByVal Persistency As ePersistency, ByVal Version As Integer, _
                   ByVal Validation As PropertyValidation, ByVal IsInput As Boolean, ByVal TemplateMatching As eTemplateMatching)
        m_Name = Name
        m_Value = DefaultValue
        m_Persistent = Persistency
        m_Version = Version
        m_Validation = Validation
        m_IsInput = IsInput
        m_TemplateMatching = TemplateMatching
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    ''' <summary>
    ''' Setting the value runs the validation first, so a rejected value leaves the old one in place.
    ''' </summary>
    Public Property Value() As Object
        Get
            Return m_Value
        End Get
        Set(ByVal NewValue As Object)
            If Not m_Validation Is Nothing Then
                m_Validation.Validate(m_Name, NewValue)
            End If
            m_Value = NewValue
        End Set
    End Property

    Public ReadOnly Property Persistent() As ePersistency
        Get
            Return m_Persistent
        End Get
    End Property

    ''' <summary>
    ''' The rule version that introduced the property. InField reads it only from data saved by
    ''' that version or a later one.
    ''' </summary>
    Public ReadOnly Property Version() As Integer
        Get
            Return m_Version
        End Get
    End Property

    ''' <summary>
    ''' True when the template table may give the value.
    ''' </summary>
    Friend ReadOnly Property IsInput() As Boolean
        Get
            Return m_IsInput
        End Get
    End Property

    Friend ReadOnly Property TemplateMatching() As eTemplateMatching
        Get
            Return m_TemplateMatching
        End Get
    End Property

    Public Sub WriteToFiler(ByVal pFiler As a.IFiler)
        pFiler.writeItem(m_Value)
    End Sub

    Public Sub ReadFromFiler(ByVal pFiler As a.IFiler)
        m_Value = pFiler.readItem()
    End Sub

    ''' <summary>
    ''' Takes a value read from a defaults or template table row, converted to the type of the
    ''' current value. A database null leaves the value as it is.
    ''' </summary>
    Friend Sub SetFromTable(ByVal TableValue As Object)
        If TableValue Is Nothing OrElse IsDBNull(TableValue) Then Exit Sub
        If m_Value Is Nothing Then
            m_Value = TableValue
        Else
            m_Value = CTypeDynamic(TableValue, m_Value.GetType())
        End If
    End Sub
End Class

''' <summary>
''' The properties of a rule in registration order, which is also the order OutField writes them.
''' Names are compared without regard to case.
''' </summary>
Public Class JointPropertyList
    Implements IEnumerable

    Private m_Properties As New List(Of JointProperty)
    Private m_ByName As New Dictionary(Of String, JointProperty)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Registers a property. Left out, the property is saved with the joint, has version 1 and may
    ''' come from the template table. PropVisibility concerns the host's own properties page and is
    ''' not kept.
    ''' </summary>
    Public Sub Add(ByVal Name As String, Optional ByVal DefaultValue As Object = "", Optional ByVal Persistency As ePersistency = ePersistency.adOnlyDefinition, _
                   Optional ByVal Version As Integer = 1, Optional ByVal Validation As PropertyValidation = Nothing, _
                   Optional ByVal PropVisibility As Boolean = True, Optional ByVal IsInput As Boolean = True, _
                   Optional ByVal TemplateMatching As eTemplateMatching = 0)
        Dim NewProperty As New JointProperty(Name, DefaultValue, Persistency, Version, Validation, IsInput, TemplateMatching)
        m_Properties.Add(NewProperty)
        m_ByName(Name) = NewProperty
    End Sub

    ''' <summary>
    ''' The property at a position counted from 1, as the rules' per-node lists address it.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As JointProperty
        Get
            Return m_Properties(Index - 1)
        End Get
    End Property

    ''' <summary>
    ''' The property registered under Name, or Nothing.
    ''' </summary>
    Friend Function Find(ByVal Name As String) As JointProperty
        Dim Found As JointProperty = Nothing
        m_ByName.TryGetValue(Name, Found)
        Return Found
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_Properties.GetEnumerator()
    End Function
End Class
