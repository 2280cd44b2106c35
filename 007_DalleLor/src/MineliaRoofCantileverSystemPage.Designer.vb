Partial Public Class MineliaRoofCantileverSystemPage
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

    Friend WithEvents CantileverTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CantileverRestraintOffsetEdit As AxASTCONTROLSLib.AxAstUnitControl
    Friend WithEvents CantileverRestraintSystemTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents CantileverSystemPicture As AxASTCONTROLSLib.AxAstControls

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MineliaRoofCantileverSystemPage))
        Me.CantileverTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.CantileverRestraintOffsetEdit = New AxASTCONTROLSLib.AxAstUnitControl
        Me.CantileverRestraintSystemTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.CantileverSystemPicture = New AxASTCONTROLSLib.AxAstControls
        CType(Me.CantileverTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CantileverRestraintOffsetEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CantileverRestraintSystemTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CantileverSystemPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CantileverTypeList
        '
        Me.CantileverTypeList.Location = New System.Drawing.Point(8, 8)
        Me.CantileverTypeList.Name = "CantileverTypeList"
        Me.CantileverTypeList.OcxState = CType(resources.GetObject("CantileverTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CantileverTypeList.Size = New System.Drawing.Size(295, 21)
        Me.CantileverTypeList.TabIndex = 41
        '
        'CantileverRestraintOffsetEdit
        '
        Me.CantileverRestraintOffsetEdit.Location = New System.Drawing.Point(8, 32)
        Me.CantileverRestraintOffsetEdit.Name = "CantileverRestraintOffsetEdit"
        Me.CantileverRestraintOffsetEdit.OcxState = CType(resources.GetObject("CantileverRestraintOffsetEdit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CantileverRestraintOffsetEdit.Size = New System.Drawing.Size(275, 21)
        Me.CantileverRestraintOffsetEdit.TabIndex = 42
        '
        'CantileverRestraintSystemTypeList
        '
        Me.CantileverRestraintSystemTypeList.Location = New System.Drawing.Point(8, 56)
        Me.CantileverRestraintSystemTypeList.Name = "CantileverRestraintSystemTypeList"
        Me.CantileverRestraintSystemTypeList.OcxState = CType(resources.GetObject("CantileverRestraintSystemTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CantileverRestraintSystemTypeList.Size = New System.Drawing.Size(295, 21)
        Me.CantileverRestraintSystemTypeList.TabIndex = 43
        '
        'CantileverSystemPicture
        '
        Me.CantileverSystemPicture.Location = New System.Drawing.Point(312, 8)
        Me.CantileverSystemPicture.Name = "CantileverSystemPicture"
        Me.CantileverSystemPicture.OcxState = CType(resources.GetObject("CantileverSystemPicture.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CantileverSystemPicture.Size = New System.Drawing.Size(200, 200)
        Me.CantileverSystemPicture.TabIndex = 44
        '
        'MineliaRoofCantileverSystemPage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.CantileverSystemPicture)
        Me.Controls.Add(Me.CantileverRestraintSystemTypeList)
        Me.Controls.Add(Me.CantileverRestraintOffsetEdit)
        Me.Controls.Add(Me.CantileverTypeList)
        Me.Name = "MineliaRoofCantileverSystemPage"
        CType(Me.CantileverTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CantileverRestraintOffsetEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CantileverRestraintSystemTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CantileverSystemPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
