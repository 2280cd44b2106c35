Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary

''' <summary>
''' Formed end page of a TrimmerConnectionBaseCleat rule. A base cleat joins no secondary member,
''' so the lists only show the rule's formed end keys and stay disabled.
''' </summary>
Public Class AutoFormBaseCleatPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' Set by CurrentRule. UpdateDisplay reads the formed end keys and the joint from it.
    ''' </summary>
    Private m_ThisRule As TrimmerConnectionBaseCleat

    Friend WithEvents AutoformDirList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents BoltArrangementList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TypePBoltDiaList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TypePBoltCenList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents TypeWNoOfBoltsList As AxASTCONTROLSLib.AxAstComboTableControl
    Friend WithEvents SetoutBitMap As AxASTCONTROLSLib.AxAstControls

    ''' <summary>
    ''' The controls are built in code inside one SuspendLayout/ResumeLayout pair, so the layout
    ''' runs once after all of them are added.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.SuspendLayout()
        ' The lists share the left column at x 12. Tops 12, 38, 64, 91 and 117 leave about 6 px
        ' between the 20 px high boxes, and the bitmap sits to their right at x 290.
        AutoformDirList = AddList("AutoformDirList", 12)
        BoltArrangementList = AddList("BoltArrangementList", 38)
        TypePBoltDiaList = AddList("TypePBoltDiaList", 64)
        TypePBoltCenList = AddList("TypePBoltCenList", 91)
        TypeWNoOfBoltsList = AddList("TypeWNoOfBoltsList", 117)
        SetoutBitMap = New AxASTCONTROLSLib.AxAstControls
        SetoutBitMap.Location = New System.Drawing.Point(290, 6)
        SetoutBitMap.Size = New System.Drawing.Size(215, 211)
        Me.Controls.Add(SetoutBitMap)
        Me.ClientSize = New System.Drawing.Size(517, 229)
        Me.Name = "AutoFormBaseCleatPage"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Gives each list the same width and height, adds it to Controls and returns it, so the caller
    ''' can store it in its WithEvents field.
    ''' </summary>
    Private Function AddList(ByVal Name As String, ByVal Top As Integer) As AxASTCONTROLSLib.AxAstComboTableControl
        Dim List As New AxASTCONTROLSLib.AxAstComboTableControl
        List.Name = Name
        List.Location = New System.Drawing.Point(12, Top)
        List.Size = New System.Drawing.Size(255, 20)
        Me.Controls.Add(List)
        Return List
    End Function

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = Value
            ' Nothing leaves the lists showing the previous rule's keys.
            If m_ThisRule Is Nothing Then Return
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        ' LoadData goes through the IJoint and IRule interfaces and refreshes the rule before its
        ' keys are read.
        CType(m_ThisRule.Joint, IJoint).LoadData(CType(m_ThisRule, IRule))
        AutoformDirList.stringKey = m_ThisRule.AutoFormDirection
        BoltArrangementList.stringKey = m_ThisRule.BoltArrangement
        TypePBoltDiaList.stringKey = m_ThisRule.TypePBoltDiameter
        TypePBoltCenList.stringKey = m_ThisRule.TypePBoltCentres
        TypeWNoOfBoltsList.stringKey = m_ThisRule.TypeWNumberOfBolts

        ' This runs on every refresh, so the lists are disabled again each time a rule is shown.
        AutoformDirList.Enabled = False
        BoltArrangementList.Enabled = False
        TypePBoltDiaList.Enabled = False
        TypePBoltCenList.Enabled = False
        TypeWNoOfBoltsList.Enabled = False
    End Sub

End Class
