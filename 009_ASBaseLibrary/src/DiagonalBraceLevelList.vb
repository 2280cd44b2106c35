''' <summary>
''' A drop-down check list of the purlin or rail levels that get diagonal braces. AddItems adds one
''' level; Levels is the comma-separated list of the checked levels (1 for the first item), as the
''' rules store it. ChangeCompleted is raised when the user has changed the checks.
''' </summary>
Public Class DiagonalBraceLevelList
    Inherits System.Windows.Forms.UserControl

    Public Event ChangeCompleted()

    Private WithEvents m_List As New System.Windows.Forms.CheckedListBox
    Private m_Updating As Boolean = False
    Private m_ListVisible As Boolean = False

    Public Sub New()
        MyBase.New()
        m_List.CheckOnClick = True
        m_List.Dock = System.Windows.Forms.DockStyle.Fill
        Controls.Add(m_List)
    End Sub

    Public Sub AddItems(ByVal Text As String)
        m_List.Items.Add(Text)
    End Sub

    ''' <summary>
    ''' Whether the drop-down is open; the levels stay listed in the control either way.
    ''' </summary>
    Public Property ListVisible() As Boolean
        Get
            Return m_ListVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ListVisible = Value
        End Set
    End Property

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
            m_Updating = False
        End Set
    End Property

    Private Sub m_List_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles m_List.ItemCheck
        If m_Updating Then Exit Sub
        ' The check changes after this event: report it once it has.
        BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf RaiseChangeCompleted))
    End Sub

    Private Sub RaiseChangeCompleted()
        RaiseEvent ChangeCompleted()
    End Sub
End Class
