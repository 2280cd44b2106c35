' Builds a cold-rolled vertical-rail-at-column joint on top of its base class. It registers the
' joint's properties and dialog pages, then on each run picks the handed side's rails and checks
' the rail standard. It finds existing bolts for rail cleats, looks up the accessory standard in
' an ODBC table and creates the vertical rails. CreateObjects drives the run: the base class
' first, then role construction, then CreateUltraVRCObjects, and finally storing created objects
' and joint data. VRatColumnChangeHanding decides which rail collection and bolt array serve as
' the handed side, while left and right bolt arrays are filled side by side. A rail-cleat run that
' finds no bolt on either side for some rail falls back to the fin plate method before the
' database lookup.
Imports ASBaseLibrary
Imports ASBaseLibrary.GeneralHelpers
Imports ASBaseLibrary.RoofAntiSagBase1

Imports DSCODBCCOMLib

Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Imports System.Runtime.InteropServices

Partial Public Class UltraVRatColumn
    Inherits VCRAtColumnBase1

#Region "Private variables"

#End Region

#Region "Override Functions"

''' <summary>
''' Registers this joint's properties after the base class's own, each with a default value; the
''' literal chosen gives the default's type, so 0# is a Double, 0 an Integer and False a Boolean.
''' Entries marked ePropertyPersistent are flagged for storage with the joint, while the material,
''' coating, bolt and weld descriptors are marked not persistent.
''' </summary>
Protected Overrides Sub SupplyProperties()
   MyBase.SupplyProperties()

    'Add properties from this class
  With JointProperties
    'Project Properties
    .Add("EnableRailEndGap", 1, ePersistency.ePropertyPersistent, 1, Nothing, False, False)
    .Add("VerticalRailatColumnFixingFace", "", ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("VerticalRailPCRSection", "", ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("FactoryAssembledVRCleats", False, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("VerticalRailatColumnFixingMethod", "", ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("VerticalRailatColumnChangeHanding", 0, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("VerticalRailatColumnOffset", 0#, ePersistency.ePropertyPersistent, 1, Nothing, True, True)

    .Add("IsCSection", 0, ePersistency.ePropertyPersistent, 1, Nothing, False, False)
    .Add("LotOrPhase", "", ePersistency.ePropertyPersistent, 1, Nothing, True, False)
    .Add("VerticalRailatColumnPlateThickness", 0#, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("VerticalRailatColumnPlateWidth", 0#, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("VerticalRailatColumnPlateEndDistance", 0#, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("VerticalRailatColumnGap", 0#, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("VerticalRailatColumnEndDistance", 0#, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("FinPlateWeldSize", 0#, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("FinPlateLowerWeldDistanceFromUpper", 0#, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("FinPlateWeldSingleLength", 0#, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("FinPlateWeldContinuous", 0, ePersistency.ePropertyPersistent, 1, Nothing, True, True)
    .Add("FinPlateWeldText", "", ePersistency.ePropertyPersistent, 1, Nothing, True, True)

    .Add("FinPlateMaterial", "ColdRolled", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("FinPlateCoating", "Galvanised", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("FinPlateName", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("FinPlateCommodity", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    ' FinPlateModelRoleName is the one persistent entry in the fin plate group; the other fin
    ' plate entries are not persistent.
    .Add("FinPlateModelRoleName", "Cold_Rolled_Tie", ePersistency.ePropertyPersistent, 1, Nothing, True, False)
    .Add("FinPlateOthers", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)

    .Add("BoltsType", "SET", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("BoltsGrade", "8.8", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("BoltsAssembly", "Standard", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("BoltsCoating", "BZP", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("BoltsModelRoleName", "Bolt", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)

    .Add("UpperWeldType", 9, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("UpperWeldSurfaceShape", 0, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("UpperWeldPreparation", 0, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("UpperWeldSize", 6.0#, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)

    .Add("LowerWeldType", 9, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("LowerWeldSurfaceShape", 0, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("LowerWeldPreparation", 0, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("LowerWeldSize", 6.0#, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("LowerWeldDistanceFromUpper", 0.1, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)

    .Add("WeldLocation", "Shop", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("WeldSingleLength", 0#, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("WeldContinuous", 0, ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("WeldText", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)

    .Add("PCRMaterial", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCRCoating", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCRName", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCRCommodity", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCRModelRoleName", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCRPrefix", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCROthers", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)

    .Add("PCSMaterial", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCSCoating", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCSName", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCSCommodity", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCSModelRoleName", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCSPrefix", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("PCSOthers", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)

    .Add("VerticalRailMaterial", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("VerticalRailCoating", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("VerticalRailName", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("VerticalRailCommodity", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("VerticalRailModelRoleName", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("VerticalRailPrefix", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("VerticalRailOthers", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)

    .Add("EndCleatMaterial", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("EndCleatCoating", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("EndCleatName", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("EndCleatCommodity", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("EndCleatModelRoleName", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)
    .Add("EndCleatOthers", "", ePersistency.ePropertyNotPersistent, 1, Nothing, True, False)

  End With

End Sub

    ''' <summary>
    ''' Reports the feature name through the ByRef argument and always returns True.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function


''' <summary>
''' Sets the dialog title, first-page bitmap and three extra pages by resource number, so they are
''' already in Dialogs when the base class call runs. Any exception is shown in a message box and
''' not rethrown.
''' </summary>
Public Overrides Sub GetUserPages(ByVal pagesRet As RulePageArray, ByVal pPropSheetData As PropertySheetData)
    Try
        ApplicationPrompt = 83997
        Dialogs.MainTitle = ApplicationPrompt
        Dialogs.FirstPageBitmap = 21054
        Dialogs.Add(New UltraVRatColumnVerticalRailsPage, 83961)
        Dialogs.Add(New UltraVRatColumnFixingMethodPage, 83971)
        Dialogs.Add(New UltraVRatColumnFixingparametersPage, 83972)
        MyBase.GetUserPages(pagesRet, pPropSheetData)
    Catch e As Exception
        MsgBox(e.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
    End Try

End Sub


''' <summary>
''' Adds nothing to the base class query.
''' </summary>
Public Overrides Sub Query(ByVal pAstUI As AstUI)
    MyBase.Query(pAstUI)
End Sub


Public Overrides Sub CreateObjects()
    Try
        MyBase.CreateObjects()

        ' ReDim n allocates n+1 slots, indices 0 to n, so with 4 right rails m_StrutFixingBolts
        ' gets indices 0 to 4. The handed side also becomes m_SideRails and m_EavesBeam.
        If VRatColumnChangeHanding Then
            ReDim m_StrutFixingBolts(CInt(m_RightSideRails.Count))
            m_SideRails = m_RightSideRails
            m_EavesBeam = m_RightEavesBeam
        Else
            ReDim m_StrutFixingBolts(CInt(m_LeftSideRails.Count))
            m_SideRails = m_LeftSideRails
            m_EavesBeam = m_LeftEavesBeam
        End If

        ' Both sides are sized whatever the handing, and to the side with more rails, because the
        ' RailCleat search below fills the left and right arrays for the handed side's rails.
        ReDim m_StrutFixingBoltsLeft(Math.Max(m_LeftSideRails.Count, m_RightSideRails.Count))
        ReDim m_StrutFixingBoltsRight(Math.Max(m_LeftSideRails.Count, m_RightSideRails.Count))

        ' Only standards whose key starts with "Ultra_BM" are accepted; any other key cancels the
        ' rule with a message naming the section of the first handed rail, so m_SideRails must
        ' hold at least one rail.
        If Left(m_RailData.StandardKEY, 8) = "Ultra_BM" Then
            IsCSection = True
        Else
            IsCSection = False
            Throw (New CancelRuleException(GeneralHelpers.DatabaseUtilities.GetGUIString(83039) & " " & CType(m_SideRails(0), StraightBeam).getProfType.getSectionName & " " & GeneralHelpers.DatabaseUtilities.GetGUIString(83040)))
        End If

        ' Roles are constructed before CreateUltraVRCObjects, and that call may change
        ' VRatColumnFixingMethod to FinPlate.
        CreateAllRoles()

        CreateUltraVRCObjects()

        ' On the first run the bolts found for rail cleats are appended to the joint's current
        ' input objects, skipping empty slots; both side arrays are scanned, not only the handed
        ' one.
        If Me.Status.IsFirstRun AndAlso Not m_StrutFixingBolts Is Nothing Then

            Dim objCollTemp As AstObjectsArr
            objCollTemp = ThisJoint.CreateObjectsArray
            ' This replaces the array created on the line above, so it is the joint's existing
            ' inputs that get extended.
            objCollTemp = ThisJoint.InputObjects
            Dim iIndex As Integer
            For iIndex = m_StrutFixingBoltsLeft.GetLowerBound(0) To m_StrutFixingBoltsLeft.GetUpperBound(0)
                If Not m_StrutFixingBoltsLeft(iIndex) Is Nothing Then
                    objCollTemp.Add(m_StrutFixingBoltsLeft(iIndex))
                End If
            Next
            For iIndex = m_StrutFixingBoltsRight.GetLowerBound(0) To m_StrutFixingBoltsRight.GetUpperBound(0)
                If Not m_StrutFixingBoltsRight(iIndex) Is Nothing Then
                    objCollTemp.Add(m_StrutFixingBoltsRight(iIndex))
                End If
            Next
            ThisJoint.InputObjects = objCollTemp
        End If

        ThisJoint.CreatedObjects = m_ResultObjects

        ' The first run saves before updating driven construction, and the data is then saved
        ' again on every run, so a first run saves twice.
        If Me.Status.IsFirstRun Then
            ThisJoint.SaveData(Me)
            ThisJoint.UpdateDrivenConstruction()
        End If

        'Saves the joint data in the NOM file
        ThisJoint.SaveData(Me)
        Dialogs.UpdateDisplays()

    Catch Ex As COMException
        ' COM errors are shown and then rethrown as the same exception.
        MsgBox(Ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        Throw (Ex)
    Catch Ex As Exception
        ' Any other exception, including a CancelRuleException raised in this method or the
        ' methods it calls, is shown here and replaced by a new CancelRuleException built with no
        ' arguments.
        MsgBox(Ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        Throw (New CancelRuleException)
    End Try
End Sub

#End Region

#Region "UltraVrC Object Creation"

''' <summary>
''' Constructs the bolt role, named from BoltsModelRoleName with a "#1" suffix, and a weld role
''' whose start condition, end condition and whole-length attributes are all set to True.
''' </summary>
Private Sub CreateAllRoles()
  'Roles
  m_BoltsRole = ConstructRole(BoltsModelRoleName & "#1", eClassType.IBolt)
  RoofAntiSagBase1.EnableBoltAttributes(m_BoltsRole)
  m_WeldsRole = ConstructRole("Weld#10", eClassType.IWeld)
  m_WeldsRole.Attribute(eAttributeCodes.eWEStartCond) = True
  m_WeldsRole.Attribute(eAttributeCodes.eWEEndCond) = True
  m_WeldsRole.Attribute(eAttributeCodes.eWEWholeLength) = True

End Sub


''' <summary>
''' Creates the vertical rails for the handed side in three stages: resolving bolts when the fixing
''' method is RailCleat, looking up the accessory standard, then creating rails per loop step plus
''' one more when there is an eaves beam.
''' </summary>
Private Sub CreateUltraVRCObjects()

    Dim lInfoRailWebThickness As Integer = SideAntiSagBase2.GetRailThickness(CType(m_LeftSideRails(0), StraightBeam), m_ManufacturerName)

    Dim vNoOfLoops As Integer
    Dim oSideRails As AstObjectsArr
    ' The handed side's rail count sets how many steps both the bolt search and the rail creation
    ' take.
    If VRatColumnChangeHanding Then
        vNoOfLoops = NumberOfRightRails
        oSideRails = m_RightSideRails
    Else
        vNoOfLoops = NumberOfLeftRails
        oSideRails = m_LeftSideRails
    End If

    If VRatColumnFixingMethod = "RailCleat" Then
        ' For each index both sides are searched, the final argument being False for the left rail
        ' and True for the right; the Count guards leave the shorter side's slot Nothing. Example:
        ' with vNoOfLoops 3, 3 left rails and 2 right rails, m_StrutFixingBoltsRight(2) stays
        ' Nothing, still inside arrays sized to Max(3, 2) = 3, indices 0 to 3.
        For m_RailCount = 0 To vNoOfLoops - 1
            If m_RailCount < m_LeftSideRails.Count Then
                m_StrutFixingBoltsLeft(m_RailCount) = GetNearestBolt(m_LeftSideRails(m_RailCount), 33, Nothing, False, Nothing, Nothing, False)
            End If
            If m_RailCount < m_RightSideRails.Count Then
                m_StrutFixingBoltsRight(m_RailCount) = GetNearestBolt(m_RightSideRails(m_RailCount), 33, Nothing, False, Nothing, Nothing, True)
            End If
            ' An index with a bolt on only one side is accepted. Only when both are missing is the
            ' user shown the one-based rail number (index 0 appears as "1"); the method then
            ' switches to FinPlate and stops searching, which also changes the database query
            ' below.
            If m_StrutFixingBoltsLeft(m_RailCount) Is Nothing AndAlso m_StrutFixingBoltsRight(m_RailCount) Is Nothing Then
                MsgBox(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83609) & " """ & (m_RailCount + 1) & """. " & ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83610), MsgBoxStyle.Information, ApplicationTitle)
                VRatColumnFixingMethod = "FinPlate"
                Exit For
            End If
        Next
        ' The handed array replaces the one allocated in CreateObjects, so afterwards
        ' m_StrutFixingBolts and the handed side array are the same array; this happens even after
        ' a fallback to FinPlate.
        If VRatColumnChangeHanding Then
            m_StrutFixingBolts = m_StrutFixingBoltsRight
        Else
            m_StrutFixingBolts = m_StrutFixingBoltsLeft
        End If
    End If

    'select the type of material to be used for side rails
    ' Question is whether to base this only on flange thickness, or all sole plate area
    ' ie 100x50 to be 1.6mm, or 120x40 to be 2mm

    Dim oOdbcTable As OdbcTable
    ' The accessory standard is looked up by up to four criteria: the rail standard key,
    ' "Side_VR", a PCR section and a numeric code.
    oOdbcTable = New OdbcTableClass
    oOdbcTable.SetCurrent("UK_SPT_CR_Accessories_Stds")
    Dim SearchCode As Integer = 0

    Dim odbc_search_result As Object
    Dim odbc_result_code, odbc_result_section, sSearchCode As String
    Dim PCRSection As String = "None"

    ' Fixing method and face pick the code: Narrow gives 1 for either method, while any other face
    ' gives 2 for FinPlate and 3 for RailCleat. Only RailCleat on a non-narrow face uses
    ' VerticalRailPCRSection in place of "None".
    If VRatColumnFixingMethod = "RailCleat" Then

        If VRatColumnFixingFace = "Narrow" Then
            sSearchCode = "Side_VR"
            SearchCode = 1
        Else
            sSearchCode = "Side_VR"
            PCRSection = VerticalRailPCRSection
            SearchCode = 3
        End If

    Else
        If VRatColumnFixingFace = "Narrow" Then
            sSearchCode = "Side_VR"
            SearchCode = 1

        Else
            sSearchCode = "Side_VR"
            SearchCode = 2
        End If
    End If

    oOdbcTable.AddSearchCriteria(1, m_RailData.StandardKEY)
    oOdbcTable.AddSearchCriteria(2, sSearchCode)
    oOdbcTable.AddSearchCriteria(3, PCRSection)

    ' Column 4 is searched only while PCRSection is "None". RailCleat on a Wide face with section
    ' S searches key, "Side_VR", S and no code, whereas a Narrow face searches key, "Side_VR",
    ' "None", 1. If VerticalRailPCRSection is itself "None", code 3 is added.
    If PCRSection = "None" Then
        oOdbcTable.AddSearchCriteria(4, SearchCode)
    End If

    odbc_search_result = oOdbcTable.Search

    ' Only a numeric result of -1 counts as no match and cancels the rule; any other result goes
    ' on to read columns from the table.
    If IsNumeric(odbc_search_result) = True Then
        If Not odbc_search_result.ToString() = "-1" Then
        Else
            Throw New CancelRuleException("Support database not found for the selected cold rolled members")
        End If
    End If

    odbc_result_code = ""
    ' Column 5 gives the strut code that GetStrutData resolves into m_StrutData, and column 9
    ' gives the section type that selects how rails are created below.
    odbc_result_code = CStr(oOdbcTable.GetAt(5))
    odbc_result_section = CStr(oOdbcTable.GetAt(9))

    m_StrutData = New ColdRolledStrut
    GetStrutData(odbc_result_code, m_StrutData)

    ' EnableRailEndGap is set to False on every run, after the bolts and strut data are resolved
    ' and before any rail is created.
    EnableRailEndGap = False

    'Initialising before Generating Side Rails
    Dim lNarrowSideRailDimension As Double = 0.0


    ' Runs vNoOfLoops - 1 times, so with 4 rails m_RailCount takes 0, 1 and 2, and with one rail
    ' or none the body is skipped. m_RailCount is a field, and on normal exit VB leaves it one
    ' past the end value, here 3, which is its value when the eaves rail is created.
    For m_RailCount = 0 To vNoOfLoops - 2

        ' Only the section values "Side_VR" and "Side_VR_PCR" create a rail; any other value from
        ' column 9 creates nothing for that step.
        If odbc_result_section = "Side_VR" Then
            ' A Wide face keeps the offset and passes True as the third argument. Any other face
            ' shifts the offset by 33, added for right handing and subtracted for left, so an
            ' offset of 100 becomes 133 or 67.
            If VRatColumnFixingFace = "Wide" Then
                CreateUltraVerticalRail(VRatColumnOffset, m_StrutData, True, False)                ' a wide vertical rail, centeralised on the rail section
            ElseIf VRatColumnChangeHanding Then
                CreateUltraVerticalRail(VRatColumnOffset + 33, m_StrutData, False, False) ' a narrow rail against the web
            Else
                CreateUltraVerticalRail(VRatColumnOffset - 33, m_StrutData, False, False) ' a narrow rail against the web

            End If

        ElseIf odbc_result_section = "Side_VR_PCR" Then

            CreateUltraVerticalRailPCR(VRatColumnOffset, m_StrutData, False)
        End If

    Next

    ' With an eaves beam, one more rail is created by the same rules, differing from the loop only
    ' in passing True as the last argument.
    If IsEavesBeam Then

        If odbc_result_section = "Side_VR" Then
            If VRatColumnFixingFace = "Wide" Then
                CreateUltraVerticalRail(VRatColumnOffset, m_StrutData, True, True)                ' a wide vertical rail, centeralised on the rail section
            ElseIf VRatColumnChangeHanding Then
                CreateUltraVerticalRail(VRatColumnOffset + 33, m_StrutData, False, True) ' a narrow rail against the web
            Else
                CreateUltraVerticalRail(VRatColumnOffset - 33, m_StrutData, False, True) ' a narrow rail against the web

            End If

        ElseIf odbc_result_section = "Side_VR_PCR" Then

            CreateUltraVerticalRailPCR(VRatColumnOffset, m_StrutData, True)
        End If

    End If

End Sub

#End Region

End Class
