<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraRoofEavesBracePage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UltraRoofEavesBracePage))
        Me.SettingOut4Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut3Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut2Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.SettingOut1Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.TypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.EavesBraceCSKboltCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.Sheet1Bitmap = New AxASTCONTROLSLib.AxAstControls
        Me.EavesTieTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.UnderPurlinCleatGapEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.EavesTieTypeTopList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.StiffenerCleatCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        Me.SettingOut5Edit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.ShopAssemblyForUnderPurlinCheck = New AxASTCONTROLSLib.AxAstCheckBoxControl
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesBraceCSKboltCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesTieTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UnderPurlinCleatGapEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesTieTypeTopList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StiffenerCleatCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingOut5Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ShopAssemblyForUnderPurlinCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SettingOut4Edit
        '
        Me.SettingOut4Edit.Location = New System.Drawing.Point(12, 84)
        Me.SettingOut4Edit.Name = "SettingOut4Edit"
        Me.SettingOut4Edit.OcxState = CType(resources.GetObject("SettingOut4Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut4Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut4Edit.TabIndex = 4
        '
        'SettingOut3Edit
        '
        Me.SettingOut3Edit.Location = New System.Drawing.Point(12, 63)
        Me.SettingOut3Edit.Name = "SettingOut3Edit"
        Me.SettingOut3Edit.OcxState = CType(resources.GetObject("SettingOut3Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut3Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut3Edit.TabIndex = 3
        '
        'SettingOut2Edit
        '
        Me.SettingOut2Edit.Location = New System.Drawing.Point(12, 42)
        Me.SettingOut2Edit.Name = "SettingOut2Edit"
        Me.SettingOut2Edit.OcxState = CType(resources.GetObject("SettingOut2Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut2Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut2Edit.TabIndex = 2
        '
        'SettingOut1Edit
        '
        Me.SettingOut1Edit.Location = New System.Drawing.Point(12, 21)
        Me.SettingOut1Edit.Name = "SettingOut1Edit"
        Me.SettingOut1Edit.OcxState = CType(resources.GetObject("SettingOut1Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut1Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut1Edit.TabIndex = 1
        '
        'TypeList
        '
        Me.TypeList.Location = New System.Drawing.Point(12, 0)
        Me.TypeList.Name = "TypeList"
        Me.TypeList.OcxState = CType(resources.GetObject("TypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypeList.Size = New System.Drawing.Size(295, 21)
        Me.TypeList.TabIndex = 0
        '
        'EavesBraceCSKboltCheck
        '
        Me.EavesBraceCSKboltCheck.Location = New System.Drawing.Point(12, 123)
        Me.EavesBraceCSKboltCheck.Name = "EavesBraceCSKboltCheck"
        Me.EavesBraceCSKboltCheck.OcxState = CType(resources.GetObject("EavesBraceCSKboltCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesBraceCSKboltCheck.Size = New System.Drawing.Size(183, 24)
        Me.EavesBraceCSKboltCheck.TabIndex = 6
        '
        'Sheet1Bitmap
        '
        Me.Sheet1Bitmap.Location = New System.Drawing.Point(312, 6)
        Me.Sheet1Bitmap.Name = "Sheet1Bitmap"
        Me.Sheet1Bitmap.OcxState = CType(resources.GetObject("Sheet1Bitmap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Sheet1Bitmap.Size = New System.Drawing.Size(200, 200)
        Me.Sheet1Bitmap.TabIndex = 11
        '
        'EavesTieTypeList
        '
        Me.EavesTieTypeList.Location = New System.Drawing.Point(12, 165)
        Me.EavesTieTypeList.Name = "EavesTieTypeList"
        Me.EavesTieTypeList.OcxState = CType(resources.GetObject("EavesTieTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesTieTypeList.Size = New System.Drawing.Size(295, 21)
        Me.EavesTieTypeList.TabIndex = 8
        '
        'UnderPurlinCleatGapEdit
        '
        Me.UnderPurlinCleatGapEdit.Location = New System.Drawing.Point(12, 186)
        Me.UnderPurlinCleatGapEdit.Name = "UnderPurlinCleatGapEdit"
        Me.UnderPurlinCleatGapEdit.OcxState = CType(resources.GetObject("UnderPurlinCleatGapEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.UnderPurlinCleatGapEdit.Size = New System.Drawing.Size(275, 21)
        Me.UnderPurlinCleatGapEdit.TabIndex = 9
        '
        'EavesTieTypeTopList
        '
        Me.EavesTieTypeTopList.Location = New System.Drawing.Point(11, 207)
        Me.EavesTieTypeTopList.Name = "EavesTieTypeTopList"
        Me.EavesTieTypeTopList.OcxState = CType(resources.GetObject("EavesTieTypeTopList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesTieTypeTopList.Size = New System.Drawing.Size(295, 21)
        Me.EavesTieTypeTopList.TabIndex = 10
        '
        'StiffenerCleatCheck
        '
        Me.StiffenerCleatCheck.Location = New System.Drawing.Point(11, 141)
        Me.StiffenerCleatCheck.Name = "StiffenerCleatCheck"
        Me.StiffenerCleatCheck.OcxState = CType(resources.GetObject("StiffenerCleatCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StiffenerCleatCheck.Size = New System.Drawing.Size(183, 24)
        Me.StiffenerCleatCheck.TabIndex = 7
        '
        'SettingOut5Edit
        '
        Me.SettingOut5Edit.Location = New System.Drawing.Point(12, 105)
        Me.SettingOut5Edit.Name = "SettingOut5Edit"
        Me.SettingOut5Edit.OcxState = CType(resources.GetObject("SettingOut5Edit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SettingOut5Edit.Size = New System.Drawing.Size(275, 21)
        Me.SettingOut5Edit.TabIndex = 5
        '
        'ShopAssemblyForUnderPurlinCheck
        '
        Me.ShopAssemblyForUnderPurlinCheck.Location = New System.Drawing.Point(312, 204)
        Me.ShopAssemblyForUnderPurlinCheck.Name = "ShopAssemblyForUnderPurlinCheck"
        Me.ShopAssemblyForUnderPurlinCheck.OcxState = CType(resources.GetObject("ShopAssemblyForUnderPurlinCheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ShopAssemblyForUnderPurlinCheck.Size = New System.Drawing.Size(193, 24)
        Me.ShopAssemblyForUnderPurlinCheck.TabIndex = 12
        '
        'UltraRoofEavesBracePage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.ShopAssemblyForUnderPurlinCheck)
        Me.Controls.Add(Me.SettingOut5Edit)
        Me.Controls.Add(Me.StiffenerCleatCheck)
        Me.Controls.Add(Me.EavesTieTypeTopList)
        Me.Controls.Add(Me.UnderPurlinCleatGapEdit)
        Me.Controls.Add(Me.EavesTieTypeList)
        Me.Controls.Add(Me.Sheet1Bitmap)
        Me.Controls.Add(Me.EavesBraceCSKboltCheck)
        Me.Controls.Add(Me.SettingOut4Edit)
        Me.Controls.Add(Me.SettingOut3Edit)
        Me.Controls.Add(Me.SettingOut2Edit)
        Me.Controls.Add(Me.SettingOut1Edit)
        Me.Controls.Add(Me.TypeList)
        Me.Name = "UltraRoofEavesBracePage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut4Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut3Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut2Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut1Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesBraceCSKboltCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sheet1Bitmap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesTieTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UnderPurlinCleatGapEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesTieTypeTopList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StiffenerCleatCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingOut5Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ShopAssemblyForUnderPurlinCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SettingOut4Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut3Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut2Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents SettingOut1Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents TypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents EavesBraceCSKboltCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents Sheet1Bitmap As AxASTCONTROLSLib.AxAstControls
    Friend WithEvents EavesTieTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents UnderPurlinCleatGapEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents EavesTieTypeTopList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents StiffenerCleatCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
    Friend WithEvents SettingOut5Edit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents ShopAssemblyForUnderPurlinCheck As AxASTCONTROLSLib.AxAstCheckBoxControl
End Class
