''' <summary>
''' Edits an escalation rule kept in oDefaultRule through a control with two modes: a relative time
''' span, or a fixed date and time. The time span has days, hours, minutes, seconds and an optional
''' repeat count. The date mode can add an extra time span and its own repeat count. PopulateForm
''' fills the numeric lists, copies the rule's flags and values into the controls, then runs
''' ToggleEnableDisable, which shows the chosen mode's group and blanks and disables the controls
''' that do not apply. The option and check-box handlers run ToggleEnableDisable again on every
''' change. ValidateForm, exposed through IsValid, must pass before SaveForm, which converts every
''' box's text back into the rule.
''' </summary>
Public Class WizardEscalationRuleItem
    Implements SourceCode.K2Utilities.TemplateController.ITemplateItem

    ''' <summary>
    ''' Owner of this step; both edit-code handlers call its Save and Close before closing this
    ''' control's own parent form.
    ''' </summary>
    Public oParent As K2PTI.IPTParent
    ''' <summary>
    ''' Supplies OpenCodeWindow, which both edit-code handlers call.
    ''' </summary>
    Public oK2CodeItem As K2Studio.CodeItem
    ''' <summary>
    ''' Rule read by PopulateForm and overwritten by SaveForm, so it must be assigned before either
    ''' runs; PopulateForm reads XML.Length, so XML must not be Nothing.
    ''' </summary>
    Public oDefaultRule As DefaultEscalationRuleObject
    Private Sub ServerEventCodeItem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Opens the code window first, then saves and closes, without running ValidateForm, unlike
    ''' cmdEditCode_Click.
    ''' </summary>
    Private Sub cmdEditClientScript_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        oK2CodeItem.OpenCodeWindow()
        oParent.Save()
        oParent.Close()
        Me.ParentForm.Close()

    End Sub

    ''' <summary>
    ''' Adds 1 to 11 to both repeat lists: oCount runs 0 to 10 and oCount + 1 is added, so no list
    ''' holds 0. Items are appended, so a second call would add a second copy of every entry.
    ''' </summary>
    Public Sub PopulateRepeat()
        Dim oCount As Integer
        For oCount = 0 To 10
            cboRepeat1.Items.Add(oCount + 1)
            cboRepeat2.Items.Add(oCount + 1)
        Next
    End Sub
    ''' <summary>
    ''' Seconds lists get 1 to 60 by the same oCount + 1 rule.
    ''' </summary>
    Public Sub PopulateSeconds()
        Dim oCount As Integer
        For oCount = 0 To 59
            cboSeconds.Items.Add(oCount + 1)
            cboSeconds2.Items.Add(oCount + 1)
        Next
    End Sub
    ''' <summary>
    ''' Minutes lists get 1 to 60.
    ''' </summary>
    Public Sub PopulateMinutes()
        Dim oCount As Integer
        For oCount = 0 To 59
            cboMinutes.Items.Add(oCount + 1)
            cboMinutes2.Items.Add(oCount + 1)
        Next
    End Sub
    ''' <summary>
    ''' Hours lists get 1 to 24.
    ''' </summary>
    Public Sub PopulateHours()
        Dim oCount As Integer
        For oCount = 0 To 23
            cboHours.Items.Add(oCount + 1)
            cboHours2.Items.Add(oCount + 1)
        Next
    End Sub
    ''' <summary>
    ''' Days lists get 1 to 100.
    ''' </summary>
    Public Sub PopulateDays()
        Dim oCount As Integer
        For oCount = 0 To 99
            cboDays.Items.Add(oCount + 1)
            cboDays2.Items.Add(oCount + 1)
        Next
    End Sub
    ''' <summary>
    ''' Fills every numeric list, then sets the date picker to today at midnight as a default.
    ''' PopulateForm calls this first and may then replace the date with the saved DatePart.
    ''' </summary>
    Public Sub PopulateDropDowns()
        PopulateSeconds()
        PopulateMinutes()
        PopulateHours()
        PopulateDays()
        PopulateRepeat()
        DatePicker.Value = Now.Date
    End Sub
    ''' <summary>
    ''' Keeps the controls in step with the chosen mode. The first block shows grpTimeSpan or
    ''' grpDate, the second enables the date pickers and the optional extra span, and the last pair
    ''' ties each repeat box to its check box. A disabled day, hour, minute or second box is also
    ''' blanked, so SaveForm later stores 0 for it.
    ''' </summary>
    Private Sub ToggleEnableDisable()

        If Me.optTimeSpan.Checked = False Then
            Me.grpDate.Visible = True
            Me.grpTimeSpan.Visible = False

            Me.cboDays.SelectedIndex = -1
            Me.cboDays.Text = ""
            Me.cboDays.Enabled = False

            Me.cboHours.SelectedIndex = -1
            Me.cboHours.Text = ""
            Me.cboHours.Enabled = False

            Me.cboMinutes.SelectedIndex = -1
            Me.cboMinutes.Text = ""
            Me.cboMinutes.Enabled = False

            Me.cboSeconds.SelectedIndex = -1
            Me.cboSeconds.Text = ""
            Me.cboSeconds.Enabled = False

            ' When chkRepeat1 was ticked, clearing it raises chkRepeat1_CheckedChanged, which runs
            ' this method again before the rest of this pass. The nested pass sees the same
            ' options, so both passes end in the same state.
            Me.chkRepeat1.Enabled = False
            Me.chkRepeat1.Checked = False

            Me.cboRepeat1.Enabled = False
            Me.cboRepeat1.Text = ""
            Me.cboRepeat1.SelectedIndex = -1
        ElseIf Me.optTimeSpan.Checked = True Then
            Me.grpDate.Visible = False
            Me.grpTimeSpan.Visible = True
            Me.cboDays.Enabled = True
            Me.cboHours.Enabled = True
            Me.cboMinutes.Enabled = True
            Me.cboSeconds.Enabled = True

            Me.chkRepeat1.Enabled = True
            Me.cboRepeat1.Enabled = True
        End If


        If Me.optDate.Checked = False Then
            Me.DatePicker.Enabled = False
            Me.TimePicker.Enabled = False

            Me.cboDays2.SelectedIndex = -1
            Me.cboDays2.Text = ""
            Me.cboDays2.Enabled = False

            Me.cboHours2.SelectedIndex = -1
            Me.cboHours2.Text = ""
            Me.cboHours2.Enabled = False

            Me.cboMinutes2.SelectedIndex = -1
            Me.cboMinutes2.Text = ""
            Me.cboMinutes2.Enabled = False

            Me.cboSeconds2.SelectedIndex = -1
            Me.cboSeconds2.Text = ""
            Me.cboSeconds2.Enabled = False

            Me.chkTimeSpan.Checked = False
            Me.chkRepeat2.Checked = False

            Me.chkTimeSpan.Enabled = False
            Me.chkRepeat2.Enabled = False

            Me.cboRepeat2.Enabled = False
            Me.cboRepeat2.Text = ""
            Me.cboRepeat2.SelectedIndex = -1
        ElseIf Me.optDate.Checked = True Then
            Me.DatePicker.Enabled = True
            Me.TimePicker.Enabled = True

            Me.chkTimeSpan.Enabled = True
            ' With a date but no extra span, the second set of boxes is blanked and disabled just
            ' as when the date option is off.
            If Me.chkTimeSpan.Checked = False Then
                Me.cboDays2.SelectedIndex = -1
                Me.cboDays2.Text = ""
                Me.cboDays2.Enabled = False

                Me.cboHours2.SelectedIndex = -1
                Me.cboHours2.Text = ""
                Me.cboHours2.Enabled = False

                Me.cboMinutes2.SelectedIndex = -1
                Me.cboMinutes2.Text = ""
                Me.cboMinutes2.Enabled = False

                Me.cboSeconds2.SelectedIndex = -1
                Me.cboSeconds2.Text = ""
                Me.cboSeconds2.Enabled = False

                Me.chkRepeat2.Checked = False
                Me.chkRepeat2.Enabled = False
                Me.cboRepeat2.Enabled = False
            ElseIf Me.chkTimeSpan.Checked = True Then
                Me.cboDays2.Enabled = True
                Me.cboHours2.Enabled = True
                Me.cboMinutes2.Enabled = True
                Me.cboSeconds2.Enabled = True
                Me.chkRepeat2.Enabled = True
            End If

        End If

        ' Runs last, so a repeat box is enabled only when its check box is ticked. This overrides
        ' the True set above; for example, time-span mode with chkRepeat1 clear leaves cboRepeat1
        ' disabled.
        If chkRepeat1.Checked = True Then
            cboRepeat1.Enabled = True
        Else
            cboRepeat1.Enabled = False
        End If
        If chkRepeat2.Checked = True Then
            cboRepeat2.Enabled = True
        Else
            cboRepeat2.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Loads oDefaultRule into the controls. An empty XML is treated as a new rule and selects
    ''' time-span mode. A stored number that is not in a list, such as 0 (the lists start at 1), is
    ''' shown as typed text rather than as a selection.
    ''' </summary>
    Public Sub PopulateForm()
        PopulateDropDowns()
        If oDefaultRule.XML.Length = 0 Then
            Me.optTimeSpan.Checked = True
            Me.optDate.Checked = False
        Else
            Dim qfound As Integer = -1

            ' With neither flag set, the form falls back to time-span mode with empty boxes. With
            ' both set, the UseTimeSpan branch wins because it is tested first.
            If oDefaultRule.UseTimeSpan = False And oDefaultRule.UseDate = False Then
                optTimeSpan.Checked = True

            ElseIf oDefaultRule.UseTimeSpan = True Then
                ' If this changes the option, its CheckedChanged handler runs ToggleEnableDisable,
                ' which enables the time-span boxes before they are filled below.
                Me.optTimeSpan.Checked = True
                ' For example, TimeSpanDays 3 matches item "3" at index 2 and selects it. A value
                ' of 150 is past the 1 to 100 list, so FindStringExact returns -1 and the value is
                ' written as text.
                If cboDays.FindStringExact(CType(oDefaultRule.TimeSpanDays, String)) > -1 Then
                    cboDays.SelectedIndex = cboDays.FindStringExact(CType(oDefaultRule.TimeSpanDays, String))
                Else
                    cboDays.Text = CType(oDefaultRule.TimeSpanDays, String)
                End If

                If cboHours.FindStringExact(CType(oDefaultRule.TimeSpanHours, String)) > -1 Then
                    cboHours.SelectedIndex = cboHours.FindStringExact(CType(oDefaultRule.TimeSpanHours, String))
                Else
                    cboHours.Text = CType(oDefaultRule.TimeSpanHours, String)
                End If

                If cboMinutes.FindStringExact(CType(oDefaultRule.TimeSpanMinutes, String)) > -1 Then
                    cboMinutes.SelectedIndex = cboMinutes.FindStringExact(CType(oDefaultRule.TimeSpanMinutes, String))
                Else
                    cboMinutes.Text = CType(oDefaultRule.TimeSpanMinutes, String)
                End If

                If cboSeconds.FindStringExact(CType(oDefaultRule.TimeSpanSeconds, String)) > -1 Then
                    cboSeconds.SelectedIndex = cboSeconds.FindStringExact(CType(oDefaultRule.TimeSpanSeconds, String))
                Else
                    cboSeconds.Text = CType(oDefaultRule.TimeSpanSeconds, String)
                End If

                ' The repeat box is filled only when the saved rule uses repeat; otherwise it
                ' stays empty and SaveForm stores 0.
                If oDefaultRule.UseTimeSpanRepeat = True Then
                    chkRepeat1.Checked = True
                    If cboRepeat1.FindStringExact(CType(oDefaultRule.TimeSpanRepeat, String)) > -1 Then
                        cboRepeat1.SelectedIndex = cboRepeat1.FindStringExact(CType(oDefaultRule.TimeSpanRepeat, String))
                    Else
                        cboRepeat1.Text = CType(oDefaultRule.TimeSpanRepeat, String)
                    End If
                Else
                    chkRepeat1.Checked = False
                End If

            ElseIf oDefaultRule.UseDate = True Then
                ' Checking optDate can run ToggleEnableDisable while chkTimeSpan is still clear,
                ' which blanks the second set of boxes. The values survive because they are
                ' written after that call, and the final ToggleEnableDisable at the end re-enables
                ' them.
                optDate.Checked = True
                DatePicker.Value = oDefaultRule.DatePart
                TimePicker.Value = oDefaultRule.TimePart

                ' The extra span values are loaded only when UseDateTimeSpan is set; otherwise the
                ' second set of boxes keeps the empty state left by the toggle.
                If oDefaultRule.UseDateTimeSpan = True Then
                    chkTimeSpan.Checked = True
                    If cboDays2.FindStringExact(CType(oDefaultRule.DateTimeSpanDays, String)) > -1 Then
                        cboDays2.SelectedIndex = cboDays2.FindStringExact(CType(oDefaultRule.DateTimeSpanDays, String))
                    Else
                        cboDays2.Text = CType(oDefaultRule.DateTimeSpanDays, String)
                    End If

                    If cboHours2.FindStringExact(CType(oDefaultRule.DateTimeSpanHours, String)) > -1 Then
                        cboHours2.SelectedIndex = cboHours2.FindStringExact(CType(oDefaultRule.DateTimeSpanHours, String))
                    Else
                        cboHours2.Text = CType(oDefaultRule.DateTimeSpanHours, String)
                    End If

                    If cboMinutes2.FindStringExact(CType(oDefaultRule.DateTimeSpanMinutes, String)) > -1 Then
                        cboMinutes2.SelectedIndex = cboMinutes2.FindStringExact(CType(oDefaultRule.DateTimeSpanMinutes, String))
                    Else
                        cboMinutes2.Text = CType(oDefaultRule.DateTimeSpanMinutes, String)
                    End If

                    If cboSeconds2.FindStringExact(CType(oDefaultRule.DateTimeSpanSeconds, String)) > -1 Then
                        cboSeconds2.SelectedIndex = cboSeconds2.FindStringExact(CType(oDefaultRule.DateTimeSpanSeconds, String))
                    Else
                        cboSeconds2.Text = CType(oDefaultRule.DateTimeSpanSeconds, String)
                    End If

                    If oDefaultRule.UseDateTimeSpanRepeat = True Then
                        chkRepeat2.Checked = True
                        If cboRepeat2.FindStringExact(CType(oDefaultRule.DateTimeSpanRepeat, String)) > -1 Then
                            cboRepeat2.SelectedIndex = cboRepeat2.FindStringExact(CType(oDefaultRule.DateTimeSpanRepeat, String))
                        Else
                            cboRepeat2.Text = CType(oDefaultRule.DateTimeSpanRepeat, String)
                        End If
                    Else
                        chkRepeat2.Checked = False
                    End If
                End If

            End If
        End If
        ' Runs last so that enabling and blanking match the loaded state. This matters when
        ' setting an option raised no CheckedChanged event, for example when optTimeSpan was
        ' already checked.
        ToggleEnableDisable()

    End Sub


    ''' <summary>
    ''' Writes both sections back to oDefaultRule whichever mode is chosen. Each empty box becomes
    ''' 0, and any other text goes through CType, which throws on text that is not numeric, so
    ''' ValidateForm should pass first. For example, cboHours "5" with the other boxes blank stores
    ''' hours 5 and 0 days, minutes and seconds.
    ''' </summary>
    Public Function SaveForm() As Boolean

        oDefaultRule.UseDate = optDate.Checked
        oDefaultRule.UseTimeSpan = optTimeSpan.Checked

        If cboDays.Text.Length = 0 Then
            oDefaultRule.TimeSpanDays = 0
        Else
            oDefaultRule.TimeSpanDays = CType(cboDays.Text, Integer)
        End If
        If cboHours.Text.Length = 0 Then
            oDefaultRule.TimeSpanHours = 0
        Else
            oDefaultRule.TimeSpanHours = CType(cboHours.Text, Integer)
        End If
        If cboMinutes.Text.Length = 0 Then
            oDefaultRule.TimeSpanMinutes = 0
        Else
            oDefaultRule.TimeSpanMinutes = CType(cboMinutes.Text, Integer)
        End If
        If cboSeconds.Text.Length = 0 Then
            oDefaultRule.TimeSpanSeconds = 0
        Else
            oDefaultRule.TimeSpanSeconds = CType(cboSeconds.Text, Integer)
        End If

        ' The repeat flag and the repeat count are stored separately, so a count can be kept while
        ' the flag is False.
        oDefaultRule.UseTimeSpanRepeat = chkRepeat1.Checked
        If cboRepeat1.Text.Length = 0 Then
            oDefaultRule.TimeSpanRepeat = 0
        Else
            oDefaultRule.TimeSpanRepeat = CType(cboRepeat1.Text, Integer)
        End If

        ' The pickers are read even in time-span mode, so DatePart and TimePart always take their
        ' current values.
        oDefaultRule.DatePart = DatePicker.Value
        oDefaultRule.TimePart = TimePicker.Value

        ' The extra-span flag follows chkTimeSpan, which ToggleEnableDisable clears whenever the
        ' date option is off.
        oDefaultRule.UseDateTimeSpan = chkTimeSpan.Checked
        If cboDays2.Text.Length = 0 Then
            oDefaultRule.DateTimeSpanDays = 0
        Else
            oDefaultRule.DateTimeSpanDays = CType(cboDays2.Text, Integer)
        End If
        If cboHours2.Text.Length = 0 Then
            oDefaultRule.DateTimeSpanHours = 0
        Else
            oDefaultRule.DateTimeSpanHours = CType(cboHours2.Text, Integer)
        End If
        If cboMinutes2.Text.Length = 0 Then
            oDefaultRule.DateTimeSpanMinutes = 0
        Else
            oDefaultRule.DateTimeSpanMinutes = CType(cboMinutes2.Text, Integer)
        End If
        If cboSeconds2.Text.Length = 0 Then
            oDefaultRule.DateTimeSpanSeconds = 0
        Else
            oDefaultRule.DateTimeSpanSeconds = CType(cboSeconds2.Text, Integer)
        End If

        oDefaultRule.UseDateTimeSpanRepeat = chkRepeat2.Checked
        If cboRepeat2.Text.Length = 0 Then
            oDefaultRule.DateTimeSpanRepeat = 0
        Else
            oDefaultRule.DateTimeSpanRepeat = CType(cboRepeat2.Text, Integer)
        End If

    End Function

    ''' <summary>
    ''' Returns the first problem found as a message, or an empty string if there is none. Only the
    ''' active section is checked, and date mode without chkTimeSpan checks nothing. A failed
    ''' numeric check also moves focus to that box so the user lands on it.
    ''' </summary>
    Public Function ValidateForm() As String
        'Check that values entered are numeric and check that escalation rule has been completed.
        If Me.optTimeSpan.Checked = True Then
            ' At least one unit must be filled in. For example, Days "2" with the rest blank
            ' passes here, while four blank boxes fail before any numeric check.
            If Me.cboDays.Text.Length = 0 And Me.cboHours.Text.Length = 0 And Me.cboMinutes.Text.Length = 0 And Me.cboSeconds.Text.Length = 0 Then
                Return "Please select at least one of following: Days, Hours, Minutes or Seconds for the Escalation Rule"
            End If
            If Me.cboDays.Text.Length > 0 And IsNumeric(Me.cboDays.Text) = False Then
                Me.cboDays.Focus()
                Return "Please enter numeric values for: Days"
            End If
            If Me.cboHours.Text.Length > 0 And IsNumeric(Me.cboHours.Text) = False Then
                Me.cboHours.Focus()
                Return "Please enter numeric values for: Hours"
            End If
            If Me.cboMinutes.Text.Length > 0 And IsNumeric(Me.cboMinutes.Text) = False Then
                Me.cboMinutes.Focus()
                Return "Please enter numeric values for: Minutes"
            End If
            If Me.cboSeconds.Text.Length > 0 And IsNumeric(Me.cboSeconds.Text) = False Then
                Me.cboSeconds.Focus()
                Return "Please enter numeric values for: Seconds"
            End If

            ' A ticked repeat box needs a count. The numeric check below still applies to any text
            ' in cboRepeat1 even when chkRepeat1 is clear.
            If Me.chkRepeat1.Checked = True And Me.cboRepeat1.Text.Length = 0 Then
                Return "Please select the number of times this escalation should repeat."
            End If
            If Me.cboRepeat1.Text.Length > 0 And IsNumeric(Me.cboRepeat1.Text) = False Then
                Me.cboRepeat1.Focus()
                Return "Please enter numeric values for: Repeat"
            End If
        ElseIf Me.optDate.Checked = True AndAlso Me.chkTimeSpan.Checked = True Then
            If Me.cboDays2.Text.Length = 0 And Me.cboHours2.Text.Length = 0 And Me.cboMinutes2.Text.Length = 0 And Me.cboSeconds2.Text.Length = 0 Then
                Return "Please select at least one of following: Days, Hours, Minutes or Seconds for the Escalation Rule"
            End If
            If Me.cboDays2.Text.Length > 0 And IsNumeric(Me.cboDays2.Text) = False Then
                cboDays2.Focus()
                Return "Please enter numeric values for: Days"
            End If
            If cboHours2.Text.Length > 0 And IsNumeric(Me.cboHours2.Text) = False Then
                Me.cboHours2.Focus()
                Return "Please enter numeric values for: Hours"
            End If
            If cboMinutes2.Text.Length > 0 And IsNumeric(Me.cboMinutes2.Text) = False Then
                Me.cboMinutes2.Focus()
                Return "Please enter numeric values for: Minutes"
            End If
            If cboSeconds2.Text.Length > 0 And IsNumeric(Me.cboSeconds2.Text) = False Then
                Me.cboSeconds2.Focus()
                Return "Please enter numeric values for: Seconds"
            End If

            ' Same repeat rule as in time-span mode, applied to the date-mode boxes.
            If Me.chkRepeat2.Checked = True And Me.cboRepeat2.Text.Length = 0 Then
                Return "Please select the number of times this escalation should repeat."
            End If
            If Me.cboRepeat2.Text.Length > 0 And IsNumeric(Me.cboRepeat2.Text) = False Then
                Me.cboRepeat2.Focus()
                Return "Please enter numeric values for: Repeat"
            End If
        End If
        Return ""
    End Function

    Private Sub optTimeSpan_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTimeSpan.CheckedChanged
        ToggleEnableDisable()
    End Sub

    Private Sub optDate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDate.CheckedChanged
        ToggleEnableDisable()
    End Sub

#Region "ITemplateItem Implementation"
    ''' <summary>
    ''' Always reports False; any value assigned is ignored.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    ''' <summary>
    ''' A message that is only spaces counts as valid because of Trim. ErrorMessage is changed only
    ''' when False is returned.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements K2Utilities.TemplateController.ITemplateItem.IsValid
        Dim oError As String
        oError = Me.ValidateForm
        If oError.Trim.Length = 0 Then
            Return True
        Else
            ErrorMessage = oError
            Return False
        End If
    End Function
