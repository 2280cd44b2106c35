' Displays the top-fixing values of a side-rail diagonal brace rule on a property page and writes
' user edits back to that rule. Assigning CurrentRule stores the rule and calls UpdateDisplay.
' UpdateDisplay loads the joint's data into the rule, copies the rule items into the controls, and
' enables controls according to the left and right fixing types. Each change handler then writes
' one item back, saves it to the joint and rebuilds the driven construction. The shared
' m_IsInitialising flag stops the handlers from writing back while the display is being filled.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Public Class MineliaSideRailDiagonalBraceTopFixingPage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' While True, every change handler exits at once. It starts True so that control events raised
    ''' during construction are ignored until the first UpdateDisplay has finished.
    ''' </summary>
    Private m_IsInitialising As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return MyBase.CurrentRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            ' A Nothing value is still stored in m_CurrentRule, but the display is left as it was.
            Try
                m_CurrentRule = Value

                If m_CurrentRule Is Nothing Then
                    Exit Property
                End If

                m_IsInitialising = True
                UpdateDisplay()
                m_IsInitialising = False
            Catch ex As System.Exception
                Throw ex
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The flag is set here as well as in the CurrentRule setter, so a direct call also fills the
    ''' controls without triggering any write-back.
    ''' </summary>
    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try

        ' This must run before the reads below, so the Item values come from the joint rather than
        ' from whatever the rule last held.
        m_CurrentRule.Joint.LoadData(m_CurrentRule)

        PlateProjectionEdit.DoubleValue = CDbl(m_CurrentRule.Item("PlateProjectionDBTF").Value)
        PlateWidthEdit.DoubleValue = CDbl(m_CurrentRule.Item("PlateWidthDBTF").Value)
        PlateThicknessEdit.DoubleValue = CDbl(m_CurrentRule.Item("PlateThicknessDBTF").Value)
        WeldThicknessEdit.DoubleValue = CDbl(m_CurrentRule.Item("UpperWeldSizeDBTFP").Value)
        BracketEdgeDistanceTypeList.stringKey = CStr(m_CurrentRule.Item("BracketPositionDBTF").Value)
        BracketEdgeDistanceEdit.DoubleValue = CDbl(m_CurrentRule.Item("BracketPositionDistanceDBTF").Value)

        ' Every control is disabled first, and the two Select Case blocks only re-enable them. The
        ' result is the union of both sides: for example, a left "RigidFixPlate" and a right
        ' "RigidFixCleat" enable all four plate edits and the bracket list. Any other fixing value
        ' leaves its group disabled.
        PlateProjectionEdit.Enabled = False
        PlateWidthEdit.Enabled = False
        PlateThicknessEdit.Enabled = False
        WeldThicknessEdit.Enabled = False
        BracketEdgeDistanceTypeList.Enabled = False
        BracketEdgeDistanceEdit.Enabled = False

        Select Case m_CurrentRule.Item("TopFixingLeft").Value
            Case "RigidFixPlate"
                PlateProjectionEdit.Enabled = True
                PlateWidthEdit.Enabled = True
                PlateThicknessEdit.Enabled = True
                WeldThicknessEdit.Enabled = True
            Case "RigidFixCleat"
                BracketEdgeDistanceTypeList.Enabled = True
                ' The distance can only be edited for the two user-defined positions.
                ' "BracketFlush" and "StandardGaugeLine" keep it disabled.
                If BracketEdgeDistanceTypeList.stringKey = "UserGaugeLine" _
                OrElse BracketEdgeDistanceTypeList.stringKey = "UserEdge" Then
                    BracketEdgeDistanceEdit.Enabled = True
                Else
                    BracketEdgeDistanceEdit.Enabled = False
                End If
        End Select

        Select Case m_CurrentRule.Item("TopFixingRight").Value
            Case "RigidFixPlate"
                PlateProjectionEdit.Enabled = True
                PlateWidthEdit.Enabled = True
                PlateThicknessEdit.Enabled = True
                WeldThicknessEdit.Enabled = True
            Case "RigidFixCleat"
                BracketEdgeDistanceTypeList.Enabled = True
                If BracketEdgeDistanceTypeList.stringKey = "UserGaugeLine" _
                OrElse BracketEdgeDistanceTypeList.stringKey = "UserEdge" Then
                    BracketEdgeDistanceEdit.Enabled = True
                Else
                    BracketEdgeDistanceEdit.Enabled = False
                End If
        End Select

        ' Picks the second picture from the bracket position. A key not listed here leaves the
        ' picture's previous Key in place.
        Select Case BracketEdgeDistanceTypeList.stringKey
            Case "BracketFlush"
                TopFixingBitmap2.Key = 20966
            Case "StandardGaugeLine"
                TopFixingBitmap2.Key = 20967
            Case "UserGaugeLine"
                TopFixingBitmap2.Key = 20969
            Case "UserEdge"
                TopFixingBitmap2.Key = 20968
        End Select

        Finally
            ' Runs in Finally so that a failed read or conversion cannot leave every handler
            ' disabled for good.
            m_IsInitialising = False
        End Try

    End Sub

    ''' <summary>
    ''' Every handler follows the same order: skip while initialising, skip if the value is
    ''' unchanged, write the rule item, SaveData, then UpdateDrivenConstruction, so the rebuild sees
    ''' the saved value.
    ''' </summary>
    Private Sub PlateProjectionEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateProjectionEdit.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If

        ' This equality check stops a redundant save and rebuild when the control reports the
        ' value the rule already holds.
        If PlateProjectionEdit.DoubleValue = m_CurrentRule.Item("PlateProjectionDBTF").Value Then
            Exit Sub
        End If

        m_CurrentRule.Item("PlateProjectionDBTF").Value = PlateProjectionEdit.DoubleValue

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    Private Sub PlateWidthEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateWidthEdit.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If

        If PlateWidthEdit.DoubleValue = m_CurrentRule.Item("PlateWidthDBTF").Value Then
            Exit Sub
        End If

        m_CurrentRule.Item("PlateWidthDBTF").Value = PlateWidthEdit.DoubleValue

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()

    End Sub

    Private Sub PlateThicknessEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlateThicknessEdit.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If

        If PlateThicknessEdit.DoubleValue = m_CurrentRule.Item("PlateThicknessDBTF").Value Then
            Exit Sub
        End If

        m_CurrentRule.Item("PlateThicknessDBTF").Value = PlateThicknessEdit.DoubleValue

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()

    End Sub

    Private Sub WeldThicknessEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WeldThicknessEdit.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If

        If WeldThicknessEdit.DoubleValue = m_CurrentRule.Item("UpperWeldSizeDBTFP").Value Then
            Exit Sub
        End If

        m_CurrentRule.Item("UpperWeldSizeDBTFP").Value = WeldThicknessEdit.DoubleValue

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()

    End Sub


    ''' <summary>
    ''' The list's string key is written to "BracketPositionDBTF", the same item UpdateDisplay uses
    ''' to choose the distance state and the picture.
    ''' </summary>
    Private Sub BracketEdgeDistanceTypeList_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles BracketEdgeDistanceTypeList.SelChange
        If m_IsInitialising = True Then
            Exit Sub
        End If

        If BracketEdgeDistanceTypeList.stringKey = m_CurrentRule.Item("BracketPositionDBTF").Value Then
            Exit Sub
        End If

        m_CurrentRule.Item("BracketPositionDBTF").Value = BracketEdgeDistanceTypeList.stringKey

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()
    End Sub

    ''' <summary>
    ''' Writes "BracketPositionDistanceDBTF". UpdateDisplay only enables this edit for the
    ''' "UserGaugeLine" and "UserEdge" positions.
    ''' </summary>
    Private Sub BracketEdgeDistanceEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BracketEdgeDistanceEdit.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If

        If BracketEdgeDistanceEdit.DoubleValue = m_CurrentRule.Item("BracketPositionDistanceDBTF").Value Then
            Exit Sub
        End If

        m_CurrentRule.Item("BracketPositionDistanceDBTF").Value = BracketEdgeDistanceEdit.DoubleValue

        m_CurrentRule.Joint.SaveData(m_CurrentRule)
        m_CurrentRule.Joint.UpdateDrivenConstruction()

    End Sub

    ''' <summary>
    ''' Only the first picture has a fixed key. The second is chosen in UpdateDisplay from the
    ''' bracket position.
    ''' </summary>
    Public Overrides Sub SetControlResourceStrings()
        TopFixingBitmap1.Key = 20965
    End Sub

End Class
