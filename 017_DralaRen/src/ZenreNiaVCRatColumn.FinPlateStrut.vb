' Builds a cold-rolled strut between two neighbouring side rails, or between the topmost side rail
' and the eaves beam, and fixes it to the supporting column with a fin plate near each end. The
' single method first finds the strut line by casting axes along the working Y direction onto the
' two rails. It then creates the strut beam, trims or extends each end according to that rail's
' flange and optionally notches the ends. For each end it then casts from a bolt point to the
' column, sizes a plate to reach it, and bolts the plate to the strut and welds it to the column,
' appending every created object to m_ResultObjects. The handing flag swaps the rail set, the
' strut direction, several offset signs and which beam end each step works on; any failed
' intersection cancels the rule.
Imports ASBaseLibrary
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

Partial Public Class ZenreNiaVCRatColumn
    Inherits ASBaseLibrary.VCRAtColumnBase1

#Region "ZenreNiaVCRatColumn Methods"

    ''' <summary>
    ''' settingOut is the position along the system X axis at which the strut is set out.
    ''' IsEavesStrut pairs the last side rail with the eaves beam; otherwise rails m_RailCount and
    ''' m_RailCount + 1 are used, so that next index must exist in the side-rail array. m_SystemCS,
    ''' m_RailData, m_SupportingColumn and the handing and fixing-face settings must be ready before
    ''' the call.
    ''' </summary>
    Private Sub CreateFinPlateStrut(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut, Optional ByVal IsEavesStrut As Boolean = False)
        Dim m_ObjectsArrary As AstObjectsArr
        Dim railsArray As AstObjectsArr
        Dim supportRail As StraightBeam
        Dim nextRail As StraightBeam
        Dim adjacentRail As StraightBeam
        Dim integerTempValue As Integer

        Dim extentionValue As Integer = 1
        If VCRatColumnChangeHanding = True Then
            extentionValue = -1
        End If

        Dim m_CRailEndPoint As Point3d
        Dim m_CRailStartPoint As Point3d
        Dim m_RailEndPoint1 As Point3d
        Dim m_ClosestRailEndPoint As Point3d
        Dim bolts As Boolean
        Dim extentionLength As Double
        Dim extentionOffset As Double
        Dim numRoundHoles As Double
        Dim ccwRotation As Double
        Dim notchContourArray As Point3dArray
        Dim m_RailNotchingRole As Role
        Dim webClip As Double
        Dim webClipInteger As Integer
        Dim crab1 As Boolean
        Dim crab2 As Boolean

        Dim sideRails As AstObjectsArr = ThisJoint.CreateObjectsArray()

        ' Handing picks the eaves beam, side-rail array and rail count for one side; the array
        ' just created for sideRails is replaced by the stored one.
        If VCRatColumnChangeHanding = True Then
            nextRail = m_RightEavesBeam
            sideRails = m_RightSideRails
            integerTempValue = NumberOfRightRails
        Else
            nextRail = m_LeftEavesBeam
            sideRails = m_LeftSideRails
            integerTempValue = NumberOfLeftRails
        End If

        webClipInteger = 0
        Dim m_CrossingAxis As ASBaseLibrary.Axis
        Dim MyOutVal As Double

        ' Offset pulling the working origin back from the setting-out position: 33 on the Narrow
        ' face, 70 otherwise, negated when handed. E.g. settingOut 200 on a Narrow face shifts the
        ' origin 167 along X, or 233 when handed.
        If VCRatColumnFixingFace = "Narrow" Then
            MyOutVal = 33
        Else
            MyOutVal = 70
        End If
        If VCRatColumnChangeHanding = True Then
            MyOutVal *= -1
        End If

        Dim myActualValue As Double
        Dim beamSnippetShorten As BeamShortening
        Dim testLoopCS As CS3d
        Dim testPlane As plane
        Dim myPoint3d As Point3d
        Dim myVector As Vector3d

        Dim testSetCS As CS3d
        ' Working coordinate system for all geometry below, taken from m_SystemCS and then moved
        ' along its X axis by settingOut minus the offset.
        testSetCS = New CS3d
        testSetCS.setFrom(m_SystemCS)

        myVector = New Vector3d
        myPoint3d = New Point3d


        myVector.setFrom(testSetCS.XAxis)
        myVector.Normalize()
        myVector.Multiply(settingOut - MyOutVal)

        myPoint3d.setFrom(testSetCS.Origin)
        myPoint3d.Add(myVector)
        testSetCS.Origin = myPoint3d

        Dim m_FinPlate As Plate
        Dim m_Bolts As Bolt
        Dim m_Welds As Weld
        Dim m_Notch As BeamContourNotch
        Dim secondFinplate As Plate
        Dim secondBolts As Bolt
        Dim secondWelds As Weld
        Dim m_SecondNotch As BeamContourNotch

        ' next rail is -=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-

        If IsEavesStrut = True Then
            ' For an eaves strut the supporting rail is the last one in the zero-based array
            ' (count minus one) and the far end meets the eaves beam.
            supportRail = DirectCast(sideRails.Item(integerTempValue - 1), StraightBeam)
            adjacentRail = nextRail
        Else
            supportRail = DirectCast(sideRails.Item(m_RailCount), StraightBeam)
            adjacentRail = DirectCast(sideRails.Item(m_RailCount + 1), StraightBeam)
        End If


        m_RailEndPoint1 = New Point3d

        m_CRailEndPoint = New Point3d

        ' A far point at local Y 999999 and local Z of GaugeLine1 + GaugeLine2 - Height/2 in the
        ' working CS; the axis through it along Y is cast onto the supporting rail's contour.
        m_RailEndPoint1.Create(0, 999999, m_RailData.GaugeLine1 + m_RailData.GaugeLine2 - m_RailData.Height / 2)

        m_RailEndPoint1.TransformBy(testSetCS.Matrix3d)
        m_CrossingAxis = New ASBaseLibrary.Axis(testSetCS.YAxis, m_RailEndPoint1)

        bolts = False
        m_ClosestRailEndPoint = New Point3d
        ' IntersectWithBeam returns False when the axis misses the contour, and that cancels the
        ' whole rule rather than leaving a strut with no end.
        bolts = m_CrossingAxis.IntersectWithBeam(supportRail, m_ClosestRailEndPoint, eBodyContext.eBodyContext_Contour, True, False)
        If bolts = False Then
            Throw New ASBaseLibrary.CancelRuleException()
        End If

        m_RailEndPoint1.setFrom(m_ClosestRailEndPoint)

        ' Recasting from the supporting-rail hit in the same Y direction finds the adjacent rail
        ' at the same local X and Z.
        m_CrossingAxis = New ASBaseLibrary.Axis(testSetCS.YAxis, m_RailEndPoint1)

        bolts = m_CrossingAxis.IntersectWithBeam(adjacentRail, m_ClosestRailEndPoint, eBodyContext.eBodyContext_Contour, True, False)
        If bolts = False Then
            Throw New ASBaseLibrary.CancelRuleException()
        End If

        m_CRailEndPoint.setFrom(m_ClosestRailEndPoint)


        ' Both rail points drop by half of GaugeLine2 along Z. Since the hits lie on Y-direction
        ' axes, their local Z becomes GaugeLine1 + GaugeLine2/2 - Height/2.
        myVector.setFrom(testSetCS.ZAxis)
        myVector.Normalize()
        myVector.Multiply(m_RailData.GaugeLine2 / -2)

        m_RailEndPoint1.Add(myVector)

        m_CRailEndPoint.Add(myVector)

        ' close end rail end point -=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-
        Dim m_CRailStartPointProjection As Point3d

        m_CRailStartPoint = New Point3d
        m_CRailStartPointProjection = New Point3d
        testLoopCS = New CS3d
        m_CRailStartPoint.setFrom(m_RailEndPoint1)

        myVector.setFrom(testSetCS.ZAxis)
        myVector.Normalize()
        ' Raising by Height - GaugeLine1 - GaugeLine2/2 puts the start point at local Z = Height/2
        ' whatever the gauge lines are. E.g. Height 200, GaugeLine1 60, GaugeLine2 50: -15 + 115 =
        ' 100.
        myVector.Multiply(m_RailData.GaugeLine2 / -2 - m_RailData.GaugeLine1 + m_RailData.Height)
        m_CRailStartPoint.Add(myVector)

        testPlane = New planeClass
        ' Projecting the start point onto the plane through the adjacent-rail point, normal to Y,
        ' gives the strut's other end: the start's X and Z with the adjacent rail's Y.
        testPlane.CreateFromPointAndNormal(m_CRailEndPoint, testSetCS.YAxis)

        m_CRailStartPointProjection.setFrom(m_CRailStartPoint)
        m_CRailStartPointProjection.orthoProject(testPlane)

        testLoopCS.setFrom(testSetCS)
        ' The strut's beam CS is the working CS turned a quarter turn about Z.
        testLoopCS.RotateCSAroundZ(Math.PI / 2)

        ' The role name joins VCRRoleName, "#5" and the rail counter, so struts built for
        ' different m_RailCount values get different names.
        m_CRailRole = ConstructionHelpers.ConstructRole(VCRRoleName & "#5" & CStr(m_RailCount), eClassType.ClassStrutBeamType, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_CRailRole)

        Dim closeRail As StraightBeam
        ' Handing reverses the strut: handed, it starts at the adjacent rail and ends at the
        ' supporting rail; otherwise it runs the other way. Every later choice of
        ' StartPoint/EndPoint and of shortening or notch end 1/2 follows this.
        If VCRatColumnChangeHanding = True Then
            closeRail = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_CRailRole, m_CRailStartPointProjection, m_CRailStartPoint, testLoopCS)
        Else
            closeRail = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_CRailRole, m_CRailStartPoint, m_CRailStartPointProjection, testLoopCS)
        End If

        closeRail.refAxis = 0
        closeRail.Material = CRailMaterial
        closeRail.Coating = CRailCoating
        closeRail.Denotation = CRailName
        closeRail.Note = CRailOthers
        ' ItemNumber is only assigned when a commodity is given.
        If CRailCommodity <> "" Then
            closeRail.ItemNumber = CRailCommodity
        End If
        closeRail.Assembly = LotOrPhase

        closeRail.IsMainPart = True
        closeRail.MainPartPrefix = CRailPrefix


        m_ResultObjects.Add(closeRail)

        extentionLength = 0
        extentionOffset = 0
        ccwRotation = 25

        notchContourArray = New Point3dArray
        Dim c1 As Point3d
        c1 = New Point3d

        Dim c2 As Point3d
        c2 = New Point3d

        Dim c3 As Point3d
        c3 = New Point3d

        Dim c4 As Point3d
        c4 = New Point3d

        ' All notches on the strut share this one "Not_Visible" role.
        m_RailNotchingRole = ConstructionHelpers.ConstructRole("Not_Visible", eClassType.ClassContourNotchType, False)

        crab1 = False
        crab2 = False
        ' Handed branch: the supporting rail is at EndPoint (shortening and notch end 2) and the
        ' adjacent rail at StartPoint (end 1).
        If (VCRatColumnChangeHanding = True) Then
            ' The flange check here uses offset Height - (GaugeLine2/2 + GaugeLine1) - 5 and last
            ' argument 3. When it returns True the end reaches only VCRatColumnGap; otherwise it
            ' reaches over the rail by flange width plus rail thickness plus the gap.
            If (CheckRailFlange(testSetCS, supportRail, m_CRailEndPoint, m_RailData.Height - (m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1) - 5, 3) = True) Then
                ' don't extend
                extentionLength = VCRatColumnGap
                crab1 = True
            Else
                webClip = SideAntiSagBase2.GetRailThickness(supportRail, m_ManufacturerName)
                ' The flange width is read at a probe point 999 back along -Y and 5 down along -Z
                ' from the strut start point. E.g. flange 60, thickness 2 and gap 10 give
                ' extentionLength 72.
                myPoint3d.setFrom(m_CRailStartPoint)
                myVector.setFrom(testSetCS.YAxis)
                myVector.Normalize()
                myVector.Multiply(-999)
                myPoint3d.Add(myVector)
                myVector.setFrom(testSetCS.ZAxis)
                myVector.Normalize()
                myVector.Multiply(-5)
                myPoint3d.Add(myVector)

                extentionLength = GetFlangeWidth(supportRail, myPoint3d) + webClip + VCRatColumnGap

                ' EndPoint is pulled back by the rail thickness along -Y. The shortening plane
                ' below is measured from this moved point, so the net reach past the original end
                ' is flange width plus gap: 72 - 2 = 70 in the example.
                myPoint3d.setFrom(closeRail.EndPoint)
                myVector.setFrom(testSetCS.YAxis)
                myVector.Multiply(-webClip)
                myPoint3d.Add(myVector)

                closeRail.EndPoint = myPoint3d

            End If


            ' An eaves strut's far end meets the eaves beam, so no flange check is made there and
            ' that end gets only the gap.
            If (IsEavesStrut = True) Then
                extentionOffset = VCRatColumnGap
            Else
                If (CheckRailFlange(testSetCS, adjacentRail, m_RailEndPoint1, m_RailData.Height - (m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1) - 5, 3) = True) Then
                    ' don't extend
                    extentionOffset = VCRatColumnGap
                    crab2 = True
                Else
                    webClip = SideAntiSagBase2.GetRailThickness(adjacentRail, m_ManufacturerName)
                    myPoint3d.setFrom(m_CRailStartPoint)
                    myVector.setFrom(testSetCS.ZAxis)
                    myVector.Normalize()
                    myVector.Multiply(-5)
                    myPoint3d.Add(myVector)

                    extentionOffset = GetFlangeWidth(adjacentRail, myPoint3d) + webClip + VCRatColumnGap

                    ' StartPoint moves by the thickness along +Y, opposite to the other end,
                    ' because this end's plane is measured back along -Y.
                    myPoint3d.setFrom(closeRail.StartPoint)
                    myVector.setFrom(testSetCS.YAxis)
                    myVector.Multiply(webClip)
                    myPoint3d.Add(myVector)

                    closeRail.StartPoint = myPoint3d

                End If

            End If

            ' now increase the closest end point
            myPoint3d.setFrom(closeRail.EndPoint)
            ' Plane normal to Y, lying extentionLength beyond EndPoint along +Y, used as the cut
            ' for end 2.
            myVector.setFrom(testSetCS.YAxis)
            myVector.Normalize()
            myVector.Multiply(extentionLength)

            myPoint3d.Add(myVector)

            testPlane.CreateFromPointAndNormal(myPoint3d, testSetCS.YAxis)

            beamSnippetShorten = closeRail.addBeamShortening(2, testPlane)
            m_ResultObjects.Add(beamSnippetShorten)

            ' then add the shortening for the other end
            myPoint3d.setFrom(closeRail.StartPoint)
            ' Plane extentionOffset back from StartPoint along -Y, used as the cut for end 1.
            myVector.setFrom(testSetCS.YAxis)
            myVector.Normalize()
            myVector.Multiply(-extentionOffset)

            myPoint3d.Add(myVector)

            testPlane.CreateFromPointAndNormal(myPoint3d, testSetCS.YAxis)

            beamSnippetShorten = closeRail.addBeamShortening(1, testPlane)
            m_ResultObjects.Add(beamSnippetShorten)


            ' add the notch

            If (IsCSection = False) Then

                ' Notches are made only when the strut is not a C-section. This check uses offset
                ' -(GaugeLine2/2 + GaugeLine1 - 5), and the supporting-rail end is notched only
                ' when it returns False.
                If (CheckRailFlange(testSetCS, supportRail, m_CRailEndPoint, -(m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1 - 5), 3) = False) Then
                    numRoundHoles = strutData.Offset
                    ccwRotation = strutData.CSRotation
                    ' Notch CS: the working CS turned a quarter turn about Y, placed at EndPoint
                    ' and moved along its own X by the strut profile depth.
                    testLoopCS.setFrom(testSetCS)
                    testLoopCS.RotateCSAroundY(Math.PI / 2)

                    testLoopCS.Origin = closeRail.EndPoint
                    testLoopCS.TranslateCS(ConstructionHelpers.ConstructVector3d(closeRail.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Depth), 0, 0))

                    notchContourArray = New Point3dArray

                    ' Closed rectangle in the notch CS: ccwRotation (strutData.CSRotation) along
                    ' -X by numRoundHoles (strutData.Offset) along +Y, with c1 added again to
                    ' close it. E.g. 25 and 40 give corners (0,0), (-25,0), (-25,40), (0,40).
                    c1.Create(0, 0, 0)

                    c1.TransformBy(testLoopCS.Matrix3d)
                    notchContourArray.Add(c1)

                    c2.Create(-ccwRotation, 0, 0)

                    c2.TransformBy(testLoopCS.Matrix3d)
                    notchContourArray.Add(c2)

                    c3.Create(-ccwRotation, numRoundHoles, 0)

                    c3.TransformBy(testLoopCS.Matrix3d)
                    notchContourArray.Add(c3)

                    c4.Create(0, numRoundHoles, 0)

                    c4.TransformBy(testLoopCS.Matrix3d)
                    notchContourArray.Add(c4)

                    notchContourArray.Add(c1)

                    m_Notch = closeRail.addBeamContourNotch(m_RailNotchingRole, 2, notchContourArray, testLoopCS.ZAxis)
                    m_ResultObjects.Add(m_Notch)
                End If

                ' Adjacent-rail end: the same rectangle, mirrored to -Offset in Y, placed at
                ' StartPoint and cut at end 1.
                If (CheckRailFlange(testSetCS, adjacentRail, m_RailEndPoint1, -(m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1 - 5), 3) = False) Then
                    numRoundHoles = strutData.Offset
                    ccwRotation = strutData.CSRotation
                    testLoopCS.setFrom(testSetCS)
                    testLoopCS.RotateCSAroundY(Math.PI / 2)

                    testLoopCS.Origin = closeRail.StartPoint
                    testLoopCS.TranslateCS(ConstructionHelpers.ConstructVector3d(closeRail.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Depth), 0, 0))

                    notchContourArray = New Point3dArray

                    c1.Create(0, 0, 0)

                    c1.TransformBy(testLoopCS.Matrix3d)
                    notchContourArray.Add(c1)

                    c2.Create(-ccwRotation, 0, 0)

                    c2.TransformBy(testLoopCS.Matrix3d)
                    notchContourArray.Add(c2)

                    c3.Create(-ccwRotation, -numRoundHoles, 0)

                    c3.TransformBy(testLoopCS.Matrix3d)
                    notchContourArray.Add(c3)

                    c4.Create(0, -numRoundHoles, 0)

                    c4.TransformBy(testLoopCS.Matrix3d)
                    notchContourArray.Add(c4)

                    notchContourArray.Add(c1)

                    m_SecondNotch = closeRail.addBeamContourNotch(m_RailNotchingRole, 1, notchContourArray, testLoopCS.ZAxis)
                    m_ResultObjects.Add(m_SecondNotch)
                End If
            End If

        Else

            ' Non-handed branch mirrors the handed one with the ends swapped: supporting rail at
            ' StartPoint and end 1, adjacent rail at EndPoint and end 2. crab1 and crab2 stay
            ' False here.
            If (CheckRailFlange(testSetCS, supportRail, m_CRailEndPoint, m_RailData.Height - (m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1) - 5, 3) = True) Then
                ' don't extend
                extentionLength = VCRatColumnGap

            Else

                webClip = SideAntiSagBase2.GetRailThickness(supportRail, m_ManufacturerName)
                myPoint3d.setFrom(m_CRailStartPoint)
                myVector.setFrom(testSetCS.YAxis)
                myVector.Normalize()
                myVector.Multiply(-999)
                myPoint3d.Add(myVector)
                myVector.setFrom(testSetCS.ZAxis)
                myVector.Normalize()
                myVector.Multiply(-5)
                myPoint3d.Add(myVector)

                extentionLength = GetFlangeWidth(supportRail, myPoint3d) + webClip + VCRatColumnGap

                ' StartPoint is pulled back by the thickness along -Y; end 1's plane is then
                ' placed extentionLength along +Y from it, so the net reach past the original end
                ' is flange width plus gap.
                myPoint3d.setFrom(closeRail.StartPoint)
                myVector.setFrom(testSetCS.YAxis)
                myVector.Multiply(-webClip)
                myPoint3d.Add(myVector)
                closeRail.StartPoint = myPoint3d

            End If

            If (IsEavesStrut = True) Then
                extentionOffset = VCRatColumnGap
            Else

                If (CheckRailFlange(testSetCS, adjacentRail, m_RailEndPoint1, m_RailData.Height - (m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1) - 5, 3) = True) Then
                    ' don't extend
                    extentionOffset = VCRatColumnGap

                Else

                    webClip = SideAntiSagBase2.GetRailThickness(adjacentRail, m_ManufacturerName)
                    myPoint3d.setFrom(m_CRailStartPoint)
                    myVector.setFrom(testSetCS.ZAxis)
                    myVector.Normalize()
                    myVector.Multiply(-5)
                    myPoint3d.Add(myVector)

                    extentionOffset = GetFlangeWidth(adjacentRail, myPoint3d) + webClip + VCRatColumnGap

                    ' EndPoint moves by the thickness along +Y before end 2's plane is set
                    ' extentionOffset back along -Y.
                    myPoint3d.setFrom(closeRail.EndPoint)
                    myVector.setFrom(testSetCS.YAxis)
                    myVector.Multiply(webClip)
                    myPoint3d.Add(myVector)
                    closeRail.EndPoint = myPoint3d

                End If
            End If


            ' now increase the closest end point
            myPoint3d.setFrom(closeRail.StartPoint)
            myVector.setFrom(testSetCS.YAxis)
            myVector.Normalize()
            myVector.Multiply(extentionLength)

            myPoint3d.Add(myVector)

            testPlane.CreateFromPointAndNormal(myPoint3d, testSetCS.YAxis)

            beamSnippetShorten = closeRail.addBeamShortening(1, testPlane)
            m_ResultObjects.Add(beamSnippetShorten)

            ' then add the shortening for the other end
            myPoint3d.setFrom(closeRail.EndPoint)
            myVector.setFrom(testSetCS.YAxis)
            myVector.Normalize()
            myVector.Multiply(-extentionOffset)

            myPoint3d.Add(myVector)

            testPlane.CreateFromPointAndNormal(myPoint3d, testSetCS.YAxis)

            beamSnippetShorten = closeRail.addBeamShortening(2, testPlane)
            m_ResultObjects.Add(beamSnippetShorten)

            If (IsCSection = False) Then
                ' Unlike the handed branch, notches here are also limited to the Narrow fixing
                ' face.
                If (VCRatColumnFixingFace = "Narrow") Then

                    ' rail (start point)
                    If (CheckRailFlange(testSetCS, supportRail, m_CRailEndPoint, -(m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1 - 5), 3) = False) Then
                        numRoundHoles = strutData.Offset
                        ccwRotation = strutData.CSRotation
                        testLoopCS.setFrom(testSetCS)
                        testLoopCS.RotateCSAroundY(Math.PI / 2)

                        ' The supporting-rail notch sits at StartPoint and uses +Offset in Y, cut
                        ' at end 1.
                        testLoopCS.Origin = closeRail.StartPoint
                        testLoopCS.TranslateCS(ConstructionHelpers.ConstructVector3d(closeRail.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Depth), 0, 0))

                        notchContourArray = New Point3dArray

                        c1.Create(0, 0, 0)

                        c1.TransformBy(testLoopCS.Matrix3d)
                        notchContourArray.Add(c1)

                        c2.Create(-ccwRotation, 0, 0)

                        c2.TransformBy(testLoopCS.Matrix3d)
                        notchContourArray.Add(c2)

                        c3.Create(-ccwRotation, numRoundHoles, 0)

                        c3.TransformBy(testLoopCS.Matrix3d)
                        notchContourArray.Add(c3)

                        c4.Create(0, numRoundHoles, 0)

                        c4.TransformBy(testLoopCS.Matrix3d)
                        notchContourArray.Add(c4)

                        notchContourArray.Add(c1)
                        m_Notch = closeRail.addBeamContourNotch(m_RailNotchingRole, 1, notchContourArray, testLoopCS.ZAxis)
                        m_ResultObjects.Add(m_Notch)
                    End If


                    ' rail (end point)
                    If (CheckRailFlange(testSetCS, adjacentRail, m_RailEndPoint1, -(m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1 - 5), 3) = False) Then
                        numRoundHoles = strutData.Offset
                        ccwRotation = strutData.CSRotation
                        testLoopCS.setFrom(testSetCS)
                        testLoopCS.RotateCSAroundY(Math.PI / 2)

                        ' The adjacent-rail notch sits at EndPoint and uses -Offset in Y, cut at
                        ' end 2.
                        testLoopCS.Origin = closeRail.EndPoint
                        testLoopCS.TranslateCS(ConstructionHelpers.ConstructVector3d(closeRail.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Depth), 0, 0))

                        notchContourArray = New Point3dArray

                        c1.Create(0, 0, 0)

                        c1.TransformBy(testLoopCS.Matrix3d)
                        notchContourArray.Add(c1)

                        c2.Create(-ccwRotation, 0, 0)

                        c2.TransformBy(testLoopCS.Matrix3d)
                        notchContourArray.Add(c2)

                        c3.Create(-ccwRotation, -numRoundHoles, 0)

                        c3.TransformBy(testLoopCS.Matrix3d)
                        notchContourArray.Add(c3)

                        c4.Create(0, -numRoundHoles, 0)

                        c4.TransformBy(testLoopCS.Matrix3d)
                        notchContourArray.Add(c4)

                        notchContourArray.Add(c1)

                        m_SecondNotch = closeRail.addBeamContourNotch(m_RailNotchingRole, 2, notchContourArray, testLoopCS.ZAxis)
                        m_ResultObjects.Add(m_SecondNotch)


                    End If


                End If
            End If
        End If

        'this is a bit more complicated...
        testLoopCS.setFrom(testSetCS)


        ' The first fin plate is at the supporting-rail end: EndPoint when handed, StartPoint
        ' otherwise. Its CS is the working CS turned a quarter turn about Y in both cases.
        If (VCRatColumnChangeHanding = True) Then

            myPoint3d.setFrom(closeRail.EndPoint)
            testLoopCS.RotateCSAroundY(Math.PI / 2)

        Else

            myPoint3d.setFrom(closeRail.StartPoint)
            testLoopCS.RotateCSAroundY(Math.PI / 2)
        End If

        ' The bolt point is that end moved along +Y by extentionLength plus
        ' VCRatColumnEndDistance. It is then moved along the plate X axis by the profile depth
        ' less GaugeLine2/2 + GaugeLine1 on the Narrow face, or less 52.5 (27.5 + 25) otherwise.
        ' E.g. depth 100 gives 47.5 on the non-Narrow face.
        myVector.setFrom(testSetCS.YAxis)
        myVector.Normalize()
        myVector.Multiply(extentionLength + VCRatColumnEndDistance)
        myPoint3d.Add(myVector)

        myVector.setFrom(testLoopCS.XAxis)
        myVector.Normalize()

        ' need side of rail
        If (VCRatColumnFixingFace = "Narrow") Then
            myVector.Multiply(closeRail.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Depth) - m_RailData.GaugeLine2 / 2 - m_RailData.GaugeLine1)
        Else
            myVector.Multiply(closeRail.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Depth) - 27.5 - 25)
        End If
        myPoint3d.Add(myVector)

        testLoopCS.Origin = myPoint3d

        ' work out end point of beam
        Dim rail1BeamEnd As Point3d
        ' rail1BeamEnd keeps the bolt point, because testLoopCS is later moved onto the plate and
        ' the bolts still need this point.
        rail1BeamEnd = New Point3d
        rail1BeamEnd.setFrom(myPoint3d)
        ' The crossing axis is reused: its direction and origin are overwritten so it runs from
        ' the bolt point along the plate X axis to the supporting column.
        m_CrossingAxis.Direction.setFrom(testLoopCS.XAxis)
        m_CrossingAxis.Origin.setFrom(myPoint3d)

        bolts = m_CrossingAxis.IntersectWithBeam(m_SupportingColumn, m_ClosestRailEndPoint, eBodyContext.eBodyContext_Contour, True, False)
        If bolts = False Then
            Throw New ASBaseLibrary.CancelRuleException(" Fin plate is not intersecting the supporting column. ")
        End If

        Dim relfectedTestPointOnRail As Point3d
        relfectedTestPointOnRail = New Point3d
        ' The column hit is kept as relfectedTestPointOnRail for the plate and weld origin. The
        ' hit is then taken into the plate CS, whose origin is the bolt point, so its local x is
        ' the distance from the bolt point to the column along X.
        relfectedTestPointOnRail.setFrom(m_ClosestRailEndPoint)
        m_ClosestRailEndPoint.TransformBy(testLoopCS.Matrix3d.Inverse)

        ' Plate length is that distance plus an allowance beyond the bolt point (GaugeLine2/2 on
        ' the Narrow face, 27.5 otherwise) plus VCRatColumnPlateEndDistance. E.g. x 60, allowance
        ' 27.5 and end distance 30 give 117.5.
        If VCRatColumnFixingFace = "Narrow" Then
            myActualValue = m_ClosestRailEndPoint.x + m_RailData.GaugeLine2 / 2 + VCRatColumnPlateEndDistance
        Else
            myActualValue = m_ClosestRailEndPoint.x + 27.5 + VCRatColumnPlateEndDistance
        End If
        testLoopCS.Origin = relfectedTestPointOnRail

        ' The plate origin moves from the column hit back by half the plate length along -X; when
        ' not handed it also moves one plate thickness along -Z.
        If VCRatColumnChangeHanding = True Then
            testLoopCS.TranslateCS(ConstructionHelpers.ConstructVector3d(myActualValue / -2, 0, 0))
        Else
            testLoopCS.TranslateCS(ConstructionHelpers.ConstructVector3d(myActualValue / -2, 0, -VCRatColumnPlateThickness))
        End If

        ' The plate role joins FinPlateRoleName, "#8" and the rail counter.
        m_FinPlateRole = ConstructionHelpers.ConstructRole(FinPlateRoleName & "#8" & CStr(m_RailCount), eClassType.ClassPlateType, False)
        m_FinPlate = ThisJoint.CreatePlateRectangular(m_FinPlateRole, myActualValue, VCRatColumnPlateWidth, VCRatColumnPlateThickness, testLoopCS)

        m_FinPlate.Material = FinPlateMaterial
        m_FinPlate.Coating = FinPlateCoating
        m_FinPlate.Denotation = FinPlateName
        m_FinPlate.Note = FinPlateOthers
        If FinPlateCommodity <> "" Then
            m_FinPlate.ItemNumber = FinPlateCommodity
        End If
        m_FinPlate.Assembly = LotOrPhase

        m_ResultObjects.Add(m_FinPlate)


        ' The bolt group is placed at the stored bolt point; when handed its CS is turned half a
        ' turn about X.
        testLoopCS.Origin = rail1BeamEnd

        If VCRatColumnChangeHanding = True Then
            testLoopCS.RotateCSAroundX(Math.PI)
        End If

        ' On the Narrow face the bolt call takes GaugeLine2 and the strut's bolt diameter;
        ' otherwise it takes the fixed values 55 and 12.
        If (VCRatColumnFixingFace = "Narrow") Then
            m_Bolts = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, m_RailData.GaugeLine2, 0, 2, 1, strutData.BoltDiameter, testLoopCS)
        Else
            m_Bolts = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 55, 0, 2, 1, 12, testLoopCS)

        End If

        m_Bolts.AssemblyLocation = eAssembleLocation.eAssembleLocation_Shop
        m_Bolts.BoltSet = BoltsAssembly
        m_Bolts.SetHoleTolerance(2, True)

        ' The shop bolts join the strut and this fin plate.
        m_ObjectsArrary = ThisJoint.CreateObjectsArray()
        m_ObjectsArrary.Add(closeRail)
        m_ObjectsArrary.Add(m_FinPlate)
        m_Bolts.Connect(m_ObjectsArrary, eAssembleLocation.eAssembleLocation_Shop)
        m_ResultObjects.Add(m_Bolts)

        railsArray = ThisJoint.CreateObjectsArray()
        railsArray.Add(m_FinPlate)
        railsArray.Add(m_SupportingColumn)

        ' The weld CS is the unturned working CS placed at the column hit. Both seams use the
        ' fin-plate weld size and plate thickness, and the weld joins this plate to the supporting
        ' column in the shop.
        testLoopCS.setFrom(testSetCS)
        testLoopCS.Origin = relfectedTestPointOnRail
        m_Welds = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, relfectedTestPointOnRail, testLoopCS)
        m_Welds.AssemblyLocation = eAssembleLocation.eAssembleLocation_Shop
        m_Welds.ChangeSeamType(eWeldSeam.eWeldSeam_First, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, FinPlateWeldSize, VCRatColumnPlateThickness)
        m_Welds.ChangeSeamType(eWeldSeam.eWeldSeam_Second, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, FinPlateWeldSize, VCRatColumnPlateThickness)
        m_Welds.ChangeWeldInfos(WeldSingleLength, 1, WeldText)
        m_Welds.Connect(railsArray, eAssembleLocation.eAssembleLocation_Shop)
        m_ResultObjects.Add(m_Welds)

        ' ************************************************************************************************
        testLoopCS.setFrom(testSetCS)


        ' The second fin plate repeats the first at the adjacent-rail end: StartPoint when handed,
        ' EndPoint otherwise. The Y shift is reversed by the multiply by -1.
        If (VCRatColumnChangeHanding = True) Then

            myPoint3d.setFrom(closeRail.StartPoint)
            testLoopCS.RotateCSAroundY(Math.PI / 2)

        Else

            myPoint3d.setFrom(closeRail.EndPoint)
            testLoopCS.RotateCSAroundY(Math.PI / 2)
        End If

        myVector.setFrom(testSetCS.YAxis)
        myVector.Normalize()
        ' E.g. extentionOffset 10 at an eaves end with end distance 40 puts this bolt point 50
        ' back along -Y from the strut end.
        myVector.Multiply(extentionOffset + VCRatColumnEndDistance)
        myVector.Multiply(-1)
        myPoint3d.Add(myVector)

        myVector.setFrom(testLoopCS.XAxis)
        myVector.Normalize()

        ' need side of rail
        If (VCRatColumnFixingFace = "Narrow") Then
            myVector.Multiply(closeRail.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Depth) - m_RailData.GaugeLine2 / 2 - m_RailData.GaugeLine1)
        Else
            myVector.Multiply(closeRail.getProfType().getGeometricalData(eProfCommonData.eProfCommonData_Depth) - 27.5 - 25)
        End If

        myPoint3d.Add(myVector)

        testLoopCS.Origin = myPoint3d

        ' rail1BeamEnd, m_CrossingAxis, relfectedTestPointOnRail and m_ClosestRailEndPoint from
        ' the first plate are overwritten here for the second.
        rail1BeamEnd.setFrom(myPoint3d)
        m_CrossingAxis.Direction.setFrom(testLoopCS.XAxis)
        m_CrossingAxis.Origin.setFrom(myPoint3d)

        ' As for the first plate, missing the column cancels the rule with a message.
        bolts = m_CrossingAxis.IntersectWithBeam(m_SupportingColumn, m_ClosestRailEndPoint, eBodyContext.eBodyContext_Contour, True, False)
        If bolts = False Then
            Throw New ASBaseLibrary.CancelRuleException(" Fin plate is not intersecting the supporting column. ")
        End If

        relfectedTestPointOnRail.setFrom(m_ClosestRailEndPoint)
        m_ClosestRailEndPoint.TransformBy(testLoopCS.Matrix3d.Inverse)

        ' The same length rule as the first plate, measured from this plate's own bolt point.
        If VCRatColumnFixingFace = "Narrow" Then
            myActualValue = m_ClosestRailEndPoint.x + m_RailData.GaugeLine2 / 2 + VCRatColumnPlateEndDistance
        Else
            myActualValue = m_ClosestRailEndPoint.x + 27.5 + VCRatColumnPlateEndDistance
        End If

        testLoopCS.Origin = relfectedTestPointOnRail

        If VCRatColumnChangeHanding = True Then
            testLoopCS.TranslateCS(ConstructionHelpers.ConstructVector3d(myActualValue / -2, 0, 0))
        Else
            testLoopCS.TranslateCS(ConstructionHelpers.ConstructVector3d(myActualValue / -2, 0, -VCRatColumnPlateThickness))
        End If

        ' Appending the rail counter twice keeps this role name apart from the first plate's: for
        ' m_RailCount 3 the suffixes are "#833" here and "#83" above.
        m_FinPlateRole = ConstructionHelpers.ConstructRole(FinPlateRoleName & "#8" & CStr(m_RailCount) & CStr(m_RailCount), eClassType.ClassPlateType, False)
        secondFinplate = ThisJoint.CreatePlateRectangular(m_FinPlateRole, myActualValue, VCRatColumnPlateWidth, VCRatColumnPlateThickness, testLoopCS)

        secondFinplate.Material = FinPlateMaterial
        secondFinplate.Coating = FinPlateCoating
        secondFinplate.Denotation = FinPlateName
        secondFinplate.Note = FinPlateOthers
        If FinPlateCommodity <> "" Then
            secondFinplate.ItemNumber = FinPlateCommodity
        End If
        secondFinplate.Assembly = LotOrPhase

        m_ResultObjects.Add(secondFinplate)

        ' This plate's bolts go at its stored bolt point, with the same half turn about X when
        ' handed.
        testLoopCS.Origin = rail1BeamEnd


        If VCRatColumnChangeHanding = True Then
            testLoopCS.RotateCSAroundX(Math.PI)
        End If

        ' The bolt settings match the first plate's: GaugeLine2 and the strut bolt diameter on the
        ' Narrow face, fixed 55 and 12 otherwise.
        If (VCRatColumnFixingFace = "Narrow") Then
            secondBolts = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, m_RailData.GaugeLine2, 0, 2, 1, strutData.BoltDiameter, testLoopCS)
        Else
            secondBolts = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 55, 0, 2, 1, 12, testLoopCS)
        End If


        secondBolts.AssemblyLocation = eAssembleLocation.eAssembleLocation_Shop
        secondBolts.BoltSet = BoltsAssembly
        secondBolts.SetHoleTolerance(2, True)

        ' A fresh object array is built so these bolts join only the strut and the second plate.
        m_ObjectsArrary = ThisJoint.CreateObjectsArray()
        m_ObjectsArrary.Add(closeRail)
        m_ObjectsArrary.Add(secondFinplate)
        secondBolts.Connect(m_ObjectsArrary, eAssembleLocation.eAssembleLocation_Shop)
        m_ResultObjects.Add(secondBolts)

        railsArray = ThisJoint.CreateObjectsArray()

        railsArray.Add(secondFinplate)
        railsArray.Add(m_SupportingColumn)

        ' This weld repeats the first plate's weld, at the second column hit and joining the
        ' second plate to the supporting column.
        testLoopCS.setFrom(testSetCS)
        testLoopCS.Origin = relfectedTestPointOnRail
        secondWelds = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, relfectedTestPointOnRail, testLoopCS)
        secondWelds.AssemblyLocation = eAssembleLocation.eAssembleLocation_Shop
        secondWelds.ChangeSeamType(eWeldSeam.eWeldSeam_First, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, FinPlateWeldSize, VCRatColumnPlateThickness)
        secondWelds.ChangeSeamType(eWeldSeam.eWeldSeam_Second, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, FinPlateWeldSize, VCRatColumnPlateThickness)
        secondWelds.ChangeWeldInfos(WeldSingleLength, 1, WeldText)
        secondWelds.Connect(railsArray, eAssembleLocation.eAssembleLocation_Shop)
        m_ResultObjects.Add(secondWelds)

    End Sub

#End Region

End Class
