' Provides a Windows Forms control for editing an escalation rule held in oDefaultRule, either as
' a time span after which it fires or as a fixed date and time with an optional span, each with an
' optional repeat count, or as hand-written code. PopulateForm fills the combo boxes and copies
' the rule's settings into them, ToggleEnableDisable then keeps every control's enabled and
' cleared state consistent with the chosen options, ValidateForm checks the typed text, and
' SaveForm writes all controls back into the rule. The three public fields must be assigned before
' PopulateForm or the code buttons are used. Through ITemplateItem, the host calls IsValid, which
' reuses ValidateForm.
Imports System.ComponentModel

Public Class EscalationRuleItem
    Implements K2Utilities.TemplateController.ITemplateItem
    ''' <summary>
    ''' Host that cmdEditCode_Click saves and closes before it closes this control's own form.
    ''' </summary>
    Public oParent As K2PTI.IPTParent
    ''' <summary>
    ''' Code item whose code window is opened for manual editing and whose Code is replaced by
    ''' cmdGenCode_Click.
    ''' </summary>
    Public oK2CodeItem As K2Studio.CodeItem
    ''' <summary>
    ''' Rule edited by this control; PopulateForm reads it and SaveForm writes it, so it must be set
    ''' before either runs.
    ''' </summary>
    Public oDefaultRule As DefaultEscalationRuleObject

    ''' <summary>
    ''' Only builds the designer controls; the combo lists and rule values are filled later by
    ''' PopulateForm.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Does nothing, so nothing is populated on load; the host has to call PopulateForm.
    ''' </summary>
    Private Sub ServerEventCodeItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Has no error handling, unlike cmdEditCode_Click, so a failure in any step propagates and the
    ''' later steps are skipped.
    ''' </summary>
    Private Sub cmdEditClientScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oK2CodeItem.OpenCodeWindow()
        oParent.Save()
        oParent.Close()
        ParentForm.Close()
    End Sub

    ''' <summary>
    ''' ctr runs 0 to 10, so each repeat list holds the integers 1 to 11; items are compared by
    ''' their text when PopulateForm looks values up.
    ''' </summary>
    Public Sub PopulateRepeat()
        Dim ctr As Integer
        For ctr = 0 To 10
            cboRepeat1.Items.Add(ctr + 1)
            cboRepeat2.Items.Add(ctr + 1)

        Next
    End Sub

    ''' <summary>
    ''' Lists 1 to 60 (ctr 0 gives 1, ctr 59 gives 60); 0 is not an item, so a stored 0 is shown as
    ''' typed text instead.
    ''' </summary>
    Public Sub PopulateSeconds()
        Dim ctr As Integer
        For ctr = 0 To 59
            cboSeconds.Items.Add(ctr + 1)
            cboSeconds2.Items.Add(ctr + 1)

        Next
    End Sub

    ''' <summary>
    ''' Same 1 to 60 range as the seconds lists.
    ''' </summary>
    Public Sub PopulateMinutes()
        Dim ctr As Integer
        For ctr = 0 To 59
            cboMinutes.Items.Add(ctr + 1)
            cboMinutes2.Items.Add(ctr + 1)
        Next
    End Sub

    ''' <summary>
    ''' ctr 0 to 23 gives hours 1 to 24.
    ''' </summary>
    Public Sub PopulateHours()
        Dim ctr As Integer
        For ctr = 0 To 23
            cboHours.Items.Add(ctr + 1)
            cboHours2.Items.Add(ctr + 1)
        Next
    End Sub

    ''' <summary>
    ''' ctr 0 to 99 gives days 1 to 100; larger values can still be typed because the boxes accept
    ''' free text.
    ''' </summary>
    Public Sub PopulateDays()
        Dim ctr As Integer
        For ctr = 0 To 99
            cboDays.Items.Add(ctr + 1)
            cboDays2.Items.Add(ctr + 1)
        Next
    End Sub

    ''' <summary>
    ''' Items.Add appends without clearing, so each call adds another full set of entries; the date
    ''' picker starts at today and is overwritten only when the rule uses a date.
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
    ''' Keeps the controls consistent with the options: code mode locks the option buttons and the
    ''' selected group, while GUI mode clears and disables the inactive group so that SaveForm,
    ''' which reads every box, stores 0 for it. Setting Checked here raises CheckedChanged, whose
    ''' handlers call this method again; the nested call sees the new state and stops because
    ''' assigning an unchanged value raises no event.
    ''' </summary>
    Private Sub ToggleEnableDisable()
        Dim cControl As Control

        If optCode.Checked = True Then
            cmdEditCode.Enabled = True

            If optTimeSpan.Checked = True Then

                For Each cControl In grpTimeSpan.Controls
                    ' TypeOf binds before the comparison, so only non-label controls are disabled
                    ' and the captions stay readable.
                    If TypeOf cControl Is Label = False Then

                        cControl.Enabled = False
                    End If
                Next
            ElseIf optDate.Checked = True Then

                For Each cControl In grpDate.Controls
                    If TypeOf cControl Is Label = False Then

                        cControl.Enabled = False
                    End If
                Next
            End If

            ' With both option buttons disabled, the mode cannot be switched while optCode is
            ' selected.
            optDate.Enabled = False
            optTimeSpan.Enabled = False
        Else
            optDate.Enabled = True
            optTimeSpan.Enabled = True
            ' Covers date mode and the case where neither option is checked; the time span boxes
            ' are emptied, not just disabled.
            If Not optTimeSpan.Checked Then

                grpTimeSpan.SendToBack()
                grpDate.BringToFront()
                ' The group itself stays enabled; only its individual boxes are turned off.
                grpTimeSpan.Enabled = True

                cboDays.SelectedIndex = -1
                cboDays.Text = ""
                cboDays.Enabled = False


                cboHours.SelectedIndex = -1
                cboHours.Text = ""
                cboHours.Enabled = False

                cboMinutes.SelectedIndex = -1
                cboMinutes.Text = ""
                cboMinutes.Enabled = False

                cboSeconds.SelectedIndex = -1
                cboSeconds.Text = ""
                cboSeconds.Enabled = False

                chkRepeat1.Enabled = False
                chkRepeat1.Checked = False
                cboRepeat1.Enabled = False
                cboRepeat1.Text = ""

                cboRepeat1.SelectedIndex = -1

            ElseIf optTimeSpan.Checked Then

                ' Only the enabled flags are restored; values typed earlier were already cleared
                ' when the mode was left.
                grpTimeSpan.BringToFront()
                grpDate.SendToBack()
                grpDate.Visible = True


                cboDays.Enabled = True
                cboHours.Enabled = True
                cboMinutes.Enabled = True
                cboSeconds.Enabled = True
                chkRepeat1.Enabled = True
                cboRepeat1.Enabled = True
            End If


            ' Same clearing for the date group whenever date mode is not chosen, including the
            ' nested span and repeat controls.
            If Not optDate.Checked Then


                DatePicker.Enabled = False
                TimePicker.Enabled = False

                cboDays2.SelectedIndex = -1
                cboDays2.Text = ""
                cboDays2.Enabled = False

                cboHours2.SelectedIndex = -1
                cboHours2.Text = ""
                cboHours2.Enabled = False

                cboMinutes2.SelectedIndex = -1
                cboMinutes2.Text = ""
                cboMinutes2.Enabled = False

                cboSeconds2.SelectedIndex = -1
                cboSeconds2.Text = ""
                cboSeconds2.Enabled = False

                chkTimeSpan.Checked = False
                chkRepeat2.Checked = False
                chkTimeSpan.Enabled = False
                chkRepeat2.Enabled = False

                cboRepeat2.Enabled = False
                cboRepeat2.Text = ""

                cboRepeat2.SelectedIndex = -1

            ElseIf optDate.Checked Then


                DatePicker.Enabled = True
                TimePicker.Enabled = True
                chkTimeSpan.Enabled = True


                ' Inside date mode the span boxes depend on chkTimeSpan; unchecking it clears them
                ' and the second repeat option.
                If Not chkTimeSpan.Checked Then

                    cboDays2.SelectedIndex = -1
                    cboDays2.Text = ""
                    cboDays2.Enabled = False

                    cboHours2.SelectedIndex = -1
                    cboHours2.Text = ""
                    cboHours2.Enabled = False

                    cboMinutes2.SelectedIndex = -1
                    cboMinutes2.Text = ""
                    cboMinutes2.Enabled = False

                    cboSeconds2.SelectedIndex = -1
                    cboSeconds2.Text = ""
                    cboSeconds2.Enabled = False


                    chkRepeat2.Checked = False
                    chkRepeat2.Enabled = False

                    cboRepeat2.Enabled = False
                ElseIf chkTimeSpan.Checked Then

                    cboDays2.Enabled = True
                    cboHours2.Enabled = True
                    cboMinutes2.Enabled = True
                    cboSeconds2.Enabled = True
                    chkRepeat2.Enabled = True
                End If
            End If
            ' Runs after the group logic, so it overrides it: with time span mode and chkRepeat1
            ' unchecked, cboRepeat1 is enabled above and disabled again here.
            If chkRepeat1.Checked Then
                cboRepeat1.Enabled = True
            Else
                cboRepeat1.Enabled = False

            End If

            If chkRepeat2.Checked Then
                cboRepeat2.Enabled = True
            Else
                cboRepeat2.Enabled = False

            End If

            ' Hand-edited code is only reachable in code mode.
            cmdEditCode.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Fills the lists first, because the lookups below need the items. An empty XML string means a
    ''' new rule and defaults to time span mode; when both UseTimeSpan and UseDate are true, the
    ''' ElseIf order makes time span win.
    ''' </summary>
    Public Sub PopulateForm()
        Dim nIndex As Integer = -1

        PopulateDropDowns()
        If oDefaultRule.XML.Length = 0 Then


            optTimeSpan.Checked = True

            optDate.Checked = False


        Else

            If oDefaultRule.UseTimeSpan = False And oDefaultRule.UseDate = False Then

                optTimeSpan.Checked = True

            ElseIf oDefaultRule.UseTimeSpan Then
                ' The option is checked before the boxes are filled because its CheckedChanged
                ' runs ToggleEnableDisable, which may clear boxes; filling afterwards keeps the
                ' loaded values.
                optTimeSpan.Checked = True

                ' FindStringExact matches the value's text against the items: minutes 30 finds
                ' index 29 and selects it, while 0 or 75 is not an item and is put into Text
                ' instead.
                If cboDays.FindStringExact(oDefaultRule.TimeSpanDays) > -1 Then
                    cboDays.SelectedIndex = cboDays.FindStringExact(oDefaultRule.TimeSpanDays)

                Else
                    cboDays.Text = oDefaultRule.TimeSpanDays


                End If
                If cboHours.FindStringExact(oDefaultRule.TimeSpanHours) > -1 Then
                    cboHours.SelectedIndex = cboHours.FindStringExact(oDefaultRule.TimeSpanHours)

                Else
                    cboHours.Text = oDefaultRule.TimeSpanHours

                End If

                If cboMinutes.FindStringExact(oDefaultRule.TimeSpanMinutes) > -1 Then
                    cboMinutes.SelectedIndex = cboMinutes.FindStringExact(oDefaultRule.TimeSpanMinutes)

                Else
                    cboMinutes.Text = oDefaultRule.TimeSpanMinutes


                End If

                If cboSeconds.FindStringExact(oDefaultRule.TimeSpanSeconds) > -1 Then
                    cboSeconds.SelectedIndex = cboSeconds.FindStringExact(oDefaultRule.TimeSpanSeconds)

                Else
                    cboSeconds.Text = oDefaultRule.TimeSpanSeconds

                End If

                If oDefaultRule.UseTimeSpanRepeat Then
                    chkRepeat1.Checked = True

                    If cboRepeat1.FindStringExact(oDefaultRule.TimeSpanRepeat) > -1 Then
                        cboRepeat1.SelectedIndex = cboRepeat1.FindStringExact(oDefaultRule.TimeSpanRepeat)

                    Else
                        cboRepeat1.Text = oDefaultRule.TimeSpanRepeat


                    End If
                Else
                    chkRepeat1.Checked = False

                End If
            Else

                If oDefaultRule.UseDate Then

                    ' Checking optDate triggers a toggle while chkTimeSpan may still be unchecked,
                    ' which empties the second set of boxes before they are loaded below.
                    optDate.Checked = True


                    ' Date and time are held in separate pickers and stored as separate rule
                    ' properties.
                    DatePicker.Value = oDefaultRule.DatePart
                    TimePicker.Value = oDefaultRule.TimePart

                    'Use time span
                    If oDefaultRule.UseDateTimeSpan Then


                        ' Checking this raises a toggle that re-enables the second set of boxes
                        ' before values are placed in them.
                        chkTimeSpan.Checked = True


                        If cboDays2.FindStringExact(oDefaultRule.DateTimeSpanDays) > -1 Then
                            cboDays2.SelectedIndex = cboDays2.FindStringExact(oDefaultRule.DateTimeSpanDays)

                        Else
                            cboDays2.Text = oDefaultRule.DateTimeSpanDays

                        End If

                        If cboHours2.FindStringExact(oDefaultRule.DateTimeSpanHours) > -1 Then
                            cboHours2.SelectedIndex = cboHours2.FindStringExact(oDefaultRule.DateTimeSpanHours)

                        Else
                            cboHours2.Text = oDefaultRule.DateTimeSpanHours

                        End If

                        If cboMinutes2.FindStringExact(oDefaultRule.DateTimeSpanMinutes) > -1 Then
                            cboMinutes2.SelectedIndex = cboMinutes2.FindStringExact(oDefaultRule.DateTimeSpanMinutes)

                        Else
                            cboMinutes2.Text = oDefaultRule.DateTimeSpanMinutes

                        End If

                        If cboSeconds2.FindStringExact(oDefaultRule.DateTimeSpanSeconds) > -1 Then
                            cboSeconds2.SelectedIndex = cboSeconds2.FindStringExact(oDefaultRule.DateTimeSpanSeconds)

                        Else
                            cboSeconds2.Text = oDefaultRule.DateTimeSpanSeconds

                        End If

                        If oDefaultRule.UseDateTimeSpanRepeat Then
                            chkRepeat2.Checked = True

                            If cboRepeat2.FindStringExact(oDefaultRule.DateTimeSpanRepeat) > -1 Then
                                cboRepeat2.SelectedIndex = cboRepeat2.FindStringExact(oDefaultRule.DateTimeSpanRepeat)

                            Else
                                cboRepeat2.Text = oDefaultRule.DateTimeSpanRepeat


                            End If
                        Else
                            chkRepeat2.Checked = False

                        End If
                    End If
                End If
            End If

        End If
        ' optCode and optGUI are handled only through Click, which a programmatic Checked change
        ' does not raise, so the state is refreshed explicitly below.
        If oDefaultRule.UseCode Then
            optCode.Checked = True
        Else
            optGUI.Checked = True
        End If

        ToggleEnableDisable()

    End Sub

    ''' <summary>
    ''' Writes every field whatever the mode, turning empty text into 0. CInt throws on non-numeric
    ''' text and rounds decimals (IsNumeric accepts "2.5", CInt gives 2), so ValidateForm should run
    ''' first. When oDefaultRule is Nothing, nothing is written.
    ''' </summary>
    Public Function SaveForm() As Boolean
        Dim cControl As Control

        If Not oDefaultRule Is Nothing Then

            oDefaultRule.UseDate = optDate.Checked
            oDefaultRule.UseTimeSpan = optTimeSpan.Checked

            If cboDays.Text.Length = 0 Then
                oDefaultRule.TimeSpanDays = 0
            Else
                oDefaultRule.TimeSpanDays = CInt(cboDays.Text)
            End If

            If cboHours.Text.Length = 0 Then
                oDefaultRule.TimeSpanHours = 0
            Else
                oDefaultRule.TimeSpanHours = CInt(cboHours.Text)
            End If

            If cboMinutes.Text.Length = 0 Then
                oDefaultRule.TimeSpanMinutes = 0
            Else
                oDefaultRule.TimeSpanMinutes = CInt(cboMinutes.Text)
            End If

            If cboSeconds.Text.Length = 0 Then
                oDefaultRule.TimeSpanSeconds = 0
            Else
                oDefaultRule.TimeSpanSeconds = CInt(cboSeconds.Text)
            End If

            oDefaultRule.UseTimeSpanRepeat = chkRepeat1.Checked

            If cboRepeat1.Text.Length = 0 Then
                oDefaultRule.TimeSpanRepeat = 0
            Else
                oDefaultRule.TimeSpanRepeat = CInt(cboRepeat1.Text)
            End If

            ' Both picker values are saved even in time span mode, so the rule always carries a
            ' date and a time.
            oDefaultRule.DatePart = DatePicker.Value

            oDefaultRule.TimePart = TimePicker.Value

            oDefaultRule.UseDateTimeSpan = chkTimeSpan.Checked

            If cboDays2.Text.Length = 0 Then
                oDefaultRule.DateTimeSpanDays = 0
            Else
                oDefaultRule.DateTimeSpanDays = CInt(cboDays2.Text)
            End If

            If cboHours2.Text.Length = 0 Then
                oDefaultRule.DateTimeSpanHours = 0
            Else
                oDefaultRule.DateTimeSpanHours = CInt(cboHours2.Text)
            End If

            If cboMinutes2.Text.Length = 0 Then
                oDefaultRule.DateTimeSpanMinutes = 0
            Else
                oDefaultRule.DateTimeSpanMinutes = CInt(cboMinutes2.Text)
            End If

            If cboSeconds2.Text.Length = 0 Then
                oDefaultRule.DateTimeSpanSeconds = 0
            Else
                oDefaultRule.DateTimeSpanSeconds = CInt(cboSeconds2.Text)
            End If

            oDefaultRule.UseDateTimeSpanRepeat = chkRepeat2.Checked
            If cboRepeat2.Text.Length = 0 Then
                oDefaultRule.DateTimeSpanRepeat = 0
            Else
                oDefaultRule.DateTimeSpanRepeat = CInt(cboRepeat2.Text)
            End If

            oDefaultRule.UseCode = optCode.Checked
        End If

    End Function

    ''' <summary>
    ''' Returns the first problem found or an empty string. Only the active mode is checked, and
    ''' date mode without chkTimeSpan has no checks at all. Ranges are not checked, so "0" or "500"
    ''' passes.
    ''' </summary>
    Public Function ValidateForm() As String

        If optTimeSpan.Checked Then
            ' And evaluates all four tests; the rule needs at least one of the four boxes filled.
            If cboDays.Text.Length = 0 And cboHours.Text.Length = 0 And cboMinutes.Text.Length = 0 And cboSeconds.Text.Length = 0 Then

                Return ("Please select at least one of following: Days, Hours, Minutes or Seconds for the Escalation Rule")
            End If


            ' Empty boxes are allowed here; only non-empty, non-numeric text fails, and focus
            ' moves to that box.
            If IsNumeric(cboDays.Text) = False And cboDays.Text.Length > 0 Then
                cboDays.Focus()
                Return ("Please enter numeric values for: Days")

            End If

            If IsNumeric(cboHours.Text) = False And cboHours.Text.Length > 0 Then
                cboHours.Focus()
                Return ("Please enter numeric values for: Hours")

            End If

            If IsNumeric(cboMinutes.Text) = False And cboMinutes.Text.Length > 0 Then
                cboMinutes.Focus()
                Return ("Please enter numeric values for: Minutes")
            End If

            If IsNumeric(cboSeconds.Text) = False And cboSeconds.Text.Length > 0 Then
                cboSeconds.Focus()
                Return ("Please enter numeric values for: Seconds")

            End If

            ' The empty check comes first, so a checked repeat with no count gets this message
            ' instead of the numeric one below.
            If chkRepeat1.Checked And cboRepeat1.Text.Length = 0 Then
                Return ("Please select the number of times this escalation should repeat.")
            End If

            If chkRepeat1.Checked And IsNumeric(cboRepeat1.Text) = False Then
                cboRepeat1.Focus()
                Return ("Please enter numeric values for: Repeat")
            End If

        ElseIf optDate.Checked AndAlso chkTimeSpan.Checked Then
            If cboDays2.Text.Length = 0 And cboHours2.Text.Length = 0 And cboMinutes2.Text.Length = 0 And cboSeconds2.Text.Length = 0 Then
                Return ("Please select at least one of following: Days, Hours, Minutes or Seconds for the Escalation Rule")
            End If

            If IsNumeric(cboDays2.Text) = False And cboDays2.Text.Length > 0 Then
                cboDays2.Focus()

                Return ("Please enter numeric values for: Days")

            End If

            If IsNumeric(cboHours2.Text) = False And cboHours2.Text.Length > 0 Then
                cboHours2.Focus()

                Return ("Please enter numeric values for: Hours")

            End If

            If IsNumeric(cboMinutes2.Text) = False And cboMinutes2.Text.Length > 0 Then
                cboMinutes2.Focus()

                Return ("Please enter numeric values for: Minutes")

            End If

            If IsNumeric(cboSeconds2.Text) = False And cboSeconds2.Text.Length > 0 Then
                cboSeconds2.Focus()

                Return ("Please enter numeric values for: Seconds")

            End If

            If chkRepeat2.Checked And cboRepeat2.Text.Length = 0 Then
                Return ("Please select the number of times this escalation should repeat.")

            End If

            If chkRepeat2.Checked And IsNumeric(cboRepeat2.Text) = False Then
                cboRepeat2.Focus()
                Return ("Please enter numeric values for: Repeat")
            End If
        End If
        Return ""


    End Function


    ''' <summary>
    ''' CheckedChanged fires for the button being checked and for the one being unchecked, so
    ''' switching modes runs the toggle twice.
    ''' </summary>
    Private Sub optTimeSpan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTimeSpan.CheckedChanged
        ToggleEnableDisable()
    End Sub

    Private Sub optDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDate.CheckedChanged

        ToggleEnableDisable()

    End Sub

    ''' <summary>
    ''' Always reports False and ignores assignments, so the host never skips this item.
    ''' </summary>
    Public Property SkipMe() As Boolean Implements K2Utilities.TemplateController.ITemplateItem.SkipMe
        Get

            Return False
        End Get
        Set(ByVal Value As Boolean)
            'Do nothing
        End Set
    End Property

    ''' <summary>
    ''' The message is trimmed before the test, so a whitespace-only message counts as valid;
    ''' ErrorMessage is left untouched on success.
    ''' </summary>
    Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements K2Utilities.TemplateController.ITemplateItem.IsValid
        Dim strErrorMessage As String

        strErrorMessage = ValidateForm()
        If strErrorMessage.Trim.Length = 0 Then
            Return True

        Else
            ErrorMessage = strErrorMessage
            Return False
        End If


    End Function


    ''' <summary>
    ''' Opens the code window, saves and closes the parent, closes the hosting form, then sends
    ''' Escape to whichever window is active; a failure at any step is shown in a message box and
    ''' the later steps are skipped.
    ''' </summary>
    Private Sub cmdEditCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditCode.Click
        Try
            oK2CodeItem.OpenCodeWindow()
            oParent.Save()
            oParent.Close()
            ParentForm.Close()
            SendKeys.Send("{ESC}")
        Catch objException As Exception
            MsgBox(objException.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try
    End Sub

    ''' <summary>
    ''' Each repeat checkbox refreshes the enabled state of its count box.
    ''' </summary>
    Private Sub chkRepeat2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRepeat2.CheckedChanged
        ToggleEnableDisable()
    End Sub

    Private Sub chkRepeat1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRepeat1.CheckedChanged

        ToggleEnableDisable()
    End Sub

    ''' <summary>
    ''' Shows or hides the span boxes within date mode.
    ''' </summary>
    Private Sub chkTimeSpan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTimeSpan.CheckedChanged
        ToggleEnableDisable()
    End Sub

    ''' <summary>
    ''' Any non-digit key, Backspace included, empties the whole box; e.Handled stays False, so the
    ''' key is still passed on to the box. The repeat boxes have no such handler, so their text is
    ''' checked only by ValidateForm.
    ''' </summary>
    Private Sub cboHours_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboHours.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            cboHours.Text = ""
        End If
    End Sub

    Private Sub cboSeconds_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboSeconds.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            cboSeconds.Text = ""
        End If
    End Sub

    Private Sub cboMinutes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboMinutes.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            cboMinutes.Text = ""
        End If
    End Sub

    Private Sub cboDays_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboDays.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            cboDays.Text = ""
        End If
    End Sub

    Private Sub cboMinutes2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboMinutes2.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            cboMinutes2.Text = ""
        End If
    End Sub

    Private Sub cboHours2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboHours2.KeyPress

        If Not IsNumeric(e.KeyChar) Then
            cboHours2.Text = ""
        End If
    End Sub

    Private Sub cboDays2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboDays2.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            cboDays2.Text = ""
        End If


    End Sub

    Private Sub cboSeconds2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboSeconds2.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            cboSeconds2.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, the form is validated, saved into the rule, and the code item's existing
    ''' code is replaced with code generated from the rule and its parent's project. Cancelling or a
    ''' validation failure leaves the rule and the code unchanged.
    ''' </summary>
    Private Sub cmdGenCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenCode.Click
        Dim strErrorMessage As String
        If MsgBox("All the previously generated code will be erased, do you want to continue ?", MsgBoxStyle.OKCancel, "K2.net Studio") = MsgBoxResult.OK Then
            strErrorMessage = ValidateForm()
            If strErrorMessage.Length > 0 Then
                MsgBox(strErrorMessage, MsgBoxStyle.Information, "K2.net Studio")

            Else
                SaveForm()
                oK2CodeItem.Code = oDefaultRule.GenerateCode(oK2CodeItem.Parent.Project)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Click handlers fire only for user clicks; the toggle call also sets cmdEditCode, so the If
    ''' block only repeats its result.
    ''' </summary>
    Private Sub optCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCode.Click
        If optCode.Checked Then
            cmdEditCode.Enabled = True

        Else
            cmdEditCode.Enabled = False

        End If
        ToggleEnableDisable()
    End Sub

    ''' <summary>
    ''' Uses the same test as optCode_Click, so clicking GUI leaves cmdEditCode disabled once
    ''' optCode is cleared.
    ''' </summary>
    Private Sub optGUI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGUI.Click
        If optCode.Checked Then
            cmdEditCode.Enabled = True

        Else
            cmdEditCode.Enabled = False

        End If
        ToggleEnableDisable()
    End Sub

End Class
