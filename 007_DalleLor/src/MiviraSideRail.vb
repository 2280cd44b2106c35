Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary

<ComClass(MiviraSideRail.ClassId, MiviraSideRail.InterfaceId, MiviraSideRail.EventsId)> _
Public NotInheritable Class MiviraSideRail
        Inherits SideRailAntiSagType1

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "6CCCDE08-07A5-4757-84C8-BF49E721DECC"
    Public Const InterfaceId As String = "AF07BFFC-0FCA-44A0-9D77-916024DE2CE2"
    Public Const EventsId As String = "F2F438F0-3478-4825-8F3B-0E589B4768AE"
#End Region

#Region "Constructor"

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters. Otherwise, the class will not be 
    ' registered in the COM registry and cannot be created via CreateObject.
    Sub New()
        MyBase.New()

        ' If a table name changes here, the matching export call in GetExportData must change too.
        TemplateTableName = "UK2_TPT_MiviraSideRailAntiSag"
        DefaultsTableName = "UK2_DFT_MiviraCRAccessories"
        JointDialogCaption = 83900
        ManufacturerName = "Mivira"
        Version = 1
    End Sub
#End Region


    Public Overrides Sub GetExportData(ByVal pExportFiler As AstSTEELAUTOMATIONLib.IRuleExportFiler)
        MyBase.GetExportData(pExportFiler)

        ' These names must match TemplateTableName and DefaultsTableName set in the constructor,
        ' or the export will miss the tables the joint uses.
        pExportFiler.ExportData("UK2_DFT_MiviraCRAccessories", AstSTEELAUTOMATIONLib.eRuleExportDataType.eRuleExportAccessData)
        pExportFiler.ExportData("UK2_TPT_MiviraSideRailAntiSag", AstSTEELAUTOMATIONLib.eRuleExportDataType.eRuleExportAccessData)
        ' Must equal JointDialogCaption so that the dialog caption string is exported with the
        ' joint.
        pExportFiler.ExportData(83900, AstSTEELAUTOMATIONLib.eRuleExportDataType.eRuleExportResourceString)
    End Sub

    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        ' Returns True with this name, so the rule reports the cold-rolled joints feature.
        FeatureName = "HSColdRolledJoints"
        GetFeatureName = True
    End Function

    Public Overrides Sub InvalidFeature(ByVal reserved As Integer)

    End Sub

End Class
