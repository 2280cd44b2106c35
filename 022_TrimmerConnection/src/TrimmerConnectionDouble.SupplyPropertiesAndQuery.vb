' Declares this joint's property set and runs the interactive pick of the three beams that a
' double trimmer connection joins. SupplyProperties registers each named joint property with a
' default value and a persistency, on top of what the base rule supplies. Query then fills some of
' those properties from the user's selections. It picks the main member and then two secondary
' members. Each secondary pick repeats until its validation passes or the user declines to retry,
' and only then are the three beams handed to the joint and the template table checked.
' GetFeatureName reports a fixed feature group name.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ASBaseLibrary

Partial Public Class TrimmerConnectionDouble
    Inherits ASRuleBase

#Region " Implements "

#End Region

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' Supply properties for the joints namespace
    ''' </summary>
    ''' --------------------------------------------------------------------------
    Protected Overrides Sub SupplyProperties()

        ' Runs before the Adds below, so the base rule's properties are supplied first and this
        ' joint's entries are added after them.
        MyBase.SupplyProperties()

        ' Each Add passes a property name, a default value, a persistency, an integer from 1 to 5,
        ' Nothing and two Boolean flags. The default's literal sets the value type: 0I is Integer,
        ' 0.0 is Double, "" is String and False is Boolean.
        With JointProperties

            ' The three member-name entries are the only ones passed a template matching mode, and
            ' all three use ByValue.
            .Add("MainMember", "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.ByValue)
            .Add("SecondaryMember1", "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.ByValue)
            .Add("SecondaryMember2", "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.ByValue)

            ' Query later sets members with these same names from the picked beams. HotRolledExist
            ' comes from the main member, and each WCPExist flag comes from its own secondary
            ' member.
            .Add("HotRolledExist", 0I, ePersistency.Persistent, 1, Nothing, False, False)
            .Add("WCPExist1", 0I, ePersistency.Persistent, 1, Nothing, False, False)
            .Add("WCPExist2", 0I, ePersistency.Persistent, 1, Nothing, False, False)

            ' Settings for the first trimmer end. The next block repeats them with a 2 suffix for
            ' the second trimmer, except UseRCR, which has only this single entry.
            .Add("SecEndSetout", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("Clearance", 0I, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("EndDist", 0I, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("UseCSKBoltSec", False, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("UseRCR", False, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("BoltInvertMain1", False, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("BoltInvertSec1", False, ePersistency.Persistent, 1, Nothing, True, True)

            .Add("SecEndSetout2", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("Clearance2", 0I, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("EndDist2", 0I, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("UseCSKBoltSec2", False, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("BoltInvertMain2", False, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("BoltInvertSec2", False, ePersistency.Persistent, 1, Nothing, True, True)

            .Add("HPlateThickness", 0.0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("HPlateWidth", 0.0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("HPlateEndDistance", 0.0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("HPlateHoleDia", 0.0, ePersistency.Persistent, 1, Nothing, True, True)
            .Add("AutoFormDirection", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("BoltArrangement", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("TypePBoltDiameter", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("TypePBoltCentres", "", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("TypeWNumberOfBolts", "", ePersistency.Persistent, 1, Nothing, True, True)

            ' updatable Parameters RuleHSTrimmerConnectionDouble
            .Add("StandardCleat", False, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("TrimmerCleatClass", "", ePersistency.Persistent, 4, Nothing, True, True)
            .Add("TrimmerCleatSize", "", ePersistency.Persistent, 4, Nothing, True, True)
            .Add("SwapCleatSide", False, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("SwapCleatOrient", False, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("FixingBoltCentres", 0.0, ePersistency.Persistent, 2, Nothing, True, True)
            .Add("BackMarkMain", 0.0, ePersistency.Persistent, 3, Nothing, True, True)
            .Add("BackMarkSecondary", 0.0, ePersistency.Persistent, 3, Nothing, True, True)
            .Add("EdgeDistanceTop", 0.0, ePersistency.Persistent, 3, Nothing, True, True)
            .Add("EdgeDistanceBottom", 0.0, ePersistency.Persistent, 3, Nothing, True, True)
            .Add("OffsetCleat", 0.0, ePersistency.Persistent, 3, Nothing, True, True)

            .Add("IsEqualAngle", False, ePersistency.Persistent, 2, Nothing, False, False)

            ' updatable Parameters RuleHSTrimmerConnectionDouble T2
            .Add("TrimmerCleatClass2", "", ePersistency.Persistent, 5, Nothing, False, True)
            .Add("TrimmerCleatSize2", "", ePersistency.Persistent, 5, Nothing, False, True)
            .Add("SwapCleatOrient2", False, ePersistency.Persistent, 5, Nothing, False, True)

            .Add("BackMarkSecondary2", 0.0, ePersistency.Persistent, 5, Nothing, False, True)

            .Add("IsEqualAngle2", False, ePersistency.Persistent, 5, Nothing, False, False)

            ' not updatable Parameters RuleHSTrimmerConnectionDouble
            ' Cleat Alternate
            .Add("CleatAltMaterial", "", ePersistency.Session, 2, Nothing, True, False)
            .Add("CleatAltCoating", "", ePersistency.Session, 2, Nothing, True, False)
            .Add("CleatAltName", "", ePersistency.Session, 2, Nothing, True, False)
            .Add("CleatAltCommodity", "", ePersistency.Session, 2, Nothing, True, False)
            .Add("CleatAltModelRole", "", ePersistency.Session, 2, Nothing, True, False)
            .Add("CleatAltOthers", "", ePersistency.Session, 2, Nothing, True, False)

            ' Cleat
            .Add("CleatPrefix", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("PackPlatePrefix", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("Lot_Phase", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("CleatMaterial", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("CleatCoating", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("CleatName", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("CleatCommodity", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("CleatModelRole", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("CleatOthers", "", ePersistency.Session, 1, Nothing, True, False)

            ' Special Part (Shear Cutout)
            .Add("SpecialPartMaterial", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("SpecialPartCoating", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("SpecialPartName", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("SpecialPartCommodity", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("SpecialPartModelRole", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("SpecialPartOthers", "", ePersistency.Session, 1, Nothing, True, False)

            ' Formed End (Shear Cutout)
            .Add("FormedEndMaterial", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("FormedEndCoating", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("FormedEndName", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("FormedEndCommodity", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("FormedEndModelRole", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("FormedEndOthers", "", ePersistency.Session, 1, Nothing, True, False)

            ' Pack Plate
            .Add("PackPlateMaterial", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("PackPlateCoating", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("PackPlateName", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("PackPlateCommodity", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("PackPlateModelRole", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("PackPlateOthers", "", ePersistency.Session, 1, Nothing, True, False)

            ' Bolt Information 
            .Add("BoltType", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("BoltGrade", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("BoltAssembly", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("BoltCoating", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("BoltModelRole", "", ePersistency.Session, 1, Nothing, True, False)

            ' Non Square Pack Plate
            .Add("NSPackPlateMaterial", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("NSPackPlateCoating", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("NSPackPlateName", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("NSPackPlateCommodity", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("NSPackPlateModelRole", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("NSPackPlateOthers", "", ePersistency.Session, 1, Nothing, True, False)

            ' Weld

            .Add("UW_WeldType", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("UW_SurfaceShape", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("UW_WeldPreparation", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("UW_Thickness", 0.0, ePersistency.Session, 1, Nothing, True, False)

            .Add("LW_WeldType", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("LW_SurfaceShape", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("LW_WeldPreparation", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("LW_Thickness", 0.0, ePersistency.Session, 1, Nothing, True, False)
            .Add("LW_DistFromUpper", 0.0, ePersistency.Session, 1, Nothing, True, False)

            .Add("WeldLocation", "", ePersistency.Session, 1, Nothing, True, False)
            .Add("WeldSingleLength", 0.0, ePersistency.Session, 1, Nothing, True, False)
            .Add("WeldContinuous", 0I, ePersistency.Session, 1, Nothing, True, False)
            .Add("WeldText", "", ePersistency.Session, 1, Nothing, True, False)

            ' These two Boolean flags go back to Persistent after the session-only block.
            .Add("TalvedexExist", False, ePersistency.Persistent, 1, Nothing, False, False)
            .Add("PackPlateTabExist", False, ePersistency.Persistent, 1, Nothing, False, False)

        End With

    End Sub

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieve Properties
    ''' </summary>
    ''' --------------------------------------------------------------------------
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        ' The base query runs before any member is selected, so whatever it sets up is already in
        ' place for the first pick.
        MyBase.Query(pAstUI)

        Try
            ' InitialiseVari In Rule.AddPart And jp object for the dialog
            TrimmerCleatClass2 = TrimmerCleatClass
            ' These copies run before selection starts, so the second trimmer's dialog values
            ' begin equal to the first trimmer's current ones.
            TrimmerCleatSize2 = TrimmerCleatSize
            SwapCleatOrient2 = SwapCleatOrient
            BackMarkSecondary2 = BackMarkSecondary
            '********************************
            ' Select the Main Member
            '********************************
            Dim ValidationMsg As String = ""
            Dim ValidationHeader As String = ""
            ' Collects the chosen beams in pick order: main, then secondary 1, then secondary 2.
            ' The joint receives this array only after all three beams are in it.
            Dim jObjArray As AstSTEELAUTOMATIONLib.AstObjectsArr = ThisJoint.CreateObjectsArray
            ' Prompts for one straight beam using GUI string 83501 and stores it in m_Main_Member.
            ' Unlike the secondary members, this pick has no validation and no retry loop.
            ASBaseLibrary.GeneralHelpers.SelectSingleObject(pAstUI, AstSTEELAUTOMATIONLib.eClassType.kStraightBeamObject, m_Main_Member, 83501, True)
            MainMemberName = m_Main_Member.getProfType.getSectionName

            jObjArray.Add(m_Main_Member)

            ' HotRolledExist is the inverse of MemberAvailability: an available member gives
            ' False, and any other member gives True.
            If (m_TCObject.MemberAvailability(m_Main_Member)) Then
                HotRolledExist = False
            Else
                HotRolledExist = True
            End If

            '********************************
            ' Select the Secondary Member 1
            '********************************
            Do

                ' Each loop pass prompts again and overwrites m_Secondary_Member1. The section
                ' name, the WCP flag and the validation therefore always refer to the latest pick.
                ASBaseLibrary.GeneralHelpers.SelectSingleObject(pAstUI, AstSTEELAUTOMATIONLib.eClassType.kStraightBeamObject, _
                                                                m_Secondary_Member1, 83503, True)

                SecMember1Name = m_Secondary_Member1.getProfType.getSectionName

                ' An exact string comparison against the section name "HIS WCP". Any other name
                ' leaves WCPExist1 False.
                If SecMember1Name = "HIS WCP" Then
                    WCPExist1 = True
                Else
                    WCPExist1 = False
                End If


                ' Secondary 1 is added to the array only when Validations accepts it against the
                ' main member, so a rejected beam never reaches the joint. This call passes the
                ' header before the message.
                If (Validations(m_Main_Member, m_Secondary_Member1, ValidationHeader, ValidationMsg)) Then
                    jObjArray.Add(m_Secondary_Member1)
                    Exit Do
                End If


                ' Show modal dialog
                If ASBaseLibrary.ASMessageBox.Show(ValidationMsg & vbCrLf & GeneralHelpers.DatabaseUtilities.GetGUIString(83562), ValidationHeader, _
                                                   MessageBoxIcon.Exclamation, GeneralHelpers.DatabaseUtilities.GetGUIString(83567), _
                                                   GeneralHelpers.DatabaseUtilities.GetGUIString(83568), "") <> ASBaseLibrary.ASMessageBoxResults.OK Then
                    ' The box shows the validation message followed by a further GUI line.
                    ' Answering OK loops back for another pick, and any other answer abandons the
                    ' rule.
                    Throw New CancelRuleException
                End If
            Loop

            '*********************************************************
            ' Secondary Member 2----Double Trimmer
            '*********************************************************
            Do
                ' Same retry pattern as for secondary 1, with prompt 83504, storing the pick in
                ' m_Secondary_Member2.
                ASBaseLibrary.GeneralHelpers.SelectSingleObject(pAstUI, AstSTEELAUTOMATIONLib.eClassType.kStraightBeamObject, m_Secondary_Member2, 83504, True)

                SecMember2Name = m_Secondary_Member2.getProfType.getSectionName


                If SecMember2Name = "HIS WCP" Then
                    WCPExist2 = True
                Else
                    WCPExist2 = False
                End If

                'check size match between sec1 , sec2
                If (Validations(m_Main_Member, m_Secondary_Member2, ValidationHeader, ValidationMsg) AndAlso validation2(m_Main_Member, m_Secondary_Member1, m_Secondary_Member2, ValidationMsg, ValidationHeader)) Then


                    ' Getting here needs both checks to pass. AndAlso skips validation2 when
                    ' Validations already fails. validation2 also compares the new beam with the
                    ' accepted secondary 1, and it takes the message before the header, the
                    ' reverse of Validations.
                    jObjArray.Add(m_Secondary_Member2)

                    Exit Do

                End If

                ' Show modal dialog
                If ASBaseLibrary.ASMessageBox.Show(ValidationMsg & vbCrLf & GeneralHelpers.DatabaseUtilities.GetGUIString(83562), ValidationHeader, MessageBoxIcon.Exclamation, _
                                                   GeneralHelpers.DatabaseUtilities.GetGUIString(83567), GeneralHelpers.DatabaseUtilities.GetGUIString(83568), "") <> ASBaseLibrary.ASMessageBoxResults.OK Then
                    ' Declining here abandons both earlier picks as well, because the joint's
                    ' inputs have not yet been assigned.
                    Throw New CancelRuleException
                End If
            Loop

            ' Assigned once, after both loops, so the joint's inputs are always the main member,
            ' secondary 1 and secondary 2 in that order.
            ThisJoint.InputObjects = jObjArray

            ' note this must be called after the selection of the members
            CheckTemplateTable()

        Catch Ex As Exception

            ' Print some message in the ACAD command line.
            GeneralHelpers.AsBaseAcadCommandPrompt(Ex.Message)

            ' Every failure in the block, including a CancelRuleException thrown by a declined
            ' retry, has its message printed to the command line. It is then replaced by a new
            ' CancelRuleException, so callers see one cancellation type and the original exception
            ' is not passed on.
            Throw New CancelRuleException

        End Try

    End Sub


    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' GetFeatureName
    ''' </summary>
    ''' <param name="FeatureName"></param>
    ''' <returns></returns>
    ''' --------------------------------------------------------------------------
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        ' The name is fixed and independent of the joint's state, and the function returns True on
        ' every call.
        FeatureName = "HSConnections"
        Return True
    End Function

End Class
