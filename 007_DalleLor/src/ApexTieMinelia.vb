<ComClass(ApexTieMinelia.ClassId, ApexTieMinelia.InterfaceId, ApexTieMinelia.EventsId)> _
Public Class ApexTieMinelia
    Inherits ApexTieLanriLor

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "4768AFFF-A96C-408B-9EF1-C3464E3E0ED9"
    Public Const InterfaceId As String = "50742C94-8572-422C-83C2-CB10CBCADE8D"
    Public Const EventsId As String = "ED25B7F5-AA2A-4C84-A93F-3D270218A40C"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        ' COM creation only calls the parameterless constructor, so the manufacturer is fixed here
        ' for every instance.
        MyBase.New(eManufacturerAndType.kMivira)
    End Sub

    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        ' The host uses this name to pick which feature type this rule handles, and the function
        ' always returns True.
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function
End Class
