Imports d = DSCGEOMCOMLib
Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Base of the cold-rolled roof restraint rules (struts, sag bars, diagonal and eaves braces between
''' the purlins of one roof bay). Query selects the bay: the two rafters (the second may be left out
''' for a cantilever), the purlins, and the optional eaves beam, ridge eaves beam and eaves brace
''' cleats. CreateObjects sorts the purlins from the eaves to the ridge, builds the roof system and
''' reads the accessories data of the purlin standard; the derived rules then create the restraints.
''' The roof system: y up the slope, z the roof normal pointing up, x = y × z along the purlins; the
''' rafters are ordered so that the second lies on the positive x side of the first, on whose centre
''' line the origin lies, under the lowest purlin (on a cantilever reaching to -x: at the reach's tip).
''' </summary>
Public MustInherit Class RoofAntiSagBase1
    Inherits ColdRolledRoofRuleBase

#Region "Prompts and keys"
    Private Const PROMPT_FIRST_RAFTER As Integer = 83036
    Private Const PROMPT_SECOND_RAFTER As Integer = 83037
    Private Const PROMPT_PURLINS As Integer = 83038
    Private Const PROMPT_EAVES_BEAM As Integer = 83039
    Private Const PROMPT_RIDGE_EAVES_BEAM As Integer = 83040
    Private Const PROMPT_LOWER_CLEATS As Integer = 83041
    Private Const PROMPT_UPPER_CLEATS As Integer = 83042

    Private Const P_NUMBER_OF_RAFTERS As String = "NumberOfRafters"
    Private Const P_NUMBER_OF_PURLINS As String = "NumberOfPurlins"
    Private Const P_NUMBER_OF_EAVES_BEAMS As String = "NumberOfEavesBeams"
    Private Const P_NUMBER_OF_RIDGE_BEAMS As String = "NumberOfRidgeEavesBeams"
    Private Const P_NUMBER_OF_LOWER_CLEATS As String = "NumberOfLowerEbCleats"
    Private Const P_NUMBER_OF_UPPER_CLEATS As String = "NumberOfUpperEbCleats"
#End Region

