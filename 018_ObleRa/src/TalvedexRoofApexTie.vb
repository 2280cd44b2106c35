' Defines a joint rule that models apex ties between the two purlins meeting at a roof apex, for a
' steel modelling host reached through COM. The constructor registers material, coating, naming,
' role and prefix settings for three part kinds: round tie, bolted strut and cleat. Query fixes
' the apex settings before the base class handles input. CreateObjects then counts rows and builds
' one reference point per row. It looks up the restraint type in a standards table and, for each
' row, calls CreateApexRestraint or CreateApexNonRestraint. Those two methods read the shared row
' index, reference points, strut data and result array that CreateObjects fills first, so neither
' can run on its own.
Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib

''' <summary>
''' The attribute exposes the class to COM under the three identifiers declared below.
''' </summary>
<ComClass(TalvedexRoofApexTie.ClassId, TalvedexRoofApexTie.InterfaceId, TalvedexRoofApexTie.EventsId)> _
Public Class TalvedexRoofApexTie
    Inherits RoofApexTieBase1

    ''' <summary>
    ''' COM clients locate the class, its interface and its events by these values, so changing them
    ''' breaks existing registrations.
    ''' </summary>
    Public Const ClassId As String = "4fb28c57-f465-47c2-909b-9fbf1ce2e87c"
    Public Const InterfaceId As String = "7e52a8e5-6d70-4482-a7d1-f08e746d8e69"
    Public Const EventsId As String = "985528b0-e0d7-401a-8f74-1be1ddb73478"

#Region "Definitions"

#Region "ApexTie_RoundLok Definitions"
    ''' <summary>
    ''' Each key string is used twice: once when the constructor adds the property and once when the
    ''' wrapper property below indexes it. Both uses must stay identical, or the lookup will not
    ''' find the value.
    ''' </summary>
    Private Const ROUNDLOK_APEX_TIE_MATERIAL As String = "RoundLokApexTieMaterial"
    Private Const ROUNDLOK_APEX_TIE_COATING As String = "RoundLokApexTieCoating"
    Private Const ROUNDLOK_APEX_TIE_NAME As String = "RoundLokApexTieName"
    Private Const ROUNDLOK_APEX_TIE_COMMODITY As String = "RoundLokApexTieCommodity"
    Private Const ROUNDLOK_APEX_TIE_ROLENAME As String = "RoundLokApexTieModelRoleName"
    Private Const ROUNDLOK_APEX_TIE_PREFIX As String = "RoundLokApexTiePrefix"
    Private Const ROUNDLOK_APEX_TIE_OTHERS As String = "RoundLokApexTieOthers"


    ''' <summary>
    ''' Reads and writes go straight to the joint property stored under the key through the class's
    ''' default indexer, so the value persists with the joint rather than in a field.
    ''' </summary>
    Private Property RoundLokApexTieMaterial() As String
        Get
            Return Me(ROUNDLOK_APEX_TIE_MATERIAL).Value
        End Get
        Set(ByVal Value As String)
            Me(ROUNDLOK_APEX_TIE_MATERIAL).Value = Value
        End Set
    End Property


    Private Property RoundLokApexTieCoating() As String
        Get
            Return Me(ROUNDLOK_APEX_TIE_COATING).Value
        End Get
        Set(ByVal Value As String)
            Me(ROUNDLOK_APEX_TIE_COATING).Value = Value
        End Set
    End Property


    Private Property RoundLokApexTieName() As String
        Get
            Return Me(ROUNDLOK_APEX_TIE_NAME).Value
        End Get
        Set(ByVal Value As String)
            Me(ROUNDLOK_APEX_TIE_NAME).Value = Value
        End Set
    End Property


    Private Property RoundLokApexTieCommodity() As String
        Get
            Return Me(ROUNDLOK_APEX_TIE_COMMODITY).Value
        End Get
        Set(ByVal Value As String)
            Me(ROUNDLOK_APEX_TIE_COMMODITY).Value = Value
        End Set
    End Property


    Private Property RoundLokApexTieRoleName() As String
        Get
            Return Me(ROUNDLOK_APEX_TIE_ROLENAME).Value
        End Get
        Set(ByVal Value As String)
            Me(ROUNDLOK_APEX_TIE_ROLENAME).Value = Value
        End Set
    End Property


    Private Property RoundLokApexTiePrefix() As String
        Get
            Return Me(ROUNDLOK_APEX_TIE_PREFIX).Value
        End Get
        Set(ByVal Value As String)
            Me(ROUNDLOK_APEX_TIE_PREFIX).Value = Value
        End Set
    End Property


    Private Property RoundLokApexTieOthers() As String
        Get
            Return Me(ROUNDLOK_APEX_TIE_OTHERS).Value
        End Get
        Set(ByVal Value As String)
            Me(ROUNDLOK_APEX_TIE_OTHERS).Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Reassigned for every row in CreateApexRestraint, so it only holds the role of the most
    ''' recent round tie.
    ''' </summary>
    Private m_RoundLokApexTieRole As Role

#End Region

