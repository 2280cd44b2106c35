' Holds the attribute wrappers and rule overrides for a side-rail anti-sag joint built on
' SideAntiSagBase2. Each typed property reads or writes one named entry through
' Me.Item(key).Value, so dialogs and creation code share one attribute store instead of separate
' fields. Query clears the eaves-brace hand flag before the base query runs. GetUserPages builds
' the property-sheet pages and then hands them to the base class. CreateObjects lets the base
' create its objects, then prepares the eaves brace cleats array, runs TalvedexCreateObjects, and
' publishes the cleats and the ResultObjects as the joint's created objects. After that it saves
' the data and refreshes the dialogs.
Imports ASBaseLibrary
Imports System.Runtime.InteropServices

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

#Region "Roles"
#End Region

#Region "Cleats"
#End Region

#Region "Access properties to attributes"
    ''' <summary>
    ''' Every wrapper below is a plain pass-through: the getter returns Item(key).Value and the
    ''' setter assigns it, with no validation, caching or defaulting. The key string, not the
    ''' property name, is what reaches the store, so a rename must keep the key unchanged or change
    ''' it wherever else that key is used.
    ''' </summary>
    Public Property RCRCoating() As String
        Get
            Return Me.Item("RCRCoating").Value
        End Get
        Set(ByVal value As String)
            Me.Item("RCRCoating").Value = value
        End Set
    End Property
    Public Property RCRName() As String
        Get
            Return Me.Item("RCRName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("RCRName").Value = value
        End Set
    End Property
    Public Property RCRCommodity() As String
        Get
            Return Me.Item("RCRCommodity").Value
        End Get
        Set(ByVal value As String)
            Me.Item("RCRCommodity").Value = value
        End Set
    End Property
    Public Property RCRPrefix() As String
        Get
            Return Me.Item("RCRPrefix").Value
        End Get
        Set(ByVal value As String)
            Me.Item("RCRPrefix").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The property name drops "Model", but the key keeps it ("RCRModelRoleName"), so searching for
    ''' the property name will not find the key.
    ''' </summary>
    Public Property RCRRoleName() As String
        Get
            Return Me.Item("RCRModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("RCRModelRoleName").Value = value
        End Set
    End Property
    Public Property RCROthers() As String
        Get
            Return Me.Item("RCROthers").Value
        End Get
        Set(ByVal value As String)
            Me.Item("RCROthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The material, coating, name, commodity, role-name and others attributes repeat for each part
    ''' group. Within a group, only the role-name key differs from the property name.
    ''' </summary>
    Public Property EavesStiffenerCleatMaterial() As String
        Get
            Return Me.Item("EavesStiffenerCleatMaterial").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesStiffenerCleatMaterial").Value = value
        End Set
    End Property
    Public Property EavesStiffenerCleatCoating() As String
        Get
            Return Me.Item("EavesStiffenerCleatCoating").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesStiffenerCleatCoating").Value = value
        End Set
    End Property
    Public Property EavesStiffenerCleatName() As String
        Get
            Return Me.Item("EavesStiffenerCleatName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesStiffenerCleatName").Value = value
        End Set
    End Property
    Public Property EavesStiffenerCleatCommodity() As String
        Get
            Return Me.Item("EavesStiffenerCleatCommodity").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesStiffenerCleatCommodity").Value = value
        End Set
    End Property
    ''' <summary>
    ''' As with the other role names, the stored key is "EavesStiffenerCleatModelRoleName", not the
    ''' property name.
    ''' </summary>
    Public Property EavesStiffenerCleatRoleName() As String
        Get
            Return Me.Item("EavesStiffenerCleatModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesStiffenerCleatModelRoleName").Value = value
        End Set
    End Property
    Public Property EavesStiffenerCleatOthers() As String
        Get
            Return Me.Item("EavesStiffenerCleatOthers").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesStiffenerCleatOthers").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatMaterial() As String
        Get
            Return Me.Item("EavesBraceCleatMaterial").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesBraceCleatMaterial").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatCoating() As String
        Get
            Return Me.Item("EavesBraceCleatCoating").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesBraceCleatCoating").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatName() As String
        Get
            Return Me.Item("EavesBraceCleatName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesBraceCleatName").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatCommodity() As String
        Get
            Return Me.Item("EavesBraceCleatCommodity").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesBraceCleatCommodity").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The key is "EavesBraceCleatModelRoleName"; the property name omits "Model".
    ''' </summary>
    Public Property EavesBraceCleatRoleName() As String
        Get
            Return Me.Item("EavesBraceCleatModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesBraceCleatModelRoleName").Value = value
        End Set
    End Property
    Public Property EavesBraceCleatOthers() As String
        Get
            Return Me.Item("EavesBraceCleatOthers").Value
        End Get
        Set(ByVal value As String)
            Me.Item("EavesBraceCleatOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The packing plate group has the same six string attributes as the cleat groups, with no
    ''' prefix entry.
    ''' </summary>
    Public Property PackingPlateMaterial() As String
        Get
            Return Me.Item("PackingPlateMaterial").Value
        End Get
        Set(ByVal value As String)
            Me.Item("PackingPlateMaterial").Value = value
        End Set
    End Property
    Public Property PackingPlateCoating() As String
        Get
            Return Me.Item("PackingPlateCoating").Value
        End Get
        Set(ByVal value As String)
            Me.Item("PackingPlateCoating").Value = value
        End Set
    End Property
    Public Property PackingPlateName() As String
        Get
            Return Me.Item("PackingPlateName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("PackingPlateName").Value = value
        End Set
    End Property
    Public Property PackingPlateCommodity() As String
        Get
            Return Me.Item("PackingPlateCommodity").Value
        End Get
        Set(ByVal value As String)
            Me.Item("PackingPlateCommodity").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The key is "PackingPlateModelRoleName", which differs from the property name.
    ''' </summary>
    Public Property PackingPlateRoleName() As String
        Get
            Return Me.Item("PackingPlateModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("PackingPlateModelRoleName").Value = value
        End Set
    End Property
    Public Property PackingPlateOthers() As String
        Get
            Return Me.Item("PackingPlateOthers").Value
        End Get
        Set(ByVal value As String)
            Me.Item("PackingPlateOthers").Value = value
        End Set
    End Property
    Public Property StrutEndCleatMaterial() As String
        Get
            Return Me.Item("StrutEndCleatMaterial").Value
        End Get
        Set(ByVal value As String)
            Me.Item("StrutEndCleatMaterial").Value = value
        End Set
    End Property
    Public Property StrutEndCleatCoating() As String
        Get
            Return Me.Item("StrutEndCleatCoating").Value
        End Get
        Set(ByVal value As String)
            Me.Item("StrutEndCleatCoating").Value = value
        End Set
    End Property
    Public Property StrutEndCleatName() As String
        Get
            Return Me.Item("StrutEndCleatName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("StrutEndCleatName").Value = value
        End Set
    End Property
    Public Property StrutEndCleatCommodity() As String
        Get
            Return Me.Item("StrutEndCleatCommodity").Value
        End Get
        Set(ByVal value As String)
            Me.Item("StrutEndCleatCommodity").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The key is "StrutEndCleatModelRoleName"; the property name omits "Model".
    ''' </summary>
    Public Property StrutEndCleatRoleName() As String
        Get
            Return Me.Item("StrutEndCleatModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("StrutEndCleatModelRoleName").Value = value
        End Set
    End Property
    Public Property StrutEndCleatOthers() As String
        Get
            Return Me.Item("StrutEndCleatOthers").Value
        End Get
        Set(ByVal value As String)
            Me.Item("StrutEndCleatOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Besides RCR, the diagonal brace group is the only one here with a Prefix attribute.
    ''' </summary>
    Public Property DiagonalBraceMaterial() As String
        Get
            Return Me.Item("DiagonalBraceMaterial").Value
        End Get
        Set(ByVal value As String)
            Me.Item("DiagonalBraceMaterial").Value = value
        End Set
    End Property
    Public Property DiagonalBraceCoating() As String
        Get
            Return Me.Item("DiagonalBraceCoating").Value
        End Get
        Set(ByVal value As String)
            Me.Item("DiagonalBraceCoating").Value = value
        End Set
    End Property
    Public Property DiagonalBraceName() As String
        Get
            Return Me.Item("DiagonalBraceName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("DiagonalBraceName").Value = value
        End Set
    End Property
    Public Property DiagonalBraceCommodity() As String
        Get
            Return Me.Item("DiagonalBraceCommodity").Value
        End Get
        Set(ByVal value As String)
            Me.Item("DiagonalBraceCommodity").Value = value
        End Set
    End Property
    Public Property DiagonalBracePrefix() As String
        Get
            Return Me.Item("DiagonalBracePrefix").Value
        End Get
        Set(ByVal value As String)
            Me.Item("DiagonalBracePrefix").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The key is "DiagonalBraceModelRoleName", not the property name.
    ''' </summary>
    Public Property DiagonalBraceRoleName() As String
        Get
            Return Me.Item("DiagonalBraceModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("DiagonalBraceModelRoleName").Value = value
        End Set
    End Property
    Public Property DiagonalBraceOthers() As String
        Get
            Return Me.Item("DiagonalBraceOthers").Value
        End Get
        Set(ByVal value As String)
            Me.Item("DiagonalBraceOthers").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The bolt attributes have no name or commodity entries. Type, grade, assembly and coating are
    ''' each stored as a string.
    ''' </summary>
    Public Property BoltsType() As String
        Get
            Return Me.Item("BoltsType").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsType").Value = value
        End Set
    End Property
    Public Property BoltsGrade() As String
        Get
            Return Me.Item("BoltsGrade").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsGrade").Value = value
        End Set
    End Property
    Public Property BoltsAssembly() As String
        Get
            Return Me.Item("BoltsAssembly").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsAssembly").Value = value
        End Set
    End Property
    Public Property BoltsCoating() As String
        Get
            Return Me.Item("BoltsCoating").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsCoating").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Here the property name and key match. TalvedexCreateAllRoles appends "#1" to this value to
    ''' build the fastener role name.
    ''' </summary>
    Public Property BoltsModelRoleName() As String
        Get
            Return Me.Item("BoltsModelRoleName").Value
        End Get
        Set(ByVal value As String)
            Me.Item("BoltsModelRoleName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The weld attributes mix Integer and Double properties. Each getter returns the stored value
    ''' through Visual Basic's implicit conversion to the declared type, so a stored value that
    ''' cannot convert fails when it is read.
    ''' </summary>
    Public Property UpperWeldType() As Integer
        Get
            Return Me.Item("UpperWeldType").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("UpperWeldType").Value = value
        End Set
    End Property
    Public Property UpperWeldSurfaceShape() As Integer
        Get
            Return Me.Item("UpperWeldSurfaceShape").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("UpperWeldSurfaceShape").Value = value
        End Set
    End Property
    Public Property UpperWeldPreparation() As Integer
        Get
            Return Me.Item("UpperWeldPreparation").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("UpperWeldPreparation").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The weld size is held as a Double, so fractional sizes survive a round trip through the
    ''' store.
    ''' </summary>
    Public Property UpperWeldSize() As Double
        Get
            Return Me.Item("UpperWeldSize").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("UpperWeldSize").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The lower weld has the same four attributes as the upper weld, plus a separate distance from
    ''' the upper weld.
    ''' </summary>
    Public Property LowerWeldType() As Integer
        Get
            Return Me.Item("LowerWeldType").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("LowerWeldType").Value = value
        End Set
    End Property
    Public Property LowerWeldSurfaceShape() As Integer
        Get
            Return Me.Item("LowerWeldSurfaceShape").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("LowerWeldSurfaceShape").Value = value
        End Set
    End Property
    Public Property LowerWeldPreparation() As Integer
        Get
            Return Me.Item("LowerWeldPreparation").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("LowerWeldPreparation").Value = value
        End Set
    End Property
    Public Property LowerWeldSize() As Double
        Get
            Return Me.Item("LowerWeldSize").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("LowerWeldSize").Value = value
        End Set
    End Property
    ''' <summary>
    ''' This distance has its own attribute, independent of both weld sizes. Nothing here relates it
    ''' to them or checks it against them.
    ''' </summary>
    Public Property LowerWeldDistanceFromUpper() As Double
        Get
            Return Me.Item("LowerWeldDistanceFromUpper").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("LowerWeldDistanceFromUpper").Value = value
        End Set
    End Property
    ''' <summary>
    ''' WeldLocation is the only weld attribute stored as a string.
    ''' </summary>
    Public Property WeldLocation() As String
        Get
            Return Me.Item("WeldLocation").Value
        End Get
        Set(ByVal value As String)
            Me.Item("WeldLocation").Value = value
        End Set
    End Property
    Public Property WeldSingleLength() As Double
        Get
            Return Me.Item("WeldSingleLength").Value
        End Get
        Set(ByVal value As Double)
            Me.Item("WeldSingleLength").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The continuous-weld setting is held as an Integer rather than a Boolean, so code that tests
    ''' it must compare numbers.
    ''' </summary>
    Public Property WeldContinuous() As Integer
        Get
            Return Me.Item("WeldContinuous").Value
        End Get
        Set(ByVal value As Integer)
            Me.Item("WeldContinuous").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The weld text is stored as free string data alongside the numeric weld settings.
    ''' </summary>
    Public Property WeldText() As String
        Get
            Return Me.Item("WeldText").Value
        End Get
        Set(ByVal value As String)
            Me.Item("WeldText").Value = value
        End Set
    End Property
#End Region

#Region "Overloaded Properties"
    ''' <summary>
    ''' The hand flag is forced to False on every query before the base query runs, so the base
    ''' never sees a value left over from an earlier query.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        EavesBraceCleatChangeHand = False
        MyBase.Query(pAstUI)
    End Sub
#End Region

#Region "Used methods"
    ''' <summary>
    ''' The order of the Dialogs.Add calls fixes the page order on the property sheet. Any exception
    ''' is shown in a message box and swallowed, so a failure before the last step skips
    ''' MyBase.GetUserPages and the caller gets no error.
    ''' </summary>
    Public Overrides Sub GetUserPages( _
        ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, _
        ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            ' The prompt number is stored in ApplicationPrompt first, then copied to
            ' Dialogs.MainTitle so both carry the same value.
            ApplicationPrompt = 83966
            Dialogs.MainTitle = ApplicationPrompt
            Dialogs.FirstPageBitmap = 21031
            Dialogs.Add(New TalvedexSideRestraintSystemPage(), 83815)
            Dialogs.Add(New TalvedexSideVerticalRailsPage(), 83961)
            ' The eaves hanger page appears only for an eaves beam. With IsEavesBeam true the
            ' sheet has four pages; otherwise it has three: restraint system, vertical rails and
            ' diagonal braces.
            If IsEavesBeam Then
                Dialogs.Add(New TalvedexSideEavesHangerPage(), 83947)
            End If
            Dialogs.Add(New TalvedexSideDiagonalBracesPage(), 83936)
            ' The base call comes after the pages are added, so it receives the full Dialogs list
            ' built above.
            MyBase.GetUserPages(pagesRet, pPropSheetData)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub
    ''' <summary>
    ''' The feature name is fixed and the function always returns True, whatever the joint's state.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function

    ''' <summary>
    ''' The order of steps here matters: base objects first, then a fresh cleats array, then
    ''' TalvedexCreateObjects, then publishing, saving and display refresh. Publishing reads
    ''' m_EavesBraceCleats and ResultObjects, so both must be filled before that loop runs.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        Try
            'Let the parent create all objects.
            MyBase.CreateObjects()

            'Create the eaves brace cleats array.
            m_EavesBraceCleats = ThisJoint.CreateObjectsArray()

            ' This runs after m_EavesBraceCleats has been assigned a new empty array and before
            ' the array is read below, so anything added to it here is published.
            TalvedexCreateObjects()

            'Set the created objects as results of the rule.
            Dim createdObjects As AstSTEELAUTOMATIONLib.AstObjectsArr = _
                ThisJoint.CreateObjectsArray()
            ' The created list puts cleats first and ResultObjects after them. With 2 cleats and 3
            ' result objects, createdObjects holds 5 entries: indices 0–1 are cleats and 2–4 are
            ' results.
            Dim i As Integer

            ' With an empty array, Count - 1 is -1, so the loop body never runs and nothing is
            ' added.
            For i = 0 To m_EavesBraceCleats.Count - 1
                createdObjects.Add(m_EavesBraceCleats(i))
            Next
            For i = 0 To ResultObjects.Count - 1
                createdObjects.Add(ResultObjects(i))
            Next
            ' Assigning the whole array replaces the joint's created-object list rather than
            ' appending to it.
            ThisJoint.CreatedObjects = createdObjects

            'Save data.
            ThisJoint.SaveData(Me)

            'Update displays.
            Dialogs.UpdateDisplays()

            ' Driven construction is updated only on the rule's first run; later runs end after
            ' saving and refreshing the displays.
            If Status.IsFirstRun Then
                ThisJoint.UpdateDrivenConstruction()
            End If
        Catch ex As COMException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            Throw ex
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            Throw New CancelRuleException
        End Try
    End Sub

#End Region

#Region "Talvedex created methods"

#Region "Create all roles"
    ''' <summary>
    ''' Two roles are built here: a fastener role and a weld role, stored in m_BoltsRole and
    ''' m_WeldsRole for later use.
    ''' </summary>
    Private Sub TalvedexCreateAllRoles()
        'Create the role for bolts to lower rests.
        m_BoltsRole = ConstructionHelpers.ConstructRole( _
            BoltsModelRoleName & "#1", _
            AstSTEELAUTOMATIONLib.eClassType.eFastenerRole, _
            False)

        ' The shared helper on RoofAntiSagBase1 sets up bolt attributes on the new role, so the
        ' side and roof variants configure bolts the same way.
        RoofAntiSagBase1.EnableBoltAttributes(m_BoltsRole)

        'Create the role for welds for lower rests.
        m_WeldsRole = ConstructionHelpers.ConstructRole( _
            "Weld#11", _
            AstSTEELAUTOMATIONLib.eClassType.eWeldRole, _
            False)
        ' Both backoff attributes and the radius attribute are set to 1 directly on the role,
        ' after ConstructRole returns.
        With m_WeldsRole
            .Attribute(AstSTEELAUTOMATIONLib.eAttributeCodes.EndBackoff_ATTR) = 1
            .Attribute(AstSTEELAUTOMATIONLib.eAttributeCodes.BeginBackoff_ATTR) = 1
            .Attribute(AstSTEELAUTOMATIONLib.eAttributeCodes.Radius_ATTR) = 1
        End With
    End Sub
#End Region

#End Region

End Class 'TalvedexSideRailAntiSag
