<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class SettingOutPage
#Region "Windows Form Designer generated code "
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingOutPage))
        Me.SecEndSetoutList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.ClearanceText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.EndDistanceText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.UseCSKMainCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.UseCSKSecCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.SetoutBitMap = New AxASTCONTROLSLib.AxAstControls
        Me.UseRCR_Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.BoltInvertMain_Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.BoltInvertSec_Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.SwapCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecEndSetoutList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClearanceText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EndDistanceText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseCSKMainCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseCSKSecCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseRCR_Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltInvertMain_Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltInvertSec_Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwapCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SecEndSetoutList
        '
        Me.SecEndSetoutList.Location = New System.Drawing.Point(12, 5)
        Me.SecEndSetoutList.Name = "SecEndSetoutList"
        Me.SecEndSetoutList.OcxState = CType(resources.GetObject("SecEndSetoutList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SecEndSetoutList.Size = New System.Drawing.Size(259, 20)
        Me.SecEndSetoutList.TabIndex = 15
        '
        'ClearanceText
        '
        Me.ClearanceText.Location = New System.Drawing.Point(12, 30)
        Me.ClearanceText.Name = "ClearanceText"
        Me.ClearanceText.OcxState = CType(resources.GetObject("ClearanceText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ClearanceText.Size = New System.Drawing.Size(242, 20)
        Me.ClearanceText.TabIndex = 16
        '
        'EndDistanceText
        '
        Me.EndDistanceText.Location = New System.Drawing.Point(12, 55)
        Me.EndDistanceText.Name = "EndDistanceText"
        Me.EndDistanceText.OcxState = CType(resources.GetObject("EndDistanceText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EndDistanceText.Size = New System.Drawing.Size(242, 20)
        Me.EndDistanceText.TabIndex = 17
        '
        'UseCSKMainCheck
        '
        Me.UseCSKMainCheck.Location = New System.Drawing.Point(12, 80)
        Me.UseCSKMainCheck.Name = "UseCSKMainCheck"
        Me.UseCSKMainCheck.OcxState = CType(resources.GetObject("UseCSKMainCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseCSKMainCheck.Size = New System.Drawing.Size(169, 20)
        Me.UseCSKMainCheck.TabIndex = 18
        '
        'UseCSKSecCheck
        '
        Me.UseCSKSecCheck.Location = New System.Drawing.Point(12, 105)
        Me.UseCSKSecCheck.Name = "UseCSKSecCheck"
        Me.UseCSKSecCheck.OcxState = CType(resources.GetObject("UseCSKSecCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseCSKSecCheck.Size = New System.Drawing.Size(169, 20)
        Me.UseCSKSecCheck.TabIndex = 19
        '
        'SetoutBitMap
        '
        Me.SetoutBitMap.Location = New System.Drawing.Point(290, 6)
        Me.SetoutBitMap.Name = "SetoutBitMap"
        Me.SetoutBitMap.OcxState = CType(resources.GetObject("SetoutBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SetoutBitMap.Size = New System.Drawing.Size(215, 211)
        Me.SetoutBitMap.TabIndex = 20
        '
        'UseRCR_Check
        '
        Me.UseRCR_Check.Location = New System.Drawing.Point(12, 130)
        Me.UseRCR_Check.Name = "UseRCR_Check"
        Me.UseRCR_Check.OcxState = CType(resources.GetObject("UseRCR_Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseRCR_Check.Size = New System.Drawing.Size(169, 20)
        Me.UseRCR_Check.TabIndex = 21
        '
        'BoltInvertMain_Check
        '
        Me.BoltInvertMain_Check.Location = New System.Drawing.Point(12, 155)
        Me.BoltInvertMain_Check.Name = "BoltInvertMain_Check"
        Me.BoltInvertMain_Check.OcxState = CType(resources.GetObject("BoltInvertMain_Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltInvertMain_Check.Size = New System.Drawing.Size(169, 20)
        Me.BoltInvertMain_Check.TabIndex = 22
        '
        'BoltInvertSec_Check
        '
        Me.BoltInvertSec_Check.Location = New System.Drawing.Point(12, 180)
        Me.BoltInvertSec_Check.Name = "BoltInvertSec_Check"
        Me.BoltInvertSec_Check.OcxState = CType(resources.GetObject("BoltInvertSec_Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltInvertSec_Check.Size = New System.Drawing.Size(169, 20)
        Me.BoltInvertSec_Check.TabIndex = 23
        '
        'SwapCleatCheck
        '
        Me.SwapCleatCheck.Location = New System.Drawing.Point(12, 205)
        Me.SwapCleatCheck.Name = "SwapCleatCheck"
        Me.SwapCleatCheck.OcxState = CType(resources.GetObject("SwapCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SwapCleatCheck.Size = New System.Drawing.Size(169, 20)
        Me.SwapCleatCheck.TabIndex = 39
        '
        'SettingOutPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.SwapCleatCheck)
        Me.Controls.Add(Me.BoltInvertSec_Check)
        Me.Controls.Add(Me.BoltInvertMain_Check)
        Me.Controls.Add(Me.UseRCR_Check)
        Me.Controls.Add(Me.SetoutBitMap)
        Me.Controls.Add(Me.UseCSKSecCheck)
        Me.Controls.Add(Me.UseCSKMainCheck)
        Me.Controls.Add(Me.EndDistanceText)
        Me.Controls.Add(Me.ClearanceText)
        Me.Controls.Add(Me.SecEndSetoutList)
        Me.Name = "SettingOutPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecEndSetoutList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClearanceText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EndDistanceText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseCSKMainCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseCSKSecCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseRCR_Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltInvertMain_Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltInvertSec_Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwapCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SecEndSetoutList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents ClearanceText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EndDistanceText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents UseCSKMainCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents UseCSKSecCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents SetoutBitMap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents UseRCR_Check As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents BoltInvertMain_Check As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents BoltInvertSec_Check As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents SwapCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
#End Region
End Class
