' Checks that a set of cold-rolled members can share one connection, builds a notch-and-shortening
' end detail on a sag bar, switches fixed sets of role attributes on, loads embedded images and
' writes prompts to the CAD command line. The validation takes its first member as the reference.
' It looks that member up in a profile table, then tests every member against the reference's
' section class, height and start coordinate system, and throws on the first mismatch. The end
' detail converts the bar's end system into a local frame, then builds a notch outline and a
' cutting plane in that frame.
Option Explicit On
Imports System
Imports System.IO
Imports DSCODBCCOMLib
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.ConstructionHelpers

Public Class Common

    ''' <summary>
    ''' Normalizes a new vector set from the argument, not the argument itself.
    ''' </summary>
    Friend Shared Function Normalise(ByVal Vector As Vector3d) As Vector3d
        Dim ReturnVector As Vector3d = New Vector3dClass
        ReturnVector.setFrom(Vector)
        ReturnVector.Normalize()
        Normalise = ReturnVector
    End Function

    ''' <summary>
    ''' Element 0 is the reference member, so Members must hold at least one beam. The other checks
    ''' compare each member's start cross-section system with the reference's. All failures meet at
    ''' ExitLine and come out as one COMException.
    ''' </summary>
    Public Shared Sub ColdRolledMebersValidation(ByVal Members As AstObjectsArr, ByRef MembersTable As OdbcTable, ByVal ManufacturerName As String, ByVal MemberExistColumnNumber As Integer)

        ' An empty StrError means no check has failed yet; the first check to fail sets it and
        ' jumps to ExitLine.
        Dim StrError As String = New String(CType("", Char()))
        ' Prefixed to every geometric error message, but not to the section-class messages.
        Dim NewLineString As String = DatabaseUtilities.GetGUIString(83566) + ControlChars.CrLf

        Dim SectionClass_2, TakeOutSectionClass_2 As String

        Dim AcmSystemCS As Cs3d

        Dim ActMember As StraightBeam = CType(Members(0), StraightBeam)
        Dim AcmProfType As IProfType = ActMember.getProfType()

        Dim SectionName As String
        Dim SectionHeight As Double
        Dim AcmMemberSysCS As Cs3d

        Dim AcmOriginPlane As plane
        Dim AcmOriginCS As Cs3d
        Dim AcmOriginPlaneNormal As Vector3d
        Dim ClassesSearchResult As Object

        Dim SectionType As String = New String(CType("", Char()))
        Dim SectionClass_1 As String = New String(CType("", Char()))
        AcmProfType.getSectionClass(SectionType, SectionClass_1, SectionClass_2)
        SectionName = ActMember.getProfType.getSectionName
        ' The reference's class, section name and manufacturer go into columns 1 to 3; the fourth
        ' criterion below keeps only rows whose existence column holds 1.
        MembersTable.AddSearchCriteria(CShort(1), SectionClass_2)
        MembersTable.AddSearchCriteria(CShort(2), SectionName)
        MembersTable.AddSearchCriteria(CShort(3), ManufacturerName)
        MembersTable.AddSearchCriteria(MemberExistColumnNumber, 1)
        ClassesSearchResult = MembersTable.Search
        ' A negative search result means no row matched, so the reference profile is reported and
        ' no member geometry is examined.
        If ClassesSearchResult < 0 Then
            StrError = String.Format(DatabaseUtilities.GetGUIString(83550), ActMember.getProfType.getSectionName)
        Else
            MembersTable.SetCurrentKey(ClassesSearchResult)
            AcmSystemCS = New Cs3dClass
            AcmOriginCS = New Cs3dClass

            AcmProfType = ActMember.getProfType()
            ' The reference frame sits at the centre of the reference's start cross-section and
            ' takes the axes of its mirror-adjusted system.
            AcmOriginCS.Origin = GeometryHelpers.CrossSectionCentre(ActMember, eBeamEnd.beStart)

            AcmMemberSysCS = New Cs3dClass
            AcmMemberSysCS = ActMember.getSysCSStart()
            ' SetMirrCS is applied to the reference and to each checked member, so both systems
            ' are adjusted the same way before their axes are compared.
            GeometryHelpers.SetMirrCS(ActMember, AcmMemberSysCS)
            AcmOriginCS.Matrix3d = AcmMemberSysCS.Matrix3d
            AcmOriginPlane = New planeClass
            AcmOriginPlaneNormal = New Vector3dClass
            AcmOriginPlaneNormal.setFrom(AcmOriginCS.ZAxis)
            AcmOriginPlaneNormal.Normalize()
            ' Plane through the reference start centre, normal to its Z axis; every member's start
            ' centre must lie on it.
            AcmOriginPlane.CreateFromPointAndNormal(AcmOriginCS.Origin, AcmOriginPlaneNormal)

            ' Height is compared with <> at the check below, so it must match exactly: 200 against
            ' 200.0001 fails.
            SectionHeight = CDbl(AcmProfType.getGeometricalData(eProfCommonData.pcdH))

            Dim CheckedMember As StraightBeam
            ' The loop includes the reference member, which passes every check against itself.
            For Each CheckedMember In Members
                Dim AcmCheckedMemberProfType As IProfType = CheckedMember.getProfType
                AcmSystemCS.Origin = GeometryHelpers.CrossSectionCentre(CheckedMember, eBeamEnd.beStart)
                AcmMemberSysCS = CheckedMember.getSysCSStart()
                GeometryHelpers.SetMirrCS(CheckedMember, AcmMemberSysCS)
                AcmSystemCS.Matrix3d = AcmMemberSysCS.Matrix3d
                Dim TakeOutSectionType As String = New String(CType("", Char()))
                Dim TakeOutSectionClass_1 As String = New String(CType("", Char()))
                AcmCheckedMemberProfType.getSectionClass(TakeOutSectionType, TakeOutSectionClass_1, TakeOutSectionClass_2)

                ' Different classes are accepted only when both belong to the manufacturer's
                ' Zeta/C group. With manufacturer M, "M Zeta Sections" against "M C Section"
                ' passes, while "M Zeta Sections" against any other class fails.
                If SectionClass_2 <> TakeOutSectionClass_2 Then
                    If SectionClass_2 = String.Concat(ManufacturerName, " Zeta Sections") OrElse SectionClass_2 = String.Concat(ManufacturerName, " C Section") Then
                        If TakeOutSectionClass_2 = String.Concat(ManufacturerName, " Zeta Sections") OrElse TakeOutSectionClass_2 = String.Concat(ManufacturerName, " C Section") Then
                        Else
                            StrError = String.Format(DatabaseUtilities.GetGUIString(83550), AcmCheckedMemberProfType.getSectionName)
                            GoTo ExitLine
                        End If
                    Else
                        StrError = String.Format(DatabaseUtilities.GetGUIString(83550), AcmCheckedMemberProfType.getSectionName)
                        GoTo ExitLine
                    End If
                End If

                If SectionHeight <> AcmCheckedMemberProfType.getGeometricalData(eProfCommonData.pcdH) Then
                    StrError = String.Concat(NewLineString, DatabaseUtilities.GetGUIString(83551))
                    GoTo ExitLine
                End If

                ' Parallel X axes may point opposite ways, but the Z test below needs the Z axes
                ' to point the same way.
                If Not AcmOriginCS.XAxis.IsParallelWith(AcmSystemCS.XAxis) Then
                    StrError = String.Concat(NewLineString, DatabaseUtilities.GetGUIString(83553))
                    GoTo ExitLine
                End If

                If Not AcmOriginCS.ZAxis.IsCodirectionalWith(AcmSystemCS.ZAxis) Then
                    StrError = String.Concat(NewLineString, DatabaseUtilities.GetGUIString(83552))
                    GoTo ExitLine
                End If

                ' A member whose start lies off the reference plane, beyond the per-axis tolerance
                ' of IsPointOnPlane, fails here.
                If Not IsPointOnPlane(AcmSystemCS.Origin, AcmOriginPlane) Then
                    StrError = String.Concat(NewLineString, DatabaseUtilities.GetGUIString(83554))
                    GoTo ExitLine
                End If
            Next
        End If

