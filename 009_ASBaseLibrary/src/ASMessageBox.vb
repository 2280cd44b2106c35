''' <summary>
''' The answer of ASMessageBox.Show: the first button gives 1, the second 2, the third 3.
''' The rules read the first button under these names.
''' </summary>
Public Enum ASMessageBoxResults
    OK = 1
    Yes = 1
    Custom1 = 1
End Enum

''' <summary>
''' COM error codes the host's selection calls raise when the user ends or aborts a selection.
''' </summary>
Public Class ASErrorCodes
    Public Const InputAbortCode As Integer = AstSTEELAUTOMATIONLib.eUIErrorCodes.InputAbort
    Public Const InputErrorCode As Integer = AstSTEELAUTOMATIONLib.eUIErrorCodes.InputError
    Public Const SelectionCancelCode As Integer = AstSTEELAUTOMATIONLib.eUIErrorCodes.SelectionCancel
End Class

''' <summary>
''' A message box whose buttons carry the caller's texts. An empty text leaves its button out.
''' </summary>
Public Class ASMessageBox
    Inherits System.Windows.Forms.Form

    Private m_Result As Integer = 0

    Private Sub New(ByVal Text As String, ByVal Caption As String, ByVal Icon As MessageBoxIcon, ByVal ButtonTexts() As String)
        MyBase.New()
        Me.Text = Caption
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        AutoSize = True
        AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Padding = New Padding(12)

        Dim Layout As New TableLayoutPanel
        Layout.AutoSize = True
        Layout.ColumnCount = 2
        Layout.RowCount = 2
        Dim IconBox As New PictureBox
        IconBox.SizeMode = PictureBoxSizeMode.AutoSize
        IconBox.Image = IconImage(Icon)
        Layout.Controls.Add(IconBox, 0, 0)
        Dim Message As New Label
        Message.AutoSize = True
        Message.MaximumSize = New Size(480, 0)
        Message.Text = Text
        Layout.Controls.Add(Message, 1, 0)

        Dim Buttons As New FlowLayoutPanel
        Buttons.AutoSize = True
        Buttons.FlowDirection = FlowDirection.RightToLeft
        Buttons.Dock = DockStyle.Fill
        For Index As Integer = ButtonTexts.Length - 1 To 0 Step -1
            If ButtonTexts(Index) <> "" Then
                Dim Choice As New Button
                Choice.AutoSize = True
                Choice.Text = ButtonTexts(Index)
                Choice.Tag = Index + 1
                AddHandler Choice.Click, AddressOf Choice_Click
                Buttons.Controls.Add(Choice)
            End If
        Next
        Layout.Controls.Add(Buttons, 0, 1)
        Layout.SetColumnSpan(Buttons, 2)
        Controls.Add(Layout)
    End Sub

    Private Shared Function IconImage(ByVal Icon As MessageBoxIcon) As Image
        Select Case Icon
            Case MessageBoxIcon.Error
                Return SystemIcons.Error.ToBitmap()
            Case MessageBoxIcon.Warning
                Return SystemIcons.Warning.ToBitmap()
            Case MessageBoxIcon.Information
                Return SystemIcons.Information.ToBitmap()
            Case MessageBoxIcon.Question
                Return SystemIcons.Question.ToBitmap()
        End Select
        Return Nothing
    End Function

    Private Sub Choice_Click(ByVal sender As Object, ByVal e As EventArgs)
        m_Result = CInt(CType(sender, Button).Tag)
        Close()
    End Sub

    ''' <summary>
    ''' Shows the box modally and returns the number of the button pressed (0 when closed otherwise).
    ''' </summary>
    Public Overloads Shared Function Show(ByVal Text As String, ByVal Caption As String, ByVal Icon As MessageBoxIcon, _
                                          ByVal Button1 As String, ByVal Button2 As String, Optional ByVal Button3 As String = "") As ASMessageBoxResults
        Using Box As New ASMessageBox(Text, Caption, Icon, New String() {Button1, Button2, Button3})
            Box.ShowDialog()
            Return CType(Box.m_Result, ASMessageBoxResults)
        End Using
    End Function
End Class
