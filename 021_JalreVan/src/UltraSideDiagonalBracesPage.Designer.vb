Imports ASBaseLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraSideDiagonalBracesPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraSideDiagonalBracesPage))
        Me.Sheet4Bitmap = New AxASTCONTROLSLib.AxAstControls
        Me.AxAstStaticDBTextControl1 = New AxASTCONTROLSLib.AxAstStaticDBTextControl
        Me.DbDesignRuleCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.DbRailLevelsList = New ASBaseLibrary.DiagonalBraceLevelList
        Me.TopFixingLeftList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SettingOutYLeftEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOutXLeftEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.BoltPositionXLeftEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.BoltPositionXRightEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOutYRightEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOutXRightEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.TopFixingRightList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.TopFixingEqualBothSidesCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutYLeftEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutXLeftEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltPositionXLeftEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltPositionXRightEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutYRightEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutXRightEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingEqualBothSidesCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Sheet4Bitmap
        '
        Me.Sheet4Bitmap.Location = New System.Drawing.Point(311, 14)
        Me.Sheet4Bitmap.Name = "Sheet4Bitmap"
        Me.Sheet4Bitmap.OcxState = CType(resources.GetObject("Sheet4Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet4Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet4Bitmap.TabIndex = 47
        '
        'AxAstStaticDBTextControl1
        '
        Me.AxAstStaticDBTextControl1.Location = New System.Drawing.Point(12, 22)
        Me.AxAstStaticDBTextControl1.Name = "AxAstStaticDBTextControl1"
        Me.AxAstStaticDBTextControl1.OcxState = CType(resources.GetObject("AxAstStaticDBTextControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxAstStaticDBTextControl1.Size = New System.Drawing.Size(148, 21)
        Me.AxAstStaticDBTextControl1.TabIndex = 45
        '
        'DbDesignRuleCheck
        '
        Me.DbDesignRuleCheck.Location = New System.Drawing.Point(12, 1)
        Me.DbDesignRuleCheck.Name = "DbDesignRuleCheck"
        Me.DbDesignRuleCheck.OcxState = CType(resources.GetObject("DbDesignRuleCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DbDesignRuleCheck.Size = New System.Drawing.Size(184, 21)
        Me.DbDesignRuleCheck.TabIndex = 44
        '
        'DbRailLevelsList
        '
        Me.DbRailLevelsList.Levels = ""
        Me.DbRailLevelsList.ListVisible = False
        Me.DbRailLevelsList.Location = New System.Drawing.Point(182, 22)
        Me.DbRailLevelsList.MaximumSize = New System.Drawing.Size(125, 150)
        Me.DbRailLevelsList.Name = "DbRailLevelsList"
        Me.DbRailLevelsList.Size = New System.Drawing.Size(125, 150)
        Me.DbRailLevelsList.TabIndex = 46
        '
        'TopFixingLeftList
        '
        Me.TopFixingLeftList.Location = New System.Drawing.Point(12, 43)
        Me.TopFixingLeftList.Name = "TopFixingLeftList"
        Me.TopFixingLeftList.OcxState = CType(resources.GetObject("TopFixingLeftList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingLeftList.Size = New System.Drawing.Size(295, 21)
        Me.TopFixingLeftList.TabIndex = 49
        '
        'SettingOutYLeftEdit
        '
        Me.SettingOutYLeftEdit.Location = New System.Drawing.Point(12, 106)
        Me.SettingOutYLeftEdit.Name = "SettingOutYLeftEdit"
        Me.SettingOutYLeftEdit.OcxState = CType(resources.GetObject("SettingOutYLeftEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutYLeftEdit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOutYLeftEdit.TabIndex = 51
        '
        'SettingOutXLeftEdit
        '
        Me.SettingOutXLeftEdit.Location = New System.Drawing.Point(12, 85)
        Me.SettingOutXLeftEdit.Name = "SettingOutXLeftEdit"
        Me.SettingOutXLeftEdit.OcxState = CType(resources.GetObject("SettingOutXLeftEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutXLeftEdit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOutXLeftEdit.TabIndex = 50
        '
        'BoltPositionXLeftEdit
        '
        Me.BoltPositionXLeftEdit.Location = New System.Drawing.Point(12, 64)
        Me.BoltPositionXLeftEdit.Name = "BoltPositionXLeftEdit"
        Me.BoltPositionXLeftEdit.OcxState = CType(resources.GetObject("BoltPositionXLeftEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltPositionXLeftEdit.Size = New System.Drawing.Size(275, 21)
        Me.BoltPositionXLeftEdit.TabIndex = 52
        '
        'BoltPositionXRightEdit
        '
        Me.BoltPositionXRightEdit.Location = New System.Drawing.Point(12, 169)
        Me.BoltPositionXRightEdit.Name = "BoltPositionXRightEdit"
        Me.BoltPositionXRightEdit.OcxState = CType(resources.GetObject("BoltPositionXRightEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltPositionXRightEdit.Size = New System.Drawing.Size(275, 21)
        Me.BoltPositionXRightEdit.TabIndex = 56
        '
        'SettingOutYRightEdit
        '
        Me.SettingOutYRightEdit.Location = New System.Drawing.Point(12, 211)
        Me.SettingOutYRightEdit.Name = "SettingOutYRightEdit"
        Me.SettingOutYRightEdit.OcxState = CType(resources.GetObject("SettingOutYRightEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutYRightEdit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOutYRightEdit.TabIndex = 55
        '
        'SettingOutXRightEdit
        '
        Me.SettingOutXRightEdit.Location = New System.Drawing.Point(12, 190)
        Me.SettingOutXRightEdit.Name = "SettingOutXRightEdit"
        Me.SettingOutXRightEdit.OcxState = CType(resources.GetObject("SettingOutXRightEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutXRightEdit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOutXRightEdit.TabIndex = 54
        '
        'TopFixingRightList
        '
        Me.TopFixingRightList.Location = New System.Drawing.Point(12, 148)
        Me.TopFixingRightList.Name = "TopFixingRightList"
        Me.TopFixingRightList.OcxState = CType(resources.GetObject("TopFixingRightList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingRightList.Size = New System.Drawing.Size(295, 21)
        Me.TopFixingRightList.TabIndex = 53
        '
        'TopFixingEqualBothSidesCheck
        '
        Me.TopFixingEqualBothSidesCheck.Location = New System.Drawing.Point(12, 127)
        Me.TopFixingEqualBothSidesCheck.Name = "TopFixingEqualBothSidesCheck"
        Me.TopFixingEqualBothSidesCheck.OcxState = CType(resources.GetObject("TopFixingEqualBothSidesCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingEqualBothSidesCheck.Size = New System.Drawing.Size(184, 21)
        Me.TopFixingEqualBothSidesCheck.TabIndex = 57
        '
        'UltraSideDiagonalBracesPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 246)
        Me.Controls.Add(Me.TopFixingEqualBothSidesCheck)
        Me.Controls.Add(Me.BoltPositionXRightEdit)
        Me.Controls.Add(Me.SettingOutYRightEdit)
        Me.Controls.Add(Me.SettingOutXRightEdit)
        Me.Controls.Add(Me.TopFixingRightList)
        Me.Controls.Add(Me.BoltPositionXLeftEdit)
        Me.Controls.Add(Me.SettingOutYLeftEdit)
        Me.Controls.Add(Me.SettingOutXLeftEdit)
        Me.Controls.Add(Me.TopFixingLeftList)
        Me.Controls.Add(Me.Sheet4Bitmap)
        Me.Controls.Add(Me.AxAstStaticDBTextControl1)
        Me.Controls.Add(Me.DbDesignRuleCheck)
        Me.Controls.Add(Me.DbRailLevelsList)
        Me.Name = "UltraSideDiagonalBracesPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutYLeftEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutXLeftEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltPositionXLeftEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltPositionXRightEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutYRightEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutXRightEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingEqualBothSidesCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Sheet4Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents AxAstStaticDBTextControl1 As AxASTCONTROLSLib.AxAstStaticDBTextControl
    Friend WithEvents DbDesignRuleCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents DbRailLevelsList As ASBaseLibrary.DiagonalBraceLevelList
    Friend WithEvents TopFixingLeftList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SettingOutYLeftEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOutXLeftEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents BoltPositionXLeftEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents BoltPositionXRightEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOutYRightEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOutXRightEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TopFixingRightList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TopFixingEqualBothSidesCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
End Class
