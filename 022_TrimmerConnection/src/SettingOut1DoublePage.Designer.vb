<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingOut1DoublePage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingOut1DoublePage))
        Me.UseCSK1Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.EndDistance1Text = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Clearance1Text = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Sec1EndSetoutList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SetoutBitMap = New AxASTCONTROLSLib.AxAstControls
        Me.UseRCR_Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.BoltInvertMainCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.BoltInvertSec1Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.SwapCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseCSK1Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EndDistance1Text, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Clearance1Text, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sec1EndSetoutList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseRCR_Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltInvertMainCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltInvertSec1Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwapCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UseCSK1Check
        '
        Me.UseCSK1Check.Location = New System.Drawing.Point(12, 90)
        Me.UseCSK1Check.Name = "UseCSK1Check"
        Me.UseCSK1Check.OcxState = CType(resources.GetObject("UseCSK1Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseCSK1Check.Size = New System.Drawing.Size(169, 20)
        Me.UseCSK1Check.TabIndex = 24
        '
        'EndDistance1Text
        '
        Me.EndDistance1Text.Location = New System.Drawing.Point(12, 64)
        Me.EndDistance1Text.Name = "EndDistance1Text"
        Me.EndDistance1Text.OcxState = CType(resources.GetObject("EndDistance1Text.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EndDistance1Text.Size = New System.Drawing.Size(228, 20)
        Me.EndDistance1Text.TabIndex = 22
        '
        'Clearance1Text
        '
        Me.Clearance1Text.Location = New System.Drawing.Point(12, 38)
        Me.Clearance1Text.Name = "Clearance1Text"
        Me.Clearance1Text.OcxState = CType(resources.GetObject("Clearance1Text.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Clearance1Text.Size = New System.Drawing.Size(228, 20)
        Me.Clearance1Text.TabIndex = 21
        '
        'Sec1EndSetoutList
        '
        Me.Sec1EndSetoutList.Location = New System.Drawing.Point(12, 12)
        Me.Sec1EndSetoutList.Name = "Sec1EndSetoutList"
        Me.Sec1EndSetoutList.OcxState = CType(resources.GetObject("Sec1EndSetoutList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sec1EndSetoutList.Size = New System.Drawing.Size(245, 20)
        Me.Sec1EndSetoutList.TabIndex = 20
        '
        'SetoutBitMap
        '
        Me.SetoutBitMap.Location = New System.Drawing.Point(290, 9)
        Me.SetoutBitMap.Name = "SetoutBitMap"
        Me.SetoutBitMap.OcxState = CType(resources.GetObject("SetoutBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SetoutBitMap.Size = New System.Drawing.Size(215, 211)
        Me.SetoutBitMap.TabIndex = 25
        '
        'UseRCR_Check
        '
        Me.UseRCR_Check.Location = New System.Drawing.Point(12, 116)
        Me.UseRCR_Check.Name = "UseRCR_Check"
        Me.UseRCR_Check.OcxState = CType(resources.GetObject("UseRCR_Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseRCR_Check.Size = New System.Drawing.Size(169, 20)
        Me.UseRCR_Check.TabIndex = 26
        '
        'BoltInvertMainCheck
        '
        Me.BoltInvertMainCheck.Location = New System.Drawing.Point(12, 142)
        Me.BoltInvertMainCheck.Name = "BoltInvertMainCheck"
        Me.BoltInvertMainCheck.OcxState = CType(resources.GetObject("BoltInvertMainCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltInvertMainCheck.Size = New System.Drawing.Size(169, 20)
        Me.BoltInvertMainCheck.TabIndex = 27
        '
        'BoltInvertSec1Check
        '
        Me.BoltInvertSec1Check.Location = New System.Drawing.Point(12, 168)
        Me.BoltInvertSec1Check.Name = "BoltInvertSec1Check"
        Me.BoltInvertSec1Check.OcxState = CType(resources.GetObject("BoltInvertSec1Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltInvertSec1Check.Size = New System.Drawing.Size(169, 20)
        Me.BoltInvertSec1Check.TabIndex = 28
        '
        'SwapCleatCheck
        '
        Me.SwapCleatCheck.Location = New System.Drawing.Point(12, 194)
        Me.SwapCleatCheck.Name = "SwapCleatCheck"
        Me.SwapCleatCheck.OcxState = CType(resources.GetObject("SwapCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SwapCleatCheck.Size = New System.Drawing.Size(169, 20)
        Me.SwapCleatCheck.TabIndex = 40
        '
        'SettingOut1DoublePage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.SwapCleatCheck)
        Me.Controls.Add(Me.BoltInvertSec1Check)
        Me.Controls.Add(Me.BoltInvertMainCheck)
        Me.Controls.Add(Me.UseRCR_Check)
        Me.Controls.Add(Me.SetoutBitMap)
        Me.Controls.Add(Me.UseCSK1Check)
        Me.Controls.Add(Me.EndDistance1Text)
        Me.Controls.Add(Me.Clearance1Text)
        Me.Controls.Add(Me.Sec1EndSetoutList)
        Me.Name = "SettingOut1DoublePage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseCSK1Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EndDistance1Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Clearance1Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sec1EndSetoutList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseRCR_Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltInvertMainCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltInvertSec1Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwapCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UseCSK1Check As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents EndDistance1Text As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Clearance1Text As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Sec1EndSetoutList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SetoutBitMap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents UseRCR_Check As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents BoltInvertMainCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents BoltInvertSec1Check As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents SwapCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
End Class
