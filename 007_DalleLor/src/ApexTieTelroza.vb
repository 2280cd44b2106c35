''' <summary>
''' Exposes to COM an ApexTieLanriLor rule built with the kJalvitix manufacturer-and-type value,
''' which gives "HSColdRolledJoints" as its feature name and returns True; the three GUID constants
''' supply the class, interface and events identifiers that the ComClass attribute registers.
''' </summary>
<ComClass(ApexTieTelroza.ClassId, ApexTieTelroza.InterfaceId, ApexTieTelroza.EventsId)> _
Public Class ApexTieTelroza
    Inherits ApexTieLanriLor

    Public Sub New()
        MyBase.New(eManufacturerAndType.kJalvitix)

    End Sub

#Region "COM Registration Function(s)"
    Public Const ClassId As String = "3A182620-5965-4D47-8A93-9F9D0088C8AD"
    Public Const InterfaceId As String = "48CF05B3-31DD-4FB0-8E1A-8326E09829F8"
    Public Const EventsId As String = "523F3016-EF3D-4C1B-BB86-1F8FFF658503"

#End Region

    'Function Overrides
    Overloads Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean

        FeatureName = "HSColdRolledJoints"

        Return True

    End Function

End Class
