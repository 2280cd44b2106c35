<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UltraSideEavesHangerPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraSideEavesHangerPage))
        Me.SideRailSupportHangerCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.EavesBraceCounterSunkBoltCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet3Bitmap = New AxASTCONTROLSLib.AxAstControls
        Me.ChangeHandingCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.EavesBraceCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SideRailSupportHangerCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceCounterSunkBoltCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChangeHandingCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InvalidInputIndicator
        '
        Me.InvalidInputIndicator.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.AlwaysBlink
        '
        'SideRailSupportHangerCheck
        '
        Me.SideRailSupportHangerCheck.Location = New System.Drawing.Point(12, 12)
        Me.SideRailSupportHangerCheck.Name = "SideRailSupportHangerCheck"
        Me.SideRailSupportHangerCheck.OcxState = CType(resources.GetObject("SideRailSupportHangerCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SideRailSupportHangerCheck.Size = New System.Drawing.Size(184, 21)
        Me.SideRailSupportHangerCheck.TabIndex = 47
        '
        'EavesBraceCounterSunkBoltCheck
        '
        Me.EavesBraceCounterSunkBoltCheck.Location = New System.Drawing.Point(12, 39)
        Me.EavesBraceCounterSunkBoltCheck.Name = "EavesBraceCounterSunkBoltCheck"
        Me.EavesBraceCounterSunkBoltCheck.OcxState = CType(resources.GetObject("EavesBraceCounterSunkBoltCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceCounterSunkBoltCheck.Size = New System.Drawing.Size(184, 21)
        Me.EavesBraceCounterSunkBoltCheck.TabIndex = 46
        '
        'Sheet3Bitmap
        '
        Me.Sheet3Bitmap.Location = New System.Drawing.Point(301, 14)
        Me.Sheet3Bitmap.Name = "Sheet3Bitmap"
        Me.Sheet3Bitmap.OcxState = CType(resources.GetObject("Sheet3Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet3Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet3Bitmap.TabIndex = 45
        '
        'ChangeHandingCheck
        '
        Me.ChangeHandingCheck.Location = New System.Drawing.Point(12, 93)
        Me.ChangeHandingCheck.Name = "ChangeHandingCheck"
        Me.ChangeHandingCheck.OcxState = CType(resources.GetObject("ChangeHandingCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ChangeHandingCheck.Size = New System.Drawing.Size(184, 21)
        Me.ChangeHandingCheck.TabIndex = 44
        '
        'EavesBraceCleatCheck
        '
        Me.EavesBraceCleatCheck.Location = New System.Drawing.Point(12, 66)
        Me.EavesBraceCleatCheck.Name = "EavesBraceCleatCheck"
        Me.EavesBraceCleatCheck.OcxState = CType(resources.GetObject("EavesBraceCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceCleatCheck.Size = New System.Drawing.Size(184, 21)
        Me.EavesBraceCleatCheck.TabIndex = 43
        '
        'UltraSideEavesHangerPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.SideRailSupportHangerCheck)
        Me.Controls.Add(Me.EavesBraceCounterSunkBoltCheck)
        Me.Controls.Add(Me.Sheet3Bitmap)
        Me.Controls.Add(Me.ChangeHandingCheck)
        Me.Controls.Add(Me.EavesBraceCleatCheck)
        Me.Name = "UltraSideEavesHangerPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SideRailSupportHangerCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceCounterSunkBoltCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChangeHandingCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SideRailSupportHangerCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents EavesBraceCounterSunkBoltCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet3Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents ChangeHandingCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents EavesBraceCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
End Class
