' Side-rail anti-sag rule exposed to COM that reuses SideRailAntiSagType1 and only configures it.
' The constructor sets the table names, caption string id, manufacturer and version. GetExportData
' adds this class's two tables and caption string to whatever the base class exports.
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports System.Runtime.InteropServices

<ComClass(JalvitixSideRail.ClassId, JalvitixSideRail.InterfaceId, JalvitixSideRail.EventsId)> _
Public NotInheritable Class JalvitixSideRail
    Inherits SideRailAntiSagType1

    ''' <summary>
    ''' These GUIDs identify the class, its interface and its events to COM; changing them breaks
    ''' existing registrations.
    ''' </summary>
    Public Const ClassId As String = "A81EA7D8-E88A-455B-9FDB-4E7E34E035E5"
    Public Const InterfaceId As String = "56823534-F339-46B7-A3EB-6A72E7E98CB5"
    Public Const EventsId As String = "352F6468-4833-4E6F-B8E5-FC1F95537509"

#Region "constructor"
    Public Sub New()
        MyBase.New()
        ' These literals are repeated in GetExportData, so the two must be changed together.
        TemplateTableName = "UK2_TPT_JalvitixSideRailAntiSag"
        DefaultsTableName = "UK2_DFT_JalvitixCRAccessories"
        JointDialogCaption = 83906
        ManufacturerName = "Jalvitix"
        Version = 1
    End Sub
#End Region

#Region "Rule Export Functions"

    ' *********************************************************
    ' Routine:	  GetExportData
    ' 
    ' Description:	Used to transfer rule data to the DLL.
    ' *********************************************************
    Public Overrides Sub GetExportData(ByVal pExportFiler As IRuleExportFiler)

        ' The base export runs first, so its data precedes this class's tables and caption string.
        MyBase.GetExportData(pExportFiler)

        pExportFiler.ExportData("UK2_DFT_JalvitixCRAccessories", eRuleExportDataType.kODBCTable)
        pExportFiler.ExportData("UK2_TPT_JalvitixSideRailAntiSag", eRuleExportDataType.kODBCTable)
        ' This is the same id as JointDialogCaption in the constructor.
        pExportFiler.ExportData(83906, eRuleExportDataType.kGUIString)

    End Sub

#End Region

    Public Overloads Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        GetFeatureName = True
        FeatureName = "HSColdRolledJoints"
    End Function

    Public Overloads Overrides Sub InvalidFeature(ByVal reserved As Integer)
    End Sub
End Class
