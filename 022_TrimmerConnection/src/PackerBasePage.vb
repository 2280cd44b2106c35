' Binds four plate-dimension inputs on a property page to a trimmer connection rule. Assigning
' CurrentRule stores the rule and calls UpdateDisplay, which reloads the rule from its joint,
' copies its four values into the text boxes and enables the boxes only when PackPlateTabExist is
' true. Each ValueChanged handler writes its box back to the rule, saves the rule to the joint and
' rebuilds the driven construction, and shows any exception next to the edited box.
Option Strict Off
Imports AstSTEELAUTOMATIONLib
Public Class PackerBasePage
    Inherits ASBaseLibrary.ASPropertyPageBase
    ''' <summary>
    ''' True only while UpdateDisplay runs; the Finally block resets it even when loading or display
    ''' fails.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    ''' <summary>
    ''' With Option Strict Off, the ASRuleBase given to the CurrentRule setter is converted to this
    ''' type at runtime, so a rule of another type raises an invalid-cast error when assigned.
    ''' </summary>
    Private m_ThisRule As TrimmerConnectionBaseCleat
    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            CurrentRule = m_ThisRule
        End Get
        Set(ByVal RHS As ASBaseLibrary.ASRuleBase)
            m_ThisRule = RHS
            ' A Nothing rule clears the field but leaves the controls showing the previous rule's
            ' values, since UpdateDisplay would dereference it.
            If m_ThisRule Is Nothing Then
                Exit Property
            End If
            UpdateDisplay()
        End Set
    End Property

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Loads the joint's stored data into the rule before the reads below, so the boxes show
        ' saved values; with no Catch, a failure here reaches the caller.
        m_ThisRule.Joint.LoadData(m_ThisRule)
        'Update the display with values from the rule
        ThickHplateText.DoubleValue = m_ThisRule.HPlateThickness
        WidthHplateText.DoubleValue = m_ThisRule.HPlateWidth
        EndDistHplateText.DoubleValue = m_ThisRule.HPlateEndDistance
        HoleDiaHplateText.DoubleValue = m_ThisRule.HPlateHoleDia

        ' The four boxes are enabled or disabled together, depending only on this flag.
        If (m_ThisRule.PackPlateTabExist) Then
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

    Private Sub ThickHplateText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThickHplateText.ValueChanged
        Try
            ' If the rule rejects the value, SaveData and UpdateDrivenConstruction are skipped,
            ' the joint keeps its previous data, and the message appears beside this box.
            m_ThisRule.HPlateThickness = ThickHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(ThickHplateText, "")
        Catch ex As System.Exception
            InvalidInputIndicator.SetError(ThickHplateText, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same set, save and rebuild order as the thickness handler, as do the two
    ''' handlers below.
    ''' </summary>
    Private Sub WidthHplateText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthHplateText.ValueChanged
        Try
            m_ThisRule.HPlateWidth = WidthHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(WidthHplateText, "")
        Catch ex As System.Exception
            InvalidInputIndicator.SetError(WidthHplateText, ex.Message)
        End Try
    End Sub

    Private Sub EndDistHplateText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndDistHplateText.ValueChanged
        Try
            m_ThisRule.HPlateEndDistance = EndDistHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(EndDistHplateText, "")
        Catch ex As System.Exception
            InvalidInputIndicator.SetError(EndDistHplateText, ex.Message)
        End Try
    End Sub

    Private Sub HoleDiaHplateText_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoleDiaHplateText.ValueChanged
        Try
            m_ThisRule.HPlateHoleDia = HoleDiaHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            InvalidInputIndicator.SetError(HoleDiaHplateText, "")
        Catch ex As System.Exception
            InvalidInputIndicator.SetError(HoleDiaHplateText, ex.Message)
        End Try
    End Sub
End Class
