' Shows a mezzanine floor rule's tie settings on a property page and writes the user's edits back
' to the rule. Assigning CurrentRule copies the rule's values into the controls and then calls
' UpdateDisplay. UpdateDisplay enables or disables controls from the rule values and two ODBC
' lookups, beam profile first and then its standards row, and fills the tie type list from a
' parameterised query. Each change handler stores its control's value in the rule, calls
' Joint.SaveData and then Joint.UpdateDrivenConstruction. The flag m_Initialize keeps the tie type
' handler quiet during a refresh, and m_ErrNoForTiePosition carries an error number from
' UpdateDisplay to setErrorOddTiePosition.
Option Strict Off
Option Explicit On 

Imports ASBaseLibrary.GeneralHelpers
Imports System.Data.Odbc
Imports ASBaseLibrary.RulesDbAccess
Imports ASBaseLibrary.ITimeStamp

Public Class TieType
    Inherits ASBaseLibrary.ASPropertyPageBase

    Private m_ThisRule As MezzFloor

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Try
                m_ThisRule = Value
                ' With no rule the setter stops here, so the controls keep their previous values
                ' and UpdateDisplay is not run.
                If m_ThisRule Is Nothing Then Exit Property

                ' A floor type not listed below leaves PageBmp.Key at whatever it was before.
                Select Case m_ThisRule.FloorType
                    Case eMezzanineFloorTypes.kMezzOverSail
                        PageBmp.Key = 20446
                    Case eMezzanineFloorTypes.kMezzDirect
                        PageBmp.Key = 20436
                    Case eMezzanineFloorTypes.kMezzInset
                        PageBmp.Key = 20441
                End Select

                ' Any nonzero CreateTies value counts as checked.
                If m_ThisRule("CreateTies").Value <> 0 Then
                    CreateTiesCheck.Value = True
                Else
                    CreateTiesCheck.Value = False
                End If
                ThreadedRodLenTypeList.stringKey = m_ThisRule("ThreadedRodLenType").Value
                TieUserLenEdit.DoubleValue = m_ThisRule("TieUserLen").Value
                TieUserProjEdit.DoubleValue = m_ThisRule("TieUserProj").Value
                OddTiePositionList.stringKey = m_ThisRule("OddTiePosition").Value
                SingleBeamTieOffsetEdit.DoubleValue = m_ThisRule("SingleBeamTieOffset").Value
                PlacementOfOddTieList.stringKey = m_ThisRule("PlacementOfOddTie").Value
                ' TiesConn must be set before UpdateDisplay runs, because UpdateDisplay builds the
                ' tie type adapter on this connection.
                TiesConn = ASBaseLibrary.RulesDbAccess.Connection

                ' UpdateDisplay runs last because it reads CreateTiesCheck.Value and the lists'
                ' stringKey values, which were just loaded above.
                UpdateDisplay()
            Catch exc As Exception
                ' On failure the message goes to the command prompt, and any controls not yet
                ' loaded keep their old values.
                AsBaseAcadCommandPrompt(exc.Message)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' These data objects are reused on every refresh, and TiesDS is cleared before each fill.
    ''' </summary>
    Public TiesAdapt As OdbcDataAdapter
    Public TiesConn As OdbcConnection
    Public TiesTable As New DataTable
    Public TiesDS As New DataSet
    Dim m_Initialize As Boolean = False
    ''' <summary>
    ''' -1 means there is no odd tie position error. Only the TopHoles check in UpdateDisplay sets
    ''' another value.
    ''' </summary>
    Private m_ErrNoForTiePosition As Integer = -1
    Private Const ERR_TOPHOLES_NOTVALID As Integer = 83244
    Private Const ERR_FLOOR_BEAM_NOTVALID As Integer = 83242
    Private Const ERR_EXIST_VALUE_NOTVALID As Integer = 83245
    Public Overrides Sub UpdateDisplay()
        Try
            ' Stays True for the whole refresh so the TieTypeList handler ignores selection
            ' changes caused by rebinding. It is cleared at the normal end, on the early exit
            ' below and when the refresh fails.
            m_Initialize = True
            ' The joint reloads the rule's values before any of them are read below.
            m_ThisRule.Joint.LoadData(m_ThisRule)
            ' Every tie type control starts disabled, and only the branches below enable them
            ' again.
            TieTypeLabel.Enabled = False
            ThreadedRodLenTypeList.Enabled = False
            TieUserLenEdit.Enabled = False
            TieUserProjEdit.Enabled = False
            TieTypeList.Enabled = False
            ' The error is reset so that one from an earlier refresh is not shown again.
            m_ErrNoForTiePosition = -1

            ' When TiePositions is "None", no tie or odd tie control can be edited. The final
            ' setErrorOddTiePosition call then clears the list's error.
            If m_ThisRule("TiePositions").Value = "None" Then
                CreateTiesCheck.Enabled = False
                OddTiePositionList.Enabled = False
                SingleBeamTieOffsetEdit.Enabled = False
                PlacementOfOddTieList.Enabled = False
            Else
                Dim BeamOdbcBsrSearch As New DSCODBCCOMLib.OdbcTableClass

                BeamOdbcBsrSearch.SetCurrent("UK_SPT_MezzanineFloor")
                ' The beam profile is matched against column 0 of the beam table, and Search
                ' returns -1 when no row matches.
                BeamOdbcBsrSearch.AddSearchCriteria(0, m_ThisRule("BeamProfile").Value)
                Dim varKey As Object = BeamOdbcBsrSearch.Search
                ' This early exit leaves all tie controls disabled and clears m_Initialize, but it
                ' skips setErrorOddTiePosition.
                If varKey.ToString = "-1" Then
                    InvalidInputIndicator.SetError(TieTypeList, DatabaseUtilities.GetUPSString(ERR_FLOOR_BEAM_NOTVALID))
                    m_Initialize = False
                    Exit Sub
                End If

                BeamOdbcBsrSearch.SetCurrentKey(varKey)
                InvalidInputIndicator.SetError(TieTypeList, "")

                Dim StandardsOdbcSearch As New DSCODBCCOMLib.OdbcTableClass
                StandardsOdbcSearch.SetCurrent("UK_SPT_MezzFloorStandards_New")
                ' Column 4 of the matched beam row becomes the search value for column 1 of the
                ' standards table.
                StandardsOdbcSearch.AddSearchCriteria(1, BeamOdbcBsrSearch.GetAt(4))
                varKey = StandardsOdbcSearch.Search

                ' A positive key means a standards row matched. Otherwise the three odd tie
                ' controls keep their current Enabled state.
                If varKey > 0 Then

                    ' The odd tie controls open when an odd tie exists or when
                    ' FirstBeamOrientation is nonzero.
                    If m_ThisRule("OddTieExists").Value <> 0 _
                    Or m_ThisRule("FirstBeamOrientation").Value <> 0 Then
                        OddTiePositionList.Enabled = True
                        If m_ThisRule("OddTiePosition").Value = "TopHoles" Then
                            ' A False in column 9 makes TopHoles invalid. The error number is
                            ' stored here and only shown by setErrorOddTiePosition at the end.
                            If StandardsOdbcSearch.GetAt(9) = False Then
                                m_ErrNoForTiePosition = ERR_TOPHOLES_NOTVALID
                            End If
                        End If
                        ' Offset and placement only apply to the "Offset" and "Staggered"
                        ' positions, and any other position disables both.
                        If OddTiePositionList.stringKey = "Offset" Or OddTiePositionList.stringKey = "Staggered" Then
                            SingleBeamTieOffsetEdit.Enabled = True
                            PlacementOfOddTieList.Enabled = True
                        Else
                            SingleBeamTieOffsetEdit.Enabled = False
                            PlacementOfOddTieList.Enabled = False
                        End If
                    Else
                        OddTiePositionList.Enabled = False
                        SingleBeamTieOffsetEdit.Enabled = False
                        PlacementOfOddTieList.Enabled = False
                    End If
                End If

                ' The check box is enabled whenever tie positions are not "None", even when no
                ' standards row matched.
                CreateTiesCheck.Enabled = True
                If Me.CreateTiesCheck.Value Then
                    If varKey > 0 Then
                        StandardsOdbcSearch.SetCurrentKey(varKey)

                        ' Column 5 of the standards row holds the manufacturer standard. "None"
                        ' leaves the tie type list empty and disabled.
                        If Not StandardsOdbcSearch.GetAt(5) = "None" Then
                            Dim SELECT_STMT As String
                            ' ODBC binds the ? marker by position, so the parameter name given
                            ' below is not used for matching. The query returns the 'Standard'
                            ' rows plus those of this standard.
                            SELECT_STMT = "Select * from UK_CMB_AntiSagRodType_Mezz where ManufacturerStd = 'Standard' or ManufacturerStd = ?"

                            Me.TiesAdapt = New OdbcDataAdapter(SELECT_STMT, TiesConn)
                            Me.TiesAdapt.SelectCommand.Parameters.AddWithValue("ManufacturerStd", StandardsOdbcSearch.GetAt(5))
                            ' The data set is cleared first so rows from an earlier refresh do not
                            ' pile up.
                            TiesDS.Clear()
                            TiesAdapt.Fill(TiesDS)
                            Me.TiesTable = TiesDS.Tables(0)
                            Me.TieTypeList.DataSource = TiesTable
                            ' The display and value columns are chosen by position (1 and 5), so
                            ' they depend on the table's column order.
                            Me.TieTypeList.DisplayMember = Me.TiesTable.Columns(1).ColumnName
                            Me.TieTypeList.ValueMember = TiesTable.Columns(5).ColumnName
                            Try
                                ' If the stored tie type cannot be selected, the error is shown on
                                ' the list and the refresh goes on.
                                Me.TieTypeList.SelectedValue = m_ThisRule("TieType").Value
                            Catch ex As Exception
                                InvalidInputIndicator.SetError(Me.TieTypeList, ex.Message)
                            End Try
                            ' Counts the rows whose Rod Type equals the rule's TieType. For
                            ' example, TieType "M10" with one matching row gives 1, and no match
                            ' gives 0.
                            Dim countvalue As Object = TiesTable.Compute("count([Rod Type])", "[Rod Type] = '" & m_ThisRule("TieType").Value & "'")

                            ' With no match the list text is blanked and the "value does not
                            ' exist" message is shown.
                            If countvalue < 1 Then
                                Me.TieTypeList.Text = ""
                                Me.InvalidInputIndicator.SetError(Me.TieTypeList, DatabaseUtilities.GetUPSString(ERR_EXIST_VALUE_NOTVALID))
                            Else
                                Me.InvalidInputIndicator.SetError(TieTypeList, "")
                                Me.TieTypeList.SelectedValue = m_ThisRule("TieType").Value
                            End If

                            Me.TieTypeList.Enabled = True
                            Me.TieTypeLabel.Enabled = True

                            ' The rod length list is only considered when the stored tie type was
                            ' found.
                            If countvalue > 0 Then
                                Dim strTieType As String = Me.TieTypeList.SelectedValue.ToString
                                ' "Standard" is turned into a concrete type by GetTieType. A
                                ' "Strut" type keeps the rod length list disabled.
                                If Me.TieTypeList.SelectedValue.ToString = "Standard" Then
                                    strTieType = m_ThisRule.GetTieType
                                End If
                                If strTieType <> "Strut" Then
                                    ThreadedRodLenTypeList.Enabled = True
                                End If
                            End If

                            ' The length type decides which edit box is enabled. Any key not
                            ' listed leaves both disabled, as they were set at the top.
                            If ThreadedRodLenTypeList.Enabled = True Then
                                Select Case ThreadedRodLenTypeList.stringKey
                                    Case "User Length"
                                        TieUserLenEdit.Enabled = True
                                        TieUserProjEdit.Enabled = False
                                    Case "User Projection"
                                        TieUserLenEdit.Enabled = False
                                        TieUserProjEdit.Enabled = True
                                    Case "Standard Length"
                                        TieUserLenEdit.Enabled = False
                                        TieUserProjEdit.Enabled = False
                                End Select
                            End If
                        End If
                    End If
                End If
            End If
            ' Shows or clears the error stored during this refresh.
            setErrorOddTiePosition()
            m_Initialize = False

        Catch exc As Exception
            ' The flag is cleared on failure too, so later tie type selections are not ignored.
            m_Initialize = False
            AsBaseAcadCommandPrompt(exc.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Every edit handler follows the same order: store the value in the rule, save through the
    ''' joint, rebuild driven construction, then clear the control's error. A failure shows its
    ''' message on that control.
    ''' </summary>
    Private Sub CreateTiesCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateTiesCheck.ClickEvent
        Try
            If CreateTiesCheck.Value Then
                m_ThisRule("CreateTies").Value = 1
            Else
                m_ThisRule("CreateTies").Value = 0
            End If

            ' Saving comes before UpdateDrivenConstruction so the rebuild sees the new value.
            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.CreateTiesCheck, "")
        Catch exc As Exception
            InvalidInputIndicator.SetError(Me.CreateTiesCheck, exc.Message)
        End Try
    End Sub

    Private Sub ThreadedRodLenTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThreadedRodLenTypeList.SelChange
        Try
            m_ThisRule("ThreadedRodLenType").Value = ThreadedRodLenTypeList.stringKey

            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.ThreadedRodLenTypeList, "")
        Catch exc As Exception
            InvalidInputIndicator.SetError(Me.ThreadedRodLenTypeList, exc.Message)
        End Try
    End Sub

    Private Sub TieUserLenEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TieUserLenEdit.ValueChanged
        Try
            m_ThisRule("TieUserLen").Value = TieUserLenEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.TieUserLenEdit, "")
        Catch exc As Exception
            InvalidInputIndicator.SetError(Me.TieUserLenEdit, exc.Message)
        End Try
    End Sub

    Private Sub TieUserProjEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TieUserProjEdit.ValueChanged
        Try
            m_ThisRule("TieUserProj").Value = TieUserProjEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.TieUserProjEdit, "")
        Catch exc As Exception
            InvalidInputIndicator.SetError(Me.TieUserProjEdit, exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one does not clear the error directly. It redisplays
    ''' m_ErrNoForTiePosition as computed by the last UpdateDisplay.
    ''' </summary>
    Private Sub OddTiePositionList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles OddTiePositionList.SelChange
        Try
            m_ThisRule("OddTiePosition").Value = OddTiePositionList.stringKey

            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            setErrorOddTiePosition()
        Catch exc As Exception
            InvalidInputIndicator.SetError(Me.OddTiePositionList, exc.Message)
        End Try
    End Sub


    Private Sub SingleBeamTieOffsetEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SingleBeamTieOffsetEdit.ValueChanged
        Try
            m_ThisRule("SingleBeamTieOffset").Value = SingleBeamTieOffsetEdit.DoubleValue

            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.SingleBeamTieOffsetEdit, "")
        Catch exc As Exception
            InvalidInputIndicator.SetError(Me.SingleBeamTieOffsetEdit, exc.Message)
        End Try
    End Sub

    Private Sub PlacementOfOddTieList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlacementOfOddTieList.SelChange
        Try
            m_ThisRule("PlacementOfOddTie").Value = PlacementOfOddTieList.stringKey

            m_ThisRule.Joint.SaveData(m_ThisRule)

            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(Me.PlacementOfOddTieList, "")
        Catch exc As Exception
            InvalidInputIndicator.SetError(Me.PlacementOfOddTieList, exc.Message)
        End Try
    End Sub

    Private Sub TieTypeList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles TieTypeList.SelectionChangeCommitted
        Try
            ' Nothing happens during a refresh or when the selection equals the stored TieType, so
            ' rebinding does not cause a save.
            If Not m_Initialize AndAlso Not m_ThisRule("TieType").Value = TieTypeList.SelectedValue.ToString Then
                m_ThisRule("TieType").Value = TieTypeList.SelectedValue.ToString
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                InvalidInputIndicator.SetError(Me.TieTypeList, "")
            End If
        Catch exc As Exception
            InvalidInputIndicator.SetError(Me.TieTypeList, exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' -1 clears the list's error. Any other value is looked up as message text by its number.
    ''' </summary>
    Private Sub setErrorOddTiePosition()
        If m_ErrNoForTiePosition = -1 Then
            InvalidInputIndicator.SetError(OddTiePositionList, "")
        Else
            InvalidInputIndicator.SetError(OddTiePositionList, DatabaseUtilities.GetUPSString(m_ErrNoForTiePosition))
        End If
    End Sub

End Class
