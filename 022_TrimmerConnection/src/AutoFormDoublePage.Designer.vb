<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoFormDoublePage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoFormDoublePage))
        Me.TypeWNoOfBoltsDList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.TypePBoltCenDList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.TypePBoltDiaDList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.BoltArrangementDList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.AutoformDirDList = New AxASTCONTROLSLib.AxAstComboTableControl()
        Me.SetoutBitMap = New AxASTCONTROLSLib.AxAstControls()
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypeWNoOfBoltsDList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypePBoltCenDList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypePBoltDiaDList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoltArrangementDList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutoformDirDList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TypeWNoOfBoltsDList
        '
        Me.TypeWNoOfBoltsDList.Location = New System.Drawing.Point(12, 117)
        Me.TypeWNoOfBoltsDList.Name = "TypeWNoOfBoltsDList"
        Me.TypeWNoOfBoltsDList.OcxState = CType(resources.GetObject("TypeWNoOfBoltsDList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypeWNoOfBoltsDList.Size = New System.Drawing.Size(252, 20)
        Me.TypeWNoOfBoltsDList.TabIndex = 30
        '
        'TypePBoltCenDList
        '
        Me.TypePBoltCenDList.Location = New System.Drawing.Point(12, 91)
        Me.TypePBoltCenDList.Name = "TypePBoltCenDList"
        Me.TypePBoltCenDList.OcxState = CType(resources.GetObject("TypePBoltCenDList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypePBoltCenDList.Size = New System.Drawing.Size(252, 20)
        Me.TypePBoltCenDList.TabIndex = 29
        '
        'TypePBoltDiaDList
        '
        Me.TypePBoltDiaDList.Location = New System.Drawing.Point(12, 64)
        Me.TypePBoltDiaDList.Name = "TypePBoltDiaDList"
        Me.TypePBoltDiaDList.OcxState = CType(resources.GetObject("TypePBoltDiaDList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TypePBoltDiaDList.Size = New System.Drawing.Size(252, 20)
        Me.TypePBoltDiaDList.TabIndex = 28
        '
        'BoltArrangementDList
        '
        Me.BoltArrangementDList.Location = New System.Drawing.Point(12, 38)
        Me.BoltArrangementDList.Name = "BoltArrangementDList"
        Me.BoltArrangementDList.OcxState = CType(resources.GetObject("BoltArrangementDList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BoltArrangementDList.Size = New System.Drawing.Size(252, 20)
        Me.BoltArrangementDList.TabIndex = 27
        '
        'AutoformDirDList
        '
        Me.AutoformDirDList.Location = New System.Drawing.Point(12, 12)
        Me.AutoformDirDList.Name = "AutoformDirDList"
        Me.AutoformDirDList.OcxState = CType(resources.GetObject("AutoformDirDList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AutoformDirDList.Size = New System.Drawing.Size(252, 20)
        Me.AutoformDirDList.TabIndex = 26
        '
        'SetoutBitMap
        '
        Me.SetoutBitMap.Location = New System.Drawing.Point(290, 9)
        Me.SetoutBitMap.Name = "SetoutBitMap"
        Me.SetoutBitMap.OcxState = CType(resources.GetObject("SetoutBitMap.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SetoutBitMap.Size = New System.Drawing.Size(215, 211)
        Me.SetoutBitMap.TabIndex = 31
        '
        'AutoFormDoublePage
        '
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Controls.Add(Me.SetoutBitMap)
        Me.Controls.Add(Me.TypeWNoOfBoltsDList)
        Me.Controls.Add(Me.TypePBoltCenDList)
        Me.Controls.Add(Me.TypePBoltDiaDList)
        Me.Controls.Add(Me.BoltArrangementDList)
        Me.Controls.Add(Me.AutoformDirDList)
        Me.Name = "AutoFormDoublePage"
        CType(Me.InvalidInputIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypeWNoOfBoltsDList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypePBoltCenDList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypePBoltDiaDList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoltArrangementDList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutoformDirDList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SetoutBitMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TypeWNoOfBoltsDList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TypePBoltCenDList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TypePBoltDiaDList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents BoltArrangementDList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents AutoformDirDList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SetoutBitMap As AxASTCONTROLSLib.AxAstControls
End Class
