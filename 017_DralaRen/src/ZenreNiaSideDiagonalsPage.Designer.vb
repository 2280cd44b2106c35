<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZenreNiaSideDiagonalsPage
	Inherits ASBaseLibrary.ASPropertyPageBase

	'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer

	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZenreNiaSideDiagonalsPage))
		Me.DbProfileList = New AxASTCONTROLSLib.AxAstComboTableControl
		Me.DbTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
		Me.AxAstStaticDBTextControl1 = New AxASTCONTROLSLib.AxAstStaticDBTextControl
		Me.DbDesignRuleCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
		Me.DbRailLevelsList = New ASBaseLibrary.DiagonalBraceLevelList
		Me.Sheet4Bitmap = New AxASTCONTROLSLib.AxAstControls
		Me.TopFixingEqualBothSidesCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
		Me.BoltPositionXRightEdit = New AxASTCONTROLSLib.AxAstUnitControl
		Me.TopFixingRightList = New AxASTCONTROLSLib.AxAstComboTableControl
		Me.BoltPositionXLeftEdit = New AxASTCONTROLSLib.AxAstUnitControl
		Me.TopFixingLeftList = New AxASTCONTROLSLib.AxAstComboTableControl
		CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DbProfileList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DbTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TopFixingEqualBothSidesCheck, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.BoltPositionXRightEdit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.BoltPositionXLeftEdit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'DbProfileList
		'
		Me.DbProfileList.Location = New System.Drawing.Point(12, 52)
		Me.DbProfileList.Name = "DbProfileList"
		Me.DbProfileList.OcxState = CType(resources.GetObject("DbProfileList.OcxState"), System.Windows.Forms.AxHost.State)
		Me.DbProfileList.Size = New System.Drawing.Size(295, 21)
		Me.DbProfileList.TabIndex = 38
		'
		'DbTypeList
		'
		Me.DbTypeList.Location = New System.Drawing.Point(12, 74)
		Me.DbTypeList.Name = "DbTypeList"
		Me.DbTypeList.OcxState = CType(resources.GetObject("DbTypeList.OcxState"), System.Windows.Forms.AxHost.State)
		Me.DbTypeList.Size = New System.Drawing.Size(295, 21)
		Me.DbTypeList.TabIndex = 37
		'
		'AxAstStaticDBTextControl1
		'
		Me.AxAstStaticDBTextControl1.Location = New System.Drawing.Point(12, 30)
		Me.AxAstStaticDBTextControl1.Name = "AxAstStaticDBTextControl1"
		Me.AxAstStaticDBTextControl1.OcxState = CType(resources.GetObject("AxAstStaticDBTextControl1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.AxAstStaticDBTextControl1.Size = New System.Drawing.Size(148, 21)
		Me.AxAstStaticDBTextControl1.TabIndex = 36
		'
		'DbDesignRuleCheck
		'
		Me.DbDesignRuleCheck.Location = New System.Drawing.Point(12, 8)
		Me.DbDesignRuleCheck.Name = "DbDesignRuleCheck"
		Me.DbDesignRuleCheck.OcxState = CType(resources.GetObject("DbDesignRuleCheck.OcxState"), System.Windows.Forms.AxHost.State)
		Me.DbDesignRuleCheck.Size = New System.Drawing.Size(184, 21)
		Me.DbDesignRuleCheck.TabIndex = 35
		'
		'DbRailLevelsList
		'
		Me.DbRailLevelsList.Levels = ""
		Me.DbRailLevelsList.ListVisible = False
		Me.DbRailLevelsList.Location = New System.Drawing.Point(182, 30)
		Me.DbRailLevelsList.MaximumSize = New System.Drawing.Size(125, 150)
		Me.DbRailLevelsList.Name = "DbRailLevelsList"
		Me.DbRailLevelsList.Size = New System.Drawing.Size(125, 150)
		Me.DbRailLevelsList.TabIndex = 39
		'
		'Sheet4Bitmap
		'
		Me.Sheet4Bitmap.Location = New System.Drawing.Point(313, 10)
		Me.Sheet4Bitmap.Name = "Sheet4Bitmap"
		Me.Sheet4Bitmap.OcxState = CType(resources.GetObject("Sheet4Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
		Me.Sheet4Bitmap.Size = New System.Drawing.Size(200, 200)
		Me.Sheet4Bitmap.TabIndex = 40
		'
		'TopFixingEqualBothSidesCheck
		'
		Me.TopFixingEqualBothSidesCheck.Location = New System.Drawing.Point(12, 140)
		Me.TopFixingEqualBothSidesCheck.Name = "TopFixingEqualBothSidesCheck"
		Me.TopFixingEqualBothSidesCheck.OcxState = CType(resources.GetObject("TopFixingEqualBothSidesCheck.OcxState"), System.Windows.Forms.AxHost.State)
		Me.TopFixingEqualBothSidesCheck.Size = New System.Drawing.Size(184, 21)
		Me.TopFixingEqualBothSidesCheck.TabIndex = 43
		'
		'BoltPositionXRightEdit
		'
		Me.BoltPositionXRightEdit.Location = New System.Drawing.Point(12, 184)
		Me.BoltPositionXRightEdit.Name = "BoltPositionXRightEdit"
		Me.BoltPositionXRightEdit.OcxState = CType(resources.GetObject("BoltPositionXRightEdit.OcxState"), System.Windows.Forms.AxHost.State)
		Me.BoltPositionXRightEdit.Size = New System.Drawing.Size(275, 21)
		Me.BoltPositionXRightEdit.TabIndex = 45
		'
		'TopFixingRightList
		'
		Me.TopFixingRightList.Location = New System.Drawing.Point(12, 162)
		Me.TopFixingRightList.Name = "TopFixingRightList"
		Me.TopFixingRightList.OcxState = CType(resources.GetObject("TopFixingRightList.OcxState"), System.Windows.Forms.AxHost.State)
		Me.TopFixingRightList.Size = New System.Drawing.Size(295, 21)
		Me.TopFixingRightList.TabIndex = 44
		'
		'BoltPositionXLeftEdit
		'
		Me.BoltPositionXLeftEdit.Location = New System.Drawing.Point(12, 118)
		Me.BoltPositionXLeftEdit.Name = "BoltPositionXLeftEdit"
		Me.BoltPositionXLeftEdit.OcxState = CType(resources.GetObject("BoltPositionXLeftEdit.OcxState"), System.Windows.Forms.AxHost.State)
		Me.BoltPositionXLeftEdit.Size = New System.Drawing.Size(275, 21)
		Me.BoltPositionXLeftEdit.TabIndex = 42
		'
		'TopFixingLeftList
		'
		Me.TopFixingLeftList.Location = New System.Drawing.Point(12, 96)
		Me.TopFixingLeftList.Name = "TopFixingLeftList"
		Me.TopFixingLeftList.OcxState = CType(resources.GetObject("TopFixingLeftList.OcxState"), System.Windows.Forms.AxHost.State)
		Me.TopFixingLeftList.Size = New System.Drawing.Size(295, 21)
		Me.TopFixingLeftList.TabIndex = 41
		'
		'ZenreNiaSideDiagonalsPage
		'
		Me.ClientSize = New System.Drawing.Size(520, 231)
		Me.Controls.Add(Me.TopFixingEqualBothSidesCheck)
		Me.Controls.Add(Me.BoltPositionXRightEdit)
		Me.Controls.Add(Me.TopFixingRightList)
		Me.Controls.Add(Me.BoltPositionXLeftEdit)
		Me.Controls.Add(Me.TopFixingLeftList)
		Me.Controls.Add(Me.Sheet4Bitmap)
		Me.Controls.Add(Me.DbProfileList)
		Me.Controls.Add(Me.DbTypeList)
		Me.Controls.Add(Me.AxAstStaticDBTextControl1)
		Me.Controls.Add(Me.DbDesignRuleCheck)
		Me.Controls.Add(Me.DbRailLevelsList)
		Me.Name = "ZenreNiaSideDiagonalsPage"
		CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DbProfileList, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DbTypeList, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.AxAstStaticDBTextControl1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TopFixingEqualBothSidesCheck, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.BoltPositionXRightEdit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.BoltPositionXLeftEdit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents DbProfileList As AxASTCONTROLSLib.AxAstComboTableControl
	Friend WithEvents DbTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents AxAstStaticDBTextControl1 As AxASTCONTROLSLib.AxAstStaticDBTextControl
    Friend WithEvents DbDesignRuleCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents DbRailLevelsList As ASBaseLibrary.DiagonalBraceLevelList
    Friend WithEvents Sheet4Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents TopFixingEqualBothSidesCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents BoltPositionXRightEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TopFixingRightList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents BoltPositionXLeftEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TopFixingLeftList As AxASTCONTROLSLib.AxAstComboTableControl
End Class
