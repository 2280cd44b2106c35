Imports System
Imports System.Math
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary

Partial Public Class UltraRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

#Region "Variables"
#End Region

#Region "Functions"
    ''' <summary>
    ''' Calculates the X distance of the cleat to the system cs.
    ''' </summary>
    ''' <param name="cleat">The base to calculate from.</param>
    ''' <returns>The X distance of the cleat to the System CS.</returns>
    ''' <remarks></remarks>
    Private Function GetCleatDistToSysCS(ByVal cleat As StraightBeam) As Double
        Dim tmpBolt As Bolt = Nothing
        Dim tmpPoint As DSCGEOMCOMLib.Point3d

        'Gets the webbolt of the cleat.
        tmpBolt = GetCleatWebBolt(cleat)
        If tmpBolt Is Nothing Then
            MsgBox(DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation, ApplicationTitle)
            ' The rule is cancelled after the message, so callers never get a distance without a
            ' web bolt.
            Throw New CancelRuleException
        End If

        tmpPoint = New DSCGEOMCOMLib.Point3d
        tmpPoint = tmpBolt.cs.Origin
        ' The bolt origin is brought into System CS coordinates, so the returned X is the distance
        ' along the system X axis.
        tmpPoint.TransformBy(SystemCS.Matrix3d.Inverse)

        Return tmpPoint.x
    End Function

    ''' <summary>
    ''' Gets the connected bolt that has the Z axis parallel with Y axis.
    ''' </summary>
    ''' <param name="cleat">The cleat to start at.</param>
    ''' <returns>The bolt.</returns>
    ''' <remarks></remarks>
    Private Function GetCleatWebBolt(ByVal cleat As StraightBeam) As Bolt
        Dim tmpIface As AstObjectsArr
        Dim tmpBolt As Bolt
        Dim tmpObj As IAstObject
        Dim returnBolt As Bolt = Nothing
        Dim tmpCS As CS3d
        Dim tmpPoint As DSCGEOMCOMLib.CS3d
        Dim i As Integer

        tmpIface = cleat.GetConnectedObjects()
        If tmpIface Is Nothing OrElse (tmpIface.Count < 1) Then
            Return returnBolt
        End If

        'Gets the CS to the current PurlinTie.
        tmpCS = New CS3d
        ' If neither eaves flag is set, tmpCS stays the freshly constructed CS3d and its Y axis is
        ' used for the test.
        If Me.IsEavesBeam Then
            tmpCS = Me.EavesBeam.getSysCSStart
        ElseIf Me.IsRidgeEavesBeam Then
            tmpCS = Me.RidgeEavesBeam.getSysCSStart
        End If

        i = 0
        tmpPoint = New DSCGEOMCOMLib.CS3d
        For i = 0 To tmpIface.Count - 1
            tmpObj = tmpIface(i)
            ' Only sleeves, hole patterns and bolt patterns are tested; other connected objects
            ' are skipped.
            If Not tmpObj.IsKindOf(eClassType.ClassSleeve) AndAlso Not tmpObj.IsKindOf(eClassType.ClassHolePattern) AndAlso _
                    Not tmpObj.IsKindOf(eClassType.ClassBoltPattern) Then
                Continue For
            End If

            tmpBolt = tmpObj
            tmpPoint = tmpBolt.cs
            ' The first match in connection order is returned, so if several bolts qualify, that
            ' order decides which one wins.
            If tmpPoint.ZAxis.IsParallelWith(tmpCS.YAxis) Then
                'The return bolt is of the purlin.
                Return tmpBolt
            End If
        Next

        ' Nothing when no connected bolt matches; callers must handle that.
        Return returnBolt

    End Function

    ''' <summary>
    ''' eBeam is used without a check, so callers must pass a beam; only a missing cleat returns
    ''' Nothing.
    ''' </summary>
    Private Function GetCleatWebBolt(ByVal cleat As StraightBeam, ByVal eBeam As StraightBeam) As Bolt
        Dim tmpIface As AstObjectsArr
        Dim tmpBolt As Bolt
        Dim tmpObj As IAstObject
        Dim returnBolt As Bolt = Nothing
        Dim tmpCS As CS3d
        Dim tmpPoint As DSCGEOMCOMLib.CS3d
        Dim i As Integer

        If cleat Is Nothing Then
            Return returnBolt
        End If

        tmpIface = cleat.GetConnectedObjects()
        If tmpIface Is Nothing OrElse (tmpIface.Count < 1) Then
            Return returnBolt
        End If

        'Gets the CS to the current PurlinTie.
        tmpCS = New CS3d
        tmpCS = eBeam.getSysCSStart

        i = 0
        tmpPoint = New DSCGEOMCOMLib.CS3d
        For i = 0 To tmpIface.Count - 1
            tmpObj = tmpIface(i)
            If Not tmpObj.IsKindOf(eClassType.ClassSleeve) AndAlso Not tmpObj.IsKindOf(eClassType.ClassHolePattern) AndAlso _
                    Not tmpObj.IsKindOf(eClassType.ClassBoltPattern) Then
                Continue For
            End If

            tmpBolt = tmpObj
            tmpPoint.setFrom(tmpBolt.cs)
            If tmpPoint.ZAxis.IsParallelWith(tmpCS.YAxis) Then
                'The return bolt is of the purlin.
                Return tmpBolt
            End If
        Next

        Return returnBolt
    End Function

