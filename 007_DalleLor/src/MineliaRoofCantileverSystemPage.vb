Partial Public Class MineliaRoofCantileverSystemPage
    Private m_IsInitialising As Boolean = True
    Private m_Levels As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Nothing is stored but leaves the controls as they were; errors while filling the page go to
    ''' a message box instead of the caller.
    ''' </summary>
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Try
                m_CurrentRule = Value
                If m_CurrentRule Is Nothing Then Exit Property
                'Initialise variables
                m_IsInitialising = True
                'put code to initialise controls - Otherwise it won't show in the same vb/aspx form
                InitialiseControls()

                UpdateDisplay()
                m_IsInitialising = False
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set
    End Property
    Private Sub InitialiseControls()
        ' The picture key is fixed and does not follow the list selections.
        CantileverSystemPicture.Key = 20976
    End Sub

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try

        ' Reload from the joint first so the controls show what it holds.
        m_CurrentRule.Joint.LoadData(m_CurrentRule)

        'Cantilever Position List
        CantileverTypeList.stringKey = m_CurrentRule.Attributes("CantileverPurlinRestraintPosition").Value

        'offset from edge of purlin
        CantileverRestraintOffsetEdit.DoubleValue = m_CurrentRule.Attributes("CantileverPurlinRestraintOffset").Value

        CantileverRestraintSystemTypeList.stringKey = m_CurrentRule.Attributes("CantileverPurlinRestraintType").Value

        'Put in some logic here to cope with fact that rule is used by roof system for left hand side
        'and right hand side tie
        If m_CurrentRule.Attributes("IsCantileverLeftStub").Value = 1 _
            AndAlso m_CurrentRule.Attributes("IsCantileverRightStub").Value = 1 Then

            ' Position is editable only when both stub flags are 1; otherwise it shows the stored
            ' value but is locked.
            CantileverTypeList.Enabled = True
        Else
            CantileverTypeList.Enabled = False
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub
    Private Sub CantileverTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CantileverTypeList.SelChange
        'This code is required for the StateChange to set the new Value (as a string) everything else is custom
        If m_CurrentRule.Attributes("CantileverPurlinRestraintPosition").Value = CantileverTypeList.stringKey Then Exit Sub
        ' Setting the same key again, as UpdateDisplay does, ends at the check above with no save
        ' or rebuild.
        m_CurrentRule.Attributes("CantileverPurlinRestraintPosition").Value = CantileverTypeList.stringKey

        ' Save before rebuilding, then redisplay, so the page shows the values the joint holds
        ' after the rebuild.
        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
    Private Sub CantileverRestraintOffsetEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CantileverRestraintOffsetEdit.ValueChanged
        If m_CurrentRule.Attributes("CantileverPurlinRestraintOffset").Value = CantileverRestraintOffsetEdit.DoubleValue Then Exit Sub
        ' Exact Double comparison; any change at all saves and rebuilds.
        m_CurrentRule.Attributes("CantileverPurlinRestraintOffset").Value = CantileverRestraintOffsetEdit.DoubleValue

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    Private Sub CantileverRestraintSystemTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CantileverRestraintSystemTypeList.SelChange
        'This code is required for the StateChange to set the new Value (as a string) everything else is custom
        If m_CurrentRule.Attributes("CantileverPurlinRestraintType").Value = CantileverRestraintSystemTypeList.stringKey Then Exit Sub
        m_CurrentRule.Attributes("CantileverPurlinRestraintType").Value = CantileverRestraintSystemTypeList.stringKey

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
End Class
