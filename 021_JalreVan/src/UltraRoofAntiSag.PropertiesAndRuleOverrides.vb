' Registers the joint properties, dialog pages and object creation step for the UltraRoofAntiSag
' rule, on top of what RoofAntiSagBase1 provides. SupplyProperties adds named values to
' JointProperties after the base set. The string properties here read and write those same entries
' through Me(name), so each accessor name must match a registered name exactly. GetUserPages picks
' pages from the IsCantilever, IsEavesBeam and IsRidgeEavesBeam flags, then hands over to the
' base. CreateObjects runs the base step, builds roles and sizes the cleat and bolt arrays, calls
' CreateUltraRoofObjects, records ResultObjects on the joint and saves the data, turning any
' failure into CancelRuleException.
Option Explicit On

Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports System.Math

Partial Public Class UltraRoofAntiSag
       Inherits RoofAntiSagBase1

       ''' <summary>
       ''' Each string property in this group wraps the joint property of the same name added in
       ''' SupplyProperties, and the getter converts the stored Value with CStr. Renaming the
       ''' accessor's key without renaming the matching .Add entry leaves the lookup pointing at a
       ''' name that was never registered.
       ''' </summary>
       Public Property EavesBraceEndCleatModelRoleName() As String
           Get
               Return CStr(Me("EavesBraceEndCleatModelRoleName").Value)
           End Get
           Set(ByVal value As String)
               Me("EavesBraceEndCleatModelRoleName").Value = value
           End Set
       End Property

       Public Property EavesBraceEndCleatOthers() As String
           Get
               Return CStr(Me("EavesBraceEndCleatOthers").Value)
           End Get
           Set(ByVal value As String)
               Me("EavesBraceEndCleatOthers").Value = value
           End Set
       End Property

       ''' <summary>
       ''' The DiagonalBraceEndCleat accessors mirror the EavesBraceEndCleat pair above and map onto
       ''' the last group of Hidden entries registered in SupplyProperties.
       ''' </summary>
       Public Property DiagonalBraceEndCleatMaterial() As String
           Get
               Return CStr(Me("DiagonalBraceEndCleatMaterial").Value)
           End Get
           Set(ByVal value As String)
               Me("DiagonalBraceEndCleatMaterial").Value = value
           End Set
       End Property

       Public Property DiagonalBraceEndCleatCoating() As String
           Get
               Return CStr(Me("DiagonalBraceEndCleatCoating").Value)
           End Get
           Set(ByVal value As String)
               Me("DiagonalBraceEndCleatCoating").Value = value
           End Set
       End Property

       Public Property DiagonalBraceEndCleatName() As String
           Get
               Return CStr(Me("DiagonalBraceEndCleatName").Value)
           End Get
           Set(ByVal value As String)
               Me("DiagonalBraceEndCleatName").Value = value
           End Set
       End Property

       Public Property DiagonalBraceEndCleatCommodity() As String
           Get
               Return CStr(Me("DiagonalBraceEndCleatCommodity").Value)
           End Get
           Set(ByVal value As String)
               Me("DiagonalBraceEndCleatCommodity").Value = value
           End Set
       End Property

       Public Property DiagonalBraceEndCleatModelRoleName() As String
           Get
               Return CStr(Me("DiagonalBraceEndCleatModelRoleName").Value)
           End Get
           Set(ByVal value As String)
               Me("DiagonalBraceEndCleatModelRoleName").Value = value
           End Set
       End Property

       Public Property DiagonalBraceEndCleatOthers() As String
           Get
               Return CStr(Me("DiagonalBraceEndCleatOthers").Value)
           End Get
           Set(ByVal value As String)
               Me("DiagonalBraceEndCleatOthers").Value = value
           End Set
       End Property

       Protected Overrides Sub SupplyProperties()
           ' The base registration runs first, so the entries below are added after the base set
           ' in JointProperties. Each entry starts from the default passed second, whose kind
           ' varies: 0.0 is a Double, 0 an Integer, "" a String, and True or False a Boolean.
           MyBase.SupplyProperties()
           ' This method is provided to suppy Joint Properties that are used by your
           ' SupplyObjectTypes, Query and CreateObjects methods of your Rule.
           With JointProperties

               ' The entries up to DiagonalBraceSetOutY use ePersistency.Saved. SettingOut5,
               ' MainStrutType, HaveTwoOptionsForRows, EavesBraceSettingOut4 and
               ' EavesBraceSettingOut5 pass False, False as the last two arguments, while the
               ' other Saved entries pass True, True.
               Call .Add("SettingOut5", 0.0, ePersistency.Saved, 7, Nothing, False, False)
               Call .Add("MainStrutType", "", ePersistency.Saved, 1, Nothing, False, False)
               Call .Add("HaveTwoOptionsForRows", 0, ePersistency.Saved, 1, Nothing, False, False)
               Call .Add("DecreaseNoOfStandardRows", 0, ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("SagbarTypeAdjacentToSRS", "", ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("RoofCladdingType", "", ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("CladdingFixing", "", ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("EavesBraceSystemType", "", ePersistency.Saved, 1, Nothing, True, True)
               ' EavesBraceSettingOut1 is the only setting-out value here with a nonzero default,
               ' 1000.0. Every other SettingOut entry starts at 0.0.
               Call .Add("EavesBraceSettingOut1", 1000.0, ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("EavesBraceSettingOut2", 0.0, ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("EavesBraceSettingOut3", 0.0, ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("EavesBraceSettingOut4", 0.0, ePersistency.Saved, 1, Nothing, False, False)
               Call .Add("EavesBraceSettingOut5", 0.0, ePersistency.Saved, 7, Nothing, False, False)
               Call .Add("EavesBraceCSKBolt", 0, ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("EavesBraceSiffener", False, ePersistency.Saved, 6, Nothing, True, True)
               Call .Add("EavesBraceType", "", ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("UnderPurlinCleatGap", 0.0, ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("EavesBraceTopType", "", ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("ShopAssemblyForUnderPurlinCleat", True, ePersistency.Saved, 8, Nothing, True, True)

               Call .Add("DiagonalBracePurlinLevels", "", ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("DiagonalBraceUseDesingRule", 0, ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("DiagonalBraceConnection", "", ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("DiagonalBraceSetOutX", 0.0, ePersistency.Saved, 1, Nothing, True, True)
               Call .Add("DiagonalBraceSetOutY", 0.0, ePersistency.Saved, 1, Nothing, True, True)
               ' From here to the end, every entry uses ePersistency.Hidden and passes True, False
               ' as the last two arguments.
               Call .Add("MinAngleOfDiagonalBrace", 0.0, ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("MaxAngleOfDiagonalBrace", 0.0, ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("LotOrPhase", "", ePersistency.Hidden, 1, Nothing, True, False)

               ' The PurlinTie, SRS, ThreadedRod, TubularStrut, EavesBrace and both DiagonalBrace
               ' groups each register the same seven strings: Material, Coating, Name, Commodity,
               ' ModelRoleName, Prefix and Others. CreateObjects builds role names from
               ' ThreadedRodModelRoleName and TubularStrutModelRoleName.
               Call .Add("PurlinTieMaterial", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("PurlinTieCoating", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("PurlinTieName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("PurlinTieCommodity", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("PurlinTieModelRoleName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("PurlinTiePrefix", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("PurlinTieOthers", "", ePersistency.Hidden, 1, Nothing, True, False)

               Call .Add("SRSMaterial", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSCoating", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSCommodity", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSModelRoleName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSPrefix", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSOthers", "", ePersistency.Hidden, 1, Nothing, True, False)

               Call .Add("ThreadedRodMaterial", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("ThreadedRodCoating", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("ThreadedRodName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("ThreadedRodCommodity", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("ThreadedRodModelRoleName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("ThreadedRodPrefix", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("ThreadedRodOthers", "", ePersistency.Hidden, 1, Nothing, True, False)

               Call .Add("TubularStrutMaterial", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("TubularStrutCoating", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("TubularStrutName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("TubularStrutCommodity", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("TubularStrutModelRoleName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("TubularStrutPrefix", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("TubularStrutOthers", "", ePersistency.Hidden, 1, Nothing, True, False)

               Call .Add("EavesBraceMaterial", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceCoating", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceCommodity", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceModelRoleName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBracePrefix", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceOthers", "", ePersistency.Hidden, 1, Nothing, True, False)

               ' The two diagonal brace groups differ only in the "(DB)" and "(DB2E)" suffix
               ' inside each name, so any lookup must include the suffix exactly as written.
               Call .Add("DiagonalBraceMaterial(DB)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceCoating(DB)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceName(DB)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceCommodity(DB)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceModelRoleName(DB)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBracePrefix(DB)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceOthers(DB)", "", ePersistency.Hidden, 1, Nothing, True, False)

               Call .Add("DiagonalBraceMaterial(DB2E)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceCoating(DB2E)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceName(DB2E)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceCommodity(DB2E)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceModelRoleName(DB2E)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBracePrefix(DB2E)", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceOthers(DB2E)", "", ePersistency.Hidden, 1, Nothing, True, False)

               ' The end cleat groups register six strings each and have no Prefix entry, unlike
               ' the component groups above.
               Call .Add("SRSEndCleatMaterial", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSEndCleatCoating", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSEndCleatName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSEndCleatCommodity", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSEndCleatModelRoleName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("SRSEndCleatOthers", "", ePersistency.Hidden, 1, Nothing, True, False)

               Call .Add("EavesBraceEndCleatMaterial", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceEndCleatCoating", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceEndCleatName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceEndCleatCommodity", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceEndCleatModelRoleName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("EavesBraceEndCleatOthers", "", ePersistency.Hidden, 1, Nothing, True, False)

               Call .Add("DiagonalBraceEndCleatMaterial", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceEndCleatCoating", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceEndCleatName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceEndCleatCommodity", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceEndCleatModelRoleName", "", ePersistency.Hidden, 1, Nothing, True, False)
               Call .Add("DiagonalBraceEndCleatOthers", "", ePersistency.Hidden, 1, Nothing, True, False)

           End With
       End Sub

       Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
           ' The name goes back through the ByRef argument, and the function returns True in every
           ' case.
           FeatureName = "HSColdRolledJoints"
           Return True
       End Function

       Public Overrides Sub Query(ByVal pAstUI As AstUI)
           ' Only the base Query runs, so this rule adds no validation or prompts of its own.
           MyBase.Query(pAstUI)
           ' This method is provided to validate any arguments that are returned from
           ' the dialog and to display any messages and prompts to the user.
           ' Any warnings and messages should be dislayed here as it is inappropriate
           ' to display them in the "CreateObjects" method.
       End Sub

       Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
           Try
               ' ApplicationPrompt is assigned before it is copied into Dialogs.MainTitle, so the
               ' title takes the value set on this line.
               ApplicationPrompt = 83813
               Dialogs.MainTitle = ApplicationPrompt

               Dialogs.FirstPageBitmap = 20950
               ' Cantilever joints get the cantilever page and nothing else from this branch.
               ' Other joints get the restraint system page, plus the eaves brace page only when
               ' IsEavesBeam or IsRidgeEavesBeam is set.
               If IsCantilever Then
                   Dialogs.Add(New UltraRoofCantileverPurlinRestraintSystemPage(), 83910)
               Else
                   Dialogs.Add(New UltraRoofRestraintSystemPage(), 83815)
                   If IsEavesBeam OrElse IsRidgeEavesBeam Then Dialogs.Add(New UltraRoofEavesBracePage(), 83814)
               End If

               ' The diagonal braces page is added on every path, after the branch-specific pages.
               Dialogs.Add(New UltraRoofDiagonalBracesPage(), 83936)

               ' The base GetUserPages runs only after this rule's pages are already in Dialogs.
               ' If any earlier line throws, this call is skipped.
               MyBase.GetUserPages(pagesRet, pPropSheetData)
           Catch ex As Exception
               ' The exception is shown in a message box and then swallowed, so page setup
               ' failures do not reach the caller.
               MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
           End Try
       End Sub

       Public Overrides Sub CreateObjects()
           Try
               ' The base creation step runs before anything this rule builds.
               MyBase.CreateObjects()

               ' SettingOut5 is reset to 0 on every run, whatever value the dialog held.
               SettingOut5 = 0

               ' Set up Standard Roles available here
               m_ThreadedRodRole = ConstructionHelpers.ConstructRole(ThreadedRodModelRoleName & "#3", eClassType.ctThreadedRod, False)
               ' The role just built is named from ThreadedRodModelRoleName with "#3" appended.
               ' The tubular strut and bolt roles below follow the same pattern with "#4" and
               ' "#1", and each role has its beam or bolt attributes enabled right after
               ' construction.
               EnableBeamAttributes(m_ThreadedRodRole)

               m_TubularStrutRole = ConstructionHelpers.ConstructRole(TubularStrutModelRoleName & "#4", eClassType.ctThreadedRod, False)
               EnableBeamAttributes(m_TubularStrutRole)

               m_TSBoltsRole = ConstructionHelpers.ConstructRole(BoltRoleName & "#1", eClassType.ctBolt, False)
               EnableBoltAttributes(m_TSBoltsRole)

               'Redim the Array for the Underpurlin bottom cleats
               ReDim m_SRSBottomCleats(NumberOfPurlins, 4 - 1)

               'Redim the Array for the Under purlin TOP cleats
               ReDim m_SRSTopCleats(NumberOfPurlins, 4 - 1)

               ' ReDim without Preserve discards earlier contents, so the cleat and bolt arrays
               ' start empty on each run. Upper bounds are inclusive, so (NumberOfPurlins, 4 - 1)
               ' gives NumberOfPurlins + 1 rows by four columns; for example, 5 purlins give 6 × 4
               ' = 24 slots. The strut fixing bolt array below is sized from Purlins.Count rather
               ' than NumberOfPurlins: four rows by Purlins.Count columns, with an empty second
               ' dimension when the count is 0. All of these arrays are sized before
               ' CreateUltraRoofObjects runs.
               ReDim m_TSEndBolts(NumberOfPurlins, 4 - 1)

               ' Bolts that fix the struts to the purlins
               ReDim m_StrutFixingBolts(3, Purlins.Count - 1)

               ' Create the Ultraroof objects (Cantilever, Eaves Beam, Ridge Beam, Ridge Eaves Beam)
               CreateUltraRoofObjects()

               'Set the Created Objects property to the objects created by this rule
               ThisJoint.CreatedObjects = ResultObjects

               ' Save all the data into the Model database
               ThisJoint.SaveData(Me)

               ' Displays are refreshed only after CreatedObjects has been set and SaveData has
               ' run, so a failure in either step skips the refresh.
               Call Dialogs.UpdateDisplays()
           Catch ex As System.Runtime.InteropServices.COMException
               ' Only COM errors carrying ErrorCode 999999 show their message; any other COM error
               ' goes straight to cancellation with no message. This branch sits before the
               ' general Exception branch so COM errors are handled here.
               If ex.ErrorCode = 999999 Then
                   MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
               End If
               ' The original exception is replaced by CancelRuleException, so callers see a
               ' cancelled rule rather than the underlying error.
               Throw New CancelRuleException
           Catch ex As Exception
               ' An empty message suppresses the box, but CancelRuleException is still thrown.
               If ex.Message <> "" Then
                   MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
               End If
               Throw New CancelRuleException
           End Try
       End Sub

End Class
