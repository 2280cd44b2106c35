' Builds one cold-rolled strut between two neighbouring purlins for an anti-sag roof rule,
' complete with end cleats, cuts, a shop weld and site bolts. It finds where a vertical line, set
' out from SystemCS, crosses the lower and upper purlin. It puts a cleat on each purlin, runs the
' strut between them and trims its ends. Bolt groups are kept in m_StrutFixingBolts by row and
' purlin, so a later strut that starts on this strut's upper purlin reuses the bolts made here.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class ZenreNiaRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

    ''' <summary>
    ''' Works on purlin m_PurlinCount and m_PurlinCount + 1 in row m_RowCount, so the caller must
    ''' set these counters before each call. Every object made is added to ResultObjects. Any
    ''' missing purlin intersection raises CancelRuleException.
    ''' </summary>
    Private Sub CreateZenreNiaNonRestrainedStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal strutType As String = "")

        'Path of the StartCS
        Dim systemStartCS As New CS3d
        ' Later steps read SystemCS itself for bolt and hole frames, so the set-out shift is
        ' applied to this separate CS3d instead.
        systemStartCS.setFrom(SystemCS)

        'Flag indicating if it is a RS 
        Dim isIntermittent As Boolean = False
        ' AndAlso stops the next-purlin lookup when the upper purlin is the last one. The flag is
        ' true when a brace also follows on the next purlin, and it is used only to keep the upper
        ' holes in place.
        If (m_PurlinCount < NumberOfPurlins - 1 AndAlso m_IsDiagonalBrace(m_PurlinCount + 1, m_NumberOfRows) = True) Then
            isIntermittent = True

        End If

        Dim setoutVec As New Vector3d
        Dim bottomPoint As New Point3d

        ' Moves the origin SettingOut along the system X axis; for example, 1500 places this strut
        ' 1500 along X from the SystemCS origin.
        setoutVec.setFrom(systemStartCS.XAxis)
        setoutVec.Normalize()
        setoutVec.Multiply(SettingOut)
        bottomPoint.setFrom(systemStartCS.Origin)
        bottomPoint.Add(setoutVec)
        systemStartCS.Origin = bottomPoint

        Dim referencePoint As New Point3d
        Dim TopReferencePoint As New Point3d
        ' The far Y value puts the point well past the purlins. Z lies midway between the two
        ' gauge lines, so GaugeLine1 40 and GaugeLine2 60 give Z = 70.
        referencePoint.Create(0, 999999999, PurlinData.GaugeLine1 + (PurlinData.GaugeLine2 / 2))
        referencePoint.TransformBy(systemStartCS.Matrix3d)

        Dim VerticalAxis As New Axis
        ' The axis points down -Y from the far point, so one axis can hit both the lower and the
        ' upper purlin in turn.
        VerticalAxis.Direction.setFrom(systemStartCS.YAxis)
        VerticalAxis.Direction.Multiply(-1)
        VerticalAxis.Origin.setFrom(referencePoint)
        Dim bDetectInter As Boolean = False
        Dim centralPoint As New Point3d
        bDetectInter = VerticalAxis.IntersectWithBeam(Purlins(m_PurlinCount), centralPoint, eBodyContext.eInfiniteBody, True, False)
        If (Not bDetectInter) Then
            Throw New ASBaseLibrary.CancelRuleException
        End If
        ' referencePoint becomes the hit on the lower purlin, and TopReferencePoint below becomes
        ' the hit on the upper one.
        referencePoint.setFrom(centralPoint)
        bDetectInter = VerticalAxis.IntersectWithBeam(Purlins(m_PurlinCount + 1), centralPoint, eBodyContext.eInfiniteBody, True, False)
        If (Not bDetectInter) Then
            Throw New ASBaseLibrary.CancelRuleException
        End If
        TopReferencePoint.setFrom(centralPoint)

        ' Calculate the cut plane for the cleat
        Dim cleatStartPoint As New Point3d
        Dim cleatEndPoint As New Point3d

        ' The first cleat is centred on the lower hit in Z. It is shifted -Cleat.Offset along X
        ' and spans half the cleat length each way, so a length of 100 gives Z +50 to -50.
        cleatStartPoint.setFrom(referencePoint)
        setoutVec.setFrom(systemStartCS.XAxis)
        setoutVec.Normalize()
        setoutVec.Multiply(StrutData.Cleat.Offset * -1)
        cleatStartPoint.Add(setoutVec)
        setoutVec.setFrom(systemStartCS.ZAxis)
        setoutVec.Normalize()
        setoutVec.Multiply(StrutData.Cleat.Lenght * 0.5)
        cleatStartPoint.Add(setoutVec)

        cleatEndPoint.setFrom(cleatStartPoint)
        ' Doubling the half-length vector and reversing it moves the end point one full cleat
        ' length from the start.
        setoutVec.Multiply(-2)
        cleatEndPoint.Add(setoutVec)

        ' Calculate the cut plane for the strut
        Dim strutBeamCS As New CS3d

        strutBeamCS.setFrom(systemStartCS)
        strutBeamCS.RotateCSAroundZ(Math.PI)
        strutBeamCS.RotateCSAroundX(Math.PI / 2)

        ' Create the Purlin End Cleat
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#8" & m_PurlinCount & m_RowCount, eClassType.eStraightBeam, False)
        EnableBeamAttributes(m_StrutEndCleatRole)
        Dim createCleat As Boolean = True
        Dim cleatBeam As StraightBeam = Nothing
        ' No lower cleat is made on the first purlin under a dropped eaves tie. cleatBeam then
        ' stays Nothing, and createCleat guards every later use of it.
        If (m_PurlinCount = 0 AndAlso IsEavesBeam AndAlso EavesTieType = "DroppedEavesTie") Then
            createCleat = False

        Else
            cleatBeam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, cleatStartPoint, cleatEndPoint, strutBeamCS)
            cleatBeam.refAxis = eProfRefAxis.eProfBottomFlange
            cleatBeam.Material = StrutEndCleatMaterial
            cleatBeam.Coating = StrutEndCleatCoating
            cleatBeam.Denotation = StrutEndCleatName
            cleatBeam.Note = StrutEndCleatOthers

            ' ItemNumber is only set when a commodity is given, so an empty value leaves the
            ' beam's own number alone.
            If (StrutEndCleatCommodity <> "") Then
                cleatBeam.ItemNumber = StrutEndCleatCommodity
            End If

            ResultObjects.Add(cleatBeam)
        End If


        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#8" & m_PurlinCount & m_RowCount & m_RowCount, eClassType.eStraightBeam, False)
        EnableBeamAttributes(m_StrutEndCleatRole)
        ' Reverses the axis to point +Y again and casts it from each lower cleat end onto the
        ' upper purlin. This gives the upper cleat the same X and Z offsets as the lower one.
        VerticalAxis.Direction.Multiply(-1)
        VerticalAxis.Origin.setFrom(cleatStartPoint)
        bDetectInter = VerticalAxis.IntersectWithBeam(Purlins(m_PurlinCount + 1), cleatStartPoint, eBodyContext.eInfiniteBody, True, False)
        If (Not bDetectInter) Then
            Throw New ASBaseLibrary.CancelRuleException
        End If
        VerticalAxis.Origin.setFrom(cleatEndPoint)
        bDetectInter = VerticalAxis.IntersectWithBeam(Purlins(m_PurlinCount + 1), cleatEndPoint, eBodyContext.eInfiniteBody, True, False)
        If (Not bDetectInter) Then
            Throw New ASBaseLibrary.CancelRuleException
        End If

        ' Flip the cleat
        strutBeamCS.setFrom(systemStartCS)
        ' Without the Z half-turn, and with start and end swapped below, the upper cleat faces the
        ' lower one.
        strutBeamCS.RotateCSAroundX(Math.PI / 2)

        Dim cleatBeam2 As StraightBeam
        cleatBeam2 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, cleatEndPoint, cleatStartPoint, strutBeamCS)
        cleatBeam2.refAxis = eProfRefAxis.eProfBottomFlange
        cleatBeam2.Material = StrutEndCleatMaterial
        cleatBeam2.Coating = StrutEndCleatCoating
        cleatBeam2.Denotation = StrutEndCleatName
        cleatBeam2.Note = StrutEndCleatOthers
        If (StrutEndCleatCommodity <> "") Then
            cleatBeam2.ItemNumber = StrutEndCleatCommodity
        End If
        ResultObjects.Add(cleatBeam2)

        Dim InsideCleatShape1Length As Double
        ' Dimension a of the upper cleat profile sets the strut's X offset below. It also sets the
        ' extra bolt binding length at the end.
        InsideCleatShape1Length = cleatBeam2.getProfType.getGeometricalData(eProfCommonData.eDimension_a)

        '//////////////////////////////////////////
        ' Create The Rigid Fix Strut


        ' Calculate the cut plane for the strut
        cleatStartPoint.setFrom(referencePoint)
        cleatEndPoint.setFrom(TopReferencePoint)

        ' Calculate the cut plane for the strut
        setoutVec.setFrom(systemStartCS.ZAxis)
        setoutVec.Normalize()
        ' With GaugeLine2 60 and strut Offset 20, both ends move +10 along Z.
        setoutVec.Multiply((PurlinData.GaugeLine2 / 2) - StrutData.Offset)
        cleatStartPoint.Add(setoutVec)
        cleatEndPoint.Add(setoutVec)

        setoutVec.setFrom(systemStartCS.XAxis)
        setoutVec.Normalize()
        ' The cleat sits at -Cleat.Offset, so this shift puts the strut a further dimension a
        ' along X. With a = 50 and Offset 10, the strut lies 40 from the reference point.
        setoutVec.Multiply(InsideCleatShape1Length - StrutData.Cleat.Offset)
        cleatStartPoint.Add(setoutVec)
        cleatEndPoint.Add(setoutVec)


        strutBeamCS.setFrom(systemStartCS)
        ' CSRotation is in degrees, so 90 becomes PI/2 radians about Y.
        strutBeamCS.RotateCSAroundY(StrutData.CSRotation * Math.PI / 180)


        'Diference between a normal strut a RS.
        Dim thisStrut As StraightBeam
        m_StrutRole = ConstructionHelpers.ConstructRole(RigidFixStrutRoleName & "#1" & m_PurlinCount & m_RowCount, eClassType.eStraightBeam, False)
        EnableBeamAttributes(m_StrutRole)
        thisStrut = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_StrutRole, cleatStartPoint, cleatEndPoint, strutBeamCS)
        thisStrut.refAxis = eProfRefAxis.eProfBottomFlange
        thisStrut.Material = RigidFixStrutMaterial
        thisStrut.Coating = RigidFixStrutCoating
        thisStrut.Denotation = RigidFixStrutName
        thisStrut.Note = RigidFixStrutOthers
        If (RigidFixStrutCommodity <> "") Then
            thisStrut.ItemNumber = RigidFixStrutCommodity
        End If
        ' The strut is the main part of its assembly, using the strut note as its prefix and
        ' LotOrPhase as its assembly.
        thisStrut.IsMainPart = True
        thisStrut.MainPartPrefix = RigidFixStrutOthers
        thisStrut.Assembly = LotOrPhase
        ResultObjects.Add(thisStrut)

        Dim thisBeamCut As BeamShortening

        Dim cutPlane As New plane
        'Add the cut at the start end
        cutPlane.CreateFromPointAndNormal(referencePoint, systemStartCS.YAxis)
        cutPlane.Translate(StrutData.EndGap)
        thisBeamCut = thisStrut.addBeamShortening(eBeamEnd.eStartBeam, cutPlane)
        ResultObjects.Add(thisBeamCut)

        cutPlane.CreateFromPointAndNormal(TopReferencePoint, systemStartCS.YAxis)
        ' The end cut is offset back from the upper hit by the gap plus purlin thickness. EndGap 5
        ' and Thickness 2 give 7.
        cutPlane.Translate((StrutData.EndGap + PurlinData.Thickness) * (-1))
        thisBeamCut = thisStrut.addBeamShortening(eBeamEnd.eEndBeam, cutPlane)
        ResultObjects.Add(thisBeamCut)

        Dim WeldReferencePoint As New Point3d

        'Create the weld between the cleat and the strut 
        WeldReferencePoint.setFrom(cleatEndPoint)
        ' cutPlane still holds the end cut here, so the weld point is the strut's upper end
        ' projected onto it.
        WeldReferencePoint.orthoProject(cutPlane)

        Dim pieces As AstObjectsArr
        pieces = ThisJoint.CreateObjectsArray()
        pieces.Add(thisStrut)
        pieces.Add(cleatBeam2)

        Dim thisWeld As Weld
        ' The weld is a shop weld with separate upper and lower seam settings, taken from the weld
        ' properties.
        thisWeld = ThisJoint.CreateWeld(m_WeldRole, UpperWeldType, UpperWeldSize, WeldReferencePoint, systemStartCS)
        thisWeld.AssemblyLocation = eAssembleLocation.eAssmInShop
        thisWeld.ChangeSeamType(eWeldSeam.eUpperWeldSeam, UpperWeldType, UpperWeldShape, UpperWeldPreparation, UpperWeldSize, LowerWeldUpperDist)
        thisWeld.ChangeSeamType(eWeldSeam.eLowerWeldSeam, LowerWeldType, LowerWeldShape, LowerWeldPreparation, LowerWeldSize, LowerWeldUpperDist)
        thisWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

        ' When there is no lower cleat, the weld joins only the strut and upper cleat, and it is
        ' stored per row in m_FirstRowWelds.
        If (createCleat) Then
            pieces.Add(cleatBeam)
        Else
            m_FirstRowWelds(m_RowCount) = thisWeld
        End If

        thisWeld.Connect(pieces, eAssembleLocation.eAssmInShop)
        ResultObjects.Add(thisWeld)


        ' The lower bolt list starts with the lower cleat, when one exists.
        Dim boltList As AstObjectsArr
        boltList = ThisJoint.CreateObjectsArray
        If (createCleat) Then
            boltList.Add(cleatBeam)
        End If


        ' Create the vertical bolts that connects the end clamp with the strut
        Dim boltsNumber As Integer = StrutData.NumberOfBolts_Y
        Dim thisBolt As Bolt
        Dim BoltSystemCS As New CS3d
        ' A bolt group already stored for this row and purlin, made as the upper bolts of the
        ' previous strut, is reused and reconnected. Only a new group adds the lower purlin to the
        ' list.
        If (m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing) Then
            cleatStartPoint.setFrom(referencePoint)
            ' At a standard eaves tie on the first purlin, one bolt row is placed half a gauge
            ' width off the reference in system Z. The side flips when RoofSlope exceeds 15.
            If (IsEavesBeam AndAlso m_PurlinCount = 0 AndAlso EavesTieType = "Standard") Then
                boltsNumber = 1
                setoutVec.setFrom(SystemCS.ZAxis)
                setoutVec.Normalize()
                setoutVec.Multiply((PurlinData.GaugeLine2 / -2))
                If (RoofSlope > 15) Then
                    setoutVec.Multiply(-1)
                End If
                cleatStartPoint.Add(setoutVec)

            End If
            ' A diagonal brace RS needs a hole on one gauge line and the bolt on the other. This
            ' block resets the point, so it overrides the eaves case above.
            If (m_IsDiagonalBrace(m_PurlinCount, m_NumberOfRows) = True AndAlso strutType = "RS") Then
                'Creates the holes on the RS and the points 
                cleatStartPoint.setFrom(referencePoint)
                boltsNumber = 1
                setoutVec.setFrom(SystemCS.ZAxis)
                setoutVec.Normalize()
                setoutVec.Multiply((PurlinData.GaugeLine2 / 2))
                If (RoofSlope > 15) Then
                    setoutVec.Multiply(-1)
                End If
                cleatStartPoint.Add(setoutVec)

                Dim holeCs As New CS3d
                holeCs.setFrom(SystemCS)
                holeCs.Origin = cleatStartPoint
                holeCs.RotateCSAroundX(Math.PI / -2)
                Dim HoleRole As Role = ThisJoint.CreateRole("Hole#12")
                Dim thisHolePattern As AstSTEELAUTOMATIONLib.Hole
                If (createCleat) Then
                    ' The hole is 2 larger than the bolt, so a 12 bolt gets a 14 hole. It is only
                    ' drilled when the lower cleat exists.
                    thisHolePattern = cleatBeam.CreateHolePattern(HoleRole, eHoleType.eHoleRound, ePatternArranger.eSingleHole, StrutData.BoltDiameter + 2, eBeamEnd.eStartBeam, holeCs)
                    thisHolePattern.SetRectangularArrangerInfo(0, 0, 1, 1)
                    ResultObjects.Add(thisHolePattern)
                End If

                ' Reverses the half-gauge shift across the reference point. With GaugeLine2 60,
                ' the hole is at +30 and the bolt at -30.
                setoutVec.Multiply(-2)
                cleatStartPoint.Add(setoutVec)

            End If

            BoltSystemCS.setFrom(SystemCS)
            BoltSystemCS.Origin = cleatStartPoint
            BoltSystemCS.RotateCSAroundX(Math.PI / -2)

            ' The grid has NumberOfBolts_X columns at HolesPitch_X and boltsNumber rows spaced
            ' GaugeLine2, with hole tolerance 2.
            thisBolt = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X, boltsNumber, StrutData.BoltDiameter, BoltSystemCS)
            thisBolt.AssemblyLocation = eAssembleLocation.eAssmOnSite
            thisBolt.BoltSet = BoltAssembly
            thisBolt.SetHoleTolerance(2, True)
            m_StrutFixingBolts(m_RowCount, m_PurlinCount) = thisBolt
            boltList.Add(Purlins(m_PurlinCount))
        Else
            thisBolt = m_StrutFixingBolts(m_RowCount, m_PurlinCount)
        End If
        thisBolt.Connect(boltList, eAssembleLocation.eAssmOnSite)
        ResultObjects.Add(thisBolt)

        'Path of the StartCS
        BoltSystemCS.setFrom(SystemCS)
        BoltSystemCS.RotateCSAroundX(Math.PI / -2)

        cleatStartPoint.setFrom(TopReferencePoint)
        boltsNumber = StrutData.NumberOfBolts_Y
        'If it's an eaves check if we have to create 1 bolt or multiple bolts on the cleats
        If (IsRidgeEavesBeam AndAlso m_PurlinCount = (NumberOfPurlins - 2) AndAlso IsRidgeHotRolled = False) Then
            boltsNumber = 1
            setoutVec.setFrom(SystemCS.ZAxis)
            setoutVec.Normalize()
            setoutVec.Multiply((PurlinData.GaugeLine2 / 2))
            If (RoofSlope > 15) Then
                setoutVec.Multiply(-1)

            End If
            cleatStartPoint.Add(setoutVec)

        End If
        'If it's a diagional brace and if it's the last RS beam the holes have to be moved 
        'I have to check if it's the last intermittent strut
        If (m_IsDiagonalBrace(m_PurlinCount, m_NumberOfRows) = True AndAlso strutType = "RS" AndAlso Not isIntermittent) Then
            'Creates the holes on the RS and the points 
            cleatStartPoint.setFrom(TopReferencePoint)
            boltsNumber = 1
            setoutVec.setFrom(SystemCS.ZAxis)
            setoutVec.Normalize()
            setoutVec.Multiply((PurlinData.GaugeLine2 / -2))
            If (RoofSlope > 15) Then
                setoutVec.Multiply(-1)
            End If
            cleatStartPoint.Add(setoutVec)

            Dim holeCs As New CS3d
            holeCs.setFrom(SystemCS)
            holeCs.Origin = cleatStartPoint
            holeCs.RotateCSAroundX(Math.PI / -2)
            Dim HoleRole As Role = ThisJoint.CreateRole("Hole#12")
            Dim thisHolePattern As AstSTEELAUTOMATIONLib.Hole

            thisHolePattern = cleatBeam2.CreateHolePattern(HoleRole, eHoleType.eHoleRound, ePatternArranger.eSingleHole, StrutData.BoltDiameter + 2, eBeamEnd.eStartBeam, holeCs)
            thisHolePattern.SetRectangularArrangerInfo(0, 0, 1, 1)
            ResultObjects.Add(thisHolePattern)

            setoutVec.Multiply(-2)
            cleatStartPoint.Add(setoutVec)
        End If

        BoltSystemCS.Origin = cleatStartPoint

        'The rigid fix strut has to be started from the bottom in case the roof is standard because the boolean direction changes the drill hole rotation 
        If (RoofCondition = "Standard" OrElse RoofCondition = "Tiled") Then
            If (m_PurlinCount = (NumberOfPurlins - 2)) Then
                'Rigid Strut is flipped
                BoltSystemCS.RotateCSAroundY(Math.PI)
            End If
        End If
        Dim secondCleatBolts As Bolt = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X, boltsNumber, StrutData.BoltDiameter, BoltSystemCS)
        secondCleatBolts.AssemblyLocation = eAssembleLocation.eAssmOnSite
        secondCleatBolts.BoltSet = BoltAssembly
        secondCleatBolts.SetHoleTolerance(2, True)
        boltList = ThisJoint.CreateObjectsArray()
        boltList.Add(cleatBeam2)
        boltList.Add(Purlins(m_PurlinCount + 1))
        ' Stored under the upper purlin's index, so the next strut's lower bolt check finds this
        ' group and reuses it.
        m_StrutFixingBolts(m_RowCount, m_PurlinCount + 1) = secondCleatBolts
        secondCleatBolts.Connect(boltList, eAssembleLocation.eAssmOnSite)
        ResultObjects.Add(secondCleatBolts)

        If (RoofCondition = "Standard" OrElse RoofCondition = "Tiled") Then
            If (m_PurlinCount = (NumberOfPurlins - 2)) Then
                ' In the same flipped case, the binding length grows by cleat dimension a plus 1;
                ' a = 50 adds 51.
                secondCleatBolts.BindingLengthAddition = InsideCleatShape1Length + 1
            End If
        End If

    End Sub


End Class
