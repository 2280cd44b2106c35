<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoFormPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoFormPage))
        Me.AutoformDirList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.BoltArrangementList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.TypePBoltDiaList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.TypePBoltCenList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.TypeWNoOfBoltsList = New AxASTCONTROLSLib.AxAstComboTableControl
        Me.SetoutBitMap = New AxASTCONTROLSLib.AxAstControls
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutoformDirList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltArrangementList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypePBoltDiaList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypePBoltCenList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypeWNoOfBoltsList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AutoformDirList
        '
        Me.AutoformDirList.Location = New System.Drawing.Point(12, 12)
        Me.AutoformDirList.Name = "AutoformDirList"
        Me.AutoformDirList.OcxState = CType(resources.GetObject("AutoformDirList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AutoformDirList.Size = New System.Drawing.Size(255, 20)
        Me.AutoformDirList.TabIndex = 21
        '
        'BoltArrangementList
        '
        Me.BoltArrangementList.Location = New System.Drawing.Point(12, 38)
        Me.BoltArrangementList.Name = "BoltArrangementList"
        Me.BoltArrangementList.OcxState = CType(resources.GetObject("BoltArrangementList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltArrangementList.Size = New System.Drawing.Size(255, 20)
        Me.BoltArrangementList.TabIndex = 22
        '
        'TypePBoltDiaList
        '
        Me.TypePBoltDiaList.Location = New System.Drawing.Point(12, 64)
        Me.TypePBoltDiaList.Name = "TypePBoltDiaList"
        Me.TypePBoltDiaList.OcxState = CType(resources.GetObject("TypePBoltDiaList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypePBoltDiaList.Size = New System.Drawing.Size(255, 20)
        Me.TypePBoltDiaList.TabIndex = 23
        '
        'TypePBoltCenList
        '
        Me.TypePBoltCenList.Location = New System.Drawing.Point(12, 91)
        Me.TypePBoltCenList.Name = "TypePBoltCenList"
        Me.TypePBoltCenList.OcxState = CType(resources.GetObject("TypePBoltCenList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypePBoltCenList.Size = New System.Drawing.Size(255, 20)
        Me.TypePBoltCenList.TabIndex = 24
        '
        'TypeWNoOfBoltsList
        '
        Me.TypeWNoOfBoltsList.Location = New System.Drawing.Point(12, 117)
        Me.TypeWNoOfBoltsList.Name = "TypeWNoOfBoltsList"
        Me.TypeWNoOfBoltsList.OcxState = CType(resources.GetObject("TypeWNoOfBoltsList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypeWNoOfBoltsList.Size = New System.Drawing.Size(255, 20)
        Me.TypeWNoOfBoltsList.TabIndex = 25
        '
        'SetoutBitMap
        '
        Me.SetoutBitMap.Location = New System.Drawing.Point(290, 6)
        Me.SetoutBitMap.Name = "SetoutBitMap"
        Me.SetoutBitMap.OcxState = CType(resources.GetObject("SetoutBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SetoutBitMap.Size = New System.Drawing.Size(215, 211)
        Me.SetoutBitMap.TabIndex = 26
        '
        'AutoFormPage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.SetoutBitMap)
        Me.Controls.Add(Me.TypeWNoOfBoltsList)
        Me.Controls.Add(Me.TypePBoltCenList)
        Me.Controls.Add(Me.TypePBoltDiaList)
        Me.Controls.Add(Me.BoltArrangementList)
        Me.Controls.Add(Me.AutoformDirList)
        Me.Name = "AutoFormPage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutoformDirList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltArrangementList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypePBoltDiaList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypePBoltCenList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypeWNoOfBoltsList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AutoformDirList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents BoltArrangementList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TypePBoltDiaList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TypePBoltCenList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TypeWNoOfBoltsList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SetoutBitMap As AxASTCONTROLSLib.AxAstControls
End Class
