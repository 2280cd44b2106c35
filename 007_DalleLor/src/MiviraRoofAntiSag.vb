Option Strict Off
Option Explicit On
''' <summary>
''' COM-visible variant of RoofAntiSagType1. The constructor only sets the template table, defaults
''' table, caption and manufacturer.
''' </summary>
<ComClass(MiviraRoofAntiSag.ClassId, MiviraRoofAntiSag.InterfaceId, MiviraRoofAntiSag.EventsId)> Public Class MiviraRoofAntiSag
    Inherits RoofAntiSagType1

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "4E4A2F51-1A8A-4FEA-BD4D-9C893EA25601"
    Public Const InterfaceId As String = "1A2E26F2-52A3-43DC-B27C-EDF5A7E69E5D"
    Public Const EventsId As String = "558079AE-6718-468C-9BF6-FC08501A2A42"
#End Region

#Region "Class Constructor"

    Sub New()
        MyBase.New()
        ' These tables set this manufacturer's template and default accessories.
        TemplateTableName = "UK2_TPT_MiviraRoofAntiSag"
        DefaultsTableName = "UK2_DFT_MiviraCRAccessories"

        JointDialogCaption = 83907
        ManufacturerName = "Mivira"
        Version = 1
    End Sub

#End Region

    Public Overrides Sub GetExportData(ByVal pExportFiler As AstSTEELAUTOMATIONLib.IRuleExportFiler)

        MyBase.GetExportData(pExportFiler)

    End Sub

    Public Overloads Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        ' Always reports this feature name and succeeds.
        FeatureName = "HSColdRolledJoints"
        GetFeatureName = True
    End Function

    Public Overloads Overrides Sub InvalidFeature(ByVal reserved As Integer)
    End Sub

End Class
