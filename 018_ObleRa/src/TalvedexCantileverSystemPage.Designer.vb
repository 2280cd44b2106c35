<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexCantileverSystemPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexCantileverSystemPage))
        Me.CantiLeverPositionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.CantiLeverRestraintOffsetEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Sheet4Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.CantiLeverPositionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CantiLeverRestraintOffsetEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CantiLeverPositionList
        '
        Me.CantiLeverPositionList.Location = New System.Drawing.Point(8, 8)
        Me.CantiLeverPositionList.Name = "CantiLeverPositionList"
        Me.CantiLeverPositionList.OcxState = CType(resources.GetObject("CantiLeverPositionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CantiLeverPositionList.Size = New System.Drawing.Size(295, 21)
        Me.CantiLeverPositionList.TabIndex = 0
        '
        'CantiLeverRestraintOffsetEdit
        '
        Me.CantiLeverRestraintOffsetEdit.Location = New System.Drawing.Point(8, 32)
        Me.CantiLeverRestraintOffsetEdit.Name = "CantiLeverRestraintOffsetEdit"
        Me.CantiLeverRestraintOffsetEdit.OcxState = CType(resources.GetObject("CantiLeverRestraintOffsetEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CantiLeverRestraintOffsetEdit.Size = New System.Drawing.Size(275, 21)
        Me.CantiLeverRestraintOffsetEdit.TabIndex = 1
        '
        'Sheet4Bitmap
        '
        Me.Sheet4Bitmap.Location = New System.Drawing.Point(309, 8)
        Me.Sheet4Bitmap.Name = "Sheet4Bitmap"
        Me.Sheet4Bitmap.OcxState = CType(resources.GetObject("Sheet4Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet4Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet4Bitmap.TabIndex = 2
        '
        'TalvedexCantileverSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet4Bitmap)
        Me.Controls.Add(Me.CantiLeverRestraintOffsetEdit)
        Me.Controls.Add(Me.CantiLeverPositionList)
        Me.Name = "TalvedexCantileverSystemPage"
        CType(Me.CantiLeverPositionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CantiLeverRestraintOffsetEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CantiLeverPositionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CantiLeverRestraintOffsetEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Sheet4Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
