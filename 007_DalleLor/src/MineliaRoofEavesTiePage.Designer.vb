Partial Public Class MineliaRoofEavesTiePage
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

    Friend WithEvents EavesTiePositionList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents EavesTieTypeList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents EavesTiePicture As AxASTCONTROLSLib.AxAstControls

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MineliaRoofEavesTiePage))
        Me.EavesTiePositionList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.EavesTieTypeList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.EavesTiePicture = New AxASTCONTROLSLib.AxAstControls
        CType(Me.EavesTiePositionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesTieTypeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EavesTiePicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EavesTiePositionList
        '
        Me.EavesTiePositionList.Location = New System.Drawing.Point(8, 8)
        Me.EavesTiePositionList.Name = "EavesTiePositionList"
        Me.EavesTiePositionList.OcxState = CType(resources.GetObject("EavesTiePositionList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesTiePositionList.Size = New System.Drawing.Size(295, 21)
        Me.EavesTiePositionList.TabIndex = 21
        '
        'EavesTieTypeList
        '
        Me.EavesTieTypeList.Location = New System.Drawing.Point(8, 32)
        Me.EavesTieTypeList.Name = "EavesTieTypeList"
        Me.EavesTieTypeList.OcxState = CType(resources.GetObject("EavesTieTypeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesTieTypeList.Size = New System.Drawing.Size(295, 21)
        Me.EavesTieTypeList.TabIndex = 22
        '
        'EavesTiePicture
        '
        Me.EavesTiePicture.Location = New System.Drawing.Point(312, 8)
        Me.EavesTiePicture.Name = "EavesTiePicture"
        Me.EavesTiePicture.OcxState = CType(resources.GetObject("EavesTiePicture.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EavesTiePicture.Size = New System.Drawing.Size(200, 200)
        Me.EavesTiePicture.TabIndex = 23
        '
        'MineliaRoofEavesTiePage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.EavesTiePicture)
        Me.Controls.Add(Me.EavesTieTypeList)
        Me.Controls.Add(Me.EavesTiePositionList)
        Me.Name = "MineliaRoofEavesTiePage"
        CType(Me.EavesTiePositionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesTieTypeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EavesTiePicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
