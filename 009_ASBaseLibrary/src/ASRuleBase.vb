Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Base of every rule. The host creates the rule, hands it its joint and then calls Query on
''' placement, CreateObjects on each build, GetUserPages for the property sheet, and OutField /
''' InField through Joint.SaveData / Joint.LoadData. The base keeps the joint properties, the pages
''' and the table names, saves the properties, and fills them from the defaults and template tables.
''' </summary>
Public MustInherit Class ASRuleBase
    Implements a.IRule

    Private m_Joint As a.Joint
    Private m_JointProperties As New JointPropertyList
    Private m_Dialogs As New ASDialogs
    Private m_Status As New ASRuleStatus
    Private m_ApplicationPrompt As Integer
    Private m_Version As Integer = 1
    Private m_DefaultsTableName As String = ""
    Private m_TemplateTableName As String = ""
    Private m_DefaultsTable As DSCODBCCOMLib.OdbcTable

    ''' <summary>
    ''' Set when the rule has built its objects once or was loaded from saved joint data; the next
    ''' CreateObjects is then no first run.
    ''' </summary>
    Private m_HasRun As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Joint and properties"

    ''' <summary>
    ''' The joint the host hands to the rule.
    ''' </summary>
    Public Property Joint() As a.Joint Implements a.IRule.Joint
        Get
            Return m_Joint
        End Get
        Set(ByVal Value As a.Joint)
            m_Joint = Value
        End Set
    End Property

    Protected ReadOnly Property ThisJoint() As a.Joint
        Get
            Return m_Joint
        End Get
    End Property

    Protected ReadOnly Property JointProperties() As JointPropertyList
        Get
            Return m_JointProperties
        End Get
    End Property

    ''' <summary>
    ''' The property registered under Name, found without regard to case.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Name As String) As JointProperty
        Get
            Dim Found As JointProperty = m_JointProperties.Find(Name)
            If Found Is Nothing Then
                Throw New KeyNotFoundException("The rule has no property " & Name & ".")
            End If
            Return Found
        End Get
    End Property

    Public ReadOnly Property Values(ByVal Name As String) As JointProperty
        Get
            Return Item(Name)
        End Get
    End Property

    Public ReadOnly Property Attributes(ByVal Name As String) As JointProperty
        Get
            Return Item(Name)
        End Get
    End Property

    ''' <summary>
    ''' The rule version saved with the joint data.
    ''' </summary>
    Public Property Version() As Integer
        Get
            Return m_Version
        End Get
        Set(ByVal Value As Integer)
            m_Version = Value
        End Set
    End Property

    Public Property DefaultsTableName() As String
        Get
            Return m_DefaultsTableName
        End Get
        Set(ByVal Value As String)
            m_DefaultsTableName = Value
        End Set
    End Property

    Public Property TemplateTableName() As String
        Get
            Return m_TemplateTableName
        End Get
        Set(ByVal Value As String)
            m_TemplateTableName = Value
        End Set
    End Property

    ''' <summary>
    ''' A table object of the rules database for reading the defaults table.
    ''' </summary>
    Protected ReadOnly Property DefaultsTable() As DSCODBCCOMLib.OdbcTable
        Get
            If m_DefaultsTable Is Nothing Then
                m_DefaultsTable = New DSCODBCCOMLib.OdbcTable
            End If
            Return m_DefaultsTable
        End Get
    End Property

    Public ReadOnly Property Status() As ASRuleStatus
        Get
            Return m_Status
        End Get
    End Property

#End Region

#Region "Dialogs"

    Public ReadOnly Property Dialogs() As ASDialogs
        Get
            Return m_Dialogs
        End Get
    End Property

    ''' <summary>
    ''' Prompt id of the rule's title.
    ''' </summary>
    Public Property ApplicationPrompt() As Integer
        Get
            Return m_ApplicationPrompt
        End Get
        Set(ByVal Value As Integer)
            m_ApplicationPrompt = Value
        End Set
    End Property

    Public ReadOnly Property ApplicationTitle() As String
        Get
            Return GeneralHelpers.DatabaseUtilities.GetUPSString(m_ApplicationPrompt)
        End Get
    End Property

#End Region

