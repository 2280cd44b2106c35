''' <summary>
''' A drop-down check list of the purlin or rail levels that get diagonal braces. AddItems adds one
''' level; Levels is the comma-separated list of the checked levels (1 for the first item), as the
''' rules store it. ChangeCompleted is raised when the user has changed the checks.
''' </summary>
Public Class DiagonalBraceLevelList
    Inherits System.Windows.Forms.UserControl

    Public Event ChangeCompleted()

    Private WithEvents m_Text As New System.Windows.Forms.TextBox
    Private WithEvents m_List As New System.Windows.Forms.CheckedListBox
    Private m_Updating As Boolean = False
    Private m_ListVisible As Boolean = False

    Public Sub New()
        MyBase.New()
        m_Text.ReadOnly = True
        m_Text.Dock = System.Windows.Forms.DockStyle.Top
        m_List.CheckOnClick = True
        m_List.Dock = System.Windows.Forms.DockStyle.Fill
        Controls.Add(m_List)
        Controls.Add(m_Text)
        ListVisible = False
    End Sub

    Public Sub AddItems(ByVal Text As String)
        m_List.Items.Add(Text)
    End Sub

    ''' <summary>
    ''' Whether the drop-down is open. Closed, the control is the one row that shows the checked
    ''' levels; open, it lists every level over the controls around it.
    ''' </summary>
    Public Property ListVisible() As Boolean
        Get
            Return m_ListVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ListVisible = Value
            Height = 0
            If Value Then
                BringToFront()
                m_List.Focus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Whatever height is set (ListVisible sets one to fit the list), the control is one row high,
    ''' or as high as all its levels when open; the parts are made after the base control.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        If m_List IsNot Nothing Then height = m_Text.Height + If(m_ListVisible, m_List.ItemHeight * m_List.Items.Count + 2 * System.Windows.Forms.SystemInformation.Border3DSize.Height, 0)
        MyBase.SetBoundsCore(x, y, width, height, specified)
    End Sub

    Public Property Levels() As String
        Get
            Dim Result As String = ""
            For Each Index As Integer In m_List.CheckedIndices
                Result &= (Index + 1).ToString & ","
            Next
            Return Result
        End Get
        Set(ByVal Value As String)
            m_Updating = True
            Dim Checked() As String = CStr(Value & "").Split(","c)
            For Index As Integer = 0 To m_List.Items.Count - 1
                m_List.SetItemChecked(Index, Array.IndexOf(Checked, (Index + 1).ToString) >= 0)
            Next
            ShowLevels()
            m_Updating = False
        End Set
    End Property

    Private Sub ShowLevels()
        m_Text.Text = ""
        For Each Item As Object In m_List.CheckedItems
            m_Text.Text &= IIf(m_Text.Text = "", "", ", ") & Item
        Next
    End Sub

    Private Sub m_Text_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Text.Click
        ListVisible = Not ListVisible
    End Sub

    Private Sub DiagonalBraceLevelList_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ListVisible = False
    End Sub

    Private Sub m_List_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles m_List.ItemCheck
        If m_Updating Then Exit Sub
        ' The check changes after this event: report it once it has.
        BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf RaiseChangeCompleted))
    End Sub

    Private Sub RaiseChangeCompleted()
        ShowLevels()
        RaiseEvent ChangeCompleted()
    End Sub
End Class
