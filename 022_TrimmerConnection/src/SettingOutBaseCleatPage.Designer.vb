<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingOutBaseCleatPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingOutBaseCleatPage))
        Me.SecEndSetoutList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.EndDistanceText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.ClearanceText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.UseCSKCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.UseRCR_Check = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.PackPlateBitMap = New AxASTCONTROLSLib.AxAstControls
        Me.BoltInvertCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.VerbackmarkText = New AxASTCONTROLSLib.AxAstUnitControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecEndSetoutList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EndDistanceText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClearanceText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseCSKCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UseRCR_Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PackPlateBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltInvertCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VerbackmarkText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SecEndSetoutList
        '
        Me.SecEndSetoutList.Location = New System.Drawing.Point(12, 12)
        Me.SecEndSetoutList.Name = "SecEndSetoutList"
        Me.SecEndSetoutList.OcxState = CType(resources.GetObject("SecEndSetoutList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SecEndSetoutList.Size = New System.Drawing.Size(260, 20)
        Me.SecEndSetoutList.TabIndex = 16
        '
        'EndDistanceText
        '
        Me.EndDistanceText.Location = New System.Drawing.Point(12, 64)
        Me.EndDistanceText.Name = "EndDistanceText"
        Me.EndDistanceText.OcxState = CType(resources.GetObject("EndDistanceText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EndDistanceText.Size = New System.Drawing.Size(244, 20)
        Me.EndDistanceText.TabIndex = 21
        '
        'ClearanceText
        '
        Me.ClearanceText.Location = New System.Drawing.Point(12, 38)
        Me.ClearanceText.Name = "ClearanceText"
        Me.ClearanceText.OcxState = CType(resources.GetObject("ClearanceText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ClearanceText.Size = New System.Drawing.Size(244, 20)
        Me.ClearanceText.TabIndex = 20
        '
        'UseCSKCheck
        '
        Me.UseCSKCheck.Location = New System.Drawing.Point(12, 90)
        Me.UseCSKCheck.Name = "UseCSKCheck"
        Me.UseCSKCheck.OcxState = CType(resources.GetObject("UseCSKCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseCSKCheck.Size = New System.Drawing.Size(169, 20)
        Me.UseCSKCheck.TabIndex = 29
        '
        'UseRCR_Check
        '
        Me.UseRCR_Check.Location = New System.Drawing.Point(12, 116)
        Me.UseRCR_Check.Name = "UseRCR_Check"
        Me.UseRCR_Check.OcxState = CType(resources.GetObject("UseRCR_Check.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UseRCR_Check.Size = New System.Drawing.Size(169, 20)
        Me.UseRCR_Check.TabIndex = 30
        '
        'PackPlateBitMap
        '
        Me.PackPlateBitMap.Location = New System.Drawing.Point(290, 12)
        Me.PackPlateBitMap.Name = "PackPlateBitMap"
        Me.PackPlateBitMap.OcxState = CType(resources.GetObject("PackPlateBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PackPlateBitMap.Size = New System.Drawing.Size(215, 195)
        Me.PackPlateBitMap.TabIndex = 31
        '
        'BoltInvertCheck
        '
        Me.BoltInvertCheck.Location = New System.Drawing.Point(12, 142)
        Me.BoltInvertCheck.Name = "BoltInvertCheck"
        Me.BoltInvertCheck.OcxState = CType(resources.GetObject("BoltInvertCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltInvertCheck.Size = New System.Drawing.Size(169, 20)
        Me.BoltInvertCheck.TabIndex = 32
        '
        'VerbackmarkText
        '
        Me.VerbackmarkText.Location = New System.Drawing.Point(12, 168)
        Me.VerbackmarkText.Name = "VerbackmarkText"
        Me.VerbackmarkText.OcxState = CType(resources.GetObject("VerbackmarkText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VerbackmarkText.Size = New System.Drawing.Size(243, 20)
        Me.VerbackmarkText.TabIndex = 33
        '
        'SettingOutBaseCleatPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.VerbackmarkText)
        Me.Controls.Add(Me.BoltInvertCheck)
        Me.Controls.Add(Me.PackPlateBitMap)
        Me.Controls.Add(Me.UseRCR_Check)
        Me.Controls.Add(Me.UseCSKCheck)
        Me.Controls.Add(Me.EndDistanceText)
        Me.Controls.Add(Me.ClearanceText)
        Me.Controls.Add(Me.SecEndSetoutList)
        Me.Name = "SettingOutBaseCleatPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecEndSetoutList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EndDistanceText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClearanceText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseCSKCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UseRCR_Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PackPlateBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltInvertCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerbackmarkText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SecEndSetoutList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents EndDistanceText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents ClearanceText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents UseCSKCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents UseRCR_Check As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents PackPlateBitMap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents BoltInvertCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents VerbackmarkText As AxASTCONTROLSLib.AxAstUnitControl
End Class
