<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraRoofRestraintSystemPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraRoofRestraintSystemPage))
        Me.SettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.TypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.RoofConditionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SagBarTypeAdjToSRSList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.CladdingTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.CladdingFixingList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls
        Me.DecreaseNumberOfRowsCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.SettingOut5Edit = New AxASTCONTROLSLib.AxAstUnitControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RoofConditionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SagBarTypeAdjToSRSList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingFixingList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DecreaseNumberOfRowsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut5Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SettingOut4Edit
        '
        Me.SettingOut4Edit.Location = New System.Drawing.Point(12, 84)
        Me.SettingOut4Edit.Name = "SettingOut4Edit"
        Me.SettingOut4Edit.OcxState = CType(resources.GetObject("SettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut4Edit.TabIndex = 4
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(12, 63)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut3Edit.TabIndex = 3
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(12, 41)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut2Edit.TabIndex = 2
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(12, 20)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut1Edit.TabIndex = 1
        '
        'TypeList
        '
        Me.TypeList.Location = New System.Drawing.Point(12, -1)
        Me.TypeList.Name = "TypeList"
        Me.TypeList.OcxState = CType(resources.GetObject("TypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypeList.Size = New System.Drawing.Size(295, 21)
        Me.TypeList.TabIndex = 0
        '
        'RoofConditionList
        '
        Me.RoofConditionList.Location = New System.Drawing.Point(12, 145)
        Me.RoofConditionList.Name = "RoofConditionList"
        Me.RoofConditionList.OcxState = CType(resources.GetObject("RoofConditionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RoofConditionList.Size = New System.Drawing.Size(295, 21)
        Me.RoofConditionList.TabIndex = 7
        '
        'SagBarTypeAdjToSRSList
        '
        Me.SagBarTypeAdjToSRSList.Location = New System.Drawing.Point(12, 166)
        Me.SagBarTypeAdjToSRSList.Name = "SagBarTypeAdjToSRSList"
        Me.SagBarTypeAdjToSRSList.OcxState = CType(resources.GetObject("SagBarTypeAdjToSRSList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SagBarTypeAdjToSRSList.Size = New System.Drawing.Size(295, 21)
        Me.SagBarTypeAdjToSRSList.TabIndex = 8
        '
        'CladdingTypeList
        '
        Me.CladdingTypeList.Location = New System.Drawing.Point(12, 187)
        Me.CladdingTypeList.Name = "CladdingTypeList"
        Me.CladdingTypeList.OcxState = CType(resources.GetObject("CladdingTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingTypeList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingTypeList.TabIndex = 9
        '
        'CladdingFixingList
        '
        Me.CladdingFixingList.Location = New System.Drawing.Point(12, 208)
        Me.CladdingFixingList.Name = "CladdingFixingList"
        Me.CladdingFixingList.OcxState = CType(resources.GetObject("CladdingFixingList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingFixingList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingFixingList.TabIndex = 10
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(315, 14)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 11
        '
        'DecreaseNumberOfRowsCheck
        '
        Me.DecreaseNumberOfRowsCheck.Location = New System.Drawing.Point(12, 123)
        Me.DecreaseNumberOfRowsCheck.Name = "DecreaseNumberOfRowsCheck"
        Me.DecreaseNumberOfRowsCheck.OcxState = CType(resources.GetObject("DecreaseNumberOfRowsCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DecreaseNumberOfRowsCheck.Size = New System.Drawing.Size(183, 24)
        Me.DecreaseNumberOfRowsCheck.TabIndex = 6
        '
        'SettingOut5Edit
        '
        Me.SettingOut5Edit.Location = New System.Drawing.Point(12, 105)
        Me.SettingOut5Edit.Name = "SettingOut5Edit"
        Me.SettingOut5Edit.OcxState = CType(resources.GetObject("SettingOut5Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut5Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut5Edit.TabIndex = 5
        '
        'UltraRoofRestraintSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.SettingOut5Edit)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.CladdingFixingList)
        Me.Controls.Add(Me.CladdingTypeList)
        Me.Controls.Add(Me.SagBarTypeAdjToSRSList)
        Me.Controls.Add(Me.RoofConditionList)
        Me.Controls.Add(Me.SettingOut4Edit)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Controls.Add(Me.TypeList)
        Me.Controls.Add(Me.DecreaseNumberOfRowsCheck)
        Me.Name = "UltraRoofRestraintSystemPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RoofConditionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SagBarTypeAdjToSRSList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingFixingList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DecreaseNumberOfRowsCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut5Edit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents RoofConditionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SagBarTypeAdjToSRSList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CladdingTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CladdingFixingList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents DecreaseNumberOfRowsCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents AxAstUnitControl1 As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut5Edit As AxASTCONTROLSLib.AxAstUnitControl
End Class
