<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZenreNiaRestraintSystemPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZenreNiaRestraintSystemPage))
        Me.RestraintTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SystemSettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SystemSettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SystemSettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SystemRoofConditionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SystemCladdingTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.RestraintSagBarTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestraintTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemSettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemSettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemSettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemRoofConditionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemCladdingTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestraintSagBarTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RestraintTypeList
        '
        Me.RestraintTypeList.Location = New System.Drawing.Point(8, 8)
        Me.RestraintTypeList.Name = "RestraintTypeList"
        Me.RestraintTypeList.OcxState = CType(resources.GetObject("RestraintTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RestraintTypeList.Size = New System.Drawing.Size(295, 21)
        Me.RestraintTypeList.TabIndex = 0
        '
        'SystemSettingOut1Edit
        '
        Me.SystemSettingOut1Edit.Location = New System.Drawing.Point(8, 32)
        Me.SystemSettingOut1Edit.Name = "SystemSettingOut1Edit"
        Me.SystemSettingOut1Edit.OcxState = CType(resources.GetObject("SystemSettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemSettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SystemSettingOut1Edit.TabIndex = 1
        '
        'SystemSettingOut2Edit
        '
        Me.SystemSettingOut2Edit.Location = New System.Drawing.Point(8, 56)
        Me.SystemSettingOut2Edit.Name = "SystemSettingOut2Edit"
        Me.SystemSettingOut2Edit.OcxState = CType(resources.GetObject("SystemSettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemSettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SystemSettingOut2Edit.TabIndex = 2
        '
        'SystemSettingOut3Edit
        '
        Me.SystemSettingOut3Edit.Location = New System.Drawing.Point(8, 80)
        Me.SystemSettingOut3Edit.Name = "SystemSettingOut3Edit"
        Me.SystemSettingOut3Edit.OcxState = CType(resources.GetObject("SystemSettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemSettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SystemSettingOut3Edit.TabIndex = 3
        '
        'SystemRoofConditionList
        '
        Me.SystemRoofConditionList.Location = New System.Drawing.Point(8, 104)
        Me.SystemRoofConditionList.Name = "SystemRoofConditionList"
        Me.SystemRoofConditionList.OcxState = CType(resources.GetObject("SystemRoofConditionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemRoofConditionList.Size = New System.Drawing.Size(295, 21)
        Me.SystemRoofConditionList.TabIndex = 5
        '
        'SystemCladdingTypeList
        '
        Me.SystemCladdingTypeList.Location = New System.Drawing.Point(8, 152)
        Me.SystemCladdingTypeList.Name = "SystemCladdingTypeList"
        Me.SystemCladdingTypeList.OcxState = CType(resources.GetObject("SystemCladdingTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemCladdingTypeList.Size = New System.Drawing.Size(295, 21)
        Me.SystemCladdingTypeList.TabIndex = 6
        '
        'RestraintSagBarTypeList
        '
        Me.RestraintSagBarTypeList.Location = New System.Drawing.Point(8, 128)
        Me.RestraintSagBarTypeList.Name = "RestraintSagBarTypeList"
        Me.RestraintSagBarTypeList.OcxState = CType(resources.GetObject("RestraintSagBarTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RestraintSagBarTypeList.Size = New System.Drawing.Size(295, 21)
        Me.RestraintSagBarTypeList.TabIndex = 7
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(309, 8)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 8
        '
        'ZenreNiaRestraintSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.RestraintSagBarTypeList)
        Me.Controls.Add(Me.SystemCladdingTypeList)
        Me.Controls.Add(Me.SystemRoofConditionList)
        Me.Controls.Add(Me.SystemSettingOut3Edit)
        Me.Controls.Add(Me.SystemSettingOut2Edit)
        Me.Controls.Add(Me.SystemSettingOut1Edit)
        Me.Controls.Add(Me.RestraintTypeList)
        Me.Name = "ZenreNiaRestraintSystemPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestraintTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemSettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemSettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemSettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemRoofConditionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemCladdingTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestraintSagBarTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RestraintTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SystemSettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SystemSettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SystemSettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SystemRoofConditionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SystemCladdingTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents RestraintSagBarTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls

End Class