#Region "ApexTie_Bolted Definitions"

    ''' <summary>
    ''' Settings for the strut that CreateApexNonRestraint builds between the two cleats. Its role
    ''' name defaults to "Cold_Rolled_Strut" and its prefix to "AT".
    ''' </summary>
    Private Const BOLTED_APEX_TIE_MATERIAL As String = "BoltedApexTieMaterial"
    Private Const BOLTED_APEX_TIE_COATING As String = "BoltedApexTieCoating"
    Private Const BOLTED_APEX_TIE_NAME As String = "BoltedApexTieName"
    Private Const BOLTED_APEX_TIE_COMMODITY As String = "BoltedApexTieCommodity"
    Private Const BOLTED_APEX_TIE_ROLENAME As String = "BoltedApexTieModelRoleName"
    Private Const BOLTED_APEX_TIE_PREFIX As String = "BoltedApexTiePrefix"
    Private Const BOLTED_APEX_TIE_OTHERS As String = "BoltedApexTieOthers"

    Private Property BoltedApexTieMaterial() As String
        Get
            Return Me(BOLTED_APEX_TIE_MATERIAL).Value
        End Get
        Set(ByVal Value As String)
            Me(BOLTED_APEX_TIE_MATERIAL).Value = Value
        End Set
    End Property


    Private Property BoltedApexTieCoating() As String
        Get
            Return Me(BOLTED_APEX_TIE_COATING).Value
        End Get
        Set(ByVal Value As String)
            Me(BOLTED_APEX_TIE_COATING).Value = Value
        End Set
    End Property


    Private Property BoltedApexTieName() As String
        Get
            Return Me(BOLTED_APEX_TIE_NAME).Value
        End Get
        Set(ByVal Value As String)
            Me(BOLTED_APEX_TIE_NAME).Value = Value
        End Set
    End Property


    Private Property BoltedApexTieCommodity() As String
        Get
            Return Me(BOLTED_APEX_TIE_COMMODITY).Value
        End Get
        Set(ByVal Value As String)
            Me(BOLTED_APEX_TIE_COMMODITY).Value = Value
        End Set
    End Property


    Private Property BoltedApexTieRoleName() As String
        Get
            Return Me(BOLTED_APEX_TIE_ROLENAME).Value
        End Get
        Set(ByVal Value As String)
            Me(BOLTED_APEX_TIE_ROLENAME).Value = Value
        End Set
    End Property


    Private Property BoltedApexTiePrefix() As String
        Get
            Return Me(BOLTED_APEX_TIE_PREFIX).Value
        End Get
        Set(ByVal Value As String)
            Me(BOLTED_APEX_TIE_PREFIX).Value = Value
        End Set
    End Property


    Private Property BoltedApexTieOthers() As String
        Get
            Return Me(BOLTED_APEX_TIE_OTHERS).Value
        End Get
        Set(ByVal Value As String)
            Me(BOLTED_APEX_TIE_OTHERS).Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Overwritten per row in CreateApexNonRestraint before the strut is built.
    ''' </summary>
    Private m_BoltedApexTieRole As Role

#End Region

#Region "Apex_Tie_Cleat Definitions"

    ''' <summary>
    ''' Cleats get no prefix setting because the code never marks them as main parts.
    ''' </summary>
    Private Const APEX_TIE_CLEAT_MATERIAL As String = "ApexTieCleatMaterial"
    Private Const APEX_TIE_CLEAT_COATING As String = "ApexTieCleatCoating"
    Private Const APEX_TIE_CLEAT_NAME As String = "ApexTieCleatName"
    Private Const APEX_TIE_CLEAT_COMMODITY As String = "ApexTieCleatCommodity"
    Private Const APEX_TIE_CLEAT_ROLENAME As String = "ApexTieCleatModelRoleName"
    Private Const APEX_TIE_CLEAT_OTHERS As String = "ApexTieCleatOthers"

    Private Property ApexTieCleatMaterial() As String
        Get
            Return Me(APEX_TIE_CLEAT_MATERIAL).Value
        End Get
        Set(ByVal Value As String)
            Me(APEX_TIE_CLEAT_MATERIAL).Value = Value
        End Set
    End Property

    Private Property ApexTieCleatCoating() As String
        Get
            Return Me(APEX_TIE_CLEAT_COATING).Value
        End Get
        Set(ByVal Value As String)
            Me(APEX_TIE_CLEAT_COATING).Value = Value
        End Set
    End Property

    Private Property ApexTieCleatName() As String
        Get
            Return Me(APEX_TIE_CLEAT_NAME).Value
        End Get
        Set(ByVal Value As String)
            Me(APEX_TIE_CLEAT_NAME).Value = Value
        End Set
    End Property

    Private Property ApexTieCleatCommodity() As String
        Get
            Return Me(APEX_TIE_CLEAT_COMMODITY).Value
        End Get
        Set(ByVal Value As String)
            Me(APEX_TIE_CLEAT_COMMODITY).Value = Value
        End Set
    End Property


    Private Property ApexTieCleatRoleName() As String
        Get
            Return Me(APEX_TIE_CLEAT_ROLENAME).Value
        End Get
        Set(ByVal Value As String)
            Me(APEX_TIE_CLEAT_ROLENAME).Value = Value
        End Set
    End Property

    Private Property ApexTieCleatOthers() As String
        Get
            Return Me(APEX_TIE_CLEAT_OTHERS).Value
        End Get
        Set(ByVal Value As String)
            Me(APEX_TIE_CLEAT_OTHERS).Value = Value
        End Set
    End Property

    Private m_ApexTieCleatRole As Role