#End Region

    ''' <summary>
    ''' Validates first and shows any message in a box, leaving everything open and unsaved. A valid
    ''' form is saved through oParent before the code window opens, then the parent and this
    ''' control's form are closed and Escape is sent to the active window with SendKeys.
    ''' </summary>
    Private Sub cmdEditCode_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oError As String = ""

        oError = ValidateForm()
        oError = oError.Trim

        If oError.Length <> 0 Then
            MsgBox(oError, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "K2.net Studio")
            Exit Sub
        End If

        oParent.Save()
        oK2CodeItem.OpenCodeWindow()
        oParent.Close()
        Me.ParentForm.Close()
        SendKeys.Send("{ESC}")

    End Sub

    Private Sub chkRepeat2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleEnableDisable()
    End Sub

    ''' <summary>
    ''' Handles CheckedChanged, so it also runs when code sets chkRepeat1.Checked, as PopulateForm
    ''' and ToggleEnableDisable do.
    ''' </summary>
    Private Sub chkRepeat1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRepeat1.CheckedChanged
        ToggleEnableDisable()
    End Sub

    Private Sub chkTimeSpan_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleEnableDisable()
    End Sub

    ''' <summary>
    ''' Any key that is not a digit, Backspace included, blanks the whole box first. e.Handled stays
    ''' False, so the key is still passed on to the box afterwards.
    ''' </summary>
    Private Sub cboHours_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboHours.KeyPress
        If IsNumeric(e.KeyChar) = False Then
            cboHours.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same digit rule as cboHours_KeyPress, applied to the seconds box.
    ''' </summary>
    Private Sub cboSeconds_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboSeconds.KeyPress
        If IsNumeric(e.KeyChar) = False Then
            cboSeconds.Text = ""
        End If
    End Sub

    Private Sub cboMinutes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboMinutes.KeyPress
        If IsNumeric(e.KeyChar) = False Then
            cboMinutes.Text = ""
        End If
    End Sub

    Private Sub cboDays_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboDays.KeyPress
        If IsNumeric(e.KeyChar) = False Then
            cboDays.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same digit rule, applied to the date-mode minutes box.
    ''' </summary>
    Private Sub cboMinutes2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If IsNumeric(e.KeyChar) = False Then
            cboMinutes2.Text = ""
        End If
    End Sub

    Private Sub cboHours2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If IsNumeric(e.KeyChar) = False Then
            cboHours2.Text = ""
        End If
    End Sub

    Private Sub cboDays2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If IsNumeric(e.KeyChar) = False Then
            cboDays2.Text = ""
        End If
    End Sub

    Private Sub cboSeconds2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If IsNumeric(e.KeyChar) = False Then
            cboSeconds2.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Handles Click rather than CheckedChanged, so setting chkTimeSpan.Checked in code, as
    ''' PopulateForm and ToggleEnableDisable do, does not re-enter ToggleEnableDisable through this
    ''' box.
    ''' </summary>
    Private Sub chkTimeSpan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTimeSpan.Click
        ToggleEnableDisable()
    End Sub

    ''' <summary>
    ''' Like chkTimeSpan_Click, only a user click re-runs the toggle, so cboRepeat2 is enabled or
    ''' disabled to match chkRepeat2.
    ''' </summary>
    Private Sub chkRepeat2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRepeat2.Click
        ToggleEnableDisable()
    End Sub
End Class