#End Region

#Region "Methods"

    ''' <summary>
    ''' Places one tie between Purlins(m_PurlinCount) and Purlins(m_PurlinCount + 1), so
    ''' m_PurlinCount + 1 must be a valid purlin index.
    ''' </summary>
    Private Sub CreateUltraPurlinTie(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut)
        Dim direction As Integer = 1
        Dim tmpIsoffSet As Boolean
        Dim PurlinTieBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim tmpRole As Role
        Dim typeOfHoleFormed As Integer
        Dim intersectPoint As Point3d
        Dim canIntersect As Boolean
        Dim purlinStartPoint As Point3d
        Dim purlinEndPoint As Point3d
        Dim pPurlin As AstSTEELAUTOMATIONLib.StraightBeam
        Dim nPurlin As AstSTEELAUTOMATIONLib.StraightBeam
        Dim tmpHole As AstSTEELAUTOMATIONLib.Hole
        Dim i As Integer
        Dim tmpSettingOut As Double

        ' Hook bolts mirror every gauge-line offset below.
        If CladdingFixing = "HookBolts" Then
            direction = -1
        End If

        'Get the running CS.
        Dim tmpCS As New CS3d
        Dim tmpVector3d As Vector3d
        Dim tmpPoint3d As Point3d

        tmpCS.setFrom(SystemCS)

        tmpVector3d = New Vector3d
        tmpPoint3d = New Point3d

        'Translate the csTemp to current Setting-Out.
        tmpVector3d.setFrom(tmpCS.XAxis)
        tmpVector3d.Normalize()
        ' For example, SettingOut = 1500 moves the origin 1500 along system X.
        tmpVector3d.Multiply(SettingOut)
        tmpPoint3d.setFrom(tmpCS.Origin)
        tmpPoint3d.Add(tmpVector3d)
        tmpCS.Origin = tmpPoint3d

        'Create purlinTie.
        purlinEndPoint = New Point3d
        purlinStartPoint = New Point3d
        pPurlin = Me.Purlins(m_PurlinCount)
        nPurlin = Me.Purlins(m_PurlinCount + 1)
        ' Y = -999999 starts the axis well before the purlins so that it can cross both. Z is
        ' midway between the gauge lines, e.g. GaugeLine1 40 and GaugeLine2 60 give 70.
        purlinStartPoint.Create(0, -999999, Me.PurlinData.GaugeLine1 + Me.PurlinData.GaugeLine2 / 2)
        purlinStartPoint.TransformBy(tmpCS.Matrix3d)

        'Create a axis that intersects with the two purlins to get the full length of the purlinTie.
        Dim purlinTieAxis As New ASBaseLibrary.Axis
        purlinTieAxis.Direction.setFrom(tmpCS.YAxis)
        purlinTieAxis.Origin.setFrom(purlinStartPoint)

        'Get the start point.
        canIntersect = False
        intersectPoint = New Point3d

        canIntersect = purlinTieAxis.IntersectWithBeam(pPurlin, intersectPoint, eBodyContext.NormalBody, True, False)
        If Not canIntersect Then
            Throw New ASBaseLibrary.CancelRuleException("No intersection point was found.")
        End If
        purlinStartPoint.setFrom(intersectPoint)

        'get the end point.
        canIntersect = purlinTieAxis.IntersectWithBeam(nPurlin, intersectPoint, eBodyContext.NormalBody, True, False)
        If Not canIntersect Then
            Throw New ASBaseLibrary.CancelRuleException("No intersection point was found.")
        End If
        purlinEndPoint.setFrom(intersectPoint)

        'Create points for the purlinTie to be created.
        Dim startPoint As New Point3d
        Dim endPoint As New Point3d

        'Start point.
        startPoint.setFrom(purlinStartPoint)
        tmpVector3d.setFrom(tmpCS.ZAxis)
        tmpVector3d.Normalize()
        ' With direction 1 and GaugeLine2 = 60, the start drops 30 to GaugeLine1 and the end rises
        ' 30 to GaugeLine1 + GaugeLine2. Hook bolts swap these, so the tie runs between opposite
        ' gauge lines.
        tmpVector3d.Multiply(Me.PurlinData.GaugeLine2 / -2 * direction)
        startPoint.Add(tmpVector3d)

        'End point.
        endPoint.setFrom(purlinEndPoint)
        ' The same vector is reused negated, so the end offset always mirrors the start offset.
        tmpVector3d.Multiply(-1)
        endPoint.Add(tmpVector3d)

        'Create a cs for the purlinTie to be created.
        Dim tieCS As New CS3d
        tieCS.setFrom(tmpCS)
        ' Rotation order matters: Z first, then X, gives the tie's section orientation.
        tieCS.RotateCSAroundZ(Math.PI / 2)
        tieCS.RotateCSAroundX(Math.PI / 2)

        'Create a role for the purlinTie.
        m_SagBarRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(Me.PurlinTieModelRoleName & "#42" & m_PurlinCount & m_RowCount, eClassType.ClassStraightBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_SagBarRole)

        'Purlintie it self.
        PurlinTieBeam = Me.ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_SagBarRole, startPoint, endPoint, tieCS)
        PurlinTieBeam.SetBeamRefAxis(eProfRefAxis.Parallel)
        PurlinTieBeam.BeamOffsetX = StrutData.Offset * -1
        PurlinTieBeam.Material = PurlinTieMaterial
        PurlinTieBeam.Coating = PurlinTieCoating
        PurlinTieBeam.Denotation = PurlinTieName
        PurlinTieBeam.Note = PurlinTieOthers
        ' An empty commodity leaves the item number unchanged.
        If PurlinTieCommodity <> "" Then
            PurlinTieBeam.ItemNumber = PurlinTieCommodity
        End If
        PurlinTieBeam.IsMainPart = True
        PurlinTieBeam.MainPartPrefix = PurlinTiePrefix
        PurlinTieBeam.Assembly = LotOrPhase
        Me.ResultObjects.Add(PurlinTieBeam)

        'Add a notch at both ends of the purlinTie.
        CreatePurlinTieNotch(PurlinTieBeam, eBeamEnd.BeamStart, SystemCS, ResultObjects, 0.0)
        CreatePurlinTieNotch(PurlinTieBeam, eBeamEnd.BeamEnd, SystemCS, ResultObjects, 0.0)

        'Try to create a hole here.
        tieCS.setFrom(tmpCS)
        tieCS.Origin = purlinStartPoint
        tieCS.RotateCSAroundX(Math.PI / 2)

        'Edit the hole that is create at the start of the purlinTie.
        typeOfHoleFormed = 2
        tmpIsoffSet = False
        tmpSettingOut = 0
        ' The m_PurlinCount > 1 guard keeps the index m_PurlinCount - 2 from going negative.
        If m_PurlinCount > 1 AndAlso m_IsDiagonalBrace(m_PurlinCount - 2, Me.m_NumberOfRows) Then
            ' On purlin 2 an SRS offset row suppresses the offset.
            If m_PurlinCount <> 2 OrElse Not m_IsSRSOffset(Me.m_RowCount) Then
                tmpIsoffSet = True
            End If
        End If
        ' Cumulative eaves brace positions are matched within 2. For example, 1000, 1500 and 1500
        ' give 1000, 2500 and 4000, so SettingOut 2501 matches. Three entries must exist.
        If m_PurlinCount = 0 AndAlso Me.IsEavesBeam Then
            tmpSettingOut = 0
            For i = 0 To 2
                tmpSettingOut += Me.m_EavesBraceSettingOuts(i)
                If Math.Abs(SettingOut - tmpSettingOut) < 2 Then
                    tmpIsoffSet = True
                    Exit For
                End If
            Next
        End If
        If tmpIsoffSet Then
            typeOfHoleFormed = 1
            ' The start hole shifts by -GaugeLine2/2 and the end hole by +GaugeLine2/2, each
            ' flipped for hook bolts.
            tmpVector3d.Create(0, Me.PurlinData.GaugeLine2 / -2, 0)
            If CladdingFixing = "HookBolts" Then
                tmpVector3d.Multiply(-1)
            End If
            tieCS.TranslateCS(tmpVector3d)
        End If

        ' This role is shared by the start and end holes.
        tmpRole = ASBaseLibrary.ConstructionHelpers.ConstructRole("Hole", eClassType.ClassHole, False)

        ' The hole diameter is bolt diameter plus 2, e.g. 12 gives 14. A start hole is always
        ' drilled in pPurlin.
        tmpHole = pPurlin.CreateHolePattern(tmpRole, eHoleType.BeamHole, ePatternArranger.ArrangeRectangular, StrutData.BoltDiameter + 2, eBeamEnd.BeamNotDefined, tieCS)
        tmpHole.SetRectangularArrangerInfo(0, Me.PurlinData.GaugeLine2, 1, typeOfHoleFormed)
        Me.ResultObjects.Add(tmpHole)
        'Setting up variable for creating the second hole.
        typeOfHoleFormed = 2
        tmpIsoffSet = False

        'Try to create a hole here.
        tieCS.setFrom(tmpCS)
        tieCS.Origin = purlinEndPoint
        tieCS.RotateCSAroundX(Math.PI / 2)

        ' The guard keeps m_PurlinCount + 2 inside the purlin range.
        If m_PurlinCount < Me.NumberOfPurlins - 2 AndAlso m_IsDiagonalBrace(m_PurlinCount + 2, Me.m_NumberOfRows) Then
            tmpIsoffSet = True
        End If
        ' Only the last tie checks ridge eaves bracing, against the first three m_SettingOutUpper
        ' entries summed.
        If m_PurlinCount = Me.NumberOfPurlins - 2 AndAlso Me.IsRidgeEavesBeam Then
            tmpSettingOut = 0
            For i = 0 To 2
                tmpSettingOut += Me.m_SettingOutUpper(i)
                If Math.Abs(SettingOut - tmpSettingOut) < 2 Then
                    tmpIsoffSet = True
                    Exit For
                End If
            Next
        End If

        If tmpIsoffSet Then
            typeOfHoleFormed = 1
            tmpVector3d.Create(0, Me.PurlinData.GaugeLine2 / 2, 0)
            If CladdingFixing = "HookBolts" Then
                tmpVector3d.Multiply(-1)
            End If
            tieCS.TranslateCS(tmpVector3d)
        End If

        ' In all other cases this call drills no hole in nPurlin.
        If m_PurlinCount = Me.NumberOfPurlins - 2 OrElse typeOfHoleFormed = 1 Then
            Dim theHole As AstSTEELAUTOMATIONLib.Hole = nPurlin.CreateHolePattern(tmpRole, eHoleType.BeamHole, ePatternArranger.ArrangeRectangular, StrutData.BoltDiameter + 2, eBeamEnd.BeamNotDefined, tieCS)
            theHole.SetRectangularArrangerInfo(0, Me.PurlinData.GaugeLine2, 1, typeOfHoleFormed)
            Me.ResultObjects.Add(theHole)
        End If
    End Sub

    ''' <summary>
    ''' Creates a notch and a shortening at the given end of a PurlinTie.
    ''' </summary>
    ''' <param name="tie">The beam to notch.</param>
    ''' <param name="bEnd">The beamEnd to notch.</param>
    ''' <param name="sysCS">The CS in the system.</param>
    ''' <param name="resObjes">The list the created objects are added to.</param>
    ''' <param name="offset">The offset along the X axis of the beam end.</param>
    ''' <remarks></remarks>
    Friend Shared Sub CreatePurlinTieNotch(ByRef tie As StraightBeam, ByVal bEnd As eBeamEnd, ByVal sysCS As CS3d, ByRef resObjes As AstObjectsArr, Optional ByVal offset As Double = 0.0)
        Dim cs As New CS3d
        Dim pointArray As Point3dArray
        Dim P0, P1, P2, P3, P4, P5, P6 As Point3d
        Dim plane As DSCGEOMCOMLib.plane

        ' Works in the tie-end CS, moved by offset along its X axis. The end's looks back into the
        ' tie; the start's is turned to look out of it, so the mirrored contours below both reach
        ' past their purlin hole and the tie's two ends come out alike.
        cs.setFrom(tie.getSysCSAt(bEnd))
        If bEnd = eBeamEnd.BeamStart Then cs.RotateCSAroundY(Math.PI)

        Dim vector As Vector3d = New Vector3d
        vector.Create(offset, 0, 0)
        cs.TranslateCS(vector)

        pointArray = New Point3dArray
        P0 = New Point3d
        P1 = New Point3d
        P2 = New Point3d
        P3 = New Point3d
        P4 = New Point3d
        P5 = New Point3d
        P6 = New Point3d

        ' The start and end contours are mirror images in X, so each notch cuts from its own end.
        If bEnd = eBeamEnd.BeamStart Then
            P0.Create(-1.5, 3.5, 0)
            P1.Create(-3.7, 16.0, 0)
            P2.Create(-3.7, 18.0, 0)
            P3.Create(31.5, 18.0, 0)
            P4.Create(31.5, 5.5, 0)
            P5.Create(2.1, 6.9, 0)
            P6.Create(1.5, 3.5, 0)
        Else
            P0.Create(1.5, 3.5, 0)
            P1.Create(3.7, 16.0, 0)
            P2.Create(3.7, 18.0, 0)
            P3.Create(-31.5, 18.0, 0)
            P4.Create(-31.5, 5.5, 0)
            P5.Create(-2.1, 6.9, 0)
            P6.Create(-1.5, 3.5, 0)
        End If

        ' Points must be in world coordinates before the plane on P4 is built below.
        P0.TransformBy(cs.Matrix3d)
        P1.TransformBy(cs.Matrix3d)
        P2.TransformBy(cs.Matrix3d)
        P3.TransformBy(cs.Matrix3d)
        P4.TransformBy(cs.Matrix3d)
        P5.TransformBy(cs.Matrix3d)
        P6.TransformBy(cs.Matrix3d)

        pointArray.Add(P0)
        pointArray.Add(P1)
        pointArray.Add(P2)
        pointArray.Add(P3)
        pointArray.Add(P4)
        pointArray.Add(P5)
        pointArray.Add(P6)
        ' P0 is repeated to close the contour.
        pointArray.Add(P0)

        Dim tmpRole As Role = ASBaseLibrary.ConstructionHelpers.ConstructRole("Not_Visible", eClassType.ClassBeamContourNotch, False)
        Dim notch As AstSTEELAUTOMATIONLib.BeamContourNotch

        notch = tie.addBeamContourNotch(tmpRole, bEnd, pointArray, sysCS.XAxis)
        resObjes.Add(notch)

        'Create a shortening at the bottom.
        Dim tmpShort As BeamShortening

        plane = New DSCGEOMCOMLib.plane
        ' The shortening plane passes through P4, so it cuts at the notch's far edge.
        plane.CreateFromPointAndNormal(P4, cs.XAxis)

        tmpShort = tie.addBeamShortening(bEnd, plane)
        resObjes.Add(tmpShort)
    End Sub

#End Region

End Class