#End Region

    ''' <summary>
    ''' Built once per CreateObjects call and shared by every bolt created in every row.
    ''' </summary>
    Private m_BoltRole As Role

#End Region

    ''' <summary>
    ''' Property registration must happen here, before any wrapper property is read, because each
    ''' wrapper indexes a key that only exists once it has been added.
    ''' </summary>
    Sub New()
        MyBase.New()
        ' Version and the defaults table name are set before the properties are added; the base
        ' class may rely on them.
        Version = 2

        Me.ManufacturerName = "Talvedex"
        ' Numeric string id that Query later resolves to a title with GetUPSString when showing
        ' COM errors.
        Me.ApplicationPrompt = 83955
        Me.DefaultsTableName = "UK2_DFT_TalvedexCRAccessories"

        'Call the Procedure which has to be called for Punch/Cold Rolled Materials
        SupplyProperties()

#Region "Add ApexTie_RoundLok Properties"
        ' Role names are registered as model properties, while every other setting is a user
        ' property. Material defaults to "ColdRolled" and coating to "Galvanised" for all three
        ' part kinds.
        With Me.JointProperties
            .Add(ROUNDLOK_APEX_TIE_MATERIAL, _
               "ColdRolled", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(ROUNDLOK_APEX_TIE_COATING, _
               "Galvanised", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(ROUNDLOK_APEX_TIE_NAME, _
                "", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(ROUNDLOK_APEX_TIE_COMMODITY, _
                "", ePersistency.eUserProperty, 1, Nothing, True, False)
            ' Default role name for the round tie; CreateApexRestraint appends "#1" and the row
            ' index to it.
            .Add(ROUNDLOK_APEX_TIE_ROLENAME, _
                "Cold_Rolled_Tie", ePersistency.eModelProperty, 1, Nothing, True, False)
            .Add(ROUNDLOK_APEX_TIE_PREFIX, _
                "SG", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(ROUNDLOK_APEX_TIE_OTHERS, _
                "", ePersistency.eUserProperty, 1, Nothing, True, False)
#End Region

#Region "Add ApexTie_Bolted Properties"
            .Add(BOLTED_APEX_TIE_MATERIAL, _
                "ColdRolled", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(BOLTED_APEX_TIE_COATING, _
                "Galvanised", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(BOLTED_APEX_TIE_NAME, _
                "", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(BOLTED_APEX_TIE_COMMODITY, _
                "", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(BOLTED_APEX_TIE_ROLENAME, _
                "Cold_Rolled_Strut", ePersistency.eModelProperty, 1, Nothing, True, False)
            .Add(BOLTED_APEX_TIE_PREFIX, _
                "AT", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(BOLTED_APEX_TIE_OTHERS, _
                "", ePersistency.eUserProperty, 1, Nothing, True, False)
#End Region

#Region "Add Apex_Tie_Cleat Properties"
            .Add(APEX_TIE_CLEAT_MATERIAL, _
                "ColdRolled", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_COATING, _
                "Galvanised", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_NAME, _
                "", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_COMMODITY, _
                "", ePersistency.eUserProperty, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_ROLENAME, _
                "Cold_Rolled_Acc", ePersistency.eModelProperty, 1, Nothing, True, False)
            .Add(APEX_TIE_CLEAT_OTHERS, _
                "", ePersistency.eUserProperty, 1, Nothing, True, False)
#End Region
        End With

        ' A single-entry list of restrained names, held in a base-class field.
        ReDim m_RestrainedNames(0)
        m_RestrainedNames(0) = "MET RoundLok 16"

    End Sub

    ''' <summary>
    ''' Forces a mid-span apex system with no mirroring before the base query runs, so the base
    ''' selection logic sees these values. Every failure path ends in CancelRuleException so the
    ''' host abandons the rule.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstUI)

        Try

            ApexSystemType = "MidSpan"
            MirrorApexTie = False

            MyBase.Query(pAstUI)

        Catch exps As COMException
            Dim sError As String
            sError = exps.Message
            ' Abort, input-error and selection-cancel codes mean the user backed out, so the rule
            ' cancels without a message box.
            If exps.ErrorCode = ASErrorCodes.InputAbortCode _
            OrElse exps.ErrorCode = ASErrorCodes.InputErrorCode _
            OrElse exps.ErrorCode = ASErrorCodes.SelectionCancelCode Then
                Throw New CancelRuleException
            Else
                ' Any other COM error is shown under the title resolved from ApplicationPrompt
                ' before cancelling.
                MsgBox(sError, MsgBoxStyle.Exclamation, GeneralHelpers.DatabaseUtilities.GetUPSString(Me.ApplicationPrompt))
                Throw New CancelRuleException
            End If
        Catch ex As Exception

            ' Non-COM errors use ApplicationTitle for the box title instead of the prompt string.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.ApplicationTitle)
            Throw New CancelRuleException

        End Try

    End Sub

    ''' <summary>
    ''' Builds every row of apex ties. It decides whether to work from the user's setting-out
    ''' distances or from existing members, looks up the restraint type, computes one reference
    ''' point per row, then dispatches each row and hands the results to the joint.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        Dim ii As Integer
        Dim bFirstTime As Boolean
        Dim nSettingOut(3) As Double
        Dim nSpacingCounter As Integer
        Dim sCladdingType As String
        Dim oOdbc As OdbcTable
        Dim sRestraintType As String
        Dim nDistance As Double
        Dim oVector As Vector3d
        Dim oRefPoint As Point3d
        Dim oRefPoint2 As Point3d
        Dim oPlane As plane

        Try
            MyBase.CreateObjects()
            ' Existing items found by the base class take precedence over the setting-out inputs.
            ' bFirstTime is True only when there are none.
            bFirstTime = False

            'Check if topside and/or apex tie are present
            'If not, then decide apex tie parameters according to user inputs
            If NumberOfExistingItems > 0 Then
                bFirstTime = False
            Else
                bFirstTime = True
            End If

            ' Every created object is collected here and assigned to the joint once, after all
            ' rows are done.
            ResultObjects = Me.ThisJoint.CreateObjectsArray

            ' The bolt role carries the "#4" suffix; its attributes are enabled once and then
            ' reused by every bolt.
            m_BoltRole = ConstructionHelpers.ConstructRole(BoltRoleName & "#4", CType(406, eClassType), False)
            RoofAntiSagBase1.EnableBoltAttributes(m_BoltRole)

            ''''replace SettingOut array
            nSpacingCounter = 0
            ' Zero or negative setting-outs are skipped and the positive ones are packed to the
            ' front. With 1200, 0, 900, 0 the array becomes 1200, 900, and m_NumberOfRows rises by
            ' two.
            If bFirstTime = True Then
                nSettingOut(0) = SettingOut1
                nSettingOut(1) = SettingOut2
                nSettingOut(2) = SettingOut3
                nSettingOut(3) = SettingOut4

                ' m_NumberOfRows is only incremented here, never reset, so the result depends on
                ' its value on entry.
                For ii = 0 To 3
                    If nSettingOut(ii) > 0 Then
                        m_SettingOut(nSpacingCounter) = nSettingOut(ii)
                        nSpacingCounter = nSpacingCounter + 1
                        m_NumberOfRows = m_NumberOfRows + 1
                    End If
                Next ii
                ' The count ends one below the number of positive entries added. Starting from
                ' zero, two positive values give one row. If all four are zero, the count goes
                ' negative and the later loops create nothing.
                m_NumberOfRows = m_NumberOfRows - 1
            Else
                'Get the number of purlins
                m_NumberOfRows = NumberOfExistingItems

            End If

            'get the matching cladding type in case of topside
            'but in case no topside.. then still need roof slope 
            'but still need to decide make its direction, taking
            'Roof slope into consideration
            sCladdingType = CladdingType

            ' Without existing members there is nothing to tell the cladding type, so a RoofSlope1
            ' below 5 or above 25 falls back to the "NonRestrained" standards row.
            If NumberOfExistingItems = 0 Then
                If RoofSlope1 < 5 OrElse RoofSlope1 > 25 Then
                    sCladdingType = "NonRestrained"
                End If
            End If


            ''''For the restraint type
            oOdbc = New OdbcTable
            ' The lookup is keyed on the purlin standard, the fixed "Roof_Apex_Tie" kind and the
            ' cladding type. Column 5 supplies the tie section name and column 9 the restraint
            ' type.
            oOdbc.SetCurrent("UK_SPT_CR_Accessories_Stds")
            oOdbc.AddSearchCriteria(1, PurlinData.StandardKEY)
            oOdbc.AddSearchCriteria(2, "Roof_Apex_Tie")
            oOdbc.AddSearchCriteria(3, sCladdingType)
            oOdbc.Search()

            Dim sRoofApexTieSectionName As New String("")
            sRoofApexTieSectionName = CStr(oOdbc.GetAt(5))

            ' Only "AR" and "AN" lead to geometry in the dispatch below; any other value leaves
            ' every row empty.
            sRestraintType = CStr(oOdbc.GetAt(9))
            RestraintType = sRestraintType

            ' m_StrutData supplies the cleat, bolt, hole and end-gap values that both row methods
            ' read.
            m_StrutData = New ColdRolledStrut()
            RoofAntiSagBase1.GetStrutData(sRoofApexTieSectionName, m_StrutData)

            ''''Total Distance for 'X' direction

            nDistance = 0.0
            oVector = New Vector3d
            oRefPoint = New Point3d
            oRefPoint2 = New Point3d
            oPlane = New plane

            ' Rebuilt on every call and indexed by m_RowCount in the row methods, so it needs at
            ' least m_NumberOfRows entries.
            ExistingReferencePoints = New Point3dArray

            ' Reference points lie along SystemCS1 X at cumulative distances. With setting-outs
            ' 1200 and 900 and a cleat offset of 50, the points fall at 1150 and 2050, or at 1250
            ' and 2150 when mirrored.
            If bFirstTime = True Then
                For ii = 0 To m_NumberOfRows - 1

                    oRefPoint = New Point3d

                    nDistance = nDistance + m_SettingOut(ii)
                    oVector.setFrom(SystemCS1.XAxis)
                    oVector.Normalize()
                    oVector.Multiply(nDistance)
                    oRefPoint.setFrom(SystemCS1.Origin)
                    oRefPoint.Add(oVector)
                    'add the offset
                    oVector.Normalize()
                    ' The cleat offset pulls each point back along X so the cleat sits behind the
                    ' row position. The next line reverses this for mirrored ties.
                    oVector.Multiply(m_StrutData.Cleat.Offset * -1.0)
                    If MirrorApexTie = True Then oVector.Multiply(-1.0)
                    oRefPoint.Add(oVector)
                    ExistingReferencePoints.Add(oRefPoint)

                Next ii

            Else

                ' Each existing member gives one point, taken on the cleat reference axis and
                ' flattened along Y onto the plane through the SystemCS1 origin whose normal is Y.
                Dim oOtherBeam As StraightBeam

                oPlane.CreateFromPointAndNormal(SystemCS1.Origin, SystemCS1.YAxis)
                For Each oOtherBeam In ExistingItems

                    oRefPoint2 = New Point3d
                    ' getRefAxisWCS writes its outputs into oRefPoint and oVector, which is why
                    ' oVector is reset to the X axis just after.
                    oOtherBeam.getRefAxisWCS(m_StrutData.Cleat.RefAxis, oRefPoint, oVector)
                    oRefPoint2.setFrom(oRefPoint)
                    oRefPoint2.Project(oPlane, SystemCS1.YAxis)

                    'put the point to the back of rafter for 'X' dir.
                    'if it's an angle cleat.

                    oVector.setFrom(SystemCS1.XAxis)
                    oVector.Normalize()

                    ' For non-restraint ties the point moves 2 back along X, behind the rafter for
                    ' an angle cleat.
                    If sRestraintType = "AN" Then
                        oVector.Multiply(-2.0)
                        oRefPoint2.Add(oVector)

                        'If the rule is mirrored (copy objects from other
                        'joint need this for correctness)
                        If MirrorApexTie = True Then
                            ' When mirrored, the 2 is undone and the point moves forward by
                            ' (Offset − 1) × 2. With Offset 50 the net shift is +98 instead of −2.
                            oVector.Multiply(-1.0)
                            oRefPoint2.Add(oVector)
                            oVector.Normalize()
                            oVector.Multiply((m_StrutData.Cleat.Offset - 1) * 2)
                            oRefPoint2.Add(oVector)
                        End If
                    End If

                    ' A fresh oRefPoint2 is made each pass, giving every row its own point object.
                    ExistingReferencePoints.Add(oRefPoint2)

                Next oOtherBeam

            End If

            ' m_RowCount is a field, not a local, because the row methods read it to pick their
            ' reference point and to make role names unique.
            For m_RowCount = 0 To m_NumberOfRows - 1

                Select Case sRestraintType
                    Case "AR"
                        CreateApexRestraint()
                    Case "AN"
                        CreateApexNonRestraint()
                End Select

            Next m_RowCount

            ' Assigning CreatedObjects after the loop hands the joint every object from all rows
            ' at once; SaveData then persists the joint properties.
            Me.ThisJoint.CreatedObjects = ResultObjects
            Me.ThisJoint.SaveData((Me))

            Me.Dialogs.UpdateDisplays()

        Catch exp As COMException
            ' Only COM errors carrying code 999999 are shown; every other COM error cancels
            ' silently.
            If exp.ErrorCode = 999999 Then
                MsgBox(exp.Message, MsgBoxStyle.Exclamation, Me.ApplicationTitle)
            End If
            Throw New CancelRuleException
        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.ApplicationTitle)
            Throw New CancelRuleException

        End Try


    End Sub

    Public Overrides Sub GetUserPages(ByVal pagesRet As RulePageArray, ByVal pPropSheetData As PropertySheetData)

        ' The prompt is set again here so the dialog title matches, in case GetUserPages runs
        ' without the constructor's value.
        Me.ApplicationPrompt = 83955
        Me.Dialogs.MainTitle = Me.ApplicationPrompt
        Me.Dialogs.FirstPageBitmap = 21029

        ' The rule's own page is registered before the base class adds its pages.
        Me.Dialogs.Add(New TalvedexRoofApexTiePage, 83951)

        MyBase.GetUserPages(pagesRet, pPropSheetData)

    End Sub

    ''' <summary>
    ''' Always succeeds with a fixed feature name.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        Return True
    End Function

    ''' <summary>
    ''' Builds one non-restraint row: a cleat on each purlin side (in SystemCS1 and in SystemCS2),
    ''' each either drilled or bolted to its purlin, then a strut between the cleats, shortened at
    ''' both ends and welded to both.
    ''' </summary>
    Private Sub CreateApexNonRestraint()

        Dim oApexTieCleat As StraightBeam
        Dim oApexTieCleat2 As StraightBeam
        Dim oStrutBeam As StraightBeam
        Dim origin1, origin2 As New Point3d
        Dim oTmpPoint1, oTmpPoint2 As New Point3d
        Dim oWeld As Weld
        Dim oCTmpCS As CS3d
        Dim nDepth As Double
        Dim origin0 As New Point3d
        Dim oVector As New Vector3d
        Dim oPlane As New plane
        Dim nFlipFactor As Integer
        Dim oResultObjsArr As AstObjectsArr

        ' nFlipFactor is −1 when mirrored and flips the sign of every X offset below.
        nFlipFactor = 1

        If MirrorApexTie = True Then
            nFlipFactor = -1
        End If

        ' The SystemCS1 origin is moved onto the plane through this row's reference point, normal
        ' to X, which places the cleat at the row's position along X.
        origin1.setFrom(SystemCS1.Origin)

        'The vertical distance is from Purlin Ridge to Plate Hole
        'So here we project on the profile corresponding to ridge
        oVector.setFrom(SystemCS1.XAxis)
        oPlane.CreateFromPointAndNormal(ExistingReferencePoints(m_RowCount), oVector)

        origin1.orthoProject(oPlane)
        'put the point in the height direction
        oVector.setFrom(SystemCS1.ZAxis)
        oVector.Normalize()
        ' Raises the point by GaugeLine1 + GaugeLine2/2 − Height/2. With gauges 50 and 70 and
        ' height 200 this is 50 + 35 − 100 = −15.
        oVector.Multiply(PurlinData.GaugeLine1 + (PurlinData.GaugeLine2 / 2.0) - (PurlinData.Height / 2.0))
        origin1.Add(oVector)

        ' The cleat centre is kept here, before the half-length is added, and later becomes the
        ' strut's start point.
        oTmpPoint1.setFrom(origin1)

        oVector.setFrom(SystemCS1.ZAxis)
        oVector.Normalize()
        oVector.Multiply(m_StrutData.Cleat.Lenght / 2.0)

        ' origin1 now sits half a cleat length above the centre, at the cleat's top end.
        origin1.Add(oVector)

        ''''Apex-Tie Cleat 2
        ''''   beam 1,2

        origin2.setFrom(origin1)
        ' The vector held +Lenght/2, so this makes it −Lenght. The cleat then spans centre −
        ' Lenght/2 to centre + Lenght/2.
        oVector.Multiply(-2.0)
        origin2.Add(oVector)

        ' The cleat profile is turned 90° about Y; mirroring adds −90° about X, the opposite sense
        ' to the second cleat.
        oCTmpCS = New CS3d
        oCTmpCS.setFrom(SystemCS1)
        oCTmpCS.RotateCSAroundY(Math.PI / 2.0)

        If MirrorApexTie = True Then
            oCTmpCS.RotateCSAroundX(-Math.PI / 2.0)
        End If

        ' The role name is the cleat role plus "#3" plus the row. For row 2 this gives "#32", and
        ' the second cleat uses "#322".
        m_ApexTieCleatRole = ConstructionHelpers.ConstructRole(ApexTieCleatRoleName & "#3" & CStr(m_RowCount), CType(203, eClassType), False)
        RoofAntiSagBase1.EnableBeamAttributes(m_ApexTieCleatRole)

        oApexTieCleat = Me.ThisJoint.CreateStraightBeam(m_StrutData.Cleat.ClassName, m_StrutData.Cleat.SectionName, m_ApexTieCleatRole, origin1, origin2, oCTmpCS)
        oApexTieCleat.refAxis = CType(8, eProfRefAxis)

        oApexTieCleat.Material = ApexTieCleatMaterial
        oApexTieCleat.Coating = ApexTieCleatCoating
        oApexTieCleat.Denotation = ApexTieCleatName
        oApexTieCleat.Note = ApexTieCleatOthers
        ' The item number is only overwritten when a commodity is set; otherwise the beam keeps
        ' its own.
        If ApexTieCleatCommodity <> "" Then
            oApexTieCleat.ItemNumber = ApexTieCleatCommodity
        End If

        ResultObjects.Add(oApexTieCleat)


        'Beam 1 holes
        If NumberOfExistingItems > 0 Then

            ' With existing members present, only holes are cut in the cleat. Otherwise a bolt
            ' group fastens the cleat to Purlin1.
            oCTmpCS.setFrom(SystemCS1)

            origin0.setFrom(origin1)
            oVector.setFrom(oCTmpCS.ZAxis)
            oVector.Normalize()
            ' Stepping back half a length from origin1 returns to the cleat centre. The hole
            ' pattern then moves Offset along X, flipped by mirroring.
            oVector.Multiply(m_StrutData.Cleat.Lenght / -2.0)
            origin0.Add(oVector)

            oVector.setFrom(oCTmpCS.XAxis)
            oVector.Normalize()
            oVector.Multiply(m_StrutData.Cleat.Offset * nFlipFactor)
            origin0.Add(oVector)

            oCTmpCS.Origin = origin0
            oCTmpCS.RotateCSAroundX(Math.PI / 2)

            Dim H As Hole
            Dim oRole As Role
            ' Hole diameter is the bolt diameter plus 2: a 12 bolt gives 14.
            oRole = Me.ThisJoint.CreateRole("Hole#1")
            H = oApexTieCleat.CreateHolePattern(oRole, CType(1, eHoleType), CType(2, ePatternArranger), m_StrutData.BoltDiameter + 2.0, CType(0, eBeamEnd), oCTmpCS)
            ' Holes are pitched HolesPitch_X along one axis and spaced by GaugeLine2 across,
            ' matching the purlin gauge so they line up with its holes.
            H.SetRectangularArrangerInfo(m_StrutData.HolesPitch_X, PurlinData.GaugeLine2, m_StrutData.HolesIn_X, m_StrutData.HolesIn_Y)

            ResultObjects.Add(H)

        Else
            oCTmpCS.setFrom(SystemCS1)

            origin0.setFrom(origin1)
            oVector.setFrom(oCTmpCS.ZAxis)
            oVector.Normalize()
            oVector.Multiply(m_StrutData.Cleat.Lenght / -2.0)
            origin0.Add(oVector)

            oVector.setFrom(oCTmpCS.XAxis)
            oVector.Normalize()
            oVector.Multiply(m_StrutData.Cleat.Offset * nFlipFactor)
            origin0.Add(oVector)

            oCTmpCS.Origin = origin0
            oCTmpCS.RotateCSAroundX(Math.PI / 2)

            Dim oBolt As Bolt
            ' The bolt group uses the same pitch, gauge and local CS as the hole pattern in the
            ' other branch, so both branches put fasteners in the same places.
            oBolt = Me.ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, _
                    m_StrutData.HolesPitch_X, PurlinData.GaugeLine2, _
                    m_StrutData.NumberOfBolts_X, m_StrutData.NumberOfBolts_Y, _
                    m_StrutData.BoltDiameter, oCTmpCS)

            oBolt.AssemblyLocation = CType(0, eAssembleLocation)
            oBolt.BoltSet = BoltAssembly
            ' The tolerance of 2 matches the extra 2 added to hole diameters in the hole branch.
            oBolt.SetHoleTolerance(2, True)

            ' Connecting the cleat and Purlin1 with the bolt ties both parts to the connection.
            oResultObjsArr = Me.ThisJoint.CreateObjectsArray
            oResultObjsArr.Add(oApexTieCleat)

            oResultObjsArr.Add(Purlin1)

            oBolt.Connect(oResultObjsArr, CType(0, eAssembleLocation))

            ResultObjects.Add(oBolt)

        End If


        ' Repeats the first cleat's placement for the second side in SystemCS2, projecting onto
        ' the plane through the same row reference point.
        origin2.setFrom(SystemCS2.Origin)


        'The vertical distance is from Purlin Ridge to Plate Hole
        'So here we project on the profile corresponding to ridge
        oVector.setFrom(SystemCS2.XAxis)
        oPlane.CreateFromPointAndNormal(ExistingReferencePoints(m_RowCount), oVector)

        origin2.orthoProject(oPlane)
        'put the point in the height direction
        oVector.setFrom(SystemCS2.ZAxis)
        oVector.Normalize()
        oVector.Multiply(PurlinData.GaugeLine1 + (PurlinData.GaugeLine2 / 2.0) - (PurlinData.Height / 2.0))
        origin2.Add(oVector)

        oTmpPoint2.setFrom(origin2)

        oVector.setFrom(SystemCS2.ZAxis)
        oVector.Normalize()
        oVector.Multiply(m_StrutData.Cleat.Lenght / 2.0)

        ' origin2 first moves to the top end, half a length above centre; its value is then copied
        ' into origin1.
        origin2.Add(oVector)

        ' The vector becomes −Length, so after the next steps origin1 is the top end and origin2
        ' the bottom end.
        oVector.Multiply(-2.0)

        origin1.setFrom(origin2)

        origin2.Add(oVector)

        ' Turning 180° about Z faces this cleat the other way; mirroring then adds +90° about X,
        ' the opposite sense to the first cleat.
        oCTmpCS.setFrom(SystemCS2)
        oCTmpCS.RotateCSAroundZ(Math.PI)
        oCTmpCS.RotateCSAroundY(Math.PI / 2.0)

        If MirrorApexTie = True Then
            oCTmpCS.RotateCSAroundX(Math.PI / 2.0)
        End If

        m_ApexTieCleatRole = ConstructionHelpers.ConstructRole(ApexTieCleatRoleName & "#3" & CStr(m_RowCount) & CStr(m_RowCount), CType(203, eClassType), False)
        RoofAntiSagBase1.EnableBeamAttributes(m_ApexTieCleatRole)

        ' The beam runs from origin2 (bottom) to origin1 (top), the reverse of the first cleat's
        ' order.
        oApexTieCleat2 = Me.ThisJoint.CreateStraightBeam(m_StrutData.Cleat.ClassName, m_StrutData.Cleat.SectionName, m_ApexTieCleatRole, origin2, origin1, oCTmpCS)
        oApexTieCleat2.refAxis = CType(8, eProfRefAxis)

        oApexTieCleat2.Material = ApexTieCleatMaterial
        oApexTieCleat2.Coating = ApexTieCleatCoating
        oApexTieCleat2.Denotation = ApexTieCleatName
        oApexTieCleat2.Note = ApexTieCleatOthers
        If ApexTieCleatCommodity <> "" Then
            oApexTieCleat2.ItemNumber = ApexTieCleatCommodity
        End If

        ResultObjects.Add(oApexTieCleat2)

        'Beam 2 holes
        If NumberOfExistingItems > 0 Then

            ' Holes sit at the centre found by stepping half a length down from origin1, with the
            ' X offset negated because this side's CS faces the opposite way.
            oCTmpCS.setFrom(SystemCS2)

            origin0.setFrom(origin1)
            oVector.setFrom(oCTmpCS.ZAxis)
            oVector.Normalize()
            oVector.Multiply(m_StrutData.Cleat.Lenght / -2.0)
            origin0.Add(oVector)

            oVector.setFrom(oCTmpCS.XAxis)
            oVector.Normalize()
            ' −1 × nFlipFactor mirrors the first cleat's offset across the apex.
            oVector.Multiply(m_StrutData.Cleat.Offset * -1.0 * nFlipFactor)
            origin0.Add(oVector)

            oCTmpCS.Origin = origin0
            oCTmpCS.RotateCSAroundX(Math.PI / 2)

            Dim H As Hole
            Dim oRole As Role
            oRole = Me.ThisJoint.CreateRole("Hole#1")
            H = oApexTieCleat2.CreateHolePattern(oRole, CType(1, eHoleType), CType(2, ePatternArranger), m_StrutData.BoltDiameter + 2.0, CType(0, eBeamEnd), oCTmpCS)
            H.SetRectangularArrangerInfo(m_StrutData.HolesPitch_X, PurlinData.GaugeLine2, m_StrutData.HolesIn_X, m_StrutData.HolesIn_Y)

            ResultObjects.Add(H)

        Else
            oCTmpCS.setFrom(SystemCS2)

            origin0.setFrom(origin1)
            oVector.setFrom(oCTmpCS.ZAxis)
            oVector.Normalize()
            oVector.Multiply(m_StrutData.Cleat.Lenght / -2.0)
            origin0.Add(oVector)

            oVector.setFrom(oCTmpCS.XAxis)
            oVector.Normalize()
            oVector.Multiply(m_StrutData.Cleat.Offset * -1.0 * nFlipFactor)
            origin0.Add(oVector)

            oCTmpCS.Origin = origin0
            oCTmpCS.RotateCSAroundX(Math.PI / 2)

            Dim oBolt As Bolt
            oBolt = Me.ThisJoint.CreateBoltInfinitMid(m_BoltRole, BoltGrade, BoltType, _
                    m_StrutData.HolesPitch_X, PurlinData.GaugeLine2, _
                    m_StrutData.NumberOfBolts_X, m_StrutData.NumberOfBolts_Y, _
                    m_StrutData.BoltDiameter, oCTmpCS)

            oBolt.AssemblyLocation = CType(0, eAssembleLocation)
            oBolt.BoltSet = BoltAssembly
            oBolt.SetHoleTolerance(2, True)

            oResultObjsArr = Me.ThisJoint.CreateObjectsArray
            oResultObjsArr.Add(oApexTieCleat2)

            ' This bolt group joins the second cleat to Purlin2.
            oResultObjsArr.Add(Purlin2)

            oBolt.Connect(oResultObjsArr, CType(0, eAssembleLocation))

            ResultObjects.Add(oBolt)

        End If


        'vertical offset
        nDepth = oApexTieCleat.getProfType().getGeometricalData(CType(3, eProfCommonData))

        ' Both strut ends move along SystemCS1 X by the cleat profile dimension, so the strut sits
        ' against the cleat face. The second side also uses SystemCS1 X here.
        oVector.setFrom(SystemCS1.XAxis)
        oVector.Normalize()

        'top flange holding Purlin # 1
        oVector.Multiply(nDepth * nFlipFactor)
        oTmpPoint1.Add(oVector)
        oTmpPoint2.Add(oVector)

        ' Each end is pulled toward the other by EndGap. Ends 3000 apart with EndGap 10 give a
        ' strut 2980 long.
        oVector = oTmpPoint2.Subtract(oTmpPoint1)
        oVector.Normalize()

        'Shorten
        oVector.Multiply(m_StrutData.EndGap)
        oTmpPoint1.Add(oVector)

        ' The direction is recomputed from the already shortened start point, which still lies on
        ' the same line, so the second pull is also EndGap.
        oVector = oTmpPoint1.Subtract(oTmpPoint2)
        oVector.Normalize()

        'Shorten
        oVector.Multiply(m_StrutData.EndGap)
        oTmpPoint2.Add(oVector)

        ''''Apex Strut
        ''''    beam 1

        oCTmpCS.setFrom(SystemCS1)
        ' The strut profile is turned 90° about Z from SystemCS1, with the mirror rotation applied
        ' after.
        oCTmpCS.RotateCSAroundZ(Math.PI / 2.0)

        If MirrorApexTie = True Then
            oCTmpCS.RotateCSAroundX(-Math.PI / 2.0)
        End If

        ' The strut role gets "#2" plus the row index, so rows do not share a role.
        m_BoltedApexTieRole = ConstructionHelpers.ConstructRole(BoltedApexTieRoleName & "#2" & CStr(m_RowCount), CType(203, eClassType), False)
        RoofAntiSagBase1.EnableBeamAttributes(m_BoltedApexTieRole)

        ' Built between the shortened centre points, with refAxis 6 rather than the cleats' 8.
        oStrutBeam = Me.ThisJoint.CreateStraightBeam(m_StrutData.ClassName, m_StrutData.SectionName, m_BoltedApexTieRole, oTmpPoint1, oTmpPoint2, oCTmpCS)
        oStrutBeam.refAxis = CType(6, eProfRefAxis)

        oStrutBeam.Material = BoltedApexTieMaterial
        oStrutBeam.Coating = BoltedApexTieCoating
        oStrutBeam.Denotation = BoltedApexTieName
        oStrutBeam.Note = BoltedApexTieOthers

        If BoltedApexTieCommodity <> "" Then
            oStrutBeam.ItemNumber = BoltedApexTieCommodity
        End If

        ' Only the strut is a main part here, so it carries the prefix and the lot or phase
        ' assignment.
        oStrutBeam.IsMainPart = True
        oStrutBeam.MainPartPrefix = BoltedApexTiePrefix

        oStrutBeam.Assembly = LotOrPhase

        ResultObjects.Add(oStrutBeam)

        'The point here for weld
        Dim oTmpPoint As New Point3d
        ' The weld is placed at the strut's start point, in the strut's coordinate system.
        oTmpPoint.setFrom(oTmpPoint1)

        ' The weld connects both cleats and the strut as one set.
        oResultObjsArr = Me.ThisJoint.CreateObjectsArray
        oResultObjsArr.Add(oApexTieCleat)
        oResultObjsArr.Add(oApexTieCleat2)
        oResultObjsArr.Add(oStrutBeam)

        ' m_WeldRole and the weld settings come from the base class.
        oWeld = Me.ThisJoint.CreateWeld(m_WeldRole, CType(UpperWeldType, eWeldType), UpperWeldSize, oTmpPoint, oCTmpCS)

        ' The weld uses assembly location 1 both here and in Connect, unlike bolts, which use 0.
        oWeld.AssemblyLocation = CType(1, eAssembleLocation)
        oWeld.ChangeSeamType(CType(0, eWeldSeam), UpperWeldType, UpperWeldShape, UpperWeldPreparation, UpperWeldSize, LowerWeldUpperDist)
        oWeld.ChangeSeamType(CType(1, eWeldSeam), LowerWeldType, LowerWeldShape, LowerWeldPreparation, LowerWeldSize, LowerWeldUpperDist)
        oWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)

        ' Connecting the weld attaches both cleats and the strut to it.
        oWeld.Connect(oResultObjsArr, CType(1, eAssembleLocation))
        ResultObjects.Add(oWeld)

    End Sub

    ''' <summary>
    ''' Builds one restraint row: a single round tie straight from the SystemCS1 side to the
    ''' SystemCS2 side, cut back by EndGap at each end. Holes are drilled in both purlins only when
    ''' there are no existing members.
    ''' </summary>
    Private Sub CreateApexRestraint()

        Dim oApexTieRound As StraightBeam
        Dim oStartPoint1 As New Point3d
        Dim oEndPoint2 As New Point3d
        Dim oCTmpCS As CS3d
        Dim oPlane As plane
        Dim origin As New Point3d
        Dim oVector As New Vector3d
        Dim oPlane2 As New plane

        ' The SystemCS1 origin is projected onto the plane through the row reference point, normal
        ' to SystemCS1 X.
        oStartPoint1.setFrom(SystemCS1.Origin)

        oVector.setFrom(SystemCS1.XAxis)

        oPlane2.CreateFromPointAndNormal(ExistingReferencePoints(m_RowCount), oVector)
        oStartPoint1.orthoProject(oPlane2)

        oVector.setFrom(SystemCS1.ZAxis)
        oVector.Normalize()
        ' The height uses the full GaugeLine2, not half as for cleats. Gauges 50 and 70 with
        ' height 200 give 50 + 70 − 100 = 20.
        oVector.Multiply(PurlinData.GaugeLine1 + (PurlinData.GaugeLine2) - (PurlinData.Height / 2.0))
        oStartPoint1.Add(oVector)

        ' The end point is found the same way from the SystemCS2 origin, against the same row
        ' reference point.
        oEndPoint2.setFrom(SystemCS2.Origin)

        oVector.setFrom(SystemCS2.XAxis)

        oPlane2.CreateFromPointAndNormal(ExistingReferencePoints(m_RowCount), oVector)
        oEndPoint2.orthoProject(oPlane2)

        oVector.setFrom(SystemCS2.ZAxis)
        oVector.Normalize()
        oVector.Multiply(PurlinData.GaugeLine1 + (PurlinData.GaugeLine2) - (PurlinData.Height / 2.0))
        oEndPoint2.Add(oVector)

        ' Round Lok Apex Tie
        m_RoundLokApexTieRole = ConstructionHelpers.ConstructRole(RoundLokApexTieRoleName & "#1" & CStr(m_RowCount), CType(203, eClassType), False)
        ' Enabling the role's beam attributes comes before the beam is created with it.
        RoofAntiSagBase1.EnableBeamAttributes(m_RoundLokApexTieRole)

        ' The tie takes SystemCS1 as its CS and keeps the default reference axis.
        oApexTieRound = Me.ThisJoint.CreateStraightBeam(m_StrutData.ClassName, m_StrutData.SectionName, m_RoundLokApexTieRole, oStartPoint1, oEndPoint2, SystemCS1)

        oApexTieRound.Material = RoundLokApexTieMaterial
        oApexTieRound.Coating = RoundLokApexTieCoating
        oApexTieRound.Denotation = RoundLokApexTieName
        oApexTieRound.Note = RoundLokApexTieOthers
        If RoundLokApexTieCommodity <> "" Then
            oApexTieRound.ItemNumber = RoundLokApexTieCommodity
        End If
        ' The tie is the main part of this row and carries the RoundLok prefix and the lot or
        ' phase.
        oApexTieRound.IsMainPart = True
        oApexTieRound.MainPartPrefix = RoundLokApexTiePrefix

        oApexTieRound.Assembly = LotOrPhase

        ResultObjects.Add(oApexTieRound)

        'Shortening part

        'Beam Shortening at End
        oCTmpCS = New CS3d
        ' oPlane is created only here, since this method reuses one plane for both cuts.
        oPlane = New plane

        ' Both cutting planes are normal to the X axis of the tie's start CS. They are placed
        ' EndGap inside each end, in opposite senses.
        oCTmpCS.setFrom(oApexTieRound.getSysCSStart())
        origin.setFrom(oStartPoint1)
        oVector.setFrom(oCTmpCS.XAxis)
        oVector.Normalize()
        oVector.Multiply(m_StrutData.EndGap)
        origin.Add(oVector)

        ' This plane lies EndGap past oStartPoint1 and is applied to beam end 1.
        oPlane.CreateFromPointAndNormal(origin, oCTmpCS.XAxis)
        Dim bs As BeamShortening
        ' Each shortening is added to the results so it is handed to the joint with the tie.
        bs = oApexTieRound.addBeamShortening(CType(1, eBeamEnd), oPlane)
        ResultObjects.Add(bs)

        'Beam Shortening at Start
        origin.setFrom(oEndPoint2)
        ' The end-side plane sits EndGap back from oEndPoint2 and is applied to beam end 2.
        oVector.setFrom(oCTmpCS.XAxis)
        oVector.Normalize()
        oVector.Multiply(m_StrutData.EndGap)
        oVector.Multiply(-1.0)
        origin.Add(oVector)

        oPlane.CreateFromPointAndNormal(origin, oCTmpCS.XAxis)
        Dim bs1 As BeamShortening
        ' The second shortening is added to the results for the same reason.
        bs1 = oApexTieRound.addBeamShortening(CType(2, eBeamEnd), oPlane)
        ResultObjects.Add(bs1)


        ' Only when there are no existing members does the rule drill the purlins itself.
        If NumberOfExistingItems = 0 Then

            'This is meant for joints in the first elememt.. i.e. it is
            'excuted in case of no deciding factor usedd in the bay ( purlin/
            'sheeting rail)

            oCTmpCS.setFrom(SystemCS1)

            ' The hole pattern origin drops GaugeLine2/2 along Z from the tie point: for a gauge
            ' of 70, that is 35 below.
            oVector.setFrom(oCTmpCS.ZAxis)
            oVector.Normalize()
            oVector.Multiply(PurlinData.GaugeLine2 / 2.0)
            oVector.Multiply(-1.0)


            'add the offset of the purlin and the width of the UDL cleat
            origin.setFrom(oStartPoint1)
            ' The tie point is shifted by this offset before the CS is rotated and used for the
            ' pattern.
            origin.Add(oVector)
            oCTmpCS.Origin = origin

            oCTmpCS.RotateCSAroundX(Math.PI / 2)
            Dim H As Hole
            Dim oRole As Role
            oRole = Me.ThisJoint.CreateRole("Hole#1")
            ' Holes go in Purlin1 with the same diameter, pitch and gauge as the cleat holes.
            H = Purlin1.CreateHolePattern(oRole, CType(1, eHoleType), CType(2, ePatternArranger), m_StrutData.BoltDiameter + 2.0, CType(0, eBeamEnd), oCTmpCS)
            H.SetRectangularArrangerInfo(m_StrutData.HolesPitch_X, PurlinData.GaugeLine2, m_StrutData.HolesIn_X, m_StrutData.HolesIn_Y)
            ResultObjects.Add(H)

            ' Repeats the drilling for Purlin2 at the end point, in SystemCS2.
            oCTmpCS.setFrom(SystemCS2)

            oVector.setFrom(oCTmpCS.ZAxis)
            oVector.Normalize()
            oVector.Multiply(PurlinData.GaugeLine2 / 2.0)
            oVector.Multiply(-1.0)


            'add the offset of the purlin and the width of the UDL cleat
            origin.setFrom(oEndPoint2)
            origin.Add(oVector)
            oCTmpCS.Origin = origin

            oCTmpCS.RotateCSAroundX(Math.PI / 2)
            Dim H1 As Hole
            ' The "Hole#1" role created for Purlin1 is reused for this pattern.
            H1 = Purlin2.CreateHolePattern(oRole, CType(1, eHoleType), CType(2, ePatternArranger), m_StrutData.BoltDiameter + 2.0, CType(0, eBeamEnd), oCTmpCS)
            H1.SetRectangularArrangerInfo(m_StrutData.HolesPitch_X, PurlinData.GaugeLine2, m_StrutData.HolesIn_X, m_StrutData.HolesIn_Y)
            ResultObjects.Add(H1)


        End If

    End Sub

End Class