#Region "Host calls"

    ''' <summary>
    ''' Starts a new placement from the defaults table. The derived rules select their inputs themselves after this call.
    ''' </summary>
    Public Overridable Sub Query(ByVal pAstUI As a.AstUI) Implements a.IRule.Query
        m_HasRun = False
        ReadNonPersistentDefaults(True)
    End Sub

    ''' <summary>
    ''' Readies the role helpers for this joint and refreshes the not-saved properties from the
    ''' defaults table. The derived rules build the objects after this call.
    ''' </summary>
    Public Overridable Sub CreateObjects() Implements a.IRule.CreateObjects
        ConstructionHelpers.Initialise(ThisJoint)
        m_Status.IsFirstRun = Not m_HasRun
        m_HasRun = True
        ReadNonPersistentDefaults()
    End Sub

    ''' <summary>
    ''' Hands the pages added to Dialogs since the last call to the host's property sheet, in the
    ''' order they were added, after the host's first properties page.
    ''' </summary>
    Public Overridable Sub GetUserPages(ByVal pagesRet As a.RulePageArray, ByVal pPropSheetData As a.PropertySheetData) Implements a.IRule.GetUserPages
        pPropSheetData.SheetPrompt = m_Dialogs.MainTitle
        pPropSheetData.FirstPageBitmap = m_Dialogs.FirstPageBitmap
        For Each Entry As ASDialogs.PageEntry In m_Dialogs.TakeAddedPages()
            Entry.Page.CurrentRule = Me
            Entry.Page.SetControlResourceStrings()
            Dim Page As a.RulePage = ThisJoint.CreateRulePage()
            Page.title = Entry.CaptionId
            Page.hWnd = CInt(Entry.Page.Handle)
            pagesRet.Add(Page)
        Next
    End Sub

    ''' <summary>
    ''' Writes the rule version, then every saved property of that version in registration order.
    ''' </summary>
    Public Overridable Sub OutField(ByVal pFiler As a.IFiler) Implements a.IRule.OutField
        pFiler.writeVersion(m_Version)
        For Each Prop As JointProperty In m_JointProperties
            If Prop.Persistent = ePersistency.Persistent AndAlso Prop.Version <= m_Version Then
                Prop.WriteToFiler(pFiler)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads what OutField wrote. Properties newer than the saved version were not written then
    ''' and keep their values.
    ''' </summary>
    Public Overridable Sub InField(ByVal pFiler As a.IFiler) Implements a.IRule.InField
        Dim SavedVersion As Integer = pFiler.readVersion()
        For Each Prop As JointProperty In m_JointProperties
            If Prop.Persistent = ePersistency.Persistent AndAlso Prop.Version <= SavedVersion Then
                Prop.ReadFromFiler(pFiler)
            End If
        Next
        m_HasRun = True
    End Sub

    ''' <summary>
    ''' Names the rule tables the base reads.
    ''' </summary>
    Public Overridable Sub GetExportData(ByVal pExportFiler As a.IRuleExportFiler) Implements a.IRule.GetExportData
        If m_DefaultsTableName <> "" Then pExportFiler.ExportData(m_DefaultsTableName, a.eRuleExportDataType.kODBCTable)
        If m_TemplateTableName <> "" Then pExportFiler.ExportData(m_TemplateTableName, a.eRuleExportDataType.kODBCTable)
    End Sub

    ''' <summary>
    ''' The licensed feature the rule needs; the base names none.
    ''' </summary>
    Public Overridable Function GetFeatureName(ByRef FeatureName As String) As Boolean Implements a.IRule.GetFeatureName
        FeatureName = ""
        Return False
    End Function

    Public Overridable Sub InvalidFeature(ByVal reserved As Integer) Implements a.IRule.InvalidFeature
    End Sub

#End Region

