<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DoubleCleatPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DoubleCleatPage))
        Me.HotRolledCleatBitMap = New AxASTCONTROLSLib.AxAstControls
        Me.SwapCleatOrientCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.CleatProfileList = New AxASTCONTROLSLib.AxAstComboProfile
        Me.StdCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.OffsetCleatEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.EdgeDistBottomEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.BackMarkSecondaryText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.EdgeDistTop_Text = New AxASTCONTROLSLib.AxAstUnitControl
        Me.BackMarkMain_Text = New AxASTCONTROLSLib.AxAstUnitControl
        Me.FixBoltCentText = New AxASTCONTROLSLib.AxAstUnitControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HotRolledCleatBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwapCleatOrientCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CleatProfileList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StdCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetCleatEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EdgeDistBottomEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackMarkSecondaryText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EdgeDistTop_Text, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackMarkMain_Text, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FixBoltCentText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HotRolledCleatBitMap
        '
        Me.HotRolledCleatBitMap.Location = New System.Drawing.Point(301, 10)
        Me.HotRolledCleatBitMap.Name = "HotRolledCleatBitMap"
        Me.HotRolledCleatBitMap.OcxState = CType(resources.GetObject("HotRolledCleatBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.HotRolledCleatBitMap.Size = New System.Drawing.Size(208, 208)
        Me.HotRolledCleatBitMap.TabIndex = 52
        '
        'SwapCleatOrientCheck
        '
        Me.SwapCleatOrientCheck.Location = New System.Drawing.Point(12, 72)
        Me.SwapCleatOrientCheck.Name = "SwapCleatOrientCheck"
        Me.SwapCleatOrientCheck.OcxState = CType(resources.GetObject("SwapCleatOrientCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SwapCleatOrientCheck.Size = New System.Drawing.Size(162, 20)
        Me.SwapCleatOrientCheck.TabIndex = 48
        '
        'CleatProfileList
        '
        Me.CleatProfileList.Location = New System.Drawing.Point(12, 26)
        Me.CleatProfileList.Name = "CleatProfileList"
        Me.CleatProfileList.OcxState = CType(resources.GetObject("CleatProfileList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CleatProfileList.Size = New System.Drawing.Size(288, 44)
        Me.CleatProfileList.TabIndex = 46
        '
        'StdCleatCheck
        '
        Me.StdCleatCheck.Location = New System.Drawing.Point(12, 4)
        Me.StdCleatCheck.Name = "StdCleatCheck"
        Me.StdCleatCheck.OcxState = CType(resources.GetObject("StdCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StdCleatCheck.Size = New System.Drawing.Size(162, 20)
        Me.StdCleatCheck.TabIndex = 45
        '
        'OffsetCleatEdit
        '
        Me.OffsetCleatEdit.Location = New System.Drawing.Point(12, 206)
        Me.OffsetCleatEdit.Name = "OffsetCleatEdit"
        Me.OffsetCleatEdit.OcxState = CType(resources.GetObject("OffsetCleatEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.OffsetCleatEdit.Size = New System.Drawing.Size(252, 20)
        Me.OffsetCleatEdit.TabIndex = 58
        '
        'EdgeDistBottomEdit
        '
        Me.EdgeDistBottomEdit.Location = New System.Drawing.Point(12, 184)
        Me.EdgeDistBottomEdit.Name = "EdgeDistBottomEdit"
        Me.EdgeDistBottomEdit.OcxState = CType(resources.GetObject("EdgeDistBottomEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EdgeDistBottomEdit.Size = New System.Drawing.Size(252, 20)
        Me.EdgeDistBottomEdit.TabIndex = 57
        '
        'BackMarkSecondaryText
        '
        Me.BackMarkSecondaryText.Location = New System.Drawing.Point(12, 96)
        Me.BackMarkSecondaryText.Name = "BackMarkSecondaryText"
        Me.BackMarkSecondaryText.OcxState = CType(resources.GetObject("BackMarkSecondaryText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BackMarkSecondaryText.Size = New System.Drawing.Size(252, 20)
        Me.BackMarkSecondaryText.TabIndex = 56
        '
        'EdgeDistTop_Text
        '
        Me.EdgeDistTop_Text.Location = New System.Drawing.Point(12, 162)
        Me.EdgeDistTop_Text.Name = "EdgeDistTop_Text"
        Me.EdgeDistTop_Text.OcxState = CType(resources.GetObject("EdgeDistTop_Text.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EdgeDistTop_Text.Size = New System.Drawing.Size(252, 20)
        Me.EdgeDistTop_Text.TabIndex = 55
        '
        'BackMarkMain_Text
        '
        Me.BackMarkMain_Text.Location = New System.Drawing.Point(12, 118)
        Me.BackMarkMain_Text.Name = "BackMarkMain_Text"
        Me.BackMarkMain_Text.OcxState = CType(resources.GetObject("BackMarkMain_Text.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BackMarkMain_Text.Size = New System.Drawing.Size(252, 20)
        Me.BackMarkMain_Text.TabIndex = 54
        '
        'FixBoltCentText
        '
        Me.FixBoltCentText.Location = New System.Drawing.Point(12, 140)
        Me.FixBoltCentText.Name = "FixBoltCentText"
        Me.FixBoltCentText.OcxState = CType(resources.GetObject("FixBoltCentText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FixBoltCentText.Size = New System.Drawing.Size(252, 20)
        Me.FixBoltCentText.TabIndex = 53
        '
        'DoubleCleatPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.OffsetCleatEdit)
        Me.Controls.Add(Me.EdgeDistBottomEdit)
        Me.Controls.Add(Me.BackMarkSecondaryText)
        Me.Controls.Add(Me.EdgeDistTop_Text)
        Me.Controls.Add(Me.BackMarkMain_Text)
        Me.Controls.Add(Me.FixBoltCentText)
        Me.Controls.Add(Me.HotRolledCleatBitMap)
        Me.Controls.Add(Me.SwapCleatOrientCheck)
        Me.Controls.Add(Me.CleatProfileList)
        Me.Controls.Add(Me.StdCleatCheck)
        Me.Name = "DoubleCleatPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HotRolledCleatBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwapCleatOrientCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CleatProfileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StdCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetCleatEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EdgeDistBottomEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackMarkSecondaryText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EdgeDistTop_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackMarkMain_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FixBoltCentText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HotRolledCleatBitMap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents SwapCleatOrientCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents CleatProfileList As AxASTCONTROLSLib.AxAstComboProfile
    Friend WithEvents StdCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents OffsetCleatEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EdgeDistBottomEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents BackMarkSecondaryText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EdgeDistTop_Text As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents BackMarkMain_Text As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents FixBoltCentText As AxASTCONTROLSLib.AxAstUnitControl

End Class
