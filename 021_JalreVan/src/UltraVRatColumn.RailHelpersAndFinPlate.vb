' Locates bolts on beams by their offset in the system frame, measures cleat and rail section
' depth by firing axes through solids, and builds a fin plate that is bolted to a strut and welded
' to the supporting column. GetNearestBolt, GetRailCleatThickness, CheckRailFlange and
' IsBoltsNearBy only query model objects and return values or ByRef flags. CreateFinPlate is the
' routine that adds new plate, bolt and weld objects to m_ResultObjects. Positions are computed in
' world space and compared after transforming by the inverse of m_SystemCS, so m_SystemCS must be
' set before any of these run. GetRailCleatThickness relies on GetFlangeWidth, which aborts the
' rule with CancelRuleException when its axes miss the member.
Option Explicit On

Imports System.Runtime.InteropServices
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports DSCGEOMCOMLib

Partial Public Class UltraVRatColumn
    Inherits VCRAtColumnBase1

    '--------------------------------------------------------------------------------------------------
    'PRIRORA Fs+ Vertical at column - Ultra product
    '[27-April-2010]
    '--------------------------------------------------------------------------------------------------
    Private Function GetNearestBolt(ByVal tbeam As StraightBeam, ByVal AtDistance As Double, Optional ByVal refPoint As Point3d = Nothing, Optional ByVal ForEavesBeam As Boolean = False, Optional ByVal sbeam As StraightBeam = Nothing, Optional ByRef RetBolt2 As Bolt = Nothing, Optional ByVal changeHand As Boolean = False) As Bolt
        ' Scans objects connected to tbeam for bolts, anchor bolts and bolt groups whose normal is
        ' parallel to the system Y axis, and returns the first whose local x matches the requested
        ' distance within 1 unit. The default mode wants x = -AtDistance and changeHand wants x =
        ' +AtDistance. Eaves mode accepts two-point bolts either at x≈0 with a span of
        ' 2×AtDistance or at |x|≈AtDistance. Nothing is returned when no bolt matches.
        Dim RefPnt As New Point3d
        Dim mObjsArr As AstObjectsArr
        mObjsArr = ThisJoint.CreateObjectsArray()
        mObjsArr = tbeam.GetConnectedObjects()
        Dim CS As New CS3d
        Dim ComObj As IAstObject
        ' The local frame keeps the system axes, and only its origin moves to refPoint, so x is
        ' the distance along system X from that point.
        CS.setFrom(m_SystemCS)
        If Not refPoint Is Nothing Then
            CS.Origin = refPoint
        End If
        Dim CSBeam As New CS3d
        Dim mBolt As Bolt
        Dim mNearestBolt As Bolt = Nothing
        For Each ComObj In mObjsArr
            If ComObj.IsKindOf(eClassType.eBolt) Then
                mBolt = ComObj
            ElseIf ComObj.IsKindOf(eClassType.eAnchorBolt) Then
                mBolt = ComObj
            ElseIf ComObj.IsKindOf(eClassType.eBoltGroup) Then
                mBolt = ComObj
            Else
                Continue For
            End If
            RefPnt = CType(mBolt.cs.Origin, Point3d)
            'Apply Eave beam end offsets and 2 points bolts.

            If mBolt.Normal.IsParallelTo(CS.YAxis, 1.0) = False Then
                Continue For
            End If

            ' Example: with AtDistance 150, a bolt at local x = -150.4 passes the default test
            ' because |-150.4 + 150| = 0.4 < 1.
            RefPnt.TransformBy(CS.Matrix3d.Inverse)
            If ForEavesBeam = True Then
                ' For the centre case, a two-point bolt at x≈0 is kept only if its midpoints are
                ' 2×AtDistance apart, so AtDistance 200 needs a span strictly between 399 and 401.
                If Math.Abs(RefPnt.x + 0.0) < 1.0 AndAlso mBolt.MidPoints.Count = 2 Then
                    Dim dist As Double = mBolt.MidPoints.Item(0).DistanceTo(mBolt.MidPoints.Item(1))
                    If Math.Abs(dist - (AtDistance * 2.0)) < 1.0 Then
                        mNearestBolt = mBolt
                        'bolt at c should be consider for start
                        Exit For
                    End If
                ElseIf Math.Abs(Math.Abs(RefPnt.x) - AtDistance) < 1.0 AndAlso mBolt.MidPoints.Count = 2 Then
                    mNearestBolt = mBolt
                    'bolt at other end should be consider for end
                    Exit For
                Else
                    Continue For
                End If
            ElseIf changeHand Then
                ' changeHand mirrors the default test and looks at +AtDistance instead of
                ' -AtDistance.
                If Math.Abs(RefPnt.x - AtDistance) < 1.0 Then
                    mNearestBolt = mBolt
                    'bolt at other end should be consider for end
                    Exit For
                End If
            Else
                If Math.Abs(RefPnt.x + AtDistance) < 1.0 Then
                    mNearestBolt = mBolt
                    'bolt at other end  should be consider for end
                    Exit For
                Else
                    Continue For
                End If
            End If
        Next
        ' The second pass over sbeam runs only in eaves mode. It puts a two-point bolt at
        ' |x|≈AtDistance into RetBolt2 and skips the bolt already chosen by matching Id, so the
        ' two results differ.
        If Not sbeam Is Nothing Then
            If ForEavesBeam Then
                Dim ComObj1 As IAstObject
                Dim mbt As Bolt
                mObjsArr = sbeam.GetConnectedObjects()
                For Each ComObj1 In mObjsArr
                    If ComObj1.IsKindOf(eClassType.eBolt) Then
                        mbt = ComObj1
                    ElseIf ComObj1.IsKindOf(eClassType.eAnchorBolt) Then
                        mbt = ComObj1
                    ElseIf ComObj1.IsKindOf(eClassType.eBoltGroup) Then
                        mbt = ComObj1
                    Else
                        Continue For
                    End If
                    RefPnt = CType(mbt.cs.Origin, Point3d)
                    If mbt.Normal.IsParallelTo(CS.YAxis, 1.0) = False Then
                        Continue For
                    End If
                    RefPnt.TransformBy(CS.Matrix3d.Inverse)
                    If Math.Abs(Math.Abs(RefPnt.x) - AtDistance) < 1.0 AndAlso mbt.MidPoints.Count = 2 Then
                        If Not mNearestBolt Is Nothing Then
                            If mNearestBolt.Id = mbt.Id Then
                                Continue For
                            Else
                                RetBolt2 = mbt
                                Exit For
                            End If
                        Else
                            RetBolt2 = mbt
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        ' RetBolt2 is assigned only on a match, so it keeps the caller's value when the second
        ' pass finds nothing.
        Return mNearestBolt

    End Function

    ''' <summary>
    ''' Returns the thickness of the cleat joined by cBolt. Through ByRef arguments it also reports
    ''' whether a sleeve section is joined, with its thickness, and whether basePoint lies in the
    ''' cleat's bounding box. For a cleat beam, the thickness is measured with GetFlangeWidth; for a
    ''' plate, it is the plate's Thickness. If several qualify, the last in connected-object order
    ''' wins, and 0.0 is returned when none does.
    ''' </summary>
    Private Function GetRailCleatThickness(ByVal cBolt As Bolt, ByVal basePoint As Point3d, ByRef basePointInSideTheCleat As Boolean, ByRef hasSleeve As Boolean, ByRef sleeveThick As Double) As Double

        'identify the type of cleat from its profile type and return its thickness
        'also check OWT. The basepoint should be inside the solid in question
        hasSleeve = False
        ' Outputs are reset first, so each call starts from no sleeve, zero sleeve thickness and
        ' outside.
        sleeveThick = 0.0
        basePointInSideTheCleat = False
        Dim cleatThickness As Double = 0.0
        Dim thisBeam As StraightBeam
        Dim thisModeler As IAstModeler = Nothing
        Dim ComObjects As AstObjectsArr

        'get the local X and Y.
        'flip it 99 mm below.
        ComObjects = ThisJoint.CreateObjectsArray()

        ComObjects = cBolt.GetConnectedObjects()
        Dim ComObject As IAstObject
        Dim thisPlate As Plate
        Dim userDefinedName As String = New String("")

        'get the flange width of the cleat attached to the CB at the desired location
        'from the class of the visible cleat

        Dim newPoint As New Point3d
        Dim invVector As New Vector3d
        ' The probe point sits 99 units below basePoint along system Y. GetFlangeWidth fires its
        ' first ray in +Y from here, so it meets the cleat from beneath.
        newPoint.setFrom(basePoint)
        invVector.setFrom(m_SystemCS.YAxis)
        invVector.Normalize()
        invVector.Multiply(-99.0)
        newPoint.Add(invVector)

        'find the profile name here.

        For Each ComObject In ComObjects
            If ComObject.IsKindOf(eClassType.eStraightBeam) Then
                thisBeam = ComObject
                Dim ProfType As IProfType
                ProfType = thisBeam.getProfType()
                Dim bsname As String = New String("")
                Dim secTypeCategory As String = New String("")
                ProfType.getSectionClass(bsname, secTypeCategory, userDefinedName)

                ' The section class name read from the profile decides whether the beam is
                ' measured as the cleat or read as a sleeve; other classes are ignored.
                If userDefinedName = "Ultra Purlin Cleat" Then
                    cleatThickness = GetFlangeWidth(thisBeam, newPoint)
                    thisModeler = thisBeam.getAstModeler(eBodyContext.eMaxDetailed)
                ElseIf userDefinedName = "UltraBeam Section Sleeve" OrElse userDefinedName = "UltraZed Sleeve Section" Then
                    Dim ProType As IProfType
                    ProType = thisBeam.getProfType()
                    ' Sleeve thickness comes from the profile data and leaves cleatThickness
                    ' unchanged.
                    sleeveThick = ProType.getGeometricalData(eProfCommonData.delThickness)
                    hasSleeve = True
                End If
                'get the cleat size from the actual profile
            ElseIf ComObject.IsKindOf(eClassType.ePlate) Then
                thisPlate = ComObject
                cleatThickness = thisPlate.Thickness
                thisModeler = thisPlate.getAstModeler(eBodyContext.eMaxDetailed)
            End If
        Next
        ' Containment is tested against the world-axis extents of the chosen cleat's detailed
        ' body. For a rotated cleat, that box is larger than the solid itself.
        If Not thisModeler Is Nothing Then
            If thisModeler.IsNull = False Then
                Dim pt1 As New Point3d
                Dim pt2 As New Point3d
                Dim obbox As Extents = New Extents()
                obbox = thisModeler.GeomExtens()
                pt1 = obbox.MinPoint()
                pt2 = obbox.MaxPoint()
                ' All six comparisons are inclusive, so a point lying on a box face counts as
                ' inside.
                basePointInSideTheCleat = pt1.x <= basePoint.x AndAlso basePoint.x <= pt2.x AndAlso pt1.y <= basePoint.y AndAlso basePoint.y <= pt2.y AndAlso pt1.z <= basePoint.z AndAlso basePoint.z <= pt2.z
            End If
        End If
        Return cleatThickness
    End Function

    ''' <summary>
    ''' Fires two rays along thisCS Y: one from refPoint and one from refPoint shifted by dist along
    ''' thisCS Z. It returns True when both hit the rail at depths that differ by less than EPS.
    ''' With depths 42.0 and 44.5 and the default EPS of 3, the result is True; with 42 and 46 it is
    ''' False. A miss on either ray returns False.
    ''' </summary>
    Private Function CheckRailFlange(ByVal thisCS As CS3d, ByVal thisRail As StraightBeam, ByVal refPoint As Point3d, ByVal dist As Double, Optional ByVal EPS As Double = 3) As Boolean
        'shoot an axis in the direction of y thisCS.
        Dim dist1 As Double
        Dim dist2 As Double
        Dim pt As New Point3d
        Dim thisAxis As Axis
        Dim SSLpt As Point3d
        Dim UnitVector As New Vector3d
        SSLpt = New Point3d

        thisAxis = New Axis(thisCS.YAxis, refPoint)
        If Not thisAxis.IntersectWithBeam(thisRail, pt, eBodyContext.eNormal, True, False) Then Return False
        dist1 = refPoint.DistanceTo(pt)

        SSLpt.setFrom(refPoint)

        UnitVector.setFrom(thisCS.ZAxis)
        UnitVector.Normalize()

        ' Z is normalised before scaling, so dist is a true length.
        UnitVector.Multiply(dist)
        SSLpt.Add(UnitVector)
        thisAxis = New Axis(thisCS.YAxis, SSLpt)
        If Not thisAxis.IntersectWithBeam(thisRail, pt, eBodyContext.eNormal, True, False) Then Return False
        dist2 = SSLpt.DistanceTo(pt)

        'both values should be the same although there is an epsilon diff.
        If Math.Abs(dist1 - dist2) < EPS Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Compares the distance from toPoint to the bolt origin with a strict less-than; a Nothing
    ''' bolt gives False.
    ''' </summary>
    Private Function IsBoltsNearBy(ByVal thisBolt As Bolt, ByVal toPoint As Point3d, ByVal nDist As Double)
        If thisBolt Is Nothing Then Return False
        If toPoint.DistanceTo(CType(thisBolt.cs.Origin, Point3d)) < nDist Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Measures the member's depth along system Y at BtmRefPoint. The first ray, going +Y, finds
    ''' the near face. A second ray starts 999 units further along and points back in -Y to find the
    ''' far face. The result is the difference of their system-frame y values, for example 108 - 100
    ''' = 8. A far face more than 999 beyond the near hit is not reached by the return ray.
    ''' </summary>
    Private Function GetFlangeWidth(ByVal CRmember As StraightBeam, ByVal BtmRefPoint As Point3d) As Double
        Dim TCurve As Point3d

        Dim TAxis As New Axis
        TAxis.Direction.setFrom(m_SystemCS.YAxis)
        TAxis.Origin.setFrom(BtmRefPoint)

        Dim BRes As Boolean = False
        TCurve = New Point3d

        BRes = TAxis.IntersectWithBeam(CRmember, TCurve, eBodyContext.eNormal, True, False)

        If BRes = False Then
            ' A miss aborts the whole rule, and the exception passes up through
            ' GetRailCleatThickness.
            Throw New CancelRuleException()
        End If

        Dim Pnt As New Point3d
        Pnt.setFrom(TCurve)

        Dim ZVec As New Vector3d
        ZVec.setFrom(m_SystemCS.YAxis)
        ZVec.Normalize()
        ZVec.Multiply(999.0)
        TCurve.Add(ZVec)

        'Invert direction of the vector
        ZVec.Multiply(-1.0)
        TAxis.Direction.setFrom(ZVec)
        TAxis.Origin.setFrom(TCurve)

        ' The return ray uses the unnotched body while the first ray used the normal body, so
        ' notches on the far side do not shorten the result.
        BRes = TAxis.IntersectWithBeam(CRmember, TCurve, eBodyContext.eUnNotched, True, False)

        If BRes = False Then
            Throw New CancelRuleException()
        End If

        'Transform points
        Pnt.TransformBy(m_SystemCS.Matrix3d.Inverse)
        TCurve.TransformBy(m_SystemCS.Matrix3d.Inverse)

        Return TCurve.y - Pnt.y
    End Function

    ''' <summary>
    ''' Builds a rectangular fin plate at refPnt, dropped to the level of levelPnt, with a length
    ''' taken from the distance to the column plus rail gauge offsets. It then bolts the plate to
    ''' the strut and welds it to m_SupportingColumn, and all three objects go into m_ResultObjects.
    ''' </summary>
    Private Sub CreateFinPlate(ByVal column As StraightBeam, ByVal strut As StraightBeam, ByVal strutData As ColdRolledStrut, ByVal refPnt As Point3d, ByVal levelPnt As Point3d)
        'Fin plate detail start up
        Dim FinPlateCS As New CS3d()
        Dim TempCS As New CS3d()
        Dim ZVector As New Vector3d()
        Dim thisAxis As Axis
        Dim TBolt As Bolt
        Dim TWeld As Weld
        Dim projLevel As Point3d = New Point3d()
        Dim levelPlane As New plane()
        Dim ndist As Double
        Dim proj_dist As Double
        Dim BoltsInArray As AstObjectsArr
        Dim ThePlate As Plate

        TempCS.setFrom(m_SystemCS)

        'Project level
        levelPlane.CreateFromPointAndNormal(levelPnt, TempCS.YAxis)
        projLevel.setFrom(refPnt)
        ' refPnt is projected onto the plane through levelPnt with normal system Y, which places
        ' the plate at level height.
        projLevel.orthoProject(levelPlane)

        ZVector.setFrom(TempCS.XAxis)
        ZVector.Normalize()
        ' The sideways offset along system X is ±25 (75/3) on the wide face and ±8 otherwise, and
        ' the change of handing flips the sign.
        If VRatColumnFixingFace = "Wide" Then
            If VRatColumnChangeHanding Then
                ZVector.Multiply(75 / 3.0)
            Else
                ZVector.Multiply(-75 / 3.0)
            End If
        Else
            If VRatColumnChangeHanding Then
                ZVector.Multiply(-8.0)
            Else
                ZVector.Multiply(8.0)
            End If
        End If
        projLevel.Add(ZVector)

        'Initialize the Local CS object
        FinPlateCS.setFrom(TempCS)
        FinPlateCS.Origin = projLevel

        Dim col As New Point3d
        col.setFrom(projLevel)

        'Find the location of the column
        thisAxis = New Axis(TempCS.ZAxis, projLevel)

        Dim colPnt As New Point3d()
        ' A ray along system Z from the offset point finds the column; a miss cancels the rule
        ' with a message.
        Dim ires As Boolean = thisAxis.IntersectWithBeam(column, colPnt, eBodyContext.eNormal, True, False)

        If Not ires Then
            Throw New CancelRuleException(" Fin plate is not intersecting the supporting column. ")
        End If

        projLevel.setFrom(colPnt)
        projLevel.TransformBy(TempCS.Matrix3d.Inverse)
        ' proj_dist is the absolute z of the column hit in the m_SystemCS frame.
        proj_dist = Math.Abs(projLevel.z)

        ' Example: with proj_dist 100, Height 200, GaugeLine1 40, GaugeLine2 60, CSRotation 20 and
        ' end distance 30, ndist = 100 + (200 - 40 - 30 - 20) + 30 = 240.
        ndist = proj_dist + (m_RailData.Height - m_RailData.GaugeLine1 - (m_RailData.GaugeLine2 / 2.0) - strutData.Cleat.CSRotation) + VRatColumnPlateEndDistance
        'Move the local CS origin (projLevel) to the fin plate side
        projLevel.setFrom(FinPlateCS.Origin)
        ZVector.setFrom(TempCS.ZAxis)
        ZVector.Normalize()
        ' The plate origin moves along Z by (ndist - 2·proj_dist)/2, which is 20 units with the
        ' numbers above.
        ZVector.Multiply((ndist - (2.0 * proj_dist)) / 2.0)
        projLevel.Add(ZVector)
        FinPlateCS.Origin = projLevel
        'Creating role
        If VRatColumnChangeHanding Then
            ' A quarter turn about Y lays the plate's length along Z, and the sign of the turn
            ' follows the handing.
            FinPlateCS.RotateCSAroundY(Math.PI / 2.0)
        Else
            FinPlateCS.RotateCSAroundY(-Math.PI / 2.0)
        End If

        ' m_RailCount is appended to the role name, so each rail's plate gets its own role.
        m_FinPlateRole = ConstructionHelpers.ConstructRole(FinPlateRoleName + "#9" + CStr(m_RailCount), eClassType.ePlate, False)
        'Creating plate on the newly created function
        ThePlate = CreateASObjects.CreateRectangularPlate(m_FinPlateRole, VRatColumnPlateWidth, ndist, VRatColumnPlateThickness, FinPlateCS)

        'Setting plate weight attributes
        ThePlate.Material = FinPlateMaterial
        ThePlate.Coating = FinPlateCoating
        ThePlate.Denotation = FinPlateName
        ThePlate.Note = FinPlateOthers
        ' An empty commodity string leaves ItemNumber untouched.
        If FinPlateCommodity <> "" Then
            ThePlate.ItemNumber = FinPlateCommodity
        End If
        ThePlate.Assembly = LotOrPhase

        m_ResultObjects.Add(ThePlate)

        'Working on bolt position
        projLevel.setFrom(colPnt)

        ZVector.setFrom(TempCS.ZAxis)
        ZVector.Normalize()
        ' The bolt origin is set from the column hit along Z by ndist minus the end distance minus
        ' half of Cleat.Rotation. With the numbers above and Rotation 70, that is 240 - 30 - 35 =
        ' 175.
        ZVector.Multiply(ndist - VRatColumnPlateEndDistance - (strutData.Cleat.Rotation / 2.0))

        projLevel.Add(ZVector)
        FinPlateCS.Origin = projLevel

        TBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade,
                                                BoltsType,
                                                strutData.Cleat.Rotation, 0.0,
                                                2.0, 1.0,
                                                strutData.BoltDiameter, FinPlateCS)


        TBolt.AssemblyLocation = eAssembleLocation.eOnFirstAndSecondSelectedObject
        TBolt.BoltSet = BoltsAssembly
        TBolt.SetHoleTolerance(2.0, True)

        BoltsInArray = ThisJoint.CreateObjectsArray
        BoltsInArray.Add(strut)
        BoltsInArray.Add(ThePlate)
        ' Strut first, then plate, matching the first-and-second assembly location set on the
        ' bolt.
        TBolt.Connect(BoltsInArray, eAssembleLocation.eOnFirstAndSecondSelectedObject)

        m_ResultObjects.Add(TBolt)

        Dim WeldsInArray As AstObjectsArr = ThisJoint.CreateObjectsArray
        WeldsInArray.Add(ThePlate)
        WeldsInArray.Add(m_SupportingColumn)


        ' The weld frame is reset to the unrotated system axes at the column hit, discarding the
        ' plate rotation and the bolt origin.
        FinPlateCS.setFrom(TempCS)
        FinPlateCS.Origin = colPnt

        TWeld = ThisJoint.CreateWeld(m_WeldsRole, CType(UpperWeldType, eWeldType),
                                     UpperWeldSize, colPnt, FinPlateCS)


        TWeld.AssemblyLocation = eAssembleLocation.eOnFirstAndSecondSelectedObject
        ' Both seams are given FinPlateWeldSize and the plate thickness, while the size passed
        ' when the weld was created was UpperWeldSize.
        TWeld.ChangeSeamType(eWeldSeam.eSeam1, CType(UpperWeldType, eWeldType), CType(UpperWeldSurfaceShape, eWeldSurface), CType(UpperWeldPreparation, eWeldSeamExecType), FinPlateWeldSize, VRatColumnPlateThickness)
        TWeld.ChangeSeamType(eWeldSeam.eSeam2, CType(LowerWeldType, eWeldType), CType(LowerWeldSurfaceShape, eWeldSurface), CType(LowerWeldPreparation, eWeldSeamExecType), FinPlateWeldSize, VRatColumnPlateThickness)
        TWeld.ChangeWeldInfos(WeldSingleLength, 1, WeldText)
        TWeld.Connect(WeldsInArray, eAssembleLocation.eOnFirstAndSecondSelectedObject)

        m_ResultObjects.Add(TWeld)

    End Sub

End Class