#Region "Properties and tables"

    ''' <summary>
    ''' Registers the properties shared by a family of rules. The derived constructors call it
    ''' themselves once their table names are set.
    ''' </summary>
    Protected Overridable Sub SupplyProperties()
    End Sub

    ''' <summary>
    ''' Fills the input properties from the template table row that matches the values of the
    ''' template matching properties. Called after the members are selected, because the matching
    ''' properties hold their profile keys. Without a matching row the properties keep their values.
    ''' </summary>
    Public Sub CheckTemplateTable()
        If m_TemplateTableName = "" Then Exit Sub
        Dim Columns As DataColumnCollection = RulesDbAccess.GetColumns(m_TemplateTableName)
        Dim Template As New DSCODBCCOMLib.OdbcTable
        Template.SetCurrent(m_TemplateTableName)
        For Each Prop As JointProperty In m_JointProperties
            If Prop.TemplateMatching <> 0 AndAlso Columns.Contains(Prop.Name) Then
                Template.AddSearchCriteria(CShort(Columns(Prop.Name).Ordinal), Prop.Value)
            End If
        Next
        Dim RowKey As Object = Template.Search()
        If RowKey.ToString = "-1" Then Exit Sub
        Template.SetCurrentKey(RowKey)
        For Each Column As DataColumn In Columns
            Dim Prop As JointProperty = m_JointProperties.Find(Column.ColumnName)
            If Not Prop Is Nothing AndAlso Prop.IsInput AndAlso Prop.TemplateMatching = 0 Then
                Prop.SetFromTable(Template.GetAt(CShort(Column.Ordinal)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills every not-saved property that has a column in the defaults table from its row
    ''' "Default" (first column); on a new placement (AllProperties) the saved ones too.
    ''' </summary>
    Private Sub ReadNonPersistentDefaults(Optional ByVal AllProperties As Boolean = False)
        If m_DefaultsTableName = "" Then Exit Sub
        Dim Columns As DataColumnCollection = RulesDbAccess.GetColumns(m_DefaultsTableName)
        DefaultsTable.SetCurrent(m_DefaultsTableName)
        DefaultsTable.AddSearchCriteria(0, "Default")
        Dim RowKey As Object = DefaultsTable.Search()
        If RowKey.ToString = "-1" Then Exit Sub
        DefaultsTable.SetCurrentKey(RowKey)
        For Each Column As DataColumn In Columns
            Dim Prop As JointProperty = m_JointProperties.Find(Column.ColumnName)
            If Not Prop Is Nothing AndAlso (AllProperties OrElse Prop.Persistent <> ePersistency.Persistent) Then
                Prop.SetFromTable(DefaultsTable.GetAt(CShort(Column.Ordinal)))
            End If
        Next
    End Sub

#End Region

End Class

''' <summary>
''' The rule's property pages and the texts of its property sheet.
''' </summary>
Public Class ASDialogs

    Friend Class PageEntry
        Public Page As ASPropertyPageBase
        Public CaptionId As Integer
    End Class

    Private m_Added As New List(Of PageEntry)
    Private m_Shown As New List(Of PageEntry)
    Private m_MainTitle As Integer
    Private m_FirstPageBitmap As Integer

    ''' <summary>
    ''' Adds a page for the next property sheet; CaptionId is the prompt id of its tab.
    ''' </summary>
    Public Sub Add(ByVal Page As ASPropertyPageBase, ByVal CaptionId As Integer)
        Dim Entry As New PageEntry
        Entry.Page = Page
        Entry.CaptionId = CaptionId
        m_Added.Add(Entry)
    End Sub

    ''' <summary>
    ''' Prompt id of the property sheet's title.
    ''' </summary>
    Public Property MainTitle() As Integer
        Get
            Return m_MainTitle
        End Get
        Set(ByVal Value As Integer)
            m_MainTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Bitmap id of the sheet's first (properties) page.
    ''' </summary>
    Public Property FirstPageBitmap() As Integer
        Get
            Return m_FirstPageBitmap
        End Get
        Set(ByVal Value As Integer)
            m_FirstPageBitmap = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows the rule's values again on every page of the open property sheet; does nothing when
    ''' no sheet was asked for.
    ''' </summary>
    Public Sub UpdateDisplays()
        For Each Entry As PageEntry In m_Shown
            If Not Entry.Page.IsDisposed Then Entry.Page.UpdateDisplay()
        Next
    End Sub

    ''' <summary>
    ''' The pages added since the last property sheet; they become the pages UpdateDisplays serves.
    ''' </summary>
    Friend Function TakeAddedPages() As List(Of PageEntry)
        m_Shown = m_Added
        m_Added = New List(Of PageEntry)
        Return m_Shown
    End Function
End Class

''' <summary>
''' State of the current build.
''' </summary>
Public Class ASRuleStatus
    Private m_IsFirstRun As Boolean = True

    ''' <summary>
    ''' True during the first CreateObjects after the rule was placed.
    ''' </summary>
    Public Property IsFirstRun() As Boolean
        Get
            Return m_IsFirstRun
        End Get
        Friend Set(ByVal Value As Boolean)
            m_IsFirstRun = Value
        End Set
    End Property
End Class
