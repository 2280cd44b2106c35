' Defines an abstract steel-automation rule that joins two purlins with ties, a cross member, bolt
' holes and a shop weld; the manufacturer type passed to the constructor selects the defaults
' table, the section-name prefix and a message prompt. Query collects the inputs in a fixed order:
' purlin 1, purlin 2, then either existing tie members whose section names carry the manufacturer
' prefix, or two rafters if no ties are given. CreateObjects indexes into that order. It
' re-validates the purlins against the support database, reads hole and section data through a
' chain of support tables, builds a coordinate system on each purlin, turns the chosen set-out
' into tie positions along the purlins, and creates the members for each position. Most results
' pass between the private steps through fields, so the steps must run in the order CreateObjects
' calls them.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports AstSTEELAUTOMATIONLib

#End Region


''' <summary>
''' MustInherit, so only a derived rule can be created; it must pass the manufacturer type, which
''' the constructor maps to its defaults table, prefix and prompt.
''' </summary>
Public MustInherit Class ApexTieLanriLor
    Inherits ASRuleBase

#Region "Rule First Version and Current Version"
    Private Const RULE_FIRST_VERSION As Integer = 1
    ''' <summary>
    ''' Assigned to the base Version property in the constructor.
    ''' </summary>
    Private Const CURRENT_RULE_VERSION As Integer = 1
#End Region

    ''' <summary>
    ''' The constructor assigns one of these to the base DefaultsTableName, depending on the
    ''' manufacturer type.
    ''' </summary>
    Const DEFAULT_TABLE_NAME_MIVIRA As String = "UK2_DFT_MiviraCRAccessories"
    Const DEFAULT_TABLE_NAME_JALVITIX As String = "UK2_DFT_JalvitixCRAccessories"


#Region "Prompts Constants"
    ''' <summary>
    ''' Prompt numbers resolved to text with DatabaseUtilities.GetGUIString; the selection numbers
    ''' are also passed to the selection helpers as their prompt.
    ''' </summary>
    Const FIRST_PURLIN_SELECTION As Integer = 83033
    Const SECOND_PURLIN_SELECTION As Integer = 83034
    Const EXISTING_TIE_SELECTION As Integer = 83035
    Const FIRST_RAFTER_SELECTION As Integer = 83036
    Const SECOND_RAFTER_SELECTION As Integer = 83037
    Const INVALID_MEMBER_SELECTION As Integer = 83038
    Const THE_SELECTED_MEMBER As Integer = 83039
    Const NOT_VALID_FOR_THIS_MACRO As Integer = 83040
    Const INVALID_SELECTION_SET As Integer = 83041
    Const THE_SELECTED_MEMBERS As Integer = 83042
    Const PURLINS_NOT_SAME_DEPTH As Integer = 83043
    Const PURLINS_NOT_SAME_PITCH As Integer = 83044
    Const PURLINS_NOT_VALID_ORIENTATION As Integer = 83054
    Const PURLINS_POSITION_ARE_INCORRECT As Integer = 83055
    Const ARE_NOT_PARALLEL As Integer = 83045
    Const ARE_NOT_SAME_STDS As Integer = 83046
    Const RESELECT_OR_CANCEL As Integer = 83562
    Const TIES_NOT_FROM_MANUFACTURER As Integer = 83048
    ''' <summary>
    ''' The constructor stores one of these in m_ManufacturerPromptNo, and Query appends its text to
    ''' the message shown when no selected tie matches the manufacturer.
    ''' </summary>
    Const MANUFACTURER_PROMPT_NUMBER_MIVIRA As Integer = 83049
    Const MANUFACTURER_PROMPT_NUMBER_JALVITIX As Integer = 83050
    Const RAFTERS_NOT_PARALLEL As Integer = 83051
    Const RESELECT_BUTTON As Integer = 83567
    Const CANCEL_BUTTON As Integer = 83568
    Const ALREADY_INCLUDED As Integer = 83056
#End Region


#Region "Constants "
    'CoCoon DB
    Friend Const SUPPORT_TBL_MAIN As String = "UK_SPT_CR_Accessories"
    ''' <summary>
    ''' These tables are chained in ReadValuesFromSPTTable: a value read from one row becomes the
    ''' search value or key for the next table.
    ''' </summary>
    Friend Const SUPPORT_TBL_STDS As String = "UK_SPT_CR_Accessories_Stds"
    Friend Const SUPPORT_TBL_TIES As String = "UK_SPT_CR_Accessories_Struts"
    Friend Const SUPPORT_TBL_SECTIONS As String = "UK_SPT_CR_Accessories_Sections"

    ''' <summary>
    ''' Role names used for the weld role and the hole role built in CreateTies.
    ''' </summary>
    Friend Const MODEL_ROLE_WELDS As String = "None"
    Friend Const MODEL_ROLE_HOLES As String = "None"


    ''' <summary>
    ''' The values this property can take are "MidSpan", "ThirdSpan" and "UserDefined", as handled
    ''' in CalcTiePositions.
    ''' </summary>
    Friend Const J1_TIE_POSITIONS As String = "ApexSystemType"
    ''' <summary>
    ''' Set-out distances measured from rafter 1 along the purlins; CalcTiePositions uses them only
    ''' for "UserDefined".
    ''' </summary>
    Friend Const J1_TIE_SETOUT_1_USER_DEFINED As String = "SettingOut1"
    Friend Const J1_TIE_SETOUT_2_USER_DEFINED As String = "SettingOut2"
    ''' <summary>
    ''' Written by CalcTiePositions as the span left over after the user set-outs, not read as
    ''' input.
    ''' </summary>
    Friend Const J1_TIE_SETOUT_3_USER_DEFINED As String = "SettingOut3"
    ''' <summary>
    ''' "Left" makes m_OffsetFactor +1 in CreateObjects; any other value makes it -1 and mirrors the
    ''' offset vector.
    ''' </summary>
    Friend Const J1_TIE_PLACEMENT As String = "ApexTiePlacement"
    ''' <summary>
    ''' Base of each tie role name; CreateTies appends "#" and the 1-based position index.
    ''' </summary>
    Friend Const JS_MODEL_ROLE_TIE As String = "ApexTieRoleName"
    ''' <summary>
    ''' Query records kDSExist when tie members were selected and kDSNotExist when rafters were
    ''' selected; ValidateMembers, CalcTiePositions, CreateTies and GetUserPages branch on it.
    ''' </summary>
    Friend Const JS_DESIGN_SYSTEM_EXIST As String = "DesignSystemExist"


    ''' <summary>
    ''' Non-persistent attributes that CreateOneTie copies onto every beam it creates.
    ''' </summary>
    Protected Const JD_TIE_MATERIAL As String = "ApexTieMaterial"
    Protected Const JD_TIE_COATING As String = "ApexTieCoating"
    Protected Const JD_TIE_NAME As String = "ApexTieName"
    Protected Const JD_TIE_COMMODITY As String = "ApexTieCommodity"
    Protected Const JD_TIE_PREFIX As String = "ApexTiePrefix"
#End Region

