<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingOut2DoublePage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingOut2DoublePage))
        Me.UseCSK2Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.EndDistance2Text = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Clearance2Text = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Sec2EndSetoutList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SetoutBitMap = New AxASTCONTROLSLib.AxAstControls
        Me.UseRCR_Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.BoltInvertSec2Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseCSK2Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EndDistance2Text, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Clearance2Text, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sec2EndSetoutList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseRCR_Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltInvertSec2Check, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UseCSK2Check
        '
        Me.UseCSK2Check.Location = New System.Drawing.Point(12, 90)
        Me.UseCSK2Check.Name = "UseCSK2Check"
        Me.UseCSK2Check.OcxState = CType(resources.GetObject("UseCSK2Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseCSK2Check.Size = New System.Drawing.Size(169, 20)
        Me.UseCSK2Check.TabIndex = 28
        '
        'EndDistance2Text
        '
        Me.EndDistance2Text.Location = New System.Drawing.Point(12, 64)
        Me.EndDistance2Text.Name = "EndDistance2Text"
        Me.EndDistance2Text.OcxState = CType(resources.GetObject("EndDistance2Text.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EndDistance2Text.Size = New System.Drawing.Size(228, 20)
        Me.EndDistance2Text.TabIndex = 27
        '
        'Clearance2Text
        '
        Me.Clearance2Text.Location = New System.Drawing.Point(12, 38)
        Me.Clearance2Text.Name = "Clearance2Text"
        Me.Clearance2Text.OcxState = CType(resources.GetObject("Clearance2Text.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Clearance2Text.Size = New System.Drawing.Size(228, 20)
        Me.Clearance2Text.TabIndex = 26
        '
        'Sec2EndSetoutList
        '
        Me.Sec2EndSetoutList.Location = New System.Drawing.Point(12, 12)
        Me.Sec2EndSetoutList.Name = "Sec2EndSetoutList"
        Me.Sec2EndSetoutList.OcxState = CType(resources.GetObject("Sec2EndSetoutList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sec2EndSetoutList.Size = New System.Drawing.Size(245, 20)
        Me.Sec2EndSetoutList.TabIndex = 25
        '
        'SetoutBitMap
        '
        Me.SetoutBitMap.Location = New System.Drawing.Point(290, 9)
        Me.SetoutBitMap.Name = "SetoutBitMap"
        Me.SetoutBitMap.OcxState = CType(resources.GetObject("SetoutBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SetoutBitMap.Size = New System.Drawing.Size(215, 211)
        Me.SetoutBitMap.TabIndex = 29
        '
        'UseRCR_Check
        '
        Me.UseRCR_Check.Location = New System.Drawing.Point(12, 116)
        Me.UseRCR_Check.Name = "UseRCR_Check"
        Me.UseRCR_Check.OcxState = CType(resources.GetObject("UseRCR_Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseRCR_Check.Size = New System.Drawing.Size(169, 20)
        Me.UseRCR_Check.TabIndex = 30
        '
        'BoltInvertSec2Check
        '
        Me.BoltInvertSec2Check.Location = New System.Drawing.Point(12, 142)
        Me.BoltInvertSec2Check.Name = "BoltInvertSec2Check"
        Me.BoltInvertSec2Check.OcxState = CType(resources.GetObject("BoltInvertSec2Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltInvertSec2Check.Size = New System.Drawing.Size(169, 20)
        Me.BoltInvertSec2Check.TabIndex = 32
        '
        'SettingOut2DoublePage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.BoltInvertSec2Check)
        Me.Controls.Add(Me.UseRCR_Check)
        Me.Controls.Add(Me.SetoutBitMap)
        Me.Controls.Add(Me.UseCSK2Check)
        Me.Controls.Add(Me.EndDistance2Text)
        Me.Controls.Add(Me.Clearance2Text)
        Me.Controls.Add(Me.Sec2EndSetoutList)
        Me.Name = "SettingOut2DoublePage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseCSK2Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EndDistance2Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Clearance2Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sec2EndSetoutList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseRCR_Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltInvertSec2Check, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UseCSK2Check As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents EndDistance2Text As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Clearance2Text As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Sec2EndSetoutList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SetoutBitMap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents UseRCR_Check As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents BoltInvertSec2Check As AxASTCONTROLSLib.AxAstCheckBoxControl
End Class
