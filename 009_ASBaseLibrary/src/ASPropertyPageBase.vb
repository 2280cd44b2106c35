''' <summary>
''' A property page of a rule. The host shows it as a child window of its property sheet, so it is
''' created without a frame and not as a top-level window.
''' </summary>
Public Class ASPropertyPageBase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The rule whose values the page shows; pages that keep a typed rule of their own store it there.
    ''' </summary>
    Protected m_CurrentRule As ASRuleBase

    ''' <summary>
    ''' Shows the message of a rejected value next to its control. It exists before the derived
    ''' page's InitializeComponent runs, which initialises it with the other components.
    ''' </summary>
    Protected InvalidInputIndicator As System.Windows.Forms.ErrorProvider

    Public Sub New()
        MyBase.New()
        InvalidInputIndicator = New System.Windows.Forms.ErrorProvider
        TopLevel = False
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    End Sub

    ''' <summary>
    ''' Set by the rule when it hands the page to the host; pages override it to fill their controls.
    ''' </summary>
    Public Overridable Property CurrentRule() As ASRuleBase
        Get
            Return m_CurrentRule
        End Get
        Set(ByVal Value As ASRuleBase)
            m_CurrentRule = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows the rule's current values again; called for every page after each CreateObjects.
    ''' </summary>
    Public Overridable Sub UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Sets the resource ids of the page's texts and pictures; called once the rule is set.
    ''' </summary>
    Public Overridable Sub SetControlResourceStrings()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not InvalidInputIndicator Is Nothing Then
            InvalidInputIndicator.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
