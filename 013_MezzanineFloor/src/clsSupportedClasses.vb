' Defines three COM-visible mezzanine floor variants that differ only in the eMezzanineFloorTypes
' value they hand to MezzFloor. Each passes its type to the base constructor, then sets FloorType
' again in CreateObjects before delegating, so the base class's object creation runs with the
' subclass's own type.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices

#Region " MezzFloorOverSail Class "
''' <summary>
''' ComClass takes the three constants below as the class, interface and events identifiers that COM
''' clients bind to, so they must stay unique and unchanged once registered.
''' </summary>
<ComClass(MezzFloorOverSail.ClassId, MezzFloorOverSail.InterfaceId, MezzFloorOverSail.EventsId)> _
Public Class MezzFloorOverSail
    Inherits MezzFloor

    Public Sub New()
        MyBase.New(eMezzanineFloorTypes.kMezzOverSail)

    End Sub
    Public Overrides Sub CreateObjects()
        ' Setting FloorType again here restores the over-sail type if a caller changed FloorType
        ' after construction, before the base class builds its objects.
        Me.FloorType = eMezzanineFloorTypes.kMezzOverSail
        MyBase.CreateObjects()
    End Sub

#Region " Description "
    Public Const ClassId As String = "1A9DF2D0-13C2-4231-BFE0-ABDC0769C26B"

    'The interface ID
    Public Const InterfaceId As String = "69E34EEE-06BB-45CA-BA8D-808CC156EED9"
    'the Events ID
    Public Const EventsId As String = "BCB225DB-8895-424F-B396-E2918D62E1D5"
#End Region

End Class
#End Region

#Region " MezzFloorInset Class "
<ComClass(MezzFloorInset.ClassId, MezzFloorInset.InterfaceId, MezzFloorInset.EventsId)> _
Public Class MezzFloorInset
    Inherits MezzFloor

    Public Sub New()
        MyBase.New(eMezzanineFloorTypes.kMezzInset)

    End Sub
    Public Overrides Sub CreateObjects()
        Me.FloorType = eMezzanineFloorTypes.kMezzInset
        MyBase.CreateObjects()
    End Sub

#Region " Description "
    ''' <summary>
    ''' Each class has its own distinct set of identifiers, and reusing another class's set would
    ''' make two COM classes collide.
    ''' </summary>
    Public Const ClassId As String = "5395967C-36BC-410F-AAA1-D99B1C1161ED"

    'The interface ID
    Public Const InterfaceId As String = "DA6CBBC9-CF95-4033-AF66-06B6A1505FED"
    'the Events ID
    Public Const EventsId As String = "E523DDD3-2170-447A-9F7B-A4EB46B88093"
#End Region

End Class
#End Region

#Region " MezzFloorDirect Class "
<ComClass(MezzFloorDirect.ClassId, MezzFloorDirect.InterfaceId, MezzFloorDirect.EventsId)> _
Public Class MezzFloorDirect
    Inherits MezzFloor

    Public Sub New()
        MyBase.New(eMezzanineFloorTypes.kMezzDirect)

    End Sub
    Public Overrides Sub CreateObjects()
        Me.FloorType = eMezzanineFloorTypes.kMezzDirect
        MyBase.CreateObjects()
    End Sub

#Region " Description "
    Public Const ClassId As String = "438B4D64-74D8-43BE-A9C2-62497493BD28"

    'The interface ID
    Public Const InterfaceId As String = "11B27222-587B-4B74-8823-F9C18CB45041"
    'the Events ID
    Public Const EventsId As String = "1F58D5FF-E9D1-4592-9F67-80936EF56BF4"
#End Region

End Class
#End Region
