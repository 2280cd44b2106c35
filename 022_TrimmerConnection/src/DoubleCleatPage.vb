' Provides the property page for a double-cleat trimmer connection rule, mirroring the rule's
' cleat settings in controls and writing user edits back. Assigning CurrentRule registers the
' accepted angle profile classes on the profile list and then calls UpdateDisplay, which reloads
' the rule from its joint and fills and enables the controls. Each control handler follows one
' sequence: it copies the control's value into the rule, then calls Joint.SaveData,
' Joint.UpdateDrivenConstruction and UpdateDisplay. The m_IsInitialising flag, shared by all
' handlers, stops the control changes made by UpdateDisplay from being treated as user edits.
Imports ASBaseLibrary.ASPropertyPageBase
Imports TrimmerConnection.TrimmerConnectionDouble

Public Class DoubleCleatPage

	''' <summary>
	''' True only while UpdateDisplay is writing to the controls; every handler returns at once
	''' while it is set, so values loaded from the rule are never saved back and UpdateDisplay does
	''' not re-enter itself.
	''' </summary>
	Dim m_IsInitialising As Boolean = False
	''' <summary>
	''' The rule being edited, held as the concrete double-connection type so its cleat properties
	''' can be read and written without casts.
	''' </summary>
	Dim m_ThisRule As TrimmerConnectionDouble

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            ' CType throws an InvalidCastException if a rule of an unrelated type is assigned, so
            ' only TrimmerConnectionDouble rules or Nothing get past this line.
            m_ThisRule = CType(Value, TrimmerConnectionDouble)
            ' With no rule the profile list is left unchanged and the display is not refreshed.
            If m_ThisRule Is Nothing Then
                Return
            End If
            ' These registrations limit the cleat profile list to angle section classes from
            ' several national standards; they run on every assignment of a rule, before the
            ' display reads TrimmerCleatClass from it.
            Call CleatProfileList.AppendAcceptedClass("Angle_eq BS EN10210-2 1990")
            Call CleatProfileList.AppendAcceptedClass("Angle_uneq BS EN10210-2 1990")
            Call CleatProfileList.AppendAcceptedClass("Advance UKA Equal")
            Call CleatProfileList.AppendAcceptedClass("Advance UKA Unequal")
            Call CleatProfileList.AppendAcceptedClass("INDIAN IS Equal Angle")
            Call CleatProfileList.AppendAcceptedClass("INDIAN IS Unequal Angle")
            Call CleatProfileList.AppendAcceptedClass("INDIAN IS Bulb Angle")
            Call CleatProfileList.AppendAcceptedClass("Angle_eq nach DIN")
            Call CleatProfileList.AppendAcceptedClass("WINKEL_eq_KALT nach Voest")
            Call CleatProfileList.AppendAcceptedClass("Angle_uneq nach DIN")
            Call CleatProfileList.AppendAcceptedClass("WINKEL_uneq_KALT nach Voest")
            Call CleatProfileList.AppendAcceptedClass("AS-NZS Angle - CF")
            Call CleatProfileList.AppendAcceptedClass("AS-NZS Equal Angle")
            Call CleatProfileList.AppendAcceptedClass("AS-NZS Unequal Angle")
            Call CleatProfileList.AppendAcceptedClass("ICHA CA")
            Call CleatProfileList.AppendAcceptedClass("ICHA Rolled L")
            Call CleatProfileList.AppendAcceptedClass("China Angle eq")
            Call CleatProfileList.AppendAcceptedClass("China Angle uneq")
            Call CleatProfileList.AppendAcceptedClass("JIS_Angle_eq")
            Call CleatProfileList.AppendAcceptedClass("JIS_Angle_uneq")
            Call CleatProfileList.AppendAcceptedClass("Korea Angles")
            Call CleatProfileList.AppendAcceptedClass("Korea Unequal Angle")
            Call CleatProfileList.AppendAcceptedClass("L equal Rom")
            Call CleatProfileList.AppendAcceptedClass("IMCA Angle Equal")
            Call CleatProfileList.AppendAcceptedClass("IMCA Angle Unequal")
            Call CleatProfileList.AppendAcceptedClass("Lnr wg PN")
            Call CleatProfileList.AppendAcceptedClass("Lr wg PN")
            Call CleatProfileList.AppendAcceptedClass("RUS_L8509-93")
            Call CleatProfileList.AppendAcceptedClass("RUS_L8510-86")
            Call CleatProfileList.AppendAcceptedClass("SA_Angle_equal")
            Call CleatProfileList.AppendAcceptedClass("SA_Angle_unequal")
            Call CleatProfileList.AppendAcceptedClass("AISC Angle equal")
            Call CleatProfileList.AppendAcceptedClass("AISC Angle unequal")
            Call CleatProfileList.AppendAcceptedClass("CISC Angle equal")
            Call CleatProfileList.AppendAcceptedClass("CISC Angle unequal")
            ' Refreshes the controls only after the accepted classes are registered, so the list
            ' can show the rule's current class.
            Call UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Reloads the rule through its joint and sets each control's value and enabled state from it;
    ''' the handlers also call it after each save, so flags such as IsEqualAngle and HotRolledExist
    ''' are read again after every change.
    ''' </summary>
    Public Overrides Sub UpdateDisplay()
        m_IsInitialising = True
        Try
        ' LoadData runs first so the controls show the joint's stored values rather than any stale
        ' values on the rule.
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

        ' A standard cleat disables every cleat control except the standard-cleat check box
        ' itself, which stays available so the user can switch back.
        If m_ThisRule.StandardCleat = True Then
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
            ' An equal-leg angle looks the same when swapped, so orientation swapping is only
            ' offered for unequal angles.
            If m_ThisRule.IsEqualAngle = True Then
                SwapCleatOrientCheck.Enabled = False
            Else
                SwapCleatOrientCheck.Enabled = True
            End If
            ' Example: non-standard cleat, unequal angle, HotRolledExist True and SwapCleatSide
            ' False enables the profile list, orientation, bolt centres, both edge distances and
            ' both back marks, and leaves only the offset disabled.
            If m_ThisRule.HotRolledExist = True Then
                FixBoltCentText.Enabled = True
                EdgeDistTop_Text.Enabled = True
                EdgeDistBottomEdit.Enabled = True
                If (m_ThisRule.SwapCleatSide = True) Then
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
            BackMarkSecondaryText.Enabled = True
            BackMarkMain_Text.Enabled = True
        End If


        Finally
            ' Clearing the flag in Finally keeps the handlers working even if LoadData or a
            ' control assignment throws; a flag left True would make every later edit be ignored.
            m_IsInitialising = False
        End Try
    End Sub

    ''' <summary>
    ''' Returning when the check box already matches the rule avoids a save and a construction
    ''' update for a click that changed nothing.
    ''' </summary>
    Private Sub StdCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles StdCleatCheck.ClickEvent
        If m_IsInitialising = True Then
            Return
        Else
            If m_ThisRule.StandardCleat = StdCleatCheck.Value Then
                Return
            Else
                m_ThisRule.StandardCleat = StdCleatCheck.Value
            End If
        End If
        ' The new value is stored on the rule before SaveData so the joint persists it;
        ' UpdateDrivenConstruction then rebuilds the dependent construction, and UpdateDisplay
        ' reloads the result, which may enable or disable other controls.
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Call UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Unlike the other handlers this one has no unchanged-value check, so each ProfileChanged
    ''' raised outside initialisation copies the class and section and triggers a save and a
    ''' rebuild.
    ''' </summary>
    Private Sub CleatProfileList_ProfileChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CleatProfileList.ProfileChanged
        If m_IsInitialising = True Then
            Return
        Else
            ' Class and section are copied together so the rule never holds a section from one
            ' profile change alongside the class from another.
            m_ThisRule.TrimmerCleatClass = CleatProfileList.CurrentClass
            m_ThisRule.TrimmerCleatSize = CleatProfileList.CurrentSection
        End If
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Call UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Swapping orientation is only reachable for unequal angles, since UpdateDisplay disables this
    ''' check box for equal angles and for standard cleats.
    ''' </summary>
    Private Sub SwapCleatOrientCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwapCleatOrientCheck.ClickEvent
        If m_IsInitialising = True Then
            Return
        Else
            If m_ThisRule.SwapCleatOrient = SwapCleatOrientCheck.Value Then
                Return
            Else
                m_ThisRule.SwapCleatOrient = SwapCleatOrientCheck.Value
            End If
        End If
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Call UpdateDisplay()
    End Sub

    ''' <summary>
    ''' The double comparison is exact, so any difference in the edited value, however small, leads
    ''' to a save and a rebuild.
    ''' </summary>
    Private Sub BackMarkSecondaryText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackMarkSecondaryText.ValueChanged
        If m_IsInitialising = True Then
            Return
        Else
            If m_ThisRule.BackMarkSecondary = BackMarkSecondaryText.DoubleValue Then
                Return
            Else
                m_ThisRule.BackMarkSecondary = BackMarkSecondaryText.DoubleValue
            End If
        End If
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Call UpdateDisplay()
    End Sub

    Private Sub BackMarkMain_Text_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackMarkMain_Text.ValueChanged
        If m_IsInitialising = True Then
            Return
        Else
            If m_ThisRule.BackMarkMain = BackMarkMain_Text.DoubleValue Then
                Return
            Else
                m_ThisRule.BackMarkMain = BackMarkMain_Text.DoubleValue
            End If
        End If
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Call UpdateDisplay()
    End Sub

    ''' <summary>
    ''' This field is enabled only for a non-standard cleat when HotRolledExist is True, so edits
    ''' here reach the rule only in that state.
    ''' </summary>
    Private Sub EdgeDistTop_Text_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdgeDistTop_Text.ValueChanged
        If m_IsInitialising = True Then
            Return
        Else
            If m_ThisRule.EdgeDistanceTop = EdgeDistTop_Text.DoubleValue Then
                Return
            Else
                m_ThisRule.EdgeDistanceTop = EdgeDistTop_Text.DoubleValue
            End If
        End If
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Call UpdateDisplay()
    End Sub

    Private Sub EdgeDistBottomEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdgeDistBottomEdit.ValueChanged
        If m_IsInitialising = True Then
            Return
        Else
            If m_ThisRule.EdgeDistanceBottom = EdgeDistBottomEdit.DoubleValue Then
                Return
            Else
                m_ThisRule.EdgeDistanceBottom = EdgeDistBottomEdit.DoubleValue
            End If
        End If
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Call UpdateDisplay()
    End Sub

    ''' <summary>
    ''' The offset is editable only when SwapCleatSide is also True; in every other state
    ''' UpdateDisplay disables this box.
    ''' </summary>
    Private Sub OffsetCleatEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OffsetCleatEdit.ValueChanged
        If m_IsInitialising = True Then
            Return
        Else
            If m_ThisRule.OffsetCleat = OffsetCleatEdit.DoubleValue Then
                Return
            Else
                m_ThisRule.OffsetCleat = OffsetCleatEdit.DoubleValue
            End If
        End If
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Call UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Same sequence as the other numeric handlers: ignore during initialisation or when unchanged,
    ''' otherwise store the bolt centres, save, rebuild and refresh.
    ''' </summary>
    Private Sub FixBoltCentText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixBoltCentText.ValueChanged
        If m_IsInitialising = True Then
            Return
        Else
            If m_ThisRule.FixingBoltCentres = FixBoltCentText.DoubleValue Then
                Return
            Else
                m_ThisRule.FixingBoltCentres = FixBoltCentText.DoubleValue
            End If
        End If
        m_ThisRule.Joint.SaveData(m_ThisRule)
        m_ThisRule.Joint.UpdateDrivenConstruction()
        Call UpdateDisplay()
    End Sub

End Class
