' Builds one strut running along the Y axis of a column frame, between the side rail at index
' m_RailCount and either the next side rail or, when IsEavesHanger is set, the eaves beam. The
' method first finds where a line parallel to Y, moved sideways by SettingOut, meets both members.
' It then uses those two points and the section data in m_RailData to place a cleat at the rail
' end, and at the other end either one cleat or a mirrored pair of ridge cleats. After that it
' adds the strut with both ends cut, the hole patterns and the fixing bolts. Every created object
' is appended to m_ResultObjects, and m_LeftStrutEndCleatRole, m_RightStrutEndCleatRole and
' m_PCRRole are overwritten on each call. m_SideRails and m_StrutFixingBolts must hold valid
' entries at m_RailCount, and also at m_RailCount + 1 unless IsEavesHanger is set.
Imports System.Drawing
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Partial Public Class UltraVRatColumn
    Inherits VCRAtColumnBase1

#Region "Methods"

    ''' <summary>
    ''' SettingOut places the strut line along the system X axis, and StrutData supplies the
    ''' section, cleat, gap and bolt dimensions. IsEavesHanger swaps the other member for
    ''' m_EavesBeam and its cleat for two ridge cleats bolted to m_LeftEavesBeam and
    ''' m_RightEavesBeam. Steps run in a fixed order: points, rail-end cleat, other-end cleat(s),
    ''' strut, end cuts, holes, then bolts. The order matters because later steps reuse CleatPt1,
    ''' CleatPt2, BoltsCS, Cleat and cleat1 as left by earlier ones.
    ''' </summary>
    Private Sub CreateUltraVerticalRailPCR(ByVal SettingOut As Double, _
       ByVal StrutData As ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False)

        Dim CurrentBolt As Bolt
        Dim OppositeBolt As Bolt
        Dim Cleat As StraightBeam
        Dim PCR As StraightBeam
        Dim CleatThickness, RailThickness As Double
        Dim roleNotVisible As Role
        Dim BoltsCS As CS3d
        Dim nail As Hole
        Dim Pbcont As Point3dArray
        Dim EavesSplice As StraightBeam
        Dim axisEavesDL As Axis
        Dim pt1EavesDL As Point3d
        Dim intersectEavesDL As Boolean
        Dim railFlangeRailOk, railFlangeOrthoOk As Boolean
        Dim railCleatDL As Double
        Dim bs1 As BeamShortening
        Dim cleat1 As StraightBeam
        Dim cleat2 As StraightBeam
        Dim RailCleatBand As Double
        Dim objarrConnBolt As AstObjectsArr
        Dim NumberOfBolts As Integer
        ' The work frame is a copy of m_SystemCS with its origin moved SettingOut along its own X
        ' axis; for example, SettingOut 500 puts the strut 500 along X. Every local offset below
        ' is expressed in this frame.
        Dim CS As New CS3dClass
        'Aggiungo l'offset
        CS.setFrom(m_SystemCS)
        Dim tmpVector3D As New Vector3dClass
        Dim tmpPoint3D As New Point3dClass
        tmpVector3D.setFrom(CS.XAxis)
        tmpVector3D.Normalize()
        tmpVector3D.Multiply(SettingOut)
        tmpPoint3D.setFrom(CS.Origin)
        tmpPoint3D.Add(tmpVector3D)
        CS.Origin = tmpPoint3D


        'NOTA : Non interseco "x = 0" e non controllo se il braccio arriva al montante, se sporge lo taglia.
        Dim railIntersectionOrtho As New Point3dClass
        Dim railIntersection As New Point3dClass
        ' Rail is the member at the strut's end, and EavesSplice is the member at its start. The
        ' probe origin sits at local Y -999999, far out on the negative Y side, so the line drawn
        ' from it along CS Y can reach both members. For the eaves hanger the probe is raised by
        ' GaugeLine2/2 along Z.
        Dim Rail As StraightBeam = m_SideRails.Item(m_RailCount)
        If IsEavesHanger Then
            EavesSplice = m_EavesBeam
            railIntersectionOrtho.Create(0, -999999, m_RailData.GaugeLine2 / 2)
        Else
            EavesSplice = m_SideRails.Item(m_RailCount + 1)
            railIntersectionOrtho.Create(0, -999999, 0)
        End If
        railIntersectionOrtho.TransformBy(CS.Matrix3d)
        axisEavesDL = New Axis
        axisEavesDL.Direction.setFrom(CS.YAxis)
        axisEavesDL.Origin.setFrom(railIntersectionOrtho)
        intersectEavesDL = False
        pt1EavesDL = New Point3dClass
        ' The hit on Rail becomes railIntersectionOrtho and the hit on the other member becomes
        ' railIntersection. Both lie on one line parallel to CS Y. A miss on either throws
        ' CancelRuleException before anything has been added to m_ResultObjects.
        intersectEavesDL = axisEavesDL.IntersectWithBeam(Rail, pt1EavesDL, 0, True, False)
        If intersectEavesDL = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        railIntersectionOrtho.setFrom(pt1EavesDL)

        intersectEavesDL = axisEavesDL.IntersectWithBeam(EavesSplice, pt1EavesDL, 0, True, False)
        If intersectEavesDL = False Then
            Throw New CancelRuleException("No intersection point was found.")
        End If
        railIntersection.setFrom(pt1EavesDL)

        ' For the eaves hanger, the GaugeLine2/2 lift used for probing is taken back off both
        ' points, so both modes end with the points at the same local Z. For example, GaugeLine2
        ' 60 probes at Z 30, then drops both points by 30.
        If IsEavesHanger Then
            tmpVector3D.setFrom(CS.ZAxis)
            tmpVector3D.Normalize()
            tmpVector3D.Multiply(m_RailData.GaugeLine2 / -2)
            railIntersectionOrtho.Add(tmpVector3D)
            railIntersection.Add(tmpVector3D)
        End If

        ' These two flags steer almost every later offset. For the non-eaves case, each flag ends
        ' True exactly when CheckRailFlange returns False for its member; the eaves hanger always
        ' clears railFlangeOrthoOk. Both checks pass the same arguments: Height - GaugeLine1 -
        ' GaugeLine2/2 - 3, and 3. For example, Height 200, GaugeLine1 50 and GaugeLine2 60 give
        ' 117.
        railFlangeRailOk = False 'richiama false se lo sporto è fuori dal limite flangia.
        railFlangeOrthoOk = True 'richiama true se lo sporto è fuori dal limite flangia.
        If CheckRailFlange(CS, Rail, railIntersection, m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - 3, 3) = False Then 'se è false
            railFlangeRailOk = True
        End If
        If IsEavesHanger = True Then
            railFlangeOrthoOk = False
        End If
        If IsEavesHanger = False Then
            If CheckRailFlange(CS, EavesSplice, railIntersectionOrtho, m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - 3, 3) = True Then 'se è true
                railFlangeOrthoOk = False
            End If
        End If


        Dim isRail1CTypeWithTacke As Boolean = False
        Dim isRail2CTypeWithTacke As Boolean = False

        ' Both thickness lookups depend on m_ManufacturerName. RailCleatBandOrtho receives the
        ' thickness of the other-end member, while RailCleatBand (set below) receives a cleat
        ' thickness from GetRailCleatThickness.
        RailThickness = SideAntiSagBase2.GetRailThickness(Rail, m_ManufacturerName)
        Dim RailCleatBandOrtho As Double = SideAntiSagBase2.GetRailThickness(EavesSplice, m_ManufacturerName)


        ' railIntersectionOrtho moves RailThickness along +Y when railFlangeRailOk is False.
        ' railIntersection moves RailCleatBandOrtho along +Y when railFlangeOrthoOk is True. Later
        ' steps build on these shifts, and the other-end cleat plane takes the RailCleatBandOrtho
        ' shift back off.
        If railFlangeRailOk = False Then
            tmpVector3D.setFrom(CS.YAxis)
            tmpVector3D.Multiply(RailThickness)
            railIntersectionOrtho.Add(tmpVector3D)
        End If
        If railFlangeOrthoOk = True Then
            tmpVector3D.setFrom(CS.YAxis)
            tmpVector3D.Normalize()
            tmpVector3D.Multiply(RailCleatBandOrtho)
            railIntersection.Add(tmpVector3D)
        End If

        ' Cleat thicknesses are looked up only for the RailCleat fixing method. Otherwise
        ' CleatThickness and RailCleatBand keep the zero that Double locals start with, and every
        ' offset below that adds them reduces to the gap terms alone. Each lookup probes at its
        ' intersection point lowered by GaugeLine2/2 and passes the fixing bolt of the matching
        ' rail.
        If (Me.VRatColumnFixingMethod = "RailCleat") Then 'Se ho scelto Cleat Band applico questa formula
            tmpPoint3D.setFrom(railIntersectionOrtho)
            tmpVector3D.setFrom(CS.ZAxis)
            tmpVector3D.Normalize()
            tmpVector3D.Multiply(m_RailData.GaugeLine2 / -2)
            tmpPoint3D.Add(tmpVector3D)
            CleatThickness = GetRailCleatThickness(m_StrutFixingBolts(m_RailCount), tmpPoint3D, isRail1CTypeWithTacke, isRail2CTypeWithTacke, railCleatDL)
            If IsEavesHanger = False Then
                tmpPoint3D.setFrom(railIntersection)
                tmpVector3D.setFrom(CS.ZAxis)
                tmpVector3D.Normalize()
                tmpVector3D.Multiply(m_RailData.GaugeLine2 / -2)
                tmpPoint3D.Add(tmpVector3D)
                RailCleatBand = GetRailCleatThickness(m_StrutFixingBolts(m_RailCount + 1), tmpPoint3D, isRail1CTypeWithTacke, isRail2CTypeWithTacke, railCleatDL)
            End If
        End If

        'assume the cleat will be oriented (on the model space) with the Boltfix on the same side of the base point
        'Sistema il bullone sull'altra trave. Ok
        Dim CleatPt1 As New Point3dClass
        Dim CleatPt2 As New Point3dClass
        ' The rail-end cleat starts at the Rail hit, is stepped out by RailThickness when
        ' railFlangeRailOk is set, and is raised along Z by GaugeLine2/2 - BoltCSRotation. For
        ' example, GaugeLine2 60 with BoltCSRotation 10 raises it by 20.
        CleatPt1.setFrom(railIntersectionOrtho)  'Partenza del CleatLength. Ok
        If railFlangeRailOk = True Then
            tmpVector3D.setFrom(CS.YAxis)
            tmpVector3D.Normalize()
            tmpVector3D.Multiply(RailThickness)
            CleatPt1.Add(tmpVector3D)
        End If
        tmpVector3D.setFrom(CS.XAxis)
        tmpVector3D.Normalize()
        tmpVector3D.Multiply(StrutData.Cleat.Offset)
        tmpVector3D.setFrom(CS.ZAxis)
        tmpVector3D.Normalize()
        tmpVector3D.Multiply(m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
        CleatPt1.Add(tmpVector3D)
        ' CleatPt2 lies Cleat.Lenght further along Z, so the cleat axis runs along Z. With Lenght
        ' 100, the example above spans local Z 20 to 120 from the intersection level.
        CleatPt2.setFrom(CleatPt1)
        tmpVector3D.setFrom(CS.ZAxis)
        tmpVector3D.Normalize()
        tmpVector3D.Multiply(StrutData.Cleat.Lenght)
        CleatPt2.Add(tmpVector3D)

        ' BoltsCS starts as the cleat frame, a quarter turn about Y from the work frame. It is
        ' re-seeded from CS before almost every later use, because each step leaves it translated
        ' and rotated.
        BoltsCS = New CS3dClass
        BoltsCS.setFrom(CS)
        BoltsCS.RotateCSAroundY(System.Math.PI / 2)
        Dim bolt1 As New Point3dClass
        Dim bolt2 As New Point3dClass
        Dim bolt3 As New Point3dClass
        Dim bolt4 As New Point3dClass
        Pbcont = New Point3dArrayClass
        ' Role names append a tag and the rail index as text; for example, m_RailCount 3 gives
        ' EndCleatModelRoleName followed by #73 and #83. The roles for the other-end cleats later
        ' append the index twice (#733, #833), so the cleats at the two ends get different role
        ' names.
        roleNotVisible = ConstructionHelpers.ConstructRole("Not_Visible", 212, False)
        m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#7" & m_RailCount, 203, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_LeftStrutEndCleatRole)
        m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#8" & m_RailCount, 203, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_RightStrutEndCleatRole)

        Dim Direction As Boolean = False

        ' When railFlangeRailOk is set, the rail-end cleat is a dropped cleat, and non-C sections
        ' are pushed a further CleatThickness along +Y. In the other branch a standard
        ' StrutData.Cleat is used and only C sections get that push. VRatColumnChangeHanding picks
        ' only which of the two roles the cleat carries.
        If railFlangeRailOk = True Then
            If Direction = True Then

            Else
                If IsCSection = False Then
                    tmpVector3D.setFrom(CS.YAxis)
                    tmpVector3D.Normalize()
                    tmpVector3D.Multiply(CleatThickness)
                    CleatPt1.Add(tmpVector3D)
                    CleatPt2.Add(tmpVector3D)
                End If
                If Me.VRatColumnChangeHanding Then
                    Cleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, _
                        StrutData.DroppedCleatSectionName, Me.m_RightStrutEndCleatRole, _
                            CleatPt1, CleatPt2, BoltsCS)
                Else
                    Cleat = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, _
                            StrutData.DroppedCleatSectionName, Me.m_LeftStrutEndCleatRole, _
                        CleatPt1, CleatPt2, BoltsCS)
                End If

            End If

            ' The notch frame for the dropped cleat starts at the Rail hit. It steps out by
            ' RailThickness plus CleatThickness for non-C sections, or RailThickness alone for C
            ' sections. It rises by GaugeLine2/2 - BoltCSRotation + Cleat.Lenght, which is the
            ' CleatPt2 level, and then takes the same quarter turn about Y as the cleat frame.
            BoltsCS.setFrom(CS)
            BoltsCS.Origin = railIntersectionOrtho
            If (Not IsCSection = True) Then
                tmpVector3D.Create(0, RailThickness + CleatThickness, m_RailData.GaugeLine2 / 2 - _
                    StrutData.BoltCSRotation + StrutData.Cleat.Lenght)
            Else
                tmpVector3D.Create(0, RailThickness, m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation + _
                    StrutData.Cleat.Lenght)
            End If
            BoltsCS.TranslateCS(tmpVector3D)
            BoltsCS.RotateCSAroundY(System.Math.PI / 2)

            ' The four corners form a rectangle (Cleat.Lenght - 38) long and 13 wide in the notch
            ' frame; for example, Lenght 100 gives a 62 by 13 cut.
            bolt1.Create(0, 0, 0)
            bolt2.Create(StrutData.Cleat.Lenght - 38, 0, 0)
            bolt3.Create(StrutData.Cleat.Lenght - 38, 13, 0)
            bolt4.Create(0, 13, 0)
            'Sistema bolt dopo TralciatoRight
            bolt1.TransformBy(BoltsCS.Matrix3d)
            bolt2.TransformBy(BoltsCS.Matrix3d)
            bolt3.TransformBy(BoltsCS.Matrix3d)
            bolt4.TransformBy(BoltsCS.Matrix3d)

            Pbcont = New Point3dArrayClass
            Pbcont.Add(bolt1)
            Pbcont.Add(bolt2)
            Pbcont.Add(bolt3)
            Pbcont.Add(bolt4)
            ' The corners are moved into model space and cut from the cleat's start end with the
            ' invisible role, using BoltsCS Z as the cut direction. The notch object is stored
            ' with the results like any created part.
            Dim tra As BeamContourNotch = Cleat.addBeamContourNotch(roleNotVisible, eBeamEnd.eBEP_Start, _
                        Pbcont, BoltsCS.ZAxis)
            m_ResultObjects.Add(tra)
        Else
            If IsCSection = True Then
                tmpVector3D.setFrom(CS.YAxis)
                tmpVector3D.Normalize()
                tmpVector3D.Multiply(CleatThickness)
                CleatPt1.Add(tmpVector3D)
                CleatPt2.Add(tmpVector3D)
            End If
            If Me.VRatColumnChangeHanding Then
                Cleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, _
                    StrutData.Cleat.SectionName, Me.m_RightStrutEndCleatRole, _
                        CleatPt1, CleatPt2, BoltsCS)
            Else
                Cleat = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, _
                        StrutData.Cleat.SectionName, Me.m_LeftStrutEndCleatRole, _
                    CleatPt1, CleatPt2, BoltsCS)
            End If
        End If
        ' Every plate cleat gets these attributes from the EndCleat properties. ItemNumber is
        ' written only when EndCleatCommodity is not empty, so otherwise the part keeps its own
        ' value.
        Cleat.SetBeamRefAxis(eProfRefAxis.eRefAxis_Web)
        Cleat.Material = EndCleatMaterial
        Cleat.Coating = EndCleatCoating
        Cleat.Denotation = EndCleatName
        Cleat.Note = EndCleatOthers
        If (Not Me.EndCleatCommodity = "") Then
            Cleat.ItemNumber = Me.EndCleatCommodity
        End If
        m_ResultObjects.Add(Cleat)

        'First PCR
        Dim Plane1 As New planeClass
        ' The other-end cleat copies the rail-end cleat's Z span. Both end points are projected
        ' onto a plane normal to Y through railIntersection. That plane has the RailCleatBandOrtho
        ' shift removed when railFlangeOrthoOk added it, so the copy sits at the other member's
        ' hit along Y.
        tmpPoint3D.setFrom(railIntersection)
        If railFlangeOrthoOk = True Then
            tmpVector3D.setFrom(CS.YAxis)
            tmpVector3D.Normalize()
            tmpVector3D.Multiply(-RailCleatBandOrtho)
            tmpPoint3D.Add(tmpVector3D)
        End If
        Plane1.CreateFromPointAndNormal(tmpPoint3D, CS.YAxis)
        CleatPt1.orthoProject(Plane1)
        CleatPt2.orthoProject(Plane1)

        BoltsCS.setFrom(CS)
        ' These are fresh roles for the other-end cleats; from here on the role fields hold these
        ' values, not the rail-end roles.
        m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#7" & m_RailCount & m_RailCount, 203, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_LeftStrutEndCleatRole)
        m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(EndCleatModelRoleName & "#8" & m_RailCount & m_RailCount, 203, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_RightStrutEndCleatRole)

        ' In the eaves case, two 60-long ridge cleats replace the single other-end cleat. Their
        ' frame starts at railIntersection, moves -Cleat.Offset along X, rises Height - GaugeLine1
        ' - GaugeLine2/2 - EavesBeamGaugeLine3 + 30, and is then turned about Y and X. With Height
        ' 200, GaugeLine1 50, GaugeLine2 60, EavesBeamGaugeLine3 40 and Offset 40, cleat2 starts
        ' at X -40, Z 110 and runs down 60 to Z 50.
        If IsEavesHanger Then
            BoltsCS.setFrom(CS)
            BoltsCS.Origin = railIntersection
            tmpVector3D.Create(-StrutData.Cleat.Offset, 0, m_RailData.Height - m_RailData.GaugeLine1 - _
                m_RailData.GaugeLine2 / 2 - m_EavesBraceData.EavesBeamGaugeLine3 + 30)
            BoltsCS.TranslateCS(tmpVector3D)
            BoltsCS.RotateCSAroundY(System.Math.PI / 2)
            BoltsCS.RotateCSAroundX(System.Math.PI / 2)
            CleatPt1.setFrom(BoltsCS.Origin)
            tmpVector3D.setFrom(CS.ZAxis)
            tmpVector3D.Normalize()
            tmpVector3D.Multiply(-60)
            CleatPt2.setFrom(CleatPt1)
            CleatPt2.Add(tmpVector3D)
            cleat2 = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, _
                StrutData.RidgeCleatSectionName, Me.m_LeftStrutEndCleatRole, _
                CleatPt1, CleatPt2, BoltsCS)
            cleat2.SetBeamRefAxis(eProfRefAxis.eRefAxis_UpperLeft)
            cleat2.Material = EndCleatMaterial
            cleat2.Coating = EndCleatCoating
            cleat2.Denotation = EndCleatName
            cleat2.Note = EndCleatOthers
            If Not Me.EndCleatCommodity = "" Then
                cleat2.ItemNumber = Me.EndCleatCommodity
            End If
            m_ResultObjects.Add(cleat2)
            ' cleat1 is cleat2 shifted 2 × Cleat.Offset along X, which is X +40 in the example. It
            ' is built with its ends swapped, giving a pair placed symmetrically either side of
            ' the strut line.
            tmpVector3D.setFrom(CS.XAxis)
            tmpVector3D.Normalize()
            tmpVector3D.Multiply(StrutData.Cleat.Offset * 2)
            CleatPt1.Add(tmpVector3D)
            CleatPt2.Add(tmpVector3D)
            cleat1 = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, _
                StrutData.RidgeCleatSectionName, Me.m_RightStrutEndCleatRole, _
                CleatPt2, CleatPt1, BoltsCS)
            cleat1.SetBeamRefAxis(eProfRefAxis.eRefAxis_UpperLeft)
            cleat1.Material = EndCleatMaterial
            cleat1.Coating = EndCleatCoating
            cleat1.Denotation = EndCleatName
            cleat1.Note = EndCleatOthers
            If Not Me.EndCleatCommodity = "" Then
                cleat1.ItemNumber = Me.EndCleatCommodity
            End If
            m_ResultObjects.Add(cleat1)
        Else
            ' The non-eaves other-end cleat follows the same choice as at the rail end, but along
            ' -Y. When railFlangeOrthoOk is set, a dropped cleat is used and non-C sections step
            ' back by RailCleatBand; otherwise a standard cleat is used and only C sections step
            ' back. Both branches build the cleat from CleatPt2 to CleatPt1, the reverse of the
            ' rail-end cleat.
            If railFlangeOrthoOk = True Then
                Dim DirectionOrtho As Boolean = False
                If DirectionOrtho = True Then
                Else
                    If IsCSection = False Then
                        tmpVector3D.setFrom(CS.YAxis)
                        tmpVector3D.Normalize()
                        tmpVector3D.Multiply(-RailCleatBand)
                        CleatPt1.Add(tmpVector3D)
                        CleatPt2.Add(tmpVector3D)
                    End If
                    If Me.VRatColumnChangeHanding Then
                        cleat1 = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, _
                            StrutData.DroppedCleatSectionName, Me.m_RightStrutEndCleatRole, _
                                CleatPt2, CleatPt1, BoltsCS)
                    Else
                        cleat1 = ThisJoint.CreateStraightBeam(StrutData.DroppedCleatClassName, _
                                StrutData.DroppedCleatSectionName, Me.m_LeftStrutEndCleatRole, _
                            CleatPt2, CleatPt1, BoltsCS)
                    End If

                End If
                ' This notch frame starts at railIntersection and moves back along -Y by
                ' RailCleatBandOrtho, plus RailCleatBand for non-C sections. It rises to the
                ' CleatPt2 level, and its corner rectangle uses -13 across so the cut falls on the
                ' -Y side.
                BoltsCS.setFrom(CS)
                BoltsCS.Origin = railIntersection
                If IsCSection Then
                    tmpVector3D.Create(0, -RailCleatBandOrtho, StrutData.Cleat.Lenght + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                Else
                    tmpVector3D.Create(0, -RailCleatBand - RailCleatBandOrtho, StrutData.Cleat.Lenght + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                End If
                BoltsCS.TranslateCS(tmpVector3D)
                BoltsCS.RotateCSAroundY(System.Math.PI / 2)

                bolt1.Create(0, 0, 0)
                bolt2.Create(StrutData.Cleat.Lenght - 38, 0, 0)
                bolt3.Create(StrutData.Cleat.Lenght - 38, -13, 0)
                bolt4.Create(0, -13, 0)
                'Sistema bolt dopo TralciatoRight
                bolt1.TransformBy(BoltsCS.Matrix3d)
                bolt2.TransformBy(BoltsCS.Matrix3d)
                bolt3.TransformBy(BoltsCS.Matrix3d)
                bolt4.TransformBy(BoltsCS.Matrix3d)

                Pbcont = New Point3dArrayClass
                Pbcont.Add(bolt1)
                Pbcont.Add(bolt2)
                Pbcont.Add(bolt3)
                Pbcont.Add(bolt4)
                Dim tra As BeamContourNotch = cleat1.addBeamContourNotch(roleNotVisible, eBeamEnd.eBEP_Start, _
                            Pbcont, BoltsCS.ZAxis)
                m_ResultObjects.Add(tra)

            Else
                If IsCSection = True Then
                    tmpVector3D.setFrom(CS.YAxis)
                    tmpVector3D.Normalize()
                    tmpVector3D.Multiply(-RailCleatBand)
                    CleatPt1.Add(tmpVector3D)
                    CleatPt2.Add(tmpVector3D)
                End If
                If Me.VRatColumnChangeHanding Then
                    cleat1 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, _
                        StrutData.Cleat.SectionName, Me.m_RightStrutEndCleatRole, _
                            CleatPt2, CleatPt1, BoltsCS)
                Else
                    cleat1 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, _
                            StrutData.Cleat.SectionName, Me.m_LeftStrutEndCleatRole, _
                        CleatPt2, CleatPt1, BoltsCS)
                End If
            End If
            ' Only the single non-eaves cleat is set up here; the ridge cleats already received
            ' the UpperLeft reference axis and their attributes when they were built.
            cleat1.SetBeamRefAxis(eProfRefAxis.eRefAxis_Web)
            cleat1.Material = EndCleatMaterial
            cleat1.Coating = EndCleatCoating
            cleat1.Denotation = EndCleatName
            cleat1.Note = EndCleatOthers
            If (Not Me.EndCleatCommodity = "") Then
                cleat1.ItemNumber = Me.EndCleatCommodity
            End If
            m_ResultObjects.Add(cleat1)
        End If
        ' The strut line runs from the Rail hit to the other-end hit, with both points lifted
        ' along Z by Height - GaugeLine1 - GaugeLine2/2; for example, 200 - 50 - 30 gives 120.
        ' Both points keep any +Y shifts applied earlier.
        CleatPt1.setFrom(railIntersectionOrtho)
        CleatPt2.setFrom(railIntersection)

        tmpVector3D.setFrom(CS.ZAxis)
        tmpVector3D.Normalize()
        tmpVector3D.Multiply(m_RailData.Height - m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2)
        CleatPt1.Add(tmpVector3D)
        CleatPt2.Add(tmpVector3D)

        ' The strut profile frame is the work frame turned a quarter turn about Z, then a quarter
        ' turn back about X.
        BoltsCS.setFrom(CS)
        BoltsCS.RotateCSAroundZ(System.Math.PI / 2)
        BoltsCS.RotateCSAroundX(-Math.PI / 2)

        ' The strut starts at the other-end point and ends at the Rail point. The cuts below rely
        ' on that order: the end is cut with a +Y offset and the start with a -Y offset. The strut
        ' is the main part of its assembly, using PCRPrefix and LotOrPhase.
        m_PCRRole = ConstructionHelpers.ConstructRole(PCRModelRoleName & "#4" & m_RailCount, 203, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_PCRRole)
        PCR = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, _
                m_PCRRole, CleatPt2, CleatPt1, BoltsCS)
        PCR.SetBeamRefAxis(eProfRefAxis.eRefAxis_Web)
        PCR.Material = PCRMaterial
        PCR.Coating = PCRCoating
        PCR.Denotation = PCRName
        PCR.Note = PCROthers
        If (Not Me.PCRCommodity = "") Then
            PCR.ItemNumber = Me.PCRCommodity
        End If
        PCR.IsMainPart = True
        PCR.MainPartPrefix = PCRPrefix
        PCR.Assembly = LotOrPhase
        m_ResultObjects.Add(PCR)

        'PCR end start
        tmpVector3D.setFrom(CS.YAxis)
        tmpVector3D.Normalize()

        ' The end-shortening plane is pushed past the Rail face. With RailThickness 2,
        ' CleatThickness 3, EndGap 5 and CSRotation 4 on a non-C section that is 2 + 3 + 5 + 4 = 14.
        If railFlangeRailOk = True Then
            If (Me.IsCSection) Then
                tmpVector3D.Multiply(RailThickness + StrutData.EndGap + StrutData.CSRotation)
            Else
                tmpVector3D.Multiply(RailThickness + CleatThickness + StrutData.EndGap + StrutData.CSRotation)
            End If
        Else
            ' Without railFlangeRailOk, the end cut stands off by two gaps, plus CleatThickness
            ' for C sections. For example, EndGap 5 and CleatThickness 3 give 13 for a C section
            ' and 10 otherwise.
            If Me.IsCSection Then
                tmpVector3D.Multiply(CleatThickness + StrutData.EndGap * 2)
            Else
                tmpVector3D.Multiply(StrutData.EndGap * 2)
            End If
        End If
        ' The cut plane passes through the strut's end point pushed along +Y by that amount, with
        ' its normal along Y, and addBeamShortening cuts the end at that plane.
        tmpPoint3D.setFrom(PCR.EndPoint)
        tmpPoint3D.Add(tmpVector3D)
        Plane1.CreateFromPointAndNormal(tmpPoint3D, CS.YAxis)
        bs1 = PCR.addBeamShortening(eBeamEnd.eBEP_End, Plane1)
        m_ResultObjects.Add(bs1)

        ' The start cut uses -Y offsets. It is -Cleat.Rotation for the eaves hanger, or the sum of
        ' the other-end thicknesses, EndGap and CSRotation when railFlangeOrthoOk is set. For
        ' example, RailCleatBandOrtho 2, RailCleatBand 3, EndGap 5 and CSRotation 4 on a non-C
        ' section give -(2 + 3 + 5 + 4) = -14.
        tmpVector3D.setFrom(CS.YAxis)
        tmpVector3D.Normalize()
        If IsEavesHanger Then
            tmpVector3D.Multiply(-StrutData.Cleat.Rotation)
        Else
            If railFlangeOrthoOk = True Then
                If Me.IsCSection Then
                    tmpVector3D.Multiply((RailCleatBandOrtho + StrutData.EndGap + StrutData.CSRotation) * -1)
                Else
                    tmpVector3D.Multiply((RailCleatBandOrtho + RailCleatBand + StrutData.EndGap + StrutData.CSRotation) * -1)
                End If
            Else
                If Me.IsCSection Then
                    ' Here the factor works out to -(RailCleatBand + 2 × EndGap); for example,
                    ' RailCleatBand 3 and EndGap 5 give -13, matching the C-section case at the
                    ' rail end.
                    tmpVector3D.Multiply(-RailCleatBand + StrutData.EndGap * 2 * -1)
                Else
                    tmpVector3D.Multiply(StrutData.EndGap * 2 * -1)
                End If
            End If
        End If
        tmpPoint3D.setFrom(PCR.StartPoint)
        tmpPoint3D.Add(tmpVector3D)
        Plane1.CreateFromPointAndNormal(tmpPoint3D, CS.YAxis)
        bs1 = PCR.addBeamShortening(eBeamEnd.eBEP_Beg, Plane1)
        m_ResultObjects.Add(bs1)

        'PCR nails
        objarrConnBolt = ThisJoint.CreateObjectsArray
        NumberOfBolts = CInt(StrutData.NumberOfBolts_Y)

        ' rail bolt
        BoltsCS.setFrom(CS)
        ' The hole frame sits at the Rail hit, raised GaugeLine2/2 along Z and turned about X.
        ' Holes go into the rail-end cleat only when both the left and right fixing bolts of rail
        ' m_RailCount exist.
        tmpVector3D.setFrom(CS.ZAxis)
        tmpVector3D.Normalize()
        tmpVector3D.Multiply(m_RailData.GaugeLine2 / 2)
        tmpPoint3D.setFrom(railIntersectionOrtho)
        tmpPoint3D.Add(tmpVector3D)
        BoltsCS.Origin = tmpPoint3D
        BoltsCS.RotateCSAroundX(System.Math.PI / 2)
        tmpPoint3D.setFrom(BoltsCS.Origin)
        tmpPoint3D.TransformBy(m_SystemCS.Matrix3d.Inverse)
        If (Not Me.m_StrutFixingBoltsLeft(m_RailCount) Is Nothing) Then
            If (Not Me.m_StrutFixingBoltsRight(m_RailCount) Is Nothing) Then
                roleNotVisible = ConstructionHelpers.ConstructRole("Not_Visible", 1001, False)

                ' The hole diameter is BoltDiameter + 2 (for example, 12 gives 14), the same
                ' clearance as the tolerance of 2 set on the bolts below. The arranger takes pitch
                ' HolesPitch_X with counts 2 and 1, measured from the cleat's start end.
                nail = Cleat.CreateHolePattern(roleNotVisible, eHoleType.eHLT_Circular, ePatternArranger.eHPA_Rectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBEP_Start, BoltsCS)
                nail.SetRectangularArrangerInfo(StrutData.HolesPitch_X, 0, 2, 1)
                m_ResultObjects.Add(nail)
            End If
        End If


        ' The other-end cleat gets the same pattern, keyed on the fixing bolts of rail m_RailCount
        ' + 1. The eaves hanger has no such rail, and its ridge cleats get slotted holes further
        ' down.
        If Not IsEavesHanger Then
            BoltsCS.setFrom(CS)
            tmpVector3D.setFrom(CS.ZAxis)
            tmpVector3D.Normalize()
            tmpVector3D.Multiply(m_RailData.GaugeLine2 / 2)
            tmpPoint3D.setFrom(railIntersection)
            tmpPoint3D.Add(tmpVector3D)
            BoltsCS.Origin = tmpPoint3D
            NumberOfBolts = CInt(StrutData.NumberOfBolts_Y)
            BoltsCS.RotateCSAroundX(System.Math.PI / 2)
            If (Not Me.m_StrutFixingBoltsLeft(m_RailCount + 1) Is Nothing) Then
                If (Not Me.m_StrutFixingBoltsRight(m_RailCount + 1) Is Nothing) Then
                    roleNotVisible = ConstructionHelpers.ConstructRole("Not_Visible", 1001, False)

                    nail = cleat1.CreateHolePattern(roleNotVisible, eHoleType.eHLT_Circular, ePatternArranger.eHPA_Rectangular, StrutData.BoltDiameter + 2, eBeamEnd.eBEP_Start, BoltsCS)
                    nail.SetRectangularArrangerInfo(StrutData.HolesPitch_X, 0, 2, 1)
                    m_ResultObjects.Add(nail)
                End If
            End If
        End If

        'FIXING BOLTS
        BoltsCS.setFrom(CS)
        BoltsCS.Origin = railIntersectionOrtho

        ' The rail-end fixing bolt frame uses X -Cleat.Offset and Z Cleat.CSRotation +
        ' GaugeLine2/2 - BoltCSRotation. Its Y is the end-cut offset above plus Cleat.Rotation, so
        ' in each of the four cases the bolt sits Cleat.Rotation beyond the strut's cut end. For
        ' example, the end-cut total of 14 with Rotation 6 gives 20.
        If railFlangeRailOk = True Then
            If (Me.IsCSection) Then
                tmpVector3D.Create(-StrutData.Cleat.Offset, RailThickness + StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
            Else
                tmpVector3D.Create(-StrutData.Cleat.Offset, RailThickness + CleatThickness + StrutData.CSRotation + StrutData.EndGap + StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
            End If
        Else
            If Me.IsCSection Then
                tmpVector3D.Create(-StrutData.Cleat.Offset, CleatThickness + StrutData.EndGap * 2 + StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
            Else
                tmpVector3D.Create(-StrutData.Cleat.Offset, StrutData.EndGap * 2 + StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
            End If
        End If

        BoltsCS.TranslateCS(tmpVector3D)
        BoltsCS.RotateCSAroundY(-System.Math.PI / 2)

        ' The arguments 0, 0, 1, 1 make a single bolt joining the rail-end cleat to the strut.
        ' Both its AssemblyLocation and its Connect call follow FactoryAssembledVRCleats, and its
        ' hole tolerance of 2 matches the hole patterns above.
        CurrentBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, _
                                        0, 0, 1, 1, StrutData.BoltDiameter, BoltsCS)
        If Me.FactoryAssembledVRCleats Then
            CurrentBolt.AssemblyLocation = eAssembleLocation.eAL_Factory
        Else
            CurrentBolt.AssemblyLocation = eAssembleLocation.eAL_Site
        End If
        CurrentBolt.BoltSet = BoltsAssembly
        CurrentBolt.SetHoleTolerance(2, True)
        objarrConnBolt = ThisJoint.CreateObjectsArray
        objarrConnBolt.Add(Cleat)
        objarrConnBolt.Add(PCR)
        If FactoryAssembledVRCleats Then
            CurrentBolt.Connect(objarrConnBolt, eAssembleLocation.eAL_Factory)
        Else
            CurrentBolt.Connect(objarrConnBolt, eAssembleLocation.eAL_Site)
        End If
        m_ResultObjects.Add(CurrentBolt)

        ' The second bolt moves -2 × Cleat.Offset along the turned frame's Z, which after the -90°
        ' turn about Y maps to +X. This takes it from X -Offset to +Offset, so with Offset 40 the
        ' bolts are 80 apart, either side of the strut line. The frame is then given a half turn
        ' about Y.
        tmpVector3D.Create(0, 0, StrutData.Cleat.Offset * -2)
        BoltsCS.TranslateCS(tmpVector3D)
        BoltsCS.RotateCSAroundY(System.Math.PI)
        OppositeBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, _
                                        0, 0, 1, 1, StrutData.BoltDiameter, BoltsCS)
        If Me.FactoryAssembledVRCleats Then
            OppositeBolt.AssemblyLocation = eAssembleLocation.eAL_Factory
        Else
            OppositeBolt.AssemblyLocation = eAssembleLocation.eAL_Site
        End If
        OppositeBolt.BoltSet = BoltsAssembly
        OppositeBolt.SetHoleTolerance(2, True)
        objarrConnBolt = ThisJoint.CreateObjectsArray
        objarrConnBolt.Add(Cleat)
        objarrConnBolt.Add(PCR)
        If FactoryAssembledVRCleats Then
            OppositeBolt.Connect(objarrConnBolt, eAssembleLocation.eAL_Factory)
        Else
            OppositeBolt.Connect(objarrConnBolt, eAssembleLocation.eAL_Site)
        End If
        m_ResultObjects.Add(OppositeBolt)

        ' The eaves-beam bolts start at railIntersection and move X -(Offset + 28 + 25). They sit
        ' at the ridge cleats' mid height, since the cleats reach 30 above and below this level.
        ' The arguments 50, 0, 2, 1 give counts 2 and 1 with 50 spacing. This group ties cleat2 to
        ' m_LeftEavesBeam and is always assembled on site.
        If IsEavesHanger Then
            BoltsCS.setFrom(CS)
            BoltsCS.Origin = railIntersection

            tmpVector3D.Create(-StrutData.Cleat.Offset - 28 - 25, 0, m_RailData.Height - _
                m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - m_EavesBraceData.EavesBeamGaugeLine3)

            BoltsCS.TranslateCS(tmpVector3D)
            BoltsCS.RotateCSAroundX(-System.Math.PI / 2)
            CurrentBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, _
                                            50, 0, 2, 1, StrutData.BoltDiameter, BoltsCS)

            CurrentBolt.AssemblyLocation = eAssembleLocation.eAL_Site
            CurrentBolt.BoltSet = BoltsAssembly
            CurrentBolt.SetHoleTolerance(2, True)
            Dim objarrConn As AstObjectsArr
            objarrConn = ThisJoint.CreateObjectsArray
            objarrConn.Add(cleat2)
            objarrConn.Add(Me.m_LeftEavesBeam)
            CurrentBolt.Connect(objarrConn, eAssembleLocation.eAL_Site)
            m_ResultObjects.Add(CurrentBolt)

            ' The mirrored group moves 2 × (Offset + 28 + 25) along X; with Offset 40 that is 186,
            ' taking it from X -93 to +93. This group ties cleat1 to m_RightEavesBeam.
            tmpVector3D.Create((StrutData.Cleat.Offset + 28 + 25) * 2, 0, 0)
            BoltsCS.TranslateCS(tmpVector3D)
            OppositeBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, _
                                            50, 0, 2, 1, StrutData.BoltDiameter, BoltsCS)

            OppositeBolt.AssemblyLocation = eAssembleLocation.eAL_Site
            OppositeBolt.BoltSet = BoltsAssembly
            OppositeBolt.SetHoleTolerance(2, True)
            objarrConn = ThisJoint.CreateObjectsArray
            objarrConn.Add(cleat1)
            objarrConn.Add(Me.m_RightEavesBeam)
            OppositeBolt.Connect(objarrConn, eAssembleLocation.eAL_Site)
            m_ResultObjects.Add(OppositeBolt)

            '____________________________________________________________________
            'BULLONI RAIL TOP
            BoltsCS.setFrom(CS)
            BoltsCS.Origin = railIntersection
            ' The ridge cleats are joined to the strut with one bolt each, at X -Offset and Y -60
            ' from railIntersection, at the same height as the eaves-beam bolts. These bolts are
            ' factory assembled whatever FactoryAssembledVRCleats says.
            tmpVector3D.Create(-StrutData.Cleat.Offset, -60, m_RailData.Height - _
                m_RailData.GaugeLine1 - m_RailData.GaugeLine2 / 2 - m_EavesBraceData.EavesBeamGaugeLine3)

            BoltsCS.TranslateCS(tmpVector3D)
            BoltsCS.RotateCSAroundY(-System.Math.PI / 2)
            Dim serieForo As BoltHoleDefinition
            'Allungo Foro Trave Box
            Dim bulloneOpposto As Bolt
            CurrentBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, _
                                            0, 0, 1, 1, StrutData.BoltDiameter, BoltsCS)
            CurrentBolt.AssemblyLocation = eAssembleLocation.eAL_Factory
            CurrentBolt.BoltSet = BoltsAssembly
            CurrentBolt.SetHoleTolerance(2, True)
            objarrConn = ThisJoint.CreateObjectsArray
            objarrConn.Add(cleat2)
            objarrConn.Add(PCR)
            CurrentBolt.Connect(objarrConn, eAssembleLocation.eAL_Factory)
            m_ResultObjects.Add(CurrentBolt)

            ' The quarter turn is undone so the 2 × Offset shift runs along X, putting
            ' bulloneOpposto at X +Offset on cleat1. The frame then turns a quarter turn the other
            ' way, so it faces opposite to CurrentBolt's frame.
            BoltsCS.RotateCSAroundY(System.Math.PI / 2)
            tmpVector3D.Create(StrutData.Cleat.Offset * 2, 0, 0)
            BoltsCS.TranslateCS(tmpVector3D)
            BoltsCS.RotateCSAroundY(System.Math.PI / 2)
            bulloneOpposto = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, _
                                            0, 0, 1, 1, StrutData.BoltDiameter, BoltsCS)
            bulloneOpposto.AssemblyLocation = eAssembleLocation.eAL_Factory
            bulloneOpposto.BoltSet = BoltsAssembly
            bulloneOpposto.SetHoleTolerance(2, True)
            objarrConn = ThisJoint.CreateObjectsArray
            objarrConn.Add(cleat1)
            objarrConn.Add(PCR)
            bulloneOpposto.Connect(objarrConn, eAssembleLocation.eAL_Factory)
            m_ResultObjects.Add(bulloneOpposto)

            'Allungo Foro Trave Cleat
            serieForo = ThisJoint.CreateBoltHoleParameter
            serieForo.HoleType = eHoleType.eHLT_Slotted
            serieForo.HoleDirection = eAxisDirection.eHDA_PlusX
            ' Both ridge cleats get a slotted hole along +X, 60 + BoltDiameter + 2 long (74 for a
            ' 12 bolt). ChangeHole applies it only to the cleat that each bolt passes through.
            serieForo.HoleSlotLength = 60 + StrutData.BoltDiameter + 2
            CurrentBolt.ChangeHole(cleat2, serieForo)
            bulloneOpposto.ChangeHole(cleat1, serieForo)
        Else
            ' The non-eaves other-end bolts mirror the rail-end pair with -Y offsets. In each of
            ' the four cases the bolt sits Cleat.Rotation beyond the strut's start cut; for
            ' example, a cut at -14 with Rotation 6 puts the bolt at -20. Both bolts join cleat1
            ' to the strut.
            BoltsCS.setFrom(CS)
            BoltsCS.Origin = railIntersection

            If railFlangeOrthoOk = True Then
                If Me.IsCSection Then
                    tmpVector3D.Create(-StrutData.Cleat.Offset, -RailCleatBandOrtho - StrutData.CSRotation - StrutData.EndGap - StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                Else
                    tmpVector3D.Create(-StrutData.Cleat.Offset, -RailCleatBandOrtho - RailCleatBand - StrutData.CSRotation - StrutData.EndGap - StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                End If
            Else
                If Me.IsCSection Then
                    tmpVector3D.Create(-StrutData.Cleat.Offset, -RailCleatBand - StrutData.EndGap * 2 - StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                Else
                    tmpVector3D.Create(-StrutData.Cleat.Offset, -StrutData.EndGap * 2 - StrutData.Cleat.Rotation, StrutData.Cleat.CSRotation + m_RailData.GaugeLine2 / 2 - StrutData.BoltCSRotation)
                End If
            End If

            BoltsCS.TranslateCS(tmpVector3D)
            BoltsCS.RotateCSAroundY(-System.Math.PI / 2)

            CurrentBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, _
                                            0, 0, 1, 1, StrutData.BoltDiameter, BoltsCS)
            If Me.FactoryAssembledVRCleats Then
                CurrentBolt.AssemblyLocation = eAssembleLocation.eAL_Factory
            Else
                CurrentBolt.AssemblyLocation = eAssembleLocation.eAL_Site
            End If
            CurrentBolt.BoltSet = BoltsAssembly
            CurrentBolt.SetHoleTolerance(2, True)
            objarrConnBolt = ThisJoint.CreateObjectsArray
            objarrConnBolt.Add(cleat1)
            objarrConnBolt.Add(PCR)
            If FactoryAssembledVRCleats Then
                CurrentBolt.Connect(objarrConnBolt, eAssembleLocation.eAL_Factory)
            Else
                CurrentBolt.Connect(objarrConnBolt, eAssembleLocation.eAL_Site)
            End If
            m_ResultObjects.Add(CurrentBolt)

            ' This applies the same -2 × Offset shift and half turn as at the rail end, placing
            ' the second bolt on the other side of the strut line.
            tmpVector3D.Create(0, 0, StrutData.Cleat.Offset * -2)
            BoltsCS.TranslateCS(tmpVector3D)
            BoltsCS.RotateCSAroundY(System.Math.PI)

            OppositeBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, Me.BoltsGrade, Me.BoltsType, _
               0, 0, 1, 1, StrutData.BoltDiameter, BoltsCS)
            If Me.FactoryAssembledVRCleats Then
                OppositeBolt.AssemblyLocation = eAssembleLocation.eAL_Factory
            Else
                OppositeBolt.AssemblyLocation = eAssembleLocation.eAL_Site
            End If
            OppositeBolt.BoltSet = BoltsAssembly
            OppositeBolt.SetHoleTolerance(2, True)
            objarrConnBolt = ThisJoint.CreateObjectsArray
            objarrConnBolt.Add(cleat1)
            objarrConnBolt.Add(PCR)
            If FactoryAssembledVRCleats Then
                OppositeBolt.Connect(objarrConnBolt, eAssembleLocation.eAL_Factory)
            Else
                OppositeBolt.Connect(objarrConnBolt, eAssembleLocation.eAL_Site)
            End If
            m_ResultObjects.Add(OppositeBolt)
        End If

    End Sub

#End Region


End Class
