' Builds one diagonal anti-sag brace as a straight beam between a bottom and a top point, then
' adds its two end shortenings and, in most cases, an end cleat with one hole and a single bolt.
' The endpoints are first shifted in the joint's coordinate system according to whether the brace
' is heavy or middle and which connection type is set. The brace's angle to the system X axis is
' then checked against the configured limits. Each created object is appended to ResultObjects.
' The brace and cleat role fields are rebuilt on every call, so they hold the side and counts of
' the latest brace.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports ASBaseLibrary.Constants
Imports ASBaseLibrary.ConstName
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.GeneralHelper
Imports ASBaseLibrary.Debugging
Imports ASBaseLibrary.Collections
Imports ASBaseLibrary.StatusBarProgress
Imports ASBaseLibrary.GeometryHelper
Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1

    '*********************************************************************
    'MODEL_ROLE
    '*********************************************************************
    ''' <summary>
    ''' Returns True when the brace is built normally. A negative multiFactor selects the Rafter1
    ''' side and a positive one the Rafter2 side. An out-of-range angle on a cantilever returns
    ''' False before anything is created. Otherwise the brace is still created with a placeholder
    ''' section and False is returned.
    ''' </summary>
    Private Function CreateUltraSingleBrace(ByVal multiFactor As Double, ByVal settingOut As Double, _
                                            ByVal BottomPoint As DSCGEOMCOMLib.Point3d, _
                                            ByVal TopPoint As DSCGEOMCOMLib.Point3d, _
                                            Optional ByVal IsMiddle As Boolean = False) As Boolean

        Dim vBS As AstSTEELAUTOMATIONLib.StraightBeam
        Dim vShortening As AstSTEELAUTOMATIONLib.BeamShortening
        Dim sBraceSectionClassName, sBraceSectionName As String
        Dim BraceRole As AstSTEELAUTOMATIONLib.Role
        Dim isUseHeavy As Boolean

        ' The result starts True; only the angle check below sets it False, or returns False early
        ' for a cantilever.
        CreateUltraSingleBrace = True
        Dim directionVector As New DSCGEOMCOMLib.Vector3d
        Dim acsPrim As New DSCGEOMCOMLib.CS3d
        ' All axis offsets below are taken from acsPrim, which is set from the joint's system CS.
        Call acsPrim.setFrom(Me.SystemCS)
        Dim BottomPointModify As New DSCGEOMCOMLib.Point3d
        Dim TopPointModify As New DSCGEOMCOMLib.Point3d
        isUseHeavy = False

        '*********************************************************************
        'MODEL_ROLE
        '*********************************************************************
        If (multiFactor < 0) Then
            ' Both roles are rebuilt on every call. The negative side appends m_PurlinCount and
            ' m_RowCount to the name, while the positive side appends m_RowCount twice, so the two
            ' sides get different role names: counts 3 and 2 give suffixes #932 and #9322.
            m_DiagonalBraceStadardRole = ConstructRole(DiagonalBraceModelRoleNameDB & "#9" & m_PurlinCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.StraightBeamType, False)
            Call EnableBeamAttributes(m_DiagonalBraceStadardRole)
            m_DiagonalBraceHeavyRole = ConstructRole(DiagonalBraceModelRoleNameDB2E & "#10" & m_PurlinCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.StraightBeamType, False)
            Call EnableBeamAttributes(m_DiagonalBraceHeavyRole)
        Else
            m_DiagonalBraceStadardRole = ConstructRole(DiagonalBraceModelRoleNameDB & "#9" & m_PurlinCount & m_RowCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.StraightBeamType, False)
            Call EnableBeamAttributes(m_DiagonalBraceStadardRole)
            m_DiagonalBraceHeavyRole = ConstructRole(DiagonalBraceModelRoleNameDB2E & "#10" & m_PurlinCount & m_RowCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.StraightBeamType, False)
            Call EnableBeamAttributes(m_DiagonalBraceHeavyRole)
        End If

        ' Heavy braces are used for the HDSRS main strut, or for a tiled roof without steel deck
        ' steeper than 30; isUseHeavy then drives the endpoint offsets, shortening, cleat and bolt
        ' choices below.
        If ((m_MainStrutType = "ROOF_HDSRS") _
            OrElse ((CladdingType = "TiledNoSteelDeck") AndAlso (RoofSlope > 30))) Then
            BraceRole = m_DiagonalBraceHeavyRole
            isUseHeavy = True
        Else
            BraceRole = m_DiagonalBraceStadardRole
        End If

        ' The bottom point is pushed along the system Y axis by the strut's CSRotation for a heavy
        ' brace, or by the brace's OffsetZ otherwise.
        Call BottomPointModify.setFrom(BottomPoint)
        Call directionVector.setFrom(acsPrim.YAxis)
        Call directionVector.Normalize()
        If isUseHeavy = True Then
            Call directionVector.Multiply(Me.m_DBStrutData.CSRotation)
        Else
            Call directionVector.Multiply(Me.m_DiagonalBrace.OffsetZ)
        End If

        Call BottomPointModify.Add(directionVector)
        ' Negating leaves directionVector pointing along -Y with the same length; the standard
        ' middle branch and the Purlincleat branch reuse it in that state.
        Call directionVector.Multiply(-1)
        Call TopPointModify.setFrom(TopPoint)

        ' This is the default section. A standard middle brace switches to the double section, and
        ' an out-of-range angle switches to a placeholder.
        sBraceSectionClassName = Me.m_DiagonalBrace.ClassName
        sBraceSectionName = Me.m_DiagonalBrace.SectionName

        If (IsMiddle = True) Then
            If isUseHeavy = True Then
                ' Heavy middle brace: both ends are moved by the same Y amount in opposite
                ' directions, the bottom along +Y and the top along -Y.
                Call BottomPointModify.setFrom(BottomPoint)
                Call directionVector.setFrom(acsPrim.YAxis)
                Call directionVector.Normalize()
                Call directionVector.Multiply(Me.m_DBStrutData.CSRotation)
                Call BottomPointModify.Add(directionVector)
                Call directionVector.Multiply(-1)
                Call TopPointModify.setFrom(TopPoint)
                Call TopPointModify.Add(directionVector)

                ' The bottom then moves along X by minus the cleat offset, with 4.2 added on the
                ' positive side, so the two sides are not exact mirror images.
                Call directionVector.setFrom(acsPrim.XAxis)
                Call directionVector.Normalize()
                If multiFactor < 0 Then
                    Call directionVector.Multiply(-Me.m_DBStrutData.Cleat.Offset)
                Else
                    Call directionVector.Multiply(-Me.m_DBStrutData.Cleat.Offset + 4.2)
                End If
                Call BottomPointModify.Add(directionVector)
                Call directionVector.setFrom(acsPrim.XAxis)
                Call directionVector.Normalize()
                ' The top moves by the signed set-out plus the same cleat shift, with HolesPitchY
                ' added on the negative side and subtracted on the positive side. For example,
                ' settingOut 500 with multiFactor -1 gives -500 - Offset + 4.2 + HolesPitchY.
                If multiFactor < 0 Then
                    Call directionVector.Multiply(settingOut * multiFactor - Me.m_DBStrutData.Cleat.Offset + 4.2 + Me.m_DiagonalBrace.HolesPitchY)
                Else
                    Call directionVector.Multiply(settingOut * multiFactor - Me.m_DBStrutData.Cleat.Offset - Me.m_DiagonalBrace.HolesPitchY)
                End If
                Call TopPointModify.Add(directionVector)
                Call directionVector.setFrom(acsPrim.ZAxis)
                Call directionVector.Normalize()
                ' Both ends are raised by the same Z amount, half of GaugeLine2 less half of the
                ' cleat's Rotation value, so this step does not change the brace's slope.
                Call directionVector.Multiply(Me.PurlinData.GaugeLine2 / 2 - Me.m_DBStrutData.Cleat.Rotation / 2)
                Call BottomPointModify.Add(directionVector)
                Call TopPointModify.Add(directionVector)

            Else
                ' Standard middle brace: the top moves along -Y by OffsetZ, then sideways by the
                ' signed set-out, and the double section is used.
                Call TopPointModify.Add(directionVector)
                Call directionVector.setFrom(acsPrim.XAxis)
                Call directionVector.Normalize()
                Call directionVector.Multiply(settingOut * multiFactor)
                Call TopPointModify.Add(directionVector)

                sBraceSectionClassName = Me.m_DiagonalBrace.DoubleClassName
                sBraceSectionName = Me.m_DiagonalBrace.DoubleSectionName
            End If
        Else
            If Me.DiagonalBraceConnection = "Purlincleat" Then
                ' The vector still points along -Y, so normalizing and scaling it moves the top by
                ' HolesPitchY along -Y.
                Call directionVector.Normalize()
                Call directionVector.Multiply(Me.m_DiagonalBrace.HolesPitchY)
                Call TopPointModify.Add(directionVector)
                Call directionVector.setFrom(acsPrim.XAxis)
                Call directionVector.Normalize()
                ' The X set-out is reduced by HolesPitchX before the sign is applied: settingOut
                ' 600 and HolesPitchX 50 on the negative side give -550.
                Call directionVector.Multiply((settingOut - Me.m_DiagonalBrace.HolesPitchX) * multiFactor)
                Call TopPointModify.Add(directionVector)

                ' A heavy brace's bottom gets the same side-dependent X shift as in the middle
                ' case.
                If isUseHeavy = True Then
                    Call directionVector.setFrom(acsPrim.XAxis)
                    Call directionVector.Normalize()
                    If multiFactor < 0 Then
                        Call directionVector.Multiply(-Me.m_DBStrutData.Cleat.Offset)
                    Else
                        Call directionVector.Multiply(-Me.m_DBStrutData.Cleat.Offset + 4.2)
                    End If
                    Call BottomPointModify.Add(directionVector)
                End If
            Else
                ' For other connections, the top is set out sideways and then dropped along -Z
                ' onto the rafter on its side.
                Call directionVector.setFrom(acsPrim.XAxis)
                Call directionVector.Normalize()
                Call directionVector.Multiply(settingOut * multiFactor)
                Call TopPointModify.Add(directionVector)

                Call directionVector.setFrom(acsPrim.ZAxis)
                Call directionVector.Multiply(-1)

                Dim axBrace As New Axis(directionVector, TopPointModify)
                If multiFactor < 0 Then
                    ' The axis runs through the set-out top point along -Z and is intersected with
                    ' the rafter of the brace's side, with TopPointModify passed in for the
                    ' intersection.
                    Call axBrace.IntersectWithBeam(Rafter1, TopPointModify, 0, True, False)
                Else
                    Call axBrace.IntersectWithBeam(Rafter2, TopPointModify, 0, True, False)
                End If
                ' The top is then offset by DiagonalBraceSetOutX against the side's sign and by
                ' DiagonalBraceSetOutY along -Y. Both values are given in local coordinates and
                ' mapped to model coordinates by acsPrim's matrix.
                Call directionVector.Create(-DiagonalBraceSetOutX * multiFactor, -DiagonalBraceSetOutY, 0)
                Call directionVector.TransformBy(acsPrim.Matrix3d)
                Call TopPointModify.Add(directionVector)

                Dim planeBrace As New DSCGEOMCOMLib.plane
                ' Projecting the bottom onto the plane through the top with normal Z gives both
                ' ends the same local Z.
                Call planeBrace.CreateFromPointAndNormal(TopPointModify, acsPrim.ZAxis)

                Call BottomPointModify.orthoProject(planeBrace)

                If isUseHeavy = True Then
                    Call directionVector.setFrom(acsPrim.XAxis)
                    Call directionVector.Normalize()
                    If multiFactor < 0 Then
                        Call directionVector.Multiply(-Me.m_DBStrutData.Cleat.Offset)
                    Else
                        Call directionVector.Multiply(-Me.m_DBStrutData.Cleat.Offset + 4.2)
                    End If
                    Call BottomPointModify.Add(directionVector)
                End If
            End If
        End If

        Dim dAngle As Double = 0
        ' This is the brace direction from bottom to top. Its angle to the system X axis is
        ' converted to degrees and folded into 0 to 90, so 134 becomes 46 and both sides compare
        ' against the same limits.
        directionVector = TopPointModify.Subtract(BottomPointModify)
        dAngle = directionVector.GetAngle(Me.SystemCS.XAxis)
        dAngle = dAngle * 180 / Math.PI
        If dAngle > 90 Then
            dAngle = 180 - dAngle
        End If
        ' Each limit gets 0.5 degree of tolerance: an angle up to 0.5 below the minimum or above
        ' the maximum still passes.
        If (dAngle + 0.5 < MinAngleOfDiagonalBrace) _
            OrElse ((dAngle - 0.5) > MaxAngleOfDiagonalBrace) Then
            If (IsCantilever) Then
                Return False
            Else
                CreateUltraSingleBrace = False
                sBraceSectionClassName = "Ultra Purlin Cleat"
                sBraceSectionName = "ULT-Unavailable"
            End If
        End If

        Dim acsDiag As New DSCGEOMCOMLib.CS3d
        Call acsDiag.setFrom(acsPrim)
        ' acsDiag is set from acsPrim for the brace and is reset and rotated later for the cleat,
        ' hole and bolt.
        vBS = Me.ThisJoint.CreateStraightBeam(sBraceSectionClassName, sBraceSectionName, BraceRole, BottomPointModify, TopPointModify, acsDiag)
        vBS.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.eTopLeftCorner)
        ' The top-left reference corner and the negated support offset place the profile relative
        ' to the endpoint line.
        vBS.BeamOffsetX = -Me.m_DiagonalBrace.SupportOffsetX
        ' For the HDSRS strut the DB attribute set is used. Otherwise a middle brace takes the
        ' DB2E set and any other brace the DB set. This follows IsMiddle, not isUseHeavy, so a
        ' heavy brace from the tiled-roof rule takes its set by IsMiddle.
        If (m_MainStrutType = "ROOF_HDSRS") Then
            vBS.Material = DiagonalBraceMaterialDB
            vBS.Coating = DiagonalBraceCoatingDB
            vBS.Denotation = DiagonalBraceNameDB
            vBS.Note = DiagonalBraceOthersDB
            ' ItemNumber is only assigned when a commodity value is given.
            If (DiagonalBraceCommodityDB <> "") Then
                vBS.ItemNumber = DiagonalBraceCommodityDB
            End If
            vBS.IsMainPart = True
            vBS.MainPartPrefix = DiagonalBracePrefixDB
            vBS.Assembly = Me.LotOrPhase
        ElseIf (IsMiddle = True) Then
            vBS.Material = DiagonalBraceMaterialDB2E
            vBS.Coating = DiagonalBraceCoatingDB2E
            vBS.Denotation = DiagonalBraceNameDB2E
            vBS.Note = DiagonalBraceOthersDB2E
            If (DiagonalBraceCommodityDB2E <> "") Then
                vBS.ItemNumber = DiagonalBraceCommodityDB2E
            End If
            vBS.IsMainPart = True
            vBS.MainPartPrefix = DiagonalBracePrefixDB2E
            vBS.Assembly = Me.LotOrPhase
        Else
            vBS.Material = DiagonalBraceMaterialDB
            vBS.Coating = DiagonalBraceCoatingDB
            vBS.Denotation = DiagonalBraceNameDB
            vBS.Note = DiagonalBraceOthersDB
            If (DiagonalBraceCommodityDB <> "") Then
                vBS.ItemNumber = DiagonalBraceCommodityDB
            End If
            vBS.IsMainPart = True
            vBS.MainPartPrefix = DiagonalBracePrefixDB
            vBS.Assembly = Me.LotOrPhase
        End If
        Me.ResultObjects.Add(vBS)

        Dim BraceShorteningPlane As New DSCGEOMCOMLib.plane
        Dim BraceShorteningOrigin As New DSCGEOMCOMLib.Point3d
        ' The start cut plane lies ShortenAtStart along the brace from the bottom, with its normal
        ' along the brace; a standard middle brace cuts 10 further.
        Call directionVector.setFrom(TopPointModify.Subtract(BottomPointModify))
        Call directionVector.Normalize()
        If (IsMiddle = True) AndAlso (isUseHeavy = False) Then
            Call directionVector.Multiply(Me.m_DiagonalBrace.ShortenAtStart + 10)
        Else
            Call directionVector.Multiply(Me.m_DiagonalBrace.ShortenAtStart)
        End If
        Call BraceShorteningOrigin.setFrom(BottomPointModify)
        Call BraceShorteningOrigin.Add(directionVector)
        Call BraceShorteningPlane.CreateFromPointAndNormal(BraceShorteningOrigin, directionVector)
        vShortening = vBS.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.eBeginEnd, BraceShorteningPlane)
        Me.ResultObjects.Add(vShortening)

        ' The vector was scaled for the start shortening, so the end takes the brace's direction again.
        Call directionVector.setFrom(TopPointModify.Subtract(BottomPointModify))
        Call directionVector.Normalize()
        ' The end cut plane sits back from the top, with its normal pointing toward the bottom. A
        ' standard middle brace uses ShortenAtStart plus 10 here too, so both of its ends are cut
        ' equally; every other brace uses ShortenAtEnd.
        If (IsMiddle = True) AndAlso (isUseHeavy = False) Then
            Call directionVector.Multiply(-Me.m_DiagonalBrace.ShortenAtStart - 10)
        Else
            Call directionVector.Multiply(-Me.m_DiagonalBrace.ShortenAtEnd)
        End If
        Call BraceShorteningOrigin.setFrom(TopPointModify)
        Call BraceShorteningOrigin.Add(directionVector)
        Call BraceShorteningPlane.CreateFromPointAndNormal(BraceShorteningOrigin, directionVector)
        vShortening = vBS.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.eFinishEnd, BraceShorteningPlane)
        Me.ResultObjects.Add(vShortening)

        ' Create the End Cleat
        Dim objArr2 As AstSTEELAUTOMATIONLib.AstObjectsArr
        ' A standard middle brace gets no cleat and no bolt. Every other brace gets a bolt through
        ' either a new cleat or the rafter.
        If (IsMiddle = False) OrElse (isUseHeavy = True) Then
            objArr2 = Me.ThisJoint.CreateObjectsArray
            ' A cleat is made for the Purlincleat connection and for the heavy middle brace. Its
            ' CS is centred on the top point, and for the heavy middle brace it is turned 90
            ' degrees about Z, in opposite senses per side.
            If (DiagonalBraceConnection = "Purlincleat") OrElse _
                ((isUseHeavy = True) AndAlso (IsMiddle = True)) Then
                Call acsDiag.setFrom(acsPrim)
                acsDiag.Origin = TopPointModify
                If isUseHeavy = True Then
                    If IsMiddle = True Then
                        If multiFactor < 0 Then
                            Call acsDiag.RotateCSAroundZ(Math.PI / 2)
                        Else
                            Call acsDiag.RotateCSAroundZ(-Math.PI / 2)
                        End If
                    End If
                End If
                'create end cleat base plate
                Dim pntBase1 As New DSCGEOMCOMLib.Point3d
                Dim pntBase2 As New DSCGEOMCOMLib.Point3d
                ' The cleat runs its full length centred on the top point along local X and sits
                ' HolesPitchY along local Y; a length of 100 gives ends at -50 and +50.
                Call pntBase1.setFrom(TopPointModify)
                Call directionVector.Create(m_DiagonalBrace.Cleat.Lenght / -2, m_DiagonalBrace.HolesPitchY, 0)
                Call directionVector.TransformBy(acsDiag.Matrix3d)
                Call pntBase1.Add(directionVector)
                Call pntBase2.setFrom(TopPointModify)
                Call directionVector.Create(m_DiagonalBrace.Cleat.Lenght / 2, m_DiagonalBrace.HolesPitchY, 0)
                Call directionVector.TransformBy(acsDiag.Matrix3d)
                Call pntBase2.Add(directionVector)
                ' The endpoints are already fixed, so rotating about X only turns the cleat's
                ' profile orientation.
                Call acsDiag.RotateCSAroundX(Math.PI / 2)

                ' The cleat role is rebuilt per call with the same count suffix on both sides.
                Me.m_DiagonalBraceCleatRole = ConstructRole(DiagonalBraceEndCleatModelRoleName & "#11" & m_PurlinCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.StraightBeamType, False)
                Call EnableBeamAttributes(Me.m_DiagonalBraceCleatRole)
                Dim vBSEndBase As AstSTEELAUTOMATIONLib.StraightBeam
                vBSEndBase = Me.ThisJoint.CreateStraightBeam( _
                          m_DiagonalBrace.Cleat.ClassName, m_DiagonalBrace.Cleat.SectionName, Me.m_DiagonalBraceCleatRole, pntBase1, pntBase2, acsDiag)
                vBSEndBase.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.eTopLeftCorner)
                vBSEndBase.Material = DiagonalBraceEndCleatMaterial
                vBSEndBase.Coating = DiagonalBraceEndCleatCoating
                vBSEndBase.Denotation = DiagonalBraceEndCleatName
                vBSEndBase.Note = DiagonalBraceEndCleatOthers
                If (DiagonalBraceEndCleatCommodity <> "") Then
                    vBSEndBase.ItemNumber = DiagonalBraceEndCleatCommodity
                End If
                Me.ResultObjects.Add(vBSEndBase)

                'create a hole pattern in cleat
                Call acsDiag.setFrom(acsPrim)
                ' The hole CS starts again from acsPrim at the top point. For the heavy middle
                ' cleat it is rotated about Y and shifted by Cleat.Offset and by 40 signed per
                ' side. For other cleats it is rotated about X and shifted by -Cleat.Offset and
                ' -40.
                acsDiag.Origin = TopPointModify
                If isUseHeavy = True AndAlso IsMiddle = True Then
                    Call acsDiag.RotateCSAroundY(Math.PI / 2)
                    If multiFactor < 0 Then
                        Call directionVector.Create(m_DiagonalBrace.Cleat.Offset, 0, -40)
                    Else
                        Call directionVector.Create(m_DiagonalBrace.Cleat.Offset, 0, 40)
                    End If
                Else
                    Call acsDiag.RotateCSAroundX(Math.PI / 2)
                    Call directionVector.Create(0, -m_DiagonalBrace.Cleat.Offset, -40)
                End If
                Call acsDiag.TranslateCS(directionVector)

                Dim roleHole As AstSTEELAUTOMATIONLib.Role
                roleHole = ConstructRole("Hole", AstSTEELAUTOMATIONLib.eClassType.HoleType, False)

                Dim CleatHole As AstSTEELAUTOMATIONLib.Hole
                ' This makes one hole (a 1 by 1 arranger) 2 larger in diameter than the bolt, so a
                ' 12 bolt gets a 14 hole.
                CleatHole = vBSEndBase.CreateHolePattern( _
                    roleHole, AstSTEELAUTOMATIONLib.eHoleType.ePatternedHole, _
                    AstSTEELAUTOMATIONLib.ePatternArranger.eRectangularHoleArranger, _
                    m_DiagonalBrace.BoltsDiameter + 2, 0, acsDiag)
                Call CleatHole.SetRectangularArrangerInfo(0, 0, 1, 1)
                Me.ResultObjects.Add(CleatHole)
                Call objArr2.Add(vBS)
                Call objArr2.Add(vBSEndBase)
            Else
                ' Without a cleat, the bolt ties the brace directly to the rafter on its side.
                Call objArr2.Add(vBS)
                If (multiFactor < 0) Then
                    Call objArr2.Add(Rafter1)
                Else
                    Call objArr2.Add(Rafter2)
                End If
            End If
            'Create the bolt assembly
            Call acsDiag.setFrom(acsPrim)

            ' The bolt CS is acsPrim placed at the top point, not the rotated cleat CS, and it
            ' holds one bolt of the brace's bolt diameter.
            acsDiag.Origin = TopPointModify
            Dim vBolts As AstSTEELAUTOMATIONLib.Bolt
            vBolts = Me.ThisJoint.CreateBoltInfinitMid(Me.m_DiagonalBraceBoltsRole, Me.BoltGrade, Me.BoltType, _
                                             0, 0, 1, 1, Me.m_DiagonalBrace.BoltsDiameter, acsDiag)
            ' Purlincleat bolts assemble on the Y+ side and all others on Z+. That includes the
            ' heavy middle brace with a cleat when the connection is not Purlincleat.
            If Me.DiagonalBraceConnection = "Purlincleat" Then
                vBolts.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.eYAxisPlusLoc
                vBolts.BoltSet = BoltAssembly
                vBolts.Connect(objArr2, AstSTEELAUTOMATIONLib.eAssembleLocation.eYAxisPlusLoc)
                Me.ResultObjects.Add(vBolts)
            Else
                vBolts.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.eZAxisPlusLoc
                vBolts.BoltSet = BoltAssembly
                vBolts.Connect(objArr2, AstSTEELAUTOMATIONLib.eAssembleLocation.eZAxisPlusLoc)
                Me.ResultObjects.Add(vBolts)
            End If
        End If

        ' This returns True, or False when a placeholder brace was built for an out-of-range
        ' angle.
        Return CreateUltraSingleBrace

    End Function

End Class
