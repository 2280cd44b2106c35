Option Strict Off
Option Explicit On
Partial Class MineliaRoofRestraintSystemPage
	Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
	Friend WithEvents RestraintSystemTypeList As AxASTCONTROLSLib.AxAstComboTableControl
	Friend WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
	Friend WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
	Friend WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents RoofConditionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CladdingTypeTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents RestraintStaggerPositionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents ValleyConditionCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents RestraintSystemPicture As AxASTCONTROLSLib.AxAstControls

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MineliaRoofRestraintSystemPage))
        Me.RestraintSystemTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.CladdingTypeTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.RestraintStaggerPositionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.RoofConditionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.ValleyConditionCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.RestraintSystemPicture = New AxASTCONTROLSLib.AxAstControls
        CType(Me.RestraintSystemTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingTypeTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestraintStaggerPositionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RoofConditionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValleyConditionCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestraintSystemPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RestraintSystemTypeList
        '
        Me.RestraintSystemTypeList.Location = New System.Drawing.Point(8, 8)
        Me.RestraintSystemTypeList.Name = "RestraintSystemTypeList"
        Me.RestraintSystemTypeList.OcxState = CType(resources.GetObject("RestraintSystemTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RestraintSystemTypeList.Size = New System.Drawing.Size(295, 21)
        Me.RestraintSystemTypeList.TabIndex = 11
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(8, 80)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut3Edit.TabIndex = 14
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(8, 56)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut2Edit.TabIndex = 13
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(8, 32)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut1Edit.TabIndex = 12
        '
        'CladdingTypeTypeList
        '
        Me.CladdingTypeTypeList.Location = New System.Drawing.Point(8, 152)
        Me.CladdingTypeTypeList.Name = "CladdingTypeTypeList"
        Me.CladdingTypeTypeList.OcxState = CType(resources.GetObject("CladdingTypeTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingTypeTypeList.Size = New System.Drawing.Size(295, 21)
        Me.CladdingTypeTypeList.TabIndex = 15
        '
        'RestraintStaggerPositionList
        '
        Me.RestraintStaggerPositionList.Location = New System.Drawing.Point(8, 176)
        Me.RestraintStaggerPositionList.Name = "RestraintStaggerPositionList"
        Me.RestraintStaggerPositionList.OcxState = CType(resources.GetObject("RestraintStaggerPositionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RestraintStaggerPositionList.Size = New System.Drawing.Size(295, 21)
        Me.RestraintStaggerPositionList.TabIndex = 16
        '
        'RoofConditionList
        '
        Me.RoofConditionList.Location = New System.Drawing.Point(8, 104)
        Me.RoofConditionList.Name = "RoofConditionList"
        Me.RoofConditionList.OcxState = CType(resources.GetObject("RoofConditionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RoofConditionList.Size = New System.Drawing.Size(295, 21)
        Me.RoofConditionList.TabIndex = 20
        '
        'ValleyConditionCheck
        '
        Me.ValleyConditionCheck.Location = New System.Drawing.Point(8, 128)
        Me.ValleyConditionCheck.Name = "ValleyConditionCheck"
        Me.ValleyConditionCheck.OcxState = CType(resources.GetObject("ValleyConditionCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ValleyConditionCheck.Size = New System.Drawing.Size(184, 24)
        Me.ValleyConditionCheck.TabIndex = 21
        '
        'RestraintSystemPicture
        '
        Me.RestraintSystemPicture.Location = New System.Drawing.Point(312, 8)
        Me.RestraintSystemPicture.Name = "RestraintSystemPicture"
        Me.RestraintSystemPicture.OcxState = CType(resources.GetObject("RestraintSystemPicture.OcxState"), System.Windows.Forms.AxHost.State)
        Me.RestraintSystemPicture.Size = New System.Drawing.Size(200, 200)
        Me.RestraintSystemPicture.TabIndex = 22
        '
        'MineliaRoofRestraintSystemPage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.RestraintSystemPicture)
        Me.Controls.Add(Me.ValleyConditionCheck)
        Me.Controls.Add(Me.RoofConditionList)
        Me.Controls.Add(Me.RestraintStaggerPositionList)
        Me.Controls.Add(Me.CladdingTypeTypeList)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Controls.Add(Me.RestraintSystemTypeList)
        Me.Name = "MineliaRoofRestraintSystemPage"
        CType(Me.RestraintSystemTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingTypeTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestraintStaggerPositionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RoofConditionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValleyConditionCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestraintSystemPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