#Region "Declarations"

    ''' <summary>
    ''' Set once in the constructor and exposed through the read-only properties.
    ''' </summary>
    Private m_ManufacturerAndType As eManufacturerAndType
    Private m_ManufacturerString As String
    Private m_ManufacturerStringPrefix As String
    Private m_ManufacturerPromptNo As Integer

    ''' <summary>
    ''' One table object is shared by Query, ValidateSinglePurlin, ValidateMembers and
    ''' ReadValuesFromSPTTable; each search moves its current key, so columns must be read right
    ''' after the SetCurrentKey that selects the row.
    ''' </summary>
    Private m_MainSupportTable As New DSCODBCCOMLib.OdbcTable

    ''' <summary>
    ''' Height (column 4), thickness (column 5) and cleat (column 13) come from the purlin's main
    ''' support row; thickness is read only in ValidateMembers.
    ''' </summary>
    Private m_Purlin1 As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_Purlin1Height As Double
    Private m_Purlin1Thk As Double
    ''' <summary>
    ''' Built by CalcPurlinCSs, then moved along Z by CalcTiePositions (rafter case) or by the
    ''' offset in CreateTies (tie case).
    ''' </summary>
    Private m_Purlin1CS As New DSCGEOMCOMLib.CS3d
    ''' <summary>
    ''' Both purlins must have equal cleat values, and purlin 1's value is the search key into the
    ''' standards table.
    ''' </summary>
    Private m_Purlin1Cleat As String

    Private m_Purlin2Cleat As String
    Private m_Purlin2 As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_Purlin2Height As Double
    Private m_Purlin2Thk As Double
    Private m_Purlin2CS As New DSCGEOMCOMLib.CS3d
    ''' <summary>
    ''' Set only in the rafter case, from inputs 2 and 3.
    ''' </summary>
    Private m_Rafter1 As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_Rafter2 As AstSTEELAUTOMATIONLib.StraightBeam

    ''' <summary>
    ''' Number of existing tie members (inputs minus the two purlins); while it is above zero,
    ''' CreateHoles adds no holes but still moves the hole CS.
    ''' </summary>
    Private m_NoOfTies As Integer = 0

    ''' <summary>
    ''' Read by ReadValuesFromSPTTable from the ties and sections tables and used by CalcPurlinCSs,
    ''' SetPurlinOrigin, CreateHoles and CreateOneTie.
    ''' </summary>
    Private m_TieSectionName As String
    Private m_TieSectionClass As String
    Private m_GaugeLine1 As Double
    Private m_GaugeLine2 As Double
    Private m_HoleShape As String
    Private m_NoOfHolesColumn As Integer
    Private m_NoOfGaugeLine As Integer
    Private m_PitchHolesColumn As Double
    Private m_PointRefFactor As Double
    Private m_BoltDia As Double

    ''' <summary>
    ''' Half the hole column pitch along purlin 1's final Z axis, signed by m_OffsetFactor; for
    ''' example a pitch of 70 with "Left" gives 35 along +Z.
    ''' </summary>
    Private m_OffsetVector As New DSCGEOMCOMLib.Vector3d
    Private m_OffsetFactor As Double = 0


    ''' <summary>
    ''' Signed distances along purlin 1's CS Z axis; CreateTies builds one set of ties, holes and
    ''' weld for each entry.
    ''' </summary>
    Private m_TiePositions As New Collection


    ''' <summary>
    ''' Everything the rule creates is added here, and CreateObjects hands it to
    ''' ThisJoint.CreatedObjects.
    ''' </summary>
    Private m_OutPutObjs As AstSTEELAUTOMATIONLib.AstObjectsArr

    ''' <summary>
    ''' Rebuilt for each tie position in CreateTies; CreateOneTie always uses the current value.
    ''' </summary>
    Private m_TieRole As AstSTEELAUTOMATIONLib.Role
    Private m_HoleRole As AstSTEELAUTOMATIONLib.Role

#End Region


