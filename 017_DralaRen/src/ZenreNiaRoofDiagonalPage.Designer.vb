<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZenreNiaRoofDiagonalPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZenreNiaRoofDiagonalPage))
        Me.DbDesignRuleCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.AxAstStaticDBTextControl1 = New AxASTCONTROLSLib.AxAstStaticDBTextControl
        Me.DbPurlinLevelsList = New ASBaseLibrary.DiagonalBraceLevelList
        Me.DbTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.DbProfileList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.Sheet3Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DbTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DbProfileList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DbDesignRuleCheck
        '
        Me.DbDesignRuleCheck.Location = New System.Drawing.Point(8, 8)
        Me.DbDesignRuleCheck.Name = "DbDesignRuleCheck"
        Me.DbDesignRuleCheck.OcxState = CType(resources.GetObject("DbDesignRuleCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DbDesignRuleCheck.Size = New System.Drawing.Size(184, 21)
        Me.DbDesignRuleCheck.TabIndex = 0
        '
        'AxAstStaticDBTextControl1
        '
        Me.AxAstStaticDBTextControl1.Location = New System.Drawing.Point(8, 32)
        Me.AxAstStaticDBTextControl1.Name = "AxAstStaticDBTextControl1"
        Me.AxAstStaticDBTextControl1.OcxState = CType(resources.GetObject("AxAstStaticDBTextControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAstStaticDBTextControl1.Size = New System.Drawing.Size(148, 21)
        Me.AxAstStaticDBTextControl1.TabIndex = 31
        '
        'DbPurlinLevelsList
        '
        Me.DbPurlinLevelsList.Levels = ""
        Me.DbPurlinLevelsList.ListVisible = False
        Me.DbPurlinLevelsList.Location = New System.Drawing.Point(178, 32)
        Me.DbPurlinLevelsList.MaximumSize = New System.Drawing.Size(125, 150)
        Me.DbPurlinLevelsList.Name = "DbPurlinLevelsList"
        Me.DbPurlinLevelsList.Size = New System.Drawing.Size(125, 150)
        Me.DbPurlinLevelsList.TabIndex = 32
        '
        'DbTypeList
        '
        Me.DbTypeList.Location = New System.Drawing.Point(8, 80)
        Me.DbTypeList.Name = "DbTypeList"
        Me.DbTypeList.OcxState = CType(resources.GetObject("DbTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DbTypeList.Size = New System.Drawing.Size(295, 21)
        Me.DbTypeList.TabIndex = 33
        '
        'DbProfileList
        '
        Me.DbProfileList.Location = New System.Drawing.Point(8, 56)
        Me.DbProfileList.Name = "DbProfileList"
        Me.DbProfileList.OcxState = CType(resources.GetObject("DbProfileList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DbProfileList.Size = New System.Drawing.Size(295, 21)
        Me.DbProfileList.TabIndex = 34
        '
        'Sheet3Bitmap
        '
        Me.Sheet3Bitmap.Location = New System.Drawing.Point(309, 8)
        Me.Sheet3Bitmap.Name = "Sheet3Bitmap"
        Me.Sheet3Bitmap.OcxState = CType(resources.GetObject("Sheet3Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet3Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet3Bitmap.TabIndex = 35
        '
        'ZenreNiaRoofDiagonalPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet3Bitmap)
        Me.Controls.Add(Me.DbProfileList)
        Me.Controls.Add(Me.DbTypeList)
        Me.Controls.Add(Me.DbPurlinLevelsList)
        Me.Controls.Add(Me.AxAstStaticDBTextControl1)
        Me.Controls.Add(Me.DbDesignRuleCheck)
        Me.Name = "ZenreNiaRoofDiagonalPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DbTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DbProfileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DbDesignRuleCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents AxAstStaticDBTextControl1 As AxASTCONTROLSLib.AxAstStaticDBTextControl
    Friend WithEvents DbPurlinLevelsList As ASBaseLibrary.DiagonalBraceLevelList
    Friend WithEvents DbTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents DbProfileList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet3Bitmap As AxASTCONTROLSLib.AxAstControls

End Class
