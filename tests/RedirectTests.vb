' The redirect escalation. The wizard through the template's Execute as the host's verb runs
' it, and the action page through the Escalation property sheet; destinations are found in the
' directory stand-in (stubs/Directory) and the destination code and settings XML are checked.
Public Class RedirectTests

    ''' <summary>
    ''' The group's directory path exactly as the directory returns it, with its lower-case scheme
    ''' and attribute names. The wizard test expects this string verbatim in two places: the
    ''' generated manager lookup and the Path attribute of the saved destination XML.
    ''' </summary>
    Private Const SALES_TEAM As String = "ldap://127.0.0.1:3890/cn=Sales Team,ou=Sales,dc=corp,dc=example"

    ''' <summary>
    ''' RunClassConstructor runs a type initializer at most once per process. Whichever of the two
    ''' classes is used first therefore starts the directory, and these tests never query a
    ''' directory that has not been started.
    ''' </summary>
    Shared Sub New()
        ' DirectoryTests starts the stand-in when .ci/run has not.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(DirectoryTests).TypeHandle)
    End Sub

    ' Finds users (0) or groups (1) by a field (Name, Desc, Email) that starts with (0) or equals (3)
    ' the text, and keeps every result checked.
    Private Shared Function Search(ByVal iFind As Integer, ByVal strField As String, ByVal strText As String, Optional ByVal iHow As Integer = 0) As Action(Of Form)
        ' The returned handler answers one search dialog. It sets the kind of object first, then
        ' the match mode for the chosen field, then the text. It clicks Find before OK so the
        ' result list is already filled when OK takes it.
        Return Sub(f)
                   CType(TemplateTests.Find(f, "cboFind"), ComboBox).SelectedIndex = iFind
                   ' The match box is named after the field. For example, Search(1, "Name",
                   ' "Sales") selects groups, sets cboFindName to index 0 (starts with) and types
                   ' into txtFindName.
                   CType(TemplateTests.Find(f, "cboFind" & strField), ComboBox).SelectedIndex = iHow
                   TemplateTests.Type(f, "txtFind" & strField, strText)
                   TemplateTests.Click(f, "cmdFind")
                   TemplateTests.Click(f, "cmdOk")
               End Sub
    End Function

    ' The destination and behaviour the found items go to.
    Private Shared Function SendTo(ByVal strDestination As String, ByVal strBehaviour As String) As Action(Of Form)
        ' Typing a destination name that already exists adds the found items to that destination.
        ' Both wizard searches send to Approvers, and the reopened tree shows a single Approvers
        ' node holding both behaviours.
        Return Sub(f)
                   TemplateTests.Type(f, "txtLocationName", strDestination)
                   TemplateTests.Type(f, "cboSTB", strBehaviour)
                   TemplateTests.Click(f, "cmdYes")
               End Sub
    End Function

    ''' <summary>
    ''' tvDest nests destination, then behaviour, then member, and the tests index into it directly.
    ''' For example, Nodes(0).Nodes(1).Nodes(0) is the first member under the first destination's
    ''' second behaviour.
    ''' </summary>
    Private Shared Function Tree(ByVal f As Form) As TreeView
        Return CType(TemplateTests.Find(f, "tvDest"), TreeView)
    End Function

    <Fact>
    Public Sub WizardPicksDestinationsFromTheDirectoryThenEditsThem()
        ' Each test builds its own application, so escalations added here do not reach the other
        ' test.
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oSeen As New List(Of String)
        Dim strStayed As String = ""
        Dim strLoaded As String = ""
        ' The handlers are listed in the order their forms open. The verb's --again argument runs
        ' the wizard a second time on the escalation the first pass saved. That is why the
        ' welcome, rule, item and summary pages each appear twice, the second time to read back
        ' and edit what was stored.
        Call New TemplateTests.Driver() _
            .On("RedirectEscalationWelcome", TemplateTests.Welcome("Reroute")) _
            .On("WizardEscalationRuleItem", TemplateTests.Rule("1", oSeen)) _
            .On("RedirectEscalationItem", Sub(f)
                                              ' No destination yet: the page does not let the wizard on.
                                              TemplateTests.NextPage(f)
                                              ' Only the page's visibility after the refused move
                                              ' is recorded here, and it is asserted after the
                                              ' run. The message raised by that refusal is
                                              ' answered by the OK handler listed after this one.
                                              strStayed = If(TemplateTests.Find(f, "RedirectEscalationItem").Visible, "stayed", "")
                                              ' This domain text is what the saved settings carry
                                              ' as DomainReference.
                                              TemplateTests.Type(f, "txtDomain", "DC=corp,DC=example")
                                              ' Each click opens a search dialog and then a
                                              ' destination dialog, answered in turn. The first
                                              ' click finds users whose e-mail starts with "j" and
                                              ' sends them to Approvers as Send To. The second
                                              ' finds groups whose name starts with "Sales" and
                                              ' sends them to Approvers as Send To Manager Of.
                                              TemplateTests.Click(f, "cmdAddDest")
                                              TemplateTests.Click(f, "cmdAddDest")
                                              ' With destinations present, this move succeeds and
                                              ' leads on to the summary.
                                              TemplateTests.NextPage(f)
                                          End Sub) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "OK")) _
            .On("frmSearchDataSource", Search(0, "Email", "j")) _
            .On("frmSelectSTB", SendTo("Approvers", "Send To")) _
            .On("frmSearchDataSource", Search(1, "Name", "Sales")) _
            .On("frmSelectSTB", SendTo("Approvers", "Send To Manager Of")) _
            .On("RedirectEscalationSummary", AddressOf TemplateTests.NextPage) _
            .On("RedirectEscalationWelcome", AddressOf TemplateTests.NextPage) _
            .On("WizardEscalationRuleItem", TemplateTests.Rule("2", oSeen)) _
            .On("RedirectEscalationItem", Sub(f)
                                              With Tree(f).Nodes(0)
                                                  ' Built from the tree the second pass loads. The
                                                  ' root is "Approvers", its first behaviour is "Send
                                                  ' To" with 2 members, and its second is "Send To
                                                  ' Manager Of" with first member "CORP\Sales Team".
                                                  ' This gives exactly the string asserted after the
                                                  ' run.
                                                  strLoaded = .Text & ": " & .Nodes(0).Text & " " & .Nodes(0).Nodes.Count & ", " & .Nodes(1).Text & " " & .Nodes(1).Nodes(0).Text
                                              End With
                                              ' Unticked only in the second pass. The saved
                                              ' RulesAllTrue of False and the generated bAllTrue
                                              ' line therefore show that the reopened page writes
                                              ' its changes back.
                                              CType(TemplateTests.Find(f, "chkAllTrue"), CheckBox).Checked = False
                                              TemplateTests.NextPage(f)
                                          End Sub) _
            .On("RedirectEscalationSummary", AddressOf TemplateTests.NextPage) _
            .Run(Sub() EventVerbs.RunEscalation(oApp, {"escalation", "RedirectEscalation", "--again"}))

        ' Both passes work on this one escalation. The name comes from the first pass; the AllTrue
        ' setting and the rule come from the second.
        Dim oEscalation As K2Studio.Escalation = Host.SampleActivity(oApp).Escalations(0)
        Assert.Equal("stayed", strStayed)
        Assert.Equal("Approvers: Send To 2, Send To Manager Of CORP\Sales Team", strLoaded)
        Assert.Equal("Reroute", oEscalation.Name)
        Assert.Equal("SourceCode.K2StudioTemplates.RedirectEscalation", oEscalation.Template.Type)
        Assert.Equal("SourceCode.K2StudioPropertyTemplates.RedirectRule", oEscalation.Action.PropertyTemplate.Type)
        Dim strCode As String = oEscalation.Action.Code
        ' Each found user gets its own Destinations.Add line, keyed by account name.
        Assert.Contains("K2.Destinations.Add(DestinationType.User, ""CORP\jdoe"")", strCode)
        Assert.Contains("K2.Destinations.Add(DestinationType.User, ""CORP\jsmith"")", strCode)
        ' A group under Send To Manager Of becomes a manager lookup on the group's literal path.
        ' In the sheet test, by contrast, a user's path is looked up by account name at run time.
        Assert.Contains("oDEManager = oDSH.GetManager(""" & SALES_TEAM & """)", strCode)
        Assert.Contains("Dim bAllTrue As Boolean = False", strCode)
        Dim oXML As New Xml.XmlDocument
        oXML.LoadXml(oEscalation.Action.PropertyTemplate.Data)
        Assert.Equal("DC=corp,DC=example", oXML.SelectSingleNode("//DomainReference").InnerText)
        Assert.Equal("False", oXML.SelectSingleNode("//RulesAllTrue").InnerText)
        Dim oDestinations As New Xml.XmlDocument
        ' DestinationXML is an XML document stored as the text of one element, so it must be
        ' parsed a second time before it can be queried.
        oDestinations.LoadXml(oXML.SelectSingleNode("//DestinationXML").InnerText)
        Assert.Equal(SALES_TEAM, oDestinations.SelectSingleNode("/Destinations/Destination[@Name='Approvers']/SendToBehaviour[@Type='sendtomanager']/Destination[@Type='group']/@Path").Value)
        ' The value 2 comes from the second pass's rule, which shows the rerun replaced the first
        ' pass's rule of 1.
        Assert.Contains("Dim Hours as integer = 2", oEscalation.Rule.Code)
    End Sub

    ' A redirect escalation with two destinations as the wizard saves them: Approvers with both
    ' behaviours (Jane to send to), Others with Send To only.
    Private Shared Function SavedEscalation(ByVal oApp As K2Studio.Application) As K2Studio.Escalation
        ' Built without the wizard, with only the property template and its data set, so the sheet
        ' test starts from a known saved state.
        Dim oEscalation As K2Studio.Escalation = Host.SampleActivity(oApp).Escalations.Add("Reroute")
        oEscalation.Action.PropertyTemplate = oApp.PropertyTemplates.EscAction("RedirectRule")
        Dim oProperties As New SourceCode.K2StudioPropertyTemplates.RedirectRule.CMyProperties
        oProperties.DomainReference = "DC=corp,DC=example"
        ' Approvers' Send To holds one user and its Send To Manager Of is empty. Others has an
        ' empty Send To, which the sheet test expects to survive.
        oProperties.DestinationXML = "<Destinations><Destination Name=""Approvers"" RulesXML="""" RulesCODE="""">" &
            "<SendToBehaviour Name=""Send To"" Type=""sendto""><Destination Name=""CORP\jdoe"" Type=""user"" Path=""LDAP://127.0.0.1:3890/CN=Jane Doe,OU=Sales,DC=corp,DC=example"" /></SendToBehaviour>" &
            "<SendToBehaviour Name=""Send To Manager Of"" Type=""sendtomanager"" /></Destination>" &
            "<Destination Name=""Others"" RulesXML="""" RulesCODE=""""><SendToBehaviour Name=""Send To"" Type=""sendto"" /></Destination></Destinations>"
        ' CMyProperties serialises the domain and destination XML into the same DomainReference
        ' and DestinationXML elements the wizard test queries.
        oEscalation.Action.PropertyTemplate.Data = oProperties.XML
        Return oEscalation
    End Function

    <Fact>
    Public Sub SheetPageAddsToTheChosenBehaviourAndDeletesWithTheTree()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oEscalation As K2Studio.Escalation = SavedEscalation(oApp)
        Call New TemplateTests.Driver() _
            .On("PropSheet", Sub(f)
                                 ' Selecting the Escalation Action page shows the same tvDest tree
                                 ' the wizard's item page uses.
                                 Dim oSheet As TreeView = CType(TemplateTests.Find(f, "K2Tree"), TreeView)
                                 oSheet.SelectedNode = TemplateTests.FindNode(oSheet.Nodes, "Escalation Action")
                                 Dim oTree As TreeView = Tree(f)
                                 ' Jane leaves through the tree's own Delete key.
                                 oTree.SelectedNode = oTree.Nodes(0).Nodes(0).Nodes(0)
                                 TemplateTests.Raise(oTree, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                                 ' With Approvers selected, the user found by an exact name match
                                 ' (mode 3) is added to Approvers as Send To Manager Of.
                                 oTree.SelectedNode = oTree.Nodes(0)
                                 TemplateTests.Click(f, "cmdAddDest")
                                 ' From Others, the dialog's list sends Alice to Approvers.
                                 oTree.SelectedNode = oTree.Nodes(1)
                                 ' The destination dialog here only sets cboDestinations to
                                 ' Approvers, which overrides the selected Others node. The user
                                 ' is added as a plain Destinations.Add line, while Others stays
                                 ' in the data and a second destination class, CDest2, is
                                 ' generated.
                                 TemplateTests.Click(f, "cmdAddDest")
                             End Sub) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "Yes")) _
            .On("frmSearchDataSource", Search(0, "Name", "jsmith", 3)) _
            .On("frmSelectSTB", SendTo("Approvers", "Send To Manager Of")) _
            .On("frmSearchDataSource", Search(0, "Name", "aadmin", 3)) _
            .On("frmSelectSTB", Sub(f)
                                    TemplateTests.Type(f, "cboDestinations", "Approvers")
                                    TemplateTests.Click(f, "cmdYes")
                                End Sub) _
            .On("PropSheet", Sub(f) TemplateTests.Click(f, "OK_cmd")) _
            .Run(Sub() Call New IxreNo.Escalation().Execute(oEscalation))

        Dim strCode As String = oEscalation.Action.Code
        ' A user under Send To Manager Of is resolved by account name at run time before its
        ' manager is looked up.
        Assert.Contains("oDEManager = oDSH.GetManager(oDSH.GetUser(""CORP\jsmith"").Path)", strCode)
        Assert.DoesNotContain("jdoe", strCode)
        Assert.DoesNotContain("jdoe", oEscalation.Action.PropertyTemplate.Data)
        Assert.Contains("Private Class CDest2", strCode)
        Assert.Contains("K2.Destinations.Add(DestinationType.User, ""CORP\aadmin"")", strCode)
        Assert.Contains("Others", oEscalation.Action.PropertyTemplate.Data)
    End Sub

End Class
