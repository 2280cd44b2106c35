' Builds one eaves (or ridge) brace assembly at the station SettingOut along SystemCS X, as part
' of the UltraRoofAntiSag joint. It first decides whether the station counts as a first strut or a
' dropped position by summing up to three setting-out distances. It then places a local frame on
' the eaves or ridge beam and creates or reuses an upper cleat with its web bolt, and a lower
' cleat. Next it runs the brace from the bottom gauge position to where an axis through the
' station meets the first purlin, or the last purlin at the ridge. It adds the brace, the top
' cleat, an optional dropped strut cleat, the bolt groups, the holes and a weld, and each new
' object goes into ResultObjects. Role names depend on m_PurlinCount and m_RowCount, and the
' method raises CancelRuleException if the purlin is not hit or if a reused cold-rolled cleat has
' no web bolt.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices

Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers

Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib

Partial Public Class UltraRoofAntiSag
    Inherits RoofAntiSagBase1


    ''' <summary>
    ''' SettingOut is a distance along SystemCS X. eBrace supplies every brace, cleat and bolt
    ''' dimension, and the shown code only reads it. IsRidge switches to RidgeEavesBeam,
    ''' UpperEavesBraceCleats and the last purlin, and mirrors most offsets. IsDropped adds the
    ''' dropped purlin cleat, but only when IsRidge is False. IsHotRolled places the frame on the
    ''' beam edge and goes through the existing-cleat path.
    ''' </summary>
    Private Sub CreateUltraEavesBrace(ByVal SettingOut As Double, ByRef eBrace As EavesBrace, _
                                      Optional ByVal IsRidge As Boolean = False, Optional ByVal IsDropped As Boolean = False, _
                                      Optional ByVal IsHotRolled As Boolean = False)

        ' Holds the existing cleat at index m_RowCount, if there is one. It is later reused as the
        ' loop variable when searching the row cleats near the station.
        Dim LastMember As StraightBeam

        ' Keeps the raw purlin intersection. For dropped braces, TopPoint is then lowered, while
        ' the dropped cleat and its bolts stay referenced to this point.
        Dim TopBoltsPosition As Point3d
        Dim TopPoint As Point3d
        ' Stays Nothing unless the dropped purlin cleat is built; the weld at the end tests it
        ' before adding it.
        Dim DroppedStrutEndCleat As StraightBeam = Nothing

        Dim bIncludeDroppedPurlinCleats As Boolean = True
        ' Set only in the dropped branch, when the station matches a cumulative setting out. It
        ' later reduces the dropped cleat to one bolt row plus one separate hole.
        Dim bIsFirstStrut As Boolean = False
        ' Differs from the IsDropped parameter. It is also set for a plain eaves call whose
        ' station matches a cumulative setting out, and its only effect is to suppress the purlin
        ' web hole near the end.
        Dim bIsDropped As Boolean
        bIsDropped = False
        Dim CleatsAxis As Axis
        Dim MainBeamObj As StraightBeam

        ' Running sum of the first three setting-out distances, compared against SettingOut.
        Dim myUpperTieOffset As Double

        myUpperTieOffset = 0

        ' Ridge calls skip the whole classification, so bIsFirstStrut and bIsDropped stay False.
        If IsRidge = False Then
            If IsDropped = True Then
                bIsDropped = True
                ' Rows flagged as different use m_FirstSettingOuts; otherwise m_SettingOut is
                ' summed instead.
                If m_IsFirstRowDifferent = True Then
                    ' With ROOF_SRS or ROOF_HDSRS strut types, bIsFirstStrut stays False.
                    If m_FirstStrutType = "ROOF_SRS" Then
                        'Do nothing
                    ElseIf m_FirstStrutType = "ROOF_HDSRS" Then
                        'Do nothing
                    Else
                        ' When m_IsDiagonalBrace(0, m_NumberOfRows) is set, no setting outs are
                        ' summed and bIsFirstStrut stays False.
                        If m_IsDiagonalBrace(0, m_NumberOfRows) = True Then
                            ' Do nothing we will skip the brace as we did for calculation of side rails
                        Else
                            Dim nindex As Integer
                            ' Example: setting outs 600, 600 and 600 with TieOffset 50 give a
                            ' tolerance of 100. For SettingOut 1250, the sums 600 (difference 650)
                            ' and then 1200 (difference 50) are checked, and the loop stops at the
                            ' second.
                            For nindex = 0 To 2
                                myUpperTieOffset += m_FirstSettingOuts(nindex)
                                ' The match is a strict less-than against twice TieOffset, so a
                                ' TieOffset of zero never matches.
                                If (Math.Abs(myUpperTieOffset - SettingOut) < (eBrace.TieOffset * 2)) Then
                                    bIsFirstStrut = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Else
                    If m_MainStrutType = "ROOF_SRS" Then
                        'Do nothing
                    ElseIf m_MainStrutType = "ROOF_HDSRS" Then
                        'Do nothing
                    Else
                        If m_IsDiagonalBrace(0, m_NumberOfRows) = True Then
                            ' Do nothing we will skip the brace as we did for calculation of side rails
                        Else
                            Dim nindex As Integer
                            For nindex = 0 To 2
                                myUpperTieOffset += m_SettingOut(nindex)
                                If (Math.Abs(myUpperTieOffset - SettingOut) < (eBrace.TieOffset * 2)) Then
                                    bIsFirstStrut = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                End If
            Else 'It must be first purlin
                ' The same cumulative search is used here, but it marks bIsDropped instead. The
                ' IsDropped parameter stays False, so the later geometry is still that of a normal
                ' eaves brace.
                If m_IsFirstRowDifferent = True Then
                    Dim nindex As Integer
                    For nindex = 0 To 2
                        myUpperTieOffset += m_FirstSettingOuts(nindex)
                        If (Math.Abs(myUpperTieOffset - SettingOut) < (eBrace.TieOffset * 2)) Then
                            bIsDropped = True
                            Exit For
                        End If
                    Next

                Else
                    Dim nindex As Integer
                    For nindex = 0 To 2
                        myUpperTieOffset += m_SettingOut(nindex)
                        If (Math.Abs(myUpperTieOffset - SettingOut) < (eBrace.TieOffset * 2)) Then
                            bIsDropped = True
                            Exit For
                        End If
                    Next
                End If
            End If

        End If
        'End of Block for firststrut


        LastMember = Nothing
        ' The ridge uses RidgeEavesBeam with the upper cleat list; the eaves uses EavesBeam with
        ' the lower cleat list. Both pick the entry at m_RowCount only when the list has members.
        If IsRidge = True Then
            MainBeamObj = RidgeEavesBeam
            If NumberOfUpperEbCleats > 0 Then
                LastMember = UpperEavesBraceCleats.Item(m_RowCount)
            End If
        Else
            MainBeamObj = EavesBeam

            If NumberOfLowerEbCleats > 0 Then
                LastMember = LowerEavesBraceCleats.Item(m_RowCount)
            End If
        End If
        Dim IncludeLastMember As Boolean = False
        Dim bIsCrossing As Boolean = False

        Dim CSRefLastMember As New CS3d


        ' A copy of the main beam's start frame, used only to test whether the existing cleat runs
        ' along the beam.
        CSRefLastMember.setFrom(MainBeamObj.getSysCSStart)


        If LastMember Is Nothing = False Then
            IncludeLastMember = True

            ' A cleat whose X axis is not parallel to the beam is treated as crossing. It then
            ' becomes the lower cleat further down, instead of the upper cleat.
            If LastMember.getSysCSStart.XAxis.IsParallelWith(CSRefLastMember.XAxis) = False Then
                bIsCrossing = True
            End If
        End If

        Dim CSGeneric As New CS3d

        Dim vGeneric As New Vector3d ' Witout normalization
        Dim TmpPoint3d As New Point3d

        ' CSGeneric is SystemCS moved along its own X by SettingOut. Its origin is the station,
        ' and its inverse later measures how far row cleats lie from the station.
        CSGeneric.setFrom(SystemCS)

        Dim CSBraceStartEnd As New CS3d


        Dim CSMember As New CS3d

        vGeneric = New Vector3d


        vGeneric.Create(SettingOut, 0, 0)
        CSGeneric.TranslateCS(vGeneric)
        Dim aPLANE As New plane

        ' CSMember keeps the beam's start frame orientation, then takes SystemCS X and Y projected
        ' into the plane normal to the beam's Z axis.
        CSMember.setFrom(MainBeamObj.getSysCSStart)


        TmpPoint3d.setFrom(CSGeneric.Origin)
        CSMember.Origin = TmpPoint3d

        'Normalize x axis vector
        vGeneric.setFrom(CSGeneric.XAxis)
        ' The plane passes through the station with the beam Z axis as normal. Projecting the X
        ' and Y axes of SystemCS into it keeps them square to the beam's Z.
        aPLANE.CreateFromPointAndNormal(CSGeneric.Origin, CSMember.ZAxis)
        vGeneric.Project(aPLANE)
        vGeneric.Normalize()
        CSMember.XAxis = vGeneric

        'Normalize y axis vector
        vGeneric.setFrom(CSGeneric.YAxis)
        vGeneric.Project(aPLANE)
        vGeneric.Normalize()
        CSMember.YAxis = vGeneric


        ' Z is rebuilt as X cross Y so the frame stays right-handed after the projection.
        CSMember.ZAxis = CSMember.XAxis.CrossProduct(CSMember.YAxis)

        'Retrieve REFAXIS on WCS of Member 
        MainBeamObj.getRefAxisWCS(eProfRefAxis.TopWeb_CenterV, TmpPoint3d, vGeneric)

        'Project the point on the plane
        aPLANE.CreateFromPointAndNormal(CSGeneric.Origin, CSGeneric.XAxis)
        ' The reference axis point of the beam (top web, centre) is projected onto the plane
        ' normal to SystemCS X at the station. This gives the point on the beam at SettingOut,
        ' which becomes the frame origin.
        TmpPoint3d.orthoProject(aPLANE)
        CSMember.Origin = TmpPoint3d

        'Define the system CS of the model member

        If IsHotRolled = True Then
            If IsRidge = True Then
                ' Half a turn about Z reverses X and Y for the ridge, so every later offset taken
                ' along CSMember axes is mirrored.
                CSMember.RotateCSAroundZ(PI)
            End If
            ' Builds a far point (Y 9999, Z half the profile width) in CSMember and aims an axis
            ' back along -Y. Its hit on the beam becomes the new origin on the beam surface.
            TmpPoint3d.Create(0, 9999, MainBeamObj.getProfType.getGeometricalData(eProfCommonData.eWidth) / 2)
            TmpPoint3d.TransformBy(CSMember.Matrix3d)
            vGeneric.setFrom(CSMember.YAxis)
            vGeneric.Multiply(-1)
            CleatsAxis = New Axis(vGeneric, TmpPoint3d)

            CleatsAxis.IntersectWithBeam(MainBeamObj, TmpPoint3d)
            CSMember.Origin = TmpPoint3d
            ' Forcing IncludeLastMember True and bIsCrossing False sends hot-rolled beams through
            ' the existing-cleat branch. LastMember is then used as the upper cleat.
            IncludeLastMember = True
            bIsCrossing = False

        Else
            If IsRidge = True Then
                CSMember.RotateCSAroundZ(PI)
            End If
        End If


        'Build eaves brace and cleats
        '_______________________________________________________________________________________________________
        'First create the Generic Eavesbrace and weld Flange bolts
        'Then create the cleats and connect to beams and brace with Bolts

        Dim BraceSiffnerStartPoint As Point3d
        Dim BraceSiffnerEndPoint As Point3d


        BraceSiffnerStartPoint = New Point3d
        BraceSiffnerEndPoint = New Point3d


        ' The role name combines the "#66" tag with the purlin and row counters. It is rebuilt
        ' with "#76" before the lower cleat, so the upper stiffener and the lower cleat get
        ' distinct roles.
        m_EavesBraceCleatRole = ConstructRole(EavesBraceEndCleatModelRoleName & "#66" & m_PurlinCount & m_RowCount, eClassType.eStraightBeam)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)


        Dim UpperEavesBraceCleat As StraightBeam
        UpperEavesBraceCleat = Nothing

        'first create eaves brace material or part
        Dim ThisAstObjects As AstObjectsArr
        ThisAstObjects = ThisJoint.CreateObjectsArray
        Dim BraceEndGap As Double


        ' BraceEndGap starts as the beam thickness. It becomes web thickness plus WebBendDistance
        ' with a stiffener, 5 for countersunk bolts without a stiffener, and 6 (plus
        ' WebBendDistance with countersunk bolts) for a crossing cleat. It pushes the lower cleat
        ' and the brace start off the beam.
        BraceEndGap = eBrace.EavesBeamThickness
        'Check if to include cleat for dropped eavesbrace or other strut members
        If IsRidge OrElse IsDropped = False Then
            bIncludeDroppedPurlinCleats = False
        End If


        Dim UpperEavesCleatRole As Role
        UpperEavesCleatRole = m_EavesStiffBoltsRole
        Dim UpperCleatBolt As Bolt
        ' With an existing cleat, its web bolt to the main beam is looked up. If none is returned,
        ' hot-rolled beams get a new pair of bolts through the beam, while cold-rolled beams show
        ' message 83600 and cancel the rule.
        If IncludeLastMember = True Then

            If bIsCrossing = False Then
                UpperEavesBraceCleat = LastMember
            End If
            UpperCleatBolt = GetCleatWebBolt(LastMember, MainBeamObj)


            If UpperCleatBolt Is Nothing = True Then
                If IsHotRolled = True Then

                    CSBraceStartEnd.setFrom(CSMember)
                    ' A quarter turn about X aligns the bolt frame with the beam web before the
                    ' two-bolt group is placed.
                    CSBraceStartEnd.RotateCSAroundX(PI / 2)

                    UpperCleatBolt = Me.ThisJoint.CreateBoltInfinitMid(UpperEavesCleatRole, _
                                                                       Me.BoltGrade, Me.BoltType, 0, eBrace.FlangeHolePitch, 1, 2, _
                                                                       eBrace.WebBoltsDiameter, CSBraceStartEnd)

                    UpperCleatBolt.AssemblyLocation = eAssembleLocation.eBeamShop
                    UpperCleatBolt.BoltSet = Me.BoltAssembly
                    UpperCleatBolt.SetHoleTolerance(2, True)

                    ThisAstObjects.Add(MainBeamObj)
                    UpperCleatBolt.Connect(ThisAstObjects, eAssembleLocation.eBeamShop)


                    ' A fresh array is started after connecting, so the later connection to the
                    ' lower cleat does not add the beam a second time.
                    ThisAstObjects = ThisJoint.CreateObjectsArray
                    ResultObjects.Add(UpperCleatBolt)
                Else
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.ApplicationTitle)
                    Throw New CancelRuleException
                End If
            End If


        Else

            ' Starts from the configured bolt type and is replaced by "CSK" when countersunk eaves
            ' brace bolts are selected.
            Dim aBolt As String
            aBolt = BoltType

            If EavesBraceCSKBolt = True Then
                ThisAstObjects = ThisJoint.CreateObjectsArray
                ThisAstObjects.Add(MainBeamObj)
                If EavesBraceSiffener = True Then

                    ' The stiffener line starts at the beam point, is raised by StiffenerBottomGap
                    ' along CSMember Z and moved by WebBendDistance along CSMember Y. It then
                    ' spreads half of StiffenerLength either side of the station along the station
                    ' X; for example, a length of 200 gives 100 each way.
                    BraceSiffnerStartPoint.setFrom(CSMember.Origin)
                    BraceSiffnerEndPoint.setFrom(CSMember.Origin)

                    vGeneric.setFrom(CSMember.ZAxis)
                    vGeneric.Normalize()
                    vGeneric.Multiply(eBrace.StiffenerBottomGap)

                    BraceSiffnerStartPoint.Add(vGeneric)
                    BraceSiffnerEndPoint.Add(vGeneric)


                    vGeneric.setFrom(CSMember.YAxis)
                    vGeneric.Normalize()
                    vGeneric.Multiply(eBrace.WebBendDistance)

                    BraceSiffnerStartPoint.Add(vGeneric)
                    BraceSiffnerEndPoint.Add(vGeneric)

                    '''HANDLE THE LOCATION OF STIFFENER TO THE RIGHT
                    vGeneric.setFrom(CSGeneric.XAxis)
                    vGeneric.Normalize()

                    vGeneric.Multiply(eBrace.StiffenerLength / 2)

                    BraceSiffnerStartPoint.Add(vGeneric)

                    vGeneric.Multiply(-1)
                    BraceSiffnerEndPoint.Add(vGeneric)
                    '''''''''''''''''''''''''''''''''

                    'Build the stiffner
                    If IsRidge = True Then
                        ' At the ridge the endpoints are swapped, so the member runs opposite to
                        ' the eaves case, matching the turned CSMember.
                        UpperEavesBraceCleat = Me.ThisJoint.CreateStraightBeam(eBrace.StiffenerClassName, eBrace.StiffenerSectionName, m_EavesBraceCleatRole, BraceSiffnerEndPoint, BraceSiffnerStartPoint, CSMember)
                    Else
                        UpperEavesBraceCleat = Me.ThisJoint.CreateStraightBeam(eBrace.StiffenerClassName, eBrace.StiffenerSectionName, m_EavesBraceCleatRole, BraceSiffnerStartPoint, BraceSiffnerEndPoint, CSMember)
                    End If


                    UpperEavesBraceCleat.refAxis = eProfRefAxis.TopWeb_CenterV
                    UpperEavesBraceCleat.Material = EavesBraceEndCleatMaterial
                    UpperEavesBraceCleat.Coating = EavesBraceEndCleatCoating
                    UpperEavesBraceCleat.Denotation = EavesBraceEndCleatName
                    UpperEavesBraceCleat.Note = EavesBraceEndCleatOthers
                    If EavesBraceEndCleatCommodity <> "" Then
                        UpperEavesBraceCleat.ItemNumber = EavesBraceEndCleatCommodity
                    End If
                    ResultObjects.Add(UpperEavesBraceCleat)


                    ThisAstObjects.Add(UpperEavesBraceCleat)

                    'Adjust BraceEndGap since we need to tightn the flange bolts

                    BraceEndGap = UpperEavesBraceCleat.getProfType.getGeometricalData(eProfCommonData.eWebThick)

                    BraceEndGap = BraceEndGap + eBrace.WebBendDistance

                    CSBraceStartEnd.setFrom(CSMember)


                    ' A single flange bolt sits at EavesBeamGaugeLine3 along CSMember Y and ties
                    ' the beam to the stiffener in the beam shop.
                    vGeneric.Create(0, eBrace.EavesBeamGaugeLine3, 0)
                    CSBraceStartEnd.TranslateCS(vGeneric)


                    Dim FlangeBolt2 As Bolt
                    FlangeBolt2 = Me.ThisJoint.CreateBoltInfinitMid(m_EavesBoltsRole, _
                                                                    Me.BoltGrade, Me.BoltType, 0, 0, 1, 1, _
                                                                    eBrace.FlangeBoltsDiameter, CSBraceStartEnd)

                    FlangeBolt2.AssemblyLocation = eAssembleLocation.eBeamShop
                    FlangeBolt2.BoltSet = Me.BoltAssembly
                    FlangeBolt2.SetHoleTolerance(2, True)
                    FlangeBolt2.Connect(ThisAstObjects, eAssembleLocation.eBeamShop)
                    ResultObjects.Add(FlangeBolt2)

                Else
                    ' Without a stiffener, a fixed gap of 5 is used for countersunk bolts.
                    BraceEndGap = 5

                End If
                aBolt = "CSK"
                ' Countersunk web bolts get their own role ("#115") instead of
                ' m_EavesStiffBoltsRole.
                UpperEavesCleatRole = ConstructRole(Me.BoltRoleName & "#115", eClassType.eBolt)
                RoofAntiSagBase1.EnableBoltAttributes(UpperEavesCleatRole)

            Else
                ThisAstObjects = ThisJoint.CreateObjectsArray
                ThisAstObjects.Add(MainBeamObj)
            End If


            'DETERMINE THE BEAM TO USE FOR DIRECTION
            CSBraceStartEnd.setFrom(CSMember)
            vGeneric.Create(0, 0, eBrace.EavesBeamGaugeLine1 + (eBrace.EavesBeamGaugeLine2 / 2))
            CSBraceStartEnd.TranslateCS(vGeneric)

            'Correct the rotation of the CS
            CSBraceStartEnd.RotateCSAroundX(PI / 2)

            ' This bolt is only created here. It is connected once the lower cleat exists,
            ' together with whatever the array already holds (the beam and, when present, the
            ' stiffener).
            UpperCleatBolt = Me.ThisJoint.CreateBoltInfinitMid(UpperEavesCleatRole, _
                                                               Me.BoltGrade, aBolt, 0, _
                                                               eBrace.EavesBeamGaugeLine2, 1, 2, _
                                                               eBrace.WebBoltsDiameter, CSBraceStartEnd)

            UpperCleatBolt.AssemblyLocation = eAssembleLocation.eBeamShop
            UpperCleatBolt.BoltSet = Me.BoltAssembly
            UpperCleatBolt.SetHoleTolerance(2, True)

            ResultObjects.Add(UpperCleatBolt)
        End If


        m_EavesBraceCleatRole = ConstructRole(EavesBraceEndCleatModelRoleName & "#76" & m_PurlinCount & m_RowCount, eClassType.eStraightBeam)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)

        Dim LowerEavesCleat As StraightBeam
        ' A crossing cleat serves as the lower cleat, so no new lower cleat or web bolt connection
        ' is made. Only the gap is reset.
        If bIsCrossing = True Then
            LowerEavesCleat = LastMember
            If EavesBraceCSKBolt = True Then
                BraceEndGap = eBrace.WebBendDistance + 6
            Else
                BraceEndGap = 6
            End If
        Else
            'Setting objects to construct members

            CSBraceStartEnd.setFrom(CSMember)

            ' Hot-rolled frames already sit on the beam edge, so the gauge-line shift is skipped.
            If IsHotRolled = False Then
                vGeneric.Create(0, 0, eBrace.EavesBeamGaugeLine1 + (eBrace.EavesBeamGaugeLine2 / 2))
                CSBraceStartEnd.TranslateCS(vGeneric)
            End If


            'This is for the bolts on the lower cleat
            CSBraceStartEnd.RotateCSAroundX(PI / 2)

            ' The two rotations make three quarter turns about X. The resulting Z axis is then
            ' used to step the origin off the beam by BraceEndGap.
            CSBraceStartEnd.RotateCSAroundX(PI)


            vGeneric.setFrom(CSBraceStartEnd.ZAxis)
            vGeneric.Normalize()

            vGeneric.Multiply(BraceEndGap)

            TmpPoint3d.setFrom(CSBraceStartEnd.Origin)
            TmpPoint3d.Add(vGeneric)
            CSBraceStartEnd.Origin = TmpPoint3d

            BraceSiffnerStartPoint.setFrom(CSBraceStartEnd.Origin)
            BraceSiffnerEndPoint.setFrom(CSBraceStartEnd.Origin)


            vGeneric.setFrom(CSMember.ZAxis)
            vGeneric.Normalize()
            ' The lower cleat spans BottomCleatLength centred on that point along CSMember Z; for
            ' example, 120 gives 60 each way.
            vGeneric.Multiply(eBrace.BottomCleatLength / 2)

            BraceSiffnerStartPoint.Add(vGeneric)
            vGeneric.Multiply(-1)
            BraceSiffnerEndPoint.Add(vGeneric)

            vGeneric.setFrom(CSMember.XAxis)

            vGeneric.Normalize()

            ' The cleat is moved by SetoutDistance plus BottomCleatThickness along CSMember X, in
            ' opposite directions for ridge and eaves, and the endpoint order is swapped for the
            ' ridge.
            If IsRidge = True Then
                vGeneric.Multiply(1 * (eBrace.SetoutDistance + eBrace.BottomCleatThickness))
                BraceSiffnerStartPoint.Add(vGeneric)
                BraceSiffnerEndPoint.Add(vGeneric)

                LowerEavesCleat = Me.ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName, eBrace.BottomCleatSectionName, m_EavesBraceCleatRole, BraceSiffnerEndPoint, BraceSiffnerStartPoint, CSBraceStartEnd)

            Else
                vGeneric.Multiply(-1 * (eBrace.SetoutDistance + eBrace.BottomCleatThickness))
                BraceSiffnerStartPoint.Add(vGeneric)
                BraceSiffnerEndPoint.Add(vGeneric)

                LowerEavesCleat = Me.ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName, eBrace.BottomCleatSectionName, m_EavesBraceCleatRole, BraceSiffnerStartPoint, BraceSiffnerEndPoint, CSBraceStartEnd)

            End If

            LowerEavesCleat.refAxis = eProfRefAxis.TopWeb_CenterV
            LowerEavesCleat.Material = EavesBraceEndCleatMaterial
            LowerEavesCleat.Coating = EavesBraceEndCleatCoating
            LowerEavesCleat.Denotation = EavesBraceEndCleatName
            LowerEavesCleat.Note = EavesBraceEndCleatOthers
            If EavesBraceEndCleatCommodity <> "" Then
                LowerEavesCleat.ItemNumber = EavesBraceEndCleatCommodity
            End If
            ResultObjects.Add(LowerEavesCleat)


            'Add Cleat into Webbolt
            ThisAstObjects.Add(LowerEavesCleat)
            ' The web bolt now joins the main beam, any stiffener and the new lower cleat in the
            ' beam shop.
            UpperCleatBolt.Connect(ThisAstObjects, eAssembleLocation.eBeamShop)
            ' Countersinks the web bolt hole in the main beam. For a diameter of 12, the head
            ' diameter is 24, the sunk depth is (12 - 2) / 2 = 5 and the angle is 90.
            If EavesBraceCSKBolt = True AndAlso IsRidgeHotRolled = False Then
                Dim aBoltHole As BoltHoleDefinition
                aBoltHole = Me.ThisJoint.CreateBoltHoleParameter
                aBoltHole.HoleType = eHoleType.eCsunk
                aBoltHole.HoleTolerance = 2
                aBoltHole.HoleHeadDiameter = eBrace.WebBoltsDiameter * 2
                aBoltHole.HoleSunkDepth = (eBrace.WebBoltsDiameter - 2) / 2
                aBoltHole.HoleAlpha_e = 90
                UpperCleatBolt.ChangeHole(MainBeamObj, aBoltHole)
            End If
        End If


        'Setting objects to construct members
        CSBraceStartEnd.setFrom(CSMember)

        ' The brace start uses the same gauge-line centre as the web bolts. It is then moved along
        ' CSMember Y by BottomPointOffset plus BraceEndGap.
        vGeneric.Create(0, 0, eBrace.EavesBeamGaugeLine1 + (eBrace.EavesBeamGaugeLine2 / 2))
        CSBraceStartEnd.TranslateCS(vGeneric)


        vGeneric.Create(0, eBrace.BottomPointOffset + BraceEndGap, 0)


        CSBraceStartEnd.TranslateCS(vGeneric)
        BraceSiffnerStartPoint.setFrom(CSBraceStartEnd.Origin)

        vGeneric.setFrom(CSMember.XAxis)
        vGeneric.Normalize()

        ' The shift along CSMember X is reversed for the ridge. Because CSMember was turned half a
        ' turn there, both cases end up moved the same way along SystemCS X, matching the end
        ' point shift below.
        vGeneric.Multiply((eBrace.SetoutDistance + eBrace.TopCleatThickness) * -1)


        If IsRidge = True Then
            vGeneric.Multiply(-1)
        End If

        BraceSiffnerStartPoint.Add(vGeneric)


        ' The axis starts at a far point at the station and at purlin gauge height, and points
        ' back toward the purlins. Eaves braces start at negative Y looking along +Y; dropped and
        ' ridge braces start at positive Y looking along -Y.
        Dim TopIntersectionAxis As New Axis
        TopIntersectionAxis.Direction.setFrom(SystemCS.YAxis)

        If IsDropped = True Then
            TmpPoint3d.Create(SettingOut, 999999, PurlinData.GaugeLine1)
            TopIntersectionAxis.Direction.Multiply(-1)
        ElseIf IsRidge = True Then
            TopIntersectionAxis.Direction.Multiply(-1)
            ' The gauge height depends on HookBolts: at the ridge, HookBolts use GaugeLine1 plus
            ' GaugeLine2 and other fixings use GaugeLine1, while the eaves branch below does the
            ' opposite.
            If CladdingFixing = "HookBolts" Then
                TmpPoint3d.Create(SettingOut, 999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2)
            Else
                TmpPoint3d.Create(SettingOut, 999999, PurlinData.GaugeLine1)

            End If
        Else
            If CladdingFixing = "HookBolts" Then
                TmpPoint3d.Create(SettingOut, -999999, PurlinData.GaugeLine1)
            Else
                TmpPoint3d.Create(SettingOut, -999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2)
            End If
        End If

        TmpPoint3d.TransformBy(SystemCS.Matrix3d)
        TopIntersectionAxis.Origin.setFrom(TmpPoint3d)

        Dim IntersectTopPurlin As Boolean
        IntersectTopPurlin = False

        Dim VperpectToITotective As New Vector3d


        TopPoint = New Point3d
        TopBoltsPosition = New Point3d

        If IsRidge = True Then
            ' The ridge intersects the last purlin and all other cases intersect the first.
            ' TopPoint receives the hit, and a miss cancels the rule below.
            IntersectTopPurlin = TopIntersectionAxis.IntersectWithBeam(CType(Purlins.Item(Purlins.Count - 1), Beam), TopPoint)
        Else
            IntersectTopPurlin = TopIntersectionAxis.IntersectWithBeam(CType(Purlins.Item(0), Beam), TopPoint)
        End If

        TopBoltsPosition.setFrom(TopPoint)

        ' Dropped braces lower TopPoint along SystemCS Z by GaugeLine1, UnderPurlinCleatGap and
        ' half of TopCleatLength, so the top cleat hangs under the purlin. For example, 40, 10 and
        ' 100 give 100.
        If IsDropped = True Then
            VperpectToITotective.setFrom(SystemCS.ZAxis)
            VperpectToITotective.Normalize()
            VperpectToITotective.Multiply((PurlinData.GaugeLine1 + UnderPurlinCleatGap + eBrace.TopCleatLength / 2) * -1)
            TopPoint.Add(VperpectToITotective)
        End If

        If IntersectTopPurlin = False Then
            Throw New CancelRuleException
        End If


        'Now adjust the Coordinate of brace system cs
        BraceSiffnerEndPoint.setFrom(TopPoint)

        vGeneric.setFrom(SystemCS.YAxis)
        vGeneric.Normalize()

        If IsRidge = True Then
            vGeneric.Multiply(-1)
        End If

        ' The end is pulled back from the purlin point by TopPointOffset along SystemCS Y:
        ' negative Y for eaves and positive Y for the ridge.
        vGeneric.Multiply(eBrace.TopPointOffset * -1)

        BraceSiffnerEndPoint.Add(vGeneric)

        vGeneric.setFrom(SystemCS.XAxis)
        vGeneric.Normalize()

        vGeneric.Multiply((eBrace.SetoutDistance + eBrace.TopCleatThickness) * -1)

        BraceSiffnerEndPoint.Add(vGeneric)

        ' The brace direction turned a quarter turn about CSMember X gives a sideways offset. Both
        ' ends move by TieOffset along it, so the brace keeps its direction.
        vGeneric = BraceSiffnerEndPoint.Subtract(BraceSiffnerStartPoint)
        vGeneric.RotateBy(CSMember.XAxis, CDbl(PI / 2))

        vGeneric.Normalize()
        vGeneric.Multiply(eBrace.TieOffset)

        BraceSiffnerStartPoint.Add(vGeneric)
        BraceSiffnerEndPoint.Add(vGeneric)


        Dim UpperEavesBrace As StraightBeam

        ' The brace gets its own role per purlin and row, tagged "#5".
        m_EavesBraceRole = ConstructRole(EavesBraceModelRoleName & "#5" & m_PurlinCount & m_RowCount, eClassType.eStraightBeam)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceRole)

        Dim TmpRole As Role
        TmpRole = m_EavesBraceRole


        ' The frame turn sets the profile orientation: a quarter turn about Y at the ridge and a
        ' half turn at the eaves.
        If IsRidge = True Then

            CSBraceStartEnd.RotateCSAroundY(PI / 2)

        Else

            CSBraceStartEnd.RotateCSAroundY(PI)
        End If


        'Create EavesBrace
        UpperEavesBrace = Me.ThisJoint.CreateStraightBeam(eBrace.TieClassName, eBrace.TieSectionName, TmpRole, BraceSiffnerStartPoint, BraceSiffnerEndPoint, CSBraceStartEnd)

        If IsRidge = True Then

            CSBraceStartEnd.RotateCSAroundY(PI / 2)

        End If

        UpperEavesBrace.refAxis = eProfRefAxis.TopWeb_CenterV
        UpperEavesBrace.Material = EavesBraceMaterial
        UpperEavesBrace.Coating = EavesBraceCoating
        UpperEavesBrace.Denotation = EavesBraceName
        UpperEavesBrace.Note = EavesBraceOthers
        If EavesBraceCommodity <> "" Then
            UpperEavesBrace.ItemNumber = EavesBraceCommodity
        End If
        ' Only the brace is marked as the main part, with its prefix and the LotOrPhase assembly;
        ' the cleats are left as attached parts.
        UpperEavesBrace.IsMainPart = True
        UpperEavesBrace.MainPartPrefix = EavesBracePrefix
        UpperEavesBrace.Assembly = LotOrPhase
        ResultObjects.Add(UpperEavesBrace)

        'Adjust the eaves braces endpoints for proper end distances
        vGeneric = BraceSiffnerStartPoint.Subtract(BraceSiffnerEndPoint)
        vGeneric.Normalize()
        vGeneric.Multiply(eBrace.BottomEndDistance)
        BraceSiffnerStartPoint.Add(vGeneric)
        UpperEavesBrace.StartPoint = BraceSiffnerStartPoint


        ' The extended start point is kept as the weld location at the end of the method.
        Dim BottomEndPoint As New Point3d
        BottomEndPoint.setFrom(BraceSiffnerStartPoint)
        vGeneric = BraceSiffnerEndPoint.Subtract(BraceSiffnerStartPoint)
        vGeneric.Normalize()
        vGeneric.Multiply(eBrace.TopEndDistance)
        BraceSiffnerEndPoint.Add(vGeneric)

        UpperEavesBrace.EndPoint = BraceSiffnerEndPoint


        'Create Eaves Cleats for Beam web 

        m_FBCleatRole = ConstructRole(EavesBraceEndCleatModelRoleName & "#7" & m_PurlinCount & m_RowCount, eClassType.eStraightBeam)
        RoofAntiSagBase1.EnableBeamAttributes(m_FBCleatRole)

        ' The top cleat centre is TopPoint moved by minus (SetoutDistance plus TopCleatThickness)
        ' along SystemCS X. The cleat spans TopCleatLength centred on it along SystemCS Z.
        BraceSiffnerStartPoint.setFrom(TopPoint)
        vGeneric.setFrom(SystemCS.XAxis)
        vGeneric.Normalize()
        vGeneric.Multiply((eBrace.SetoutDistance + eBrace.TopCleatThickness) * -1)
        BraceSiffnerStartPoint.Add(vGeneric)
        BraceSiffnerEndPoint.setFrom(BraceSiffnerStartPoint)
        vGeneric.setFrom(SystemCS.ZAxis)
        vGeneric.Normalize()
        vGeneric.Multiply(eBrace.TopCleatLength / 2)
        BraceSiffnerStartPoint.Add(vGeneric)
        vGeneric.Multiply(-1)
        BraceSiffnerEndPoint.Add(vGeneric)

        'Create the top cleat of the eaves brace
        Dim FBCleat As StraightBeam
        ' The ridge and eaves turn the frame in opposite directions about X and swap the endpoint
        ' order, mirroring the cleat.
        CSBraceStartEnd.setFrom(SystemCS)
        If IsRidge = True Then
            CSBraceStartEnd.RotateCSAroundX(-PI / 2)
            FBCleat = Me.ThisJoint.CreateStraightBeam(eBrace.TopCleatClassName, eBrace.TopCleatSectoinName, m_FBCleatRole, BraceSiffnerStartPoint, BraceSiffnerEndPoint, CSBraceStartEnd)
        Else
            CSBraceStartEnd.RotateCSAroundX(PI / 2)
            FBCleat = Me.ThisJoint.CreateStraightBeam(eBrace.TopCleatClassName, eBrace.TopCleatSectoinName, m_FBCleatRole, BraceSiffnerEndPoint, BraceSiffnerStartPoint, CSBraceStartEnd)
        End If


        FBCleat.refAxis = eProfRefAxis.TopWeb_CenterV
        FBCleat.Material = EavesBraceEndCleatMaterial
        FBCleat.Coating = EavesBraceEndCleatCoating
        FBCleat.Denotation = EavesBraceEndCleatName
        FBCleat.Note = EavesBraceEndCleatOthers
        If EavesBraceEndCleatCommodity <> "" Then
            FBCleat.ItemNumber = EavesBraceEndCleatCommodity
        End If


        ResultObjects.Add(FBCleat)

        'Create a cleat for strut


        Dim StrutEndCleatBoltsAssambly As AstObjectsArr
        Dim StrutEndBeamBoltsRole As Role
        'Prepare a bolt assembly to use 
        StrutEndCleatBoltsAssambly = Me.ThisJoint.CreateObjectsArray
        ' The role is built even when no dropped cleat follows.
        m_StrutEndCleatRole = ConstructRole(SRSEndCleatModelRoleName & "#98" & m_PurlinCount & m_RowCount, eClassType.eStraightBeam)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)


        ' The dropped cleat reference point is TopBoltsPosition raised by half of GaugeLine2 and
        ' moved -22.5 along SystemCS X. It runs from half of the cleat length above that point
        ' down past the top cleat. For example, GaugeLine2 60, GaugeLine1 40, TopCleatLength 100
        ' and a gap of 10 put its lower end 210 below the reference point.
        If bIncludeDroppedPurlinCleats = True Then

            'Set the point to create the beam
            BraceSiffnerStartPoint.setFrom(TopBoltsPosition)

            vGeneric.setFrom(SystemCS.ZAxis)
            vGeneric.Normalize()

            vGeneric.Multiply(PurlinData.GaugeLine2 / 2)

            BraceSiffnerStartPoint.Add(vGeneric)

            vGeneric.setFrom(SystemCS.XAxis)
            vGeneric.Normalize()

            vGeneric.Multiply(-22.5)
            BraceSiffnerStartPoint.Add(vGeneric)

            BraceSiffnerEndPoint.setFrom(BraceSiffnerStartPoint)


            vGeneric.setFrom(SystemCS.ZAxis)
            vGeneric.Normalize()

            vGeneric.Multiply((m_DBStrutData.Cleat.Lenght / 2))

            BraceSiffnerStartPoint.Add(vGeneric)

            vGeneric.setFrom(SystemCS.ZAxis)
            vGeneric.Normalize()

            vGeneric.Multiply(PurlinData.GaugeLine2 / 2 + PurlinData.GaugeLine1 + eBrace.TopCleatLength + UnderPurlinCleatGap)
            vGeneric.Multiply(-1)
            BraceSiffnerEndPoint.Add(vGeneric)


            CSBraceStartEnd.setFrom(SystemCS)


            'Create the Cleat with the right lenght
            CSBraceStartEnd.RotateCSAroundY(PI / 2)

            CSBraceStartEnd.RotateCSAroundX(-PI / 2)

            'Create the dropped cleat based on the type
            DroppedStrutEndCleat = Me.ThisJoint.CreateStraightBeam(m_DBStrutData.DroppedCleatClassName, m_DBStrutData.DroppedCleatSectionName, m_StrutEndCleatRole, BraceSiffnerStartPoint, BraceSiffnerEndPoint, CSBraceStartEnd)
            DroppedStrutEndCleat.SetBeamRefAxis(eProfRefAxis.TopWeb_CenterV)

            DroppedStrutEndCleat.Material = SRSEndCleatEndCleatMaterial
            DroppedStrutEndCleat.Coating = SRSEndCleatCoating
            DroppedStrutEndCleat.Denotation = Me.SRSEndCleatName
            DroppedStrutEndCleat.Note = Me.SRSEndCleatOthers
            If Me.SRSEndCleatCommodity <> "" Then
                DroppedStrutEndCleat.ItemNumber = Me.SRSEndCleatCommodity

            End If
            ResultObjects.Add(DroppedStrutEndCleat)

            'Added to the bolt assembly
            StrutEndCleatBoltsAssambly.Add(DroppedStrutEndCleat)
            'Translate the coordinate system to create the holes in the cleat
            CSBraceStartEnd.setFrom(SystemCS)
            ' TopBoltsPosition lies at GaugeLine1 height, so adding half of GaugeLine2 puts the
            ' bolt frame midway between the two purlin gauge lines.
            vGeneric.setFrom(SystemCS.ZAxis)
            vGeneric.Normalize()

            vGeneric.Multiply(PurlinData.GaugeLine2 / 2)


            'HERE IT MUST BE THE LOCATION OF THE FIRST PURLIN '
            TmpPoint3d.setFrom(TopBoltsPosition)

            TmpPoint3d.Add(vGeneric)
            CSBraceStartEnd.Origin = TmpPoint3d


            CSBraceStartEnd.RotateCSAroundX(PI / 2)

            ' We need to change the number of bolts in Y if we are using one bolt
            Dim intOVERWRITE As Integer
            intOVERWRITE = CInt(m_DBStrutData.NumberOfBolts_Y)


            ' For a first strut, only one bolt row is used. A single hole is cut half of
            ' GaugeLine2 to one side (mirrored for HookBolts), and the frame is then moved a full
            ' GaugeLine2 the other way, so the bolt sits on the opposite gauge line.
            If bIsFirstStrut = True Then
                intOVERWRITE = 1
                vGeneric.Create(0, PurlinData.GaugeLine2 / -2, 0)
                If CladdingFixing = "HookBolts" Then
                    vGeneric.Multiply(-1)
                End If
                CSBraceStartEnd.TranslateCS(vGeneric)
                Dim AnHoleRole As Role
                Dim ThisHolePattern As Hole

                AnHoleRole = ConstructRole("Hole#22", eClassType.eHole)
                ThisHolePattern = DroppedStrutEndCleat.CreateHolePattern(AnHoleRole, eHoleType.eCirc, ePatternArranger.eRectangularArrg, m_DBStrutData.BoltDiameter + 2, eBeamEnd.eStartOfBeam, CSBraceStartEnd)

                ThisHolePattern.SetRectangularArrangerInfo(0, 0, 1, 1)
                ResultObjects.Add(ThisHolePattern)

                vGeneric.Multiply(-2)
                CSBraceStartEnd.TranslateCS(vGeneric)

            End If


            Dim DroppedCleatBolts As Bolt
            ' The bolt grid uses HolesPitch_X and NumberOfBolts_X along one direction, and
            ' GaugeLine2 with intOVERWRITE rows along the other.
            DroppedCleatBolts = Me.ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, _
                                                                  Me.BoltGrade, Me.BoltType, m_DBStrutData.HolesPitch_X, _
                                                                  PurlinData.GaugeLine2, m_DBStrutData.NumberOfBolts_X, _
                                                                  intOVERWRITE, m_DBStrutData.BoltDiameter, CSBraceStartEnd)


            DroppedCleatBolts.AssemblyLocation = eAssembleLocation.eBeamShop
            DroppedCleatBolts.BoltSet = Me.BoltAssembly
            DroppedCleatBolts.SetHoleTolerance(2, True)


            ThisAstObjects = Me.ThisJoint.CreateObjectsArray
            ThisAstObjects.Add(Purlins.Item(0))
            ThisAstObjects.Add(DroppedStrutEndCleat)
            ' The dropped cleat is bolted to the first purlin; this branch is reached only for
            ' non-ridge calls.
            DroppedCleatBolts.Connect(ThisAstObjects, eAssembleLocation.eBeamShop)
            ResultObjects.Add(DroppedCleatBolts)


        End If


        ' Index of the purlin that takes the strut end web hole: 0 at the eaves and the last
        ' purlin at the ridge.
        Dim StrutEndConnectionOnPurlin As Integer
        StrutEndConnectionOnPurlin = 0
        If IsRidge = True Then
            StrutEndConnectionOnPurlin = CInt(Purlins.Count - 1)
        End If

        ' The strut end bolt group holds the end purlin (left out for dropped braces, where the
        ' dropped cleat already in the array links to the purlin), the top cleat and at most one
        ' nearby row cleat.
        If IsRidge = True Then
            StrutEndCleatBoltsAssambly.Add(Purlins.Item(Purlins.Count - 1))
        Else
            If IsDropped = False Then
                StrutEndCleatBoltsAssambly.Add(Purlins.Item(0))
            End If
        End If
        StrutEndCleatBoltsAssambly.Add(FBCleat)

        'Add the members that were connected initially to the purlin
        Dim ll As Integer
        ' Each non-empty row cleat start point is expressed in CSGeneric, so its x is the distance
        ' from the station. The first cleat closer than twice TieOffset is added; for example,
        ' with TieOffset 50, x = -80 qualifies and x = 120 does not.
        If IsRidge = True Then
            For ll = 0 To m_LastRowCleats.GetUpperBound(0)
                If m_LastRowCleats(ll) Is Nothing = False Then
                    LastMember = m_LastRowCleats(ll)
                    TmpPoint3d = CType(LastMember.StartPoint, Point3d)
                    TmpPoint3d.TransformBy(CSGeneric.Matrix3d.Inverse)
                    'The distance must be less than the Tieoffset value
                    If Abs(TmpPoint3d.x) < eBrace.TieOffset * 2 Then
                        StrutEndCleatBoltsAssambly.Add(LastMember)
                        Exit For
                    End If
                End If
            Next ll
        Else
            For ll = 0 To m_FirstRowCleats.GetUpperBound(0)
                If m_FirstRowCleats(ll) Is Nothing = False Then
                    LastMember = m_FirstRowCleats(ll)
                    TmpPoint3d = CType(LastMember.StartPoint, Point3d)
                    TmpPoint3d.TransformBy(CSGeneric.Matrix3d.Inverse)
                    'The distance must be less than the Tieoffset value
                    If Abs(TmpPoint3d.x) < eBrace.TieOffset * 2 Then
                        StrutEndCleatBoltsAssambly.Add(LastMember)
                        Exit For
                    End If
                End If
            Next ll
        End If

        ' A single bolt at TopPoint joins the strut end group. The frame is turned a quarter turn
        ' about X, in opposite directions for ridge and eaves, and the bolt diameter comes from
        ' m_StrutData, not m_DBStrutData.
        CSBraceStartEnd.setFrom(SystemCS)
        If IsRidge = True Then
            CSBraceStartEnd.RotateCSAroundX(-PI / 2)
        Else
            CSBraceStartEnd.RotateCSAroundX(PI / 2)
        End If


        CSBraceStartEnd.Origin = TopPoint


        StrutEndBeamBoltsRole = ConstructRole(BoltRoleName & "#99", eClassType.eBolt)
        RoofAntiSagBase1.EnableBoltAttributes(StrutEndBeamBoltsRole)

        Dim FBCleatBolts As Bolt
        FBCleatBolts = Me.ThisJoint.CreateBoltInfinitMid(StrutEndBeamBoltsRole, _
                                                         Me.BoltGrade, Me.BoltType, 0, 0, 1, 1, _
                                                         m_StrutData.BoltDiameter, CSBraceStartEnd)


        FBCleatBolts.AssemblyLocation = eAssembleLocation.eBeamShop
        FBCleatBolts.BoltSet = Me.BoltAssembly
        ' The second argument is False here, while every other bolt in this method passes True.
        FBCleatBolts.SetHoleTolerance(2, False)


        FBCleatBolts.Connect(StrutEndCleatBoltsAssambly, eAssembleLocation.eBeamShop)
        ResultObjects.Add(FBCleatBolts)


        ' The purlin web hole is cut in the end purlin (the last one at the ridge), GaugeLine2
        ' below TopPoint (above with HookBolts), only when bIsDropped is False.
        If bIsDropped = False Then
            CSBraceStartEnd.setFrom(CSGeneric)
            CSBraceStartEnd.Origin = TopPoint


            vGeneric.Create(0, 0, PurlinData.GaugeLine2 / -1)
            If CladdingFixing = "HookBolts" Then
                vGeneric.Multiply(-1)
            End If

            CSBraceStartEnd.TranslateCS(vGeneric)
            CSBraceStartEnd.RotateCSAroundX(PI / 2)

            Dim AnHoleRole2 As Role
            AnHoleRole2 = ConstructRole("Hole", eClassType.eHole)
            Dim aPurlinBeam As StraightBeam
            Dim ThirdPurWebHole As Hole

            aPurlinBeam = Purlins.Item(StrutEndConnectionOnPurlin)

            ' The hole is 2 larger than the strut bolt; for example, a 12 bolt gets a 14 hole.
            ThirdPurWebHole = aPurlinBeam.CreateHolePattern(AnHoleRole2, eHoleType.eCirc, ePatternArranger.eRectangularArrg, m_StrutData.BoltDiameter + 2, eBeamEnd.eStartOfBeam, CSBraceStartEnd)
            ThirdPurWebHole.SetRectangularArrangerInfo(0, PurlinData.GaugeLine2, 1, 1)

            ResultObjects.Add(ThirdPurWebHole)

        End If


        'CREATE EAVES BOLTS
        'CREATE ThE BOLTS TO EAVES BRACE AT BOTTOM PURLIN
        vGeneric.setFrom(SystemCS.XAxis)

        vGeneric.Normalize()

        ' The brace-to-top-cleat bolt sits at TopPoint moved by SetoutDistance back along SystemCS
        ' X and by TopPointOffset along SystemCS Y, mirrored at the ridge like the brace end.
        vGeneric.Multiply(eBrace.SetoutDistance * -1)
        TmpPoint3d.setFrom(TopPoint)

        TmpPoint3d.Add(vGeneric)


        vGeneric.setFrom(SystemCS.YAxis)
        vGeneric.Normalize()

        vGeneric.Multiply(eBrace.TopPointOffset * -1)
        If IsRidge = True Then
            vGeneric.Multiply(-1)
        End If

        TmpPoint3d.Add(vGeneric)

        CSBraceStartEnd.setFrom(SystemCS)
        CSBraceStartEnd.RotateCSAroundY(-(PI / 2))
        CSBraceStartEnd.Origin = TmpPoint3d

        Dim EavesBolts3 As Bolt
        EavesBolts3 = Me.ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts2Role, _
                                                        Me.BoltGrade, Me.BoltType, 0, 0, 1, 1, _
                                                        eBrace.TopBoltsDiameter, CSBraceStartEnd)

        EavesBolts3.BoltSet = Me.BoltAssembly
        EavesBolts3.SetHoleTolerance(2, True)


        ThisAstObjects = Me.ThisJoint.CreateObjectsArray
        ThisAstObjects.Add(FBCleat)
        ThisAstObjects.Add(UpperEavesBrace)

        ' With ShopAssemblyForUnderPurlinCleat set, the bolt is left unassembled; otherwise it is
        ' fitted in the beam shop.
        If ShopAssemblyForUnderPurlinCleat Then
            EavesBolts3.AssemblyLocation = eAssembleLocation.eNoAssembly
            EavesBolts3.Connect(ThisAstObjects, eAssembleLocation.eNoAssembly)
        Else
            EavesBolts3.AssemblyLocation = eAssembleLocation.eBeamShop
            EavesBolts3.Connect(ThisAstObjects, eAssembleLocation.eBeamShop)
        End If


        ResultObjects.Add(EavesBolts3)


        'CREATE TOP	BOLTS
        CSBraceStartEnd.setFrom(CType(UpperEavesBrace.getSysCSStart, CS3d))

        If IsRidge = True Then


            TmpPoint3d.Create(((eBrace.BottomHolesPitch / 2) * -1) - eBrace.BottomEndDistance, eBrace.TieOffset, 0)
            TmpPoint3d.TransformBy(CSBraceStartEnd.Matrix3d)
            CSBraceStartEnd.Origin = TmpPoint3d
            'Rotate the axis
            CSBraceStartEnd.RotateCSAroundX(-(PI / 2))
        Else
            CSBraceStartEnd.RotateCSAroundX(PI)

            TmpPoint3d.Create(((eBrace.BottomHolesPitch / 2) * -1) - eBrace.BottomEndDistance, 0, -eBrace.TieOffset)
            TmpPoint3d.TransformBy(CSBraceStartEnd.Matrix3d)
            CSBraceStartEnd.Origin = TmpPoint3d
        End If

        Dim CSBoltCSK As New CS3d
        CSBoltCSK.setFrom(CSBraceStartEnd)

        ' Example: pitch 60 and end distance 30 give a centre at x = -60. EavesBolts4 then sits at
        ' -30, and EavesBolts5 (one pitch back) at -90.
        vGeneric.setFrom(CSBoltCSK.XAxis)
        vGeneric.Normalize()
        vGeneric.Multiply(eBrace.BottomHolesPitch / 2)

        TmpPoint3d.setFrom(CSBoltCSK.Origin)
        TmpPoint3d.Add(vGeneric)


        CSBoltCSK.Origin = TmpPoint3d


        CSBoltCSK.RotateCSAroundX(PI / 2)

        Dim EavesBolts4 As Bolt
        ' EavesBolts4 joins the brace to the lower cleat.
        EavesBolts4 = Me.ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts1Role, Me.BoltGrade, Me.BoltType, _
                                                        eBrace.BottomHolesPitch, 0, 1, 1, _
                                                        eBrace.BottomBoltsDiameter, CSBoltCSK)
        EavesBolts4.BoltSet = Me.BoltAssembly

        EavesBolts4.SetHoleTolerance(2, True)


        'ADD BOLTS TO TOP of BRACE ''

        ThisAstObjects = Me.ThisJoint.CreateObjectsArray
        ThisAstObjects.Add(UpperEavesBrace)
        ThisAstObjects.Add(LowerEavesCleat)

        'If there is a gusset plate shop assembly the full brace.
        If ShopAssemblyForUnderPurlinCleat Then
            EavesBolts4.AssemblyLocation = eAssembleLocation.eNoAssembly
            EavesBolts4.Connect(ThisAstObjects, eAssembleLocation.eNoAssembly)
        Else
            EavesBolts4.AssemblyLocation = eAssembleLocation.eBeamShop
            EavesBolts4.Connect(ThisAstObjects, eAssembleLocation.eBeamShop)
        End If
        If IsRidge = True Then
            ' Only the ridge clears FinishCalculationAtGap on this bolt.
            EavesBolts4.FinishCalculationAtGap = False
        End If
        ResultObjects.Add(EavesBolts4)


        vGeneric.setFrom(CSBoltCSK.XAxis)
        vGeneric.Normalize()
        vGeneric.Multiply(eBrace.BottomHolesPitch * -1)

        TmpPoint3d.setFrom(CSBoltCSK.Origin)
        TmpPoint3d.Add(vGeneric)


        CSBoltCSK.Origin = TmpPoint3d

        Dim EavesBolts5 As Bolt
        EavesBolts5 = Me.ThisJoint.CreateBoltInfinitMid(m_EavesBraceBolts1Role, Me.BoltGrade, Me.BoltType, _
                                                        eBrace.BottomHolesPitch, 0, 1, 1, _
                                                        eBrace.BottomBoltsDiameter, CSBoltCSK)
        EavesBolts5.AssemblyLocation = eAssembleLocation.eBeamShop
        EavesBolts5.BoltSet = Me.BoltAssembly
        EavesBolts5.SetHoleTolerance(2, True)
        ' EavesBolts5 connects only the brace. Its binding length is increased by
        ' TopCleatThickness.
        EavesBolts5.BindingLengthAddition = eBrace.TopCleatThickness

        ThisAstObjects = Me.ThisJoint.CreateObjectsArray
        ThisAstObjects.Add(UpperEavesBrace)


        EavesBolts5.Connect(ThisAstObjects, eAssembleLocation.eBeamShop)
        ResultObjects.Add(EavesBolts5)

        'Locate the slot of the lower cleat
        TmpPoint3d.Create(eBrace.BottomHolesPitch / 2, 0, 0)
        TmpPoint3d.TransformBy(CSBraceStartEnd.Matrix3d)

        CSBraceStartEnd.setFrom(CSMember)
        CSBraceStartEnd.Origin = TmpPoint3d


        CSBraceStartEnd.RotateCSAroundY(PI / 2)

        If IsRidge = True Then
            vGeneric.Create(0, 0, 0)
            CSBraceStartEnd.TranslateCS(vGeneric)

        End If
        Dim FourPurlinWebHole As Hole

        Dim HolePatternRole4 As Role

        HolePatternRole4 = Me.ThisJoint.CreateRole("Hole")

        FourPurlinWebHole = LowerEavesCleat.CreateHolePattern(HolePatternRole4, eHoleType.eSlot, ePatternArranger.eCircularArrg, eBrace.BottomBoltsDiameter + 2, eBeamEnd.eEndOfBeam, CSBraceStartEnd)

        FourPurlinWebHole.SetCircularArrangerInfo(eBrace.BottomHolesPitch, 1)
        ' The slot length is 2 × π × pitch / 4.5 plus the diameter plus 2. For pitch 60 and a 12
        ' bolt, that is 376.99 / 4.5 + 14, about 97.8.
        FourPurlinWebHole.SetHoleSlotLength((((eBrace.BottomHolesPitch * PI * 2) / 4.5) + eBrace.BottomBoltsDiameter + 2))

        ResultObjects.Add(FourPurlinWebHole)

        'CREATE WELD 
        Dim Simple2Weld As Weld

        ' A fillet weld of size UpperWeldSize at the extended brace start joins the brace, the
        ' lower cleat, the top cleat and, when built, the dropped cleat, without an assembly
        ' location.
        Simple2Weld = Me.ThisJoint.CreateWeld(m_WeldRole, eWeldType.eSimpleFilletWeld, UpperWeldSize, BottomEndPoint, SystemCS)
        ThisAstObjects = Me.ThisJoint.CreateObjectsArray
        ThisAstObjects.Add(UpperEavesBrace)
        ThisAstObjects.Add(LowerEavesCleat)
        ThisAstObjects.Add(FBCleat)


        If IsNothing(DroppedStrutEndCleat) = False Then
            ThisAstObjects.Add(DroppedStrutEndCleat)
        End If

        Simple2Weld.Connect(ThisAstObjects, eAssembleLocation.eNoAssembly)
        ResultObjects.Add(Simple2Weld)

    End Sub


End Class
