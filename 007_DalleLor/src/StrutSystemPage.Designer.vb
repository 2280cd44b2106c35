Partial Class StrutSystemPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents CladdingRestraintList As AxASTCONTROLSLib.AxAstComboTableControl
    Private WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Private WithEvents StrutSystemTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Private WithEvents SettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents StrutSystemPicture As AxASTCONTROLSLib.AxAstControls

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StrutSystemPage))
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.CladdingRestraintList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.StrutSystemTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.StrutSystemPicture = New AxASTCONTROLSLib.AxAstControls
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CladdingRestraintList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StrutSystemTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StrutSystemPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(8, 32)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Size = New System.Drawing.Size(280, 21)
        Me.SettingOut1Edit.TabIndex = 12
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(8, 56)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Size = New System.Drawing.Size(280, 21)
        Me.SettingOut2Edit.TabIndex = 13
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(8, 80)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Size = New System.Drawing.Size(280, 21)
        Me.SettingOut3Edit.TabIndex = 14
        '
        'CladdingRestraintList
        '
        Me.CladdingRestraintList.Location = New System.Drawing.Point(8, 128)
        Me.CladdingRestraintList.Name = "CladdingRestraintList"
        Me.CladdingRestraintList.OcxState = CType(resources.GetObject("CladdingRestraintList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CladdingRestraintList.Size = New System.Drawing.Size(300, 21)
        Me.CladdingRestraintList.TabIndex = 15
        '
        'StrutSystemTypeList
        '
        Me.StrutSystemTypeList.Location = New System.Drawing.Point(8, 8)
        Me.StrutSystemTypeList.Name = "StrutSystemTypeList"
        Me.StrutSystemTypeList.OcxState = CType(resources.GetObject("StrutSystemTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StrutSystemTypeList.Size = New System.Drawing.Size(300, 21)
        Me.StrutSystemTypeList.TabIndex = 11
        '
        'SettingOut4Edit
        '
        Me.SettingOut4Edit.Location = New System.Drawing.Point(8, 104)
        Me.SettingOut4Edit.Name = "SettingOut4Edit"
        Me.SettingOut4Edit.OcxState = CType(resources.GetObject("SettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut4Edit.Size = New System.Drawing.Size(280, 21)
        Me.SettingOut4Edit.TabIndex = 30
        '
        'StrutSystemPicture
        '
        Me.StrutSystemPicture.Location = New System.Drawing.Point(312, 8)
        Me.StrutSystemPicture.Name = "StrutSystemPicture"
        Me.StrutSystemPicture.OcxState = CType(resources.GetObject("StrutSystemPicture.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StrutSystemPicture.Size = New System.Drawing.Size(200, 200)
        Me.StrutSystemPicture.TabIndex = 33
        '
        'StrutSystemPage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.StrutSystemPicture)
        Me.Controls.Add(Me.SettingOut4Edit)
        Me.Controls.Add(Me.StrutSystemTypeList)
        Me.Controls.Add(Me.CladdingRestraintList)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Name = "StrutSystemPage"
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CladdingRestraintList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StrutSystemTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StrutSystemPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
