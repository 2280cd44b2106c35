Option Explicit On
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Friend Class ColdRolledEavesTieTypeA

    ''' <summary>
    ''' Creates the fixing bracket that carries one end of the eaves tie: a cleat of the fixing
    ''' bracket section, set out from the CS origin on the member face along the CS Y axis to the
    ''' tie hole (m_EB_FIXING_CLEAT_HOLE_DISTANCE) plus the tie end distance. When BoltToMember is
    ''' set, one bolt of the tie bolt set fixes the cleat to the member, its grip lengthened by
    ''' MemberThickness; otherwise the strut bolts of the brace pass through the cleat (FBCleat).
    ''' The bolt goes into CreatedObjects; the cleat is returned for the caller to add.
    ''' </summary>
    Friend Shared Function CreateFixingCleat(ByVal BoltsRole As Role, ByVal CleatCS As CS3d, ByVal Member As StraightBeam, ByVal MemberThickness As Single, _
                                             ByVal BoltToMember As Boolean, ByVal BoltsDiameter As Single, ByRef CreatedObjects As AstObjectsArr) As StraightBeam
        Dim CleatStart As New Point3d
        Dim CleatEnd As New Point3d
        CleatStart.setFrom(CleatCS.Origin)
        CleatEnd.setFrom(ConstructionHelpers.ConstructPoint3d(0.0, m_EB_FIXING_CLEAT_HOLE_DISTANCE + m_EAVES_TIE_END_DISTANCE, 0.0))
        CleatEnd.TransformBy(CleatCS.Matrix3d)

        Dim FixingCleat As StraightBeam = m_Joint.CreateStraightBeam(m_FixingBracketTypeNameText, m_FixingBracketSectionName, m_Role_TIE_Bracket, CleatStart, CleatEnd, CleatCS)
        FixingCleat.Material = EavesBraceCleatMaterial
        FixingCleat.Coating = EavesBraceCleatCoating
        FixingCleat.Denotation = EavesBraceCleatName
        FixingCleat.ItemNumber = EavesBraceCleatCommodity

        If BoltToMember Then
            ' The bolt axis (Z) runs along the cleat into the member face.
            Dim BoltCS As New CS3d
            BoltCS.Matrix3d = CleatCS.Matrix3d
            BoltCS.Origin = CleatCS.Origin
            BoltCS.RotateCSAroundX(-Math.PI / 2.0)
            Dim Bolt As Bolt = m_Joint.CreateBoltInfinitMid(BoltsRole, EavesTieBoltsMaterial, EavesTieBoltsType, 0, 0, 1, 1, CType(BoltsDiameter, Double), BoltCS)
            Bolt.BoltSet = EavesTieBoltsAssembly
            Bolt.SetHoleTolerance(2.0, True)
            Dim BoltedParts As AstObjectsArr = m_Joint.CreateObjectsArray
            BoltedParts.Add(Member)
            BoltedParts.Add(FixingCleat)
            Bolt.Connect(BoltedParts)
            Bolt.BindingLengthAddition = MemberThickness
            CreatedObjects.Add(Bolt)
        End If

        Return FixingCleat
    End Function

End Class