' Reached after the loop finishes and from every failed check.
ExitLine:

        If StrError.Length > 0 Then
            ' The message goes to the caller as a COMException carrying the error code 999999.
            Throw New Runtime.InteropServices.COMException(StrError, 999999)
        End If
    End Sub

    ''' <summary>
    ''' Projects a copy of the point onto the plane and compares each coordinate separately with the
    ''' original. It is a per-axis test, not a distance test. With normal (0,0,1), a point 0.3 off
    ''' passes and one 0.6 off fails. Along a normal near (1,1,1)/√3, a point up to about 0.866 off
    ''' still passes, since each axis moves by less than 0.5.
    ''' </summary>
    Private Shared Function IsPointOnPlane(ByVal ReferencePoint As Point3d, ByVal SourcePlane As plane) As Boolean
        Dim AcmVerifPoint As Point3d
        Dim AcmOriginPlane As plane
        Dim Tolerance As Single

        AcmVerifPoint = New Point3dClass
        AcmVerifPoint.setFrom(ReferencePoint)

        AcmOriginPlane = New planeClass
        AcmOriginPlane = SourcePlane
        AcmVerifPoint.orthoProject(AcmOriginPlane)

        Tolerance = 0.5

        ' All three differences must be strictly under 0.5; a difference of exactly 0.5 returns
        ' False.
        If Math.Abs(AcmVerifPoint.x - ReferencePoint.x) < Tolerance _
            AndAlso Math.Abs(AcmVerifPoint.y - ReferencePoint.y) < Tolerance _
            AndAlso Math.Abs(AcmVerifPoint.z - ReferencePoint.z) < Tolerance Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a frame at the chosen bar end, then uses it for two steps. First, a notch outline
    ''' written in local coordinates is transformed by that frame and added as a notch. Second, a
    ''' cutting plane through the frame origin shortens the bar. Both features are added to the bar
    ''' and also appended to ResultObjects.
    ''' </summary>
    Friend Shared Sub CreateSagBagBarEndDetail(ByRef SagBar As StraightBeam, ByVal SagBarEnd As BeamEnd, ByRef ResultObjects As AstObjectsArr)

        Dim AcmNotchProfile As AugPolygon3d
        'Variables introduced to solve problem of obtaining 
        'Accurately the position of the end plane center of a beam

        Dim AcmBeamEndCS As Cs3d = New Cs3dClass

        ' Both ends are turned by π about Y before mirroring, so the same local outline serves
        ' either end.
        If SagBarEnd = eBeamEnd.beStart Then
            AcmBeamEndCS = SagBar.getSysCSStart
            AcmBeamEndCS.RotateCSAroundY(Math.PI)
        Else
            ' The end's system looks back into the bar as the start's does, so it is turned the same way.
            AcmBeamEndCS = SagBar.getSysCSEnd
            AcmBeamEndCS.RotateCSAroundY(Math.PI)
        End If
        GeometryHelpers.SetMirrCS(SagBar, AcmBeamEndCS)
        ' Shifts the frame by the vector (-32,0,0); the notch vertices built on 32 − 1.5 − 0.25 =
        ' 30.25 are placed from the shifted origin.
        AcmBeamEndCS.TranslateCS(ConstructVector3d(-32, 0, 0))

        'Last thing to be added to the detail...
        'The beam end cutting of the straight bar
        Dim AcmBeamEndCuttingPlane As plane
        Dim PointOnPlane As Point3d = New Point3dClass

        Dim VecTmpCoordSys As Vector3d = New Vector3dClass

        AcmBeamEndCuttingPlane = New planeClass

        ' The cutting plane passes through a point on the bar's bottom-flange reference axis, with
        ' the end frame's Y axis as normal.
        PointOnPlane = SagBar.BeamRefAxis(eProfRefAxis.prfAxisFlangeBottomPlate, VecTmpCoordSys)

        AcmBeamEndCuttingPlane.CreateFromPointAndNormal(PointOnPlane, AcmBeamEndCS.YAxis)

        PointOnPlane.setFrom(AcmBeamEndCS.Origin)
        ' Projecting the origin onto that plane drops it onto the bottom-flange level, keeping its
        ' position along the bar.
        PointOnPlane.orthoProject(AcmBeamEndCuttingPlane)

        AcmBeamEndCS.Origin = PointOnPlane

        AcmNotchProfile = New AugPolygon3dClass
        ' Vertices run in the frame's XY plane (z = 0). The last two at x = −10 close the outline
        ' back toward the first vertex (55.5, −10).
        AcmNotchProfile.AppendVertex(ConstructPoint3d((55 + 0.5), -10, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((55 + 0.5), 2, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((55 - 7.5), 2, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((55 - 7.5), 0, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((15 + 0.5), 0, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((15 + 0.5), 2, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((10 + 0.5), 2, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((10 + 0.5), 0, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((0 + 1.5), 0, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((0 + 1.5), 4, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((-0.5 + 0.5), 4, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((-0.5 + 0.5), 4 + 3, 0))

        ' With tan 9° ≈ 0.1584, this vertex is x ≈ 30.25 − 0.713 = 29.54 at y = 11.5.
        AcmNotchProfile.AppendVertex(ConstructPoint3d(((32 - 1.5 - 0.25) - Math.Tan(9 * (Math.PI / 180)) * 4.5), ((2 + 7) + 2.5), 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((32 - 1.5 - 0.25), 7, 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d((32 - 1.5 - 0.25) + 3.5, 7, 0))
        ' x ≈ 30.25 + 3.5 + 0.1584 × 25 ≈ 37.71 at y = 32, so the edge from (33.75, 7) leans 9°
        ' from the Y axis.
        AcmNotchProfile.AppendVertex(ConstructPoint3d((32 - 1.5 - 0.25 + 3.5 + Math.Tan(9 * (Math.PI / 180)) * 25), (7 + 25), 0))

        AcmNotchProfile.AppendVertex(ConstructPoint3d(-10, (7 + 25), 0))
        AcmNotchProfile.AppendVertex(ConstructPoint3d(-10, -10, 0))
        ' The outline must be transformed after the origin is projected, so the notch uses the
        ' final frame.
        AcmNotchProfile.TransformBy(AcmBeamEndCS.Matrix3d)
        ResultObjects.Add(SagBar.addBeamMultiContourNotch(ConstructRole("Not_Visible", 0, False), SagBarEnd, AcmNotchProfile))

        ' The plane is rebuilt here, after the notch is added, with the frame's X axis as normal;
        ' this is the plane used for the shortening.
        AcmBeamEndCuttingPlane.CreateFromPointAndNormal(AcmBeamEndCS.Origin, AcmBeamEndCS.XAxis)
        ResultObjects.Add(SagBar.addBeamShortening(SagBarEnd, AcmBeamEndCuttingPlane))

    End Sub

    ''' <summary>
    ''' Only roles whose class type is ctBeam are changed; any other role is left untouched.
    ''' </summary>
    Friend Shared Sub EnableBeamAttributes(ByRef BeamRole As Role)
        If BeamRole.ClassType = eClassType.ctBeam Then
            BeamRole.Attribute(eAttributeCodes.attrAxis) = 1
            BeamRole.Attribute(eAttributeCodes.attrDoNotSetHoles) = 1
            BeamRole.Attribute(eAttributeCodes.attrActivateUnify) = 1
            BeamRole.Attribute(eAttributeCodes.attrBeam_WinHistory) = 1
            BeamRole.Attribute(eAttributeCodes.attrLinkingSysCS) = 1
            BeamRole.Attribute(eAttributeCodes.attrUpdateBeam) = 1
            BeamRole.Attribute(eAttributeCodes.attrDoNotBack) = 1
            BeamRole.Attribute(eAttributeCodes.attrBeam_ColumnCapitalPosition) = 1

            BeamRole.Attribute(eAttributeCodes.attrBeam_SlopedLoadBearingPlate) = 1
            BeamRole.Attribute(eAttributeCodes.attrBeam_SteepLoadBearingPlate) = 1
            BeamRole.Attribute(eAttributeCodes.attrBirail_ComeFrom_Start) = 1
            BeamRole.Attribute(eAttributeCodes.attrBirail_Gerbera_Cs) = 1
            BeamRole.Attribute(eAttributeCodes.attrFlatten) = 1
            BeamRole.Attribute(eAttributeCodes.attrUnroll) = 1
            BeamRole.Attribute(eAttributeCodes.attrInputProfileAxis) = 1
            BeamRole.Attribute(eAttributeCodes.attrLoadFromSecTrunk) = 1
            BeamRole.Attribute(eAttributeCodes.attrBeam_RivetBeam) = 1
            BeamRole.Attribute(eAttributeCodes.attrBeam_BeamRotCs) = 1
            BeamRole.Attribute(eAttributeCodes.attrFlatInputProfileAxis) = 1
            BeamRole.Attribute(eAttributeCodes.attrFlatOutputProfileAxis) = 1
        End If
    End Sub

    ''' <summary>
    ''' Sets every listed bolt attribute to 1, whatever the role's class type.
    ''' </summary>
    Friend Shared Sub EnableBoltAttributes(ByRef BoltRole As Role)
        BoltRole.Attribute(eAttributeCodes.attrBoltBoltCenteringMember) = 1
        BoltRole.Attribute(eAttributeCodes.attrDoNotSetBolt) = 1
        BoltRole.Attribute(eAttributeCodes.attrBoltEquallySpaced) = 1
        BoltRole.Attribute(eAttributeCodes.attrBolt_IsVirtual) = 1
        BoltRole.Attribute(eAttributeCodes.attrBoltParallelToAxis) = 1
        BoltRole.Attribute(eAttributeCodes.attrBoltSloped) = 1
        BoltRole.Attribute(eAttributeCodes.attrBoltIsFoundationBolt) = 1
        BoltRole.Attribute(eAttributeCodes.attrBoltOffsetFromAxisOnX) = 1
        BoltRole.Attribute(eAttributeCodes.attrBoltOffsetFromAxisOnZ) = 1

    End Sub

    ''' <summary>
    ''' Sets every listed attribute to 1 with no class-type check, code 51 included.
    ''' </summary>
    Friend Shared Sub EnablePlateAttributes(ByRef PlateRole As Role)
        PlateRole.Attribute(CType(51, eAttributeCodes)) = 1
        PlateRole.Attribute(eAttributeCodes.attrSlot) = 1
        PlateRole.Attribute(eAttributeCodes.attrInsertPlate) = 1
        PlateRole.Attribute(eAttributeCodes.attrDoNotSetPlate) = 1
        PlateRole.Attribute(eAttributeCodes.attrHoleLibrary) = 1
        PlateRole.Attribute(eAttributeCodes.attrPlate_HasOffCutProfile) = 1
        PlateRole.Attribute(eAttributeCodes.attrSlottedholesettingonthisplate) = 1
        PlateRole.Attribute(eAttributeCodes.attrDoNotNumber) = 1
        PlateRole.Attribute(eAttributeCodes.attrCalculateShortenings) = 1
        PlateRole.Attribute(eAttributeCodes.attrBeamBoltHoleIsCentered) = 1
        PlateRole.Attribute(eAttributeCodes.attrNotArouseHoleLibrary) = 1
        PlateRole.Attribute(eAttributeCodes.attrWeldedBeam) = 1
        PlateRole.Attribute(eAttributeCodes.attrArcDimensional) = 1
        PlateRole.Attribute(eAttributeCodes.attrFreeNotchWithJustOneCuttingplane) = 1
        PlateRole.Attribute(eAttributeCodes.attrBlockLibrary) = 1
        PlateRole.Attribute(eAttributeCodes.attrPlate_WinHistory) = 1
        PlateRole.Attribute(eAttributeCodes.attrInter_Beam) = 1
        PlateRole.Attribute(eAttributeCodes.attrHangRibBeamPlate) = 1
        PlateRole.Attribute(eAttributeCodes.attrPolycutLibrary) = 1
        PlateRole.Attribute(eAttributeCodes.attrSnipLibrary) = 1
    End Sub

    ''' <summary>
    ''' All listed attributes are set to 1 except attrSpecPart_AddLts, which is set to 0.
    ''' </summary>
    Friend Shared Sub EnableSpecialPartAttributes(ByRef SpecialPartRole As Role)
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_WeldSymbol) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_AppendPolycut) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_AppendNotch) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_AddLts) = 0
        SpecialPartRole.Attribute(CType(155, eAttributeCodes)) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_Handmade) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_MakeContourPlate) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_ExcludeWhenAssemblyChild) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_HasHoles) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrIndependentRole) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrCustomedShadeCurve) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrIsCustomedShaded) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_IsLibrotChildren) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_SendFlat) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_Template) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_SpecBolt) = 1
        SpecialPartRole.Attribute(eAttributeCodes.attrSpecPart_SpecGabbia) = 1
    End Sub

    ''' <summary>
    ''' The resource name is the assembly's simple name, a dot, then ThisFileName. Any exception,
    ''' including the one thrown for a missing resource, is caught and discarded, so the function
    ''' then returns Nothing.
    ''' </summary>
    Public Shared Function LoadPictureFromEmbeddedResource(ByVal ThisFileName As String, ByVal CurrentAssembly As System.Reflection.Assembly) As System.Drawing.Image
        Try
            Dim ResourceToLoad As String
            Dim ThisStream As Stream
            ResourceToLoad = CurrentAssembly.GetName.Name & "." & ThisFileName
            ThisStream = CurrentAssembly.GetManifestResourceStream(ResourceToLoad)
            If Not ThisStream Is Nothing Then
                Return System.Drawing.Image.FromStream(ThisStream)
            Else   'Missing Resource
                Throw New Exception("The bitmap specified has not been found within the resources")
            End If
        Catch ex As Exception

        Finally

        End Try
    End Function

    ''' <summary>
    ''' CInt narrows the Int64 prompt number; a value outside the Int32 range raises an
    ''' OverflowException before any prompt is shown.
    ''' </summary>
    Friend Shared Sub AsAcadCommandPrompt(ByVal GUIPromptNumber As Int64)

        Dim acmAuto_App As Object

        Try
            ' Only NotImplementedException is handled here; any other exception from
            ' GetActiveObject passes to the caller.
            acmAuto_App = Runtime.InteropServices.Marshal.GetActiveObject("AutoCAD.Application")
        Catch ex As NotImplementedException
            ' Mono keeps no running object table: the base library writes to the host's command line.
            AsBaseAcadCommandPrompt(DatabaseUtilities.GetGUIString(CInt(GUIPromptNumber)))
            Exit Sub
        End Try

        If acmAuto_App Is Nothing Then
            Exit Sub
        End If

        Dim prompt As String = vbCrLf & DatabaseUtilities.GetGUIString(CInt(GUIPromptNumber)) & vbCrLf
        ' The call is late-bound on Object. The text sent starts with two line breaks and ends
        ' with one.
        acmAuto_App.ActiveDocument.Utility.Prompt(vbCrLf & prompt)
    End Sub

    ''' <summary>
    ''' Same path as the numbered overload, but the text is given directly, so no GUI string lookup
    ''' or integer conversion takes place.
    ''' </summary>
    Friend Shared Sub AsAcadCommandPrompt(ByVal Prompt As String)

        Dim acmAuto_App As Object

        Try
            acmAuto_App = Runtime.InteropServices.Marshal.GetActiveObject("AutoCAD.Application")
        Catch ex As NotImplementedException
            ' Mono keeps no running object table: the base library writes to the host's command line.
            AsBaseAcadCommandPrompt(Prompt)
            Exit Sub
        End Try

        If acmAuto_App Is Nothing Then
            Exit Sub
        End If

        Dim FullPrompt As String = vbCrLf & Prompt & vbCrLf
        ' As in the other overload, the printed text has two leading line breaks and one trailing.
        acmAuto_App.ActiveDocument.Utility.Prompt(vbCrLf & FullPrompt)
    End Sub
End Class
