<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleatPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleatPage))
        Me.StdCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.CleatProfileList = New AxASTCONTROLSLib.AxAstComboProfile
        Me.SwapCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.HotRolledCleatBitMap = New AxASTCONTROLSLib.AxAstControls
        Me.SwapCleatOrientCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StdCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CleatProfileList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwapCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HotRolledCleatBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwapCleatOrientCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StdCleatCheck
        '
        Me.StdCleatCheck.Location = New System.Drawing.Point(12, 12)
        Me.StdCleatCheck.Name = "StdCleatCheck"
        Me.StdCleatCheck.OcxState = CType(resources.GetObject("StdCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StdCleatCheck.Size = New System.Drawing.Size(128, 20)
        Me.StdCleatCheck.TabIndex = 25
        '
        'CleatProfileList
        '
        Me.CleatProfileList.Location = New System.Drawing.Point(12, 38)
        Me.CleatProfileList.Name = "CleatProfileList"
        Me.CleatProfileList.OcxState = CType(resources.GetObject("CleatProfileList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CleatProfileList.Size = New System.Drawing.Size(288, 48)
        Me.CleatProfileList.TabIndex = 26
        '
        'SwapCleatCheck
        '
        Me.SwapCleatCheck.Location = New System.Drawing.Point(12, 92)
        Me.SwapCleatCheck.Name = "SwapCleatCheck"
        Me.SwapCleatCheck.OcxState = CType(resources.GetObject("SwapCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SwapCleatCheck.Size = New System.Drawing.Size(129, 20)
        Me.SwapCleatCheck.TabIndex = 33
        '
        'HotRolledCleatBitMap
        '
        Me.HotRolledCleatBitMap.Location = New System.Drawing.Point(306, 12)
        Me.HotRolledCleatBitMap.Name = "HotRolledCleatBitMap"
        Me.HotRolledCleatBitMap.OcxState = CType(resources.GetObject("HotRolledCleatBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.HotRolledCleatBitMap.Size = New System.Drawing.Size(208, 195)
        Me.HotRolledCleatBitMap.TabIndex = 34
        '
        'SwapCleatOrientCheck
        '
        Me.SwapCleatOrientCheck.Location = New System.Drawing.Point(13, 118)
        Me.SwapCleatOrientCheck.Name = "SwapCleatOrientCheck"
        Me.SwapCleatOrientCheck.OcxState = CType(resources.GetObject("SwapCleatOrientCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SwapCleatOrientCheck.Size = New System.Drawing.Size(127, 20)
        Me.SwapCleatOrientCheck.TabIndex = 35
        '
        'CleatPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.SwapCleatOrientCheck)
        Me.Controls.Add(Me.HotRolledCleatBitMap)
        Me.Controls.Add(Me.SwapCleatCheck)
        Me.Controls.Add(Me.CleatProfileList)
        Me.Controls.Add(Me.StdCleatCheck)
        Me.Name = "CleatPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StdCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CleatProfileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwapCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HotRolledCleatBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwapCleatOrientCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StdCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents CleatProfileList As AxASTCONTROLSLib.AxAstComboProfile
    Friend WithEvents SwapCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents HotRolledCleatBitMap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents SwapCleatOrientCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
End Class
