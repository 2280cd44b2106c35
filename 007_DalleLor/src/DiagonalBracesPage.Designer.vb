Partial Class DiagonalBracesPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private WithEvents FirstSetLowerRailLevelList As System.Windows.Forms.ComboBox
    Private WithEvents FirstSetLowerRailLevelLabel As System.Windows.Forms.Label
    Private WithEvents TopFixingRightList As AxASTCONTROLSLib.AxAstComboTableControl
    Private WithEvents TopFixingLeftList As AxASTCONTROLSLib.AxAstComboTableControl
    Private WithEvents DiagonalBraceRailLevelsList As System.Windows.Forms.CheckedListBox
    Private WithEvents SettingOutYLeftEdit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents SettingOutXLeftEdit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents SettingOutXRightEdit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents SettingOutYRightEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents DDBFixingOffsetEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EqualSettingOutsCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents DiagonalBraceBitmap1L As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents DiagonalBraceBitmap1R As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents DiagonalBraceBitmapCommon As AxASTCONTROLSLib.AxAstControls
    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DiagonalBracesPage))
        Me.TopFixingRightList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SettingOutXRightEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOutYRightEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.FirstSetLowerRailLevelList = New System.Windows.Forms.ComboBox
        Me.FirstSetLowerRailLevelLabel = New System.Windows.Forms.Label
        Me.TopFixingLeftList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.DiagonalBraceRailLevelsList = New System.Windows.Forms.CheckedListBox
        Me.SettingOutYLeftEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOutXLeftEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.DDBFixingOffsetEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.EqualSettingOutsCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.DiagonalBraceBitmap1L = New AxASTCONTROLSLib.AxAstControls
        Me.DiagonalBraceBitmap1R = New AxASTCONTROLSLib.AxAstControls
        Me.DiagonalBraceBitmapCommon = New AxASTCONTROLSLib.AxAstControls
        CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutXRightEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutYRightEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutYLeftEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOutXLeftEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DDBFixingOffsetEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EqualSettingOutsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DiagonalBraceBitmap1L, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DiagonalBraceBitmap1R, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DiagonalBraceBitmapCommon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TopFixingRightList
        '
        Me.TopFixingRightList.Location = New System.Drawing.Point(8, 123)
        Me.TopFixingRightList.Name = "TopFixingRightList"
        Me.TopFixingRightList.OcxState = CType(resources.GetObject("TopFixingRightList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingRightList.Size = New System.Drawing.Size(300, 21)
        Me.TopFixingRightList.TabIndex = 24
        '
        'SettingOutXRightEdit
        '
        Me.SettingOutXRightEdit.Location = New System.Drawing.Point(8, 147)
        Me.SettingOutXRightEdit.Name = "SettingOutXRightEdit"
        Me.SettingOutXRightEdit.OcxState = CType(resources.GetObject("SettingOutXRightEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutXRightEdit.Size = New System.Drawing.Size(280, 21)
        Me.SettingOutXRightEdit.TabIndex = 26
        '
        'SettingOutYRightEdit
        '
        Me.SettingOutYRightEdit.Location = New System.Drawing.Point(8, 171)
        Me.SettingOutYRightEdit.Name = "SettingOutYRightEdit"
        Me.SettingOutYRightEdit.OcxState = CType(resources.GetObject("SettingOutYRightEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutYRightEdit.Size = New System.Drawing.Size(280, 21)
        Me.SettingOutYRightEdit.TabIndex = 27
        '
        'FirstSetLowerRailLevelList
        '
        Me.FirstSetLowerRailLevelList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FirstSetLowerRailLevelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstSetLowerRailLevelList.IntegralHeight = False
        Me.FirstSetLowerRailLevelList.ItemHeight = 13
        Me.FirstSetLowerRailLevelList.Location = New System.Drawing.Point(183, 8)
        Me.FirstSetLowerRailLevelList.MaxDropDownItems = 1
        Me.FirstSetLowerRailLevelList.Name = "FirstSetLowerRailLevelList"
        Me.FirstSetLowerRailLevelList.Size = New System.Drawing.Size(125, 21)
        Me.FirstSetLowerRailLevelList.TabIndex = 20
        '
        'FirstSetLowerRailLevelLabel
        '
        Me.FirstSetLowerRailLevelLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FirstSetLowerRailLevelLabel.Location = New System.Drawing.Point(8, 8)
        Me.FirstSetLowerRailLevelLabel.Name = "FirstSetLowerRailLevelLabel"
        Me.FirstSetLowerRailLevelLabel.Size = New System.Drawing.Size(170, 21)
        Me.FirstSetLowerRailLevelLabel.TabIndex = 29
        Me.FirstSetLowerRailLevelLabel.Text = "83925"
        '
        'TopFixingLeftList
        '
        Me.TopFixingLeftList.Location = New System.Drawing.Point(8, 32)
        Me.TopFixingLeftList.Name = "TopFixingLeftList"
        Me.TopFixingLeftList.OcxState = CType(resources.GetObject("TopFixingLeftList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TopFixingLeftList.Size = New System.Drawing.Size(300, 21)
        Me.TopFixingLeftList.TabIndex = 36
        '
        'DiagonalBraceRailLevelsList
        '
        Me.DiagonalBraceRailLevelsList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DiagonalBraceRailLevelsList.Location = New System.Drawing.Point(184, 28)
        Me.DiagonalBraceRailLevelsList.Name = "DiagonalBraceRailLevelsList"
        Me.DiagonalBraceRailLevelsList.Size = New System.Drawing.Size(125, 182)
        Me.DiagonalBraceRailLevelsList.TabIndex = 37
        Me.DiagonalBraceRailLevelsList.Visible = False
        '
        'SettingOutYLeftEdit
        '
        Me.SettingOutYLeftEdit.Location = New System.Drawing.Point(8, 80)
        Me.SettingOutYLeftEdit.Name = "SettingOutYLeftEdit"
        Me.SettingOutYLeftEdit.OcxState = CType(resources.GetObject("SettingOutYLeftEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutYLeftEdit.Size = New System.Drawing.Size(280, 21)
        Me.SettingOutYLeftEdit.TabIndex = 39
        '
        'SettingOutXLeftEdit
        '
        Me.SettingOutXLeftEdit.Location = New System.Drawing.Point(8, 56)
        Me.SettingOutXLeftEdit.Name = "SettingOutXLeftEdit"
        Me.SettingOutXLeftEdit.OcxState = CType(resources.GetObject("SettingOutXLeftEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOutXLeftEdit.Size = New System.Drawing.Size(280, 21)
        Me.SettingOutXLeftEdit.TabIndex = 38
        '
        'DDBFixingOffsetEdit
        '
        Me.DDBFixingOffsetEdit.Location = New System.Drawing.Point(8, 195)
        Me.DDBFixingOffsetEdit.Name = "DDBFixingOffsetEdit"
        Me.DDBFixingOffsetEdit.OcxState = CType(resources.GetObject("DDBFixingOffsetEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DDBFixingOffsetEdit.Size = New System.Drawing.Size(280, 21)
        Me.DDBFixingOffsetEdit.TabIndex = 41
        '
        'EqualSettingOutsCheck
        '
        Me.EqualSettingOutsCheck.Location = New System.Drawing.Point(8, 102)
        Me.EqualSettingOutsCheck.Name = "EqualSettingOutsCheck"
        Me.EqualSettingOutsCheck.OcxState = CType(resources.GetObject("EqualSettingOutsCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EqualSettingOutsCheck.Size = New System.Drawing.Size(187, 21)
        Me.EqualSettingOutsCheck.TabIndex = 44
        '
        'DiagonalBraceBitmap1L
        '
        Me.DiagonalBraceBitmap1L.Location = New System.Drawing.Point(314, 8)
        Me.DiagonalBraceBitmap1L.Name = "DiagonalBraceBitmap1L"
        Me.DiagonalBraceBitmap1L.OcxState = CType(resources.GetObject("DiagonalBraceBitmap1L.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DiagonalBraceBitmap1L.Size = New System.Drawing.Size(100, 100)
        Me.DiagonalBraceBitmap1L.TabIndex = 45
        '
        'DiagonalBraceBitmap1R
        '
        Me.DiagonalBraceBitmap1R.Location = New System.Drawing.Point(414, 8)
        Me.DiagonalBraceBitmap1R.Name = "DiagonalBraceBitmap1R"
        Me.DiagonalBraceBitmap1R.OcxState = CType(resources.GetObject("DiagonalBraceBitmap1R.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DiagonalBraceBitmap1R.Size = New System.Drawing.Size(100, 100)
        Me.DiagonalBraceBitmap1R.TabIndex = 46
        '
        'DiagonalBraceBitmapCommon
        '
        Me.DiagonalBraceBitmapCommon.Location = New System.Drawing.Point(314, 108)
        Me.DiagonalBraceBitmapCommon.Name = "DiagonalBraceBitmapCommon"
        Me.DiagonalBraceBitmapCommon.OcxState = CType(resources.GetObject("DiagonalBraceBitmapCommon.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DiagonalBraceBitmapCommon.Size = New System.Drawing.Size(200, 100)
        Me.DiagonalBraceBitmapCommon.TabIndex = 47
        '
        'DiagonalBracesPage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.DiagonalBraceBitmapCommon)
        Me.Controls.Add(Me.DiagonalBraceBitmap1R)
        Me.Controls.Add(Me.DiagonalBraceBitmap1L)
        Me.Controls.Add(Me.SettingOutYRightEdit)
        Me.Controls.Add(Me.EqualSettingOutsCheck)
        Me.Controls.Add(Me.DDBFixingOffsetEdit)
        Me.Controls.Add(Me.SettingOutYLeftEdit)
        Me.Controls.Add(Me.SettingOutXLeftEdit)
        Me.Controls.Add(Me.TopFixingLeftList)
        Me.Controls.Add(Me.FirstSetLowerRailLevelLabel)
        Me.Controls.Add(Me.FirstSetLowerRailLevelList)
        Me.Controls.Add(Me.SettingOutXRightEdit)
        Me.Controls.Add(Me.TopFixingRightList)
        Me.Controls.Add(Me.DiagonalBraceRailLevelsList)
        Me.Name = "DiagonalBracesPage"
        CType(Me.TopFixingRightList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutXRightEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutYRightEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopFixingLeftList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutYLeftEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOutXLeftEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DDBFixingOffsetEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EqualSettingOutsCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DiagonalBraceBitmap1L, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DiagonalBraceBitmap1R, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DiagonalBraceBitmapCommon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
