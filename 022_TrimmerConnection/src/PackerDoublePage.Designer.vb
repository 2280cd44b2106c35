<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PackerDoublePage
    Inherits ASBaseLibrary.ASPropertyPageBase

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents EndDistHplateText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents WidthHplateText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents ThickHplateText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents HoleDiaHplateText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PackPlateBitMap As AxASTCONTROLSLib.AxAstControls
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PackerDoublePage))
        Me.EndDistHplateText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.WidthHplateText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.ThickHplateText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.HoleDiaHplateText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.PackPlateBitMap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EndDistHplateText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WidthHplateText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThickHplateText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HoleDiaHplateText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PackPlateBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EndDistHplateText
        '
        Me.EndDistHplateText.Location = New System.Drawing.Point(12, 64)
        Me.EndDistHplateText.Name = "EndDistHplateText"
        Me.EndDistHplateText.OcxState = CType(resources.GetObject("EndDistHplateText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EndDistHplateText.Size = New System.Drawing.Size(228, 20)
        Me.EndDistHplateText.TabIndex = 18
        '
        'WidthHplateText
        '
        Me.WidthHplateText.Location = New System.Drawing.Point(12, 38)
        Me.WidthHplateText.Name = "WidthHplateText"
        Me.WidthHplateText.OcxState = CType(resources.GetObject("WidthHplateText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.WidthHplateText.Size = New System.Drawing.Size(228, 20)
        Me.WidthHplateText.TabIndex = 20
        '
        'ThickHplateText
        '
        Me.ThickHplateText.Location = New System.Drawing.Point(12, 12)
        Me.ThickHplateText.Name = "ThickHplateText"
        Me.ThickHplateText.OcxState = CType(resources.GetObject("ThickHplateText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ThickHplateText.Size = New System.Drawing.Size(228, 20)
        Me.ThickHplateText.TabIndex = 21
        '
        'HoleDiaHplateText
        '
        Me.HoleDiaHplateText.Location = New System.Drawing.Point(12, 90)
        Me.HoleDiaHplateText.Name = "HoleDiaHplateText"
        Me.HoleDiaHplateText.OcxState = CType(resources.GetObject("HoleDiaHplateText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.HoleDiaHplateText.Size = New System.Drawing.Size(228, 20)
        Me.HoleDiaHplateText.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 207)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(440, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "NOTE: This tab is applicable for manufacturers who do not have pack plates in thei" & _
            "r system."
        '
        'PackPlateBitMap
        '
        Me.PackPlateBitMap.Location = New System.Drawing.Point(290, 9)
        Me.PackPlateBitMap.Name = "PackPlateBitMap"
        Me.PackPlateBitMap.OcxState = CType(resources.GetObject("PackPlateBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PackPlateBitMap.Size = New System.Drawing.Size(215, 195)
        Me.PackPlateBitMap.TabIndex = 28
        '
        'PackerDoublePage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.PackPlateBitMap)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.HoleDiaHplateText)
        Me.Controls.Add(Me.ThickHplateText)
        Me.Controls.Add(Me.WidthHplateText)
        Me.Controls.Add(Me.EndDistHplateText)
        Me.Name = "PackerDoublePage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EndDistHplateText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WidthHplateText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThickHplateText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HoleDiaHplateText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PackPlateBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region 'Windows Form Designer generated code

End Class
