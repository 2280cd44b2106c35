<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TieType
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CreateTiesCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents TieUserLenEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TieUserProjEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents ThreadedRodLenTypeList As AxASTCONTROLSLib.AxAstComboTableControl


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OddTiePositionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents PlacementOfOddTieList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SingleBeamTieOffsetEdit As AxASTCONTROLSLib.AxAstUnitControl
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TieType))
        Me.CreateTiesCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.ThreadedRodLenTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.TieUserLenEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.TieUserProjEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.OddTiePositionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SingleBeamTieOffsetEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.PlacementOfOddTieList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.TieTypeList = New System.Windows.Forms.ComboBox
        Me.TieTypeLabel = New AxASTCONTROLSLib.AxAstStaticDBTextControl
        Me.PageBmp = New AxASTCONTROLSLib.AxAstControls
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CreateTiesCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThreadedRodLenTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TieUserLenEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TieUserProjEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OddTiePositionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SingleBeamTieOffsetEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlacementOfOddTieList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TieTypeLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PageBmp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CreateTiesCheck
        '
        Me.CreateTiesCheck.Location = New System.Drawing.Point(7, 5)
        Me.CreateTiesCheck.Name = "CreateTiesCheck"
        Me.CreateTiesCheck.OcxState = CType(resources.GetObject("CreateTiesCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CreateTiesCheck.Size = New System.Drawing.Size(167, 20)
        Me.CreateTiesCheck.TabIndex = 3
        '
        'ThreadedRodLenTypeList
        '
        Me.ThreadedRodLenTypeList.Location = New System.Drawing.Point(7, 55)
        Me.ThreadedRodLenTypeList.Name = "ThreadedRodLenTypeList"
        Me.ThreadedRodLenTypeList.OcxState = CType(resources.GetObject("ThreadedRodLenTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ThreadedRodLenTypeList.Size = New System.Drawing.Size(297, 20)
        Me.ThreadedRodLenTypeList.TabIndex = 4
        '
        'TieUserLenEdit
        '
        Me.TieUserLenEdit.Location = New System.Drawing.Point(7, 80)
        Me.TieUserLenEdit.Name = "TieUserLenEdit"
        Me.TieUserLenEdit.OcxState = CType(resources.GetObject("TieUserLenEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TieUserLenEdit.Size = New System.Drawing.Size(280, 20)
        Me.TieUserLenEdit.TabIndex = 5
        '
        'TieUserProjEdit
        '
        Me.TieUserProjEdit.Location = New System.Drawing.Point(7, 105)
        Me.TieUserProjEdit.Name = "TieUserProjEdit"
        Me.TieUserProjEdit.OcxState = CType(resources.GetObject("TieUserProjEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TieUserProjEdit.Size = New System.Drawing.Size(280, 20)
        Me.TieUserProjEdit.TabIndex = 6
        '
        'OddTiePositionList
        '
        Me.OddTiePositionList.Location = New System.Drawing.Point(7, 130)
        Me.OddTiePositionList.Name = "OddTiePositionList"
        Me.OddTiePositionList.OcxState = CType(resources.GetObject("OddTiePositionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.OddTiePositionList.Size = New System.Drawing.Size(297, 20)
        Me.OddTiePositionList.TabIndex = 7
        '
        'SingleBeamTieOffsetEdit
        '
        Me.SingleBeamTieOffsetEdit.Location = New System.Drawing.Point(7, 155)
        Me.SingleBeamTieOffsetEdit.Name = "SingleBeamTieOffsetEdit"
        Me.SingleBeamTieOffsetEdit.OcxState = CType(resources.GetObject("SingleBeamTieOffsetEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SingleBeamTieOffsetEdit.Size = New System.Drawing.Size(280, 20)
        Me.SingleBeamTieOffsetEdit.TabIndex = 9
        '
        'PlacementOfOddTieList
        '
        Me.PlacementOfOddTieList.Location = New System.Drawing.Point(7, 180)
        Me.PlacementOfOddTieList.Name = "PlacementOfOddTieList"
        Me.PlacementOfOddTieList.OcxState = CType(resources.GetObject("PlacementOfOddTieList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PlacementOfOddTieList.Size = New System.Drawing.Size(297, 20)
        Me.PlacementOfOddTieList.TabIndex = 10
        '
        'TieTypeList
        '
        Me.TieTypeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TieTypeList.Location = New System.Drawing.Point(162, 30)
        Me.TieTypeList.Name = "TieTypeList"
        Me.TieTypeList.Size = New System.Drawing.Size(142, 21)
        Me.TieTypeList.TabIndex = 11
        '
        'TieTypeLabel
        '
        Me.TieTypeLabel.Location = New System.Drawing.Point(7, 30)
        Me.TieTypeLabel.Name = "TieTypeLabel"
        Me.TieTypeLabel.OcxState = CType(resources.GetObject("TieTypeLabel.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TieTypeLabel.Size = New System.Drawing.Size(155, 20)
        Me.TieTypeLabel.TabIndex = 12
        '
        'PageBmp
        '
        Me.PageBmp.Location = New System.Drawing.Point(317, 10)
        Me.PageBmp.Name = "PageBmp"
        Me.PageBmp.OcxState = CType(resources.GetObject("PageBmp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PageBmp.Size = New System.Drawing.Size(200, 200)
        Me.PageBmp.TabIndex = 13
        '
        'TieType
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(525, 229)
        Me.Controls.Add(Me.PageBmp)
        Me.Controls.Add(Me.TieTypeLabel)
        Me.Controls.Add(Me.TieTypeList)
        Me.Controls.Add(Me.PlacementOfOddTieList)
        Me.Controls.Add(Me.SingleBeamTieOffsetEdit)
        Me.Controls.Add(Me.OddTiePositionList)
        Me.Controls.Add(Me.TieUserProjEdit)
        Me.Controls.Add(Me.TieUserLenEdit)
        Me.Controls.Add(Me.ThreadedRodLenTypeList)
        Me.Controls.Add(Me.CreateTiesCheck)
        Me.Name = "TieType"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CreateTiesCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThreadedRodLenTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TieUserLenEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TieUserProjEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OddTiePositionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SingleBeamTieOffsetEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlacementOfOddTieList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TieTypeLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PageBmp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TieTypeList As System.Windows.Forms.ComboBox
    Friend WithEvents TieTypeLabel As AxASTCONTROLSLib.AxAstStaticDBTextControl
    Friend WithEvents PageBmp As AxASTCONTROLSLib.AxAstControls
End Class
