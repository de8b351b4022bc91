' Part 001's event and escalation pages in part 004's property sheet, reached as the studio host
' reaches them: `sheet Event|Escalation <Template>` runs the template (its wizard is driven here),
' then opens the sheet. The test edits a page as a user would, presses OK and checks what the
' page's Save wrote into the event or escalation. Dialogs are driven by TemplateTests.Driver.
Public Class PageTests

    ''' <summary>
    ''' Searches the whole control tree under the parent, because Find is called with
    ''' searchAllChildren True, so nested panels and group boxes are covered. When names repeat, the
    ''' first match wins. No match fails the test with both names in the message. A match of another
    ''' type makes the CType cast throw, which also fails the test.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(ByVal oParent As Control, ByVal strName As String) As T
        Dim oFound As Control() = oParent.Controls.Find(strName, True)
        Assert.True(oFound.Length > 0, strName & " on " & oParent.Name)
        Return CType(oFound(0), T)
    End Function

    ' A user's click on an enabled control: a check box or radio button changes state first, then
    ' the Click handlers run.
    Private Shared Sub UserClick(ByVal oParent As Control, ByVal strName As String)
        ' The Enabled and Visible check stops a test from pressing a control that a user could not
        ' reach. The click goes through TemplateTests.Raise with the OnClick name, so the same
        ' helper serves buttons, check boxes and radio buttons.
        Dim oControl As Control = Ctl(Of Control)(oParent, strName)
        Assert.True(oControl.Enabled AndAlso oControl.Visible, strName & " is disabled or hidden")
        TemplateTests.Raise(oControl, "OnClick", EventArgs.Empty)
    End Sub

    ' Selects an item of a combo or list box by its text.
    Private Shared Sub Choose(ByVal oParent As Control, ByVal strName As String, ByVal strItem As String)
        ' oList is typed Object, so the next calls bind late. FindStringExact and SelectedIndex
        ' are then taken from the actual ComboBox or ListBox, which lets one helper serve both
        ' kinds of list.
        Dim oList As Object = Ctl(Of ListControl)(oParent, strName)
        oList.SelectedIndex = oList.FindStringExact(strItem)
        ' FindStringExact returns -1 when no item has exactly that text. Assigning -1 clears the
        ' selection, and this assert then fails with the item and box named.
        Assert.True(oList.SelectedIndex >= 0, strItem & " in " & strName)
    End Sub

    ' Selects the sheet's page by its label in the tree and returns the page's control.
    Private Shared Function ShowPage(ByVal oSheet As Form, ByVal strPage As String) As Control
        ' Only the children of the tree's first root node are searched, so every page label must
        ' sit one level under that root. If two children share a label, the later one ends up
        ' selected.
        Dim oTree As TreeView = Ctl(Of TreeView)(oSheet, "K2Tree")
        For Each oNode As TreeNode In oTree.Nodes(0).Nodes
            If oNode.Text = strPage Then oTree.SelectedNode = oNode
        Next
        ' If no label matched, SelectedNode keeps its earlier value or is Nothing. Either way the
        ' test stops here instead of returning the wrong page.
        Assert.Equal(strPage, oTree.SelectedNode.Text)
        ' Tag is Object, so GetControl is bound late. Every page node's Tag must carry an object
        ' with a GetControl method that returns the page's control.
        Return oTree.SelectedNode.Tag.GetControl()
    End Function

    Private Shared Sub PressOK(ByVal oSheet As Form)
        ' The sheet's Save runs behind this button. PerformClick does nothing when the button
        ' cannot be selected, so a disabled OK saves nothing.
        Ctl(Of Button)(oSheet, "OK_cmd").PerformClick()
    End Sub

    Private Shared Sub Answer(ByVal oBox As Form)
        ' Accepts a message box by pressing its OK button. Tests use it both for the prompts that
        ' follow a click and for the refusals shown on OK.
        TemplateTests.Press(oBox, "OK")
    End Sub

    ' The stand-in studio's code window: the user types the code and closes it.
    Private Shared Function TypeCode(ByVal strCode As String) As Action(Of Form)
        ' The text goes into the form's first control, so the editor's text area must be
        ' Controls(0). Closing the form is the only step taken after typing. The assertions that
        ' read back the typed code depend on closing being enough to pass the text on.
        Return Sub(f)
                   f.Controls(0).Text = strCode
                   f.Close()
               End Sub
    End Function

    Private Shared Function Sheet(ByVal oApp As K2Studio.Application, ByVal strObject As String, ByVal strTemplate As String) As Action
        ' Wrapped in an Action so the Driver can register its handlers before the first form
        ' opens. The argument array repeats the verb as element 0, followed by the object kind and
        ' the template name.
        Return Sub() SheetVerbs.Run(oApp, "sheet", {"sheet", strObject, strTemplate})
    End Function

    Private Shared Function MailWizard() As TemplateTests.Driver
        ' One handler per wizard form name. Only the first mail page enters anything, and the
        ' subject it sets is the text the first test later reads back from the sheet.
        Return New TemplateTests.Driver() _
            .On("ServerMailWelcome", AddressOf TemplateTests.NextPage) _
            .On("ServerMailWiz1", TemplateTests.MailPage("Order approved")) _
            .On("ServerMailWiz2", AddressOf TemplateTests.NextPage) _
            .On("ServerMailSummary", AddressOf TemplateTests.NextPage)
    End Function

    Private Shared Function EventOf(ByVal oApp As K2Studio.Application) As K2Studio.Event
        ' Assumes the template added its event as the first event of the sample activity. Any
        ' other event placed ahead of it would be returned instead.
        Return Host.SampleActivity(oApp).Events(0)
    End Function

    <Fact>
    Public Sub ServerMailPage_EditedAndPicked_SaveRegeneratesTheMail()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        ' Assigned inside the handler because the handler only runs during Run. Reading txtSubject
        ' before the edit shows that the page loaded what the wizard saved.
        Dim strLoaded As String = ""
        Call MailWizard() _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Event Item")
                                 Assert.IsType(Of ServerMailCodeItem)(oPage)
                                 strLoaded = Ctl(Of TextBox)(oPage, "txtSubject").Text
                                 Ctl(Of TextBox)(oPage, "txtSubject").Text = "Order shipped"
                                 ' cmdEmailAddress opens the DataBrowser, which the handler below
                                 ' answers. PressOK runs only after this click returns, so the
                                 ' picked field is already on the page when Save runs.
                                 UserClick(oPage, "cmdEmailAddress")
                                 PressOK(f)
                             End Sub) _
            .On("DataBrowser", Sub(f) TemplateTests.Pick(f, "AdminEmail")) _
            .Run(Sheet(oApp, "Event", "ServerMailEvent"))

        Assert.Equal("Order approved", strLoaded)
        ' Save writes to two places: the generated code and the property template XML. The checks
        ' cover the subject in both, plus the picked address in the code.
        With EventOf(oApp).CodeItem
            Assert.Contains("strSubject = ""Order shipped""", .Code)
            Assert.Contains("AdminEmail", .Code)
            Assert.Contains("<Subject Type=""Property"">Order shipped</Subject>", .PropertyTemplate.Data)
        End With
    End Sub

    <Fact>
    Public Sub ServerMailPage_CodeMode_EditCodeKeepsTheHandWrittenCode()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Call MailWizard() _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Event Item")
                                 ' Switching to code mode disables the design fields, as the next
                                 ' assert checks, and leaves the code editor as the way to change
                                 ' the event.
                                 UserClick(oPage, "optCode")
                                 Assert.False(Ctl(Of TextBox)(oPage, "txtSubject").Enabled)
                                 ' This handler ends without pressing OK. The assertions below
                                 ' still expect the typed text and UseCode True in the event.
                                 UserClick(oPage, "cmdEditClientScript")
                             End Sub) _
            .On("Code", TypeCode("Sub Main(ByVal K2 As ServerEventContext)" & vbCrLf & "End Sub")) _
            .Run(Sheet(oApp, "Event", "ServerMailEvent"))

        With EventOf(oApp).CodeItem
            ' Equal rather than Contains: the typed code must arrive character for character, with
            ' nothing generated added around it.
            Assert.Equal("Sub Main(ByVal K2 As ServerEventContext)" & vbCrLf & "End Sub", .Code)
            Assert.Contains("<UseCode Type=""Property"">True</UseCode>", .PropertyTemplate.Data)
        End With
    End Sub

    ' Client Side unticked (its prompt answered), then web and mobile links, an SMTP notice and
    ' anyone-may-finish.
    Private Shared Function ClientOptions(ByVal oMore As Action(Of Control)) As Action(Of Form)
        ' Unticking chkScript raises a prompt, which each caller answers through its message-box
        ' handler. oMore runs after the untick and before OK, so the caller's options are set and
        ' saved with client script off.
        Return Sub(f)
                   Dim oPage As Control = ShowPage(f, "Event Item")
                   Assert.IsType(Of ClientEventCodeItem)(oPage)
                   UserClick(oPage, "chkScript")
                   oMore(oPage)
                   PressOK(f)
               End Sub
    End Function

    <Fact>
    Public Sub ClientEventPage_LinksAndNotification_SaveWritesClientCode()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Call New TemplateTests.Driver() _
            .On("PropSheet", ClientOptions(Sub(p)
                                               ' Each link is ticked before its editor button is
                                               ' clicked. The asserts below expect the first URL as
                                               ' HttpURL and the second as MobileURL, so the two
                                               ' frmURLEditor handlers must be used in the order
                                               ' cmdURL and cmdMobile open their editors.
                                               UserClick(p, "chkHTTP")
                                               UserClick(p, "cmdURL")
                                               UserClick(p, "chkMobile")
                                               UserClick(p, "cmdMobile")
                                               UserClick(p, "chkSMTP")
                                               UserClick(p, "cmdSMTP")
                                               UserClick(p, "chkAllowAnyone")
                                           End Sub)) _
            .On("K2.net Studio", AddressOf Answer) _
            .On("frmURLEditor", Sub(f)
                                    Ctl(Of TextBox)(f, "txtURL").Text = "http://intranet/approve.aspx"
                                    Ctl(Of Button)(f, "cmdOK").PerformClick()
                                End Sub) _
            .On("frmURLEditor", Sub(f)
                                    Ctl(Of TextBox)(f, "txtURL").Text = "http://m.intranet/approve.aspx?lang=en"
                                    Ctl(Of Button)(f, "cmdOK").PerformClick()
                                End Sub) _
            .On("SMTPNotification", Sub(f)
                                        Ctl(Of TextBox)(f, "txtFrom").Text = "k2@localhost"
                                        Ctl(Of TextBox)(f, "txtSubject").Text = "Please approve"
                                        Ctl(Of Button)(f, "cmdOK").PerformClick()
                                    End Sub) _
            .Run(Sheet(oApp, "Event", "ClientEvent"))

        With EventOf(oApp).CodeItem
            ' Save appends sn={SERIALNO} to each link. It uses "?" when the URL has no query and
            ' "&" when it already has one, which the XML stores as &amp;. The first URL gets
            ' "?sn=", and the second, which already has a query, gets "&amp;sn=".
            Assert.Contains("<HttpURL>http://intranet/approve.aspx?sn={SERIALNO}</HttpURL>", .PropertyTemplate.Data)
            Assert.Contains("<MobileURL>http://m.intranet/approve.aspx?lang=en&amp;sn={SERIALNO}</MobileURL>", .PropertyTemplate.Data)
            ' Ticking chkAllowAnyone is saved as VerifyCredentials false.
            Assert.Contains("<VerifyCredentials>false</VerifyCredentials>", .PropertyTemplate.Data)
            Assert.Contains("http://intranet/approve.aspx?sn={SERIALNO}", .Code)
            ' The SMTP notice shows up in the code as a call taking K2, with the subject typed
            ' into SMTPNotification.
            Assert.Contains("SMTPFunction(K2)", .Code)
            Assert.Contains("Please approve", .Code)
        End With
    End Sub

    ' Exchange ticked, a mail profile of the MAPI stand-in chosen and the Outlook form typed (the
    ' page's "..." button to OrganizationalForms is hidden in its designer).
    Private Shared Sub ExchangeForm(ByVal oPage As Control)
        ' Exchange is ticked before the profile and form are set, so both are entered with it on.
        ' Whether Save then accepts them depends on the project's references, as the tests below
        ' show.
        UserClick(oPage, "chkExchange")
        Choose(oPage, "cboProfile", "Approvals")
        Ctl(Of TextBox)(oPage, "txtExchange").Text = "IPM.Note.Approval"
    End Sub

    <Fact>
    Public Sub ClientEventPage_ExchangeForm_SaveWritesFormAndProfile()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        ' Gives the sample project the Interop.MAPI reference before the sheet opens. The test at
        ' 208 runs the same page steps without this reference, and Save refuses them.
        Host.SampleProject(oApp).References.Add("Interop.MAPI.dll", "Interop.MAPI", False)
        Call New TemplateTests.Driver() _
            .On("PropSheet", ClientOptions(AddressOf ExchangeForm)) _
            .On("K2.net Studio", AddressOf Answer) _
            .Run(Sheet(oApp, "Event", "ClientEvent"))

        With EventOf(oApp).CodeItem
            Assert.Contains("<ExchangeForm>IPM.Note.Approval</ExchangeForm>", .PropertyTemplate.Data)
            Assert.Contains("<ExchangeProfile>Approvals</ExchangeProfile>", .PropertyTemplate.Data)
            ' The form name must reach the generated code as well as the property data.
            Assert.Contains("IPM.Note.Approval", .Code)
        End With
    End Sub

    <Fact>
    Public Sub ClientEventPage_UntickCancelled_KeepsClientCodeEditable()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        ' Both flags are captured inside the handler, because the buttons can only be read while
        ' the sheet is open.
        Dim bEdit, bGenerate As Boolean
        Call New TemplateTests.Driver() _
            .On("PropSheet", Sub(f) UserClick(ShowPage(f, "Event Item"), "chkScript")) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "Cancel")) _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Event Item")
                                 bEdit = Ctl(Of Button)(oPage, "cmdEditClientScript").Enabled
                                 bGenerate = Ctl(Of Button)(oPage, "cmdGenCode").Enabled
                                 Ctl(Of Button)(f, "Cancel_cmd").PerformClick()
                             End Sub) _
            .Run(Sheet(oApp, "Event", "ClientEvent"))

        ' With the untick cancelled, client script stays on: the code editor stays available and
        ' code generation stays off.
        Assert.True(bEdit)
        Assert.False(bGenerate)
    End Sub

    <Fact>
    Public Sub ClientEventPage_ExchangeWithoutMapiReference_IsRefused()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim strMessage As String = ""
        Dim bOpen As Boolean
        ' ClientOptions unticks chkScript, so the first message-box handler answers that prompt.
        ' The second captures the refusal shown when OK finds Exchange but no MAPI reference.
        Call New TemplateTests.Driver() _
            .On("PropSheet", ClientOptions(AddressOf ExchangeForm)) _
            .On("K2.net Studio", AddressOf Answer) _
            .On("K2.net Studio", Sub(f)
                                     strMessage = TemplateTests.MessageText(f)
                                     Answer(f)
                                 End Sub) _
            .On("PropSheet", Sub(f)
                                 ' Visible still being True after the refusal shows that the OK
                                 ' press did not close the sheet.
                                 bOpen = f.Visible
                                 Ctl(Of Button)(f, "Cancel_cmd").PerformClick()
                             End Sub) _
            .Run(Sheet(oApp, "Event", "ClientEvent"))

        Assert.StartsWith("Please add the MAPI Object reference", strMessage)
        Assert.True(bOpen)
        ' The property data read after the sheet closes still equals the empty string, because OK
        ' was refused and Cancel_cmd then closed the sheet.
        Assert.Equal("", EventOf(oApp).CodeItem.PropertyTemplate.Data)
    End Sub

    <Fact>
    Public Sub ClientEventPage_LegacyData_IsConvertedOnSave()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        ' The event is taken from SampleObject and fed older-shaped XML directly, with no wizard
        ' run. HTTP is stored as an element with a Checked attribute, and the URL already carries
        ' its serial number.
        Dim oEvent As K2Studio.Event = SheetVerbs.SampleObject(oApp, "Event", "ClientEvent")
        oEvent.CodeItem.PropertyTemplate.Data = "<ClientEvent><HTTP Checked=""True"">http://old/page.aspx?sn={SERIALNO}</HTTP><Exchange Checked=""False"" /><UseCode Checked=""False"" /></ClientEvent>"
        Dim bHttp As Boolean
        Call New TemplateTests.Driver() _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Event Item")
                                 bHttp = Ctl(Of CheckBox)(oPage, "chkHTTP").Checked
                                 PressOK(f)
                             End Sub) _
            .Run(Sub() SheetVerbs.RunPlugIn("IxreNo", "IxreNo.Event", oEvent))

        ' The legacy Checked attribute must load as a ticked chkHTTP. Save must then rewrite it as
        ' HttpURL and put the same URL into the regenerated code.
        Assert.True(bHttp)
        Assert.Contains("<HttpURL>http://old/page.aspx?sn={SERIALNO}</HttpURL>", oEvent.CodeItem.PropertyTemplate.Data)
        Assert.Contains("http://old/page.aspx?sn={SERIALNO}", oEvent.CodeItem.Code)
    End Sub

    <Fact>
    Public Sub ServerEventPage_EditCodeWritesTheCode()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Call New TemplateTests.Driver() _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Event Item")
                                 ' A plain server event gets its own page class. Its code is
                                 ' entered only through the editor, which TypeCode fills.
                                 Assert.IsType(Of ServerEventCodeItem)(oPage)
                                 UserClick(oPage, "cmdEditClientScript")
                             End Sub) _
            .On("Code", TypeCode("Sub Main(Byval K2 as ServerEventContext)" & vbCrLf & vbTab & "K2.Synchronous = False" & vbCrLf & "End Sub")) _
            .Run(Sheet(oApp, "Event", "ServerEvent"))

        ' Contains rather than Equal: the check only needs the typed statement to be present in
        ' the event's code.
        Assert.Contains("K2.Synchronous = False", EventOf(oApp).CodeItem.Code)
    End Sub

    Private Shared Function EscalationOf(ByVal oApp As K2Studio.Application) As K2Studio.Escalation
        ' Like EventOf: the template's escalation is expected first among the sample activity's
        ' escalations.
        Return Host.SampleActivity(oApp).Escalations(0)
    End Function

    Private Shared Function MailEscalationWizard() As TemplateTests.Driver
        ' The rule handler's "2" shows up later as the loaded cboHours value and as "Hours as
        ' integer = 2" in the code, so it sets the rule's hours.
        Return New TemplateTests.Driver() _
            .On("EscalationMailWelcome", TemplateTests.Welcome("Remind")) _
            .On("WizardEscalationRuleItem", TemplateTests.Rule("2", New List(Of String))) _
            .On("ServerMailWiz1", TemplateTests.MailPage("Still waiting")) _
            .On("ServerMailWiz2", AddressOf TemplateTests.NextPage) _
            .On("EscalationMailSummary", AddressOf TemplateTests.NextPage)
    End Function

    <Fact>
    Public Sub EscalationRulePage_DateWithRepeatingSpan_SaveWritesTheRule()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim strLoaded As String = ""
        Call MailEscalationWizard() _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Escalation Rule")
                                 Assert.IsType(Of EscalationRuleItem)(oPage)
                                 ' Captured before any edit, to show that the page loaded the
                                 ' hours chosen in the wizard.
                                 strLoaded = Ctl(Of ComboBox)(oPage, "cboHours").Text
                                 UserClick(oPage, "optDate")
                                 Ctl(Of DateTimePicker)(oPage, "DatePicker").Value = New Date(2030, 1, 15)
                                 ' Only the time part of this value is used. 14:30 is written to
                                 ' the code in a 12-hour form, as 02:30:00 PM.
                                 Ctl(Of DateTimePicker)(oPage, "TimePicker").Value = New Date(2030, 1, 15, 14, 30, 0)
                                 ' The time span adds hours on top of the date: cboHours2 at 4
                                 ' becomes "Hours as integer = 4". chkRepeat2 with 3 passes 3 as
                                 ' the last argument of SetEscalationRule.
                                 UserClick(oPage, "chkTimeSpan")
                                 Choose(oPage, "cboHours2", "4")
                                 UserClick(oPage, "chkRepeat2")
                                 Choose(oPage, "cboRepeat2", "3")
                                 PressOK(f)
                             End Sub) _
            .Run(Sheet(oApp, "Escalation", "EMailEscalation"))

        Assert.Equal("2", strLoaded)
        With EscalationOf(oApp).Rule
            ' Concatenating a Date that has no time part gives its short date text in the running
            ' culture. The expected string therefore follows the machine's date format, while the
            ' time text stays fixed.
            Assert.Contains("Dim DateTime as DateTime = """ & New Date(2030, 1, 15) & " 02:30:00 PM""", .Code)
            Assert.Contains("Dim Hours as integer = 4", .Code)
            Assert.Contains("K2.SetEscalationRule(DateTime, Days, Hours, Minutes, Seconds,3)", .Code)
            Assert.Contains("<UseDate Type=""Property"">True</UseDate>", .PropertyTemplate.Data)
        End With
    End Sub

    <Fact>
    Public Sub EscalationRulePage_NoTime_IsRefusedAndKeepsTheRule()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim strMessage As String = ""
        Dim bOpen As Boolean
        Call MailEscalationWizard() _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Escalation Rule")
                                 ' Each box is cleared both by selection and by text, so neither a
                                 ' chosen item nor typed text leaves a value for the check on OK.
                                 For Each strBox As String In {"cboDays", "cboHours", "cboMinutes", "cboSeconds"}
                                     Ctl(Of ComboBox)(oPage, strBox).SelectedIndex = -1
                                     Ctl(Of ComboBox)(oPage, strBox).Text = ""
                                 Next
                                 PressOK(f)
                             End Sub) _
            .On("K2.net Studio", Sub(f)
                                     strMessage = TemplateTests.MessageText(f)
                                     Answer(f)
                                 End Sub) _
            .On("PropSheet", Sub(f)
                                 ' The refusal must leave the sheet open. After Cancel, the rule
                                 ' must still hold the wizard's hours of 2, so nothing was saved.
                                 bOpen = f.Visible
                                 Ctl(Of Button)(f, "Cancel_cmd").PerformClick()
                             End Sub) _
            .Run(Sheet(oApp, "Escalation", "EMailEscalation"))

        Assert.Equal("Please select at least one of following: Days, Hours, Minutes or Seconds for the Escalation Rule", strMessage)
        Assert.True(bOpen)
        Assert.Contains("Dim Hours as integer = 2", EscalationOf(oApp).Rule.Code)
    End Sub

    <Fact>
    Public Sub EscalationRulePage_RepeatNotANumber_IsRefused()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim strMessage As String = ""
        Call MailEscalationWizard() _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Escalation Rule")
                                 ' Ticking chkRepeat1 enables its count. Typing x into it, instead
                                 ' of choosing an item, reaches the numeric check on OK.
                                 UserClick(oPage, "chkRepeat1")
                                 Ctl(Of ComboBox)(oPage, "cboRepeat1").Text = "x"
                                 PressOK(f)
                             End Sub) _
            .On("K2.net Studio", Sub(f)
                                     strMessage = TemplateTests.MessageText(f)
                                     Answer(f)
                                 End Sub) _
            .On("PropSheet", Sub(f) Ctl(Of Button)(f, "Cancel_cmd").PerformClick()) _
            .Run(Sheet(oApp, "Escalation", "EMailEscalation"))

        Assert.Equal("Please enter numeric values for: Repeat", strMessage)
    End Sub

    <Fact>
    Public Sub EscalationMailPage_EditedAndPicked_SaveRegeneratesTheAction()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim strTitle As String = ""
        Call MailEscalationWizard() _
            .On("PropSheet", Sub(f)
                                 ' On the Action page the title label tells the mail action apart
                                 ' from other action kinds. cmdBody opens the DataBrowser answered
                                 ' below.
                                 Dim oPage As Control = ShowPage(f, "Escalation Action")
                                 strTitle = Ctl(Of Label)(oPage, "lblTitle").Text
                                 Ctl(Of TextBox)(oPage, "txtSubject").Text = "Escalated"
                                 UserClick(oPage, "cmdBody")
                                 PressOK(f)
                             End Sub) _
            .On("DataBrowser", Sub(f) TemplateTests.Pick(f, "StringField")) _
            .Run(Sheet(oApp, "Escalation", "EMailEscalation"))

        Assert.Equal("Server Mail Escalation Action", strTitle)
        With EscalationOf(oApp).Action
            ' The property template's Type must be the mail escalation's. The subject is then
            ' checked in both the code and the data, and the picked field in the code.
            Assert.Equal("SourceCode.K2StudioPropertyTemplates.EscalationMail", .PropertyTemplate.Type)
            Assert.Contains("strSubject = ""Escalated""", .Code)
            Assert.Contains("StringField", .Code)
            Assert.Contains("<Subject Type=""Property"">Escalated</Subject>", .PropertyTemplate.Data)
        End With
    End Sub

    <Fact>
    Public Sub GotoEscalationPage_GenerateThenCodeMode_KeepsTheGeneratedCode()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Call New TemplateTests.Driver() _
            .On("GotoEscalationWelcome", TemplateTests.Welcome("Reroute")) _
            .On("WizardEscalationRuleItem", TemplateTests.Rule("1", New List(Of String))) _
            .On("GotoEscalationItemWizard", Sub(f)
                                                ' The wizard's activity choice must come back on the
                                                ' page's cboActivity, which the sheet handler
                                                ' asserts.
                                                Choose(f, "cboActivity", "Review")
                                                TemplateTests.NextPage(f)
                                            End Sub) _
            .On("GotoEscalationSummary", AddressOf TemplateTests.NextPage) _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Escalation Action")
                                 Assert.IsType(Of GotoEscalationItem)(oPage)
                                 Assert.Equal("Review", Ctl(Of ComboBox)(oPage, "cboActivity").Text)
                                 ' The code is generated while design mode is on, and only then is
                                 ' code mode chosen. Code mode then keeps the generated text, and
                                 ' the prompt it raises is answered below.
                                 UserClick(oPage, "optExpireActivity")
                                 UserClick(oPage, "cmdGenCode")
                                 UserClick(oPage, "optCode")
                                 PressOK(f)
                             End Sub) _
            .On("K2.net Studio", AddressOf Answer) _
            .Run(Sheet(oApp, "Escalation", "GotoEscalation"))

        With EscalationOf(oApp).Action
            ' The expired activity in the code is Approve, not the Review chosen in cboActivity.
            ' The assertion expects that name regardless of cboActivity.
            Assert.Contains("K2.ExpireActivity(""Approve"")", .Code)
            Assert.Contains("<ExpireActivity Type=""Property"">True</ExpireActivity>", .PropertyTemplate.Data)
            Assert.Contains("<UseCode Type=""Property"">True</UseCode>", .PropertyTemplate.Data)
        End With
    End Sub

    <Fact>
    Public Sub EmptyEscalationPage_EditCodeWritesTheAction()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim strCaption As String = ""
        Call New TemplateTests.Driver() _
            .On("EmptyEscalationWelcome", TemplateTests.Welcome("Later")) _
            .On("WizardEscalationRuleItem", TemplateTests.Rule("3", New List(Of String))) _
            .On("EmtyEscalationSummary", AddressOf TemplateTests.NextPage) _
            .On("PropSheet", Sub(f)
                                 Dim oPage As Control = ShowPage(f, "Escalation Action")
                                 ' Label5 is read before the editor opens. The expected caption
                                 ' includes its trailing space, because Equal compares exactly.
                                 strCaption = Ctl(Of Label)(oPage, "Label5").Text
                                 UserClick(oPage, "cmdEditClientScript")
                             End Sub) _
            .On("Code", TypeCode("Sub Main(K2 as EscalationActionContext)" & vbCrLf & vbTab & "K2.ProcessInstance.Folio = ""late""" & vbCrLf & "End Sub")) _
            .Run(Sheet(oApp, "Escalation", "EmptyEscalation"))

        Assert.Equal("Escalation Action Item ", strCaption)
        ' As with the event pages, text typed in the code editor must end up in the escalation
        ' action's code.
        Assert.Contains("K2.ProcessInstance.Folio = ""late""", EscalationOf(oApp).Action.Code)
    End Sub

End Class
