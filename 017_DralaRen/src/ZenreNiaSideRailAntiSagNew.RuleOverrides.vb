' Extends the base side anti-sag joint with its own registered properties, its own dialog pages
' and its own way of assembling the joint's created objects. SupplyProperties runs first and
' registers joint settings plus one bill-of-materials property group per component type, after the
' base class has registered its own. During CreateObjects, the base objects are built first, then
' ZenreNiaCreateObjects runs, then the eaves brace cleats and ResultObjects are merged into one
' array that is stored on the joint and saved. Any failure in that build is reported and turned
' into a CancelRuleException. Query and GetUserPages set up state and pages before handing control
' to the base class.
Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits ASBaseLibrary.SideAntiSagBase2

    ''' <summary>
    ''' Adds this joint's properties on top of the base set. Each Add passes a name, a default value
    ''' and a persistency, with optional trailing arguments. Component groups follow one pattern:
    ''' Material, Coating, Name, Commodity, ModelRoleName, Prefix and Others. Only ModelRoleName
    ''' uses Joint persistency, while the rest are Telescopic.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        ' The base registration runs first, so the base properties exist before the ones added
        ' below.
        MyBase.SupplyProperties()

        With JointProperties
            'new properties
            .Add("SideRailRestraintType", "", ePersistency.Joint, , , True, True)
            ' Each joint option here takes two True flags in its final arguments.
            ' EavesBraceCleatChangeHand, IsCSection and the angle limits differ in these flags, so
            ' keep them as they are when copying a line.
            .Add("SideRailCladdingType", "", ePersistency.Joint, , , True, True)
            .Add("SideRailFlushWeb", "", ePersistency.Joint, , , True, True)
            .Add("VerticalRailFixingFace", "", ePersistency.Joint, , , True, True)
            .Add("SwapFirstType", 0, ePersistency.Joint, , , True, True)
            .Add("UseTopHat", 0, ePersistency.Joint, , , True, True)
            .Add("TopHatLowerProjection", 0.0, ePersistency.Joint, , , True, True)
            .Add("TopHatUpperProjection", 0.0, ePersistency.Joint, , , True, True)
            .Add("EavesHangerStrut", 1, ePersistency.Joint, , , True, True)
            .Add("EavesBraceCleat", 1, ePersistency.Joint, , , True, True)
            ' Unlike its neighbours, both final flags are False. Query also forces this value back
            ' to False before every query, so a stored value never carries into a new query.
            .Add("EavesBraceCleatChangeHand", 0, ePersistency.Joint, , , False, False)
            .Add("DiagonalBraceUseDesingRule", 1, ePersistency.Joint, , , True, True)
            .Add("DiagonalBraceRailLevels", "", ePersistency.Joint, , , True, True)
            .Add("DiagonalBraceProfile", "", ePersistency.Joint, , , True, True)
            .Add("DiagonalBraceType", "", ePersistency.Joint, , , True, True)
            ' These left and right fixing entries are the only ones that pass a fourth argument,
            ' which is 5 or 6. The left and right defaults match: "RailCleatStandard" at 33.0.
            .Add("SideDiagonalBraceTopFixingLeft", "RailCleatStandard", ePersistency.Joint, 5, , True, True)
            .Add("SideDiagonalBraceBoltPositionXLeft", 33.0, ePersistency.Joint, 5, , True, True)
            .Add("SideDiagonalBraceTopFixingEqualBothSides", False, ePersistency.Joint, 6, , True, True)
            .Add("SideDiagonalBraceTopFixingRight", "RailCleatStandard", ePersistency.Joint, 5, , True, True)
            .Add("SideDiagonalBraceBoltPositionXRight", 33.0, ePersistency.Joint, 5, , True, True)
            ' The minimum and maximum angle defaults are both 0.0, and their last flag is False,
            ' unlike the options above.
            .Add("MinAngleOfDiagonalBrace", 0.0, ePersistency.Joint, , , True, False)
            .Add("MaxAngleOfDiagonalBrace", 0.0, ePersistency.Joint, , , True, False)

            'LotOrPhase of HP is used for hiding/showing tensile locknuts
            .Add("LotOrPhase", "", ePersistency.Joint, , , True, False)
            'IsCSection is used for hiding/showing in ACC menu Left toe strut,right toe strut and upper bracing
            .Add("IsCSection", 0, ePersistency.Joint, , , False, False)

            'defining the various fields for bill of materials
            'Sag Bar
            .Add("SagBarMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            ' This group sets the sag bar's defaults: ColdRolled, Galvanised, prefix "SG" and
            ' model role "Cold_Rolled_Tie". Most later groups reuse these exact defaults, but the
            ' rigid fix strut uses "RF" and "Cold_Rolled_Strut".
            .Add("SagBarCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("SagBarName", "", ePersistency.Telescopic, , , True, False)
            .Add("SagBarCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("SagBarModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            .Add("SagBarPrefix", "SG", ePersistency.Telescopic, , , True, False)
            .Add("SagBarOthers", "", ePersistency.Telescopic, , , True, False)

            'Rigid Fix Strut
            .Add("RigidFixStrutMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            ' The rigid fix strut differs from the sag bar group only in its prefix "RF" and its
            ' model role "Cold_Rolled_Strut".
            .Add("RigidFixStrutCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("RigidFixStrutName", "", ePersistency.Telescopic, , , True, False)
            .Add("RigidFixStrutCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("RigidFixStrutModelRoleName", "Cold_Rolled_Strut", ePersistency.Joint, , , True, False)
            .Add("RigidFixStrutPrefix", "RF", ePersistency.Telescopic, , , True, False)
            .Add("RigidFixStrutOthers", "", ePersistency.Telescopic, , , True, False)

            'verticalclip rail
            .Add("VCRMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("VCRCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("VCRName", "", ePersistency.Telescopic, , , True, False)
            .Add("VCRCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("VCRModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            .Add("VCRPrefix", "SG", ePersistency.Telescopic, , , True, False)
            .Add("VCROthers", "", ePersistency.Telescopic, , , True, False)

            'web cleat packer
            .Add("WCPMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("WCPCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("WCPName", "", ePersistency.Telescopic, , , True, False)
            .Add("WCPCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("WCPModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            .Add("WCPPrefix", "SG", ePersistency.Telescopic, , , True, False)
            .Add("WCPOthers", "", ePersistency.Telescopic, , , True, False)

            'tophat
            .Add("TopHatMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("TopHatCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("TopHatName", "", ePersistency.Telescopic, , , True, False)
            .Add("TopHatCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("TopHatModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            .Add("TopHatPrefix", "SG", ePersistency.Telescopic, , , True, False)
            .Add("TopHatOthers", "", ePersistency.Telescopic, , , True, False)

            'tophat_Sleeve
            .Add("TopHatSleeveMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("TopHatSleeveCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("TopHatSleeveName", "", ePersistency.Telescopic, , , True, False)
            .Add("TopHatSleeveCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("TopHatSleeveModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            ' The top hat sleeve is the only component whose Prefix defaults to an empty string
            ' instead of "SG".
            .Add("TopHatSleevePrefix", "", ePersistency.Telescopic, , , True, False)
            .Add("TopHatSleeveOthers", "", ePersistency.Telescopic, , , True, False)

            'clamp plate
            .Add("ClampPlateMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("ClampPlateCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("ClampPlateName", "", ePersistency.Telescopic, , , True, False)
            .Add("ClampPlateCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("ClampPlateModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            .Add("ClampPlatePrefix", "SG", ePersistency.Telescopic, , , True, False)
            .Add("ClampPlateOthers", "", ePersistency.Telescopic, , , True, False)

            'counterform plate
            .Add("CounterformPlateMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("CounterformPlateCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("CounterformPlateName", "", ePersistency.Telescopic, , , True, False)
            .Add("CounterformPlateCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("CounterformPlateModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            .Add("CounterformPlatePrefix", "SG", ePersistency.Telescopic, , , True, False)
            .Add("CounterformPlateOthers", "", ePersistency.Telescopic, , , True, False)

            'eaves hanger strut
            .Add("EavesHangerStrutMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("EavesHangerStrutCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("EavesHangerStrutName", "", ePersistency.Telescopic, , , True, False)
            .Add("EavesHangerStrutCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("EavesHangerStrutModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            .Add("EavesHangerStrutPrefix", "SG", ePersistency.Telescopic, , , True, False)
            .Add("EavesHangerStrutOthers", "", ePersistency.Telescopic, , , True, False)

            'eaves stiffener cleat
            .Add("EavesStiffenerCleatMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            ' The eaves stiffener cleat, eaves brace cleat and strut end cleat groups register no
            ' Prefix property. They also use the "Cold_Rolled_Acc" model role instead of
            ' "Cold_Rolled_Tie".
            .Add("EavesStiffenerCleatCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("EavesStiffenerCleatName", "", ePersistency.Telescopic, , , True, False)
            .Add("EavesStiffenerCleatCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("EavesStiffenerCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.Joint, , , True, False)
            .Add("EavesStiffenerCleatOthers", "", ePersistency.Telescopic, , , True, False)

            'eaves brace cleat
            .Add("EavesBraceCleatMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("EavesBraceCleatCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("EavesBraceCleatName", "", ePersistency.Telescopic, , , True, False)
            .Add("EavesBraceCleatCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("EavesBraceCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.Joint, , , True, False)
            .Add("EavesBraceCleatOthers", "", ePersistency.Telescopic, , , True, False)

            'strut end cleat
            .Add("StrutEndCleatMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("StrutEndCleatCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("StrutEndCleatName", "", ePersistency.Telescopic, , , True, False)
            .Add("StrutEndCleatCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("StrutEndCleatModelRoleName", "Cold_Rolled_Acc", ePersistency.Joint, , , True, False)
            .Add("StrutEndCleatOthers", "", ePersistency.Telescopic, , , True, False)

            'diagonal brace standard
            .Add("DiagonalBraceMaterial", "ColdRolled", ePersistency.Telescopic, , , True, False)
            .Add("DiagonalBraceCoating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("DiagonalBraceName", "", ePersistency.Telescopic, , , True, False)
            .Add("DiagonalBraceCommodity", "", ePersistency.Telescopic, , , True, False)
            .Add("DiagonalBraceModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            .Add("DiagonalBracePrefix", "SG", ePersistency.Telescopic, , , True, False)
            .Add("DiagonalBraceOthers", "", ePersistency.Telescopic, , , True, False)

            'diagonal brace heavy
            .Add("DiagonalBrace(Heavy)Material", "ColdRolled", ePersistency.Telescopic, , , True, False)
            ' The heavy variant's names differ from the standard diagonal brace only by the
            ' "(Heavy)" infix, for example "DiagonalBrace(Heavy)Material" against
            ' "DiagonalBraceMaterial". Its defaults are identical to the standard brace.
            .Add("DiagonalBrace(Heavy)Coating", "Galvanised", ePersistency.Telescopic, , , True, False)
            .Add("DiagonalBrace(Heavy)Name", "", ePersistency.Telescopic, , , True, False)
            .Add("DiagonalBrace(Heavy)Commodity", "", ePersistency.Telescopic, , , True, False)
            .Add("DiagonalBrace(Heavy)ModelRoleName", "Cold_Rolled_Tie", ePersistency.Joint, , , True, False)
            .Add("DiagonalBrace(Heavy)Prefix", "SG", ePersistency.Telescopic, , , True, False)
            .Add("DiagonalBrace(Heavy)Others", "", ePersistency.Telescopic, , , True, False)

            'to be default for new
            .Add("BoltsType", "SET", ePersistency.Telescopic, , , True, False)
            ' Bolt defaults: type "SET", grade "8.8", assembly "Standard", coating "BZP". Unlike
            ' the component groups, BoltsModelRoleName is Telescopic rather than Joint.
            .Add("BoltsGrade", "8.8", ePersistency.Telescopic, , , True, False)
            .Add("BoltsAssembly", "Standard", ePersistency.Telescopic, , , True, False)
            .Add("BoltsCoating", "BZP", ePersistency.Telescopic, , , True, False)
            .Add("BoltsModelRoleName", "Bolt", ePersistency.Telescopic, , , True, False)

            'default code for Weld
            .Add("UpperWeldType", 9, ePersistency.Telescopic, , , True, False)
            ' Upper and lower welds share the same defaults: type 9, shape 0, preparation 0, size
            ' 6.0. The lower weld is offset from the upper by the 0.1 default in
            ' LowerWeldDistanceFromUpper.
            .Add("UpperWeldSurfaceShape", 0, ePersistency.Telescopic, , , True, False)
            .Add("UpperWeldPreparation", 0, ePersistency.Telescopic, , , True, False)
            .Add("UpperWeldSize", 6.0, ePersistency.Telescopic, , , True, False)
            .Add("LowerWeldType", 9, ePersistency.Telescopic, , , True, False)
            .Add("LowerWeldSurfaceShape", 0, ePersistency.Telescopic, , , True, False)
            .Add("LowerWeldPreparation", 0, ePersistency.Telescopic, , , True, False)
            .Add("LowerWeldSize", 6.0, ePersistency.Telescopic, , , True, False)
            .Add("LowerWeldDistanceFromUpper", 0.1, ePersistency.Telescopic, , , True, False)
            .Add("WeldLocation", "Shop", ePersistency.Telescopic, , , True, False)
            .Add("WeldSingleLength", 0.0, ePersistency.Telescopic, , , True, False)
            .Add("WeldContinuous", 0, ePersistency.Telescopic, , , True, False)
            .Add("WeldText", "", ePersistency.Telescopic, , , True, False)

        End With
    End Sub

    ''' <summary>
    ''' The flag is cleared before the base query runs, so the base query always sees it as False.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstUI)
        EavesBraceCleatChangeHand = False
        MyBase.Query(pAstUI)
    End Sub

    ''' <summary>
    ''' The order of steps matters here. The base objects come first, then a fresh cleat array, then
    ''' ZenreNiaCreateObjects, and only then the merge. If the merge ran before
    ''' ZenreNiaCreateObjects, it would read an empty cleat array.
    ''' </summary>
    Public Overrides Sub CreateObjects()

        Try
            Dim i As Integer

            ' Builds the base class's objects before this class adds anything.
            MyBase.CreateObjects()

            ' Gets a fresh array before ZenreNiaCreateObjects runs. The loop below reads its Count,
            ' so it must exist even when no eaves brace cleats are made.
            m_EavesBraceCleats = ThisJoint.CreateObjectsArray

            ' Runs after m_EavesBraceCleats is reset, so whatever it adds to that array lands in
            ' the fresh one that the loops below read.
            ZenreNiaCreateObjects()

            ' set the created objects from the joint
            Dim pObjects As AstObjectsArr = ThisJoint.CreateObjectsArray
            ' Cleats are added before result objects. For example, 2 cleats and 3 results give
            ' indices 0–1 for cleats and 2–4 for results in the joint's list.
            For i = 0 To m_EavesBraceCleats.Count - 1
                pObjects.Add(m_EavesBraceCleats(i))
            Next i
            ' Appends every entry of ResultObjects after the cleats, keeping their own order.
            For i = 0 To ResultObjects.Count - 1
                pObjects.Add(ResultObjects(i))
            Next i
            ' Replaces the joint's created-object list with the merged array as a whole, rather
            ' than adding to the existing list.
            ThisJoint.CreatedObjects = pObjects

            ' Saving happens only after CreatedObjects has been assigned. A failure at any earlier
            ' step skips the save, because control jumps to the handlers below.
            ThisJoint.SaveData(Me)

            ' Display refresh is the last step, so it only happens when building and saving both
            ' succeed.
            Dialogs.UpdateDisplays()

        Catch ex As COMException
            ' Only COM errors with code 999999 are shown to the user. Any other COM error cancels
            ' the rule without a message.
            If ex.ErrorCode = 999999 Then ' if the user hit the ok button, then echo the message to the user
                MessageBox.Show(ex.Message, ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' Both handlers end by throwing CancelRuleException, so callers always see a
            ' cancellation rather than the original exception type.
            Throw New CancelRuleException
        Catch ex As Exception
            ' Any non-COM failure always shows its message before the rule is cancelled.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            Throw New CancelRuleException
        End Try
    End Sub

    ''' <summary>
    ''' Sets the dialog title and first-page bitmap, then adds pages in this order: restraint
    ''' system, vertical rails, the optional eaves hanger page, then diagonals. Pages from the base
    ''' class are appended after these.
    ''' </summary>
    Public Overrides Sub GetUserPages(pagesRet As RulePageArray, pPropSheetData As PropertySheetData)

        Try

            ' The same prompt value is stored in ApplicationPrompt and used as the dialog's main
            ' title.
            ApplicationPrompt = 83944 ' side anti sag
            Dialogs.MainTitle = ApplicationPrompt

            ' add pages

            Dialogs.FirstPageBitmap = 21044

            Dialogs.Add(New ZenreNiaSideRestraintSystemPage, 83815)
            Dialogs.Add(New ZenreNiaSideVerticalRailsPage, 83961)
            ' The eaves hanger page appears only when IsEavesBeam is True. Without it, the
            ' diagonals page directly follows the vertical rails page.
            If IsEavesBeam Then
                Dialogs.Add(New ZenreNiaSideEavesHangerPage, 83947)
            End If
            Dialogs.Add(New ZenreNiaSideDiagonalsPage, 83936)

            ' Called last, so the base class's pages come after this class's pages.
            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch e As Exception
            ' The error is shown but not rethrown. Pages added before the failure stay in Dialogs,
            ' and the base pages are skipped whenever a failure happens earlier in the block.
            MsgBox(e.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try

    End Sub
    ''' <summary>
    ''' Always returns True with the fixed name "HSColdRolledJoints", whatever the joint's state.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function

    'used to define role for rail bolts
    Private Sub CreateAllRoles()
        ' The role name is the BoltsModelRoleName value with "#1" appended. With the registered
        ' default "Bolt", this gives "Bolt#1".
        m_BoltsRole = ConstructionHelpers.ConstructRole(BoltsModelRoleName & "#1", eClassType.eTelescoping_Quantity, False)
        ' Bolt attributes are enabled through the static helper on RoofAntiSagBase1, not through
        ' this class's base.
        RoofAntiSagBase1.EnableBoltAttributes(m_BoltsRole)
        ' The weld role uses the fixed name "Weld#16", independent of any weld property registered
        ' above.
        m_WeldsRole = ConstructionHelpers.ConstructRole("Weld#16", eClassType.eWeld_Quantity, False)
        ' SteelPivotElement, CalcLength and the weld-scallop count attribute are each set to 1 on
        ' the weld role.
        m_WeldsRole.Attribute(eAttributeCodes.SteelPivotElement) = 1
        m_WeldsRole.Attribute(eAttributeCodes.CalcLength) = 1
        m_WeldsRole.Attribute(eAttributeCodes.eJanAfrNumberOfWeldScallops) = 1
    End Sub
End Class
