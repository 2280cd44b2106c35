' Builds a double trimmer connection from three joint inputs, always read in the order main beam,
' first secondary, second secondary, and supplies its property pages. CreateObjects sets shared
' flags first, because Validations reads HotRolledExist. It then validates each secondary, reads
' both secondary thicknesses from the cold-rolled profile table and derives the offset flags.
' After that it creates one cleat role and one set of objects per secondary through CreatingObj,
' and finally saves the joint. Any failure, including a rejected validation, ends as
' CancelRuleException.
Imports System.Math
Imports AstSTEELAUTOMATIONLib
Imports ValsaVel
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.GeometryHelpers
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib

Partial Public Class TrimmerConnectionDouble
    Inherits ASRuleBase

#Region "Global Variables"



#End Region

#Region "Rule Methods"

    ''' <summary>
    ''' Flags set here (HotRolledExist, TalvedexExist, Move, MoveDist, MoveFirst, MoveSecon,
    ''' WCPExist1/2) are rule state computed before any object is created, so they must stay ahead
    ''' of the Validations and CreatingObj calls that follow.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        Try

            'RCR is not used when the standard cleat is unchecked
            If StandardCleat = False Then
                UseRCR = False
            End If

            ' Swapping the cleat side overrides both countersunk-bolt options for the secondaries,
            ' whatever the user chose.
            If SwapCleatSide = True Then
                UseCSKBoltSec = False
                UseCSKBoltSec2 = False
            End If

            'Check if Cleate role and Connection will be moved or Not
            MoveDist = 0

            ' Starts an empty result collection; it becomes the joint's created objects only after
            ' both CreatingObj calls have run.
            m_ResultObjects = ThisJoint.CreateObjectsArray

            ' An input that is not a StraightBeam throws InvalidCastException here, which the
            ' Catch turns into a cancelled rule.
            m_Main_Member = DirectCast((DirectCast(ThisJoint.InputObjects, AstObjectsArr))(0), StraightBeam)
            MainMemberName = m_Main_Member.getProfType.getSectionName

            m_Secondary_Member1 = DirectCast((DirectCast(ThisJoint.InputObjects, AstObjectsArr))(1), StraightBeam)
            SecMember1Name = m_Secondary_Member1.getProfType.getSectionName

            m_Secondary_Member2 = DirectCast((DirectCast(ThisJoint.InputObjects, AstObjectsArr))(2), StraightBeam)
            SecMember2Name = m_Secondary_Member2.getProfType.getSectionName


            ' HotRolledExist is the inverse of whether the trimmer table accepts the main member;
            ' it must be set here because Validations uses it to decide whether the name and
            ' web-plane checks apply.
            If m_TCObject.MemberAvailability(m_Main_Member) = True Then
                HotRolledExist = False
            Else
                HotRolledExist = True
            End If

            Dim Secsheck As String
            Secsheck = m_Secondary_Member1.getProfType.getSectionName


            ' Only the first secondary decides TalvedexExist. A name shorter than three characters
            ' throws here, and the Catch below turns that into a cancelled rule.
            If Secsheck.Substring(0, 3) = "MET" Then
                TalvedexExist = True
            Else
                TalvedexExist = False
                UseRCR = False
            End If

            Dim ErrorString As String = ""


            Dim ErrorMsgBoxCaption As String = ""

            'Validations Function use to make some checks
            If Validations(m_Main_Member, m_Secondary_Member1, ErrorMsgBoxCaption, ErrorString) = False Then
                MsgBox(ErrorString)
                Throw New CancelRuleException
            End If

            If Validations(m_Main_Member, m_Secondary_Member2, ErrorMsgBoxCaption, ErrorString) = False Then
                MsgBox(ErrorString)
                Throw New CancelRuleException
            End If


            If validation2(m_Main_Member, m_Secondary_Member1, m_Secondary_Member2, ErrorString, ErrorMsgBoxCaption) = False Then
                MsgBox(ErrorString)
                Throw New CancelRuleException
            End If

            ' Unlike the three-character prefix test above, these flags need the exact full
            ' section name.
            If SecMember1Name = "HIS WCP" Then
                WCPExist1 = True
            Else
                WCPExist1 = False
            End If

            If SecMember2Name = "HIS WCP" Then
                WCPExist2 = True
            Else
                WCPExist2 = False
            End If


            ' Second set of references to the same three inputs, used for the outer-CS lookup and
            ' object creation below.
            m_InputObjects = ThisJoint.InputObjects
            Dim Main_Member As StraightBeam = DirectCast(m_InputObjects(0), StraightBeam)

            Dim Secondary_Member1 As StraightBeam = DirectCast(m_InputObjects(1), StraightBeam)
            Dim Secondary_Member2 As StraightBeam = DirectCast(m_InputObjects(2), StraightBeam)

            Dim pOdbcTable As OdbcTable
            pOdbcTable = New OdbcTable
            pOdbcTable.SetCurrent("UK_SPT_ColdRolled_Profiles")
            ' Each lookup uses a fresh table object, and column 4 of the matched row is read as the
            ' thickness.
            pOdbcTable.AddSearchCriteria(2, SecMember1Name)
            pOdbcTable.Search()
            thick1 = pOdbcTable.GetAt(4)


            ' The second secondary gets its own table object and search, read from the same column
            ' as the first.
            pOdbcTable = New OdbcTable
            pOdbcTable.SetCurrent("UK_SPT_ColdRolled_Profiles")
            pOdbcTable.AddSearchCriteria(2, SecMember2Name)
            pOdbcTable.Search()
            thick2 = pOdbcTable.GetAt(4)

            Dim thickcheck As Double


            ' Exact comparison of the two table values: Move is False only when they are
            ' identical, e.g. 1.6 and 1.2 give 0.4, so Move is True.
            thickcheck = thick1 - thick2

            If thickcheck = 0 Then

                Move = False
            Else
                Move = True

                Dim StartPoint1 As Point3d
                StartPoint1 = New Point3d
                Dim EndPoint1 As Point3d
                EndPoint1 = New Point3d
                Dim StartVec1 As Vector3d
                StartVec1 = New Vector3d
                Dim EndVec1 As Vector3d

                EndVec1 = New Vector3d
                Dim Spanveccheck As Vector3d
                Spanveccheck = New Vector3d
                Dim CS3Sec As CS3d
                CS3Sec = m_Secondary_Member1.getSysCSEnd

                Spanveccheck.setFrom(CS3Sec.XAxis)

                m_Secondary_Member1.getRefAxisWCS(eProfRefAxis.eTopOutside, StartPoint1, StartVec1)
                m_Secondary_Member2.getRefAxisWCS(eProfRefAxis.eTopOutside, EndPoint1, EndVec1)
                ' MoveDist stays 0 unless the second secondary's top-outside reference point lies
                ' within 0.1 of the plane through the first one's point, normal to the first one's
                ' end X axis; with 1.6 and 1.2 it then becomes 0.4.
                Dim cheker As New plane
                cheker.CreateFromPointAndNormal(StartPoint1, Spanveccheck)
                If cheker.PointIsOnPlaneTol(EndPoint1, 0.1) = True Then
                    MoveDist = Math.Abs(thick1 - thick2)
                End If

            End If

            ' MoveSecon is set when the first secondary is thicker and MoveFirst when the second
            ' is; equal thicknesses leave both False, different ones set exactly one.
            If thick1 > thick2 Then
                MoveSecon = True

            Else

                MoveSecon = False

            End If


            If thick2 > thick1 Then
                MoveFirst = True

            Else
                MoveFirst = False

            End If

            Dim Out1 As New CS3d


            Dim SideMem As eBeamEnd

            ' GetOuterCS fills SideMem by reference with the end of the secondary that meets the
            ' main member, and SideMem is then handed to CreatingObj.
            Out1 = Secondary_Member1.GetOuterCS(Main_Member, SideMem)

            Dim ClRole As Role

            'Define Cleete role and put it in ClRole to use it to create the Connection

            Dim Clobj As StraightBeam

            ' Each secondary gets its own role built from the same cleat model role.
            ClRole = ConstructRole(CleatModelRole, eClassType.igStraightBeamObject)
            TrimmerConnection.EnableBeamAttributes(ClRole)

            ' The bolt collection is created once, before both CreatingObj calls.
            BoltsArray = ThisJoint.CreateObjectsArray

            Dim DefineCl As String
            ' The label is passed to CreatingObj to tell the first call from the second.
            DefineCl = "ONE"

            Call CreatingObj(Main_Member, Secondary_Member1, ClRole, Clobj, SideMem, DefineCl)


            Dim Out2 As New CS3d

            Dim SideMem2 As eBeamEnd

            Out2 = Secondary_Member2.GetOuterCS(Main_Member, SideMem2)

            Dim ClRole2 As Role

            Dim Clobj2 As StraightBeam

            'Define Cleete role and put it in ClRole2 to use it to create the Connection

            ClRole2 = ConstructRole(CleatModelRole, eClassType.igStraightBeamObject)
            TrimmerConnection.EnableBeamAttributes(ClRole2)

            DefineCl = "TWO"

            Call CreatingObj(Main_Member, Secondary_Member2, ClRole2, Clobj2, SideMem2, DefineCl)

            ' Assigned only after both secondaries are processed, so the joint receives the
            ' objects from both calls before its data is saved.
            ThisJoint.CreatedObjects = m_ResultObjects

            ThisJoint.SaveData(Me)


            Dialogs.UpdateDisplays()
        Catch ex As Exception
            ' Every failure, including the validation cancels above, leaves as
            ' CancelRuleException, after the original message is shown on the command prompt.
            AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Sets the prompt, title and first-page bitmap, registers six pages in a fixed order and then
    ''' calls the base implementation; any error is echoed and turned into CancelRuleException.
    ''' </summary>
    Public Overrides Sub GetUserPages(ByVal pagesRet As RulePageArray, ByVal pPropSheetData As PropertySheetData)
        Try
            ApplicationPrompt = 91030 'Trimmer Conn Double

            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21504


            Dialogs.Add(New SettingOut1DoublePage, 91028)
            Dialogs.Add(New SettingOut2DoublePage, 91029)
            Dialogs.Add(New PackerDoublePage, 91032)
            Dialogs.Add(New AutoFormDoublePage, 91024)
            Dialogs.Add(New DoubleCleatPage, 91057)
            Dialogs.Add(New DoubleCleatPage2, 91058)

            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch ex As Exception
            AsBaseAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Returns False at the first failing check and fills the caption and message from GUI strings.
    ''' The order is: profile availability, then a name match, then perpendicular end X axes, then
    ''' web-face alignment. The name match and web-face checks run only when HotRolledExist is
    ''' False.
    ''' </summary>
    Public Function Validations(ByVal MainMember As StraightBeam, ByVal SecondaryMember As StraightBeam, Optional ByRef ErrorMsgBoxCaption As String = "", Optional ByRef ErrorString As String = "") As Boolean

        Dim SecondaryMemberName As String = SecondaryMember.getProfType.getSectionName
        Dim CS3d As ICS3d, SpanVec As Vector3d

        Dim Secname As String = SecondaryMember.getProfType.getSectionName


        'No Trimmer Connection avalaible for this profile
        If Not m_TCObject.MemberAvailability(SecondaryMember) Then
            ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(83563)
            ErrorString = DatabaseUtilities.GetGUIString(83039) + " " + SecondaryMemberName + " " + DatabaseUtilities.GetGUIString(91014)
            Return False
        End If


        If HotRolledExist = False Then
            ' Substring(1, 3) skips the first character, so names that differ only in their first
            ' character still pass. A name shorter than four characters throws here, and nothing
            ' in this method catches it, so it reaches the Catch in CreateObjects.
            If Secname.Substring(1, 3) <> MainMemberName.Substring(1, 3) Then

                ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
                ErrorString = DatabaseUtilities.GetGUIString(91031)
                Return False
            End If

        End If


        ' Secondary beam will be perpendicular to Main beam in order to allow insertion
        CS3d = MainMember.getSysCSEnd
        Dim SpanVec1 As Vector3d = CS3d.XAxis

        CS3d = SecondaryMember.getSysCSEnd


        SpanVec = CS3d.XAxis

        ' The perpendicular test runs whatever HotRolledExist holds.
        If Not SpanVec1.IsPerpendicularTo(SpanVec) Then

            ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
            ErrorString = DatabaseUtilities.GetGUIString(91018)

            Return False
        End If

        If HotRolledExist = False Then


            Dim SpanVec2 As Vector3d
            Dim vec As Vector3d

            SpanVec2 = New Vector3d

            vec = New Vector3d


            ' The plane passes through the main member's start cross-section centre, shifted half
            ' its web thickness along its own Z axis, with that Z axis as its normal.
            CS3d = MainMember.getSysCSEnd
            SpanVec2.setFrom(CS3d.ZAxis)

            Dim p As Point3d
            p = New Point3d

            vec.setFrom(CS3d.ZAxis)
            p = CrossSectionCentre(MainMember, eBeamEnd.eStartEnd)

            vec.Normalize()

            vec.Multiply(MainMember.getProfType.getGeometricalData(eProfCommonData.eProfWebThick) / 2)

            p.Add(vec)

            Dim pl As New plane
            pl.CreateFromPointAndNormal(p, SpanVec2)


            Dim p1 As Point3d
            p1 = New Point3d
            p1 = CrossSectionCentre(SecondaryMember, eBeamEnd.eStartEnd)

            ' CS3d still holds the main member's system here, so the secondary's centre is shifted
            ' along the main member's Z axis. With a main web of 6 and a secondary web of 4, the
            ' offsets are 3 and 2, so the secondary centre must lie 1 further along Z, within 0.1.
            vec.setFrom(CS3d.ZAxis)
            vec.Normalize()
            vec.Multiply(SecondaryMember.getProfType.getGeometricalData(eProfCommonData.eProfWebThick) / 2)

            p1.Add(vec)

            If Not pl.PointIsOnPlaneTol(p1, 0.1) Then

                ErrorMsgBoxCaption = DatabaseUtilities.GetGUIString(91017)
                ErrorString = DatabaseUtilities.GetGUIString(91019)

                Return False
            End If
        End If

        Return True
    End Function


#End Region

End Class

'TrimmerConnectionDouble
