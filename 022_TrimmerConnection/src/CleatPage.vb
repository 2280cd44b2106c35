' Binds the cleat settings of a trimmer connection rule to the controls on a property page.
' Setting CurrentRule stores the rule, limits the profile list to a fixed set of angle section
' classes, and calls UpdateDisplay to copy the rule's values into the controls. Each control's
' handler writes the new value back to the rule, then calls Joint.SaveData and
' Joint.UpdateDrivenConstruction. Any exception in a handler is shown against that control through
' InvalidInputIndicator. m_IsInitialising is raised while UpdateDisplay sets controls, so the
' handlers those changes fire return before saving anything.
Imports AstSTEELAUTOMATIONLib
Imports System

Public Class CleatPage

    ''' <summary>
    ''' True only while UpdateDisplay is writing into the controls; every handler checks it and
    ''' returns early, so loading a rule never saves it straight back to the joint.
    ''' </summary>
    Private m_IsInitialising As Boolean = False
    ''' <summary>
    ''' Holds the rule passed to CurrentRule; every handler and UpdateDisplay use it, so CurrentRule
    ''' must be set before the user can change any control.
    ''' </summary>
    Private m_ThisRule As TrimmerConnectionBaseCleat

    Public Overrides Property CurrentRule() As ASBaseLibrary.ASRuleBase
        Get
            Return m_ThisRule
        End Get
        Set(ByVal Value As ASBaseLibrary.ASRuleBase)
            Try
                m_ThisRule = Value
                ' Passing Nothing stores Nothing and returns, leaving the controls and accepted
                ' classes as they were.
                If m_ThisRule Is Nothing Then Exit Property

                ' These angle classes are registered before UpdateDisplay, so the list already
                ' accepts them when the rule's stored class is assigned to it.
                Me.CleatProfileList.AppendAcceptedClass("Angle_eq BS EN10210-2 1990")
                Me.CleatProfileList.AppendAcceptedClass("Angle_uneq BS EN10210-2 1990")
                Me.CleatProfileList.AppendAcceptedClass("Advance UKA Equal")
                Me.CleatProfileList.AppendAcceptedClass("Advance UKA Unequal")
                Me.CleatProfileList.AppendAcceptedClass("INDIAN IS Equal Angle")
                Me.CleatProfileList.AppendAcceptedClass("INDIAN IS Unequal Angle")
                Me.CleatProfileList.AppendAcceptedClass("INDIAN IS Bulb Angle")
                Me.CleatProfileList.AppendAcceptedClass("Angle_eq nach DIN")
                Me.CleatProfileList.AppendAcceptedClass("WINKEL_eq_KALT nach Voest")
                Me.CleatProfileList.AppendAcceptedClass("Angle_uneq nach DIN")
                Me.CleatProfileList.AppendAcceptedClass("WINKEL_uneq_KALT nach Voest")
                Me.CleatProfileList.AppendAcceptedClass("AS-NZS Angle - CF")
                Me.CleatProfileList.AppendAcceptedClass("AS-NZS Equal Angle")
                Me.CleatProfileList.AppendAcceptedClass("AS-NZS Unequal Angle")
                Me.CleatProfileList.AppendAcceptedClass("ICHA CA")
                Me.CleatProfileList.AppendAcceptedClass("ICHA Rolled L")
                Me.CleatProfileList.AppendAcceptedClass("China Angle eq")
                Me.CleatProfileList.AppendAcceptedClass("China Angle uneq")
                Me.CleatProfileList.AppendAcceptedClass("JIS_Angle_eq")
                Me.CleatProfileList.AppendAcceptedClass("JIS_Angle_uneq")
                Me.CleatProfileList.AppendAcceptedClass("Korea Angles")
                Me.CleatProfileList.AppendAcceptedClass("Korea Unequal Angle")
                Me.CleatProfileList.AppendAcceptedClass("L equal Rom")
                Me.CleatProfileList.AppendAcceptedClass("IMCA Angle Equal")
                Me.CleatProfileList.AppendAcceptedClass("IMCA Angle Unequal")
                Me.CleatProfileList.AppendAcceptedClass("Lnr wg PN")
                Me.CleatProfileList.AppendAcceptedClass("Lr wg PN")
                Me.CleatProfileList.AppendAcceptedClass("RUS_L8509-93")
                Me.CleatProfileList.AppendAcceptedClass("RUS_L8510-86")
                Me.CleatProfileList.AppendAcceptedClass("SA_Angle_equal")
                Me.CleatProfileList.AppendAcceptedClass("SA_Angle_unequal")
                Me.CleatProfileList.AppendAcceptedClass("AISC Angle equal")
                Me.CleatProfileList.AppendAcceptedClass("AISC Angle unequal")
                Me.CleatProfileList.AppendAcceptedClass("CISC Angle equal")
                Me.CleatProfileList.AppendAcceptedClass("CISC Angle unequal")

                ' Any exception from UpdateDisplay, including one from LoadData, is caught below.
                UpdateDisplay()
            Catch ex As Exception
                ' Errors raised while setting the rule go to the command prompt, not to the
                ' per-control error indicator.
                ASBaseLibrary.GeneralHelpers.AsBaseAcadCommandPrompt(ex.Message)
            End Try
        End Set
    End Property

    Public Overrides Sub UpdateDisplay()

        ' The Finally block clears the flag even when loading throws; otherwise every later user
        ' click would be ignored.
        m_IsInitialising = True
        Try

        ' LoadData refreshes the rule from the joint first, so the controls show the joint's
        ' current values.
        m_ThisRule.Joint.LoadData(m_ThisRule)

        If m_ThisRule.StandardCleat = True Then
            StdCleatCheck.Value = True
        Else
            StdCleatCheck.Value = False
        End If


        ' Class is assigned before section, the same order the profile handler reads them back.
        CleatProfileList.CurrentClass = m_ThisRule.TrimmerBaseCleatClass
        CleatProfileList.CurrentSection = m_ThisRule.TrimmerBaseCleatSize


        If m_ThisRule.SwapCleatSide = True Then
            SwapCleatCheck.Value = True
        Else
            SwapCleatCheck.Value = False
        End If

        If m_ThisRule.SwapCleatOrient = True Then
            SwapCleatOrientCheck.Value = True
        Else
            SwapCleatOrientCheck.Value = False
        End If

        ' A standard cleat locks the profile list, so a profile can be chosen only for a
        ' non-standard cleat.
        If m_ThisRule.StandardCleat = True Then
            CleatProfileList.Enabled = False
        Else
            CleatProfileList.Enabled = True
        End If

        ' Orientation swap starts disabled and is enabled only for an unequal, non-standard cleat.
        ' For example, equalAngle False and StandardCleat False enables it, but if either is True
        ' it stays disabled.
        SwapCleatOrientCheck.Enabled = False

        If Not m_ThisRule.equalAngle And Not m_ThisRule.StandardCleat Then
            SwapCleatOrientCheck.Enabled = True
        End If
        Finally
            m_IsInitialising = False
        End Try
    End Sub

    ''' <summary>
    ''' Each click handler follows the same pattern: copy the checkbox into the rule, save, rebuild,
    ''' then clear or set that control's error.
    ''' </summary>
    Private Sub StdCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles StdCleatCheck.ClickEvent
        If m_IsInitialising = True Then Exit Sub
        Try
            If StdCleatCheck.Value = True Then
                m_ThisRule.StandardCleat = True
            Else
                m_ThisRule.StandardCleat = False
            End If

            ' If a valid value has been set then save results
            m_ThisRule.Joint.SaveData(m_ThisRule)
            ' Rebuilds the construction that depends on the joint after the rule is saved; an
            ' exception in either call leaves its message on the checkbox.
            m_ThisRule.Joint.UpdateDrivenConstruction()

            ' An empty message clears any earlier error shown for this control.
            Me.InvalidInputIndicator.SetError(Me.StdCleatCheck, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(Me.StdCleatCheck, ex.Message)
        End Try
    End Sub

    Private Sub CleatProfileList_ProfileChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CleatProfileList.ProfileChanged
        Try
            ' Here the guard sits inside the Try, but it exits the same way as in the other
            ' handlers.
            If m_IsInitialising = True Then Exit Sub

            ' Both class and section are taken from the list together, so the rule never holds a
            ' section from one class paired with another class.
            m_ThisRule.TrimmerBaseCleatClass = CleatProfileList.CurrentClass
            m_ThisRule.TrimmerBaseCleatSize = CleatProfileList.CurrentSection


            ' If a valid value has been set then save results
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()

            Me.InvalidInputIndicator.SetError(Me.CleatProfileList, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(Me.CleatProfileList, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores which side the cleat is placed on, then saves and rebuilds the same way as the other
    ''' handlers.
    ''' </summary>
    Private Sub SwapCleatCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwapCleatCheck.ClickEvent
        If m_IsInitialising = True Then Exit Sub
        Try
            If SwapCleatCheck.Value = True Then
                m_ThisRule.SwapCleatSide = True
            Else
                m_ThisRule.SwapCleatSide = False
            End If

            ' If a valid value has been set then save results
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()

            Me.InvalidInputIndicator.SetError(Me.SwapCleatCheck, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(Me.SwapCleatCheck, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Because UpdateDisplay disables this checkbox for equal angles and standard cleats, the user
    ''' can normally change this value only for an unequal, non-standard cleat.
    ''' </summary>
    Private Sub SwapCleatOrientCheck_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwapCleatOrientCheck.ClickEvent
        If m_IsInitialising = True Then Exit Sub
        Try
            If SwapCleatOrientCheck.Value = True Then
                m_ThisRule.SwapCleatOrient = True
            Else
                m_ThisRule.SwapCleatOrient = False
            End If

            ' If a valid value has been set then save results
            m_ThisRule.Joint.SaveData(m_ThisRule)
            m_ThisRule.Joint.UpdateDrivenConstruction()

            Me.InvalidInputIndicator.SetError(Me.SwapCleatOrientCheck, "")
        Catch ex As Exception
            Me.InvalidInputIndicator.SetError(Me.SwapCleatOrientCheck, ex.Message)
        End Try
    End Sub
   
    ''' <summary>
    ''' After construction m_ThisRule is Nothing until CurrentRule is assigned.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub CleatProfileList_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
