<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexSideDiagonalBracesPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexSideDiagonalBracesPage))
        Me.DbDesignRuleCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.DbRailLevelsList = New ASBaseLibrary.DiagonalBraceLevelList
        Me.TopFixingLeftList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.BoltPositionXLeftEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.TopFixingEqualBothSidesCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.TopFixingRightList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.BoltPositionXRightEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Sheet4Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltPositionXLeftEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingEqualBothSidesCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltPositionXRightEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DbDesignRuleCheck
        '
        Me.DbDesignRuleCheck.Location = New System.Drawing.Point(12, 8)
        Me.DbDesignRuleCheck.Name = "DbDesignRuleCheck"
        Me.DbDesignRuleCheck.OcxState = CType(resources.GetObject("DbDesignRuleCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DbDesignRuleCheck.Size = New System.Drawing.Size(184, 21)
        Me.DbDesignRuleCheck.TabIndex = 0
        '
        'DbRailLevelsList
        '
        Me.DbRailLevelsList.Levels = ""
        Me.DbRailLevelsList.ListVisible = False
        Me.DbRailLevelsList.Location = New System.Drawing.Point(182, 30)
        Me.DbRailLevelsList.Name = "DbRailLevelsList"
        Me.DbRailLevelsList.Size = New System.Drawing.Size(125, 150)
        Me.DbRailLevelsList.TabIndex = 1
        '
        'TopFixingLeftList
        '
        Me.TopFixingLeftList.Location = New System.Drawing.Point(12, 96)
        Me.TopFixingLeftList.Name = "TopFixingLeftList"
        Me.TopFixingLeftList.OcxState = CType(resources.GetObject("TopFixingLeftList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingLeftList.Size = New System.Drawing.Size(295, 21)
        Me.TopFixingLeftList.TabIndex = 2
        '
        'BoltPositionXLeftEdit
        '
        Me.BoltPositionXLeftEdit.Location = New System.Drawing.Point(12, 118)
        Me.BoltPositionXLeftEdit.Name = "BoltPositionXLeftEdit"
        Me.BoltPositionXLeftEdit.OcxState = CType(resources.GetObject("BoltPositionXLeftEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltPositionXLeftEdit.Size = New System.Drawing.Size(275, 21)
        Me.BoltPositionXLeftEdit.TabIndex = 3
        '
        'TopFixingEqualBothSidesCheck
        '
        Me.TopFixingEqualBothSidesCheck.Location = New System.Drawing.Point(12, 140)
        Me.TopFixingEqualBothSidesCheck.Name = "TopFixingEqualBothSidesCheck"
        Me.TopFixingEqualBothSidesCheck.OcxState = CType(resources.GetObject("TopFixingEqualBothSidesCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingEqualBothSidesCheck.Size = New System.Drawing.Size(184, 21)
        Me.TopFixingEqualBothSidesCheck.TabIndex = 4
        '
        'TopFixingRightList
        '
        Me.TopFixingRightList.Location = New System.Drawing.Point(12, 162)
        Me.TopFixingRightList.Name = "TopFixingRightList"
        Me.TopFixingRightList.OcxState = CType(resources.GetObject("TopFixingRightList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingRightList.Size = New System.Drawing.Size(295, 21)
        Me.TopFixingRightList.TabIndex = 5
        '
        'BoltPositionXRightEdit
        '
        Me.BoltPositionXRightEdit.Location = New System.Drawing.Point(12, 184)
        Me.BoltPositionXRightEdit.Name = "BoltPositionXRightEdit"
        Me.BoltPositionXRightEdit.OcxState = CType(resources.GetObject("BoltPositionXRightEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltPositionXRightEdit.Size = New System.Drawing.Size(275, 21)
        Me.BoltPositionXRightEdit.TabIndex = 6
        '
        'Sheet4Bitmap
        '
        Me.Sheet4Bitmap.Location = New System.Drawing.Point(313, 10)
        Me.Sheet4Bitmap.Name = "Sheet4Bitmap"
        Me.Sheet4Bitmap.OcxState = CType(resources.GetObject("Sheet4Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet4Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet4Bitmap.TabIndex = 7
        '
        'TalvedexSideDiagonalBracesPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet4Bitmap)
        Me.Controls.Add(Me.BoltPositionXRightEdit)
        Me.Controls.Add(Me.TopFixingRightList)
        Me.Controls.Add(Me.TopFixingEqualBothSidesCheck)
        Me.Controls.Add(Me.BoltPositionXLeftEdit)
        Me.Controls.Add(Me.TopFixingLeftList)
        Me.Controls.Add(Me.DbRailLevelsList)
        Me.Controls.Add(Me.DbDesignRuleCheck)
        Me.Name = "TalvedexSideDiagonalBracesPage"
        CType(Me.DbDesignRuleCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltPositionXLeftEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingEqualBothSidesCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltPositionXRightEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet4Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DbDesignRuleCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents DbRailLevelsList As ASBaseLibrary.DiagonalBraceLevelList
    Friend WithEvents TopFixingLeftList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents BoltPositionXLeftEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TopFixingEqualBothSidesCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents TopFixingRightList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents BoltPositionXRightEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Sheet4Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
