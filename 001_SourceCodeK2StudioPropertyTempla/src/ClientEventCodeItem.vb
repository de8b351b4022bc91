''' <summary>
''' Provides a Windows Forms designer-built editor for one client event code item, with options for
''' client script, Exchange forms, SMTP notification, and Internet or mobile URLs. InitializeControl
''' must run first, after oK2CodeItem is set: it builds the shared ClientEventObject, parses the
''' item's PropertyTemplate.Data into it and copies its values onto the controls.
''' EnableDisableChecks, DisableGUI and the click handlers then keep the controls' Enabled states
''' consistent with the chosen mode ("code" versus "GUI") and with the checked options.
''' SaveCodeItemData copies the controls back into the same object, and cmdGenCode_Click asks that
''' object to generate the code that replaces oK2CodeItem.Code.
''' </summary>
Public Class ClientEventCodeItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Dim imgGUI As New GetImage

    End Sub

    ''' <summary>
    ''' Code item being edited; its Code, PropertyTemplate.Data and Parent (event, activity,
    ''' project) are all read through this field, so it must be assigned before InitializeControl or
    ''' any handler runs.
    ''' </summary>
    Public oK2CodeItem As K2Studio.CodeItem
    ''' <summary>
    ''' Saved and then closed when the user opens the script editor.
    ''' </summary>
    Public oParent As SourceCode.K2PTI.IPTParent
    Public GenCSharpCode As Boolean = False

#Region "Declarations"
    Private Const TABCONST As Integer = -1
    Private m_oClientEventObject As ClientEventObject
    ''' <summary>
    ''' The getter has no Return when the field is unset, so it yields Nothing until
    ''' InitializeControl or the setter assigns an object.
    ''' </summary>
    Public Overridable Property oClientEventObject() As ClientEventObject
        Get
            If Not (m_oClientEventObject Is Nothing) Then
                Return m_oClientEventObject
            End If
        End Get
        Set(ByVal Value As ClientEventObject)
            m_oClientEventObject = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' In GUI mode the options must pass ValidateData before the code window opens, and a failed
    ''' check leaves the parent open. In code mode the window opens without any checks. Either way
    ''' the parent is saved before it is closed.
    ''' </summary>
    Private Sub cmdEditClientScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEditClientScript.Click

        If optGUI.Checked Then
            If ValidateData() Then
                oK2CodeItem.OpenCodeWindow()
                oParent.Save()
                oParent.Close()
            End If
        Else
            oK2CodeItem.OpenCodeWindow()
            oParent.Save()
            oParent.Close()
        End If

    End Sub

    ''' <summary>
    ''' The dialog receives the current HTTP and Mobile checkbox states and the shared
    ''' m_oClientEventObject. InitializeForm runs after all properties are set and before
    ''' ShowDialog, and the form is disposed once the modal dialog returns.
    ''' </summary>
    Public Overridable Sub cmdSMTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSMTP.Click

        Dim frm As New SMTPNotification
        frm.WebURLSelected = chkHTTP.Checked
        frm.MobileURLSelected = chkMobile.Checked
        frm.oClientEventObject = m_oClientEventObject
        frm.oK2Event = oK2CodeItem.Parent
        frm.oK2CodeItem = oK2CodeItem
        frm.InitializeForm()
        frm.ShowDialog()
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Returns the value the caller should put back into chkScript. When switching script on
    ''' (bClientScript True) in GUI mode with a prompt, OK resets the code to an empty Main stub and
    ''' locks every other option, while Cancel returns False. When switching script off, OK resets
    ''' the stub and unlocks the checkboxes, while Cancel returns True. Example: unchecking
    ''' chkScript and pressing Cancel returns True, so chkScript_Click checks it again.
    ''' </summary>
    Protected Function EnableDisableChecks(ByVal bClientScript As Boolean, ByVal bShowClientMessage As Boolean) As Boolean

        Dim chk As CheckBox
        Dim cmd As Button
        Dim ctl As System.Windows.Forms.Control

        If bClientScript Then
            ' The prompt and the code reset happen only when the caller asks for a message and the
            ' GUI option is selected. Calls from InitializeControl and the option handlers pass
            ' False.
            If bShowClientMessage And Not optCode.Checked Then
                If MsgBox("All the Client Side Check options will be erased, do you want to continue ?", MsgBoxStyle.OKCancel, "K2.net Studio") = MsgBoxResult.OK Then
                    ' The stub signature follows the project language, so the code window always
                    ' opens on a compilable empty Main.
                    If oK2CodeItem.Parent.Project.Language = K2Studio.EnumLanguage.CSharp Then
                        oK2CodeItem.Code = "public void Main(ClientEventContext K2)" & vbCrLf
                        oK2CodeItem.Code &= "{" & vbCrLf
                        oK2CodeItem.Code &= "}" & vbCrLf
                    Else
                        oK2CodeItem.Code = "Sub Main(ByVal K2 as ClientEventContext)" & vbCrLf
                        oK2CodeItem.Code &= "End Sub" & vbCrLf
                    End If
                    ' Assigning to the function name sets the result; the final block below reads
                    ' it again to choose between the edit and generate buttons.
                    EnableDisableChecks = bClientScript
                    For Each ctl In Me.Controls
                        If TypeOf ctl Is CheckBox Then
                            chk = CType(ctl, CheckBox)
                            ' chkScript is skipped so the user can still untick it and leave
                            ' script mode.
                            If chk.Name <> "chkScript" Then
                                chk.Checked = False
                                chk.Enabled = False
                            End If
                        End If
                        If TypeOf ctl Is Button Then
                            cmd = CType(ctl, Button)
                            ' Only the script-edit button stays usable while client script is on.
                            If cmd.Name <> "cmdEditClientScript" Then
                                cmd.Enabled = False
                            Else
                                cmd.Enabled = True
                            End If
                        End If
                    Next
                    ' Exchange profile and form are cleared, not just disabled, so
                    ' SaveCodeItemData later stores empty values for them.
                    cboProfile.Enabled = False
                    cboProfile.Text = ""
                    txtExchange.Enabled = False
                    txtExchange.Text = ""
                    txtMobile.Enabled = False
                    txtInternet.Enabled = False
                    chkAllowAnyone.Checked = False
                    chkAllowAnyone.Enabled = False
                Else
                    EnableDisableChecks = False
                End If
            Else
                ' No-prompt path: applies the same lockdown as above but leaves oK2CodeItem.Code
                ' untouched.
                EnableDisableChecks = bClientScript
                For Each ctl In Me.Controls
                    If TypeOf ctl Is CheckBox Then
                        chk = CType(ctl, CheckBox)
                        If chk.Name <> "chkScript" Then
                            chk.Checked = False
                            chk.Enabled = False
                        End If
                    End If
                    If TypeOf ctl Is Button Then
                        cmd = CType(ctl, Button)
                        If cmd.Name <> "cmdEditClientScript" Then
                            cmd.Enabled = False
                        Else
                            cmd.Enabled = True
                        End If
                    End If
                    ' These statements sit inside the loop, so they repeat for every control; the
                    ' result is the same as running them once.
                    cboProfile.Enabled = False
                    cboProfile.Text = ""
                    txtExchange.Enabled = False
                    txtExchange.Text = ""
                    txtMobile.Enabled = False
                    txtInternet.Enabled = False
                    ' Re-enabled on each pass because the lines above never disable chkScript, but
                    ' this keeps it usable regardless of its prior state.
                    chkScript.Enabled = True
                    chkAllowAnyone.Checked = False
                    chkAllowAnyone.Enabled = False
                Next
            End If
        Else
            If bShowClientMessage And Not optCode.Checked Then
                If MsgBox("All the Client Side Code will be erased, do you want to continue ?", MsgBoxStyle.OKCancel, "K2.net Studio") = MsgBoxResult.OK Then
                    If oK2CodeItem.Parent.Project.Language = K2Studio.EnumLanguage.CSharp Then
                        oK2CodeItem.Code = "public void Main(ClientEventContext K2)" & vbCrLf
                        oK2CodeItem.Code &= "{" & vbCrLf
                        oK2CodeItem.Code &= "}" & vbCrLf
                    Else
                        oK2CodeItem.Code = "Sub Main(ByVal K2 as ClientEventContext)" & vbCrLf
                        oK2CodeItem.Code &= "End Sub" & vbCrLf
                    End If
                    ' After OK every checkbox is enabled and every button disabled; buttons come
                    ' back only when their checkbox is clicked again.
                    EnableDisableChecks = bClientScript
                    For Each ctl In Me.Controls
                        If TypeOf ctl Is CheckBox Then
                            chk = CType(ctl, CheckBox)
                            chk.Enabled = True
                        End If
                        If TypeOf ctl Is Button Then
                            cmd = CType(ctl, Button)
                            cmd.Enabled = False
                        End If
                    Next
                Else
                    ' Cancel keeps script mode: the function returns True and the script-edit
                    ' button stays available.
                    EnableDisableChecks = True
                    cmdEditClientScript.Enabled = True
                    cmdGenCode.Enabled = False
                End If
            Else
                ' Silent restore: every checkbox is enabled and each option's button and text
                ' field come back only if that option is still checked.
                EnableDisableChecks = bClientScript
                For Each ctl In Me.Controls
                    If TypeOf ctl Is CheckBox Then
                        chk = CType(ctl, CheckBox)
                        chk.Enabled = True
                    End If
                Next
                If Me.chkSMTP.Checked Then
                    Me.cmdSMTP.Enabled = True
                End If
                If Me.chkHTTP.Checked Then
                    Me.cmdURL.Enabled = True
                    Me.txtInternet.Enabled = True
                End If
                If Me.chkMobile.Checked Then
                    Me.cmdMobile.Enabled = True
                    Me.txtMobile.Enabled = True
                End If
                If chkExchange.Checked Then
                    cboProfile.Enabled = True
                    txtExchange.Enabled = True
                End If
            End If
        End If
        ' Disable the rest of the options if "Use Code" is checked.
        If optCode.Checked Then
            ' Code mode overrides everything above. DisableGUI locks the options, and the generate
            ' button is offered only when client script is off.
            cmdGenCode.Enabled = True
            cmdEditClientScript.Enabled = True
            DisableGUI()
            If chkScript.Checked Then
                cmdGenCode.Enabled = False
            Else
                cmdGenCode.Enabled = True
            End If
        Else
            ' In GUI mode the edit and generate buttons are mutually exclusive: editing when the
            ' result is True (script on), generating when it is False.
            If EnableDisableChecks Then
                cmdEditClientScript.Enabled = True
                cmdGenCode.Enabled = False
            Else
                cmdEditClientScript.Enabled = False
                cmdGenCode.Enabled = True
            End If
        End If
        ctl = Nothing
        chk = Nothing
        cmd = Nothing

    End Function

    ''' <summary>
    ''' Disables every checkbox and button on the control, then re-enables the generate and edit
    ''' buttons and both mode option buttons so the user can still act or switch modes. Callers
    ''' adjust cmdGenCode afterward according to chkScript.
    ''' </summary>
    Public Sub DisableGUI()

        Dim cmd As Button
        Dim chk As CheckBox
        Dim ctl As System.Windows.Forms.Control
        For Each ctl In Me.Controls
            If TypeOf ctl Is CheckBox Then
                chk = CType(ctl, CheckBox)
                chk.Enabled = False
            End If
            If TypeOf ctl Is Button Then
                cmd = CType(ctl, Button)
                cmd.Enabled = False
            End If
        Next
        cboProfile.Enabled = False
        txtExchange.Enabled = False
        cmdGenCode.Enabled = True
        cmdEditClientScript.Enabled = True
        txtInternet.Enabled = False
        txtMobile.Enabled = False
        optCode.Enabled = True
        optGUI.Enabled = True

    End Sub

    ''' <summary>
    ''' Declared without a return type and never assigns one, so it returns Nothing. It replaces
    ''' m_oClientEventObject on each call, discarding unsaved edits held in the previous object.
    ''' </summary>
    Public Overridable Function InitializeControl()

        m_oClientEventObject = New ClientEventObject(Me.oK2CodeItem.Parent.Activity.Process)
        ' Default the code
        If oK2CodeItem.Code.Length = 0 Then
            If oK2CodeItem.Parent.Project.Language = K2Studio.EnumLanguage.CSharp Then
                oK2CodeItem.Code = "public void Main(ClientEventContext K2)" & vbCrLf
                oK2CodeItem.Code &= "{" & vbCrLf
                oK2CodeItem.Code &= "}" & vbCrLf
            Else
                oK2CodeItem.Code = "Sub Main(ByVal K2 as ClientEventContext)" & vbCrLf
                oK2CodeItem.Code &= "End Sub" & vbCrLf
            End If
        End If

        ' Any failure from here on is reported in a message. The controls stay partly filled.
        Try
            m_oClientEventObject.XML = oK2CodeItem.PropertyTemplate.Data
            chkScript.Checked = m_oClientEventObject.ClientSideCode
            cmdEditClientScript.Enabled = m_oClientEventObject.ClientSideCode
            chkExchange.Checked = m_oClientEventObject.Exchange
            cboProfile.Enabled = m_oClientEventObject.Exchange
            cboProfile.Text = m_oClientEventObject.ExchangeProfile

            txtExchange.Text = m_oClientEventObject.ExchangeForm
            txtExchange.Enabled = m_oClientEventObject.Exchange

            ' Profile names are appended after the stored profile text has been set.
            PopulateProfiles()
            chkSMTP.Checked = m_oClientEventObject.SMTPNotification
            cmdSMTP.Enabled = m_oClientEventObject.SMTPNotification
            chkHTTP.Checked = m_oClientEventObject.HttpLink
            cmdURL.Enabled = m_oClientEventObject.HttpLink
            txtInternet.Text = m_oClientEventObject.HttpURL
            chkMobile.Checked = m_oClientEventObject.MobileLink
            cmdMobile.Enabled = m_oClientEventObject.MobileLink
            txtMobile.Text = m_oClientEventObject.MobileURL
            ' The checkbox holds the inverse of VerifyCredentials; SaveCodeItemData inverts it
            ' back.
            chkAllowAnyone.Checked = Not (m_oClientEventObject.VerifyCredentials)

            optCode.Checked = m_oClientEventObject.UseCode
            optGUI.Checked = Not m_oClientEventObject.UseCode

            ' An item with no stored template data starts with client script selected, so the call
            ' below locks the other options.
            If oK2CodeItem.PropertyTemplate.Data.Length = 0 Then
                chkScript.Checked = True
            End If
            ' Passing False means loading never prompts the user or overwrites the code.
            Me.EnableDisableChecks(Me.chkScript.Checked, False)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Function

    ''' <summary>
    ''' Each call appends to cboProfile without clearing it, so a second call lists every name
    ''' twice. Any failure while fetching names is swallowed, leaving the list as it was.
    ''' </summary>
    Public Sub PopulateProfiles()

        Dim i As Integer
        Dim oProfileName As New SourceCode.K2Utilities.OrgForms
        Dim sc As System.Collections.Specialized.StringCollection

        Try
            sc = oProfileName.GetProfileNames
            For i = 0 To sc.Count - 1
                cboProfile.Items.Add(sc.Item(i))
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies every option from the controls into m_oClientEventObject and returns Nothing. If
    ''' InitializeControl has not run, the field is Nothing and the resulting exception is shown as
    ''' a message.
    ''' </summary>
    Public Function SaveCodeItemData()

        Try
            m_oClientEventObject.ClientSideCode = chkScript.Checked
            m_oClientEventObject.SMTPNotification = chkSMTP.Checked
            m_oClientEventObject.HttpLink = chkHTTP.Checked
            m_oClientEventObject.HttpURL = txtInternet.Text
            m_oClientEventObject.MobileLink = chkMobile.Checked
            m_oClientEventObject.MobileURL = txtMobile.Text
            m_oClientEventObject.Exchange = chkExchange.Checked
            m_oClientEventObject.ExchangeProfile = cboProfile.Text
            m_oClientEventObject.ExchangeForm = txtExchange.Text
            m_oClientEventObject.VerifyCredentials = Not (chkAllowAnyone.Checked)

            m_oClientEventObject.UseCode = optCode.Checked
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
        End Try

    End Function

    Private Sub chkScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkScript.Click

        ' Checked has already toggled when Click fires; the new state is passed in and the
        ' returned value written back, so a cancelled prompt undoes the click.
        chkScript.Checked = EnableDisableChecks(chkScript.Checked, True)

    End Sub

    ''' <summary>
    ''' Opens the URL editor modally with the current Internet URL; no value is read back from the
    ''' dialog in this method.
    ''' </summary>
    Private Sub cmdURL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdURL.Click

        Dim frm As New frmURLEditor
        frm.CallingControl = cmdURL
        frm.CallingForm = Me
        frm.strURL = txtInternet.Text
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing

    End Sub

    ''' <summary>
    ''' Same as cmdURL_Click but for the mobile URL and its button.
    ''' </summary>
    Private Sub cmdMobile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMobile.Click

        Dim frm As New frmURLEditor
        frm.CallingControl = cmdMobile
        frm.CallingForm = Me
        frm.strURL = txtMobile.Text
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing

    End Sub

    Private Sub chkMobile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMobile.Click

        ' Ignores clicks while the checkbox is disabled, such as when script or code mode has
        ' locked the options.
        If chkMobile.Enabled = False Then Exit Sub
        If Me.chkMobile.Checked Then
            cmdMobile.Enabled = True
            txtMobile.Enabled = True
        Else
            cmdMobile.Enabled = False
            ' Unchecking clears the URL so a stale value is not saved or generated.
            txtMobile.Text = ""
            txtMobile.Enabled = False
        End If

    End Sub

    Private Sub chkHTTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHTTP.Click

        If chkHTTP.Enabled = False Then Exit Sub
        If Me.chkHTTP.Checked Then
            cmdURL.Enabled = True
            txtInternet.Enabled = True
        Else
            cmdURL.Enabled = False
            txtInternet.Text = ""
            txtInternet.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Unlike the HTTP and Mobile handlers there is no Enabled guard here. Unchecking clears both
    ''' the profile and the form name.
    ''' </summary>
    Private Sub chkExchange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExchange.Click

        If Me.chkExchange.Checked Then
            cmdExchange.Enabled = True
            cboProfile.Enabled = True
            txtExchange.Enabled = True
        Else
            cmdExchange.Enabled = False
            cboProfile.Enabled = False
            cboProfile.Text = ""
            txtExchange.Text = ""
            txtExchange.Enabled = False
        End If

    End Sub

    Private Sub chkSMTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSMTP.Click

        If Me.chkSMTP.Checked Then
            Me.cmdSMTP.Enabled = True
        Else
            Me.cmdSMTP.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' The form and profile names are copied only when the dialog closes with OK.
    ''' </summary>
    Private Sub cmdExchange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExchange.Click

        Dim frm As New OrganizationalForms
        If frm.ShowDialog = DialogResult.OK Then
            txtExchange.Text = frm.OrgFormName
            cboProfile.Text = frm.ProfileName
        End If
        frm.Dispose()
        frm = Nothing

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which shows a message, focuses
    ''' the related control and returns False. Example: SMTP checked with both HTTP and Mobile
    ''' unchecked passes the first five checks and fails at the SMTP rule.
    ''' </summary>
    Public Function ValidateData() As Boolean

        If chkHTTP.Checked And txtInternet.Text.Length = 0 Then
            MsgBox("Please enter the Internet URL", MsgBoxStyle.Information, "K2.net Studio")
            cmdURL.Focus()
            Return False
        End If
        If Me.chkMobile.Checked And txtMobile.Text.Length = 0 Then
            MsgBox("Please enter the Mobile URL", MsgBoxStyle.Information, "K2.net Studio")
            cmdMobile.Focus()
            Return False
        End If
        If Me.chkExchange.Checked And cboProfile.Text.Length = 0 Then
            MsgBox("Please select the Exchange Profile", MsgBoxStyle.Information, "K2.net Studio")
            cboProfile.Focus()
            Return False
        End If
        ' Focus goes to cmdExchange because the form name is filled from the Organizational Forms
        ' dialog.
        If Me.chkExchange.Checked And txtExchange.Text.Length = 0 Then
            MsgBox("Please enter the Exchange Forms", MsgBoxStyle.Information, "K2.net Studio")
            cmdExchange.Focus()
            Return False
        End If
        If Me.chkExchange.Checked And Not (IsExchangeRefAdded()) Then
            MsgBox("Please add the MAPI Object reference to this project (""CDO.dll"")." & vbCrLf & _
                            "To Install this component, add the Exchange Collaborative objects.", MsgBoxStyle.Information, "K2.net Studio")
            cmdExchange.Focus()
            Return False
        End If
        If Me.chkSMTP.Checked And (Me.chkHTTP.Checked = False And Me.chkMobile.Checked = False) Then
            MsgBox("Please select either a Mobile or Internet URL", MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End If
        ' Fails only when all five options are unchecked.
        If Me.chkExchange.Checked = False And Me.chkHTTP.Checked = False And Me.chkMobile.Checked = False And Me.chkSMTP.Checked = False And chkScript.Checked = False Then
            MsgBox("Please select at least one option for this Client Event Item", MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Switching to code mode locks the options and always offers the edit button. Switching away
    ''' restores them silently through EnableDisableChecks, then disables the edit button.
    ''' </summary>
    Private Sub optCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCode.Click

        If optCode.Checked Then
            Me.DisableGUI()
            If Me.chkScript.Checked Then
                Me.cmdGenCode.Enabled = False
            Else
                Me.cmdGenCode.Enabled = True
            End If
            Me.cmdEditClientScript.Enabled = True
        Else
            Me.EnableDisableChecks(Me.chkScript.Checked, False)
            Me.cmdEditClientScript.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Mirror of optCode_Click: GUI mode restores the options silently and makes edit and generate
    ''' mutually exclusive according to chkScript. Otherwise it locks the options as in code mode.
    ''' </summary>
    Private Sub optGUI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optGUI.Click
        If optGUI.Checked Then
            EnableDisableChecks(chkScript.Checked, False)
            If chkScript.Checked Then
                cmdEditClientScript.Enabled = True
                cmdGenCode.Enabled = False
            Else
                cmdEditClientScript.Enabled = False
                cmdGenCode.Enabled = True
            End If

        Else
            DisableGUI()
            If chkScript.Checked Then
                cmdGenCode.Enabled = False
            Else
                cmdGenCode.Enabled = True
            End If
            cmdEditClientScript.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Existing code is replaced only after the user confirms and validation passes.
    ''' SaveCodeItemData must run first so GenerateEventCode works from the current control values.
    ''' </summary>
    Public Overridable Sub cmdGenCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenCode.Click

        If MsgBox("All the previously generated code will be erased, do you want to continue ?", MsgBoxStyle.OKCancel, "K2.net Studio") = MsgBoxResult.OK Then
            If ValidateData() Then
                SaveCodeItemData()
                oK2CodeItem.Code = m_oClientEventObject.GenerateEventCode(oK2CodeItem.Parent.Project())
            End If
        End If

    End Sub

    ''' <summary>
    ''' Compares each project reference's trimmed, lower-cased name with the expected interop
    ''' assembly name. Any exception while reading references is shown and treated as not found.
    ''' </summary>
    Public Function IsExchangeRefAdded() As Boolean

        Dim iIterator As Integer
        ' check to see if we have the references
        Dim oProject As K2Studio.Project
        oProject = oK2CodeItem.Parent.Project()
        Try
            For iIterator = 0 To oProject.References.Count - 1
                If oProject.References.Item(iIterator).Name.Trim.ToLower = "interop.mapi.dll" Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "K2.net Studio")
            Return False
        End Try

    End Function

End Class
