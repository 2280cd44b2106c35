Partial Class ApexTieDesignSystem
    Inherits ASBaseLibrary.ASPropertyPageBase

    'ApexTieDesignSystem overrides dispose to clean up the component list.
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
    Friend WithEvents TiePositionsList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents Setout1_UDEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Setout2_UDEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents Setout3_UDEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents PageBmp As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents ApexTiePlacementList As AxASTCONTROLSLib.AxAstComboTableControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ApexTieDesignSystem))
        Me.TiePositionsList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.Setout1_UDEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Setout2_UDEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.Setout3_UDEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.PageBmp = New AxASTCONTROLSLib.AxAstControls
        Me.ApexTiePlacementList = New AxASTCONTROLSLib.AxAstComboTableControl
        CType(Me.TiePositionsList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Setout1_UDEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Setout2_UDEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Setout3_UDEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PageBmp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ApexTiePlacementList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TiePositionsList
        '
        Me.TiePositionsList.Location = New System.Drawing.Point(7, 8)
        Me.TiePositionsList.Name = "TiePositionsList"
        Me.TiePositionsList.OcxState = CType(resources.GetObject("TiePositionsList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TiePositionsList.Size = New System.Drawing.Size(297, 21)
        Me.TiePositionsList.TabIndex = 2
        '
        'Setout1_UDEdit
        '
        Me.Setout1_UDEdit.Location = New System.Drawing.Point(7, 32)
        Me.Setout1_UDEdit.Name = "Setout1_UDEdit"
        Me.Setout1_UDEdit.OcxState = CType(resources.GetObject("Setout1_UDEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Setout1_UDEdit.Size = New System.Drawing.Size(280, 21)
        Me.Setout1_UDEdit.TabIndex = 3
        '
        'Setout2_UDEdit
        '
        Me.Setout2_UDEdit.Location = New System.Drawing.Point(7, 56)
        Me.Setout2_UDEdit.Name = "Setout2_UDEdit"
        Me.Setout2_UDEdit.OcxState = CType(resources.GetObject("Setout2_UDEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Setout2_UDEdit.Size = New System.Drawing.Size(280, 21)
        Me.Setout2_UDEdit.TabIndex = 4
        '
        'Setout3_UDEdit
        '
        Me.Setout3_UDEdit.Location = New System.Drawing.Point(7, 80)
        Me.Setout3_UDEdit.Name = "Setout3_UDEdit"
        Me.Setout3_UDEdit.OcxState = CType(resources.GetObject("Setout3_UDEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Setout3_UDEdit.Size = New System.Drawing.Size(280, 21)
        Me.Setout3_UDEdit.TabIndex = 5
        '
        'PageBmp
        '
        Me.PageBmp.Location = New System.Drawing.Point(317, 10)
        Me.PageBmp.Name = "PageBmp"
        Me.PageBmp.OcxState = CType(resources.GetObject("PageBmp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PageBmp.Size = New System.Drawing.Size(200, 200)
        Me.PageBmp.TabIndex = 7
        '
        'ApexTiePlacementList
        '
        Me.ApexTiePlacementList.Location = New System.Drawing.Point(7, 104)
        Me.ApexTiePlacementList.Name = "ApexTiePlacementList"
        Me.ApexTiePlacementList.OcxState = CType(resources.GetObject("ApexTiePlacementList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ApexTiePlacementList.Size = New System.Drawing.Size(297, 21)
        Me.ApexTiePlacementList.TabIndex = 11
        '
        'ApexTieDesignSystem
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(525, 229)
        Me.Controls.Add(Me.ApexTiePlacementList)
        Me.Controls.Add(Me.PageBmp)
        Me.Controls.Add(Me.Setout3_UDEdit)
        Me.Controls.Add(Me.Setout2_UDEdit)
        Me.Controls.Add(Me.Setout1_UDEdit)
        Me.Controls.Add(Me.TiePositionsList)
        Me.Name = "ApexTieDesignSystem"
        CType(Me.TiePositionsList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Setout1_UDEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Setout2_UDEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Setout3_UDEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PageBmp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ApexTiePlacementList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
