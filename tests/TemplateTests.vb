' The event and escalation templates (parts 002 and 003) run as the studio host runs them: the
' verb adds an event or escalation to the sample activity and calls the template's Execute; the
' test drives the modal wizard the template opens and checks the code and data written.
Public Class TemplateTests

    ' Drives the modal dialogs: a timer ticking inside their message loops hands the newest open
    ' form to the next step once it is that step's form (a form or a wizard page by Name).
    Friend Class Driver
        ''' <summary>
        ''' Steps still to run, in the order their forms must appear. Each step pairs a form or page
        ''' name with the action done on that form. A name may repeat, as in the two-pass tests, and
        ''' only the front step is ever matched.
        ''' </summary>
        Private ReadOnly m_Steps As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
        ''' <summary>
        ''' Tick fires on the UI thread, also while a modal dialog runs its own message loop, so the
        ''' driver can act inside dialogs the tested code opens. At 100 ms per tick, the limit of
        ''' 100 idle ticks is about ten seconds.
        ''' </summary>
        Private WithEvents m_Timer As New Timer With {.Interval = 100}
        ''' <summary>
        ''' Counts ticks in a row on which a form was open but matched no step; reset each time a
        ''' step is taken.
        ''' </summary>
        Private m_Waited As Integer
        ''' <summary>
        ''' Set from posting an action until that action starts, so a tick in between posts nothing
        ''' more.
        ''' </summary>
        Private m_Posted As Boolean
        ''' <summary>
        ''' The form last pressed Yes/OK while stuck; if the same form is still on top at the next
        ''' clean-up, it is closed instead.
        ''' </summary>
        Private m_Pressed As Form
        ''' <summary>
        ''' Nothing while the run goes to plan, otherwise why it failed: a step's exception or a
        ''' timeout. Once it is set, steps stop matching and ticks close forms instead.
        ''' </summary>
        Public Stuck As String

        Public Function [On](ByVal strName As String, ByVal oAction As Action(Of Form)) As Driver
            m_Steps.Enqueue(New KeyValuePair(Of String, Action(Of Form))(strName, oAction))
            Return Me
        End Function

        ''' <summary>
        ''' The timer starts before oStart because oStart usually blocks in a modal wizard until the
        ''' steps finish it, and Finally stops it even when oStart throws. A recorded failure or any
        ''' step never reached then fails the test.
        ''' </summary>
        Public Sub Run(ByVal oStart As Action)
            m_Timer.Start()
            Try
                oStart()
            Finally
                m_Timer.Stop()
            End Try
            Assert.Null(Stuck)
            Assert.Empty(m_Steps)
        End Sub

        ''' <summary>
        ''' The newest visible form is found by scanning OpenForms from the end, relying on a form
        ''' opened later standing later in the list, so a dialog is found before its owner.
        ''' </summary>
        Private Shared Function TopForm() As Form
            For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
                If Application.OpenForms(i).Visible Then Return Application.OpenForms(i)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' A step matches by the form's Name or caption, or by a direct child of that Name while it
        ''' is Visible. A wizard page is such a child, so a page step matches only while that page
        ''' is shown.
        ''' </summary>
        Private Shared Function IsStep(ByVal oForm As Form, ByVal strName As String) As Boolean
            If oForm.Name = strName Or oForm.Text = strName Then Return True
            Dim oFound As Control() = oForm.Controls.Find(strName, False)
            Return oFound.Length > 0 AndAlso oFound(0).Visible
        End Function

        ''' <summary>
        ''' Each tick does at most one thing: it hands the newest form to the front step, closes
        ''' forms once stuck, or counts an idle tick.
        ''' </summary>
        Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
            Dim oForm As Form = TopForm()
            If oForm Is Nothing Then Return
            ' A posted action has not started yet; waiting keeps two actions from queuing on one
            ' form.
            If m_Posted Then Return
            ' A form showing the wait cursor is still at work in a handler that pumps messages
            ' (DoEvents); its next step waits until the handler is done.
            If oForm.Cursor.Equals(Cursors.WaitCursor) Then Return
            Dim oAction As MethodInvoker = Nothing
            If Stuck Is Nothing AndAlso m_Steps.Count > 0 AndAlso IsStep(oForm, m_Steps.Peek.Key) Then
                m_Waited = 0
                ' The step is dequeued now, not when the action runs, so a tick inside a dialog
                ' the action opens already looks for the following step.
                Dim oStep As KeyValuePair(Of String, Action(Of Form)) = m_Steps.Dequeue
                oAction = Sub()
                              Try
                                  ' Any exception, a failed Assert included, stops here instead of
                                  ' escaping into the message loop. Stuck then reads the step
                                  ' name, a colon and the message.
                                  oStep.Value.Invoke(oForm)
                              Catch ex As Exception
                                  Stuck = oStep.Key & ": " & ex.Message
                              End Try
                          End Sub
            ElseIf Stuck IsNot Nothing Then
                ' Close whatever is open so the test ends: answer boxes Yes/OK, cancel the rest, and
                ' close a form that is still open after its OK.
                oAction = Sub()
                              ' A form with an enabled Yes, or else OK, is answered. A form with
                              ' neither, or the form pressed last time and still on top, is
                              ' closed.
                              If oForm Is m_Pressed OrElse (Not Press(oForm, "Yes") AndAlso Not Press(oForm, "OK")) Then oForm.Close()
                              m_Pressed = oForm
                          End Sub
            Else
                ' A form still open well after the last step ends the test as well.
                m_Waited += 1
                ' After more than 100 idle ticks, Stuck names the awaited step (or says none is
                ' left) plus the form's Name and quoted caption. From then on the branch above
                ' closes what is open.
                If m_Waited > 100 Then Stuck = If(m_Steps.Count > 0, "waiting for " & m_Steps.Peek.Key, "no step left") & ", found " & oForm.Name & " '" & oForm.Text & "'"
            End If
            If oAction Is Nothing Then Return
            ' Posted, not run here: Mono does not tick a timer again while its Tick handler waits
            ' in a dialog the action opened (a step's dialog, or a form that asks before closing).
            m_Posted = True
            ' m_Posted is cleared before the action runs. An action that opens a modal dialog
            ' returns only when that dialog closes, and the ticks inside the dialog must be free
            ' to post the next step.
            oForm.BeginInvoke(New MethodInvoker(Sub()
                                                    m_Posted = False
                                                    oAction()
                                                End Sub))
        End Sub
    End Class

    ''' <summary>
    ''' Searches nested controls at every depth, unlike IsStep, and fails the test naming the
    ''' control and the form when nothing matches. If names repeat, the first found is used.
    ''' </summary>
    Friend Shared Function Find(ByVal oForm As Form, ByVal strName As String) As Control
        Dim oFound As Control() = oForm.Controls.Find(strName, True)
        Assert.True(oFound.Length > 0, strName & " on " & oForm.Name)
        Return oFound(0)
    End Function

    ''' <summary>
    ''' A drop-down-list combo box takes no free text, so the item with exactly that text is
    ''' selected, and FindStringExact's -1 for no match fails the assert. Any other control, an
    ''' editable combo box included, gets its Text set.
    ''' </summary>
    Friend Shared Sub Type(ByVal oForm As Form, ByVal strName As String, ByVal strText As String)
        Dim oControl As Control = Find(oForm, strName)
        If TypeOf oControl Is ComboBox AndAlso CType(oControl, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList Then
            With CType(oControl, ComboBox)
                .SelectedIndex = .FindStringExact(strText)
                Assert.True(.SelectedIndex >= 0, strText & " in " & strName)
            End With
        Else
            oControl.Text = strText
        End If
    End Sub

    Friend Shared Sub Check(ByVal oForm As Form, ByVal strName As String, Optional ByVal bChecked As Boolean = True)
        Dim oControl As Control = Find(oForm, strName)
        ' Any control that is not a radio button must be a CheckBox, else the cast throws and the
        ' step fails.
        If TypeOf oControl Is RadioButton Then CType(oControl, RadioButton).Checked = bChecked Else CType(oControl, CheckBox).Checked = bChecked
    End Sub

    Friend Shared Sub Click(ByVal oForm As Form, ByVal strName As String)
        ' PerformClick raises Click as a user's press would. A handler that shows a modal dialog
        ' keeps this call, and so the step, waiting until the dialog closes, while the next steps
        ' run inside it.
        CType(Find(oForm, strName), Button).PerformClick()
    End Sub

    ' Calls a control's protected event method, as a user's focus change, click or key does.
    Friend Shared Sub Raise(ByVal oControl As Control, ByVal strMethod As String, ByVal oArgs As EventArgs)
        ' The method is looked up by name and by the runtime type of oArgs; for example,
        ' Raise(box, "OnLeave", EventArgs.Empty) runs the box's OnLeave. If no such non-public
        ' method exists, GetMethod returns Nothing and Invoke throws.
        GetType(Control).GetMethod(strMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {oArgs.GetType}, Nothing).Invoke(oControl, {oArgs})
    End Sub

    ' The text of a message box (Mono's box draws it, it has no label).
    Friend Shared Function MessageText(ByVal oBox As Form) As String
        ' A form whose type lacks msgbox_text makes GetField return Nothing and the call throw.
        Return CStr(oBox.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oBox))
    End Function

    ' Presses the button of a message box by its caption; False when the form has none.
    Friend Shared Function Press(ByVal oForm As Form, ByVal strCaption As String) As Boolean
        For Each oControl As Control In oForm.Controls
            ' Only direct children count and disabled buttons are skipped. Ampersands are dropped
            ' first, so a button captioned "&Yes" matches "Yes", and the first match is clicked.
            If TypeOf oControl Is Button AndAlso oControl.Enabled AndAlso oControl.Text.Replace("&", "") = strCaption Then
                CType(oControl, Button).PerformClick()
                Return True
            End If
        Next
        Return False
    End Function

    ' Picks a field in the data browser a picker opened and presses OK.
    Friend Shared Sub Pick(ByVal oBrowser As Form, ByVal strField As String)
        ' If no node has exactly that text, the assert fails the step before OK is pressed.
        Dim oTree As TreeView = CType(Find(oBrowser, "DataTree"), TreeView)
        oTree.SelectedNode = FindNode(oTree.Nodes, strField)
        Assert.NotNull(oTree.SelectedNode)
        Click(oBrowser, "cmdOK")
    End Sub

    ''' <summary>
    ''' Searches depth-first, pre-order: a node is tested before its children, and an earlier
    ''' sibling's whole subtree before a later sibling. With duplicate texts the first in that order
    ''' wins; the result is Nothing when none matches.
    ''' </summary>
    Friend Shared Function FindNode(ByVal oNodes As TreeNodeCollection, ByVal strText As String) As TreeNode
        For Each oNode As TreeNode In oNodes
            If oNode.Text = strText Then Return oNode
            Dim oFound As TreeNode = FindNode(oNode.Nodes, strText)
            If oFound IsNot Nothing Then Return oFound
        Next
        Return Nothing
    End Function

    Private Shared Function NewEvent(ByVal oApp As K2Studio.Application) As K2Studio.Event
        Return Host.SampleActivity(oApp).Events(0)
    End Function

    ' IPC pages up to the data links: process, asynchronous start, clear-text login.
    Private Shared Function IpcPages(ByVal oDriver As Driver) As Driver
        ' Covers the first three IPC pages. Each step fills its page and presses Next, so the
        ' following step waits for the next page; callers add their own steps from ucIPC3 on.
        Return oDriver.On("ucIPC1", Sub(f) Click(f, "cmdNext")) _
            .On("ucIPC2", Sub(f)
                              Type(f, "txtServer", "k2server")
                              Type(f, "txtPort", "5252")
                              Type(f, "txtProcess", "SampleProject\Orders\Invoice")
                              Check(f, "optASynchronous")
                              Click(f, "cmdNext")
                          End Sub) _
            .On("ucIPCAuth", Sub(f)
                                 ' The values typed here end up in the generated connection
                                 ' string, and the settings record the auth type ClearText.
                                 Check(f, "optClearText")
                                 Type(f, "txtUser", "ann")
                                 Type(f, "txtPassword", "secret")
                                 Type(f, "txtDomain", "CORP")
                                 Type(f, "cboSecPac", "NTLM")
                                 Click(f, "cmdNext")
                             End Sub)
    End Function

    ''' <summary>
    ''' One pass of a new IPC event: the folio binding and one data link are added, then the
    ''' generated Main and both property templates are checked.
    ''' </summary>
    <Fact>
    Public Sub IpcEventWizardWritesBindingCodeAndSettings()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Call IpcPages(New Driver) _
            .On("ucIPC3", Sub(f)
                              Type(f, "txtFolio", "Activity.DataFields(""Comment"")")
                              ' cmdAdd opens frmLinkData modally. This step is already dequeued,
                              ' so a tick inside the dialog hands it to the frmLinkData step;
                              ' after its OK the page shows again and matches the second ucIPC3
                              ' step.
                              Click(f, "cmdAdd")
                          End Sub) _
            .On("frmLinkData", Sub(f)
                                   ' Both sides name the same XML field, which gives the ProcXml
                                   ' BindField call with direction Out asserted below.
                                   Type(f, "cboProcData", "Process.XmlFields(""Order"")")
                                   Type(f, "cboIpcData", "Process.XmlFields(""Order"")")
                                   Type(f, "cboDirection", "Out")
                                   Click(f, "cmdOK")
                               End Sub) _
            .On("ucIPC3", Sub(f) Click(f, "cmdNext")) _
            .Run(Sub() EventVerbs.RunEvent(oApp, {"event", "IPCEvent"}))

        Dim oEvent As K2Studio.Event = NewEvent(oApp)
        Assert.Equal("SourceCode.K2StudioTemplates.IPCEvent", oEvent.Template.Type)
        Dim strCode As String = oEvent.CodeItem.Code
        Assert.StartsWith("Public sub Main(ByRef K2 As IPCEventContext)", strCode)
        Assert.Contains("K2.Server = ""k2server""", strCode)
        Assert.Contains("K2.Process = ""SampleProject\Orders\Invoice""", strCode)
        Assert.Contains("K2.Synchronous = False", strCode)
        Assert.Contains("K2.ConnectionString = ""[;];Authentication=Windows;user=ann;password=secret;domain=CORP;SecurityPackage=NTLM""", strCode)
        Assert.Contains("K2.BindFolio(IPCBindType.ActData, ""Comment"")", strCode)
        Assert.Contains("K2.BindField(IPCBindType.ProcXml, ""Order"", ""Order"", IPCBindDirection.Out)", strCode)
        ' The auth type is kept in the code item's property template, the link direction in the
        ' event's own one.
        Assert.Contains("<AuthType>ClearText</AuthType>", oEvent.CodeItem.PropertyTemplate.Data)
        Assert.Contains("<Direction>Out</Direction>", oEvent.PropertyTemplate.Data)
    End Sub

    ''' <summary>
    ''' With --again the wizard opens twice on one event. The first pass auto-links fields; the
    ''' second reloads the saved settings into strSeen, changes the port and edits one link.
    ''' </summary>
    <Fact>
    Public Sub IpcEventEditReloadsSettingsAndRewritesCode()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        SampleProjectUses(oApp, K2Studio.EnumLanguage.CSharp)
        Dim strSeen As New List(Of String)
        ' Hold a row's second column before and after Edit, showing the edit lands on the selected
        ' row even after sorting.
        Dim strEdited As String = "", strRowAfterEdit As String = ""
        Call IpcPages(New Driver) _
            .On("ucIPC3", Sub(f)
                              ' cmdAutoLink fills the link list without a dialog; the second pass
                              ' finds nine rows there.
                              Click(f, "cmdAutoLink")
                              Click(f, "cmdNext")
                          End Sub) _
            .On("ucIPC1", Sub(f) Click(f, "cmdNext")) _
            .On("ucIPC2", Sub(f)
                              strSeen.Add(Find(f, "txtProcess").Text)
                              Type(f, "txtPort", "6000")
                              Click(f, "cmdNext")
                          End Sub) _
            .On("ucIPCAuth", Sub(f)
                                 strSeen.Add(Find(f, "txtUser").Text)
                                 Click(f, "cmdNext")
                             End Sub) _
            .On("ucIPC3", Sub(f)
                              Dim oList As ListView = CType(Find(f, "lvDataLink"), ListView)
                              strSeen.Add(oList.Items.Count.ToString)
                              ' Sorted twice (descending), the second row is no longer the second link.
                              For i As Integer = 1 To 2
                                  ' OnColumnClick is protected, so it is reached by reflection;
                                  ' each call counts as one click on the first column's header.
                                  GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oList, {New ColumnClickEventArgs(0)})
                              Next
                              oList.Items(1).Selected = True
                              strEdited = oList.Items(1).SubItems(1).Text
                              ' cmdEdit returns only after the frmLinkData step set Out and
                              ' pressed OK, so strRowAfterEdit is read after the edit.
                              Click(f, "cmdEdit")
                              strRowAfterEdit = oList.Items(1).SubItems(1).Text
                              Click(f, "cmdNext")
                          End Sub) _
            .On("frmLinkData", Sub(f)
                                   Type(f, "cboDirection", "Out")
                                   Click(f, "cmdOK")
                               End Sub) _
            .Run(Sub() EventVerbs.RunEvent(oApp, {"event", "IPCEvent", "--again"}))

        ' Nine rows come from the first pass's auto-link; the process and user show that the
        ' second pass reloaded what the first saved.
        Assert.Equal({"SampleProject\Orders\Invoice", "ann", "9"}, strSeen.ToArray)
        Dim strCode As String = NewEvent(oApp).CodeItem.Code
        Assert.StartsWith("public void Main(ref IPCEventContext K2) {", strCode)
        Assert.Contains("iPort = ""6000"";", strCode)
        Assert.Contains("K2.BindField(IPCBindType.ProcXml, ""Order"", ""Order"", IPCBindDirection.InOut);", strCode)
        Assert.Equal(strEdited, strRowAfterEdit)
        ' Split on the quote character with index 1 takes the text between the first two quotes,
        ' e.g. a"b"c gives b; that name must be bound with direction Out.
        Assert.Contains("""" & strEdited.Split(""""c)(1) & """, IPCBindDirection.Out);", strCode)
    End Sub

    ''' <summary>
    ''' Cancel on the first page brings up a confirmation box, matched by its caption. Yes removes
    ''' the event the verb had just added, leaving none.
    ''' </summary>
    <Fact>
    Public Sub CancellingANewIpcEventRemovesIt()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Call New Driver() _
            .On("ucIPC1", Sub(f) Click(f, "cmdCancel")) _
            .On("K2.net Studio", Sub(f) Press(f, "Yes")) _
            .Run(Sub() EventVerbs.RunEvent(oApp, {"event", "IPCEvent"}))
        Assert.Equal(0, Host.SampleActivity(oApp).Events.Count)
    End Sub

    ''' <summary>
    ''' cmdPort opens the data browser. The entry picked there lands in the port box as a bracketed
    ''' field marker, the form GetK2Str turns into code.
    ''' </summary>
    <Fact>
    Public Sub DataBrowserPutsThePickedFieldIntoTheBox()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim strPort As String = ""
        Call New Driver() _
            .On("ucIPC1", Sub(f) Click(f, "cmdNext")) _
            .On("ucIPC2", Sub(f) Click(f, "cmdPort")) _
            .On("DataBrowser", Sub(f) Pick(f, "SMTPServer")) _
            .On("ucIPC2", Sub(f)
                              strPort = Find(f, "txtPort").Text
                              ' Cancelled after reading, so nothing is saved; the next step
                              ' answers the confirmation.
                              Click(f, "cmdCancel")
                          End Sub) _
            .On("K2.net Studio", Sub(f) Press(f, "Yes")) _
            .Run(Sub() EventVerbs.RunEvent(oApp, {"event", "IPCEvent"}))
        Assert.Equal("[{K2.StringTable(""SMTPServer"")}]", strPort)
    End Sub

    ''' <summary>
    ''' Step for the mail page shared by the mail event and the e-mail escalation; only the subject
    ''' varies.
    ''' </summary>
    Friend Shared Function MailPage(ByVal strSubject As String) As Action(Of Form)
        Return Sub(f)
                   Type(f, "txtFrom", "k2@localhost")
                   Type(f, "txtEmailAddress", "ann@localhost")
                   Type(f, "txtSubject", strSubject)
                   Type(f, "txtBody", "Please look at the order.")
                   Click(f, "cmdNext")
               End Sub
    End Function

    Friend Shared Sub NextPage(ByVal oForm As Form)
        Click(oForm, "cmdNext")
    End Sub

    ''' <summary>
    ''' The first pass's code is read when the welcome page opens again, since the first Execute has
    ''' written it by then. The second pass must show the saved subject, then replace it in both the
    ''' code and the settings.
    ''' </summary>
    <Fact>
    Public Sub ServerMailEventWritesMailCodeThenEditsIt()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim strFirst As String = ""
        Call New Driver() _
            .On("ServerMailWelcome", AddressOf NextPage) _
            .On("ServerMailWiz1", MailPage("Order approved")) _
            .On("ServerMailWiz2", AddressOf NextPage) _
            .On("ServerMailSummary", AddressOf NextPage) _
            .On("ServerMailWelcome", Sub(f)
                                         strFirst = NewEvent(oApp).CodeItem.Code
                                         NextPage(f)
                                     End Sub) _
            .On("ServerMailWiz1", Sub(f)
                                      Assert.Equal("Order approved", Find(f, "txtSubject").Text)
                                      Type(f, "txtSubject", "Order rejected")
                                      NextPage(f)
                                  End Sub) _
            .On("ServerMailWiz2", AddressOf NextPage) _
            .On("ServerMailSummary", AddressOf NextPage) _
            .Run(Sub() EventVerbs.RunEvent(oApp, {"event", "ServerMailEvent", "--again"}))

        Assert.Contains("strFrom = ""k2@localhost""", strFirst)
        Assert.Contains("strSubject = ""Order approved""", strFirst)
        Dim oEvent As K2Studio.Event = NewEvent(oApp)
        Assert.Contains("strSubject = ""Order rejected""", oEvent.CodeItem.Code)
        Assert.Contains("<Subject Type=""Property"">Order rejected</Subject>", oEvent.CodeItem.PropertyTemplate.Data)
        Assert.Equal("SourceCode.K2StudioPropertyTemplates.ServerMailEvent", oEvent.CodeItem.PropertyTemplate.Type)
        Assert.NotNull(Host.SampleProject(oApp).References("System.Web.dll"))
    End Sub

    ''' <summary>
    ''' Runs without a driver, so both passes must finish with no modal dialog. The exact text shows
    ''' the second pass replaced Main instead of adding a second one.
    ''' </summary>
    <Fact>
    Public Sub ServerEventWritesMainOnce()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        SampleProjectUses(oApp, K2Studio.EnumLanguage.CSharp)
        EventVerbs.RunEvent(oApp, {"event", "ServerEvent", "--again"})
        Dim oEvent As K2Studio.Event = NewEvent(oApp)
        Assert.Equal("public void Main(ServerEventContext K2)" & vbCrLf & "{" & vbCrLf & vbTab & "K2.Synchronous = true;" & vbCrLf & "}" & vbCrLf, oEvent.CodeItem.Code)
        Assert.Equal("SourceCode.K2StudioPropertyTemplates.ServerEvent", oEvent.CodeItem.PropertyTemplate.Type)
    End Sub

    ''' <summary>
    ''' One pass with no dialog; only the event type and the two template types are checked.
    ''' </summary>
    <Fact>
    Public Sub ClientEventGetsItsPage()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        EventVerbs.RunEvent(oApp, {"event", "ClientEvent"})
        Dim oEvent As K2Studio.Event = NewEvent(oApp)
        Assert.Equal(K2Studio.EnumEvent.Client, oEvent.Type)
        Assert.Equal("SourceCode.K2StudioTemplates.ClientEvent", oEvent.Template.Type)
        Assert.Equal("SourceCode.K2StudioPropertyTemplates.ClientEvent", oEvent.CodeItem.PropertyTemplate.Type)
    End Sub

    Private Shared Function NewEscalation(ByVal oApp As K2Studio.Application) As K2Studio.Escalation
        Return Host.SampleActivity(oApp).Escalations(0)
    End Function

    Friend Shared Function Welcome(ByVal strName As String) As Action(Of Form)
        Return Sub(f)
                   Type(f, "txtEscalationName", strName)
                   NextPage(f)
               End Sub
    End Function

    ''' <summary>
    ''' Records what cboHours shows before setting it. Over two passes oSeen holds the first value
    ''' shown and the one reloaded from the first pass: Rule("2") then Rule("5") gives {"", "2"}.
    ''' </summary>
    Friend Shared Function Rule(ByVal strHours As String, ByVal oSeen As List(Of String)) As Action(Of Form)
        Return Sub(f)
                   oSeen.Add(Find(f, "cboHours").Text)
                   Type(f, "cboHours", strHours)
                   NextPage(f)
               End Sub
    End Function

    ''' <summary>
    ''' The rule code declares Hours from cboHours: 2 after the first pass, 5 after the second, so
    ''' the edit rewrites the rule.
    ''' </summary>
    <Fact>
    Public Sub EMailEscalationWritesRuleAndMailThenEditsTheRule()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oSeen As New List(Of String)
        Dim strFirstRule As String = ""
        Call New Driver() _
            .On("EscalationMailWelcome", Welcome("Remind")) _
            .On("WizardEscalationRuleItem", Rule("2", oSeen)) _
            .On("ServerMailWiz1", MailPage("Still waiting")) _
            .On("ServerMailWiz2", AddressOf NextPage) _
            .On("EscalationMailSummary", AddressOf NextPage) _
            .On("EscalationMailWelcome", Sub(f)
                                             strFirstRule = NewEscalation(oApp).Rule.Code
                                             NextPage(f)
                                         End Sub) _
            .On("WizardEscalationRuleItem", Rule("5", oSeen)) _
            .On("ServerMailWiz1", MailPage("Changed")) _
            .On("ServerMailWiz2", AddressOf NextPage) _
            .On("EscalationMailSummary", AddressOf NextPage) _
            .Run(Sub() EventVerbs.RunEscalation(oApp, {"escalation", "EMailEscalation", "--again"}))

        Dim oEscalation As K2Studio.Escalation = NewEscalation(oApp)
        Assert.Equal({"", "2"}, oSeen.ToArray)
        Assert.Equal("Remind", oEscalation.Name)
        Assert.Equal("SourceCode.K2StudioTemplates.EMailEscalation", oEscalation.Template.Type)
        Assert.Contains("strSubject = ""Still waiting""", oEscalation.Action.Code)
        Assert.Contains("Still waiting", oEscalation.Action.PropertyTemplate.Data)
        Assert.Contains("Dim Hours as integer = 2", strFirstRule)
        Assert.Contains("Dim Hours as integer = 5", oEscalation.Rule.Code)
    End Sub

    ''' <summary>
    ''' The first pass sends the item to Review; the second switches to expiring it, so the action
    ''' code loses the activity name.
    ''' </summary>
    <Fact>
    Public Sub GotoEscalationWritesGotoThenEditsIt()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oSeen As New List(Of String)
        Dim strFirstAction As String = ""
        Dim strShown As String = ""
        Call New Driver() _
            .On("GotoEscalationWelcome", Welcome("Reroute")) _
            .On("WizardEscalationRuleItem", Rule("1", oSeen)) _
            .On("GotoEscalationItemWizard", Sub(f)
                                                Check(f, "optGotoActivity")
                                                Type(f, "cboActivity", "Review")
                                                NextPage(f)
                                            End Sub) _
            .On("GotoEscalationSummary", AddressOf NextPage) _
            .On("GotoEscalationWelcome", Sub(f)
                                             strFirstAction = NewEscalation(oApp).Action.Code
                                             NextPage(f)
                                         End Sub) _
            .On("WizardEscalationRuleItem", Rule("1", oSeen)) _
            .On("GotoEscalationItemWizard", Sub(f)
                                                strShown = Find(f, "cboActivity").Text
                                                Check(f, "optExpireActivity")
                                                NextPage(f)
                                            End Sub) _
            .On("GotoEscalationSummary", AddressOf NextPage) _
            .Run(Sub() EventVerbs.RunEscalation(oApp, {"escalation", "GotoEscalation", "--again"}))

        Dim oEscalation As K2Studio.Escalation = NewEscalation(oApp)
        Assert.Equal({"", "1"}, oSeen.ToArray)
        Assert.Equal("Reroute", oEscalation.Name)
        Assert.Contains("Review", strFirstAction)
        Assert.Equal("Review", strShown)
        Assert.DoesNotContain("Review", oEscalation.Action.Code)
        Assert.NotEqual(strFirstAction, oEscalation.Action.Code)
        Assert.Contains("Dim Hours as integer = 1", oEscalation.Rule.Code)
    End Sub

    ''' <summary>
    ''' Only the name and hours are set: the action is a bare Main, and only the rule's hours change
    ''' between passes.
    ''' </summary>
    <Fact>
    Public Sub EmptyEscalationWritesEmptyActionAndRuleThenEditsTheRule()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oSeen As New List(Of String)
        Call New Driver() _
            .On("EmptyEscalationWelcome", Welcome("Later")) _
            .On("WizardEscalationRuleItem", Rule("3", oSeen)) _
            .On("EmtyEscalationSummary", AddressOf NextPage) _
            .On("EmptyEscalationWelcome", AddressOf NextPage) _
            .On("WizardEscalationRuleItem", Rule("4", oSeen)) _
            .On("EmtyEscalationSummary", AddressOf NextPage) _
            .Run(Sub() EventVerbs.RunEscalation(oApp, {"escalation", "EmptyEscalation", "--again"}))

        Dim oEscalation As K2Studio.Escalation = NewEscalation(oApp)
        Assert.Equal({"", "3"}, oSeen.ToArray)
        Assert.Equal("Later", oEscalation.Name)
        Assert.Equal("Sub Main(K2 as EscalationActionContext)" & vbCrLf & "End Sub" & vbCrLf, oEscalation.Action.Code)
        Assert.Contains("Dim Hours as integer = 4", oEscalation.Rule.Code)
    End Sub

    ''' <summary>
    ''' The templates write code in the sample project's language, so it is set before RunEvent for
    ''' every pass to use.
    ''' </summary>
    Private Shared Sub SampleProjectUses(ByVal oApp As K2Studio.Application, ByVal eLanguage As K2Studio.EnumLanguage)
        Host.SampleProject(oApp).Language = eLanguage
    End Sub

End Class