#Region "Fields the derived rules fill"
    Protected m_PurlinCount As Integer
    Protected m_IsDiagonalBrace(,) As Boolean
    Protected m_StrutFixingBolts(,) As a.Bolt
    Protected m_DBStrutData As New ColdRolledStrut
    Protected m_AdjDbStrutData As New ColdRolledStrut
    Protected m_DiagonalBrace As New DiagonalBrace
    Protected m_EavesBrace As New EavesBrace
    Protected m_RidgeEaves As New EavesBrace
    ''' <summary>
    ''' The sections accepted as eaves brace cleats; the derived constructors set them.
    ''' </summary>
    Protected m_EavesBraceCleats() As String = New String() {}

    Protected m_StrutRole As a.Role
    Protected m_StrutBoltsRole As a.Role
    Protected m_StrutEndCleatRole As a.Role
    Protected m_SagBarRole As a.Role
    Protected m_EavesBraceRole As a.Role
    Protected m_EavesBraceCleatRole As a.Role
    Protected m_EavesBraceBW1Role As a.Role
    Protected m_EavesBraceBolts1Role As a.Role
    Protected m_EavesBraceBolts2Role As a.Role
    Protected m_EavesBoltsRole As a.Role
    Protected m_EavesStiffBoltsRole As a.Role
    Protected m_EavesStiffenerCleatRole As a.Role
    Protected m_FBCleatRole As a.Role
    Protected m_DiagonalBraceStadardRole As a.Role
    Protected m_DiagonalBraceHeavyRole As a.Role
    Protected m_DiagonalBraceBoltsRole As a.Role
#End Region

#Region "What the base found"
    Private m_IsLowerEavesStiffenerSelectionRequired As Boolean = False
    Private m_IsUpperEavesStiffenerSelectionRequired As Boolean = False
    Private m_IsCantileverRoofConditionTobeChange As Boolean = True
    Private m_LowerHotRolledEavesIsValid As Boolean = False
    Private m_UserDefinedControlInBase As Boolean = True
    Private m_IsEbCleatsRowsApplyToRoof As Boolean = True

    Private m_Purlins As a.AstObjectsArr
    Private m_LowerEavesBraceCleats As a.AstObjectsArr
    Private m_UpperEavesBraceCleats As a.AstObjectsArr
    Private m_Rafter1 As a.StraightBeam
    Private m_Rafter2 As a.StraightBeam
    Private m_EavesBeam As a.StraightBeam
    Private m_RidgeEavesBeam As a.StraightBeam
    Private m_IsBottomEavesHotRolled As Boolean
    Private m_IsRidgeHotRolled As Boolean
    Private m_SystemCS As d.CS3d
    Private m_RoofSlope As Double
    Private m_RoofBaySpan As Double
    Private m_PurlinData As New ColdRolledSectionData
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Settings of the derived constructors"
    ''' <summary>
    ''' Query asks for the eaves brace cleats on the eaves beam.
    ''' </summary>
    Public Property IsLowerEavesStiffenerSelectionRequired() As Boolean
        Get
            Return m_IsLowerEavesStiffenerSelectionRequired
        End Get
        Set(ByVal Value As Boolean)
            m_IsLowerEavesStiffenerSelectionRequired = Value
        End Set
    End Property

    ''' <summary>
    ''' Query asks for the eaves brace cleats on the ridge eaves beam.
    ''' </summary>
    Public Property IsUpperEavesStiffenerSelectionRequired() As Boolean
        Get
            Return m_IsUpperEavesStiffenerSelectionRequired
        End Get
        Set(ByVal Value As Boolean)
            m_IsUpperEavesStiffenerSelectionRequired = Value
        End Set
    End Property

    ''' <summary>
    ''' A cantilever bay sets RoofCondition to "Cantilever".
    ''' </summary>
    Public Property IsCantileverRoofConditionTobeChange() As Boolean
        Get
            Return m_IsCantileverRoofConditionTobeChange
        End Get
        Set(ByVal Value As Boolean)
            m_IsCantileverRoofConditionTobeChange = Value
        End Set
    End Property

    ''' <summary>
    ''' A hot-rolled eaves beam is accepted; otherwise the eaves beam must be a cold-rolled eaves
    ''' section of the manufacturer.
    ''' </summary>
    Public Property LowerHotRolledEavesIsValid() As Boolean
        Get
            Return m_LowerHotRolledEavesIsValid
        End Get
        Set(ByVal Value As Boolean)
            m_LowerHotRolledEavesIsValid = Value
        End Set
    End Property

    ''' <summary>
    ''' The base sets the setting-outs of the mid-span and third-span systems from the bay span.
    ''' </summary>
    Public Property UserDefinedControlInBase() As Boolean
        Get
            Return m_UserDefinedControlInBase
        End Get
        Set(ByVal Value As Boolean)
            m_UserDefinedControlInBase = Value
        End Set
    End Property

    ''' <summary>
    ''' The number of rows follows the eaves brace cleats when some were selected.
    ''' </summary>
    Public Property IsEbCleatsRowsApplyToRoof() As Boolean
        Get
            Return m_IsEbCleatsRowsApplyToRoof
        End Get
        Set(ByVal Value As Boolean)
            m_IsEbCleatsRowsApplyToRoof = Value
        End Set
    End Property
#End Region