#Region "Public Properties"

    Public ReadOnly Property ManufacturerAndType() As eManufacturerAndType
        Get
            Return m_ManufacturerAndType
        End Get
    End Property

    Public ReadOnly Property ManufacturerString() As String
        Get
            Return m_ManufacturerString
        End Get
    End Property

    Public ReadOnly Property ManufacturerStringPrefix() As String
        Get
            Return m_ManufacturerStringPrefix
        End Get
    End Property


    ''' <summary>
    ''' Prompt number whose text names the manufacturer in the no-matching-ties message.
    ''' </summary>
    Public ReadOnly Property ManufacturerPromptNo() As Integer
        Get
            Return m_ManufacturerPromptNo
        End Get
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Stores the manufacturer settings and registers the joint properties with their defaults; any
    ''' failure shows the message and raises CancelRuleException. A type that matches neither case
    ''' leaves the manufacturer fields at their default values.
    ''' </summary>
    Public Sub New(ByVal currentType As eManufacturerAndType)
        Try
            'Set manufacturer type
            m_ManufacturerAndType = currentType
            Select Case m_ManufacturerAndType
                Case eManufacturerAndType.kMivira
                    DefaultsTableName = DEFAULT_TABLE_NAME_MIVIRA
                    m_ManufacturerStringPrefix = "MINELIA"
                    m_ManufacturerString = "Mivira"
                    m_ManufacturerPromptNo = MANUFACTURER_PROMPT_NUMBER_MIVIRA
                Case eManufacturerAndType.kJalvitix
                    DefaultsTableName = DEFAULT_TABLE_NAME_JALVITIX
                    m_ManufacturerStringPrefix = "TELROZA"
                    m_ManufacturerString = "Jalvitix"
                    m_ManufacturerPromptNo = MANUFACTURER_PROMPT_NUMBER_JALVITIX

            End Select

            Version = CURRENT_RULE_VERSION

            ' Persistent entries describe the joint set-up; the non-persistent tie attributes
            ' start as placeholders.
            JointProperties.Add(JS_MODEL_ROLE_TIE, "Cold_Rolled_Acc", ePersistency.kSPersistent, 1, Nothing, True, False)
            JointProperties.Add(JS_DESIGN_SYSTEM_EXIST, eDesignSystemExist.kDSExist, ePersistency.kSPersistent, 1, Nothing, False, False)

            JointProperties.Add(J1_TIE_POSITIONS, "MidSpan", ePersistency.kSPersistent, 1, Nothing, True, False)
            ' Set-outs must be non-negative; SettingOut1 defaults to 1000 and SettingOut2 to 0, so
            ' by default "UserDefined" yields one tie.
            JointProperties.Add(J1_TIE_SETOUT_1_USER_DEFINED, 1000.0, ePersistency.kSPersistent, 1, New NonNegativeValidation, True, False)
            JointProperties.Add(J1_TIE_SETOUT_2_USER_DEFINED, 0.0, ePersistency.kSPersistent, 1, New NonNegativeValidation, True, False)
            JointProperties.Add(J1_TIE_SETOUT_3_USER_DEFINED, 0.0, ePersistency.kSPersistent, 1, New NonNegativeValidation, False, False)
            JointProperties.Add(J1_TIE_PLACEMENT, "Left", ePersistency.kSPersistent, 1, Nothing, True, False)
            JointProperties.Add(JD_TIE_MATERIAL, "-", ePersistency.kSNonPersistent, 1, Nothing, True, False)
            JointProperties.Add(JD_TIE_COATING, "-", ePersistency.kSNonPersistent, 1, Nothing, True, False)
            JointProperties.Add(JD_TIE_NAME, "", ePersistency.kSNonPersistent, 1, Nothing, True, False)
            JointProperties.Add(JD_TIE_COMMODITY, "", ePersistency.kSNonPersistent, 1, Nothing, True, False)
            JointProperties.Add(JD_TIE_PREFIX, "AT", ePersistency.kSNonPersistent, 1, Nothing, True, False)
        Catch ex As Exception
            ' Whatever goes wrong while setting up, the user sees the message and the rule is
            ' cancelled.
            MsgBox(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Collects inputs interactively. Each purlin prompt repeats until the member passes validation
    ''' or the user presses Cancel; Cancel throws a plain Exception, which the outer handler turns
    ''' into CancelRuleException.
    ''' </summary>
    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
        Try
            MyBase.Query(pAstUI)
            Dim pFirstPurlin As AstSTEELAUTOMATIONLib.StraightBeam
            Dim pSecondPurlin As AstSTEELAUTOMATIONLib.StraightBeam
            Dim pTempObjs As AstSTEELAUTOMATIONLib.AstObjectsArr
            Dim pTiesObjs As AstSTEELAUTOMATIONLib.AstObjectsArr

            ' pTiesObjs accumulates the final joint inputs in order; pTempObjs only holds the raw
            ' multi-selection.
            pTiesObjs = ThisJoint.CreateObjectsArray
            pTempObjs = ThisJoint.CreateObjectsArray
            Dim bmoreLoop As Boolean
            Dim retResult As AstSTEELAUTOMATIONLib.eUIErrorCodes
            Dim retSearch As Object
            bmoreLoop = True
            Dim strErr2 As String
            Dim strErr As String
            Dim answer As ASMessageBoxResults

            While (bmoreLoop = True)
                SelectSingleObject(pAstUI, eClassType.kStraightBeamType, m_Purlin1, FIRST_PURLIN_SELECTION, True)
                ' The result is the row key of the matching support table row; any value above
                ' zero counts as found.
                retSearch = ValidateSinglePurlin(m_Purlin1)

                If retSearch > 0 Then
                    'FILL UP VALUES HERE
                    bmoreLoop = False
                    ' Height and cleat are stored now because ValidateTwoPurlins compares them
                    ' against purlin 2's values.
                    m_MainSupportTable.SetCurrentKey(retSearch)
                    m_Purlin1Height = m_MainSupportTable.GetAt(4)
                    m_Purlin1Cleat = m_MainSupportTable.GetAt(13)
                Else
                    strErr = DatabaseUtilities.GetGUIString(INVALID_MEMBER_SELECTION)
                    ' Message names the rejected profile's run name and offers Reselect or Cancel.
                    strErr2 = DatabaseUtilities.GetGUIString(THE_SELECTED_MEMBER) & " " & m_Purlin1.getProfType().getRunname() & " " & DatabaseUtilities.GetGUIString(NOT_VALID_FOR_THIS_MACRO) & vbCrLf & DatabaseUtilities.GetGUIString(RESELECT_OR_CANCEL)
                    answer = ASMessageBox.Show( _
                    strErr2, strErr, _
                    Windows.Forms.MessageBoxIcon.Exclamation, _
                    DatabaseUtilities.GetGUIString(RESELECT_BUTTON), _
                    DatabaseUtilities.GetGUIString(CANCEL_BUTTON), "")

                    ' Button2 is the Cancel button; the bare Exception ends in the outer Catch,
                    ' which cancels the rule.
                    If answer = ASMessageBoxResults.Button2 Then
                        Throw New Exception
                    End If
                    bmoreLoop = True
                End If
            End While

            pTiesObjs.Add(m_Purlin1)

            bmoreLoop = True
            While (bmoreLoop = True)
                retResult = Nothing
                retResult = SelectSingleObject(pAstUI, eClassType.kStraightBeamType, m_Purlin2, SECOND_PURLIN_SELECTION, True)
                Dim retValue As Boolean = True

                strErr2 = ""
                strErr = ""

                ' Selecting the same member twice is rejected before any database lookup.
                If m_Purlin1.Id = m_Purlin2.Id Then
                    strErr = DatabaseUtilities.GetGUIString(INVALID_MEMBER_SELECTION)
                    strErr2 = DatabaseUtilities.GetGUIString(THE_SELECTED_MEMBER) & " " & DatabaseUtilities.GetGUIString(ALREADY_INCLUDED)
                    retValue = False
                End If

                If retValue = True Then

                    retSearch = ValidateSinglePurlin(m_Purlin2)

                    ' On a match, purlin 2's height and cleat are loaded for the pair checks.
                    If retSearch > 0 Then
                        'FILL UP VALUES HERE
                        m_MainSupportTable.SetCurrentKey(retSearch)
                        m_Purlin2Height = m_MainSupportTable.GetAt(4)
                        m_Purlin2Cleat = m_MainSupportTable.GetAt(13)
                    Else
                        strErr = DatabaseUtilities.GetGUIString(INVALID_MEMBER_SELECTION)
                        strErr2 = DatabaseUtilities.GetGUIString(THE_SELECTED_MEMBER) & " " & m_Purlin2.getProfType().getRunname() & " " & DatabaseUtilities.GetGUIString(NOT_VALID_FOR_THIS_MACRO)
                        retValue = False
                    End If
                End If

                If retValue = True Then
                    ' ValidateTwoPurlins replaces strErr2 and strErr with its own message and
                    ' caption, which lists the first failing check.
                    retValue = ValidateTwoPurlins(m_Purlin1, m_Purlin2, strErr2, strErr)
                End If

                If retValue = False Then
                    ' The reselect question is appended to whichever message failed.
                    strErr2 &= vbCrLf & DatabaseUtilities.GetGUIString(RESELECT_OR_CANCEL)
                    answer = ASMessageBox.Show( _
                                        strErr2, strErr, _
                                        Windows.Forms.MessageBoxIcon.Exclamation, _
                                        DatabaseUtilities.GetGUIString(RESELECT_BUTTON), _
                                        DatabaseUtilities.GetGUIString(CANCEL_BUTTON), "")

                    If answer = ASMessageBoxResults.Button2 Then
                        Throw New Exception
                    Else
                        bmoreLoop = True
                    End If
                Else
                    bmoreLoop = False
                End If
            End While

            pTiesObjs.Add(m_Purlin2)


            ' Selecting existing ties is optional: a COMException with either of the two codes
            ' below falls through to rafter selection, while any other outcome either finishes the
            ' query here or cancels it.
            Try
                Dim pStatus As AstSTEELAUTOMATIONLib.eUIErrorCodes
                pStatus = Nothing
                pStatus = SelectMultipleObjects(pAstUI, eClassType.kStraightBeamType, pTempObjs, EXISTING_TIE_SELECTION, True)

                Dim TieCount As Integer = 0

                ' Only members whose section name starts with the manufacturer prefix are kept as
                ' ties; other selected members are dropped.
                For Each pStrBm1 As AstSTEELAUTOMATIONLib.StraightBeam In pTempObjs
                    If pStrBm1.getProfType.getSectionName.StartsWith(m_ManufacturerStringPrefix) Then
                        pTiesObjs.Add(pStrBm1)
                        TieCount += 1
                    End If
                Next

                ' If the selection holds no matching tie, the message goes to the command prompt
                ' and a plain Exception is thrown; it is not a COMException, so it skips the
                ' rafter branch and cancels the rule.
                If TieCount = 0 Then
                    strErr = DatabaseUtilities.GetGUIString(TIES_NOT_FROM_MANUFACTURER) & " " & DatabaseUtilities.GetGUIString(m_ManufacturerPromptNo)
                    AsAcadCommandPrompt(strErr)
                    Throw New Exception(strErr)
                End If

                ' Marks the existing-ties mode before the inputs are stored.
                Me(JS_DESIGN_SYSTEM_EXIST).Value = eDesignSystemExist.kDSExist

                ThisJoint.InputObjects = pTiesObjs

                ' Leaving here means the rafter branch below runs only after a swallowed COM
                ' error.
                Exit Sub
            Catch exp As COMException
                If exp.ErrorCode = ASErrorCodes.InputErrorCode Or exp.ErrorCode = 909995 Then
                    ' if you get TOO FEW error then let query continue

                Else
                    Throw
                End If
            End Try

            ' Rafter mode: inputs 2 and 3 will be the two rafters.
            Me(JS_DESIGN_SYSTEM_EXIST).Value = eDesignSystemExist.kDSNotExist

            'Get the first rafter
            SelectSingleObject(pAstUI, eClassType.kStraightBeamType, pFirstPurlin, FIRST_RAFTER_SELECTION, True)

            ' The first rafter, held in pFirstPurlin, becomes input 2.
            pTiesObjs.Add(pFirstPurlin)

            ' Here strErr is the message and strErr2 the caption, the reverse of the loops above;
            ' the Show call below passes them in that order.
            strErr2 = DatabaseUtilities.GetGUIString(INVALID_MEMBER_SELECTION)
            strErr = DatabaseUtilities.GetGUIString(THE_SELECTED_MEMBER) & " " & DatabaseUtilities.GetGUIString(ALREADY_INCLUDED) & vbCrLf & DatabaseUtilities.GetGUIString(RESELECT_OR_CANCEL)

            bmoreLoop = True
            While (bmoreLoop = True)
                SelectSingleObject(pAstUI, eClassType.kStraightBeamType, pSecondPurlin, SECOND_RAFTER_SELECTION, True)

                ' Only a repeat of the first rafter is rejected here; ValidateMembers checks later
                ' that the rafters are parallel.
                If pSecondPurlin.Id = pFirstPurlin.Id Then

                    answer = ASMessageBox.Show( _
                         strErr, strErr2, _
                         Windows.Forms.MessageBoxIcon.Exclamation, _
                         DatabaseUtilities.GetGUIString(RESELECT_BUTTON), _
                         DatabaseUtilities.GetGUIString(CANCEL_BUTTON), "")

                    If answer = ASMessageBoxResults.Button2 Then
                        Throw New Exception
                    Else
                        bmoreLoop = True
                    End If

                Else
                    bmoreLoop = False
                End If
            End While

            pTiesObjs.Add(pSecondPurlin)
            ThisJoint.InputObjects = pTiesObjs

        Catch exp As COMException
            Dim strError As New String("")
            strError = exp.Message
            ' Abort and input errors cancel without a message; any other COM error is shown before
            ' cancelling.
            If exp.ErrorCode = ASErrorCodes.InputAbortCode Or exp.ErrorCode = ASErrorCodes.InputErrorCode Then
                Throw New CancelRuleException
            Else
                MsgBox(strError, MsgBoxStyle.Exclamation, DatabaseUtilities.GetUPSString(ApplicationPrompt))
                Throw New CancelRuleException
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, DatabaseUtilities.GetUPSString(ApplicationPrompt))
            Throw New CancelRuleException
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds all output from the stored inputs. Order matters: validation loads purlin data, the
    ''' table read loads hole data, the placement sets the offset sign, and only then are the CSs,
    ''' positions and members built.
    ''' </summary>
    Public Overrides Sub CreateObjects()
        Try
            MyBase.CreateObjects()
            ' A new output array each run; every created beam, hole, weld and shortening is added
            ' to it.
            m_OutPutObjs = ThisJoint.CreateObjectsArray

            'Read values from the table
            m_MainSupportTable.SetCurrent(SUPPORT_TBL_MAIN)

            'Set the calculated values
            m_Purlin1 = ThisJoint.InputObjects(0)
            ' The purlins are always the first two inputs, as Query stores them.
            m_Purlin2 = ThisJoint.InputObjects(1)

            ' Re-checks both purlins and reloads height, thickness and cleat, and either loads the
            ' rafters or counts the existing ties.
            ValidateMembers()

            ' Must run before CalcPurlinCSs, which uses the pitch, gauge lines and bolt diameter
            ' read here.
            ReadValuesFromSPTTable()

            'Initialize m_OffsetFactor
            If Me(J1_TIE_PLACEMENT).Value = "Left" Then
                ' Must be set before CalcPurlinCSs, which multiplies m_OffsetVector by this
                ' factor.
                m_OffsetFactor = 1
            Else
                m_OffsetFactor = -1
            End If

            CalcPurlinCSs()

            ' In the rafter case this also moves both purlin CSs to rafter 1, so it has to follow
            ' CalcPurlinCSs and precede CreateTies.
            CalcTiePositions()

            CreateTies()

            ThisJoint.CreatedObjects = m_OutPutObjs

            ThisJoint.SaveData(Me)

            Dialogs.UpdateDisplays()

        Catch ex As Exception
            ' On any failure the driven construction is updated with Updateable switched off, the
            ' message goes to the command prompt, and the rule is cancelled.
            ThisJoint.Updateable = False
            ThisJoint.UpdateDrivenConstruction()
            ThisJoint.Updateable = True
            AsAcadCommandPrompt(ex.Message)
            Throw New CancelRuleException
        End Try
    End Sub


    ''' <summary>
    ''' Chooses the dialog title prompt by manufacturer type and the first-page bitmap by input
    ''' mode, then adds the ApexTieDesignSystem page before the base class adds its own pages.
    ''' </summary>
    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            Select Case m_ManufacturerAndType
                Case eManufacturerAndType.kMivira
                    ApplicationPrompt = 83250
                Case eManufacturerAndType.kJalvitix
                    ApplicationPrompt = 83255
            End Select
            Dialogs.MainTitle = ApplicationPrompt

            ' Rafter mode and existing-ties mode show different first-page bitmaps.
            If Me(JS_DESIGN_SYSTEM_EXIST).Value = eDesignSystemExist.kDSNotExist Then

                Dialogs.FirstPageBitmap = 20448
            Else
                Dialogs.FirstPageBitmap = 20447

            End If

            Dialogs.Add(New ApexTieDesignSystem, 83249)

            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch ex As Exception
            ' Any error while building the pages cancels the rule without a message.
            Throw New CancelRuleException
        End Try
    End Sub

#Region "Private Methods"

    'this function is necessary to fire any prompts if needed
    Private Function ValidateSinglePurlin(ByVal PurlinMem As AstSTEELAUTOMATIONLib.StraightBeam)

        'CoCoon DB
        m_MainSupportTable.SetCurrent(SUPPORT_TBL_MAIN)
        m_MainSupportTable.SetCurrentKey(-1)

        ' Search filters on section name (column 2), manufacturer string (column 3) and column 11
        ' equal to 1, and its result is returned as the row key; callers pass it to SetCurrentKey
        ' only when it is above zero.
        With m_MainSupportTable
            .AddSearchCriteria(2, PurlinMem.getProfType.getSectionName)
            .AddSearchCriteria(3, m_ManufacturerString)
            .AddSearchCriteria(11, 1)
        End With

        Return m_MainSupportTable.Search()
    End Function

    ''' <summary>
    ''' Runs the pair checks in order, each only while all earlier ones passed, so at most one
    ''' reason is appended to DiaDisplay before it returns False. It relies on both purlins' heights
    ''' and cleats already being loaded into the fields.
    ''' </summary>
    Private Function ValidateTwoPurlins(ByVal Purlin1 As AstSTEELAUTOMATIONLib.StraightBeam, ByVal purlin2 As AstSTEELAUTOMATIONLib.StraightBeam, ByRef DiaDisplay As String, ByRef DiaCaption As String) As Boolean

        Dim ValidSelection As Boolean = True

        DiaDisplay = DatabaseUtilities.GetGUIString(THE_SELECTED_MEMBERS)
        DiaCaption = DatabaseUtilities.GetGUIString(INVALID_SELECTION_SET)

        'Check for parallel purlins
        If ValidSelection Then
            ' Parallelism is judged on the direction vectors of the two beams' Y reference axes
            ' (see IsParallel).
            If Not IsParallel(Purlin1, purlin2) Then
                DiaDisplay &= vbCrLf & DatabaseUtilities.GetGUIString(ARE_NOT_PARALLEL)
                ValidSelection = False
            End If
        End If

        'Check for same depth
        If ValidSelection = True Then
            ' Heights are compared for exact equality as read from the support table.
            If m_Purlin1Height <> m_Purlin2Height Then
                DiaDisplay &= vbCrLf & DatabaseUtilities.GetGUIString(PURLINS_NOT_SAME_DEPTH)
                ValidSelection = False
            End If
        End If

        'Check for same pitch
        Dim WCS2Pt As New DSCGEOMCOMLib.Vector3d
        Dim Axis As New DSCGEOMCOMLib.Vector3d
        If ValidSelection Then
            ' The normalised sum of both purlins' Z axes must point along global +Z. For Z axes
            ' (sin a, 0, cos a) and (-sin a, 0, cos a) the sum is (0, 0, 2 cos a), which passes;
            ' with unequal angles the sum leans sideways and fails.
            GetBiSectVect(Purlin1, purlin2, WCS2Pt, 3)
            Axis.x = 0
            Axis.y = 0
            Axis.z = 1
            WCS2Pt.Normalize()
            If Not WCS2Pt.IsCodirectionalWith(Axis) Then
                DiaDisplay &= vbCrLf & DatabaseUtilities.GetGUIString(PURLINS_NOT_SAME_PITCH)
                ValidSelection = False
            End If
        End If

        ' The same bisector test is then applied to the purlins' Y axes against +Z.
        GetBiSectVect(Purlin1, purlin2, WCS2Pt, 2)

        'Check for top orientation
        If ValidSelection Then
            If Not WCS2Pt.IsCodirectionalWith(Axis) Then
                DiaDisplay &= vbCrLf & DatabaseUtilities.GetGUIString(PURLINS_NOT_VALID_ORIENTATION)
                ValidSelection = False
            End If
        End If

        If ValidSelection Then
            'validate back line position
            'taking cross sectional height
            Dim Point1 As New DSCGEOMCOMLib.Point3d
            Dim Point2 As New DSCGEOMCOMLib.Point3d
            Dim VectorBetweenPt As New DSCGEOMCOMLib.Vector3d
            ' The gap between the two purlins' X reference points is projected onto the plane
            ' normal to their bisected X axis, so only its cross-section part remains. That part
            ' must have no vertical component (|dot| at most 0.0001): a normalised gap of (1, 0,
            ' 0) passes, while one of (0.999, 0, 0.05) fails.
            GetBiSectVect(Purlin1, purlin2, WCS2Pt, 1)
            Point1 = Purlin1.BeamRefAxis(eProfRefAxis.kXAxis, WCS2Pt)
            Point2 = purlin2.BeamRefAxis(eProfRefAxis.kXAxis, WCS2Pt)
            VectorBetweenPt = Point1.Subtract(Point2)
            Dim pN1 As New DSCGEOMCOMLib.plane
            pN1.CreateFromPointAndNormal(Point1, WCS2Pt)
            VectorBetweenPt.Project(pN1)
            VectorBetweenPt.Normalize()
            Dim dDotProduct As Double
            dDotProduct = VectorBetweenPt.DotProduct(Axis)
            If Math.Abs(dDotProduct) > 0.0001 Then
                'if vectors are perpandicular then 0
                'if vector are parallel then 1 or -1
                DiaDisplay &= vbCrLf & DatabaseUtilities.GetGUIString(PURLINS_POSITION_ARE_INCORRECT)
                ValidSelection = False
            End If
        End If


        'Check if the Angle Std Location of the two purlins are the same
        If ValidSelection Then
            ' Both purlins must carry the same cleat value from the support table.
            If m_Purlin1Cleat.CompareTo(m_Purlin2Cleat) <> 0 Then
                DiaDisplay &= vbCrLf & DatabaseUtilities.GetGUIString(ARE_NOT_SAME_STDS)

                ValidSelection = False
            End If
        End If

        Return ValidSelection
    End Function

    ''' <summary>
    ''' Takes each purlin's start CS, applies SetMirrCS, and picks the X, Y or Z axis (1, 2 or 3;
    ''' any other value means X). It sums the two axes, normalises the sum and writes it into the
    ''' caller's Vect with setFrom. For example, X axes (1,0,0) and (0,1,0) give (0.707, 0.707, 0).
    ''' </summary>
    Private Sub GetBiSectVect(ByVal Purlin1 As AstSTEELAUTOMATIONLib.StraightBeam, ByVal purlin2 As AstSTEELAUTOMATIONLib.StraightBeam, ByRef Vect As DSCGEOMCOMLib.Vector3d, ByVal AxisType As Integer)
        Dim Purlin1CS As DSCGEOMCOMLib.CS3d
        Dim Purlin2CS As DSCGEOMCOMLib.CS3d
        Dim BiSectVect As New DSCGEOMCOMLib.Vector3d
        Dim Purlin1Vect As New DSCGEOMCOMLib.Vector3d
        Dim Purlin2Vect As New DSCGEOMCOMLib.Vector3d

        Purlin1CS = New DSCGEOMCOMLib.CS3d
        Purlin1CS = Purlin1.getSysCSStart
        SetMirrCS(Purlin1, Purlin1CS)

        Purlin2CS = New DSCGEOMCOMLib.CS3d
        Purlin2CS = purlin2.getSysCSStart
        SetMirrCS(purlin2, Purlin2CS)

        Select Case AxisType
            Case 1 'X Axis
                Purlin1Vect = Purlin1CS.XAxis
                Purlin2Vect = Purlin2CS.XAxis
            Case 2 'Y Axis
                Purlin1Vect = Purlin1CS.YAxis
                Purlin2Vect = Purlin2CS.YAxis
            Case 3 'Z Axis
                Purlin1Vect = Purlin1CS.ZAxis
                Purlin2Vect = Purlin2CS.ZAxis
            Case Else
                Purlin1Vect = Purlin1CS.XAxis
                Purlin2Vect = Purlin2CS.XAxis
        End Select
        BiSectVect = Purlin1Vect.Add(Purlin2Vect)
        BiSectVect.Normalize()
        Vect.setFrom(BiSectVect)
    End Sub

    ''' <summary>
    ''' Creation-time validation: each failure throws an Exception whose text CreateObjects prints
    ''' before cancelling. Unlike Query, it also reads purlin thickness.
    ''' </summary>
    Private Sub ValidateMembers()

        Dim ret As Boolean
        Dim strDia As String
        Dim strCap As String
        Try

            strCap = New String("")
            strDia = New String("")

            ' The message is built before the lookup so that it can name the purlin's profile.
            strCap = DatabaseUtilities.GetGUIString(83052) & " " & _
                                        m_Purlin1.getProfType.getRunname & " " & _
                                        DatabaseUtilities.GetGUIString(NOT_VALID_FOR_THIS_MACRO)

            Dim retSearch = ValidateSinglePurlin(m_Purlin1)

            If Not retSearch > 0 Then
                Throw New Exception(strCap)
            Else
                'FILL UP VALUES HERE
                m_MainSupportTable.SetCurrentKey(retSearch)
                m_Purlin1Height = m_MainSupportTable.GetAt(4)
                m_Purlin1Thk = m_MainSupportTable.GetAt(5)
                m_Purlin1Cleat = m_MainSupportTable.GetAt(13)
            End If

            strCap = DatabaseUtilities.GetGUIString(83053) & " " & _
            m_Purlin2.getProfType.getRunname & " " & _
            DatabaseUtilities.GetGUIString(NOT_VALID_FOR_THIS_MACRO)

            retSearch = ValidateSinglePurlin(m_Purlin2)

            If Not retSearch > 0 Then
                Throw New Exception(strCap)
            Else
                'FILL UP VALUES HERE
                m_MainSupportTable.SetCurrentKey(retSearch)
                m_Purlin2Height = m_MainSupportTable.GetAt(4)
                m_Purlin2Thk = m_MainSupportTable.GetAt(5)
                m_Purlin2Cleat = m_MainSupportTable.GetAt(13)
            End If

            ' strCap is passed as DiaDisplay, so the thrown message is the pair-check text that
            ' names the failed check.
            ret = ValidateTwoPurlins(m_Purlin1, m_Purlin2, strCap, strDia)
            If Not ret Then
                Throw New Exception(strCap)
            End If

            ' In rafter mode, inputs 2 and 3 are the rafters and must be parallel; otherwise every
            ' input after the two purlins is counted as an existing tie.
            If Me(JS_DESIGN_SYSTEM_EXIST).Value = eDesignSystemExist.kDSNotExist Then

                m_Rafter1 = ThisJoint.InputObjects(2)
                m_Rafter2 = ThisJoint.InputObjects(3)

                If Not IsParallel(m_Rafter1, m_Rafter2) Then
                    Throw New Exception(DatabaseUtilities.GetGUIString(RAFTERS_NOT_PARALLEL))
                End If
            Else
                m_NoOfTies = ThisJoint.InputObjects.Count - 2
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' BeamRefAxis writes each beam's Y reference axis direction into the supplied vector (its
    ''' returned point is ignored), and IsParallelWith decides the result.
    ''' </summary>
    Private Function IsParallel(ByVal Member1 As AstSTEELAUTOMATIONLib.IStraightBeam, ByVal Member2 As AstSTEELAUTOMATIONLib.IStraightBeam) As Boolean
        Dim Member1Vect As New DSCGEOMCOMLib.Vector3d
        Member1.BeamRefAxis(eProfRefAxis.kYAxis, Member1Vect)
        Dim Member2Vect As New DSCGEOMCOMLib.Vector3d
        Member2.BeamRefAxis(eProfRefAxis.kYAxis, Member2Vect)

        If Member1Vect.IsParallelWith(Member2Vect) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Walks the support tables in sequence: the main row for purlin 1's section gives the cleat
    ''' and gauge data; the standards row for that cleat gives a standard and a depth; these form
    ''' the ties key; and the ties row names the sections row.
    ''' </summary>
    Private Sub ReadValuesFromSPTTable()

        ' Only purlin 1's section is looked up; ValidateTwoPurlins has already required both
        ' purlins to have equal height and cleat.
        m_MainSupportTable.AddSearchCriteria(2, m_Purlin1.getProfType.getSectionName)

        Dim GaugeLine1 As Integer

        Dim strKey As String

        'New code changes

        'Get the cleat values and the gauge line positions ONLY for restrained ties

        Dim SagStdsTable As New DSCODBCCOMLib.OdbcTable
        Dim nSagStdsKey As Object
        Dim nMainSptKey As Object
        Dim strSagStd As String
        Dim nDepth As Integer
        Dim strCleat As String

        nMainSptKey = m_MainSupportTable.Search()

        Try
            m_MainSupportTable.SetCurrentKey(nMainSptKey)
        Catch exp As COMException
            Throw exp
        End Try

        strCleat = m_MainSupportTable.GetAt(13)

        ' Gauge lines from columns 7 and 8 place the origin in SetPurlinOrigin and space the hole
        ' rows in CreateHoles.
        m_GaugeLine1 = m_MainSupportTable.GetAt(7)
        m_GaugeLine2 = m_MainSupportTable.GetAt(8)

        ' Column 14 is an integer multiplier that is combined with the standards depth to form the
        ' ties key.
        GaugeLine1 = m_MainSupportTable.GetAt(14)

        ' The standards row must match the cleat, "Roof_Apex_Tie" and "Restrained".
        SagStdsTable.SetCurrent(SUPPORT_TBL_STDS)
        SagStdsTable.AddSearchCriteria(1, strCleat)
        SagStdsTable.AddSearchCriteria(2, "Roof_Apex_Tie")
        SagStdsTable.AddSearchCriteria(3, "Restrained")
        nSagStdsKey = SagStdsTable.Search

        Try
            SagStdsTable.SetCurrentKey(nSagStdsKey)
            strSagStd = SagStdsTable.GetAt(5)
        Catch exp As COMException
            Throw exp
        End Try

        nDepth = SagStdsTable.GetAt(4)

        ' Example: if the standard is "S1", the multiplier is 2 and the depth is 3, the key is
        ' "S1_6".
        strKey = strSagStd & "_" & (GaugeLine1 * nDepth).ToString
        'End of new code changes

        Dim TieStructs As New DSCODBCCOMLib.OdbcTable
        TieStructs.SetCurrent(SUPPORT_TBL_TIES)
        ' The ties row is selected directly by key rather than by search.
        TieStructs.SetCurrentKey(strKey)

        ' Hole shape, hole counts, pitch, reference factor and bolt diameter drive CreateHoles and
        ' the offset vector.
        m_HoleShape = TieStructs.GetAt(6)
        m_NoOfHolesColumn = TieStructs.GetAt(7)
        m_NoOfGaugeLine = TieStructs.GetAt(8)
        m_PitchHolesColumn = TieStructs.GetAt(9)
        m_PointRefFactor = TieStructs.GetAt(14)
        m_BoltDia = TieStructs.GetAt(20)

        Dim TieSections As New DSCODBCCOMLib.OdbcTable
        TieSections.SetCurrent(SUPPORT_TBL_SECTIONS)
        ' Column 1 of the ties row is the key into the sections table, which provides the section
        ' name and class passed to CreateStraightBeam.
        TieSections.SetCurrentKey(TieStructs.GetAt(1))

        m_TieSectionName = TieSections.GetAt(1)
        m_TieSectionClass = TieSections.GetAt(2)

    End Sub

    ''' <summary>
    ''' Rebuilds both purlin CSs so their axes relate to input 2 and to each other, turns both if
    ''' needed so their Z axes point the way set by the outer-CS comparison, then computes the
    ''' offset vector and the two contact origins.
    ''' </summary>
    Private Sub CalcPurlinCSs()
        Dim pN As New DSCGEOMCOMLib.plane
        Dim pTempCS As AstSTEELAUTOMATIONLib.ICS3d
        Dim opnCS As New DSCGEOMCOMLib.Vector3d
        Dim clsCS As New DSCGEOMCOMLib.Vector3d
        ' Input 2 is rafter 1 in rafter mode, but the first existing tie in ties mode.
        Dim Rafter1 As AstSTEELAUTOMATIONLib.StraightBeam = ThisJoint.InputObjects(2)

        Dim bopen As Integer = Nothing

        pTempCS = Rafter1.GetOuterCS(m_Purlin1, bopen)
        opnCS = pTempCS.ZAxis

        m_Purlin1CS = m_Purlin1.getSysCSStart()
        SetMirrCS(m_Purlin1, m_Purlin1CS)

        Dim Purlin1Y As New DSCGEOMCOMLib.Vector3d
        ' The original Y axis is kept because the CS axes are overwritten below; it is used for
        ' the orientation test and the origin search.
        Purlin1Y.setFrom(m_Purlin1CS.YAxis)

        'IMPORTANT TO ASSUME MEMBER 1 DEFINES WHAT IS OPEN
        Dim Axis As New DSCGEOMCOMLib.Vector3d
        Dim Purlin1AxisZ As New DSCGEOMCOMLib.Vector3d

        ' replace beam2 with rafter 1
        ' replace F=1 with b open done above
        Purlin1AxisZ = m_Purlin1CS.ZAxis
        Dim RefPt As New DSCGEOMCOMLib.Point3d
        ' BeamRefAxis returns a point on the input 2 beam and writes its direction into Axis.
        RefPt = Rafter1.BeamRefAxis(eProfRefAxis.kYAxis, Axis)
        ' RafterAxis should be made perpendicular to beam1Z here as an example
        ' to establish CS1 at tie location

        pN.CreateFromPointAndNormal(RefPt, Purlin1AxisZ)
        ' Projecting onto the plane normal to purlin 1's Z axis removes any Z component, so the
        ' new X axis is perpendicular to the new Y axis (minus purlin Z).
        Axis.Project(pN)
        Axis.Normalize()
        ' The bopen value reported by GetOuterCS reverses the X direction when it is 2.
        If bopen = 2 Then
            Axis.Multiply(-1)
        End If
        'Setting  trimVector to ZAxis
        Dim YVect As New DSCGEOMCOMLib.Vector3d
        YVect = m_Purlin1CS.ZAxis
        YVect.Multiply(-1)
        Axis.Normalize()
        YVect.Normalize()

        Dim ZVect As New DSCGEOMCOMLib.Vector3d
        ' Z = X x Y, with X and Y orthogonal unit vectors, completes a right-handed CS.
        ZVect = Axis.CrossProduct(YVect)
        ZVect.Normalize()
        m_Purlin1CS.XAxis = Axis
        m_Purlin1CS.YAxis = YVect
        m_Purlin1CS.ZAxis = ZVect

        m_Purlin2CS = m_Purlin2.getSysCSStart()
        SetMirrCS(m_Purlin2, m_Purlin2CS)

        Dim Purlin2Y As New DSCGEOMCOMLib.Vector3d
        ' Purlin 2's original Y axis is kept for the same reasons as purlin 1's.
        Purlin2Y.setFrom(m_Purlin2CS.YAxis)
        'now code for Z axis

        Dim Purlin2Zaxis As New DSCGEOMCOMLib.Vector3d
        Purlin2Zaxis = m_Purlin2CS.ZAxis
        Purlin2Zaxis.Multiply(-1)

        'invert the value loc_vectoZ so axis through local

        ZVect.setFrom(m_Purlin1CS.ZAxis)
        ZVect.Multiply(-1)
        m_Purlin2CS.YAxis = Purlin2Zaxis
        m_Purlin2CS.ZAxis = ZVect
        Axis = Purlin2Zaxis.CrossProduct(ZVect)
        Axis.Normalize()
        m_Purlin2CS.XAxis = Axis


        ' Outer CSs of input 2 against each purlin are compared with the averaged original Y axes;
        ' if that average leans more towards purlin 1's outer Z, both CSs are turned half a turn
        ' about Y, which reverses X and Z.
        pTempCS = Rafter1.GetOuterCS(m_Purlin1, bopen)
        clsCS = pTempCS.ZAxis

        pTempCS = Rafter1.GetOuterCS(m_Purlin2, bopen)
        Dim RafterccCS As DSCGEOMCOMLib.Vector3d = pTempCS.ZAxis

        Dim tempZ As New DSCGEOMCOMLib.Vector3d
        tempZ = Purlin1Y.Add(Purlin2Y)
        tempZ.Normalize()
        Rafter1 = Nothing

        'calculate whether zaxis is pointing in outside of building
        ' or to center

        If tempZ.DotProduct(clsCS) > tempZ.DotProduct(RafterccCS) Then
            m_Purlin1CS.RotateCSAroundY(Math.PI)

            m_Purlin2CS.RotateCSAroundY(Math.PI)

        End If

        ' Taken after the possible half turn, so the offset follows the final Z axis.
        m_OffsetVector.setFrom(m_Purlin1CS.ZAxis)
        m_OffsetVector.Normalize()
        m_OffsetVector.Multiply(0.5 * m_PitchHolesColumn)

        'Use the global m_OffsetFactor instead of the local variable defined in the setOut

        m_OffsetVector.Multiply(m_OffsetFactor)

        'ares_CrScTie.defun Purlin_Ties\Purlin_Aug_97.lsp:drawzsa 4897
        'flags_check=1 so length check taken on purlin only
        'ares_CrScTie.defun Purlin_Ties\Purlin_Aug_97.lsp:drawzsa 4904
        'CS made at contact point

        SetPurlinOrigin(m_Purlin1CS, Purlin1Y, m_Purlin1, m_Purlin1Thk)
        ' Purlin 2 starts from purlin 1's origin so that its projection plane is the same plane,
        ' because its Z axis is the reverse of purlin 1's.
        m_Purlin2CS.Origin = m_Purlin1CS.Origin
        SetPurlinOrigin(m_Purlin2CS, Purlin2Y, m_Purlin2, m_Purlin2Thk)

    End Sub

    ''' <summary>
    ''' Starts at the beam's bottom-outside reference point, raised by half the returned vector, and
    ''' moves it by (-GaugeLine1 + BoltDia/2 + 2) along the CS Y axis; with gauge 50 and bolt 12
    ''' that is -42. It then finds where the line along AxisVect meets the beam body, projects that
    ''' point onto the CS origin plane, and steps along the direction of the earlier Y move by
    ''' GaugeLine2/2 + BoltDia/2 + 2. Finally it steps back by the thickness against AxisVect.
    ''' </summary>
    Private Sub SetPurlinOrigin(ByRef PurlinCS As DSCGEOMCOMLib.CS3d, ByVal AxisVect As DSCGEOMCOMLib.Vector3d, ByVal Purlin As AstSTEELAUTOMATIONLib.IStraightBeam, ByVal PurlinThk As Double)
        'ares_CrSecTie.defun Purlin_Ties\purlin_Sep_96.lsp:drawzsa 103
        Dim pN As New DSCGEOMCOMLib.plane
        Dim BackPoint As New DSCGEOMCOMLib.Point3d
        Dim OffsetVect As New DSCGEOMCOMLib.Vector3d
        Dim OffsetPoint As New DSCGEOMCOMLib.Point3d
        Dim AxisFound As Boolean = False

        pN.CreateFromPointAndNormal(PurlinCS.Origin, PurlinCS.ZAxis)
        ' The returned point is on the bottom-outside reference axis, and the vector written into
        ' OffsetVect is halved and added to it.
        BackPoint = Purlin.BeamRefAxis(eProfRefAxis.kBottomOutside, OffsetVect)
        OffsetVect.Multiply(0.5)  'Adding here as the line was moved up from the bottom outside to mid
        BackPoint.Add(OffsetVect)  'Adding here as the line was moved up from the bottom outside to mid

        OffsetVect.setFrom(PurlinCS.YAxis)
        OffsetVect.Multiply(-1 * m_GaugeLine1 + m_BoltDia * 0.5 + 2) 'Adding here as the line was moved up from the bottom outside to mid
        BackPoint.Add(OffsetVect)

        OffsetPoint = New DSCGEOMCOMLib.Point3d

        AxisFound = IntersectionOfAxisAndBody(BackPoint, AxisVect, Purlin, OffsetPoint, eBodyContext.kNormal, True, False)
        OffsetPoint.orthoProject(pN)
        ' Normalising keeps the sign of the earlier Y multiplier, so with a negative value the
        ' second step also runs against Y.
        OffsetVect.Normalize()
        OffsetVect.Multiply(0.5 * m_GaugeLine2 + m_BoltDia * 0.5 + 2) 'Adding here as the line was moved up from the bottom outside to mid
        OffsetPoint.Add(OffsetVect)
        OffsetVect.setFrom(AxisVect)
        OffsetVect.Normalize()
        OffsetVect.Multiply(PurlinThk * -1)
        OffsetPoint.Add(OffsetVect)
        'create CS1 and CS2
        PurlinCS.Origin = OffsetPoint
    End Sub

    ''' <summary>
    ''' Produces signed positions along purlin 1's CS Z axis. In rafter mode it first moves both CSs
    ''' to rafter 1's level and measures the span to rafter 2; in ties mode it uses each tie's local
    ''' Z directly.
    ''' </summary>
    Private Sub CalcTiePositions()
        m_TiePositions.Clear()
        If Me(JS_DESIGN_SYSTEM_EXIST).Value = eDesignSystemExist.kDSNotExist Then
            Dim RafterOrigin As New DSCGEOMCOMLib.Point3d
            Dim m_Purlin2CSOrigin As New DSCGEOMCOMLib.Point3d
            Dim ZBase As Double
            Dim zSign As Double
            Dim Rafter2ZBase As Double
            Dim countZ As Double

            Dim Rafter2ZDirection As New DSCGEOMCOMLib.Vector3d
            Dim RafterZDirection As New DSCGEOMCOMLib.Vector3d


            RafterOrigin = m_Rafter1.BeamRefAxis(eProfRefAxis.kYAxis, RafterZDirection)
            m_Purlin2CSOrigin = m_Rafter2.BeamRefAxis(eProfRefAxis.kYAxis, Rafter2ZDirection)

            ' Expressing rafter 1's point in purlin 1's local frame makes its z the distance to
            ' move along that CS's Z axis.
            RafterOrigin.TransformBy(m_Purlin1CS.Matrix3d.Inverse)

            RafterZDirection.Create(0, 0, RafterOrigin.z)

            ' The translation is given in local coordinates, and purlin 2 moves by the negated
            ' vector because its Z axis is reversed, so both CSs shift the same way in space.
            m_Purlin1CS.TranslateCS(RafterZDirection)
            RafterZDirection.Multiply(-1)
            m_Purlin2CS.TranslateCS(RafterZDirection)

            ' Measured after the shift, rafter 2's local z is the signed span from rafter 1.
            m_Purlin2CSOrigin.TransformBy(m_Purlin1CS.Matrix3d.Inverse)

            Rafter2ZBase = m_Purlin2CSOrigin.z

            ' zSign keeps the direction and Rafter2ZBase becomes the length. Example: z = -6000
            ' gives MidSpan -3000 and ThirdSpan -2000 and -4000; UserDefined set-outs 1000 and
            ' 1500 give -1000 and -2500 and set SettingOut3 to 3500.
            zSign = Math.Abs(Rafter2ZBase) / Rafter2ZBase
            Rafter2ZBase = Math.Abs(Rafter2ZBase)

            ' Cleared first so only "UserDefined" leaves a remainder in SettingOut3.
            Me(J1_TIE_SETOUT_3_USER_DEFINED).Value = 0

            Select Case Me(J1_TIE_POSITIONS).Value
                Case "MidSpan"
                    m_TiePositions.Add(Rafter2ZBase * zSign / 2)
                Case "ThirdSpan"
                    ZBase = Rafter2ZBase * zSign / 3
                    m_TiePositions.Add(ZBase * 1)
                    m_TiePositions.Add(ZBase * 2)
                Case "UserDefined"
                    countZ = 0

                    ' The first set-out must lie strictly inside the span; otherwise there are no
                    ' ties and SettingOut3 is the whole span.
                    If (Me(J1_TIE_SETOUT_1_USER_DEFINED).Value) < Rafter2ZBase And (Me(J1_TIE_SETOUT_1_USER_DEFINED).Value) > 0 Then
                        countZ = Me(J1_TIE_SETOUT_1_USER_DEFINED).Value
                        m_TiePositions.Add(countZ * zSign)
                        'Ideally this if will always be true as when setout 2 has been entered
                        'Validation ensures setout2 > setout 1
                        countZ += Me(J1_TIE_SETOUT_2_USER_DEFINED).Value
                        ' The second tie is placed only for a positive second set-out whose
                        ' running total stays short of the span.
                        If (Me(J1_TIE_SETOUT_2_USER_DEFINED).Value > 0) And (countZ < Rafter2ZBase) Then
                            m_TiePositions.Add(countZ * zSign)
                        End If
                    End If
                    Me(J1_TIE_SETOUT_3_USER_DEFINED).Value = Rafter2ZBase - countZ
            End Select
        Else
            ' Each existing tie, input 2 onward, contributes the local z of its reference point;
            ' the CSs are not moved in this branch.
            Dim RafterOrigin As New DSCGEOMCOMLib.Point3d
            Dim NoOfTiePoints As Integer
            Dim backLineAxis As New DSCGEOMCOMLib.Vector3d
            For NoOfTiePoints = 2 To ThisJoint.InputObjects.Count - 1
                Dim pCurObj1 As Object
                pCurObj1 = ThisJoint.InputObjects.Item(NoOfTiePoints)


                RafterOrigin = pCurObj1.BeamRefAxis(eProfRefAxis.kYAxis, backLineAxis)
                RafterOrigin.TransformBy(m_Purlin1CS.Matrix3d.Inverse)
                m_TiePositions.Add(RafterOrigin.z)

            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds, for each tie position, holes in both purlins, two ties, a cross member joining their
    ''' start points, a shop weld and mitred shortenings.
    ''' </summary>
    Private Sub CreateTies()
        Dim TiePosnVect As New DSCGEOMCOMLib.Vector3d
        ' In ties mode, both CSs are first shifted by m_OffsetVector, converted to each CS's local
        ' frame because TranslateCS takes local vectors.
        If Me(JS_DESIGN_SYSTEM_EXIST).Value = eDesignSystemExist.kDSExist Then
            TiePosnVect.setFrom(m_OffsetVector)
            TiePosnVect.TransformBy(m_Purlin1CS.Matrix3d.Inverse)
            m_Purlin1CS.TranslateCS(TiePosnVect)
            TiePosnVect.setFrom(m_OffsetVector)
            TiePosnVect.TransformBy(m_Purlin2CS.Matrix3d.Inverse)
            m_Purlin2CS.TranslateCS(TiePosnVect)
        End If

        Dim pCS1P1 As New DSCGEOMCOMLib.Point3d
        Dim pCS2P1 As New DSCGEOMCOMLib.Point3d
        Dim weld As AstSTEELAUTOMATIONLib.Weld
        Dim TieMem1 As AstSTEELAUTOMATIONLib.StraightBeam
        Dim TieMem2 As AstSTEELAUTOMATIONLib.StraightBeam
        Dim CrossMem As AstSTEELAUTOMATIONLib.StraightBeam
        Dim weldRole As AstSTEELAUTOMATIONLib.Role

        ' The weld and hole roles are built once per run; the tie role changes with each position.
        weldRole = ConstructionHelpers.ConstructRole(MODEL_ROLE_WELDS, eClassType.kWeldType, False)

        m_HoleRole = ConstructionHelpers.ConstructRole(MODEL_ROLE_HOLES, eClassType.kDefaultType, False)

        Dim pCS1 As New DSCGEOMCOMLib.CS3d
        Dim pCS2 As New DSCGEOMCOMLib.CS3d
        Dim ChgVect As New DSCGEOMCOMLib.Vector3d
        Dim CrossMemDir As DSCGEOMCOMLib.Vector3d

        ' The working CS origins are reassigned from the purlin CSs at the start of each position,
        ' so moves from earlier positions are not carried over.
        pCS1.XAxis = m_Purlin1CS.XAxis
        pCS1.YAxis = m_Purlin1CS.YAxis
        pCS1.ZAxis = m_Purlin1CS.ZAxis
        pCS1.Origin = m_Purlin1CS.Origin

        pCS2.XAxis = m_Purlin2CS.XAxis
        pCS2.YAxis = m_Purlin2CS.YAxis
        pCS2.ZAxis = m_Purlin2CS.ZAxis
        pCS2.Origin = m_Purlin2CS.Origin

        CrossMemDir = New DSCGEOMCOMLib.Vector3d
        CrossMemDir.setFrom(m_Purlin1CS.ZAxis)

        Dim ictr As Integer = 0
        Dim PurlinSpacing As Object
        ' Each iteration uses one entry of m_TiePositions and the index ictr for the role name.
        For Each PurlinSpacing In m_TiePositions
            ictr += 1

            'Assign InputObjects to a temp collection which will subsequently be moved to the ties output collection.
            m_TieRole = ConstructionHelpers.ConstructRole(Me(JS_MODEL_ROLE_TIE).Value & "#" & ictr, eClassType.kStraightBeamType, False)

            EnableBeamAttributes(m_TieRole)

            Dim pCut1Inps As AstSTEELAUTOMATIONLib.AstObjectsArr
            pCut1Inps = ThisJoint.CreateObjectsArray

            pCS1.Origin = m_Purlin1CS.Origin
            ' Purlin 1 moves +position along its Z axis and purlin 2 moves -position along its
            ' reversed Z axis, so both end up at the same place along the purlins.
            TiePosnVect.Create(0, 0, PurlinSpacing)
            pCS1.TranslateCS(TiePosnVect)

            ' CreateHoles also moves the CS by the gauge and offset amounts, and the tie is built
            ' at that moved origin.
            CreateHoles(pCS1, m_Purlin1)

            pCS2.Origin = m_Purlin2CS.Origin
            TiePosnVect.Multiply(-1)
            pCS2.TranslateCS(TiePosnVect)

            CreateHoles(pCS2, m_Purlin2)

            pCS1P1.setFrom(pCS1.Origin)
            pCS2P1.setFrom(pCS2.Origin)

            'Change Tie position
            ChgVect.setFrom(pCS1.XAxis)
            ' Each tie starts 75 along its CS X axis and runs back to the CS origin.
            ChgVect.Multiply(75)
            pCS1P1.Add(ChgVect)

            'Change Tie position
            ChgVect.setFrom(pCS2.XAxis)
            ChgVect.Multiply(75)
            pCS2P1.Add(ChgVect)

            ' Each end tie gets an end detail at end two; its output goes into m_OutPutObjs.
            TieMem1 = CreateOneTie(pCS1P1, pCS1)
            pCut1Inps.Add(TieMem1)
            CreateSagBagBarEndDetail(TieMem1, eBeamEnd.kEndTwo, m_OutPutObjs)

            ' changed TieMem1 to TieMem 2 for createBasePlate bug 08.09.2008
            TieMem2 = CreateOneTie(pCS2P1, pCS2)
            pCut1Inps.Add(TieMem2)
            CreateSagBagBarEndDetail(TieMem2, eBeamEnd.kEndTwo, m_OutPutObjs)

            ' Moving pCS2's origin to the second tie's start makes the cross member run between
            ' the two tie start points.
            pCS2.Origin = pCS2P1

            CrossMem = CreateOneTie(pCS1P1, pCS2, True)
            pCut1Inps.Add(CrossMem)

            ' One full-length fillet weld at the cross member's end connects both ties and the
            ' cross member in the shop.
            weld = ThisJoint.CreateWeld(weldRole, eWeldType.kFullLengthFillet, 0, pCS2.Origin, pCS2)
            m_OutPutObjs.Add(weld)
            weld.Connect(pCut1Inps, eAssembleLocation.kInShop)

            ' The cross member and each tie are cut to their shared mitre.
            CreateShortenOnTies(CrossMem, TieMem2)
            CreateShortenOnTies(CrossMem, TieMem1)
        Next

    End Sub

    ''' <summary>
    ''' Creates a beam from StartPt to the CS origin, oriented by CurCS and set to the top-outside
    ''' reference axis, with the tie attributes copied from the joint properties. Only a member
    ''' flagged IsMainPart (the cross member) becomes the main part with the prefix.
    ''' </summary>
    Private Function CreateOneTie(ByVal StartPt As DSCGEOMCOMLib.Point3d, ByVal CurCS As DSCGEOMCOMLib.CS3d, Optional ByVal IsMainPart As Boolean = False) As AstSTEELAUTOMATIONLib.StraightBeam

        Dim RetVal As AstSTEELAUTOMATIONLib.StraightBeam

        RetVal = ThisJoint.CreateStraightBeam(m_TieSectionClass, m_TieSectionName, _
            m_TieRole, StartPt, CurCS.Origin, CurCS)

        RetVal.SetBeamRefAxis(eProfRefAxis.kTopOutside)
        RetVal.Material = Me(JD_TIE_MATERIAL).Value
        RetVal.Coating = Me(JD_TIE_COATING).Value
        RetVal.Denotation = Me(JD_TIE_NAME).Value
        If IsMainPart Then
            RetVal.IsMainPart = True
            RetVal.MainPartPrefix = Me(JD_TIE_PREFIX).Value
        End If
        RetVal.ItemNumber = Me(JD_TIE_COMMODITY).Value
        RetVal.Denotation = Me(JD_TIE_NAME).Value

        m_OutPutObjs.Add(RetVal)
        Return RetVal
    End Function

    ''' <summary>
    ''' Cuts two meeting members on their mitre plane: EndMem is shortened at end one with the mitre
    ''' normal, and CenMem at the end reported by getMiterCS with the reversed normal, so the two
    ''' members are cut from opposite sides of the same plane.
    ''' </summary>
    Private Sub CreateShortenOnTies(ByVal CenMem As AstSTEELAUTOMATIONLib.StraightBeam, ByVal EndMem As AstSTEELAUTOMATIONLib.StraightBeam)
        Dim CutBeamEnd As AstSTEELAUTOMATIONLib.BeamEnd
        Dim tempCS1Opp As New DSCGEOMCOMLib.CS3d
        Dim OffsetVect As New DSCGEOMCOMLib.Vector3d
        Dim NewEnd As AstSTEELAUTOMATIONLib.BeamShortening
        Dim pN1 As New DSCGEOMCOMLib.plane


        'ares_CrSecTie.defun Purlin_Ties\Purlin_Aug_97.lsp:crsecrtie 10317
        tempCS1Opp = CenMem.getMiterCS(EndMem, CutBeamEnd)

        'create the plane by insert point called tempPosScal and normal tempCS1.Z
        Dim ZVect As New DSCGEOMCOMLib.Vector3d

        ZVect.setFrom(tempCS1Opp.ZAxis)
        pN1.CreateFromPointAndNormal(tempCS1Opp.Origin, ZVect)
        NewEnd = EndMem.addBeamShortening(eBeamEnd.kEndOne, pN1)
        m_OutPutObjs.Add(NewEnd)
        'shorten other member at intersection point
        OffsetVect.setFrom(tempCS1Opp.ZAxis)
        OffsetVect.Multiply(-1)
        pN1.CreateFromPointAndNormal(tempCS1Opp.Origin, OffsetVect)

        'ares_CrSecTie.defun purlin_ties\purlin_nov_97.lsp:CRSECRTIE 5914
        NewEnd = CenMem.addBeamShortening(CutBeamEnd, pN1)
        m_OutPutObjs.Add(NewEnd)

    End Sub

    ''' <summary>
    ''' Adds the bolt hole pattern only when there are no existing ties. Either way it then moves
    ''' HoleCS by -(PointRefFactor x GaugeLine2) along local Y and by the offset vector; for
    ''' example, a factor of 0.5 with gauge 60 moves it 30 against Y. CreateTies uses this moved CS
    ''' as the tie end.
    ''' </summary>
    Private Sub CreateHoles(ByRef HoleCS As DSCGEOMCOMLib.CS3d, ByRef curBeam As AstSTEELAUTOMATIONLib.StraightBeam)
        'used for purlin fixing holes at tie
        'ares_CrSecTie.defun Purlin_Ties\Purlin_Aug_97.lsp:CRSCTHOL 7417
        'changed to remove the user options
        Dim OffsetVect As New DSCGEOMCOMLib.Vector3d
        Dim curHole As AstSTEELAUTOMATIONLib.Hole
        Dim AstObjs As AstSTEELAUTOMATIONLib.AstObjectsArr
        Dim tempObj As AstSTEELAUTOMATIONLib.IAstObject

        If m_NoOfTies <= 0 Then
            HoleCS.ChangeCS2XY()
            Select Case m_HoleShape
                Case "Round"
                    ' Round holes use one pattern with diameter BoltDia + 2, gauge-line spacing
                    ' GaugeLine2 and column pitch PitchHolesColumn.
                    curHole = curBeam.CreateHolePattern(m_HoleRole, eHoleType.kDiameterType, ePatternArranger.kRectangularArranger, m_BoltDia + 2, eBeamEnd.kEndTwo, HoleCS)
                    curHole.SetRectangularArrangerInfo(m_GaugeLine2, m_PitchHolesColumn, m_NoOfGaugeLine, m_NoOfHolesColumn)
                    m_OutPutObjs.Add(curHole)

                Case "Square"

                    ' Square holes are created as separate rectangular holes of side BoltDia + 2
                    ' with the same counts and spacings, and each one is added to the output.
                    AstObjs = CreateASObjects.CreateRectangularHoles(curBeam, HoleCS, m_BoltDia + 2, m_BoltDia + 2, m_NoOfGaugeLine, m_NoOfHolesColumn, m_GaugeLine2, m_PitchHolesColumn)

                    For Each tempObj In AstObjs
                        m_OutPutObjs.Add(tempObj)
                    Next
            End Select

            HoleCS.ChangeCS2XY()
            HoleCS.ChangeCS2XY()

        End If

        OffsetVect = New DSCGEOMCOMLib.Vector3d
        OffsetVect.Create(0, m_PointRefFactor * m_GaugeLine2, 0)
        OffsetVect.Multiply(-1)
        HoleCS.TranslateCS(OffsetVect)

        OffsetVect.setFrom(m_OffsetVector)
        ' The world-space offset vector is converted to HoleCS's local frame before translating,
        ' as in CreateTies.
        OffsetVect.TransformBy(HoleCS.Matrix3d.Inverse)
        HoleCS.TranslateCS(OffsetVect)

    End Sub

#End Region
End Class
