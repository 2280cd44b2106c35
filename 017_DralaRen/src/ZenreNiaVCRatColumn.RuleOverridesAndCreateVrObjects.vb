Imports System.Math
Imports System.Runtime.InteropServices.Marshal

Imports ASBaseLibrary.My.Resources

Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib


Partial Public Class ZenreNiaVCRatColumn
    Inherits VCRAtColumnBase1

    ''' <summary>
    ''' The base properties are added first, then this joint's own properties are appended to the
    ''' same list.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        'Call 'HIDES' method to define the CUSTOM properties to be visible in the properties browser of AS
        MyBase.SupplyProperties()

        With JointProperties

            'JointProperty.Add(PropertyName, InitialValue, PropertyType, DisplayProperty)
            'Creates a joint property and adds it to the list of joint properties stored in the database (.AstUD file) when the
            'Save method of the base class ASRule or ASJoint is called. Joint properties for a joint definition are automatically displayed in a 
            '“Properties” page of the property sheet dialog and the current values are automatically saved to the instance database (.AstADJ file) 
            '   “PropertyName”, which must be unique in the database and be a valid variable name;
            '   “InitialValue”, which can be of different data types, that determines the data type of the property;
            '   "Persistency" is used to specify whether we need to store the property into the instance adj as well. Default is adOnlyDefinition
            '   “DisplayProperty”, which specifies whether the property is included in the “Properties” page of the properties dialog sheet; it defaults to True.
            '******************************************************************************************************************************
            .Add("VerticalRailatColumnFixingFace", "")
            'The default value will be derived from the AS_Materials database which supplies the face values for the selected profile.

            .Add("UseTopHat", 0)

            ' Top hat projections apply only when UseTopHat is set.
            .Add("TopHatLowerProjection", 0.0)
            .Add("TopHatUpperProjection", 0.0)

            .Add("VerticalRailatColumnFixingMethod", "")

            'This is added to avoid reload of materials database during propagation
            'property will not be input initially, but set at run time only.
            .Add("VerticalRailatColumnFixingMethodDummy", "", PropVisibility:=False, IsInput:=False)

            'Change handing(True/False) of VC Rat Column.
            .Add("VerticalRailatColumnChangeHanding", 0)

            'An offset to ease fitting of a rail
            .Add("VerticalRailatColumnOffset", 0.0)

            ' Hidden and not an input; this is set at run time from the rail's standard key.
            .Add("IsCSection", 0, PropVisibility:=False, IsInput:=False, Persistency:=ePersistency.adOnlyDefinition)
            'Fin plate Details
            .Add("LotOrPhase", "", Persistency:=ePersistency.adOnlyDefinition, IsInput:=False)

            .Add("VerticalRailatColumnPlateThickness", 0.0)
            .Add("VerticalRailatColumnPlateWidth", 0.0)
            .Add("VerticalRailatColumnPlateEndDistance", 0.0)
            .Add("VerticalRailatColumnGap", 0.0)
            .Add("VerticalRailatColumnEndDistance", 0.0)

            .Add("FinPlateWeldSize", 0.0)
            .Add("FinPlateLowerWeldDistanceFromUpper", 0.0)
            .Add("FinPlateWeldSingleLength", 0.0)
            .Add("FinPlateWeldContinuous", 0)
            .Add("FinPlateWeldText", "")

            '***************************************************************************************************************
            'Materials Properties for Cold Rolled Sections, Complexes and Accessories
            '***************************************************************************************************************

            'VCR Material and Coating Properties

            .Add("VCRMaterial", "ColdRolled", ePersistency.adOptional, IsInput:=False)
            .Add("VCRCoating", "Galvanised", ePersistency.adOptional, IsInput:=False)
            .Add("VCRName", "", ePersistency.adOptional, IsInput:=False)
            .Add("VCRCommodity", "", ePersistency.adOptional, IsInput:=False)
            ' The role name is shown in the browser but is not an input, so it cannot be edited
            ' there.
            .Add("VCRModelRoleName", "Cold_Rolled_Tie", PropVisibility:=True, IsInput:=False)
            .Add("VCRPrefix", "SG", ePersistency.adOptional, IsInput:=False)
            .Add("VCROthers", "", ePersistency.adOptional, IsInput:=False)

            'Cleat Rail Material, Coating  Properties
            .Add("CRailMaterial", "ColdRolled", ePersistency.adOptional, IsInput:=False)
            .Add("CRailCoating", "Galvanised", ePersistency.adOptional, IsInput:=False)
            .Add("CRailName", "", ePersistency.adOptional, IsInput:=False)
            .Add("CRailCommodity", "", ePersistency.adOptional, IsInput:=False)
            .Add("CRailModelRoleName", "Cold_Rolled_Tie", PropVisibility:=True, IsInput:=False)
            .Add("CRailPrefix", "SG", ePersistency.adOptional, IsInput:=False)
            .Add("CRailOthers", "", ePersistency.adOptional, IsInput:=False)

            'Top Hat Material and Coating Properties
            .Add("TopHatMaterial", "ColdRolled", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatCoating", "Galvanised", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatName", "", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatCommodity", "", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatModelRoleName", "Cold_Rolled_Tie", PropVisibility:=True, IsInput:=False)
            .Add("TopHatPrefix", "SG", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatOthers", "", ePersistency.adOptional, IsInput:=False)

            'Top Hat Clip Sleeve/Angle Details
            .Add("TopHatSleeveMaterial", "ColdRolled", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatSleeveCoating", "Galvanised", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatSleeveName", "", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatSleeveCommodity", "", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatSleeveModelRoleName", "Cold_Rolled_Tie", PropVisibility:=True, IsInput:=False)
            .Add("TopHatSleevePrefix", "", ePersistency.adOptional, IsInput:=False)
            .Add("TopHatSleeveOthers", "", ePersistency.adOptional, IsInput:=False)

            'Fin Plate Material and Coating Properties
            .Add("FinPlateMaterial", "ColdRolled", ePersistency.adOptional, IsInput:=False)
            .Add("FinPlateCoating", "Galvanised", ePersistency.adOptional, IsInput:=False)
            .Add("FinPlateName", "", ePersistency.adOptional, IsInput:=False)
            .Add("FinPlateCommodity", "", ePersistency.adOptional, IsInput:=False)
            .Add("FinPlateModelRoleName", "Cold_Rolled_Tie", PropVisibility:=True, IsInput:=False)
            .Add("FinPlateOthers", "", ePersistency.adOptional, IsInput:=False)

            'Bolt Properties
            .Add("BoltsType", "SET", ePersistency.adOptional, IsInput:=False)
            .Add("BoltsGrade", "8.8", ePersistency.adOptional, IsInput:=False)
            .Add("BoltsAssembly", "Standard", ePersistency.adOptional, IsInput:=False)
            .Add("BoltsCoating", "BZP", ePersistency.adOptional, IsInput:=False)
            .Add("BoltsModelRoleName", "Bolt", ePersistency.adOptional, IsInput:=False)

            'Upper Weld - Related Properties 
            .Add("UpperWeldType", 9, ePersistency.adOptional, IsInput:=False)
            .Add("UpperWeldSurfaceShape", 0, ePersistency.adOptional, IsInput:=False)
            .Add("UpperWeldPreparation", 0, ePersistency.adOptional, IsInput:=False)
            .Add("UpperWeldSize", 6.0, ePersistency.adOptional, IsInput:=False)

            'Lower Weld - Related Properties 
            .Add("LowerWeldType", 9, ePersistency.adOptional, IsInput:=False)
            .Add("LowerWeldSurfaceShape", 0, ePersistency.adOptional, IsInput:=False)
            .Add("LowerWeldPreparation", 0, ePersistency.adOptional, IsInput:=False)
            .Add("LowerWeldSize", 6.0, ePersistency.adOptional, IsInput:=False)

            'Lower Weld Distance From Cleat - Related Properties 
            .Add("LowerWeldDistanceFromUpper", 0.1, ePersistency.adOptional, IsInput:=False)

            'Fin Plate Weld on Site - Related Properties 
            .Add("WeldLocation", "Shop", ePersistency.adOptional, IsInput:=False)
            .Add("WeldSingleLength", 0.0, ePersistency.adOptional, IsInput:=False)
            .Add("WeldContinuous", 0, ePersistency.adOptional, IsInput:=False)
            .Add("WeldText", "", ePersistency.adOptional, IsInput:=False)

            'Strut-End Cleat Material Coating Properties
            .Add("StrutEndCleatMaterial", "ColdRolled", ePersistency.adOptional, IsInput:=False)
            .Add("StrutEndCleatCoating", "Galvanised", ePersistency.adOptional, IsInput:=False)
            .Add("StrutEndCleatName", "", ePersistency.adOptional, IsInput:=False)
            .Add("StrutEndCleatCommodity", "", ePersistency.adOptional, IsInput:=False)
            .Add("StrutEndCleatModelRoleName", "Cold_Rolled_Acc", PropVisibility:=True, IsInput:=False)
            .Add("StrutEndCleatOthers", "", ePersistency.adOptional, IsInput:=False)
        End With
    End Sub

    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        MyBase.Query(pAstUI)
    End Sub

    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function

    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            'This also uses the Custom DLL and is used primarily to define dynamic property decisions - using ASPropertyPage sample.
            'VB rule templates provided in the rule wizard initializes the ApplicationPrompt to come from its corresponding rule xml resource file.
            'Please ensure that application prompts and captions for property pages are defined within the rule resource xml file
            ApplicationPrompt = 83970 'Vertical Cold Rolled Rat Column Joint
            ' The dialog title uses the prompt resource id set on the line above.
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21049 'Properties resource id

            ' Pages appear in the order they are added, after the first properties page.
            Dialogs.Add(New ZenreNiaVCRatColumnVerticalRailsPage, 83961) 'Vertical Rail locations (ZenreNiaGroups) page
            Dialogs.Add(New ZenreNiaVCRatColumnFixingMethodPage, 83971) 'Rail Attachments page
            Dialogs.Add(New ZenreNiaVCRatColumnFixingparametersPage, 83972)
            ' The base pages are added after the three custom pages.
            Call MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch ex As Exception
            ' Errors are shown and swallowed here, so the dialog opens with whatever pages were
            ' added before the failure.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub

    Private Sub CreateAllRoles()

        ' The bolt role name is built from the BoltsModelRoleName property with the "#1" suffix.
        m_BoltsRole = ConstructionHelpers.ConstructRole(BoltsModelRoleName & "#1", eClassType.eBoltObj)
        RoofAntiSagBase1.EnableBoltAttributes(m_BoltsRole)

        m_WeldsRole = ConstructionHelpers.ConstructRole("Weld#9", eClassType.eWeldObj)
        With CType(m_WeldsRole, IRole)
            ' Welds are defined by size, fall back to clearance on failure and have a flushed
            ' surface.
            .Attribute(eAttributeCodes.eAttributeCode_DefineWeldBy) = eAttributeValues.eWeldBySize
            .Attribute(eAttributeCodes.eAttributeCode_WeldFail) = eAttributeValues.eClearance
            .Attribute(eAttributeCodes.eAttributeCode_WeldSurfaceShape) = eAttributeValues.eFlushed
        End With

    End Sub

    Overrides Sub CreateObjects() 'Implements IAstRuleDual.CreateObjects

        Try

            ' The base objects are created first, before the rail lists and handing are read
            ' below.
            MyBase.CreateObjects()

            If VCRatColumnChangeHanding Then
                ' ReDim takes an upper bound, so the array has Count + 1 slots (0 to Count); slots
                ' left as Nothing are skipped when adding input objects.
                ReDim m_StrutFixingBolts(CInt(m_RightSideRails.Count))
            Else
                ReDim m_StrutFixingBolts(CInt(m_LeftSideRails.Count))
            End If

            CreateAllRoles()

            ZenreNiaCreateVrObjects()

            Dim pInputObjs As AstObjectsArr = ThisJoint.CreateObjectsArray
            pInputObjs = ThisJoint.InputObjects

            ' Fixing bolts join the joint's input objects only on the first run; later runs rely
            ' on the input list saved then.
            If Status.IsFirstRun Then
                If Not m_StrutFixingBolts Is Nothing Then
                    For i = m_StrutFixingBolts.GetLowerBound(0) To m_StrutFixingBolts.GetUpperBound(0)
                        If Not m_StrutFixingBolts(i) Is Nothing Then
                            pInputObjs.Add(m_StrutFixingBolts(i))
                        End If
                    Next i
                    ThisJoint.InputObjects = pInputObjs
                End If
            End If

            ' Created objects are assigned before SaveData, so the saved data includes this run's
            ' objects and the updated dummy method.
            ThisJoint.CreatedObjects = m_ResultObjects
            ThisJoint.SaveData(Me)
            Dialogs.UpdateDisplays()

        Catch ex As System.Runtime.InteropServices.COMException
            ' Only error code 999999 shows its message; every COM error still cancels the rule.
            If ex.ErrorCode = 999999 Then
                System.Windows.Forms.MessageBox.Show(ex.Message, ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Throw New CancelRuleException()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            Throw New CancelRuleException()

        End Try

    End Sub

    Private Sub ZenreNiaCreateVrObjects()

        ' IsCSection is recomputed on every run from the standard key and is never taken from the
        ' dialog.
        If Strings.Left(CStr(m_RailData.StandardKEY), 10) = "ZenreNia_C" Then
            IsCSection = True
        Else
            IsCSection = False
        End If


        Dim pOdbcCustom As OdbcTable
        pOdbcCustom = New OdbcTable
        pOdbcCustom.SetCurrent("UK_SPT_CR_Accessories")

        Dim varCRAccsKey As Object
        Dim sCRProfileGroup As String = ""

        Dim iNumOfCRAccsAvbl As Integer
        Dim pAstObjsForCreation As AstObjectsArr
        Dim pOdbcCRAccessories As OdbcTable

        Dim pColdIPROF As IStraightBeam
        ' The section group and size come from the first left-hand rail whatever the handing, so
        ' that list must hold at least one rail.
        pColdIPROF = CType(m_LeftSideRails(0), IStraightBeam)
        Dim pColdIPP As IProfType
        pColdIPP = pColdIPROF.getProfType()
        Dim sClass1, sClass2 As New String(CType("", Char()))
        pColdIPP.GetSectionClass(sClass1, sClass2, sCRProfileGroup)
        Dim sCRProfileSize As String
        sCRProfileSize = pColdIPROF.getProfType().getSectionName()

        With pOdbcCustom
            .AddSearchCriteria(1, sCRProfileGroup)
            .AddSearchCriteria(2, sCRProfileSize)
            .AddSearchCriteria(3, m_ManufacturerName)
            .AddSearchCriteria(10, 1)
            varCRAccsKey = .Search()
        End With

        ' A negative key means no accessory row matches this group, size and manufacturer, and the
        ' rule is cancelled with the size in the message.
        If varCRAccsKey < 0 Then
            Throw New CancelRuleException(System.String.Format(GeneralHelpers.DatabaseUtilities.GetGUIString(83550), sCRProfileSize))
        Else
            ' Column 14 gives the accessory count, which is used as the fourth search criterion
            ' only for narrow face fixing.
            iNumOfCRAccsAvbl = CInt(pOdbcCustom.GetAt(14))
        End If


        Dim iNumOfVCRatColumns As Integer

        If VCRatColumnChangeHanding Then
            iNumOfVCRatColumns = NumberOfRightRails
            pAstObjsForCreation = m_RightSideRails
        Else
            iNumOfVCRatColumns = NumberOfLeftRails
            pAstObjsForCreation = m_LeftSideRails
        End If

        'This is used to populate the surface bolts that connects to the support and saved to a variable which will later be included 
        'in the create objects method for the purpose of dependency and thereby retrieval of input objects
        If UseTopHat = False Then
            If VCRatColumnFixingFace = "Wide" Then
                If VCRatColumnFixingMethod = "RailCleat" Then
                    For m_RailCount = 0 To iNumOfVCRatColumns - 1 Step 1
                        ' If any rail has no nearby bolt, the method switches to FinPlate for all
                        ' rails and the loop stops; bolts already found stay in
                        ' m_StrutFixingBolts.
                        m_StrutFixingBolts(CInt(m_RailCount)) = GetNearestBolt(CType(pAstObjsForCreation.Item(m_RailCount), StraightBeam), 35.0#, Nothing, False)
                        If m_StrutFixingBolts(CInt(m_RailCount)) Is Nothing Then
                            MsgBox("Existing Rail Cleat bolts are not found or not in STANDARD position. Macro is forced to create Fin Plate fixing method.", MsgBoxStyle.Information, ApplicationTitle)
                            VCRatColumnFixingMethod = "FinPlate"
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        'To whether a rail cleat fixing is possible with the Eave stiff on the left hand side rail
        If IsEavesBeam = True AndAlso UseTopHat = False Then
            If VCRatColumnFixingFace = "Wide" Then
                If VCRatColumnFixingMethod = "RailCleat" Then
                    Dim pNCleatBolt, pNOPCleatBolt As Bolt
                    pNOPCleatBolt = Nothing
                    pNCleatBolt = GetNearestBolt(CType(m_LeftEavesBeam, StraightBeam), 35, Nothing, True, CType(m_RightEavesBeam, StraightBeam), pNOPCleatBolt)
                    ' The eaves check falls back to FinPlate only when neither the left nor the
                    ' right eaves cleat bolt is found.
                    If pNCleatBolt Is Nothing AndAlso pNOPCleatBolt Is Nothing Then
                        MsgBox("Existing Eaves Stiffener Cleat bolts are not found or not in STANDARD position. Macro is forced to create Fin Plate fixing method.", MsgBoxStyle.Information, ApplicationTitle)
                        VCRatColumnFixingMethod = "FinPlate"
                    End If
                End If
            End If
        End If

        'To execute the vacational propagation for the fixing method change
        VCRatColumnFixingMethodDummy = VCRatColumnFixingMethod

        Dim NarrowFaceFixing As Boolean = False

        pOdbcCRAccessories = New OdbcTable
        pOdbcCRAccessories.SetCurrent("UK_SPT_CR_Accessories_Stds")

        Dim varCSStructSymbol As Object

        Dim varFStrutSym As String

        If UseTopHat Then
            varFStrutSym = "side_Rigidfixstrut"
        Else
            ' A narrow face forces the dummy to "FinPlate" here, while VCRatColumnFixingMethod
            ' keeps the user's choice, so the strut loop below takes the fin plate path whatever
            ' method was picked.
            If VCRatColumnFixingFace = "Narrow" Then
                varFStrutSym = "side_CSection"
                NarrowFaceFixing = True
                'Cleat or standard clip is used for C section strut
                VCRatColumnFixingMethodDummy = "FinPlate"
            Else
                varFStrutSym = "side_VCR"
            End If
        End If

        With pOdbcCRAccessories
            .AddSearchCriteria(1, m_RailData.StandardKEY)
            .AddSearchCriteria(2, varFStrutSym)
            ' Criterion 4 is added only for a narrow face, so a wide face search matches on key
            ' and symbol alone.
            If NarrowFaceFixing = True Then .AddSearchCriteria(4, iNumOfCRAccsAvbl)

            varCSStructSymbol = .Search()
        End With

        ' Search returns -1 when nothing matches; any other result means a current row is
        ' available for the GetAt calls below.
        If IsNumeric(varCSStructSymbol) Then
            If varCSStructSymbol.ToString = "-1" Then
                Throw New CancelRuleException("Support database not found for the selected cold rolled members")
            End If
        End If

        Dim sCStrutSymName As New String(CType("", Char()))
        ' Column 5 names the strut data to load, and column 9 holds the code ("SV" or "SC") that
        ' selects the create routine below.
        sCStrutSymName = CStr(pOdbcCRAccessories.GetAt(5))
        Dim sCStrutSymbolName As String
        sCStrutSymbolName = CStr(pOdbcCRAccessories.GetAt(9))

        m_StrutData = New ColdRolledStrut
        RoofAntiSagBase1.GetStrutData(sCStrutSymName, m_StrutData)

        If IsEavesBeam Then
            m_EavesHangerData = New ColdRolledStrut
            RoofAntiSagBase1.GetStrutData(CStr("SE_" & m_RailData.StandardKEY), m_EavesHangerData)
        End If

        Dim iFaceFixing As Integer = 1

        ' The same table is searched again for the top hat row; a face that is neither "Wide" nor
        ' "Narrow" keeps criterion 4 at 1.
        If UseTopHat = True Then
            With pOdbcCRAccessories
                .AddSearchCriteria(1, m_RailData.StandardKEY)
                .AddSearchCriteria(2, "Side_Tophat")
                If VCRatColumnFixingFace = "Wide" Then
                    iFaceFixing = 1
                ElseIf VCRatColumnFixingFace = "Narrow" Then
                    iFaceFixing = 2
                End If

                .AddSearchCriteria(4, iFaceFixing)

                varCSStructSymbol = .Search()
            End With

            If IsNumeric(varCSStructSymbol) Then
                If varCSStructSymbol.ToString = "-1" Then
                    Throw New CancelRuleException("Support database not found for the selected cold rolled members")
                End If
            End If

            Dim sCSInsertLengthSymName As String
            sCSInsertLengthSymName = CStr(pOdbcCRAccessories.GetAt(5))
            Dim sCSInsertLengthSymbolName As String
            sCSInsertLengthSymbolName = CStr(pOdbcCRAccessories.GetAt(9))

            m_TopHatData = New ColdRolledStrut
            RoofAntiSagBase1.GetStrutData(sCSInsertLengthSymName, m_TopHatData)

        End If

        Dim dOffset1 As Double = 0.0

        'Described above
        If UseTopHat Then
            CalculateTopHats()
            dOffset1 = VCRatColumnOffset
            CreateZenreNiaTopHat(dOffset1, m_TopHatData)
        Else
            ' This runs iNumOfVCRatColumns - 1 times, one pass per pair of adjacent rails: 4 rails
            ' give passes 0, 1 and 2, and a single rail gives none.
            For m_RailCount = 0 To iNumOfVCRatColumns - 2
                Select Case sCStrutSymbolName
                    Case "SV"
                        If VCRatColumnFixingMethodDummy = "FinPlate" Then
                            ' The offset is applied only on the fin plate paths; the VCR strut
                            ' path receives dOffset1 as 0.0.
                            dOffset1 = VCRatColumnOffset
                            CreateFinPlateStrut(dOffset1, m_StrutData, False)
                        Else
                            CreateSideRailVCRStrut(dOffset1, m_StrutData, False)
                        End If
                    Case "SC"
                        dOffset1 = VCRatColumnOffset
                        CreateFinPlateStrut(dOffset1, m_StrutData, False)

                End Select
            Next
            ' The eaves strut takes the rail offset on the fin plate paths, as the loop does; the
            ' VCR strut path receives dOffset1 as 0.0.
            If IsEavesBeam Then
                Select Case sCStrutSymbolName
                    Case "SV"
                        If VCRatColumnFixingMethodDummy = "FinPlate" Then
                            dOffset1 = VCRatColumnOffset
                            CreateFinPlateStrut(dOffset1, m_StrutData, True)
                        Else
                            CreateSideRailVCRStrut(dOffset1, m_StrutData, True)
                        End If
                    Case "SC"
                        dOffset1 = VCRatColumnOffset
                        CreateFinPlateStrut(dOffset1, m_StrutData, True)
                End Select
            End If

        End If 'UseTopHat

    End Sub

End Class
