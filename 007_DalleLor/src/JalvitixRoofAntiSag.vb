' Roof anti-sag rule exposed to COM that reuses RoofAntiSagType1 and only configures it. The
' constructor sets the template and defaults table names, the dialog caption string id, the
' manufacturer name and the version. GetExportData is overridden with an empty body, so neither
' this class nor the base class exports anything for this rule.
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports System.Runtime.InteropServices

<ComClass(JalvitixRoofAntiSag.ClassId, JalvitixRoofAntiSag.InterfaceId, JalvitixRoofAntiSag.EventsId)> _
Public Class JalvitixRoofAntiSag
    Inherits RoofAntiSagType1

    ''' <summary>
    ''' These GUIDs identify the class, its interface and its events to COM; changing them breaks
    ''' existing registrations.
    ''' </summary>
    Public Const ClassId As String = "B7DA39C9-9A4F-4D75-95DC-784B96A56170"
    Public Const InterfaceId As String = "614ACCFF-6B57-43C6-B8EE-62E1FAAD1588"
    Public Const EventsId As String = "704828FC-6044-45A9-B90D-47014DE89FB8"

#Region "constructor"
    Public Sub New()
        MyBase.New()
        TemplateTableName = "UK2_TPT_JalvitixRoofAntiSag"
        DefaultsTableName = "UK2_DFT_JalvitixCRAccessories"
        ' The caption is a GUI string id, not text.
        JointDialogCaption = 83908
        ManufacturerName = "Jalvitix"
        Version = 1
    End Sub
#End Region

#Region "Rule Export Functions"

    ' *********************************************************
    ' Routine:	  GetExportData
    ' 
    ' Description:Used to transfer rule data to the DLL.
    ' *********************************************************
    Public Overrides Sub GetExportData(ByVal pExportFiler As IRuleExportFiler)
        ' *** Override the base class
    End Sub
#End Region

    ''' <summary>
    ''' The name is returned through the ByRef argument, and the function always reports success.
    ''' </summary>
    Public Overloads Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        GetFeatureName = True
        FeatureName = "HSColdRolledJoints"
    End Function

    Public Overloads Overrides Sub InvalidFeature(ByVal reserved As Integer)
    End Sub
End Class
