Partial Class MineliaSideRailDiagonalBraceTopFixingPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'UserControl overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MineliaSideRailDiagonalBraceTopFixingPage))
        Me.PlateProjectionEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.PlateWidthEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.PlateThicknessEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.WeldThicknessEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.BracketEdgeDistanceEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.BracketEdgeDistanceTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.TopFixingBitmap1 = New AxASTCONTROLSLib.AxAstControls
        Me.TopFixingBitmap2 = New AxASTCONTROLSLib.AxAstControls
        CType(Me.PlateProjectionEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlateWidthEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlateThicknessEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WeldThicknessEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BracketEdgeDistanceEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BracketEdgeDistanceTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingBitmap1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingBitmap2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PlateProjectionEdit
        '
        Me.PlateProjectionEdit.Location = New System.Drawing.Point(8, 8)
        Me.PlateProjectionEdit.Name = "PlateProjectionEdit"
        Me.PlateProjectionEdit.OcxState = CType(resources.GetObject("PlateProjectionEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlateProjectionEdit.Size = New System.Drawing.Size(280, 21)
        Me.PlateProjectionEdit.TabIndex = 28
        '
        'PlateWidthEdit
        '
        Me.PlateWidthEdit.Location = New System.Drawing.Point(8, 32)
        Me.PlateWidthEdit.Name = "PlateWidthEdit"
        Me.PlateWidthEdit.OcxState = CType(resources.GetObject("PlateWidthEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlateWidthEdit.Size = New System.Drawing.Size(280, 21)
        Me.PlateWidthEdit.TabIndex = 29
        '
        'PlateThicknessEdit
        '
        Me.PlateThicknessEdit.Location = New System.Drawing.Point(8, 56)
        Me.PlateThicknessEdit.Name = "PlateThicknessEdit"
        Me.PlateThicknessEdit.OcxState = CType(resources.GetObject("PlateThicknessEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlateThicknessEdit.Size = New System.Drawing.Size(280, 21)
        Me.PlateThicknessEdit.TabIndex = 30
        '
        'WeldThicknessEdit
        '
        Me.WeldThicknessEdit.Location = New System.Drawing.Point(8, 80)
        Me.WeldThicknessEdit.Name = "WeldThicknessEdit"
        Me.WeldThicknessEdit.OcxState = CType(resources.GetObject("WeldThicknessEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.WeldThicknessEdit.Size = New System.Drawing.Size(280, 21)
        Me.WeldThicknessEdit.TabIndex = 32
        '
        'BracketEdgeDistanceEdit
        '
        Me.BracketEdgeDistanceEdit.Location = New System.Drawing.Point(8, 128)
        Me.BracketEdgeDistanceEdit.Name = "BracketEdgeDistanceEdit"
        Me.BracketEdgeDistanceEdit.OcxState = CType(resources.GetObject("BracketEdgeDistanceEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BracketEdgeDistanceEdit.Size = New System.Drawing.Size(280, 21)
        Me.BracketEdgeDistanceEdit.TabIndex = 34
        '
        'BracketEdgeDistanceTypeList
        '
        Me.BracketEdgeDistanceTypeList.Location = New System.Drawing.Point(8, 104)
        Me.BracketEdgeDistanceTypeList.Name = "BracketEdgeDistanceTypeList"
        Me.BracketEdgeDistanceTypeList.OcxState = CType(resources.GetObject("BracketEdgeDistanceTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BracketEdgeDistanceTypeList.Size = New System.Drawing.Size(300, 21)
        Me.BracketEdgeDistanceTypeList.TabIndex = 33
        '
        'TopFixingBitmap1
        '
        Me.TopFixingBitmap1.Location = New System.Drawing.Point(313, 8)
        Me.TopFixingBitmap1.Name = "TopFixingBitmap1"
        Me.TopFixingBitmap1.OcxState = CType(resources.GetObject("TopFixingBitmap1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingBitmap1.Size = New System.Drawing.Size(110, 200)
        Me.TopFixingBitmap1.TabIndex = 37
        '
        'TopFixingBitmap2
        '
        Me.TopFixingBitmap2.Location = New System.Drawing.Point(423, 8)
        Me.TopFixingBitmap2.Name = "TopFixingBitmap2"
        Me.TopFixingBitmap2.OcxState = CType(resources.GetObject("TopFixingBitmap2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingBitmap2.Size = New System.Drawing.Size(90, 200)
        Me.TopFixingBitmap2.TabIndex = 38
        '
        'MineliaSideRailDiagonalBraceTopFixingPage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(517, 216)
        Me.Controls.Add(Me.TopFixingBitmap2)
        Me.Controls.Add(Me.TopFixingBitmap1)
        Me.Controls.Add(Me.BracketEdgeDistanceEdit)
        Me.Controls.Add(Me.WeldThicknessEdit)
        Me.Controls.Add(Me.PlateThicknessEdit)
        Me.Controls.Add(Me.PlateWidthEdit)
        Me.Controls.Add(Me.PlateProjectionEdit)
        Me.Controls.Add(Me.BracketEdgeDistanceTypeList)
        Me.Name = "MineliaSideRailDiagonalBraceTopFixingPage"
        CType(Me.PlateProjectionEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlateWidthEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlateThicknessEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WeldThicknessEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BracketEdgeDistanceEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BracketEdgeDistanceTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingBitmap1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingBitmap2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents PlateProjectionEdit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents PlateWidthEdit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents PlateThicknessEdit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents WeldThicknessEdit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents BracketEdgeDistanceEdit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents BracketEdgeDistanceTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TopFixingBitmap1 As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents TopFixingBitmap2 As AxASTCONTROLSLib.AxAstControls
End Class
