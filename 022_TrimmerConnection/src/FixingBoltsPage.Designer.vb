<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FixingBoltsPage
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

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FixingBoltsPage))
        Me.BoltLengthText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.PackPlateBitMap = New AxASTCONTROLSLib.AxAstControls
        Me.FixBoltCentText = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Backmark_Text = New AxASTCONTROLSLib.AxAstUnitControl
        Me.EdgeDist_Text = New AxASTCONTROLSLib.AxAstUnitControl
        Me.FixBoltList = New AxASTCONTROLSLib.AxBoltStandards
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltLengthText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PackPlateBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FixBoltCentText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Backmark_Text, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EdgeDist_Text, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FixBoltList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BoltLengthText
        '
        Me.BoltLengthText.Location = New System.Drawing.Point(9, 108)
        Me.BoltLengthText.Name = "BoltLengthText"
        Me.BoltLengthText.OcxState = CType(resources.GetObject("BoltLengthText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltLengthText.Size = New System.Drawing.Size(252, 20)
        Me.BoltLengthText.TabIndex = 24
        '
        'PackPlateBitMap
        '
        Me.PackPlateBitMap.Location = New System.Drawing.Point(290, 12)
        Me.PackPlateBitMap.Name = "PackPlateBitMap"
        Me.PackPlateBitMap.OcxState = CType(resources.GetObject("PackPlateBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PackPlateBitMap.Size = New System.Drawing.Size(215, 195)
        Me.PackPlateBitMap.TabIndex = 29
        '
        'FixBoltCentText
        '
        Me.FixBoltCentText.Location = New System.Drawing.Point(9, 134)
        Me.FixBoltCentText.Name = "FixBoltCentText"
        Me.FixBoltCentText.OcxState = CType(resources.GetObject("FixBoltCentText.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FixBoltCentText.Size = New System.Drawing.Size(252, 20)
        Me.FixBoltCentText.TabIndex = 31
        '
        'Backmark_Text
        '
        Me.Backmark_Text.Location = New System.Drawing.Point(9, 186)
        Me.Backmark_Text.Name = "Backmark_Text"
        Me.Backmark_Text.OcxState = CType(resources.GetObject("Backmark_Text.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Backmark_Text.Size = New System.Drawing.Size(252, 20)
        Me.Backmark_Text.TabIndex = 33
        '
        'EdgeDist_Text
        '
        Me.EdgeDist_Text.Location = New System.Drawing.Point(9, 160)
        Me.EdgeDist_Text.Name = "EdgeDist_Text"
        Me.EdgeDist_Text.OcxState = CType(resources.GetObject("EdgeDist_Text.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EdgeDist_Text.Size = New System.Drawing.Size(252, 20)
        Me.EdgeDist_Text.TabIndex = 34
        '
        'FixBoltList
        '
        Me.FixBoltList.Location = New System.Drawing.Point(9, 8)
        Me.FixBoltList.Name = "FixBoltList"
        Me.FixBoltList.OcxState = CType(resources.GetObject("FixBoltList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FixBoltList.Size = New System.Drawing.Size(266, 94)
        Me.FixBoltList.TabIndex = 35
        '
        'FixingBoltsPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.FixBoltList)
        Me.Controls.Add(Me.EdgeDist_Text)
        Me.Controls.Add(Me.Backmark_Text)
        Me.Controls.Add(Me.FixBoltCentText)
        Me.Controls.Add(Me.PackPlateBitMap)
        Me.Controls.Add(Me.BoltLengthText)
        Me.Name = "FixingBoltsPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltLengthText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PackPlateBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FixBoltCentText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Backmark_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EdgeDist_Text, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FixBoltList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BoltLengthText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents PackPlateBitMap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents FixBoltCentText As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Backmark_Text As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EdgeDist_Text As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents FixBoltList As AxASTCONTROLSLib.AxBoltStandards
End Class
