''' <summary>
''' Binds a TrimmerConnection rule to the controls of a single-cleat property page, in both
''' directions. Setting CurrentRule registers the angle profile classes the cleat picker accepts and
''' then calls UpdateDisplay. UpdateDisplay reloads the rule from its joint, copies each value into
''' its control and enables or disables controls from the rule's flags. Each control handler writes
''' one value back, saves the rule into the joint, rebuilds the driven construction and redisplays.
''' The shared m_IsInitialising flag keeps handlers from acting on changes that UpdateDisplay makes
''' itself.
''' </summary>
Public Class SingleCleatPage
    Inherits ASBaseLibrary.ASPropertyPageBase

    ''' <summary>
    ''' True only while UpdateDisplay fills controls. Filling a control can raise its ClickEvent,
    ''' ValueChanged or ProfileChanged event, and each handler returns early while this is set.
    ''' Without it, that handler would save the rule and rebuild the joint, then call UpdateDisplay
    ''' again from inside itself.
    ''' </summary>
    Dim m_IsInitialising As Boolean = False
    ''' <summary>
    ''' Typed as TrimmerConnection while CurrentRule exposes ASRuleBase, so the setter converts on
    ''' assignment. A rule of any other type fails at that conversion.
    ''' </summary>
    Dim m_ThisRule As TrimmerConnection

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal value As ASBaseLibrary.ASRuleBase)
            m_ThisRule = value
            ' A Nothing rule only clears the reference. It returns before UpdateDisplay, which
            ' dereferences m_ThisRule without checking.
            If m_ThisRule Is Nothing Then
                Exit Property
            End If
            ' Registers the accepted profile classes before UpdateDisplay assigns CurrentClass and
            ' CurrentSection from the rule. The picker is then restricted to this set of angle
            ' classes when the rule's values are shown.
            CleatProfileList.AppendAcceptedClass("Angle_eq BS EN10210-2 1990")
            CleatProfileList.AppendAcceptedClass("Angle_uneq BS EN10210-2 1990")
            CleatProfileList.AppendAcceptedClass("Advance UKA Equal")
            CleatProfileList.AppendAcceptedClass("Advance UKA Unequal")
            CleatProfileList.AppendAcceptedClass("INDIAN IS Equal Angle")
            CleatProfileList.AppendAcceptedClass("INDIAN IS Unequal Angle")
            CleatProfileList.AppendAcceptedClass("INDIAN IS Bulb Angle")
            CleatProfileList.AppendAcceptedClass("Angle_eq nach DIN")
            CleatProfileList.AppendAcceptedClass("WINKEL_eq_KALT nach Voest")
            CleatProfileList.AppendAcceptedClass("Angle_uneq nach DIN")
            CleatProfileList.AppendAcceptedClass("WINKEL_uneq_KALT nach Voest")
            CleatProfileList.AppendAcceptedClass("AS-NZS Angle - CF")
            CleatProfileList.AppendAcceptedClass("AS-NZS Equal Angle")
            CleatProfileList.AppendAcceptedClass("AS-NZS Unequal Angle")
            CleatProfileList.AppendAcceptedClass("ICHA CA")
            CleatProfileList.AppendAcceptedClass("ICHA Rolled L")
            CleatProfileList.AppendAcceptedClass("China Angle eq")
            CleatProfileList.AppendAcceptedClass("China Angle uneq")
            CleatProfileList.AppendAcceptedClass("JIS_Angle_eq")
            CleatProfileList.AppendAcceptedClass("JIS_Angle_uneq")
            CleatProfileList.AppendAcceptedClass("Korea Angles")
            CleatProfileList.AppendAcceptedClass("Korea Unequal Angle")
            CleatProfileList.AppendAcceptedClass("L equal Rom")
            CleatProfileList.AppendAcceptedClass("IMCA Angle Equal")
            CleatProfileList.AppendAcceptedClass("IMCA Angle Unequal")
            CleatProfileList.AppendAcceptedClass("Lnr wg PN")
            CleatProfileList.AppendAcceptedClass("Lr wg PN")
            CleatProfileList.AppendAcceptedClass("RUS_L8509-93")
            CleatProfileList.AppendAcceptedClass("RUS_L8510-86")
            CleatProfileList.AppendAcceptedClass("SA_Angle_equal")
            CleatProfileList.AppendAcceptedClass("SA_Angle_unequal")
            CleatProfileList.AppendAcceptedClass("AISC Angle equal")
            CleatProfileList.AppendAcceptedClass("AISC Angle unequal")
            CleatProfileList.AppendAcceptedClass("CISC Angle equal")
            CleatProfileList.AppendAcceptedClass("CISC Angle unequal")
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()
        ' Raised before any control is written. The Finally block clears it even if LoadData or a
        ' control setter throws, which stops every handler from staying silenced afterwards.
        m_IsInitialising = True
        Try

        ' Loads the joint's stored data into the rule first, so the controls show the joint's
        ' current values rather than stale ones held by the rule.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        StdCleatCheck.Value = m_ThisRule.StandardCleat
        CleatProfileList.CurrentClass = m_ThisRule.TrimmerCleatClass
        CleatProfileList.CurrentSection = m_ThisRule.TrimmerCleatSize
        SwapCleatOrientCheck.Value = m_ThisRule.SwapCleatOrient
        BackMarkSecondaryText.DoubleValue = m_ThisRule.BackMarkSecondary
        BackMarkMain_Text.DoubleValue = m_ThisRule.BackMarkMain
        FixBoltCentText.DoubleValue = m_ThisRule.FixingBoltCentres
        EdgeDistTop_Text.DoubleValue = m_ThisRule.EdgeDistanceTop
        EdgeDistBottomEdit.DoubleValue = m_ThisRule.EdgeDistanceBottom
        OffsetCleatEdit.DoubleValue = m_ThisRule.OffsetCleat
        ' A standard cleat locks every cleat input, leaving StdCleatCheck as the only control the
        ' user can change on this page.
        If m_ThisRule.StandardCleat Then
            CleatProfileList.Enabled = False
            SwapCleatOrientCheck.Enabled = False
            BackMarkSecondaryText.Enabled = False
            BackMarkMain_Text.Enabled = False
            FixBoltCentText.Enabled = False
            EdgeDistTop_Text.Enabled = False
            EdgeDistBottomEdit.Enabled = False
            OffsetCleatEdit.Enabled = False
        Else
            CleatProfileList.Enabled = True
            ' Orientation swapping is offered only when the chosen profile is not an equal angle.
            If m_ThisRule.IsEqualAngle Then
                SwapCleatOrientCheck.Enabled = False
            Else
                SwapCleatOrientCheck.Enabled = True
            End If
            ' Bolt centres and both edge distances need HotRolledExist, and the offset also needs
            ' SwapCleatSide. For example, a non-standard cleat with an equal angle, HotRolledExist
            ' True and SwapCleatSide False enables the profile list, both backmarks, the bolt
            ' centres and both edge distances. The same example disables the orientation swap and
            ' the offset.
            If m_ThisRule.HotRolledExist Then
                FixBoltCentText.Enabled = True
                EdgeDistTop_Text.Enabled = True
                EdgeDistBottomEdit.Enabled = True
                If m_ThisRule.SwapCleatSide Then
                    OffsetCleatEdit.Enabled = True
                Else
                    OffsetCleatEdit.Enabled = False
                End If
            Else
                FixBoltCentText.Enabled = False
                EdgeDistTop_Text.Enabled = False
                EdgeDistBottomEdit.Enabled = False
                OffsetCleatEdit.Enabled = False
            End If
            ' Both backmarks stay editable for any non-standard cleat, whatever HotRolledExist is.
            BackMarkSecondaryText.Enabled = True
            BackMarkMain_Text.Enabled = True
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub

#Region "Event Functions"
    ''' <summary>
    ''' Every handler follows the same order. It ignores events raised during initialisation and
    ''' ignores values equal to the rule's current one, which avoids a needless save and rebuild.
    ''' Otherwise it stores the value, saves the rule into the joint, rebuilds the driven
    ''' construction, then redisplays, because the rebuild can change the flags that decide which
    ''' controls are enabled.
    ''' </summary>
    Private Sub StdCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles StdCleatCheck.ClickEvent
        If m_IsInitialising = True Then
            Exit Sub
        End If
        If m_ThisRule.StandardCleat = StdCleatCheck.Value Then
            Exit Sub
        End If
        m_ThisRule.StandardCleat = StdCleatCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one has no unchanged-value check, so any ProfileChanged
    ''' event outside initialisation saves and rebuilds.
    ''' </summary>
    Private Sub CleatProfileList_ProfileChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CleatProfileList.ProfileChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If

        ' The class and the section are stored as two separate rule properties, so both are copied
        ' together to keep them consistent.
        m_ThisRule.TrimmerCleatClass = CleatProfileList.CurrentClass
        m_ThisRule.TrimmerCleatSize = CleatProfileList.CurrentSection
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
    Private Sub SwapCleatOrientCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwapCleatOrientCheck.ClickEvent
        If m_IsInitialising = True Then
            Exit Sub
        End If
        If m_ThisRule.SwapCleatOrient = SwapCleatOrientCheck.Value Then
            Exit Sub
        End If
        m_ThisRule.SwapCleatOrient = SwapCleatOrientCheck.Value

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub


    ''' <summary>
    ''' Doubles are compared with exact equality, so any difference in the entered value, however
    ''' small, counts as a change and triggers a save and rebuild.
    ''' </summary>
    Private Sub FixBoltCentText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixBoltCentText.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If
        If m_ThisRule.FixingBoltCentres = FixBoltCentText.DoubleValue Then
            Exit Sub
        End If
        m_ThisRule.FixingBoltCentres = FixBoltCentText.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Handles only the top edge distance; the bottom edge distance has its own handler below.
    ''' </summary>
    Private Sub EdgeDist_Text_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdgeDistTop_Text.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If
        If m_ThisRule.EdgeDistanceTop = EdgeDistTop_Text.DoubleValue Then
            Exit Sub
        End If
        m_ThisRule.EdgeDistanceTop = EdgeDistTop_Text.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Handles the main backmark; the secondary backmark is handled separately by
    ''' VerbackmarkText_ValueChanged.
    ''' </summary>
    Private Sub Backmark_Text_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackMarkMain_Text.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If

        If m_ThisRule.BackMarkMain = BackMarkMain_Text.DoubleValue Then
            Exit Sub
        End If
        m_ThisRule.BackMarkMain = BackMarkMain_Text.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
    Private Sub VerbackmarkText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackMarkSecondaryText.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If
        If m_ThisRule.BackMarkSecondary = BackMarkSecondaryText.DoubleValue Then
            Exit Sub
        End If

        m_ThisRule.BackMarkSecondary = BackMarkSecondaryText.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub


    ''' <summary>
    ''' Like the top edge distance, this control is enabled only for a non-standard cleat when
    ''' HotRolledExist is true. The handler itself does not check that.
    ''' </summary>
    Private Sub EdgeDistBottomEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdgeDistBottomEdit.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If

        If m_ThisRule.EdgeDistanceBottom = EdgeDistBottomEdit.DoubleValue Then
            Exit Sub
        End If

        m_ThisRule.EdgeDistanceBottom = EdgeDistBottomEdit.DoubleValue

        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' The offset control is enabled only when HotRolledExist and SwapCleatSide are both true for a
    ''' non-standard cleat. This handler relies on that enablement rather than testing those flags.
    ''' </summary>
    Private Sub OffsetCleatEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OffsetCleatEdit.ValueChanged
        If m_IsInitialising = True Then
            Exit Sub
        End If
        If m_ThisRule.OffsetCleat = OffsetCleatEdit.DoubleValue Then
            Exit Sub
        End If
        m_ThisRule.OffsetCleat = OffsetCleatEdit.DoubleValue
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        UpdateDisplay()
    End Sub
#End Region

End Class
