<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraRoofDiagonalBracesPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraRoofDiagonalBracesPage))
        Me.DbPurlinLevelsList = New ASBaseLibrary.DiagonalBraceLevelList
        Me.AxAstStaticDBTextControl1 = New AxASTCONTROLSLib.AxAstStaticDBTextControl
        Me.DbDesignRuleCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.DiagonalBraceConnectionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.Sheet2Bitmap = New AxASTCONTROLSLib.AxAstControls
        Me.SettingOutXEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOutYEdit = New AxASTCONTROLSLib.AxAstUnitControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DiagonalBraceConnectionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutXEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutYEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DbPurlinLevelsList
        '
        Me.DbPurlinLevelsList.Levels = ""
        Me.DbPurlinLevelsList.ListVisible = False
        Me.DbPurlinLevelsList.Location = New System.Drawing.Point(182, 32)
        Me.DbPurlinLevelsList.MaximumSize = New System.Drawing.Size(125, 150)
        Me.DbPurlinLevelsList.Name = "DbPurlinLevelsList"
        Me.DbPurlinLevelsList.Size = New System.Drawing.Size(125, 150)
        Me.DbPurlinLevelsList.TabIndex = 2
        '
        'AxAstStaticDBTextControl1
        '
        Me.AxAstStaticDBTextControl1.Location = New System.Drawing.Point(12, 32)
        Me.AxAstStaticDBTextControl1.Name = "AxAstStaticDBTextControl1"
        Me.AxAstStaticDBTextControl1.OcxState = CType(resources.GetObject("AxAstStaticDBTextControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAstStaticDBTextControl1.Size = New System.Drawing.Size(148, 21)
        Me.AxAstStaticDBTextControl1.TabIndex = 1
        '
        'DbDesignRuleCheck
        '
        Me.DbDesignRuleCheck.Location = New System.Drawing.Point(12, 8)
        Me.DbDesignRuleCheck.Name = "DbDesignRuleCheck"
        Me.DbDesignRuleCheck.OcxState = CType(resources.GetObject("DbDesignRuleCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DbDesignRuleCheck.Size = New System.Drawing.Size(184, 21)
        Me.DbDesignRuleCheck.TabIndex = 0
        '
        'DiagonalBraceConnectionList
        '
        Me.DiagonalBraceConnectionList.Location = New System.Drawing.Point(12, 56)
        Me.DiagonalBraceConnectionList.Name = "DiagonalBraceConnectionList"
        Me.DiagonalBraceConnectionList.OcxState = CType(resources.GetObject("DiagonalBraceConnectionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DiagonalBraceConnectionList.Size = New System.Drawing.Size(295, 21)
        Me.DiagonalBraceConnectionList.TabIndex = 3
        '
        'Sheet2Bitmap
        '
        Me.Sheet2Bitmap.Location = New System.Drawing.Point(311, 14)
        Me.Sheet2Bitmap.Name = "Sheet2Bitmap"
        Me.Sheet2Bitmap.OcxState = CType(resources.GetObject("Sheet2Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet2Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet2Bitmap.TabIndex = 6
        '
        'SettingOutXEdit
        '
        Me.SettingOutXEdit.Location = New System.Drawing.Point(12, 80)
        Me.SettingOutXEdit.Name = "SettingOutXEdit"
        Me.SettingOutXEdit.OcxState = CType(resources.GetObject("SettingOutXEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutXEdit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOutXEdit.TabIndex = 4
        '
        'SettingOutYEdit
        '
        Me.SettingOutYEdit.Location = New System.Drawing.Point(12, 104)
        Me.SettingOutYEdit.Name = "SettingOutYEdit"
        Me.SettingOutYEdit.OcxState = CType(resources.GetObject("SettingOutYEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutYEdit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOutYEdit.TabIndex = 5
        '
        'UltraRoofDiagonalBracesPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.SettingOutYEdit)
        Me.Controls.Add(Me.SettingOutXEdit)
        Me.Controls.Add(Me.Sheet2Bitmap)
        Me.Controls.Add(Me.DiagonalBraceConnectionList)
        Me.Controls.Add(Me.DbPurlinLevelsList)
        Me.Controls.Add(Me.AxAstStaticDBTextControl1)
        Me.Controls.Add(Me.DbDesignRuleCheck)
        Me.Name = "UltraRoofDiagonalBracesPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DiagonalBraceConnectionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutXEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutYEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DbPurlinLevelsList As ASBaseLibrary.DiagonalBraceLevelList
    Friend WithEvents AxAstStaticDBTextControl1 As AxASTCONTROLSLib.AxAstStaticDBTextControl
    Friend WithEvents DbDesignRuleCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents DiagonalBraceConnectionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet2Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents SettingOutXEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOutYEdit As AxASTCONTROLSLib.AxAstUnitControl

End Class
