Imports VB = Microsoft.VisualBasic

Imports System.Math

''' <summary>
''' Property page showing the fixing method, handing and offset of a ZenreNiaVCRatColumn rule, saving
''' each change back to its joint and rebuilding.
''' </summary>
Public Class ZenreNiaVCRatColumnFixingMethodPage
    Inherits ASBaseLibrary.ASPropertyPageBase

#Region "Windows Form Designer generated code"

    'This call is required by the Windows Form Designer.
    Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' True while UpdateDisplay writes the controls, so the change handlers ignore the events those
    ''' writes raise.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    Private m_ThisRule As ZenreNiaVCRatColumn

#End Region

#Region "Proeprties"

    Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            'Hand out a reference to the current m_ThisRule object so that it can be modified externally

            Return m_ThisRule
        End Get
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            'Receive a reference to the current m_ThisRule object from which to get data

            m_ThisRule = DirectCast(Value, ZenreNiaVCRatColumn)

            ' DirectCast of Nothing gives Nothing; the display is then left as it was.
            If m_ThisRule Is Nothing Then
                'This is an error
                Exit Property
            End If

            'set the display
            UpdateDisplay()
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Change the display according to what is currently selected
    ''' </summary>
    ''' <remarks></remarks>
    Overrides Sub UpdateDisplay()

        'Note that this flag is necessary, otherwise responding to changes in the display
        'causes an update, resulting in a recursive mess

        m_IsInitialising = True
        Try

        'Ensure that the connected steelwork supports the properties collected on this form.

        'It is necessary to ensure that m_ThisRule is still connected to the selected
        'structural member. As a general rule, a Rule should be directly connected to
        'something.

        'Otherwise, how do you know the extent of the part?

        'Set the information about the connected parts
        'set this in case the parts connected have been recreated
        m_ThisRule.Joint.LoadData(m_ThisRule)

        ' Writing these values can fire the change handlers below; m_IsInitialising keeps them
        ' from saving.
        FixingMethodList.stringKey = m_ThisRule.VCRatColumnFixingMethod
        ChangeHandingCheck.Value = m_ThisRule.VCRatColumnChangeHanding
        OffsetEdit.DoubleValue = m_ThisRule.VCRatColumnOffset

        ' Handing cannot be changed when a top hat is used.
        If m_ThisRule.UseTopHat Then
            ChangeHandingCheck.Enabled = False
        Else
            ChangeHandingCheck.Enabled = True
        End If

        ' The fixing method is fixed for a top hat or the narrow fixing face.
        If m_ThisRule.UseTopHat OrElse m_ThisRule.VCRatColumnFixingFace = "Narrow" Then
            FixingMethodList.Enabled = False
        Else
            FixingMethodList.Enabled = True
        End If

        ' The offset applies only to a fin plate or a top hat.
        If m_ThisRule.VCRatColumnFixingMethodDummy = "FinPlate" OrElse m_ThisRule.UseTopHat Then
            OffsetEdit.Enabled = True
        Else
            OffsetEdit.Enabled = False
        End If

        'We have finished updating the display
        Finally
            m_IsInitialising = False
        End Try
    End Sub

    Private Sub FixingMethodList_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixingMethodList.SelChange

        'Ignore this is we are initialising
        If m_IsInitialising Then Exit Sub

        ' An unchanged value skips the save and the rebuild.
        If m_ThisRule.VCRatColumnFixingMethod = FixingMethodList.stringKey Then Exit Sub

        'Update the object
        m_ThisRule.VCRatColumnFixingMethod = FixingMethodList.stringKey

        'Save the data
        m_ThisRule.Joint.SaveData(m_ThisRule)

        ' Saved first so the rebuild uses the new value; the display is then refreshed because the
        ' enabled fields depend on it.
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'And update the display
        UpdateDisplay()
    End Sub
  Private Sub ChangeHandingCheck_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeHandingCheck.ClickEvent

        'Ignore this is we are initialising
        If m_IsInitialising Then Exit Sub

        ' An unchanged value skips the save and the rebuild.
        If m_ThisRule.VCRatColumnChangeHanding = ChangeHandingCheck.Value Then Exit Sub

        'Update the object
        m_ThisRule.VCRatColumnChangeHanding = ChangeHandingCheck.Value

        'Save the data
        m_ThisRule.Joint.SaveData(m_ThisRule)

        m_ThisRule.Joint.UpdateDrivenConstruction()

        'And update the display
        UpdateDisplay()
    End Sub
    Private Sub OffsetEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OffsetEdit.ValueChanged

        'Ignore this is we are initialising
        If m_IsInitialising Then Exit Sub

        ' An exact Double comparison; any difference at all triggers a save and rebuild.
        If m_ThisRule.VCRatColumnOffset = OffsetEdit.DoubleValue Then Exit Sub

        'Update the object
        m_ThisRule.VCRatColumnOffset = OffsetEdit.DoubleValue

        'Save the data
        m_ThisRule.Joint.SaveData(m_ThisRule)

        'During Handover, only this part will be reflected in the assembly
        'so, update this part geometry
        m_ThisRule.Joint.UpdateDrivenConstruction()

        'And update the display
        UpdateDisplay()

    End Sub
#End Region

End Class
