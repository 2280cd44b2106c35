<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexSideRestraintSystemPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexSideRestraintSystemPage))
        Me.StrutTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SystemTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SystemSettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SystemSettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SystemSettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SystemSettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.FlushWebList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.UseTurnedSRSCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.StrutTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemSettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemSettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemSettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SystemSettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FlushWebList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseTurnedSRSCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StrutTypeList
        '
        Me.StrutTypeList.Location = New System.Drawing.Point(12, 5)
        Me.StrutTypeList.Name = "StrutTypeList"
        Me.StrutTypeList.OcxState = CType(resources.GetObject("StrutTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StrutTypeList.Size = New System.Drawing.Size(295, 21)
        Me.StrutTypeList.TabIndex = 0
        '
        'SystemTypeList
        '
        Me.SystemTypeList.Location = New System.Drawing.Point(12, 30)
        Me.SystemTypeList.Name = "SystemTypeList"
        Me.SystemTypeList.OcxState = CType(resources.GetObject("SystemTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemTypeList.Size = New System.Drawing.Size(295, 21)
        Me.SystemTypeList.TabIndex = 1
        '
        'SystemSettingOut1Edit
        '
        Me.SystemSettingOut1Edit.Location = New System.Drawing.Point(12, 55)
        Me.SystemSettingOut1Edit.Name = "SystemSettingOut1Edit"
        Me.SystemSettingOut1Edit.OcxState = CType(resources.GetObject("SystemSettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemSettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SystemSettingOut1Edit.TabIndex = 2
        '
        'SystemSettingOut2Edit
        '
        Me.SystemSettingOut2Edit.Location = New System.Drawing.Point(12, 80)
        Me.SystemSettingOut2Edit.Name = "SystemSettingOut2Edit"
        Me.SystemSettingOut2Edit.OcxState = CType(resources.GetObject("SystemSettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemSettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SystemSettingOut2Edit.TabIndex = 3
        '
        'SystemSettingOut3Edit
        '
        Me.SystemSettingOut3Edit.Location = New System.Drawing.Point(12, 105)
        Me.SystemSettingOut3Edit.Name = "SystemSettingOut3Edit"
        Me.SystemSettingOut3Edit.OcxState = CType(resources.GetObject("SystemSettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemSettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SystemSettingOut3Edit.TabIndex = 4
        '
        'SystemSettingOut4Edit
        '
        Me.SystemSettingOut4Edit.Location = New System.Drawing.Point(12, 130)
        Me.SystemSettingOut4Edit.Name = "SystemSettingOut4Edit"
        Me.SystemSettingOut4Edit.OcxState = CType(resources.GetObject("SystemSettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SystemSettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.SystemSettingOut4Edit.TabIndex = 5
        '
        'FlushWebList
        '
        Me.FlushWebList.Location = New System.Drawing.Point(12, 155)
        Me.FlushWebList.Name = "FlushWebList"
        Me.FlushWebList.OcxState = CType(resources.GetObject("FlushWebList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FlushWebList.Size = New System.Drawing.Size(295, 21)
        Me.FlushWebList.TabIndex = 6
        '
        'UseTurnedSRSCheck
        '
        Me.UseTurnedSRSCheck.Location = New System.Drawing.Point(12, 180)
        Me.UseTurnedSRSCheck.Name = "UseTurnedSRSCheck"
        Me.UseTurnedSRSCheck.OcxState = CType(resources.GetObject("UseTurnedSRSCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseTurnedSRSCheck.Size = New System.Drawing.Size(184, 21)
        Me.UseTurnedSRSCheck.TabIndex = 7
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(313, 5)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 8
        '
        'TalvedexSideRestraintSystemPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.UseTurnedSRSCheck)
        Me.Controls.Add(Me.FlushWebList)
        Me.Controls.Add(Me.SystemSettingOut4Edit)
        Me.Controls.Add(Me.SystemSettingOut3Edit)
        Me.Controls.Add(Me.SystemSettingOut2Edit)
        Me.Controls.Add(Me.SystemSettingOut1Edit)
        Me.Controls.Add(Me.SystemTypeList)
        Me.Controls.Add(Me.StrutTypeList)
        Me.Name = "TalvedexSideRestraintSystemPage"
        CType(Me.StrutTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemSettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemSettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemSettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SystemSettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FlushWebList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseTurnedSRSCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StrutTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SystemTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SystemSettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SystemSettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SystemSettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SystemSettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents FlushWebList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents UseTurnedSRSCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
