' Part 001: the code generators the wizards and pages rest on, each fed through the XML its edit
' path reads back (object -> XML -> object -> code).
Public Class P001Tests

    ''' <summary>
    ''' Builds a solution with an owner application, one project and an "Orders" process holding one
    ''' activity, "Approve". The language passed in decides which generator branch the tests reach.
    ''' </summary>
    Private Shared Function SampleProject(ByVal eLanguage As K2Studio.EnumLanguage) As K2Studio.Project
        Dim oSolution As New K2Studio.Solution With {.Name = "S"}
        oSolution.OwnerApplication = New K2Studio.Application
        Dim oProject As K2Studio.Project = oSolution.Projects.Add("P")
        oProject.Language = eLanguage
        oProject.ProcessFolder.Processes.Add("Orders").Activities.Add("Approve")
        Return oProject
    End Function

    ''' <summary>
    ''' Looks the process up by name, so a change to SampleProject's process name must be made here
    ''' too.
    ''' </summary>
    Private Shared Function SampleProcess(ByVal oProject As K2Studio.Project) As K2Studio.Process
        Return oProject.ProcessFolder.Processes("Orders")
    End Function

    <Fact>
    Public Sub ServerMailVB()
        Dim oProject = SampleProject(K2Studio.EnumLanguage.VB)
        Dim oMail As New ServerMailObject(SampleProcess(oProject)) With {.FromAddress = "wf@x.org", .EmailAddress = "boss@x.org", .Subject = "Order", .Body = "Amount [{K2.ProcessInstance.DataFields(""Amount"").Value}]", .MailServer = "mail.x.org", .oActivity = SampleProcess(oProject).Activities(0)}
        ' The mail object is written to XML and read into a fresh object, so GenerateCode sees
        ' only what survives that round trip.
        Dim oRead As New ServerMailObject(SampleProcess(oProject))
        oRead.XML = oMail.XML
        Dim strCode As String = oRead.GenerateCode(oProject)
        Assert.StartsWith("Sub Main(Byval K2 as ServerEventContext)", strCode)
        Assert.Contains("objSender.SmtpServer = ""mail.x.org""", strCode)
        Assert.Contains("strEmail = ""boss@x.org""", strCode)
        ' The field token in the body is expected to become a VB concatenation: the literal part
        ' quoted, then the expression unquoted, joined by &.
        Assert.Contains("strBody = ""Amount "" & K2.ProcessInstance.DataFields(""Amount"").Value", strCode)
        Assert.Contains("objSender.Send(objMsg)", strCode)
    End Sub

    <Fact>
    Public Sub ServerMailCSharpEscalation()
        Dim oProject = SampleProject(K2Studio.EnumLanguage.CSharp)
        ' C# with EscalationMail is expected to give the escalation-action signature.
        ' UseDestination adds a loop over the activity instance's destinations, and
        ' UseDefaultMailServer asks for the default SMTP server.
        Dim oMail As New ServerMailObject(SampleProcess(oProject)) With {.FromAddress = "wf@x.org", .UseDestination = True, .EscalationMail = True, .Subject = "Late", .Body = "Late", .UseDefaultMailServer = True, .oActivity = SampleProcess(oProject).Activities(0)}
        Dim oRead As New ServerMailObject(SampleProcess(oProject))
        oRead.XML = oMail.XML
        Dim strCode As String = oRead.GenerateCode(oProject)
        Assert.StartsWith("public void Main(EscalationActionContext K2)", strCode)
        Assert.Contains("System.Web.Mail.SmtpMail.SmtpServer = SourceCode.K2Utilities.GeneralMod.GetDefaultSMTPServer();", strCode)
        Assert.Contains("foreach(ActivityInstanceDestination oActDest in oActInst.Destinations)", strCode)
        Assert.Contains("System.Web.Mail.SmtpMail.Send(objMsg);", strCode)
    End Sub

    <Fact>
    Public Sub ClientEvent()
        Dim oProject = SampleProject(K2Studio.EnumLanguage.VB)
        Dim oEvent As New ClientEventObject(SampleProcess(oProject)) With {.HttpLink = True, .HttpURL = "http://x.org/form.aspx", .VerifyCredentials = False}
        Dim oRead As New ClientEventObject(SampleProcess(oProject))
        oRead.XML = oEvent.XML
        Dim strCode As String = oRead.GenerateEventCode(oProject)
        ' With HttpLink set, Main is expected to open with a Try that calls HTTPFunction(K2), and
        ' to end by setting VerifyCredentials.
        Assert.StartsWith("Sub Main(Byval K2 as ClientEventContext)" & vbCrLf & vbTab & "Try" & vbCrLf & vbTab & vbTab & "HTTPFunction(K2)", strCode)
        Assert.Contains(vbTab & "K2.VerifyCredentials = False" & vbCrLf & "End Sub", strCode)
        Assert.Contains("strURL = ""http://x.org/form.aspx""", strCode)
        Assert.Contains("K2.AddWorklist(""ASP"",strURL)", strCode)
    End Sub

    <Fact>
    Public Sub EscalationRule()
        ' Days 1 and hours 2 are expected as separate ints, and the repeat count 3 as the last
        ' SetEscalationRule argument. The date and time parts are set but not checked.
        Dim oRule As New DefaultEscalationRuleObject With {.UseTimeSpan = True, .TimeSpanDays = 1, .TimeSpanHours = 2, .UseTimeSpanRepeat = True, .TimeSpanRepeat = 3, .DatePart = New Date(2024, 5, 1), .TimePart = New Date(2024, 5, 1, 14, 30, 0)}
        Dim oRead As New DefaultEscalationRuleObject
        oRead.XML = oRule.XML
        Dim strCode As String = oRead.GenerateCode(SampleProject(K2Studio.EnumLanguage.CSharp))
        Assert.StartsWith("public void Main(EscalationRuleContext K2)", strCode)
        Assert.Contains("int Days = 1;", strCode)
        Assert.Contains("int Hours = 2;", strCode)
        Assert.Contains("K2.SetEscalationRule(Days, Hours, Minutes, Seconds,3);", strCode)
    End Sub

    <Fact>
    Public Sub GotoEscalation()
        Dim oGoto As New GotoEscalationObject With {.ExpireActivity = True, .ActivityName = "Approve"}
        Dim oRead As New GotoEscalationObject
        oRead.XML = oGoto.XML
        ' The whole output is compared exactly, including the tab indent and the trailing CrLf.
        Assert.Equal("public void Main(EscalationActionContext K2)" & vbCrLf & "{" & vbCrLf & vbTab & "K2.ExpireActivity(""Approve"");" & vbCrLf & "}" & vbCrLf, oRead.GenerateCode(SampleProject(K2Studio.EnumLanguage.CSharp)))
    End Sub

    ' Save drops (and deletes the file of) every project reference the page's list no longer names.
    <Fact>
    Public Sub ReferencesKeepListedNames()
        Dim oPage As New References
        oPage.m_control.oRefCollection.Add(New ReferenceObject With {.Name = "System.Web"})
        ' The comparison ignores surrounding spaces and case, so a padded, lower-case "system.web"
        ' counts as listed. "System.Xml" is not listed and must be removed.
        Assert.False(oPage.MustRemove(" system.web "))
        Assert.True(oPage.MustRemove("System.Xml"))
    End Sub

End Class
