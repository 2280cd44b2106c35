<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraSideVerticalRailsPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraSideVerticalRailsPage))
        Me.SwapFirstTypeCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.VerticalRailFixingFaceList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.Sheet2Bitmap = New AxASTCONTROLSLib.AxAstControls
        Me.PCRSectionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.FactoryAssembledCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SwapFirstTypeCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VerticalRailFixingFaceList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PCRSectionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FactoryAssembledCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InvalidInputIndicator
        '
        Me.InvalidInputIndicator.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.AlwaysBlink
        '
        'SwapFirstTypeCheck
        '
        Me.SwapFirstTypeCheck.Location = New System.Drawing.Point(12, 66)
        Me.SwapFirstTypeCheck.Name = "SwapFirstTypeCheck"
        Me.SwapFirstTypeCheck.OcxState = CType(resources.GetObject("SwapFirstTypeCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SwapFirstTypeCheck.Size = New System.Drawing.Size(184, 21)
        Me.SwapFirstTypeCheck.TabIndex = 14
        '
        'VerticalRailFixingFaceList
        '
        Me.VerticalRailFixingFaceList.Location = New System.Drawing.Point(12, 12)
        Me.VerticalRailFixingFaceList.Name = "VerticalRailFixingFaceList"
        Me.VerticalRailFixingFaceList.OcxState = CType(resources.GetObject("VerticalRailFixingFaceList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VerticalRailFixingFaceList.Size = New System.Drawing.Size(295, 21)
        Me.VerticalRailFixingFaceList.TabIndex = 13
        '
        'Sheet2Bitmap
        '
        Me.Sheet2Bitmap.Location = New System.Drawing.Point(313, 14)
        Me.Sheet2Bitmap.Name = "Sheet2Bitmap"
        Me.Sheet2Bitmap.OcxState = CType(resources.GetObject("Sheet2Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet2Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet2Bitmap.TabIndex = 40
        '
        'PCRSectionList
        '
        Me.PCRSectionList.Location = New System.Drawing.Point(12, 39)
        Me.PCRSectionList.Name = "PCRSectionList"
        Me.PCRSectionList.OcxState = CType(resources.GetObject("PCRSectionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PCRSectionList.Size = New System.Drawing.Size(295, 21)
        Me.PCRSectionList.TabIndex = 41
        '
        'FactoryAssembledCheck
        '
        Me.FactoryAssembledCheck.Location = New System.Drawing.Point(12, 93)
        Me.FactoryAssembledCheck.Name = "FactoryAssembledCheck"
        Me.FactoryAssembledCheck.OcxState = CType(resources.GetObject("FactoryAssembledCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FactoryAssembledCheck.Size = New System.Drawing.Size(184, 21)
        Me.FactoryAssembledCheck.TabIndex = 42
        '
        'UltraSideVerticalRailsPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.FactoryAssembledCheck)
        Me.Controls.Add(Me.PCRSectionList)
        Me.Controls.Add(Me.Sheet2Bitmap)
        Me.Controls.Add(Me.SwapFirstTypeCheck)
        Me.Controls.Add(Me.VerticalRailFixingFaceList)
        Me.Name = "UltraSideVerticalRailsPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SwapFirstTypeCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerticalRailFixingFaceList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet2Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PCRSectionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FactoryAssembledCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SwapFirstTypeCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents VerticalRailFixingFaceList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Sheet2Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents PCRSectionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents FactoryAssembledCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
End Class
