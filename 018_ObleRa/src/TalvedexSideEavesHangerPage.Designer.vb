<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TalvedexSideEavesHangerPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TalvedexSideEavesHangerPage))
        Me.EavesHangerStrutCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.EavesBraceCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.ChangeHandingCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.CounterSunkBoltsCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet3Bitmap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.EavesHangerStrutCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChangeHandingCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CounterSunkBoltsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EavesHangerStrutCheck
        '
        Me.EavesHangerStrutCheck.Location = New System.Drawing.Point(12, 10)
        Me.EavesHangerStrutCheck.Name = "EavesHangerStrutCheck"
        Me.EavesHangerStrutCheck.OcxState = CType(resources.GetObject("EavesHangerStrutCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesHangerStrutCheck.Size = New System.Drawing.Size(184, 21)
        Me.EavesHangerStrutCheck.TabIndex = 0
        '
        'EavesBraceCleatCheck
        '
        Me.EavesBraceCleatCheck.Location = New System.Drawing.Point(12, 35)
        Me.EavesBraceCleatCheck.Name = "EavesBraceCleatCheck"
        Me.EavesBraceCleatCheck.OcxState = CType(resources.GetObject("EavesBraceCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceCleatCheck.Size = New System.Drawing.Size(184, 21)
        Me.EavesBraceCleatCheck.TabIndex = 1
        '
        'ChangeHandingCheck
        '
        Me.ChangeHandingCheck.Location = New System.Drawing.Point(12, 60)
        Me.ChangeHandingCheck.Name = "ChangeHandingCheck"
        Me.ChangeHandingCheck.OcxState = CType(resources.GetObject("ChangeHandingCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ChangeHandingCheck.Size = New System.Drawing.Size(184, 21)
        Me.ChangeHandingCheck.TabIndex = 2
        '
        'CounterSunkBoltsCheck
        '
        Me.CounterSunkBoltsCheck.Location = New System.Drawing.Point(12, 85)
        Me.CounterSunkBoltsCheck.Name = "CounterSunkBoltsCheck"
        Me.CounterSunkBoltsCheck.OcxState = CType(resources.GetObject("CounterSunkBoltsCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CounterSunkBoltsCheck.Size = New System.Drawing.Size(184, 21)
        Me.CounterSunkBoltsCheck.TabIndex = 3
        '
        'Sheet3Bitmap
        '
        Me.Sheet3Bitmap.Location = New System.Drawing.Point(309, 10)
        Me.Sheet3Bitmap.Name = "Sheet3Bitmap"
        Me.Sheet3Bitmap.OcxState = CType(resources.GetObject("Sheet3Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet3Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet3Bitmap.TabIndex = 4
        '
        'TalvedexSideEavesHangerPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.Sheet3Bitmap)
        Me.Controls.Add(Me.CounterSunkBoltsCheck)
        Me.Controls.Add(Me.ChangeHandingCheck)
        Me.Controls.Add(Me.EavesBraceCleatCheck)
        Me.Controls.Add(Me.EavesHangerStrutCheck)
        Me.Name = "TalvedexSideEavesHangerPage"
        CType(Me.EavesHangerStrutCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChangeHandingCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CounterSunkBoltsCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet3Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EavesHangerStrutCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents EavesBraceCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents ChangeHandingCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents CounterSunkBoltsCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet3Bitmap As AxASTCONTROLSLib.AxAstControls
End Class
