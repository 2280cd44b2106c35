<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DoubleCleatPage2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DoubleCleatPage2))
        Me.BackMarkSecondaryText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SwapCleatOrientCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.CleatProfileList = New AxASTCONTROLSLib.AxAstComboProfile
        Me.HotRolledCleatBitMap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackMarkSecondaryText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwapCleatOrientCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CleatProfileList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HotRolledCleatBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BackMarkSecondaryText
        '
        Me.BackMarkSecondaryText.Location = New System.Drawing.Point(7, 88)
        Me.BackMarkSecondaryText.Name = "BackMarkSecondaryText"
        Me.BackMarkSecondaryText.OcxState = CType(resources.GetObject("BackMarkSecondaryText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BackMarkSecondaryText.Size = New System.Drawing.Size(252, 20)
        Me.BackMarkSecondaryText.TabIndex = 60
        '
        'SwapCleatOrientCheck
        '
        Me.SwapCleatOrientCheck.Location = New System.Drawing.Point(7, 62)
        Me.SwapCleatOrientCheck.Name = "SwapCleatOrientCheck"
        Me.SwapCleatOrientCheck.OcxState = CType(resources.GetObject("SwapCleatOrientCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SwapCleatOrientCheck.Size = New System.Drawing.Size(162, 20)
        Me.SwapCleatOrientCheck.TabIndex = 59
        '
        'CleatProfileList
        '
        Me.CleatProfileList.Location = New System.Drawing.Point(7, 12)
        Me.CleatProfileList.Name = "CleatProfileList"
        Me.CleatProfileList.OcxState = CType(resources.GetObject("CleatProfileList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CleatProfileList.Size = New System.Drawing.Size(288, 44)
        Me.CleatProfileList.TabIndex = 58
        '
        'HotRolledCleatBitMap
        '
        Me.HotRolledCleatBitMap.Location = New System.Drawing.Point(301, 10)
        Me.HotRolledCleatBitMap.Name = "HotRolledCleatBitMap"
        Me.HotRolledCleatBitMap.OcxState = CType(resources.GetObject("HotRolledCleatBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.HotRolledCleatBitMap.Size = New System.Drawing.Size(208, 208)
        Me.HotRolledCleatBitMap.TabIndex = 61
        '
        'DoubleCleatPage2
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.HotRolledCleatBitMap)
        Me.Controls.Add(Me.BackMarkSecondaryText)
        Me.Controls.Add(Me.SwapCleatOrientCheck)
        Me.Controls.Add(Me.CleatProfileList)
        Me.Name = "DoubleCleatPage2"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackMarkSecondaryText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwapCleatOrientCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CleatProfileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HotRolledCleatBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BackMarkSecondaryText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SwapCleatOrientCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents CleatProfileList As AxASTCONTROLSLib.AxAstComboProfile
    Friend WithEvents HotRolledCleatBitMap As AxASTCONTROLSLib.AxAstControls
End Class
