<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZenreNiaVCRatColumnFixingMethodPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZenreNiaVCRatColumnFixingMethodPage))
        Me.FixingMethodList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.ChangeHandingCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl()
        Me.OffsetEdit = New AxASTCONTROLSLib.AxAstUnitControl()
        Me.Sheet2Bitmap = New AxASTCONTROLSLib.AxAstControls()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FixingMethodList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChangeHandingCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FixingMethodList
        '
        Me.FixingMethodList.Location = New System.Drawing.Point(12, 12)
        Me.FixingMethodList.Name = "FixingMethodList"
        Me.FixingMethodList.OcxState = CType(resources.GetObject("FixingMethodList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FixingMethodList.Size = New System.Drawing.Size(295, 21)
        Me.FixingMethodList.TabIndex = 17
        '
        'ChangeHandingCheck
        '
        Me.ChangeHandingCheck.Location = New System.Drawing.Point(12, 39)
        Me.ChangeHandingCheck.Name = "ChangeHandingCheck"
        Me.ChangeHandingCheck.OcxState = CType(resources.GetObject("ChangeHandingCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ChangeHandingCheck.Size = New System.Drawing.Size(184, 20)
        Me.ChangeHandingCheck.TabIndex = 18
        '
        'OffsetEdit
        '
        Me.OffsetEdit.Location = New System.Drawing.Point(12, 65)
        Me.OffsetEdit.Name = "OffsetEdit"
        Me.OffsetEdit.OcxState = CType(resources.GetObject("OffsetEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.OffsetEdit.Size = New System.Drawing.Size(275, 21)
        Me.OffsetEdit.TabIndex = 19
        '
        'Sheet2Bitmap
        '
        Me.Sheet2Bitmap.Location = New System.Drawing.Point(311, 14)
        Me.Sheet2Bitmap.Name = "Sheet2Bitmap"
        Me.Sheet2Bitmap.OcxState = CType(resources.GetObject("Sheet2Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet2Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet2Bitmap.TabIndex = 40
        '
        'ZenreNiaVCRatColumnFixingMethodPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet2Bitmap)
        Me.Controls.Add(Me.OffsetEdit)
        Me.Controls.Add(Me.ChangeHandingCheck)
        Me.Controls.Add(Me.FixingMethodList)
        Me.Name = "ZenreNiaVCRatColumnFixingMethodPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FixingMethodList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChangeHandingCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FixingMethodList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents ChangeHandingCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents OffsetEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Sheet2Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
