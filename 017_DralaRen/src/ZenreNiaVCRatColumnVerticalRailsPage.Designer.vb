<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZenreNiaVCRatColumnVerticalRailsPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZenreNiaVCRatColumnVerticalRailsPage))
        Me.TopHatUpperProjectionEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.TopHatLowerProjectionEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.UseTopHatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.VerticalRailFixingFaceList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopHatUpperProjectionEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopHatLowerProjectionEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseTopHatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VerticalRailFixingFaceList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TopHatUpperProjectionEdit
        '
        Me.TopHatUpperProjectionEdit.Location = New System.Drawing.Point(12, 89)
        Me.TopHatUpperProjectionEdit.Name = "TopHatUpperProjectionEdit"
        Me.TopHatUpperProjectionEdit.OcxState = CType(resources.GetObject("TopHatUpperProjectionEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopHatUpperProjectionEdit.Size = New System.Drawing.Size(275, 21)
        Me.TopHatUpperProjectionEdit.TabIndex = 19
        '
        'TopHatLowerProjectionEdit
        '
        Me.TopHatLowerProjectionEdit.Location = New System.Drawing.Point(12, 64)
        Me.TopHatLowerProjectionEdit.Name = "TopHatLowerProjectionEdit"
        Me.TopHatLowerProjectionEdit.OcxState = CType(resources.GetObject("TopHatLowerProjectionEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopHatLowerProjectionEdit.Size = New System.Drawing.Size(275, 21)
        Me.TopHatLowerProjectionEdit.TabIndex = 18
        '
        'UseTopHatCheck
        '
        Me.UseTopHatCheck.Location = New System.Drawing.Point(12, 39)
        Me.UseTopHatCheck.Name = "UseTopHatCheck"
        Me.UseTopHatCheck.OcxState = CType(resources.GetObject("UseTopHatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseTopHatCheck.Size = New System.Drawing.Size(184, 21)
        Me.UseTopHatCheck.TabIndex = 17
        '
        'VerticalRailFixingFaceList
        '
        Me.VerticalRailFixingFaceList.Location = New System.Drawing.Point(12, 12)
        Me.VerticalRailFixingFaceList.Name = "VerticalRailFixingFaceList"
        Me.VerticalRailFixingFaceList.OcxState = CType(resources.GetObject("VerticalRailFixingFaceList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VerticalRailFixingFaceList.Size = New System.Drawing.Size(295, 21)
        Me.VerticalRailFixingFaceList.TabIndex = 16
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(311, 15)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 39
        '
        'ZenreNiaVCRatColumnVerticalRailsPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.TopHatUpperProjectionEdit)
        Me.Controls.Add(Me.TopHatLowerProjectionEdit)
        Me.Controls.Add(Me.UseTopHatCheck)
        Me.Controls.Add(Me.VerticalRailFixingFaceList)
        Me.Name = "ZenreNiaVCRatColumnVerticalRailsPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopHatUpperProjectionEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopHatLowerProjectionEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseTopHatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerticalRailFixingFaceList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TopHatUpperProjectionEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TopHatLowerProjectionEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents UseTopHatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents VerticalRailFixingFaceList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls

End Class