#Region "Properties"
    ''' <summary>
    ''' Registers the keys of every roof restraint rule; the derived constructors call it.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()
        With JointProperties
            .Add("RoofSystemType", "Standard", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("RoofCondition", "Standard", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("CantileverPosition", "Right", ePersistency.Persistent, 1, Nothing, True, True)
            .Add("CantileverOffset", 0.0, ePersistency.Persistent, 1, New NonNegativeValidation, True, True)
            .Add("IsCantileverLeftStub", False, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("IsCantileverRightStub", False, ePersistency.Persistent, 1, Nothing, True, False)
            .Add("NumberOfRows", 1, ePersistency.Persistent, 1, New NonNegativeValidation, True, False)
            ' What Query selected, so that CreateObjects can tell the inputs apart after a reload.
            .Add(P_NUMBER_OF_RAFTERS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_PURLINS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_EAVES_BEAMS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_RIDGE_BEAMS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_LOWER_CLEATS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            .Add(P_NUMBER_OF_UPPER_CLEATS, 0, ePersistency.Persistent, 1, Nothing, False, False)
            ' The purlin's profile key selects the row of the template table.
            .Add("Purlin", "", ePersistency.Persistent, 1, Nothing, False, True, eTemplateMatching.Table)
        End With
    End Sub

    ''' <summary>
    ''' "Standard", "MidSpan", "ThirdSpan" or "UserDefined".
    ''' </summary>
    Public Property RoofSystemType() As String
        Get
            Return CStr(Me("RoofSystemType").Value)
        End Get
        Set(ByVal Value As String)
            Me("RoofSystemType").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' "Standard", "Tiled", "MonoPitch" or "Cantilever".
    ''' </summary>
    Public Property RoofCondition() As String
        Get
            Return CStr(Me("RoofCondition").Value)
        End Get
        Set(ByVal Value As String)
            Me("RoofCondition").Value = Value
        End Set
    End Property

    Public Property CantileverPosition() As String
        Get
            Return CStr(Me("CantileverPosition").Value)
        End Get
        Set(ByVal Value As String)
            Me("CantileverPosition").Value = Value
        End Set
    End Property

    Public Property CantileverOffset() As Double
        Get
            Return CDbl(Me("CantileverOffset").Value)
        End Get
        Set(ByVal Value As Double)
            Me("CantileverOffset").Value = Value
        End Set
    End Property

    Public Property IsCantileverLeftStub() As Boolean
        Get
            Return CBool(Me("IsCantileverLeftStub").Value)
        End Get
        Set(ByVal Value As Boolean)
            Me("IsCantileverLeftStub").Value = Value
        End Set
    End Property

    Public Property IsCantileverRightStub() As Boolean
        Get
            Return CBool(Me("IsCantileverRightStub").Value)
        End Get
        Set(ByVal Value As Boolean)
            Me("IsCantileverRightStub").Value = Value
        End Set
    End Property

    Public Property NumberOfRows() As Integer
        Get
            Return CInt(Me("NumberOfRows").Value)
        End Get
        Set(ByVal Value As Integer)
            Me("NumberOfRows").Value = Value
        End Set
    End Property

#End Region

#Region "The roof found by CreateObjects"
    ''' <summary>
    ''' The purlins from the eaves (0) to the ridge.
    ''' </summary>
    Public ReadOnly Property Purlins() As a.AstObjectsArr
        Get
            Return m_Purlins
        End Get
    End Property

    Public ReadOnly Property NumberOfPurlins() As Integer
        Get
            Return CInt(Me(P_NUMBER_OF_PURLINS).Value)
        End Get
    End Property

    Public ReadOnly Property Rafter1() As a.StraightBeam
        Get
            Return m_Rafter1
        End Get
    End Property

    ''' <summary>
    ''' The second rafter; the first again on a cantilever.
    ''' </summary>
    Public ReadOnly Property Rafter2() As a.StraightBeam
        Get
            Return m_Rafter2
        End Get
    End Property

    Public ReadOnly Property IsCantilever() As Boolean
        Get
            Return CInt(Me(P_NUMBER_OF_RAFTERS).Value) = 1
        End Get
    End Property

    Public ReadOnly Property EavesBeam() As a.StraightBeam
        Get
            Return m_EavesBeam
        End Get
    End Property

    Public ReadOnly Property IsEavesBeam() As Boolean
        Get
            Return CInt(Me(P_NUMBER_OF_EAVES_BEAMS).Value) > 0
        End Get
    End Property

    Public ReadOnly Property RidgeEavesBeam() As a.StraightBeam
        Get
            Return m_RidgeEavesBeam
        End Get
    End Property

    Public ReadOnly Property IsRidgeEavesBeam() As Boolean
        Get
            Return CInt(Me(P_NUMBER_OF_RIDGE_BEAMS).Value) > 0
        End Get
    End Property

    ''' <summary>
    ''' The eaves beam is a hot-rolled section (no cold-rolled eaves section of the manufacturer).
    ''' </summary>
    Public ReadOnly Property IsBottomEavesHotRolled() As Boolean
        Get
            Return m_IsBottomEavesHotRolled
        End Get
    End Property

    Public ReadOnly Property IsRidgeHotRolled() As Boolean
        Get
            Return m_IsRidgeHotRolled
        End Get
    End Property

    ''' <summary>
    ''' The eaves brace cleats on the eaves beam, in the order of the roof system's x.
    ''' </summary>
    Public ReadOnly Property LowerEavesBraceCleats() As a.AstObjectsArr
        Get
            Return m_LowerEavesBraceCleats
        End Get
    End Property

    Public ReadOnly Property UpperEavesBraceCleats() As a.AstObjectsArr
        Get
            Return m_UpperEavesBraceCleats
        End Get
    End Property

    Public ReadOnly Property NumberOfLowerEbCleats() As Integer
        Get
            Return CInt(Me(P_NUMBER_OF_LOWER_CLEATS).Value)
        End Get
    End Property

    Public ReadOnly Property NumberOfUpperEbCleats() As Integer
        Get
            Return CInt(Me(P_NUMBER_OF_UPPER_CLEATS).Value)
        End Get
    End Property

    Public ReadOnly Property SystemCS() As d.CS3d
        Get
            Return m_SystemCS
        End Get
    End Property

    ''' <summary>
    ''' The pitch of the roof in degrees.
    ''' </summary>
    Public Property RoofSlope() As Double
        Get
            Return m_RoofSlope
        End Get
        Set(ByVal Value As Double)
            m_RoofSlope = Value
        End Set
    End Property

    ''' <summary>
    ''' The distance between the two rafters; on a cantilever the farthest reach of the purlins beyond
    ''' the rafter.
    ''' </summary>
    Public Property RoofBaySpan() As Double
        Get
            Return m_RoofBaySpan
        End Get
        Set(ByVal Value As Double)
            m_RoofBaySpan = Value
        End Set
    End Property

    Public ReadOnly Property PurlinData() As ColdRolledSectionData
        Get
            Return m_PurlinData
        End Get
    End Property
#End Region

#Region "Host calls"
    ''' <summary>
    ''' Selects the bay: first rafter, second rafter (Escape: a cantilever), the purlins, then the
    ''' eaves beam and the ridge eaves beam (Escape: none) and, where the rule asks for them, the
    ''' eaves brace cleats on each (only the accepted cleat sections count). The inputs are kept in
    ''' that order with their counts, and the template row of the purlin section gives the inputs.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As a.AstUI)
        MyBase.Query(pAstUI)
        Dim Inputs As a.AstObjectsArr = ThisJoint.CreateObjectsArray()
        Dim Picked As Object = Nothing
        GeneralHelpers.SelectSingleObject(pAstUI, a.eClassType.kStraightBeamObject, Picked, PROMPT_FIRST_RAFTER, False)
        Inputs.Add(Picked)
        Dim Rafters As Integer = 1
        If SelectOptional(pAstUI, PROMPT_SECOND_RAFTER, Picked) Then
            Inputs.Add(Picked)
            Rafters = 2
        End If
        Dim Selected As a.AstObjectsArr = Nothing
        GeneralHelpers.SelectMultipleObjects(pAstUI, a.eClassType.kStraightBeamObject, Selected, PROMPT_PURLINS, False)
        For Each Purlin As Object In Selected
            Inputs.Add(Purlin)
        Next
        Dim EavesBeams As Integer = 0
        Dim LowerCleats As Integer = 0
        If SelectOptional(pAstUI, PROMPT_EAVES_BEAM, Picked) Then
            Inputs.Add(Picked)
            EavesBeams = 1
            If IsLowerEavesStiffenerSelectionRequired Then LowerCleats = SelectCleats(pAstUI, PROMPT_LOWER_CLEATS, Inputs)
        End If
        Dim RidgeBeams As Integer = 0
        Dim UpperCleats As Integer = 0
        If SelectOptional(pAstUI, PROMPT_RIDGE_EAVES_BEAM, Picked) Then
            Inputs.Add(Picked)
            RidgeBeams = 1
            If IsUpperEavesStiffenerSelectionRequired Then UpperCleats = SelectCleats(pAstUI, PROMPT_UPPER_CLEATS, Inputs)
        End If
        ThisJoint.InputObjects = Inputs
        Me(P_NUMBER_OF_RAFTERS).Value = Rafters
        Me(P_NUMBER_OF_PURLINS).Value = Selected.Count
        Me(P_NUMBER_OF_EAVES_BEAMS).Value = EavesBeams
        Me(P_NUMBER_OF_RIDGE_BEAMS).Value = RidgeBeams
        Me(P_NUMBER_OF_LOWER_CLEATS).Value = LowerCleats
        Me(P_NUMBER_OF_UPPER_CLEATS).Value = UpperCleats
        Me("Purlin").Value = CType(Selected(0), a.IBeam).getProfType().getKey()
        CheckTemplateTable()
        If Rafters = 1 AndAlso IsCantileverRoofConditionTobeChange Then RoofCondition = "Cantilever"
    End Sub

    ''' <summary>
    ''' Splits the inputs, checks the sections against the manufacturer's accessories, sorts the
    ''' purlins and builds the roof system, the slope and the bay span. The derived rules create the
    ''' restraints after this call.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        MyBase.CreateObjects()
        ' The bolt roles the derived rules create their bolts with.
        m_StrutBoltsRole = ConstructionHelpers.ConstructRole(BoltRoleName & "#1", a.eClassType.kBolt, False)
        m_EavesBoltsRole = ConstructionHelpers.ConstructRole(BoltRoleName & "#2", a.eClassType.kBolt, False)
        m_EavesStiffBoltsRole = ConstructionHelpers.ConstructRole(BoltRoleName & "#3", a.eClassType.kBolt, False)
        m_EavesBraceBolts1Role = ConstructionHelpers.ConstructRole(BoltRoleName & "#4", a.eClassType.kBolt, False)
        m_EavesBraceBolts2Role = ConstructionHelpers.ConstructRole(BoltRoleName & "#5", a.eClassType.kBolt, False)
        m_DiagonalBraceBoltsRole = ConstructionHelpers.ConstructRole(BoltRoleName & "#6", a.eClassType.kBolt, False)
        ' The bolt that fixes a strut at each row and purlin (a purlin's bolt is shared by its struts).
        ReDim m_StrutFixingBolts(4, NumberOfPurlins)
        Dim Inputs As a.AstObjectsArr = ThisJoint.InputObjects
        Dim Index As Integer = 0
        m_Rafter1 = Inputs(Index) : Index += 1
        If IsCantilever Then
            m_Rafter2 = m_Rafter1
        Else
            m_Rafter2 = Inputs(Index) : Index += 1
        End If
        Dim Selected As New List(Of a.StraightBeam)
        For Count As Integer = 1 To NumberOfPurlins
            Selected.Add(Inputs(Index)) : Index += 1
        Next
        m_EavesBeam = Nothing
        m_LowerEavesBraceCleats = ThisJoint.CreateObjectsArray()
        If IsEavesBeam Then
            m_EavesBeam = Inputs(Index) : Index += 1
            Index = TakeCleats(Inputs, Index, NumberOfLowerEbCleats, m_LowerEavesBraceCleats)
        End If
        m_RidgeEavesBeam = Nothing
        m_UpperEavesBraceCleats = ThisJoint.CreateObjectsArray()
        If IsRidgeEavesBeam Then
            m_RidgeEavesBeam = Inputs(Index) : Index += 1
            Index = TakeCleats(Inputs, Index, NumberOfUpperEbCleats, m_UpperEavesBraceCleats)
        End If

        m_PurlinData = ReferenceSectionData(Selected, 11)

        SetupRoofSystem(Selected)
        m_Purlins = SideAntiSagBase2.SortedBy(Selected, m_SystemCS, 1)
        m_LowerEavesBraceCleats = SideAntiSagBase2.SortedBy(m_LowerEavesBraceCleats, m_SystemCS, 0)
        m_UpperEavesBraceCleats = SideAntiSagBase2.SortedBy(m_UpperEavesBraceCleats, m_SystemCS, 0)

        m_IsBottomEavesHotRolled = IsEavesBeam AndAlso Not ReadEavesData(m_EavesBeam, m_EavesBrace)
        If m_IsBottomEavesHotRolled AndAlso Not LowerHotRolledEavesIsValid Then
            Throw New CancelRuleException("The eaves beam must be a cold-rolled eaves section of " & ManufacturerName & ".")
        End If
        m_IsRidgeHotRolled = IsRidgeEavesBeam AndAlso Not ReadEavesData(m_RidgeEavesBeam, m_RidgeEaves)

        If UserDefinedControlInBase Then SetStandardSettingOuts(RoofSystemType, RoofBaySpan)
        If IsEbCleatsRowsApplyToRoof AndAlso Math.Max(NumberOfLowerEbCleats, NumberOfUpperEbCleats) > 0 Then
            NumberOfRows = Math.Max(NumberOfLowerEbCleats, NumberOfUpperEbCleats)
        End If
    End Sub
#End Region

#Region "Selection and set-up"
    ''' <summary>
    ''' A pick the user may leave out with Escape; False when he did.
    ''' </summary>
    Friend Shared Function SelectOptional(ByVal pAstUI As a.AstUI, ByVal PromptId As Integer, ByRef Picked As Object) As Boolean
        Try
            GeneralHelpers.SelectSingleObject(pAstUI, a.eClassType.kStraightBeamObject, Picked, PromptId, False)
            Return True
        Catch ex As System.Runtime.InteropServices.COMException When ex.ErrorCode = ASErrorCodes.InputAbortCode OrElse ex.ErrorCode = ASErrorCodes.SelectionCancelCode
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds the picked cleats of an accepted section to the inputs and gives their number; Escape
    ''' picks none.
    ''' </summary>
    Private Function SelectCleats(ByVal pAstUI As a.AstUI, ByVal PromptId As Integer, ByVal Inputs As a.AstObjectsArr) As Integer
        Dim Cleats As a.AstObjectsArr = Nothing
        Try
            GeneralHelpers.SelectMultipleObjects(pAstUI, a.eClassType.kStraightBeamObject, Cleats, PromptId, False)
        Catch ex As System.Runtime.InteropServices.COMException When ex.ErrorCode = ASErrorCodes.InputAbortCode OrElse ex.ErrorCode = ASErrorCodes.SelectionCancelCode
            Return 0
        End Try
        Dim Count As Integer = 0
        For Each Cleat As a.IBeam In Cleats
            If Array.IndexOf(m_EavesBraceCleats, Cleat.getProfType().getSectionName()) >= 0 Then
                Inputs.Add(Cleat)
                Count += 1
            End If
        Next
        Return Count
    End Function

    Private Function TakeCleats(ByVal Inputs As a.AstObjectsArr, ByVal Index As Integer, ByVal Count As Integer, ByVal Cleats As a.AstObjectsArr) As Integer
        For Taken As Integer = 1 To Count
            Cleats.Add(Inputs(Index))
            Index += 1
        Next
        Return Index
    End Function

    ''' <summary>
    ''' Fills the eaves brace with the data of a cold-rolled eaves beam; False for a hot-rolled one.
    ''' </summary>
    Private Function ReadEavesData(ByVal Beam As a.StraightBeam, ByVal Brace As EavesBrace) As Boolean
        Try
            Brace.SetBeamData(ColdRolledSectionData.Read(Beam, ManufacturerName, 12))
            Return True
        Catch ex As CancelRuleException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds SystemCS, RoofSlope and RoofBaySpan, and orders the rafters so that the second lies on
    ''' the positive x side of the first.
    ''' </summary>
    Private Sub SetupRoofSystem(ByVal Selected As List(Of a.StraightBeam))
        Dim XAxis As d.Vector3d = ConstructionHelpers.ConstructVector3d(Selected(0).getSysCSStart().XAxis)
        XAxis.Normalize()
        ' Up the slope: the rafter's direction without its part along the purlins.
        Dim YAxis As d.Vector3d = ConstructionHelpers.ConstructVector3d(m_Rafter1.getSysCSStart().XAxis)
        YAxis = YAxis.Add(VectorAlong(XAxis, -YAxis.DotProduct(XAxis)))
        YAxis.Normalize()
        If YAxis.z < 0 Then YAxis.Multiply(-1.0)
        Dim ZAxis As d.Vector3d = XAxis.CrossProduct(YAxis)
        If ZAxis.z < 0 Then
            XAxis.Multiply(-1.0)
            ZAxis.Multiply(-1.0)
        End If

        Dim FirstCentre As d.Point3d = GeometryHelpers.CrossSectionCentre(m_Rafter1, a.eBeamEnd.kStart)
        m_RoofBaySpan = 0.0
        Dim Reach As Double = 0.0
        If IsCantilever Then
            ' The farthest reach of the purlins beyond the rafter, on either side (negative on -x).
            For Each Purlin As a.StraightBeam In Selected
                For Each PurlinEnd As d.Point3d In New d.Point3d() {Purlin.StartPoint, Purlin.EndPoint}
                    Dim Along As Double = PurlinEnd.Subtract(FirstCentre).DotProduct(XAxis)
                    If Math.Abs(Along) > Math.Abs(Reach) Then Reach = Along
                Next
            Next
            m_RoofBaySpan = Math.Abs(Reach)
        Else
            Dim Span As Double = GeometryHelpers.CrossSectionCentre(m_Rafter2, a.eBeamEnd.kStart).Subtract(FirstCentre).DotProduct(XAxis)
            If Span < 0 Then
                Dim Other As a.StraightBeam = m_Rafter1
                m_Rafter1 = m_Rafter2
                m_Rafter2 = Other
                FirstCentre = GeometryHelpers.CrossSectionCentre(m_Rafter1, a.eBeamEnd.kStart)
            End If
            m_RoofBaySpan = Math.Abs(Span)
        End If
        m_RoofSlope = Math.Asin(Math.Min(1.0, Math.Abs(YAxis.z))) * 180.0 / Math.PI

        m_SystemCS = New d.CS3d
        m_SystemCS.XAxis = XAxis
        m_SystemCS.YAxis = YAxis
        m_SystemCS.ZAxis = ZAxis
        ' The origin: the lowest purlin's centre line where it crosses the first rafter, lowered by
        ' half the purlin depth onto the rafter. The set-outs run toward +x from it, so a cantilever
        ' reaching to -x has it at the tip of the reach.
        Dim Lowest As a.StraightBeam = Selected(0)
        For Each Purlin As a.StraightBeam In Selected
            If Purlin.StartPoint.Subtract(Lowest.StartPoint).DotProduct(YAxis) < 0 Then Lowest = Purlin
        Next
        Dim Origin As d.Point3d = GeometryHelpers.CrossSectionCentre(Lowest, a.eBeamEnd.kStart)
        Origin.Add(VectorAlong(XAxis, FirstCentre.Subtract(Origin).DotProduct(XAxis) + Math.Min(Reach, 0.0)))
        Origin.Add(VectorAlong(ZAxis, -Lowest.getProfType().getGeometricalData(a.eProfCommonData.kProfHeight) / 2.0))
        m_SystemCS.Origin = Origin
    End Sub

#End Region

#Region "Shared helpers of the cold-rolled rules"
    ''' <summary>
    ''' Fills the strut from its row of UK_SPT_CR_Accessories_Struts (key in column 0); the sections
    ''' are keys into UK_SPT_CR_Accessories_Sections. The rule is cancelled without a row.
    ''' </summary>
    Public Shared Sub GetStrutData(ByVal Key As String, ByRef Data As ColdRolledStrut)
        Dim Struts As New DSCODBCCOMLib.OdbcTable
        Struts.SetCurrent("UK_SPT_CR_Accessories_Struts")
        Struts.AddSearchCriteria(0, Key)
        If Struts.Search().ToString = "-1" Then Throw New CancelRuleException("No strut data " & Key & ".")
        If Data Is Nothing Then Data = New ColdRolledStrut
        Dim Section() As String = SectionOf(Struts.GetAt(1))
        Data.SectionName = Section(0) : Data.ClassName = Section(1)
        Section = SectionOf(Struts.GetAt(2))
        Data.Cleat.SectionName = Section(0) : Data.Cleat.ClassName = Section(1)
        Data.CSRotation = Number(Struts.GetAt(3))
        Data.EndGap = Number(Struts.GetAt(4))
        Data.Offset = Number(Struts.GetAt(5))
        Data.HoleType = CStr(IIf(Struts.GetAt(6) Is Nothing, "", Struts.GetAt(6)))
        Data.HolesIn_X = CInt(Number(Struts.GetAt(7)))
        Data.HolesIn_Y = CInt(Number(Struts.GetAt(8)))
        Data.HolesPitch_X = Number(Struts.GetAt(9))
        Data.Cleat.Lenght = Number(Struts.GetAt(10))
        Data.Cleat.Rotation = Number(Struts.GetAt(11))
        Data.Cleat.RefAxis = CType(CInt(Number(Struts.GetAt(12))), a.eProfRefAxis)
        Data.Cleat.CSRotation = Number(Struts.GetAt(13))
        Data.PointRefFactor = Number(Struts.GetAt(14))
        Data.Cleat.Offset = Number(Struts.GetAt(15))
        Section = SectionOf(Struts.GetAt(16))
        Data.RidgeCleatSectionName = Section(0) : Data.RidgeCleatClassName = Section(1)
        Data.NumberOfBolts_X = CInt(Number(Struts.GetAt(17)))
        Data.NumberOfBolts_Y = CInt(Number(Struts.GetAt(18)))
        Section = SectionOf(Struts.GetAt(19))
        Data.DroppedCleatSectionName = Section(0) : Data.DroppedCleatClassName = Section(1)
        Data.BoltDiameter = Number(Struts.GetAt(20))
        Data.BoltCSRotation = Number(Struts.GetAt(21))
        Data.SagBarPositionFac = Number(Struts.GetAt(22))
    End Sub

    ''' <summary>
    ''' Fills the tie, cleat, bolt and stiffener data of the eaves brace from the row of
    ''' UK_SPT_CR_Accessories_EavesBrace for its KEY (the eaves beam's standard, set before the call)
    ''' and the brace type ("Standard_1", "DroppedEavesTie", "Restrained" ...). Without a row the
    ''' rule is cancelled.
    ''' </summary>
    Public Shared Sub GetEavesBraceData(ByRef Brace As EavesBrace, ByVal BraceType As String)
        Dim Braces As New DSCODBCCOMLib.OdbcTable
        Braces.SetCurrent("UK_SPT_CR_Accessories_EavesBrace")
        Braces.AddSearchCriteria(1, Brace.KEY)
        Braces.AddSearchCriteria(2, BraceType)
        If Braces.Search().ToString = "-1" Then Throw New CancelRuleException("No eaves brace data " & Brace.KEY & " " & BraceType & ".")
        Dim Section() As String = SectionOf(Braces.GetAt(3))
        Brace.TieSectionName = Section(0) : Brace.TieClassName = Section(1)
        Brace.TieOffset = Number(Braces.GetAt(4))
        Brace.SetoutDistance = Number(Braces.GetAt(5))
        Brace.WebBoltsDiameter = Number(Braces.GetAt(6))
        Brace.WebBendDistance = Number(Braces.GetAt(7))
        Brace.FlangeBoltsDiameter = Number(Braces.GetAt(8))
        Brace.FlangeHolePitch = Number(Braces.GetAt(9))
        Brace.FlangeHoleDist = Number(Braces.GetAt(10))
        Section = SectionOf(Braces.GetAt(11))
        Brace.BottomCleatSectionName = Section(0) : Brace.BottomCleatClassName = Section(1)
        Brace.BottomCleatThickness = Number(Braces.GetAt(12))
        Brace.BottomCleatLength = Number(Braces.GetAt(13))
        Brace.BottomHolesPitch = Number(Braces.GetAt(14))
        Brace.BottomBoltsDiameter = Number(Braces.GetAt(15))
        Brace.BottomEndDistance = Number(Braces.GetAt(16))
        Brace.BottomPointOffset = Number(Braces.GetAt(17))
        Section = SectionOf(Braces.GetAt(18))
        Brace.TopCleatSectoinName = Section(0) : Brace.TopCleatClassName = Section(1)
        Brace.TopCleatThickness = Number(Braces.GetAt(19))
        Brace.TopCleatLength = Number(Braces.GetAt(20))
        Brace.TopBoltsDiameter = Number(Braces.GetAt(21))
        Brace.TopEndDistance = Number(Braces.GetAt(22))
        Brace.TopPointOffset = Number(Braces.GetAt(23))
        Section = SectionOf(Braces.GetAt(24))
        Brace.StiffenerSectionName = Section(0) : Brace.StiffenerClassName = Section(1)
        Brace.StiffenerLength = Number(Braces.GetAt(25))
        Brace.StiffenerBottomGap = Number(Braces.GetAt(26))
        Section = SectionOf(Braces.GetAt(27))
        Brace.PpSectionName = Section(0) : Brace.PpClassName = Section(1)
        Brace.PackingPlateEndDist = Number(Braces.GetAt(28))
        Brace.PackingPlateHoleDia = Number(Braces.GetAt(29))
    End Sub

    ''' <summary>
    ''' Section name and class (type name text) of a key of UK_SPT_CR_Accessories_Sections; empty
    ''' names for an empty key.
    ''' </summary>
    Private Shared Function SectionOf(ByVal Key As Object) As String()
        If Key Is Nothing OrElse CStr(Key) = "" Then Return New String() {"", ""}
        Dim Sections As New DSCODBCCOMLib.OdbcTable
        Sections.SetCurrent("UK_SPT_CR_Accessories_Sections")
        Sections.SetCurrentKey(Key)
        Return New String() {CStr(Sections.GetAt(1)), CStr(Sections.GetAt(2))}
    End Function

    Private Shared Function Number(ByVal Value As Object) As Double
        If Value Is Nothing OrElse Not IsNumeric(Value) Then Return 0.0
        Return CDbl(Value)
    End Function
#End Region

End Class
