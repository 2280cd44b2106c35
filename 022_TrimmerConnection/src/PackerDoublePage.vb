' Shows a TrimmerConnectionDouble rule's packing-plate values in four numeric boxes and writes
' edits back to it. Assigning CurrentRule stores the rule and calls UpdateDisplay, which reloads
' the rule from its joint, fills the boxes and enables them only when PackPlateTabExist is true.
' Each box's change handler sets one rule property, saves the rule to the joint and rebuilds
' driven construction. Any failure is shown beside that box instead of being raised.
Imports System.Math
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports Microsoft.VisualBasic.DateAndTime
Public Class PackerDoublePage
    Inherits ASBaseLibrary.ASPropertyPageBase

#Region "Property Page Implementation"

#Region "Page Type Data"

    ''' <summary>
    ''' Raised for the whole of UpdateDisplay and cleared in its Finally block, even when loading
    ''' throws.
    ''' </summary>
    Dim m_IsInitialising As Boolean = False

#End Region

    ''' <summary>
    ''' Stays Nothing until CurrentRule is assigned; the change handlers use it without checking.
    ''' </summary>
    Dim m_ThisRule As TrimmerConnectionDouble

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = Value
            ' Assigning Nothing stores it but skips the refresh, so the boxes keep their previous
            ' values.
            If m_ThisRule Is Nothing Then Return

            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' Loads the joint's stored data into the rule first, so the boxes show the saved values
        ' rather than stale ones.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ThickHplateText.DoubleValue = m_ThisRule.HPlateThickness
        WidthHplateText.DoubleValue = m_ThisRule.HPlateWidth
        EndDistHplateText.DoubleValue = m_ThisRule.HPlateEndDistance
        HoleDiaHplateText.DoubleValue = m_ThisRule.HPlateHoleDia

        ' The boxes are filled even when the tab is absent; only editing is blocked.
        If m_ThisRule.PackPlateTabExist Then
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
            ' The reset runs even on failure, but an exception from LoadData still reaches the
            ' caller.
            m_IsInitialising = False
        End Try
    End Sub


    Private Sub ThickHplateText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThickHplateText.ValueChanged
        Try
            Me.m_ThisRule.HPlateThickness = ThickHplateText.DoubleValue
            ' Saving happens only after the setter accepts the value; if any step throws, the
            ' message is attached to this box.
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            ' Passing an empty message clears an error left by an earlier failed edit.
            Me.InvalidInputIndicator.SetError(ThickHplateText, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(ThickHplateText, ex.Message)
        End Try
    End Sub

    Private Sub WidthHplateText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WidthHplateText.ValueChanged
        Try
            Me.m_ThisRule.HPlateWidth = WidthHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(WidthHplateText, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(WidthHplateText, ex.Message)
        End Try
    End Sub

    Private Sub EndDistHplateText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndDistHplateText.ValueChanged
        Try
            Me.m_ThisRule.HPlateEndDistance = EndDistHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(EndDistHplateText, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(EndDistHplateText, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same set, save and rebuild sequence as the other three handlers, applied to the
    ''' hole diameter.
    ''' </summary>
    Private Sub HoleDiaHplateText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoleDiaHplateText.ValueChanged
        Try
            Me.m_ThisRule.HPlateHoleDia = HoleDiaHplateText.DoubleValue
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()
            Me.InvalidInputIndicator.SetError(HoleDiaHplateText, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(HoleDiaHplateText, ex.Message)
        End Try
    End Sub


#End Region

End Class
