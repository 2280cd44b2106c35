' Shows a mezzanine floor rule's settings on a property page and writes the user's edits back to
' that rule. Setting CurrentRule fills the controls from the rule's parameters and from the
' joint's structural box input, loads the beam classes from the rules database, and then calls
' UpdateDisplay. Every change handler writes one parameter, then calls Joint.SaveData and then
' Joint.UpdateDrivenConstruction, and reports any exception next to its control. The beam profile
' is looked up in the UK_SPT_MezzanineFloor table both when the page loads and after the user
' picks a new profile.
Imports ASBaseLibrary
Imports System.Data.Odbc
Public Class Floor
    Inherits ASBaseLibrary.ASPropertyPageBase

    'rule whose property page is being displayed 
    Private m_ThisRule As MezzFloor
    ''' <summary>
    ''' First input object of the rule's joint. Its Width fills the length edit and its Height fills
    ''' the width edit.
    ''' </summary>
    Private m_BoxInput As AstSTEELAUTOMATIONLib.StructuralBox
    ''' <summary>
    ''' While True, BeamProfileList_ProfileChanged and the edit and list change handlers skip saving,
    ''' so filling the controls from the rule does not write the same values back.
    ''' </summary>
    Private m_Initialize As Boolean = False
    ''' <summary>
    ''' The adapter, table and dataset are used only while CurrentRule is being set, to read the
    ''' list of beam classes.
    ''' </summary>
    Private FloorClsAdapt As OdbcDataAdapter
    Private FloorConn As OdbcConnection
    Private FloorClsTable As New DataTable
    Private FloorDS As New DataSet
    ''' <summary>
    ''' Message id passed to GetUPSString to get the error text shown when the rule's beam profile
    ''' has no row in the floor table.
    ''' </summary>
    Private Const ERR_SECTION_NOT_FOUND As Integer = 83242

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Rule As ASBaseLibrary.ASRuleBase)
            ' Any failure while filling the page goes to the command prompt, and m_Initialize is
            ' reset so later edits are saved again.
            Try
                m_ThisRule = Rule
                ' A Nothing rule exits before m_Initialize is set, so the controls keep whatever
                ' they showed before.
                If m_ThisRule Is Nothing Then
                    Exit Property
                End If
                m_Initialize = True

                'set the key for the floor's dialog bar
                Select Case m_ThisRule.FloorType
                    Case eMezzanineFloorTypes.kMezzOverSail
                        PageBmp.Key = 20443
                    Case eMezzanineFloorTypes.kMezzDirect
                        PageBmp.Key = 20433
                    Case eMezzanineFloorTypes.kMezzInset
                        PageBmp.Key = 20438
                End Select

                ' Assumes the joint's first input object is the structural box. Its dimensions are
                ' read here, but the edit handlers save them as rule parameters instead.
                m_BoxInput = m_ThisRule.Joint.InputObjects.Item(0)
                'Load Structural Box length
                StructBoxLengthEdit.DoubleValue = m_BoxInput.Width

                'Load Structural Box width
                StructBoxWidthEdit.DoubleValue = m_BoxInput.Height

                'Set Orientation
                If (m_ThisRule("Orientation").value = 1) Then
                    OrientationCheck.Value = True
                Else
                    OrientationCheck.Value = False
                End If

                'Set VertikalOffset Type 
                VerticalOffsetTypeList.stringKey = m_ThisRule("VerticalOffsetType").Value
                VerticalOffsetEdit.DoubleValue = m_ThisRule("VerticalOffset").Value

                'Set SO from other end
                If (m_ThisRule("SOFromOtherEnd").value = 1) Then
                    SOFromOtherEndCheck.Value = True
                Else
                    SOFromOtherEndCheck.Value = False
                End If


                'Set the Beam Profile
                ' This uses the shared rules-database connection, which this page does not
                ' dispose.
                FloorConn = RulesDbAccess.Connection

                ' Each distinct type name in the first column becomes an accepted class of the
                ' profile list.
                Dim SelectFloor As String = _
                        "Select distinct TypeNameText from UK_SPT_MezzanineFloor"
                FloorClsAdapt = New Odbc.OdbcDataAdapter(SelectFloor, FloorConn)
                FloorDS.Clear()
                FloorClsAdapt.Fill(FloorDS)
                FloorClsTable = FloorDS.Tables(0)
                Dim p As DataRowCollection = FloorClsTable.Rows
                For Each item In p
                    BeamProfileList.AppendAcceptedClass(item(0))
                Next
                ' Once the names are copied into the list, the table, dataset and row collection
                ' are cleared and the adapter is disposed, so the next rule starts from an empty
                ' dataset.
                FloorClsTable.Reset()
                FloorDS.Clear()
                p.Clear()
                FloorClsAdapt.Dispose()

                'use an odbc table to find the key for the data we are after
                ' using the key, get the class name
                Dim oTbl As New DSCODBCCOMLib.OdbcTable
                oTbl.SetCurrent("UK_SPT_MezzanineFloor")
                oTbl.AddSearchCriteria(0, m_ThisRule("BeamProfile").Value)
                Dim resultAB As Object = oTbl.Search()
                If resultAB.ToString = "-1" Then
                    BeamProfileList.CurrentSection = m_ThisRule("BeamProfile").Value
                    InvalidInputIndicator.SetError(BeamProfileList, GeneralHelpers.DatabaseUtilities.GetUPSString(ERR_SECTION_NOT_FOUND))
                Else
                    oTbl.SetCurrentKey(resultAB)
                    BeamProfileList.CurrentClass = oTbl.GetAt(2)
                    BeamProfileList.CurrentSection = m_ThisRule("BeamProfile").Value
                End If

                'Set the first beam orientation odd number
                OddBeamOrientationCheck.Value = m_ThisRule("OddBeamOrientation").Value

                'load odd beams orientation
                If (m_ThisRule("OddBeamOrientation").value = 1) Then
                    OddBeamOrientationCheck.Value = True
                Else
                    OddBeamOrientationCheck.Value = False
                End If

                'Set the first beam orientation even number
                FirstBeamOrientationCheck.Value = m_ThisRule("FirstBeamOrientation").Value

                'Load first beam orientation
                If (m_ThisRule("FirstBeamOrientation").value = 1) Then
                    FirstBeamOrientationCheck.Value = True
                Else
                    FirstBeamOrientationCheck.Value = False
                End If

                'Set update display
                UpdateDisplay()
                m_Initialize = False
            Catch ex As Exception
                GeneralHelpers.AsBaseAcadCommandPrompt(ex.Message)
                m_Initialize = False
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reloads the joint's data into the rule, then sets which vertical offset controls are enabled
    ''' and visible. m_Initialize is held True for the whole call and reset in Finally, so when
    ''' CurrentRule calls this, the flag is already False on return. Example: an inset floor with
    ''' type "Standard" first disables the edit, then the Inset case hides the type list but shows
    ''' and re-enables the edit.
    ''' </summary>
    Public Overrides Sub UpdateDisplay()

        m_Initialize = True
        Try

        'Load needed connections from Joint
        m_ThisRule.Joint.LoadData(m_ThisRule)

        'Disable vertikal offset if it is standard type
        If VerticalOffsetTypeList.stringKey = "Standard" Then
            VerticalOffsetEdit.Enabled = False
        Else
            VerticalOffsetEdit.Enabled = True
        End If


        'Set VControls.Visible
        Select Case m_ThisRule.FloorType
            Case eMezzanineFloorTypes.kMezzOverSail
                VerticalOffsetTypeList.Visible = True
                VerticalOffsetEdit.Visible = True
            Case eMezzanineFloorTypes.kMezzDirect
                VerticalOffsetTypeList.Visible = False
                VerticalOffsetEdit.Visible = False
            Case eMezzanineFloorTypes.kMezzInset
                VerticalOffsetTypeList.Visible = False
                VerticalOffsetEdit.Visible = True
                ' Overrides the "Standard" check above, so an inset floor always has an editable
                ' offset.
                VerticalOffsetEdit.Enabled = True
        End Select

        Finally
            m_Initialize = False
        End Try

    End Sub
    ''' <summary>
    ''' Saves the new length, and marks the box as changed from the dialog before the joint is saved
    ''' and the driven construction is rebuilt.
    ''' </summary>
    Private Sub StructBoxLengthEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StructBoxLengthEdit.ValueChanged
        If m_Initialize Then Exit Sub

        Try
            m_ThisRule("StructBoxLength").value = StructBoxLengthEdit.DoubleValue
            ' This page only ever sets the flag to 1 and never clears it.
            m_ThisRule("StructBoxChangedByDlg").value = 1
            m_ThisRule.Joint.SaveData(m_ThisRule)
            'update the connection
            m_ThisRule.Joint.UpdateDrivenConstruction()
            ' An empty message clears an error left by an earlier failed edit. On failure, the
            ' exception text is shown on this control instead.
            Me.InvalidInputIndicator.SetError(StructBoxLengthEdit, "")

        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(StructBoxLengthEdit, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as the length handler, but for the box width parameter.
    ''' </summary>
    Private Sub StructBoxWidthEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StructBoxWidthEdit.ValueChanged
        If m_Initialize Then Exit Sub

        Try
            m_ThisRule("StructBoxWidth").value = StructBoxWidthEdit.DoubleValue
            m_ThisRule("StructBoxChangedByDlg").value = 1
            m_ThisRule.Joint.SaveData(m_ThisRule)
            'update the connection
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(StructBoxWidthEdit, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(StructBoxWidthEdit, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Maps the check state to 1 or 0, saves it, and rebuilds the driven construction.
    ''' </summary>
    Private Sub OrientationCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrientationCheck.ClickEvent
        Try
            If OrientationCheck.Value = True Then
                m_ThisRule("Orientation").value = 1
            Else
                m_ThisRule("Orientation").value = 0
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            'update the connection
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(OrientationCheck, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(OrientationCheck, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the SOFromOtherEnd choice as 1 or 0, using the same save and rebuild sequence.
    ''' </summary>
    Private Sub SOFromOtherEndCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SOFromOtherEndCheck.ClickEvent
        Try
            If SOFromOtherEndCheck.Value = True Then
                m_ThisRule("SOFromOtherEnd").value = 1
            Else
                m_ThisRule("SOFromOtherEnd").value = 0

            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            'update the connection
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(SOFromOtherEndCheck, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(SOFromOtherEndCheck, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the chosen list key as a string in the rule.
    ''' </summary>
    Private Sub VerticalOffsetTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalOffsetTypeList.SelChange
        If m_Initialize Then Exit Sub
        Try
            m_ThisRule("VerticalOffsetType").Value = VerticalOffsetTypeList.stringKey
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(VerticalOffsetTypeList, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(VerticalOffsetTypeList, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the typed offset as a double, then saves and rebuilds.
    ''' </summary>
    Private Sub VerticalOffsetEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalOffsetEdit.ValueChanged
        If m_Initialize Then Exit Sub
        Try
            m_ThisRule("VerticalOffset").Value = VerticalOffsetEdit.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(VerticalOffsetEdit, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(VerticalOffsetEdit, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the picked section, then calls UpdateDisplayChange to check it against the floor
    ''' table. Any exception, including one rethrown from that check, is shown on the profile list.
    ''' </summary>
    Private Sub BeamProfileList_ProfileChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BeamProfileList.ProfileChanged
        Try
            If m_Initialize = False Then
                m_ThisRule("BeamProfile").Value = BeamProfileList.CurrentSection
                m_ThisRule.Joint.SaveData(m_ThisRule)
                m_ThisRule.Joint.UpdateDrivenConstruction()
                Call UpdateDisplayChange()
            End If
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(BeamProfileList, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the first beam orientation choice as 1 or 0, then saves and rebuilds.
    ''' </summary>
    Private Sub FirstBeamOrientationCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstBeamOrientationCheck.ClickEvent
        Try
            If FirstBeamOrientationCheck.Value = True Then
                m_ThisRule("FirstBeamOrientation").value = 1
            Else
                m_ThisRule("FirstBeamOrientation").value = 0
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            'update the connection
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(FirstBeamOrientationCheck, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(FirstBeamOrientationCheck, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the odd beam orientation choice as 1 or 0, then saves and rebuilds.
    ''' </summary>
    Private Sub OddBeamOrientationCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles OddBeamOrientationCheck.ClickEvent
        Try
            If OddBeamOrientationCheck.Value = True Then
                m_ThisRule("OddBeamOrientation").value = 1
            Else
                m_ThisRule("OddBeamOrientation").value = 0
            End If
            m_ThisRule.Joint.SaveData(m_ThisRule)
            'update the connection
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(OddBeamOrientationCheck, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(OddBeamOrientationCheck, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same column 0 search as the page load, but only sets or clears the not-found error.
    ''' It does not change the list's class.
    ''' </summary>
    Private Sub UpdateDisplayChange()
        Try
            Dim oTbl As New DSCODBCCOMLib.OdbcTable
            oTbl.SetCurrent("UK_SPT_MezzanineFloor")
            oTbl.AddSearchCriteria(0, m_ThisRule("BeamProfile").Value)
            Dim resultAB As Object = oTbl.Search()
            If resultAB.ToString = "-1" Then
                Me.InvalidInputIndicator.SetError(BeamProfileList, GeneralHelpers.DatabaseUtilities.GetUPSString(ERR_SECTION_NOT_FOUND))
                Exit Sub
            End If
            Me.InvalidInputIndicator.SetError(BeamProfileList, "")
        Catch ex As Exception
            ' Passes the failure to BeamProfileList_ProfileChanged, which shows it on the profile
            ' list.
            Throw ex
        End Try
    End Sub
End Class
