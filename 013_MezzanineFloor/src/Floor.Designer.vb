Partial Class Floor
    Inherits ASBaseLibrary.ASPropertyPageBase

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents OrientationCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents VerticalOffsetEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents StructBoxLengthEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents StructBoxWidthEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents VerticalOffsetTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents BeamProfileList As AxASTCONTROLSLib.AxAstComboProfile
    Friend WithEvents PageBmp As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents FirstBeamOrientationCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents OddBeamOrientationCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents SOFromOtherEndCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Floor))
        Me.StructBoxLengthEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.StructBoxWidthEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.OrientationCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.VerticalOffsetTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.VerticalOffsetEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.BeamProfileList = New AxASTCONTROLSLib.AxAstComboProfile
        Me.PageBmp = New AxASTCONTROLSLib.AxAstControls
        Me.SOFromOtherEndCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.FirstBeamOrientationCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.OddBeamOrientationCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StructBoxLengthEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StructBoxWidthEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OrientationCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VerticalOffsetTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VerticalOffsetEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BeamProfileList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PageBmp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SOFromOtherEndCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FirstBeamOrientationCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OddBeamOrientationCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StructBoxLengthEdit
        '
        Me.StructBoxLengthEdit.Location = New System.Drawing.Point(7, 62)
        Me.StructBoxLengthEdit.Name = "StructBoxLengthEdit"
        Me.StructBoxLengthEdit.OcxState = CType(resources.GetObject("StructBoxLengthEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StructBoxLengthEdit.Size = New System.Drawing.Size(280, 17)
        Me.StructBoxLengthEdit.TabIndex = 0
        '
        'StructBoxWidthEdit
        '
        Me.StructBoxWidthEdit.Location = New System.Drawing.Point(7, 85)
        Me.StructBoxWidthEdit.Name = "StructBoxWidthEdit"
        Me.StructBoxWidthEdit.OcxState = CType(resources.GetObject("StructBoxWidthEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StructBoxWidthEdit.Size = New System.Drawing.Size(280, 16)
        Me.StructBoxWidthEdit.TabIndex = 1
        '
        'OrientationCheck
        '
        Me.OrientationCheck.Location = New System.Drawing.Point(7, 107)
        Me.OrientationCheck.Name = "OrientationCheck"
        Me.OrientationCheck.OcxState = CType(resources.GetObject("OrientationCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.OrientationCheck.Size = New System.Drawing.Size(167, 16)
        Me.OrientationCheck.TabIndex = 2
        '
        'VerticalOffsetTypeList
        '
        Me.VerticalOffsetTypeList.Location = New System.Drawing.Point(7, 155)
        Me.VerticalOffsetTypeList.Name = "VerticalOffsetTypeList"
        Me.VerticalOffsetTypeList.OcxState = CType(resources.GetObject("VerticalOffsetTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VerticalOffsetTypeList.Size = New System.Drawing.Size(297, 17)
        Me.VerticalOffsetTypeList.TabIndex = 3
        '
        'VerticalOffsetEdit
        '
        Me.VerticalOffsetEdit.Location = New System.Drawing.Point(7, 178)
        Me.VerticalOffsetEdit.Name = "VerticalOffsetEdit"
        Me.VerticalOffsetEdit.OcxState = CType(resources.GetObject("VerticalOffsetEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VerticalOffsetEdit.Size = New System.Drawing.Size(280, 20)
        Me.VerticalOffsetEdit.TabIndex = 4
        '
        'BeamProfileList
        '
        Me.BeamProfileList.Location = New System.Drawing.Point(8, 8)
        Me.BeamProfileList.Name = "BeamProfileList"
        Me.BeamProfileList.OcxState = CType(resources.GetObject("BeamProfileList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BeamProfileList.Size = New System.Drawing.Size(300, 48)
        Me.BeamProfileList.TabIndex = 5
        '
        'PageBmp
        '
        Me.PageBmp.Location = New System.Drawing.Point(317, 10)
        Me.PageBmp.Name = "PageBmp"
        Me.PageBmp.OcxState = CType(resources.GetObject("PageBmp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PageBmp.Size = New System.Drawing.Size(200, 200)
        Me.PageBmp.TabIndex = 6
        '
        'SOFromOtherEndCheck
        '
        Me.SOFromOtherEndCheck.Location = New System.Drawing.Point(7, 129)
        Me.SOFromOtherEndCheck.Name = "SOFromOtherEndCheck"
        Me.SOFromOtherEndCheck.OcxState = CType(resources.GetObject("SOFromOtherEndCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SOFromOtherEndCheck.Size = New System.Drawing.Size(167, 20)
        Me.SOFromOtherEndCheck.TabIndex = 7
        '
        'FirstBeamOrientationCheck
        '
        Me.FirstBeamOrientationCheck.Location = New System.Drawing.Point(9, 204)
        Me.FirstBeamOrientationCheck.Name = "FirstBeamOrientationCheck"
        Me.FirstBeamOrientationCheck.OcxState = CType(resources.GetObject("FirstBeamOrientationCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.FirstBeamOrientationCheck.Size = New System.Drawing.Size(132, 18)
        Me.FirstBeamOrientationCheck.TabIndex = 8
        '
        'OddBeamOrientationCheck
        '
        Me.OddBeamOrientationCheck.Location = New System.Drawing.Point(156, 204)
        Me.OddBeamOrientationCheck.Name = "OddBeamOrientationCheck"
        Me.OddBeamOrientationCheck.OcxState = CType(resources.GetObject("OddBeamOrientationCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.OddBeamOrientationCheck.Size = New System.Drawing.Size(131, 18)
        Me.OddBeamOrientationCheck.TabIndex = 9
        '
        'Floor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(525, 258)
        Me.Controls.Add(Me.OddBeamOrientationCheck)
        Me.Controls.Add(Me.FirstBeamOrientationCheck)
        Me.Controls.Add(Me.SOFromOtherEndCheck)
        Me.Controls.Add(Me.PageBmp)
        Me.Controls.Add(Me.BeamProfileList)
        Me.Controls.Add(Me.VerticalOffsetEdit)
        Me.Controls.Add(Me.VerticalOffsetTypeList)
        Me.Controls.Add(Me.OrientationCheck)
        Me.Controls.Add(Me.StructBoxWidthEdit)
        Me.Controls.Add(Me.StructBoxLengthEdit)
        Me.Name = "Floor"
        Me.Text = "Floor"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StructBoxLengthEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StructBoxWidthEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OrientationCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerticalOffsetTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerticalOffsetEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BeamProfileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PageBmp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SOFromOtherEndCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FirstBeamOrientationCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OddBeamOrientationCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
