Imports ASBaseLibrary

''' <summary>
''' The Talvedex vertical rail at column rule as TalvedexVRatColumnFixingMethodPage sees it: the
''' fixing settings the page shows and changes. Each value is a joint property saved with the joint.
''' </summary>
Public Class TalvedexVRatColumn
    Inherits VCRAtColumnBase1

    ''' <summary>
    ''' Names the manufacturer before the Talvedex joint properties are added on top of the base
    ''' set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_ManufacturerName = "Talvedex"
        SupplyProperties()
    End Sub

    Protected Overrides Sub SupplyProperties()
        ' The base properties are registered first, then the six fixing settings. Each is
        ' persistent, with empty strings for the method and face, 0 for the three flags and a
        ' Double 0 for the offset.
        MyBase.SupplyProperties()
        With JointProperties
            .Add("VerticalRailatColumnFixingMethod", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("VerticalRailatColumnFixingFace", "", ePersistency.Persistent, 1, Nothing, True, True)
            ' Flags are stored as the integers 0 and 1, which the Boolean properties below
            ' convert.
            .Add("VerticalRailatColumnChangeHanding", 0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("VerticalRailatColumnOffset", 0#, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("VRCCreateOppositeHolesOnColumn", 0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("VRCCreateOppositeHolesOnEavesBeam", 0, ePersistency.Persistent, 1, Nothing, True, True)
        End With
    End Sub

    ''' <summary>
    ''' Each property reads and writes the joint property added under the matching key in
    ''' SupplyProperties, so a key renamed in one place must be renamed in the other.
    ''' </summary>
    Public Property VRatColumnFixingMethod() As String
        Get
            Return Me.Item("VerticalRailatColumnFixingMethod").Value
        End Get
        Set(ByVal value As String)
            Me.Item("VerticalRailatColumnFixingMethod").Value = value
        End Set
    End Property

    Public Property VRatColumnFixingFace() As String
        Get
            Return Me.Item("VerticalRailatColumnFixingFace").Value
        End Get
        Set(ByVal value As String)
            Me.Item("VerticalRailatColumnFixingFace").Value = value
        End Set
    End Property

    Public Property VRatColumnChangeHanding() As Boolean
        Get
            ' Only a stored value of exactly 1 reads as True. A 0 or any other number, such as 2,
            ' reads as False.
            Return Me.Item("VerticalRailatColumnChangeHanding").Value = 1
        End Get
        Set(ByVal value As Boolean)
            ' IIf gives 1 for True and 0 for False, which keeps the stored form the getter
            ' expects.
            Me.Item("VerticalRailatColumnChangeHanding").Value = IIf(value, 1, 0)
        End Set
    End Property

    Public Property VRatColumnOffset() As Double
        Get
            Return Me.Item("VerticalRailatColumnOffset").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("VerticalRailatColumnOffset").Value = value
        End Set
    End Property

    Public Property VRCCreateOppositeHolesOnColumn() As Boolean
        Get
            Return Me.Item("VRCCreateOppositeHolesOnColumn").Value = 1
        End Get
        Set(ByVal value As Boolean)
            Me.Item("VRCCreateOppositeHolesOnColumn").Value = IIf(value, 1, 0)
        End Set
    End Property

    Public Property VRCCreateOppositeHolesOnEavesBeam() As Boolean
        Get
            Return Me.Item("VRCCreateOppositeHolesOnEavesBeam").Value = 1
        End Get
        Set(ByVal value As Boolean)
            Me.Item("VRCCreateOppositeHolesOnEavesBeam").Value = IIf(value, 1, 0)
        End Set
    End Property

End Class
