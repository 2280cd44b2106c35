' Builds one side of a double trimmer connection between a main member and a secondary member,
' called once with SEL "ONE" and once with another value, which later checks treat as "TWO". It
' projects the secondary's axis onto the main member to place a frame and to classify the end as
' "short" or "long", loads cleat data into the shared CleatMatch, then builds either a formed end
' welded to the secondary or a cleat with optional packing and a secondary shortening. The cleat
' is then joined to the secondary by bolts or a weld. The "ONE" call only adds its cleat or formed
' end to the shared BoltsArray; the bolts through the main member are made in the "TWO" call and
' connect everything in BoltsArray, so "ONE" must run first. Every created object goes into
' m_ResultObjects, and CleatMatch's two gauge lines are put back at the end.
Option Explicit On
Imports System.Math
Imports BaseEndPlateUtilities
Imports System.io
Imports System.Diagnostics.FileVersionInfo
Imports DefaultValues
Imports SDNFMessages
Imports ASBaseLibrary.Model
Imports ASBaseLibrary.Values
Imports ASBaseLibrary.Helper
Imports ASBaseLibrary.AngleFunctions

Partial Public Class TrimmerConnectionDouble
    Inherits ASBaseLibrary.ASRuleBase


    ''' <summary>
    ''' Cleat is passed ByVal, so the cleat created here is used for bolts, welds and BoltsArray
    ''' inside this call and is not handed back through the parameter. tempEnd picks which end of
    ''' SecondaryMember is being connected.
    ''' </summary>
    Private Sub CreatingObj(ByVal MainMember, ByVal SecondaryMember, ByVal CleatRole, ByVal Cleat, ByVal tempEnd, ByVal SEL)
        Dim oPack As AstSTEELAUTOMATIONLib.Plate
        Dim cs4 As DSCGEOMCOMLib.CS3d
        Dim p12 As DSCGEOMCOMLib.Point3d
        Dim bCltSecSmall As Boolean
        Dim Csp As DSCGEOMCOMLib.CS3d
        Dim PO5 As DSCGEOMCOMLib.Point3d
        Dim cs11 As DSCGEOMCOMLib.CS3d
        Dim Pstart As DSCGEOMCOMLib.Point3d
        Dim PackBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim MainIntersect As DSCGEOMCOMLib.Point3d
        Dim Beam3 As AstSTEELAUTOMATIONLib.StraightBeam
        Dim Profile1 As AstSTEELAUTOMATIONLib.Role
        Dim MainPartThick As Double
        Dim bCltInwardMirror As Boolean
        Dim cs2 As DSCGEOMCOMLib.CS3d
        Dim PPL As DSCGEOMCOMLib.plane
        Dim vCltDist As DSCGEOMCOMLib.Vector3d
        Dim cs10 As DSCGEOMCOMLib.CS3d
        Dim cs5 As DSCGEOMCOMLib.CS3d
        Dim cs8 As DSCGEOMCOMLib.CS3d
        Dim cs15 As DSCGEOMCOMLib.CS3d
        Dim vCampo As DSCGEOMCOMLib.Vector3d
        Dim tempEnd2 As AstSTEELAUTOMATIONLib.eBeamEnd
        Dim Specn As String
        Dim [Type] As String
        Dim cSTrimmer As DSCGEOMCOMLib.CS3d
        Dim PO712 As DSCGEOMCOMLib.Point3d
        Dim BackMarkSec As Double
        Dim tClass2 As String
        Dim SwapOrient As Boolean
        Dim tSec2 As String
        Dim SavedGuageLineFlang As Double
        Dim SavedGuageLineWeb As Double
        Dim cs3d As DSCGEOMCOMLib.CS3d
        Dim SavedEndDistBot As Double
        Dim SavedEndDistTop As Double
        Dim PO7 As DSCGEOMCOMLib.Point3d
        Dim bCltInverTrimm As DSCGEOMCOMLib.Vector3d
        Dim axisLenght As DSCGEOMCOMLib.Vector3d
        Dim AxisForProjection As ASBaseLibrary.Axis
        Dim ContourLength1 As Double
        Dim ContourLength2 As Double
        Dim SecEndSetout As String
        Dim ClearanceDist As Double
        Dim EndDistValue As Double
        Dim InversionDir As Integer
        Dim MaxThickness As Double
        Dim Profile3 As AstSTEELAUTOMATIONLib.Role

        ' SEL "ONE" reads the first set of cleat settings. Any other value reads the second set,
        ' although later blocks test for "TWO" explicitly.
        If SEL = "ONE" Then
            tClass2 = TrimmerCleatClass
            tSec2 = TrimmerCleatSize
            SwapOrient = SwapCleatOrient
            BackMarkSec = BackMarkSecondary
        Else
            tClass2 = TrimmerCleatClass2
            tSec2 = TrimmerCleatSize2
            SwapOrient = SwapCleatOrient2
            BackMarkSec = BackMarkSecondary2
        End If

        ' These frames are all filled later with SetFrom or by assignment. Creating them here
        ' means SetFrom always has an existing object to copy into.
        Csp = New DSCGEOMCOMLib.CS3dClass
        cs10 = New DSCGEOMCOMLib.CS3dClass
        cs5 = New DSCGEOMCOMLib.CS3dClass
        cs11 = New DSCGEOMCOMLib.CS3dClass
        cs4 = New DSCGEOMCOMLib.CS3dClass
        cs8 = New DSCGEOMCOMLib.CS3dClass
        cs2 = New DSCGEOMCOMLib.CS3dClass
        cSTrimmer = New DSCGEOMCOMLib.CS3dClass
        Dim cs13 As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass

        ' GetOuterCS gives the secondary's frame at the connected end. Csp keeps an untouched
        ' copy, because cs3d is moved and rotated below while Csp.Origin stays the reference point
        ' for the short/long tests.
        cs3d = SecondaryMember.GetOuterCS(MainMember, tempEnd)
        Csp.SetFrom(cs3d)

        'BELOW - PROJECT INERTION POINT ONTO MAIN BEAM, IF EXISTS

        tempEnd2 = tempEnd
        vCltDist = New DSCGEOMCOMLib.Vector3dClass
        PO712 = New DSCGEOMCOMLib.Point3dClass
        Pstart = New DSCGEOMCOMLib.Point3dClass
        PO7 = New DSCGEOMCOMLib.Point3dClass
        p12 = New DSCGEOMCOMLib.Point3dClass
        vCampo = New DSCGEOMCOMLib.Vector3dClass

        bCltInwardMirror = UseCSKBoltSec
        If UseRCR = True Then
            bCltInwardMirror = False
        End If

        ' Cross-section centres at both ends of the secondary. They first serve to build the
        ' member axis. They are overwritten later as the cleat's two end points.
        PO712 = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_START)
        Pstart = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_END)

        'CREAZIONE DI UN PUNTO NELLA AXIS NEL MIDDLE DELLA SECONDARIA

        SecondaryMember.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.profMIDDLEfree, p12, vCampo)

        ' CREAZIONE DELL'ASSE RISPETTO AL QUALE POI VOGLIO MIRRARE LA MIA SECONDARIA

        If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
            ' The axis vector runs from the far end's centre toward the connected end, and PO7 is
            ' set to that far end as the base point. For END_START this is start minus end, so the
            ' vector points toward the start.
            axisLenght = PO712.Subtract(Pstart)
            PO7.SetFrom(Pstart)
        Else
            axisLenght = Pstart.Subtract(PO712)
            PO7.SetFrom(PO712)
        End If

        ' This axis is cast along the secondary toward the main member. MainIntersect receives the
        ' first point where it meets the main member's body.
        AxisForProjection = New ASBaseLibrary.Axis(axisLenght, PO7)

        MainIntersect = New DSCGEOMCOMLib.Point3dClass
        AxisForProjection.IntersectWithBeam(MainMember, MainIntersect, CType(0, AstSTEELAUTOMATIONLib.eBodyContext), True, True)

        PPL = New DSCGEOMCOMLib.planeClass
        ' A plane through the intersection point, square to the secondary's axis, stands for the
        ' face where the secondary meets the main member.
        PPL.CreateFromPointAndNormal(MainIntersect, axisLenght)

        ' A QUESTO PUNTO PROIETTO IL PUNTO COI NELL'ASSE DELLA MAIN ED ESTRAGGO IL CS DEL PROFILO IN QUEL PUNTO
        'AXIS PROJECTION

        PO7.SetFrom(p12)
        ' The middle point of the secondary's reference axis is dropped onto that plane. cs3d
        ' keeps its axes but now has its origin on the main member's face, on the secondary's
        ' centre line.
        PO7.orthoProject(PPL)
        cs3d.Origin = PO7

        'POINT-PLANE INTERFERENCE CHECK
        If (PPL.PointIsOnPlaneTol(Csp.Origin, 1)) Then
            [Type] = "short"
        Else
            [Type] = "long"
        End If



        'IF EXIST WCP & IT HAS AUTOFORM AND IT IS THE ONE THAT DEFORM
        'THEN WE GET THE CLEAT WITH THE GREAT DEPTH
        'First WCP is the one that Deform
        If HotRolledExist = True Then
            Dim Pc1 As DSCGEOMCOMLib.Point3d
            Pc1 = New DSCGEOMCOMLib.Point3dClass

            Dim Csver As DSCGEOMCOMLib.CS3d
            Csver = New DSCGEOMCOMLib.CS3dClass

            Dim ZaxisC As DSCGEOMCOMLib.Vector3d
            ZaxisC = New DSCGEOMCOMLib.Vector3dClass

            Dim csks As DSCGEOMCOMLib.CS3d
            csks = New DSCGEOMCOMLib.CS3dClass

            Dim PSecStart As DSCGEOMCOMLib.Point3d
            PSecStart = New DSCGEOMCOMLib.Point3dClass

            Dim PSecEnd As DSCGEOMCOMLib.Point3d
            PSecEnd = New DSCGEOMCOMLib.Point3dClass

            Dim axisLenghtHR As DSCGEOMCOMLib.Vector3d
            axisLenghtHR = New DSCGEOMCOMLib.Vector3dClass

            Dim ZaxisPCSecCS As DSCGEOMCOMLib.Vector3d
            ZaxisPCSecCS = New DSCGEOMCOMLib.Vector3dClass

            Dim FlangeThick1 As DSCGEOMCOMLib.Vector3d
            FlangeThick1 = New DSCGEOMCOMLib.Vector3dClass

            Dim thickness1 As Double
            Dim ax1 As ASBaseLibrary.Axis
            Dim PO3 As DSCGEOMCOMLib.Point3d
            Dim PPL2 As DSCGEOMCOMLib.plane

            'AXIS DEFINITION
            PSecStart = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_START)
            PSecEnd = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_END)

            'AXIS DEFINITION
            If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                ' As in the first test, the axis points from the far end toward the connected end.
                ' Here it is normalised so it can serve as the X axis of the csks frame.
                axisLenghtHR = PSecStart.Subtract(PSecEnd)
            Else
                axisLenghtHR = PSecEnd.Subtract(PSecStart)
            End If

            axisLenghtHR.Normalize()
            csks.XAxis = axisLenghtHR

            ZaxisPCSecCS.SetFrom(SecondaryMember.getSysCSEnd.ZAxis)
            csks.YAxis = ZaxisPCSecCS

            ' Z is taken as X cross Y. This gives a right-handed frame whose Y follows the
            ' secondary end frame's Z axis.
            csks.ZAxis = csks.XAxis.CrossProduct(csks.YAxis)

            Csver.SetFrom(csks)

            ZaxisC.SetFrom(Csver.YAxis)
            ZaxisC.Normalize()

            thickness1 = SecondaryMember.getProfType.getGeometricalData(CType(1, AstSTEELAUTOMATIONLib.eProfCommonData))

            ' ZaxisC becomes the offset from the cross-section centre to the edge at half the
            ' profile value. Pc1 is that offset point, and the axis through it finds where this
            ' edge line meets the main member.
            ZaxisC.Multiply(thickness1 / 2)
            Pc1.SetFrom(ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_null))

            Pc1.Add(ZaxisC)

            ax1 = New ASBaseLibrary.Axis(Csver.XAxis, Pc1)
            PO3 = New DSCGEOMCOMLib.Point3dClass

            ax1.IntersectWithBeam(MainMember, PO3, CType(0, AstSTEELAUTOMATIONLib.eBodyContext), True, True)
            PPL2 = New DSCGEOMCOMLib.planeClass
            PPL2.CreateFromPointAndNormal(PO3, Csver.XAxis)

            Pc1.orthoProject(PPL2)

            Csver.Origin = Pc1

            'POINT-PLANE INTERFERENCE CHECK
            If (PPL2.PointIsOnPlaneTol(Csp.Origin, 1)) = False Then
                [Type] = "short"
            Else
                [Type] = "long"
            End If
        End If

        'OPEN CONNECTION AND COLLECT GENERAL PLATE DATA
        '--------------------------------------------------------------
        ' READS INPUT DATA and database data


        CleatMatch.getCleat(MainMember, SecondaryMember, [Type])

        ' CleatMatch.getCleat has just filled CleatMatch for this end type. Its pack plate
        ' thickness becomes the default packing thickness, which may be replaced by
        ' HPlateThickness below.
        MainPartThick = CleatMatch.PPThickness

        ' For an outward autoform, the flange gauge is reduced by the secondary web thickness.
        ' This change and the back-mark overrides below are undone at the end of the method from
        ' the saved copies.
        If AutoFormDirection = "AutoformOut" Then
            CleatMatch.CltGuageLineFlang = CleatMatch.CltGuageLineFlang - CleatMatch.SecMemThick
        End If

        ' These copies are taken after the autoform adjustment and before the non-standard
        ' overrides. Only the two gauge lines are restored at the end; the end distances stay
        ' overwritten in CleatMatch.
        SavedGuageLineWeb = CleatMatch.CltGuageLineWeb
        SavedGuageLineFlang = CleatMatch.CltGuageLineFlang
        SavedEndDistTop = CleatMatch.EndDistTop
        SavedEndDistBot = CleatMatch.EndDistBot

        ' A non-standard cleat takes its gauge lines from the back-mark settings, using the
        ' secondary value chosen for this side. It takes edge distances from the settings only
        ' when HotRolledExist is set.
        If StandardCleat = False Then
            CleatMatch.CltGuageLineWeb = BackMarkSec
            CleatMatch.CltGuageLineFlang = BackMarkMain
            If HotRolledExist = True Then
                CleatMatch.EndDistTop = EdgeDistanceTop
                CleatMatch.EndDistBot = EdgeDistanceBottom
            End If
        End If

        'cs3d is the local members CS translated to the central axis of the secondary
        'rotated by 180 degrees around the X axis
        cs3d.RotateCSAroundZ(PI / 2)
        ' After the quarter turn about Z and the half turn about X, cs3d's X axis runs along the
        ' cleat's length. The end points below are measured along that axis.
        cs3d.RotateCSAroundX(PI)

        ' Each copy starts from the same turned frame and is later given its own rotations: cs5
        ' for the packing, cs4 for the main-member bolts, cs8 for the secondary bolts and cs13 for
        ' the weld.
        cs10.SetFrom(cs3d)
        cs5.SetFrom(cs3d)
        cs4.SetFrom(cs3d)
        cs8.SetFrom(cs3d)
        cs13.SetFrom(cs3d)

        vCltDist.SetFrom(cs3d.XAxis)
        PO712.SetFrom(cs3d.Origin)
        Pstart.SetFrom(cs3d.Origin)

        If StandardCleat = True OrElse HotRolledExist = False Then

            vCltDist.Normalize()
            vCltDist.Multiply(CleatMatch.GaugeLineWeb2 + CleatMatch.EndDistTop)
            PO712.Add(vCltDist)

            ' The vector was scaled in the previous step. It is normalised again so the second
            ' multiply gives an exact length instead of compounding the first factor.
            vCltDist.Normalize()
            vCltDist.Multiply(CleatMatch.GaugeLineWeb1 - CleatMatch.EndDistBot)
            Pstart.Add(vCltDist)

        Else

            ' The hot-rolled non-standard case centres the cleat on the middle of the two gauge
            ' lines and spaces its holes by FixingBoltCentres. Example: gauges 60 and 140 give an
            ' extension of 80 and a middle at 100; with FixingBoltCentres 70 and end distances 30,
            ' the points land at 165 and 35.
            Dim ExtensionReciprocal As Double

            'the difference between lines 1 & 2 is the extension
            'rebuilt for the local web sections
            ExtensionReciprocal = (CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1)

            'In case of WCP deformed the calculation of the
            'web drill starts from the center of the flanges and
            'not from the upper edge of the WCP
            vCltDist.Normalize()
            vCltDist.Multiply(CleatMatch.GaugeLineWeb2 - ExtensionReciprocal / 2 + FixingBoltCentres / 2 + CleatMatch.EndDistTop)
            PO712.Add(vCltDist)

            vCltDist.Normalize()
            vCltDist.Multiply(CleatMatch.GaugeLineWeb1 + ExtensionReciprocal / 2 - FixingBoltCentres / 2 - CleatMatch.EndDistBot)
            Pstart.Add(vCltDist)

        End If

        cs15 = New DSCGEOMCOMLib.CS3dClass
        ' The new frame created on the previous line is replaced by the secondary's end frame. Its
        ' origin is then moved onto the cleat origin found above, and cs3d copies it to become the
        ' frame the cleat is built in.
        cs15 = SecondaryMember.getSysCSEnd

        cs15.Origin = cs3d.Origin
        cs3d.SetFrom(cs15)

        bCltInverTrimm = New DSCGEOMCOMLib.Vector3dClass

        ' A mirrored cross-section flips the Y axis so the cleat is placed on the same physical
        ' side of the web.
        If SecondaryMember.CrossSectionMirrored Then
            bCltInverTrimm.SetFrom(cs3d.YAxis)
            bCltInverTrimm.Multiply(-1)
            cs3d.YAxis = bCltInverTrimm
        End If

        ' At the start end the frame is turned a half turn about Z so its axes face the other way
        ' along the member. A final quarter turn about Y then sets the profile's orientation for
        ' CreateStraightBeam.
        If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
            cs3d.RotateCSAroundZ(PI)
        End If

        cs3d.RotateCSAroundY(PI / 2)


        ' Both cleat end points are pushed across by SecMemThick along the end frame's Y axis.
        ' Example: with a 6 mm web, each point moves 6 along that axis.
        bCltInverTrimm.SetFrom(cs15.YAxis)
        bCltInverTrimm.Normalize()
        bCltInverTrimm.Multiply(CleatMatch.SecMemThick)
        Pstart.Add(bCltInverTrimm)
        PO712.Add(bCltInverTrimm)


        bCltSecSmall = False

        ' Below - Whether to create a Pack Plate or Pack Tab, choice is made in main programme

        Specn = SecondaryMember.getProfType().getSectionName
        ' A section name starting with "ULT" marks the secondary as small. Substring(0, 3) throws
        ' for names shorter than three characters.
        If Specn.Substring(0, 3) = "ULT" Then
            bCltSecSmall = True
        Else
            bCltSecSmall = False
        End If

        ' With no pack section in the cleat data and a secondary that is not small, a rectangular
        ' pack plate is used. Its thickness HPlateThickness then replaces MainPartThick wherever
        ' packing thickness is needed below, including the main-bolt offset.
        If CleatMatch.PlateName = "none" And bCltSecSmall = False Then

            MainPartThick = HPlateThickness
            PackPlateTabExist = True

        Else
            PackPlateTabExist = False
        End If

        'Below - To create a plate, use the pack plate command and then create the profile
        'or the pack plate can be replaced by two profiles
        '-----------------------------------------------------------

        If WCPExist1 = False Then

            If bCltInwardMirror = True Then
                ' A small secondary without a pack section gets no packing object. The cleat is
                ' only stood off by the packing thickness so the gap is kept.
                If CleatMatch.PlateName = "none" And bCltSecSmall = True Then
                    Dim two As DSCGEOMCOMLib.Vector3d
                    two = New DSCGEOMCOMLib.Vector3dClass
                    two.SetFrom(cs15.YAxis)
                    two.Normalize()
                    two.Multiply(MainPartThick)

                    PO712.Add(two)
                    Pstart.Add(two)
                Else
                    Dim five As DSCGEOMCOMLib.Point3d
                    Dim six As DSCGEOMCOMLib.Point3d
                    Dim treV As DSCGEOMCOMLib.Vector3d

                    five = New DSCGEOMCOMLib.Point3dClass
                    six = New DSCGEOMCOMLib.Point3dClass
                    treV = New DSCGEOMCOMLib.Vector3dClass

                    treV.SetFrom(cs15.YAxis)
                    treV.Normalize()
                    treV.Multiply(MainPartThick)

                    ' The cleat is moved out by the packing thickness first. The pack's own end
                    ' points are then built from cs5, which still holds the frame as it was before
                    ' the cleat frame was rebuilt.
                    PO712.Add(treV)
                    Pstart.Add(treV)

                    treV.SetFrom(cs5.XAxis)

                    six.SetFrom(cs5.Origin)
                    five.SetFrom(cs5.Origin)

                    treV.Normalize()
                    ' The pack's end points are measured along the same axis as the cleat, using
                    ' the pack's own end distances. Example: gauges 60 and 140 with pack end
                    ' distances 25 give 35 and 165.
                    treV.Multiply(CleatMatch.GaugeLineWeb2 + CleatMatch.PPTopEndDist)
                    six.Add(treV)

                    treV.Normalize()
                    treV.Multiply(CleatMatch.GaugeLineWeb1 - CleatMatch.PPBotEndDist)
                    five.Add(treV)

                    treV.SetFrom(cs15.YAxis)
                    treV.Normalize()
                    'CleatMatch.SecMemThick = web thickness of secondary section
                    treV.Multiply(MainPartThick / 2 + CleatMatch.SecMemThick)

                    six.Add(treV)
                    five.Add(treV)


                    ' cs5 is reset to the cleat's frame so the pack shares the cleat's
                    ' orientation. The pack is moved along the member by the web gauge, in the
                    ' opposite direction at the start end, and its frame is then turned a quarter
                    ' turn about X.
                    cs5.SetFrom(cs3d)
                    treV.SetFrom(cs15.XAxis)
                    treV.Normalize()

                    If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                        treV.Multiply(-1)
                    End If
                    treV.Multiply(CleatMatch.CltGuageLineWeb)
                    five.Add(treV)
                    six.Add(treV)


                    cs5.RotateCSAroundX(PI / 2)

                    ' This path builds a rectangular plate. Example: gauges 60 and 140 with
                    ' HPlateEndDistance 30 give a plate length of 80 + 60 = 140, with width
                    ' HPlateWidth and thickness MainPartThick.
                    If CleatMatch.PlateName = "none" And bCltSecSmall = False Then

                        Dim csPack As DSCGEOMCOMLib.CS3d
                        csPack = New DSCGEOMCOMLib.CS3dClass

                        Dim vTrans1 As DSCGEOMCOMLib.Vector3d
                        vTrans1 = New DSCGEOMCOMLib.Vector3dClass

                        csPack.SetFrom(cs5)

                        Dim cltSecMemThick As Double = CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1 + HPlateEndDistance + HPlateEndDistance
                        Dim cltSecMemThickWidth As Double = HPlateWidth
                        Dim cltSecMemThickThick As Double = MainPartThick

                        ' inversionY picks the side of the web for the plate: 0 for an unmirrored
                        ' start end or a mirrored end end, and -MainPartThick for the other two
                        ' cases. The web thickness is then added to 0 or taken from the negative
                        ' value. Example: pack 10 and web 6 give 6 or -16.
                        Dim inversionY As Double = 0
                        If SecondaryMember.CrossSectionMirrored = True Then
                            inversionY = -MainPartThick
                        End If

                        If Not tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                            If SecondaryMember.CrossSectionMirrored = True Then
                                inversionY = 0
                            Else
                                inversionY = -MainPartThick
                            End If

                        End If

                        If inversionY = 0 Then
                            inversionY += CleatMatch.SecMemThick

                        Else
                            inversionY -= CleatMatch.SecMemThick
                        End If

                        ' When this side is to be moved, MoveDist is added away from the web in
                        ' the direction inversionY already points. The inner bCltInwardMirror test
                        ' always holds here because the enclosing block requires it.
                        If Move = True AndAlso (MoveFirst And SEL = "ONE") Then
                            If bCltInwardMirror = True Then

                                If inversionY > 0 Then
                                    inversionY += MoveDist
                                Else
                                    inversionY -= MoveDist
                                End If
                            End If
                        End If

                        If Move = True AndAlso (MoveSecon And SEL = "TWO") Then
                            If bCltInwardMirror = True Then

                                If inversionY > 0 Then
                                    inversionY += MoveDist
                                Else
                                    inversionY -= MoveDist
                                End If
                            End If
                        End If


                        ' The X term equals (GaugeLineWeb1 + GaugeLineWeb2) / 2, which centres
                        ' the plate between the two gauge lines, up from the trimmer's bottom.
                        ' Example: 60 and 140 give 100.
                        vTrans1.Create(CleatMatch.GaugeLineWeb2 - ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2), CleatMatch.CltGuageLineWeb, inversionY)
                        csPack.TranslateCS(vTrans1)

                        Dim PackerColumn As AstSTEELAUTOMATIONLib.Role
                        ' The role attribute codes and the class type are passed as raw numbers.
                        ' ConstructionHelpers.ConstructRole defines their meaning.
                        PackerColumn = ASBaseLibrary.ConstructionHelpers.ConstructRole(NSPackPlateModelRole, CType(300, AstSTEELAUTOMATIONLib.eClassType), False)
                        PackerColumn.Attribute(CType(52, AstSTEELAUTOMATIONLib.eAttributeCodes)) = 1
                        PackerColumn.Attribute(CType(44, AstSTEELAUTOMATIONLib.eAttributeCodes)) = 1
                        PackerColumn.Attribute(CType(43, AstSTEELAUTOMATIONLib.eAttributeCodes)) = 1
                        oPack = ThisJoint.CreatePlateRectangular(PackerColumn, cltSecMemThick, cltSecMemThickWidth, cltSecMemThickThick, csPack)
                        oPack.Material = NSPackPlateMaterial
                        oPack.Coating = NSPackPlateCoating
                        oPack.Denotation = NSPackPlateName
                        If NSPackPlateCommodity <> "" Then
                            oPack.ItemNumber = NSPackPlateCommodity
                        End If
                        oPack.Note = NSPackPlateOthers
                        oPack.MainPartPrefix = PackPlatePrefix


                        ' m_ResultObjects collects every object this method creates for the joint.
                        ' The same plate is later added to the secondary bolt connection and given
                        ' its own hole tolerance.
                        m_ResultObjects.Add(oPack)

                    Else

                        ' This branch is reached only when the cleat data names a pack section.
                        ' The packing is then built as a straight beam of that section from the
                        ' two pack points.
                        Dim Profile As AstSTEELAUTOMATIONLib.Role
                        Profile = ASBaseLibrary.ConstructionHelpers.ConstructRole(PackPlateModelRole, CType(203, AstSTEELAUTOMATIONLib.eClassType), False)
                        EnableBeamAttributes(Profile)

                        ' The move shifts only the pack's two end points along the end frame's Y
                        ' axis. The cleat's points are moved separately in the cleat branch
                        ' further down.
                        If Move = True AndAlso (MoveFirst And SEL = "ONE") Then
                            If bCltInwardMirror = True Then
                                Dim three As DSCGEOMCOMLib.Vector3d
                                three = New DSCGEOMCOMLib.Vector3dClass
                                three.SetFrom(cs15.YAxis)
                                three.Normalize()
                                three.Multiply(MoveDist)

                                five.Add(three)
                                six.Add(three)
                            End If

                        End If

                        If Move = True AndAlso (MoveSecon And SEL = "TWO") Then
                            If bCltInwardMirror = True Then
                                Dim three As DSCGEOMCOMLib.Vector3d
                                three = New DSCGEOMCOMLib.Vector3dClass
                                three.SetFrom(cs15.YAxis)
                                three.Normalize()
                                three.Multiply(MoveDist)

                                five.Add(three)
                                six.Add(three)
                            End If

                        End If

                        PackBeam = ThisJoint.CreateStraightBeam(CleatMatch.PlateClassName, CleatMatch.PlateName, Profile, five, six, cs5)

                        PackBeam.Material = PackPlateMaterial
                        PackBeam.Coating = PackPlateCoating
                        PackBeam.Denotation = PackPlateName

                        If PackPlateCommodity <> "" Then
                            PackBeam.ItemNumber = PackPlateCommodity
                        End If
                        PackBeam.Note = PackPlateOthers
                        PackBeam.MainPartPrefix = PackPlatePrefix

                        m_ResultObjects.Add(PackBeam)

                    End If

                End If

            End If
        End If

        '-------------------------------------------------------------

        If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
            ' At the start end the two cleat points are swapped. A mirrored cross-section swaps
            ' them once more, so a mirrored start end keeps its original order.
            Dim Pv1 As DSCGEOMCOMLib.Point3d
            Pv1 = New DSCGEOMCOMLib.Point3dClass
            Pv1.SetFrom(PO712)
            PO712.SetFrom(Pstart)
            Pstart.SetFrom(Pv1)
        End If



        If SecondaryMember.CrossSectionMirrored Then

            Dim PvSwap As DSCGEOMCOMLib.Point3d
            PvSwap = New DSCGEOMCOMLib.Point3dClass
            PvSwap.SetFrom(PO712)
            PO712.SetFrom(Pstart)
            Pstart.SetFrom(PvSwap)

        End If

        ' PO5 keeps a copy of the cleat's first point after the swaps. The secondary shortening
        ' later measures its end-distance setout from this point.
        PO5 = New DSCGEOMCOMLib.Point3dClass
        PO5.SetFrom(PO712)


        ' With a formed end, a profile is welded onto the secondary and the secondary is cut back
        ' and contoured instead of getting a bolted cleat.
        If WCPExist1 = True Then


            Dim k2180 As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
            Dim k2187 As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
            Dim CSbeam2 As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass

            k2180.SetFrom(PO712)
            k2187.SetFrom(Pstart)
            CSbeam2.SetFrom(cs3d)


            ' An inward autoform cancels the earlier SecMemThick shift, so the formed end lies
            ' back on the web line.
            If AutoFormDirection = "AutoformIn" Then
                bCltInverTrimm.SetFrom(cs15.YAxis)
                bCltInverTrimm.Normalize()
                bCltInverTrimm.Multiply(-CleatMatch.SecMemThick)

                k2187.Add(bCltInverTrimm)
                k2180.Add(bCltInverTrimm)
            End If

            ' The unswapped points are kept here because the weld centre and the contour origins
            ' below are picked from them by end and mirroring.
            Dim k2180Orig As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
            Dim k2187Orig As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
            k2180Orig.SetFrom(k2180)
            k2187Orig.SetFrom(k2187)

            ' For any autoform direction other than "AutoformIn", the points are swapped so the
            ' formed end is drawn in the opposite direction. This also changes which point the
            ' shortening plane passes through.
            If AutoFormDirection <> "AutoformIn" Then
                Dim Pv2 As DSCGEOMCOMLib.Point3d
                Pv2 = New DSCGEOMCOMLib.Point3dClass
                Pv2.SetFrom(k2180)
                k2180.SetFrom(k2187)
                k2187.SetFrom(Pv2)
            End If


            Profile1 = ASBaseLibrary.ConstructionHelpers.ConstructRole(FormedEndModelRole, CType(203, AstSTEELAUTOMATIONLib.eClassType), False)
            EnableBeamAttributes(Profile1)

            Beam3 = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, Profile1, k2187, k2180, CSbeam2)

            Beam3.Material = FormedEndMaterial
            Beam3.Coating = FormedEndCoating
            Beam3.Denotation = FormedEndName

            If FormedEndCommodity <> "" Then
                Beam3.ItemNumber = FormedEndCommodity
            End If

            Beam3.Note = FormedEndOthers

            'Vertical element offset
            Beam3.BeamOffsetX = 2
            Beam3.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.profMIDDLEfree)

            m_ResultObjects.Add(Beam3)


            Dim center As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass

            ' The weld centre is k2187Orig for an unmirrored start end or a mirrored end end. It
            ' is k2180Orig for an unmirrored end end or a mirrored start end.
            If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                center.SetFrom(k2187Orig)
            Else
                center.SetFrom(k2180Orig)
            End If


            If SecondaryMember.CrossSectionMirrored Then
                center.SetFrom(k2180Orig)
            End If

            If SecondaryMember.CrossSectionMirrored And tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_END Then
                center.SetFrom(k2187Orig)
            End If


            Dim WeldRole As AstSTEELAUTOMATIONLib.Role = ASBaseLibrary.ConstructionHelpers.ConstructRole("weld", CType(800, AstSTEELAUTOMATIONLib.eClassType), False)
            ' The weld type, the value 6, the class type and the assembly location are passed as
            ' raw numbers. The weld is placed at the chosen centre in the formed end's frame and
            ' joins the secondary to the formed end.
            Dim WeldCWP As AstSTEELAUTOMATIONLib.Weld = ThisJoint.CreateWeld(WeldRole, CType(9, AstSTEELAUTOMATIONLib.eWeldType), 6, center, CSbeam2)

            Dim CWPsteel As AstSTEELAUTOMATIONLib.AstObjectsArr = ThisJoint.CreateObjectsArray()
            CWPsteel.Add(SecondaryMember)
            CWPsteel.Add(Beam3)

            WeldCWP.Connect(CWPsteel, CType(1, AstSTEELAUTOMATIONLib.eAssembleLocation))
            m_ResultObjects.Add(WeldCWP)

            Dim rsk As DSCGEOMCOMLib.plane = New DSCGEOMCOMLib.planeClass

            Dim vcKPlate As DSCGEOMCOMLib.CS3d
            vcKPlate = New DSCGEOMCOMLib.CS3dClass

            ' The outer frame is fetched again because cs3d has been rotated since. Its Z axis is
            ' the normal of the cut plane through k2187, in whichever order the swap above left
            ' that point.
            vcKPlate = SecondaryMember.GetOuterCS(MainMember, tempEnd)

            rsk.CreateFromPointAndNormal(k2187, vcKPlate.ZAxis)


            Dim beamFlay1 As AstSTEELAUTOMATIONLib.BeamShortening = SecondaryMember.addBeamShortening(tempEnd, rsk)
            m_ResultObjects.Add(beamFlay1)


            Dim Pv33 As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
            Dim Pv31 As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
            Dim vt1 As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass
            Dim vt2 As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass
            Dim vtZero As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass


            Pv33 = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_START)
            Pv31 = ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_END)


            ' cs2 is rebuilt like csks: X along the secondary toward the connected end, Y from the
            ' end frame's Z axis, and Z as their cross product. The contours are cut relative to
            ' this frame.
            If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                vt1 = Pv33.Subtract(Pv31)
            Else
                vt1 = Pv31.Subtract(Pv33)
            End If

            vt1.Normalize()
            cs2.XAxis = vt1


            vt2.SetFrom(SecondaryMember.getSysCSEnd.ZAxis)
            cs2.YAxis = vt2

            cs2.ZAxis = cs2.XAxis.CrossProduct(cs2.YAxis)
            cSTrimmer.SetFrom(cs2)

            Dim PContour As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
            Dim vContour As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass

            ' The first contour starts from the same point as the weld centre: k2187Orig for an
            ' unmirrored start end or a mirrored end end, and k2180Orig otherwise.
            PContour.SetFrom(k2187Orig)

            If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                PContour.SetFrom(k2187Orig)
            End If

            If SecondaryMember.CrossSectionMirrored And tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                PContour.SetFrom(k2180Orig)
            End If

            If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_END Then
                PContour.SetFrom(k2180Orig)
            End If

            If SecondaryMember.CrossSectionMirrored And tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_END Then
                PContour.SetFrom(k2187Orig)
            End If

            ' A "short" end always gets a 6 mm contour. A "long" end is tested again at the edge
            ' half the secondary's height along cs2's Y axis.
            If [Type] = "short" Then
                ContourLength1 = 6
            End If

            If [Type] = "long" Then
                Dim PLong As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
                Dim csLong As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass
                Dim vLong As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass
                Dim MainHeight As Double
                Dim SecHeight As Double
                Dim MainWidth As Double
                Dim axLong As ASBaseLibrary.Axis
                Dim PLongInt As DSCGEOMCOMLib.Point3d
                Dim PPLLong As DSCGEOMCOMLib.plane

                MainHeight = MainMember.getProfType.getGeometricalData(CType(1, AstSTEELAUTOMATIONLib.eProfCommonData))
                SecHeight = SecondaryMember.getProfType.getGeometricalData(CType(1, AstSTEELAUTOMATIONLib.eProfCommonData))
                MainWidth = MainMember.getProfType.getGeometricalData(CType(2, AstSTEELAUTOMATIONLib.eProfCommonData))

                csLong.SetFrom(cs2)
                vLong.SetFrom(csLong.YAxis)
                vLong.Normalize()
                vLong.Multiply(SecHeight / 2)
                PLong.SetFrom(ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_null))
                PLong.Add(vLong)

                axLong = New ASBaseLibrary.Axis(csLong.XAxis, PLong)
                PLongInt = New DSCGEOMCOMLib.Point3dClass
                axLong.IntersectWithBeam(MainMember, PLongInt, CType(0, AstSTEELAUTOMATIONLib.eBodyContext), True, True)

                PPLLong = New DSCGEOMCOMLib.planeClass
                PPLLong.CreateFromPointAndNormal(PLongInt, csLong.XAxis)

                PLong.orthoProject(PPLLong)
                csLong.Origin = PLong

                ' If the reference origin is off this edge's plane, the contour stays 6. Otherwise
                ' it is 90 when profile value 1 of the main member exceeds 206 or value 2 exceeds
                ' 70, and 70 when neither does. Example: 254 and 146 give 90; 203 and 60 give 70.
                If Not PPLLong.PointIsOnPlaneTol(Csp.Origin, 1) Then
                    ContourLength1 = 6
                ElseIf MainHeight > 206 Or MainWidth > 70 Then
                    ContourLength1 = 90
                Else
                    ContourLength1 = 70
                End If
            End If

            ' The contour frame's origin is stepped back from the chosen point along -X by the
            ' contour length. For example, a length of 70 starts the contour 70 behind that point.
            vContour.SetFrom(cs2.XAxis)
            vContour.Normalize()
            vContour.Multiply(-ContourLength1)
            PContour.Add(vContour)
            cs2.Origin = PContour

            ' CreateContour receives the secondary, the computed length, a fixed value of 25, the
            ' positioned frame and the end.
            CreateContour(SecondaryMember, ContourLength1, 25, cs2, tempEnd)

            ' The second contour starts from the point the first one did not use: k2180Orig for an
            ' unmirrored start end or a mirrored end end, and k2187Orig for the other two cases.
            If SecondaryMember.CrossSectionMirrored Or tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_END Then
                PContour.SetFrom(k2187Orig)
            Else
                PContour.SetFrom(k2180Orig)
            End If

            If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_END And SecondaryMember.CrossSectionMirrored Then
                PContour.SetFrom(k2180Orig)
            End If

            If [Type] = "short" Then
                ContourLength2 = 6
            End If

            If [Type] = "long" Then
                Dim PLong2 As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
                Dim csLong2 As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass
                Dim vLong2 As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass
                Dim SecHeight2 As Double
                Dim MainHeight2 As Double
                Dim MainWidth2 As Double
                Dim axLong2 As ASBaseLibrary.Axis
                Dim PLongInt2 As DSCGEOMCOMLib.Point3d
                Dim PPLLong2 As DSCGEOMCOMLib.plane

                SecHeight2 = SecondaryMember.getProfType.getGeometricalData(CType(1, AstSTEELAUTOMATIONLib.eProfCommonData))

                csLong2.SetFrom(cs2)
                vLong2.SetFrom(csLong2.YAxis)
                vLong2.Normalize()
                ' This edge lies on the opposite side of the centre, at minus half the height
                ' along cs2's Y axis, and gets the same 6, 70 or 90 choice as the first contour.
                vLong2.Multiply(-SecHeight2 / 2)
                PLong2.SetFrom(ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_null))
                PLong2.Add(vLong2)

                axLong2 = New ASBaseLibrary.Axis(csLong2.XAxis, PLong2)
                PLongInt2 = New DSCGEOMCOMLib.Point3dClass
                axLong2.IntersectWithBeam(MainMember, PLongInt2, CType(0, AstSTEELAUTOMATIONLib.eBodyContext), True, True)

                PPLLong2 = New DSCGEOMCOMLib.planeClass
                PPLLong2.CreateFromPointAndNormal(PLongInt2, csLong2.XAxis)

                PLong2.orthoProject(PPLLong2)
                csLong2.Origin = PLong2

                MainHeight2 = MainMember.getProfType.getGeometricalData(CType(1, AstSTEELAUTOMATIONLib.eProfCommonData))
                MainWidth2 = MainMember.getProfType.getGeometricalData(CType(2, AstSTEELAUTOMATIONLib.eProfCommonData))

                If Not PPLLong2.PointIsOnPlaneTol(Csp.Origin, 1) Then
                    ContourLength2 = 6
                ElseIf MainHeight2 > 206 Or MainWidth2 > 70 Then
                    ContourLength2 = 90
                Else
                    ContourLength2 = 70
                End If
            End If

            vContour.SetFrom(cs2.XAxis)
            vContour.Normalize()
            vContour.Multiply(-ContourLength2)
            PContour.Add(vContour)
            cs2.Origin = PContour
            ' cs2 still carries the first contour's origin, so it is repositioned and then turned
            ' a half turn about X. The second contour is then cut facing the opposite flange.
            cs2.RotateCSAroundX(PI)

            CreateContour(SecondaryMember, ContourLength2, 25, cs2, tempEnd)

        Else

            ' Without a formed end, the cleat points are shifted by MoveDist along the end frame's
            ' Y axis when this side is flagged for moving.
            If Move = True AndAlso (MoveFirst And SEL = "ONE") Then
                Dim moveVec1 As DSCGEOMCOMLib.Vector3d
                moveVec1 = New DSCGEOMCOMLib.Vector3dClass
                moveVec1.SetFrom(cs15.YAxis)
                moveVec1.Normalize()
                moveVec1.Multiply(MoveDist)
                Pstart.Add(moveVec1)
                PO712.Add(moveVec1)
            End If

            If Move = True AndAlso (MoveSecon And SEL = "TWO") Then
                Dim moveVec2 As DSCGEOMCOMLib.Vector3d
                moveVec2 = New DSCGEOMCOMLib.Vector3dClass
                moveVec2.SetFrom(cs15.YAxis)
                moveVec2.Normalize()
                moveVec2.Multiply(MoveDist)
                Pstart.Add(moveVec2)
                PO712.Add(moveVec2)
            End If

            ' MaxThickness is the larger of thick1 and thick2. It is the distance a cleat is
            ' pushed across when SwapCleatSide puts it on the other face.
            If thick1 > thick2 Then
                MaxThickness = thick1
            Else
                MaxThickness = thick2
            End If

            ' InversionDir is +1 or -1 and sets the sign of those pushes and of the quarter turns.
            ' It starts at -1 for a mirrored section and is negated for side "ONE" at the start
            ' end or side "TWO" at the end end. Example: an unmirrored section on side "ONE" at
            ' the start end gives -1.
            InversionDir = 1
            If SecondaryMember.CrossSectionMirrored Then
                InversionDir = -1
            End If

            If SEL = "ONE" Then
                If tempEnd2 = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                    InversionDir = InversionDir * -1
                End If
            Else
                If tempEnd2 = AstSTEELAUTOMATIONLib.eBeamEnd.END_END Then
                    InversionDir = InversionDir * -1
                End If
            End If

            If StandardCleat = True Then
                Profile3 = ASBaseLibrary.ConstructionHelpers.ConstructRole(CleatModelRole, CType(203, AstSTEELAUTOMATIONLib.eClassType), False)
                EnableBeamAttributes(Profile3)

                ' Side "ONE" is pushed by minus MaxThickness times InversionDir, and side "TWO" by
                ' plus. Reversing the point order in CreateStraightBeam then flips the cleat's
                ' legs to the swapped side.
                If SwapCleatSide = True Then
                    If SEL = "ONE" Then
                        bCltInverTrimm.SetFrom(cs3d.YAxis)
                        bCltInverTrimm.Normalize()
                        bCltInverTrimm.Multiply(-MaxThickness * InversionDir)
                        PO712.Add(bCltInverTrimm)
                        Pstart.Add(bCltInverTrimm)
                    Else
                        bCltInverTrimm.SetFrom(cs3d.YAxis)
                        bCltInverTrimm.Normalize()
                        bCltInverTrimm.Multiply(MaxThickness * InversionDir)
                        PO712.Add(bCltInverTrimm)
                        Pstart.Add(bCltInverTrimm)
                    End If
                    Cleat = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, CleatRole, PO712, Pstart, cs3d)
                Else
                    Cleat = ThisJoint.CreateStraightBeam(CleatMatch.ClassName, CleatMatch.SectionName, CleatRole, Pstart, PO712, cs3d)
                End If

                Cleat.Material = CleatMaterial
                Cleat.Coating = CleatCoating
                Cleat.Denotation = CleatName
                If CleatCommodity <> "" Then
                    Cleat.ItemNumber = CleatCommodity
                End If
                Cleat.Note = CleatOthers
                Cleat.MainPartPrefix = CleatPrefix
            Else
                Profile3 = ASBaseLibrary.ConstructionHelpers.ConstructRole(CleatAltModelRole, CType(203, AstSTEELAUTOMATIONLib.eClassType), False)
                EnableBeamAttributes(Profile3)

                ' With a hot-rolled section, swapping sides also slides the cleat by -OffsetCleat
                ' along the frame's X axis. The main-member bolts repeat this offset so the holes
                ' line up.
                If SwapCleatSide = True AndAlso HotRolledExist = True Then
                    bCltInverTrimm.SetFrom(cs3d.XAxis)
                    bCltInverTrimm.Normalize()
                    bCltInverTrimm.Multiply(-OffsetCleat)
                    PO712.Add(bCltInverTrimm)
                    Pstart.Add(bCltInverTrimm)
                End If

                ' SwapOrient turns the frame a quarter turn about X before creating the cleat,
                ' with the sign set by side and InversionDir. The second turn in the same
                ' direction leaves cs3d a half turn from where it started, and cs11 copies that
                ' turned frame below.
                If SwapOrient = True Then
                    If SEL = "ONE" Then
                        If SwapCleatSide = True Then
                            bCltInverTrimm.SetFrom(cs3d.YAxis)
                            bCltInverTrimm.Normalize()
                            bCltInverTrimm.Multiply(-MaxThickness * InversionDir)
                            PO712.Add(bCltInverTrimm)
                            Pstart.Add(bCltInverTrimm)
                            cs3d.RotateCSAroundX(PI / 2 * InversionDir)
                            Cleat = ThisJoint.CreateStraightBeam(tClass2, tSec2, CleatRole, Pstart, PO712, cs3d)
                            cs3d.RotateCSAroundX(PI / 2 * InversionDir)
                        Else
                            cs3d.RotateCSAroundX(-PI / 2 * InversionDir)
                            Cleat = ThisJoint.CreateStraightBeam(tClass2, tSec2, CleatRole, PO712, Pstart, cs3d)
                            cs3d.RotateCSAroundX(-PI / 2 * InversionDir)
                        End If
                    Else
                        If SwapCleatSide = True Then
                            bCltInverTrimm.SetFrom(cs3d.YAxis)
                            bCltInverTrimm.Normalize()
                            bCltInverTrimm.Multiply(MaxThickness * InversionDir)
                            PO712.Add(bCltInverTrimm)
                            Pstart.Add(bCltInverTrimm)
                            cs3d.RotateCSAroundX(-PI / 2 * InversionDir)
                            Cleat = ThisJoint.CreateStraightBeam(tClass2, tSec2, CleatRole, Pstart, PO712, cs3d)
                            cs3d.RotateCSAroundX(-PI / 2 * InversionDir)
                        Else
                            cs3d.RotateCSAroundX(PI / 2 * InversionDir)
                            Cleat = ThisJoint.CreateStraightBeam(tClass2, tSec2, CleatRole, PO712, Pstart, cs3d)
                            cs3d.RotateCSAroundX(PI / 2 * InversionDir)
                        End If
                    End If
                Else
                    ' Without SwapOrient, the side swap works as for a standard cleat but uses
                    ' this side's class and section names instead of the names from CleatMatch.
                    If SwapCleatSide = True Then
                        If SEL = "ONE" Then
                            bCltInverTrimm.SetFrom(cs3d.YAxis)
                            bCltInverTrimm.Normalize()
                            bCltInverTrimm.Multiply(-MaxThickness * InversionDir)
                            PO712.Add(bCltInverTrimm)
                            Pstart.Add(bCltInverTrimm)
                        Else
                            bCltInverTrimm.SetFrom(cs3d.YAxis)
                            bCltInverTrimm.Normalize()
                            bCltInverTrimm.Multiply(MaxThickness * InversionDir)
                            PO712.Add(bCltInverTrimm)
                            Pstart.Add(bCltInverTrimm)
                        End If
                        Cleat = ThisJoint.CreateStraightBeam(tClass2, tSec2, CleatRole, PO712, Pstart, cs3d)
                    Else
                        Cleat = ThisJoint.CreateStraightBeam(tClass2, tSec2, CleatRole, Pstart, PO712, cs3d)
                    End If
                End If

                Cleat.Material = CleatAltMaterial
                Cleat.Coating = CleatAltCoating
                Cleat.Denotation = CleatAltName
                If CleatAltCommodity <> "" Then
                    Cleat.ItemNumber = CleatAltCommodity
                End If
                Cleat.Note = CleatAltOthers
                Cleat.MainPartPrefix = CleatPrefix
            End If

            cs11.SetFrom(cs3d)
            Cleat.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.profMIDDLEfree)
            m_ResultObjects.Add(Cleat)
        End If

        ' Without a formed end, the secondary is shortened by a cut plane square to the outer
        ' frame's Z axis. The plane's position depends on the setout chosen for this side.
        If WCPExist1 = False Then
            Dim VecEnd As DSCGEOMCOMLib.Vector3d
            VecEnd = New DSCGEOMCOMLib.Vector3dClass
            VecEnd.SetFrom(cs15.XAxis)
            VecEnd.Normalize()
            If tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                VecEnd.Multiply(-1)
            End If

            Dim PSecTop As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
            Dim csSecEnd As DSCGEOMCOMLib.CS3d = New DSCGEOMCOMLib.CS3dClass
            Dim vSecTop As DSCGEOMCOMLib.Vector3d = New DSCGEOMCOMLib.Vector3dClass
            Dim SecDepth As Double
            Dim axSecTop As ASBaseLibrary.Axis
            Dim PSecInt As DSCGEOMCOMLib.Point3d

            ' The top edge line of the secondary lies half its profile value 1 above the centre,
            ' along the end frame's Z axis. PSecInt is where that line meets the main member and
            ' is the reference for the clearance setout.
            SecDepth = SecondaryMember.getProfType.getGeometricalData(CType(1, AstSTEELAUTOMATIONLib.eProfCommonData))
            csSecEnd.SetFrom(SecondaryMember.getSysCSEnd)
            vSecTop.SetFrom(csSecEnd.ZAxis)
            vSecTop.Normalize()
            vSecTop.Multiply(SecDepth / 2)
            PSecTop.SetFrom(ASBaseLibrary.GeometryHelpers.CrossSectionCentre(SecondaryMember, AstSTEELAUTOMATIONLib.eBeamEnd.END_null))
            PSecTop.Add(vSecTop)

            axSecTop = New ASBaseLibrary.Axis(csSecEnd.XAxis, PSecTop)
            PSecInt = New DSCGEOMCOMLib.Point3dClass
            axSecTop.IntersectWithBeam(MainMember, PSecInt, CType(0, AstSTEELAUTOMATIONLib.eBodyContext), True, True)

            ' VecEnd was normalised above, so PO5 moves exactly the web gauge along the member,
            ' negated at the start end, before any end distance is added.
            VecEnd.Multiply(CleatMatch.CltGuageLineWeb)
            PO5.Add(VecEnd)

            Dim PCut As DSCGEOMCOMLib.Point3d = New DSCGEOMCOMLib.Point3dClass
            Dim PPLCut As DSCGEOMCOMLib.plane = New DSCGEOMCOMLib.planeClass

            ' cs3d is replaced by a fresh outer frame here. Its Z axis is both the direction of
            ' the setout offsets and the normal of the cut plane.
            cs3d = SecondaryMember.GetOuterCS(MainMember, tempEnd)

            PCut.SetFrom(PSecInt)
            bCltInverTrimm.SetFrom(cs3d.ZAxis)
            bCltInverTrimm.Normalize()
            bCltInverTrimm.Multiply(-1)

            ' Side "ONE" converts EndDistance1 with CDbl, while EndDistance2 is assigned directly.
            ' With any other SEL value the setout stays empty, no branch below matches, and the
            ' cut passes through PSecInt.
            If SEL = "ONE" Then
                SecEndSetout = SecEndSetout1
                ClearanceDist = Clearance1
                EndDistValue = CDbl(EndDistance1)
            End If

            If SEL = "TWO" Then
                SecEndSetout = SecEndSetout2
                ClearanceDist = Clearance2
                EndDistValue = EndDistance2
            End If

            ' Both end-distance setouts flip the vector back to +Z and put the cut at that
            ' distance from PO5. "Enddiststd" uses the cleat data's end distance and
            ' "EnddistNonStd" uses this side's setting.
            If SecEndSetout = "Enddiststd" Then
                bCltInverTrimm.Multiply(-1)
                bCltInverTrimm.Multiply(CleatMatch.SecMemEndDist)
                PO5.Add(bCltInverTrimm)
                PCut.SetFrom(PO5)
            End If

            If SecEndSetout = "EnddistNonStd" Then
                bCltInverTrimm.Multiply(-1)
                bCltInverTrimm.Multiply(EndDistValue)
                PO5.Add(bCltInverTrimm)
                PCut.SetFrom(PO5)
            End If

            ' The clearance setout keeps the -Z direction and measures from PSecInt instead.
            ' Example: a clearance of 10 puts the cut 10 from the main member's edge point.
            If SecEndSetout = "Clearance" Then
                bCltInverTrimm.Multiply(ClearanceDist)
                PCut.Add(bCltInverTrimm)
            End If

            PPLCut.CreateFromPointAndNormal(PCut, cs3d.ZAxis)

            Dim beamShort2 As AstSTEELAUTOMATIONLib.BeamShortening = SecondaryMember.addBeamShortening(tempEnd, PPLCut)
            m_ResultObjects.Add(beamShort2)
        End If


        'here we create the CSK bolts on the secondary beam

        If CleatMatch.BoltExistOnSecondary = True Then

            ' Unless UseRCR is set, the cleat is bolted to the secondary, and the bolts are
            ' countersunk when packing is used. With UseRCR it is welded instead.
            If UseRCR = False Then

                ' The per-side invert flags turn the bolt frame a half turn about Z only when
                ' there is no inward packing. The same condition later makes the vertical offset
                ' negative.
                If (BoltInvertSec1 = True And SEL = "ONE") And bCltInwardMirror = False Then
                    cs8.RotateCSAroundZ(PI)
                End If


                If (BoltInvertSec2 = True And SEL = "TWO") And bCltInwardMirror = False Then
                    cs8.RotateCSAroundZ(PI)
                End If

                cs8.RotateCSAroundY(PI / 2)
                cs8.RotateCSAroundX(PI / 2)


                Dim Profile4 As AstSTEELAUTOMATIONLib.Role
                Profile4 = ASBaseLibrary.ConstructionHelpers.ConstructRole(BoltModelRole, CType(406, AstSTEELAUTOMATIONLib.eClassType), False)

                EnableBoltAttributes(Profile4)

                Dim VecLenHole2 As DSCGEOMCOMLib.Vector3d
                VecLenHole2 = New DSCGEOMCOMLib.Vector3dClass


                ' The offset puts the bolt group midway between the gauge lines and back by the
                ' web gauge. Example: gauges 60 and 140 give 100, or -100 when the invert flag
                ' applies.
                If ((BoltInvertSec1 = True And SEL = "ONE") Or (BoltInvertSec2 = True And SEL = "TWO")) And bCltInwardMirror = False Then

                    If BoltInvertSec1 = True And SEL = "ONE" Then
                        VecLenHole2.Create(-(CleatMatch.CltGuageLineWeb), -(CleatMatch.GaugeLineWeb1 + ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2)), 0)
                    End If

                    If BoltInvertSec2 = True And SEL = "TWO" Then
                        VecLenHole2.Create(-(CleatMatch.CltGuageLineWeb), -(CleatMatch.GaugeLineWeb1 + ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2)), 0)
                    End If

                Else
                    VecLenHole2.Create(-(CleatMatch.CltGuageLineWeb), CleatMatch.GaugeLineWeb1 + ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2), 0)
                End If


                cs8.TranslateCS(VecLenHole2)

                Dim CSK1Type1 As String
                ' The "CSK" type is forced only for inward packing without a formed end; otherwise
                ' the configured BoltType is used.
                If bCltInwardMirror And WCPExist1 = False Then
                    CSK1Type1 = "CSK"
                Else
                    CSK1Type1 = BoltType
                End If


                ' A mirrored section and an end-end connection each add a half turn about Y, so
                ' when both apply they cancel.
                If SecondaryMember.CrossSectionMirrored Then
                    cs8.RotateCSAroundY(PI)
                End If


                If Not tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                    cs8.RotateCSAroundY(PI)
                End If


                Dim CSK1 As AstSTEELAUTOMATIONLib.Bolt
                ' Bolts are created from cs8 with GaugeLineWeb2 - GaugeLineWeb1 as the spacing
                ' argument and counts 1 and 2, so they follow the cleat's gauge lines. Example:
                ' gauges 60 and 140 give a spacing of 80.
                CSK1 = ThisJoint.CreateBoltInfinitMid(Profile4, BoltGrade, CSK1Type1, 0, CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1, 1, 2, CleatMatch.BoltFlangeDia, cs8)

                CSK1.BoltSet = BoltAssembly
                CSK1.Coating = BoltCoating
                CSK1.AssemblyLocation = CType(0, AstSTEELAUTOMATIONLib.eAssembleLocation)
                CSK1.BoltSet = BoltAssembly

                ' The default hole tolerance of 2 applies to every part connected below. Only the
                ' packing parts get their own tolerance afterwards.
                CSK1.SetHoleTolerance(2, True)

                Dim ConnWeld2 As AstSTEELAUTOMATIONLib.AstObjectsArr

                ConnWeld2 = ThisJoint.CreateObjectsArray()

                ConnWeld2.Add(SecondaryMember)

                ' The packing is put in the connection set with the same tests that decide which
                ' packing object, PackBeam or oPack, was built.
                If bCltInwardMirror = True And CleatMatch.PlateName <> "none" Then ConnWeld2.Add(PackBeam)
                If bCltInwardMirror = True And CleatMatch.PlateName = "none" And bCltSecSmall = False Then ConnWeld2.Add(oPack)

                ConnWeld2.Add(Cleat)
                CSK1.Connect(ConnWeld2, CType(0, AstSTEELAUTOMATIONLib.eAssembleLocation))

                m_ResultObjects.Add(CSK1)


                If bCltInwardMirror = True And CleatMatch.PlateName <> "none" Then

                    Dim hole1Parameter As AstSTEELAUTOMATIONLib.BoltHoleDefinition
                    hole1Parameter = ThisJoint.CreateBoltHoleParameter()
                    ' The tolerance is set so the packing's hole equals its own hole diameter.
                    ' Example: a 22 mm hole with a 20 mm bolt gives a tolerance of 2.
                    hole1Parameter.HoleTolerance = CleatMatch.PPHoledia - CleatMatch.BoltFlangeDia
                    CSK1.ChangeHole(PackBeam, hole1Parameter)

                End If
                If bCltInwardMirror = True And CleatMatch.PlateName = "none" And bCltSecSmall = False Then

                    Dim hole2Parameter As AstSTEELAUTOMATIONLib.BoltHoleDefinition
                    hole2Parameter = ThisJoint.CreateBoltHoleParameter()

                    hole2Parameter.HoleTolerance = HPlateHoleDia - CleatMatch.BoltFlangeDia
                    CSK1.ChangeHole(oPack, hole2Parameter)

                End If

            Else
                'Here is the creation of a weld that connects the cleat to the secondary member

                cs13.RotateCSAroundY(PI / 2)
                ' In the weld path, cs13 gets the same two quarter turns that cs8 gets in the bolt
                ' path. It is then moved to the middle of the gauge lines and back by the cleat
                ' height.
                cs13.RotateCSAroundX(PI / 2)

                Dim SecHeight As DSCGEOMCOMLib.Vector3d
                SecHeight = New DSCGEOMCOMLib.Vector3dClass

                Dim SecHeight2 As Double
                SecHeight2 = CleatMatch.SecMemThick


                ' The sideways offset is the web thickness, negated for an unmirrored section and
                ' negated again away from the start end. It is negative for an unmirrored start
                ' end or a mirrored end end, and positive otherwise.
                If Not SecondaryMember.CrossSectionMirrored Then
                    SecHeight2 = SecHeight2 * -1
                End If

                If Not tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                    SecHeight2 = SecHeight2 * -1
                End If

                SecHeight.Create(-CleatMatch.CleatHeight, CleatMatch.GaugeLineWeb1 + ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2), SecHeight2)

                cs13.TranslateCS(SecHeight)

                Dim JPoint1 As DSCGEOMCOMLib.Point3d
                JPoint1 = New DSCGEOMCOMLib.Point3dClass
                JPoint1.SetFrom(cs13.Origin)

                Dim WClass1 As AstSTEELAUTOMATIONLib.Role = ASBaseLibrary.ConstructionHelpers.ConstructRole("Weld", CType(801, AstSTEELAUTOMATIONLib.eClassType), True)
                ' This weld's class type, weld type, the value 6 and the assembly location are raw
                ' numbers. Its upper and lower seams and its length info come from the weld
                ' settings.
                Dim Weld1 As AstSTEELAUTOMATIONLib.Weld = ThisJoint.CreateWeld(WClass1, CType(9, AstSTEELAUTOMATIONLib.eWeldType), 6, JPoint1, cs13)

                Weld1.AssemblyLocation = CType(1, AstSTEELAUTOMATIONLib.eAssembleLocation)

                'UPPER AND BOTTOM WELD SEAMS
                Weld1.ChangeSeamType(AstSTEELAUTOMATIONLib.eWeldSeam.eUPPER, UW_WeldType, UW_SurfaceShape, UW_WeldPreparation, UW_Thickness, LW_DistFromUpper)
                ' Both seams take their distance from LW_DistFromUpper.
                Weld1.ChangeSeamType(AstSTEELAUTOMATIONLib.eWeldSeam.eLOWER, LW_WeldType, LW_SurfaceShape, LW_WeldPreparation, LW_Thickness, LW_DistFromUpper)
                Weld1.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

                Dim ConnWeld As AstSTEELAUTOMATIONLib.AstObjectsArr = ThisJoint.CreateObjectsArray()

                ConnWeld.Add(SecondaryMember)
                ConnWeld.Add(Cleat)
                Weld1.Connect(ConnWeld, CType(1, AstSTEELAUTOMATIONLib.eAssembleLocation))

                m_ResultObjects.Add(Weld1)

            End If
        End If


        ' AT THIS POINT ON WE CREATE THE OPPOSITE SIDE OF THE BOLTS THAT CONNECTS CLEAT WITH THE MAIN BEAM
        '--------------------------------------------------

        If SEL = "ONE" Then
            ' Side "ONE" only records the part that the main-member bolts must pass through. The
            ' bolts themselves are created in the "TWO" call, which connects everything in
            ' BoltsArray.
            If WCPExist1 = True Then
                BoltsArray.Add(Beam3)
            Else
                BoltsArray.Add(Cleat)
            End If
        End If


        ' If BoltExistOnMain is False, nothing is added in the "TWO" call, and the part stored by
        ' the "ONE" call stays in BoltsArray unconnected.
        If SEL = "TWO" Then

            If CleatMatch.BoltExistOnMain = True Then


                ' The mirror, end and "AutoformOut" half turns applied here are applied again
                ' after the translations below. All of them turn about the same Y axis, so they
                ' cancel, and the final axes differ from the Z quarter turn only by the
                ' BoltInvertMain1 flip.
                cs4.RotateCSAroundZ(PI / 2)

                If SecondaryMember.CrossSectionMirrored Then
                    cs4.RotateCSAroundY(PI)
                End If

                If Not tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                    cs4.RotateCSAroundY(PI)
                End If

                If AutoFormDirection = "AutoformOut" Then
                    cs4.RotateCSAroundY(PI)
                End If

                Dim RTriBolt3 As AstSTEELAUTOMATIONLib.Role = ASBaseLibrary.ConstructionHelpers.ConstructRole(BoltModelRole, CType(406, AstSTEELAUTOMATIONLib.eClassType), False)
                EnableBoltAttributes(RTriBolt3)

                Dim NewVec3 As DSCGEOMCOMLib.Vector3d
                NewVec3 = New DSCGEOMCOMLib.Vector3dClass

                Dim CSKextrusion As Double
                CSKextrusion = 0

                ' CSKextrusion depends on MoveSecon only, because this block already runs just for
                ' side "TWO".
                If Move = True AndAlso MoveSecon Then CSKextrusion = MoveDist

                ' The bolt frame is set back by flange gauge plus web thickness, plus the packing
                ' thickness when inward packing is used, plus any move. Its vertical offset is
                ' minus the middle of the gauge lines. Example: gauges 60 and 140 give -100.
                If bCltInwardMirror = True And WCPExist1 = False Then
                    NewVec3.Create(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick + MainPartThick + CSKextrusion, -CleatMatch.GaugeLineWeb2 + ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2), 0)
                Else
                    NewVec3.Create(CleatMatch.CltGuageLineFlang + CleatMatch.SecMemThick + CSKextrusion, -CleatMatch.GaugeLineWeb2 + ((CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1) / 2), 0)
                End If
                cs4.TranslateCS(NewVec3)

                ' Swapping cleat sides moves the frame by minus twice the flange gauge minus the
                ' web thickness. Example: gauge 50 and web 6 take an offset of 56 to -50, the
                ' matching gauge on the other face.
                If SwapCleatSide = True Then
                    If HotRolledExist = True AndAlso StandardCleat = False Then
                        bCltInverTrimm.Create((CleatMatch.CltGuageLineFlang * -2) - CleatMatch.SecMemThick, -OffsetCleat, 0)
                    Else
                        bCltInverTrimm.Create((CleatMatch.CltGuageLineFlang * -2) - CleatMatch.SecMemThick, 0, 0)
                    End If
                    cs4.TranslateCS(bCltInverTrimm)
                End If

                If Not BoltInvertMain1 Then
                    cs4.RotateCSAroundY(PI)
                End If


                If SecondaryMember.CrossSectionMirrored Then
                    cs4.RotateCSAroundY(PI)
                End If

                If Not tempEnd = AstSTEELAUTOMATIONLib.eBeamEnd.END_START Then
                    cs4.RotateCSAroundY(PI)
                End If

                If AutoFormDirection = "AutoformOut" Then
                    cs4.RotateCSAroundY(PI)
                End If

                'CREAZIONE BOLTS

                Dim CSK2 As AstSTEELAUTOMATIONLib.Bolt
                ' The spacing argument matches how the cleat was laid out: the gauge-line gap for
                ' standard or non-hot-rolled cleats, and FixingBoltCentres for the centred
                ' hot-rolled layout.
                If StandardCleat = True OrElse HotRolledExist = False Then
                    CSK2 = ThisJoint.CreateBoltInfinitMid(RTriBolt3, BoltGrade, BoltType, 0, CleatMatch.GaugeLineWeb2 - CleatMatch.GaugeLineWeb1, 1, 2, CleatMatch.BoltFlangeDia, cs4)
                Else
                    CSK2 = ThisJoint.CreateBoltInfinitMid(RTriBolt3, BoltGrade, BoltType, 0, FixingBoltCentres, 1, 2, CleatMatch.BoltFlangeDia, cs4)
                End If

                cs4.RotateCSAroundY(PI)
                CSK2.BoltSet = BoltAssembly
                CSK2.Coating = BoltCoating
                CSK2.AssemblyLocation = CType(0, AstSTEELAUTOMATIONLib.eAssembleLocation)
                CSK2.BoltSet = BoltAssembly

                CSK2.SetHoleTolerance(2, True)

                ' BoltsArray now holds the part stored by the "ONE" call, the main member and this
                ' side's part, so one bolt group passes through all of them.
                BoltsArray.Add(MainMember)

                If WCPExist1 = True Then
                    BoltsArray.Add(Beam3)
                Else
                    BoltsArray.Add(Cleat)
                End If

                CSK2.Connect(BoltsArray, CType(0, AstSTEELAUTOMATIONLib.eAssembleLocation))
                m_ResultObjects.Add(CSK2)


            End If
        End If
        ' The gauge lines are restored to the values saved after getCleat, undoing this call's
        ' autoform and back-mark overrides. The end distances are not restored.
        CleatMatch.CltGuageLineWeb = SavedGuageLineWeb
        CleatMatch.CltGuageLineFlang = SavedGuageLineFlang

    End Sub

End Class
