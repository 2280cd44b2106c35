<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexSideVerticalRailsPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexSideVerticalRailsPage))
        Me.VerticalRailFixingFaceList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SwapFirstTypeCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet2Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.VerticalRailFixingFaceList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwapFirstTypeCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VerticalRailFixingFaceList
        '
        Me.VerticalRailFixingFaceList.Location = New System.Drawing.Point(12, 10)
        Me.VerticalRailFixingFaceList.Name = "VerticalRailFixingFaceList"
        Me.VerticalRailFixingFaceList.OcxState = CType(resources.GetObject("VerticalRailFixingFaceList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VerticalRailFixingFaceList.Size = New System.Drawing.Size(295, 21)
        Me.VerticalRailFixingFaceList.TabIndex = 0
        '
        'SwapFirstTypeCheck
        '
        Me.SwapFirstTypeCheck.Location = New System.Drawing.Point(12, 35)
        Me.SwapFirstTypeCheck.Name = "SwapFirstTypeCheck"
        Me.SwapFirstTypeCheck.OcxState = CType(resources.GetObject("SwapFirstTypeCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SwapFirstTypeCheck.Size = New System.Drawing.Size(184, 21)
        Me.SwapFirstTypeCheck.TabIndex = 1
        '
        'Sheet2Bitmap
        '
        Me.Sheet2Bitmap.Location = New System.Drawing.Point(313, 10)
        Me.Sheet2Bitmap.Name = "Sheet2Bitmap"
        Me.Sheet2Bitmap.OcxState = CType(resources.GetObject("Sheet2Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet2Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet2Bitmap.TabIndex = 2
        '
        'TalvedexSideVerticalRailsPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet2Bitmap)
        Me.Controls.Add(Me.SwapFirstTypeCheck)
        Me.Controls.Add(Me.VerticalRailFixingFaceList)
        Me.Name = "TalvedexSideVerticalRailsPage"
        CType(Me.VerticalRailFixingFaceList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwapFirstTypeCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents VerticalRailFixingFaceList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SwapFirstTypeCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet2Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
