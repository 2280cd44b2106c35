<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraRoofCantileverPurlinRestraintSystemPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraRoofCantileverPurlinRestraintSystemPage))
        Me.RoofConditionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.RestraintOffsetEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.PositionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.EavesBraceCSKboltCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls
        Me.EavesTieTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.UnderPurlinCleatGapEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.EavesTieTypeTopList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.CladdingTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RoofConditionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestraintOffsetEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PositionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceCSKboltCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesTieTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UnderPurlinCleatGapEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesTieTypeTopList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RoofConditionList
        '
        Me.RoofConditionList.Location = New System.Drawing.Point(12, 56)
        Me.RoofConditionList.Name = "RoofConditionList"
        Me.RoofConditionList.OcxState = CType(resources.GetObject("RoofConditionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RoofConditionList.Size = New System.Drawing.Size(295, 21)
        Me.RoofConditionList.TabIndex = 2
        '
        'RestraintOffsetEdit
        '
        Me.RestraintOffsetEdit.Location = New System.Drawing.Point(12, 32)
        Me.RestraintOffsetEdit.Name = "RestraintOffsetEdit"
        Me.RestraintOffsetEdit.OcxState = CType(resources.GetObject("RestraintOffsetEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RestraintOffsetEdit.Size = New System.Drawing.Size(275, 21)
        Me.RestraintOffsetEdit.TabIndex = 1
        '
        'PositionList
        '
        Me.PositionList.Location = New System.Drawing.Point(12, 8)
        Me.PositionList.Name = "PositionList"
        Me.PositionList.OcxState = CType(resources.GetObject("PositionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PositionList.Size = New System.Drawing.Size(295, 21)
        Me.PositionList.TabIndex = 0
        '
        'EavesBraceCSKboltCheck
        '
        Me.EavesBraceCSKboltCheck.Location = New System.Drawing.Point(11, 110)
        Me.EavesBraceCSKboltCheck.Name = "EavesBraceCSKboltCheck"
        Me.EavesBraceCSKboltCheck.OcxState = CType(resources.GetObject("EavesBraceCSKboltCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceCSKboltCheck.Size = New System.Drawing.Size(183, 24)
        Me.EavesBraceCSKboltCheck.TabIndex = 3
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(312, 14)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 7
        '
        'EavesTieTypeList
        '
        Me.EavesTieTypeList.Location = New System.Drawing.Point(12, 137)
        Me.EavesTieTypeList.Name = "EavesTieTypeList"
        Me.EavesTieTypeList.OcxState = CType(resources.GetObject("EavesTieTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesTieTypeList.Size = New System.Drawing.Size(295, 21)
        Me.EavesTieTypeList.TabIndex = 4
        '
        'UnderPurlinCleatGapEdit
        '
        Me.UnderPurlinCleatGapEdit.Location = New System.Drawing.Point(12, 164)
        Me.UnderPurlinCleatGapEdit.Name = "UnderPurlinCleatGapEdit"
        Me.UnderPurlinCleatGapEdit.OcxState = CType(resources.GetObject("UnderPurlinCleatGapEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UnderPurlinCleatGapEdit.Size = New System.Drawing.Size(275, 21)
        Me.UnderPurlinCleatGapEdit.TabIndex = 5
        '
        'EavesTieTypeTopList
        '
        Me.EavesTieTypeTopList.Location = New System.Drawing.Point(11, 191)
        Me.EavesTieTypeTopList.Name = "EavesTieTypeTopList"
        Me.EavesTieTypeTopList.OcxState = CType(resources.GetObject("EavesTieTypeTopList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesTieTypeTopList.Size = New System.Drawing.Size(295, 21)
        Me.EavesTieTypeTopList.TabIndex = 6
        '
        'CladdingTypeList
        '
        Me.CladdingTypeList.Location = New System.Drawing.Point(12, 83)
        Me.CladdingTypeList.Name = "CladdingTypeList"
        Me.CladdingTypeList.OcxState = CType(resources.GetObject("CladdingTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingTypeList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingTypeList.TabIndex = 10
        '
        'UltraRoofCantileverPurlinRestraintSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.CladdingTypeList)
        Me.Controls.Add(Me.EavesTieTypeTopList)
        Me.Controls.Add(Me.UnderPurlinCleatGapEdit)
        Me.Controls.Add(Me.EavesTieTypeList)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.EavesBraceCSKboltCheck)
        Me.Controls.Add(Me.RoofConditionList)
        Me.Controls.Add(Me.RestraintOffsetEdit)
        Me.Controls.Add(Me.PositionList)
        Me.Name = "UltraRoofCantileverPurlinRestraintSystemPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RoofConditionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestraintOffsetEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PositionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceCSKboltCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesTieTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UnderPurlinCleatGapEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesTieTypeTopList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RoofConditionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents RestraintOffsetEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents PositionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents EavesBraceCSKboltCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents EavesTieTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents UnderPurlinCleatGapEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EavesTieTypeTopList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CladdingTypeList As AxASTCONTROLSLib.AxAstComboTableControl
End Class
