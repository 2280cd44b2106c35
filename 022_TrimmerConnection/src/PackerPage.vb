' Shows and edits the four pack-plate dimensions of a TrimmerConnection rule on a property page.
' Assigning CurrentRule casts and stores the rule, then calls UpdateDisplay. UpdateDisplay reloads
' the rule from its joint and copies thickness, width, end distance and hole diameter into the
' text boxes. Each box's ValueChanged handler writes its value back to the rule, saves the rule to
' the joint and rebuilds the driven construction. Any error is shown beside that box.
Option Strict On
Option Explicit On 

Imports ASBaseLibrary

Public Class PackerPage
    Inherits ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay is copying values into the controls; the Finally block resets
    ''' it even if loading throws.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As TrimmerConnection

    Public Sub New()
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Overrides Property CurrentRule() As ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASRuleBase)
            ' A rule that is not a TrimmerConnection makes this cast throw; assigning Nothing
            ' stores it and leaves the display as it was.
            m_ThisRule = CType(Value, TrimmerConnection)
            If m_ThisRule Is Nothing Then Exit Property

            UpdateDisplay()
        End Set
    End Property
    Public Overrides Sub UpdateDisplay()

        m_IsInitialising = True
        Try

        'Update the joint in case it is modified while the dialog box is active
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ThickHplateText.DoubleValue = m_ThisRule.HPlateThickness
        WidthHplateText.DoubleValue = m_ThisRule.HPlateWidth
        EndDistHplateText.DoubleValue = m_ThisRule.HPlateEndDistance
        HoleDiaHplateText.DoubleValue = m_ThisRule.HPlateHoleDia
        ' The four boxes are editable only when the rule reports a pack plate tab; otherwise they
        ' still show the stored values but are disabled.
        If m_ThisRule.PackPlateTabExist = True Then
            ThickHplateText.Enabled = True
            WidthHplateText.Enabled = True
            EndDistHplateText.Enabled = True
            HoleDiaHplateText.Enabled = True
        Else
            ThickHplateText.Enabled = False
            WidthHplateText.Enabled = False
            EndDistHplateText.Enabled = False
            HoleDiaHplateText.Enabled = False
        End If

        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub ThickHplateText_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ThickHplateText.ValueChanged
        Try
            ' The rule is changed before saving, so if SaveData or UpdateDrivenConstruction
            ' throws, the rule keeps the new value while the error is shown beside the box.
            m_ThisRule.HPlateThickness = ThickHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            ' An empty string clears any earlier error marker for this box.
            InvalidInputIndicator.SetError(ThickHplateText, "")
        Catch Exc As Exception
            InvalidInputIndicator.SetError(ThickHplateText, Exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same order as the thickness handler: set the value, save it, rebuild, then report
    ''' any error.
    ''' </summary>
    Private Sub WidthHplateText_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WidthHplateText.ValueChanged
        Try
            m_ThisRule.HPlateWidth = WidthHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(WidthHplateText, "")
        Catch Exc As Exception
            InvalidInputIndicator.SetError(WidthHplateText, Exc.Message)
        End Try
    End Sub
    Private Sub EndDistHplateText_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EndDistHplateText.ValueChanged
        Try
            m_ThisRule.HPlateEndDistance = EndDistHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(EndDistHplateText, "")
        Catch Exc As Exception
            InvalidInputIndicator.SetError(EndDistHplateText, Exc.Message)
        End Try
    End Sub
    Private Sub HoleDiaHplateText_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HoleDiaHplateText.ValueChanged
        Try
            m_ThisRule.HPlateHoleDia = HoleDiaHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(HoleDiaHplateText, "")
        Catch Exc As Exception
            InvalidInputIndicator.SetError(HoleDiaHplateText, Exc.Message)
        End Try
    End Sub
End Class
