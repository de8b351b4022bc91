' Part 004 (IxreNo) through its entry classes' Execute, as the studio host calls them: the modal
' dialog is driven from a timer (select, edit, OK) and what it wrote back to the model is checked.
Public Class P004Tests

    ' A studio application whose registry names the test page for Data Fields, with a project
    ' holding two export servers and a process with an activity.
    Private Shared Function NewApplication() As K2Studio.Application
        ' Both templates point at the test page class in this assembly, so whichever one the host
        ' loads, it creates P004DataFieldsPage.
        Dim oApp As New K2Studio.Application
        For Each strName As String In {"FieldsPage", "OtherFieldsPage"}
            With oApp.PropertyTemplates.DataFields.Add(strName)
                .AssemblyPath = GetType(P004DataFieldsPage).Assembly.Location
                .Type = GetType(P004DataFieldsPage).FullName
            End With
        Next
        oApp.Solution = New K2Studio.Solution With {.Name = "Tests"}
        Dim oProject As K2Studio.Project = oApp.Solution.Projects.Add("Orders")
        ' Each export server starts with one string-table entry, SMTPServer. That is why the
        ' string test expects two entries per server afterwards.
        oProject.ExportServers.Add("Development").StringTable.Add("SMTPServer", "localhost")
        oProject.ExportServers.Add("Production").StringTable.Add("SMTPServer", "mail")
        Dim oProcess As K2Studio.Process = oProject.ProcessFolder.Processes.Add("Approval")
        oProcess.Activities.Add("Approve")
        ' The process's data fields use the first template, FieldsPage, which the choose test
        ' later replaces.
        oProcess.DataFields.PropertyTemplate = oApp.PropertyTemplates.DataFields(0)
        Return oApp
    End Function

    Private Shared Function SampleProcess(ByVal oApp As K2Studio.Application) As K2Studio.Process
        Return oApp.Solution.Projects(0).ProcessFolder.Processes(0)
    End Function

    ''' <summary>
    ''' Shared delegates to the TemplateTests helpers keep the calls short in the handlers below.
    ''' </summary>
    Private Shared ReadOnly Find As Func(Of Form, String, Control) = AddressOf TemplateTests.Find
    Private Shared ReadOnly Click As Action(Of Form, String) = AddressOf TemplateTests.Click
    Private Shared ReadOnly Type As Action(Of Form, String, String) = AddressOf TemplateTests.Type
    Private Shared ReadOnly Raise As Action(Of Control, String, EventArgs) = AddressOf TemplateTests.Raise

    <Fact>
    Public Sub Sheet_OK_SavesThePagesIntoTheProcess()
        Dim oProcess As K2Studio.Process = SampleProcess(NewApplication())
        Dim oDriver As New TemplateTests.Driver
        ' Each On pairs a form name with the steps to take on it. The chain follows the order in
        ' which the forms are expected to appear while Run makes the modal call.
        oDriver.On("PropSheet", Sub(f)
                                    SelectNode(f, "Data Fields")
                                    ' Selecting the node created the page through Initialize,
                                    ' which set Current. Its box can then be filled before OK.
                                    P004DataFieldsPage.Current.Box.Text = "Amount"
                                    Click(f, "OK_cmd")
                                End Sub)
        oDriver.Run(Sub() Call New IxreNo.Process().Execute(oProcess))

        ' Save wrote the trimmed text both as the template's Data and as a new field.
        Assert.Equal("Amount", oProcess.DataFields.PropertyTemplate.Data)
        Assert.NotNull(oProcess.DataFields("Amount"))
    End Sub

    <Fact>
    Public Sub Sheet_PageFailingValidation_KeepsTheSheetOnThatPage()
        Dim oProcess As K2Studio.Process = SampleProcess(NewApplication())
        Dim strStaysOn As String = Nothing
        Dim bOpenAfterOK As Boolean
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("PropSheet", Sub(f)
                                    ' The page's text is empty, so it does not validate.
                                    Dim oTree As TreeView = SelectNode(f, "Data Fields")
                                    ' The fourth page node is requested. Because the empty page
                                    ' fails Validate, the selection is expected to stay on Data
                                    ' Fields.
                                    oTree.SelectedNode = oTree.Nodes(0).Nodes(3)
                                    strStaysOn = oTree.SelectedNode.Text
                                    Click(f, "OK_cmd")
                                    ' OK must leave the sheet open while the page is invalid.
                                    ' Cancel then ends the dialog.
                                    bOpenAfterOK = f.Visible
                                    Click(f, "Cancel_cmd")
                                End Sub)
        oDriver.Run(Sub() Call New IxreNo.Process().Execute(oProcess))

        Assert.Equal("Data Fields", strStaysOn)
        Assert.True(bOpenAfterOK)
        ' No field was added, because Save never ran.
        Assert.Equal(0, oProcess.DataFields.Count)
    End Sub

    <Fact>
    Public Sub Strings_EntryAddedForAllServers_IsWrittenToEveryServer()
        Dim oProject As K2Studio.Project = NewApplication().Solution.Projects(0)
        ' Production already has the entry, which is replaced.
        oProject.ExportServers("Production").StringTable.Add("AdminEmail", "old@localhost")
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("frmStringSheet", Sub(f) Click(f, "cmdAdd")) _
            .On("frmStrTableEntry", Sub(f)
                                        ' The name is typed with spaces around it. The later
                                        ' lookup by "AdminEmail" expects it stored trimmed.
                                        Type(f, "txtName", " AdminEmail ")
                                        Type(f, "txtReplace", "admin@localhost")
                                        Click(f, "cmdOK")
                                    End Sub) _
            .On("frmStringSheet", Sub(f) Click(f, "OK_cmd"))
        oDriver.Run(Sub() Call New IxreNo.StringTable().Execute(oProject))

        For Each strServer As String In {"Development", "Production"}
            Dim oTable As K2Studio.StringTable = oProject.ExportServers(strServer).StringTable
            Assert.Equal("admin@localhost", oTable("AdminEmail").Value)
            ' Two entries per server, SMTPServer and AdminEmail. Production's old entry was
            ' replaced rather than added to.
            Assert.Equal(2, oTable.Count)
        Next
    End Sub

    <Fact>
    Public Sub Templates_AddedTemplate_IsWrittenToTheRegistry()
        Dim oApp As K2Studio.Application = NewApplication()
        Dim strAssembly As String = GetType(P004DataFieldsPage).Assembly.Location
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("frmPropTemplates", Sub(f)
                                           ' The first kind, Project General, is selected on load.
                                           Click(f, "cmdAdd")
                                           ' The assembly path must be set before the type can be
                                           ' chosen from cmbType.
                                           Type(f, "txtAssembly", strAssembly)
                                           CType(Find(f, "cmbType"), ComboBox).SelectedItem = GetType(P004DataFieldsPage).FullName
                                           Type(f, "txtDataFields", "<General />")
                                           Click(f, "cmdOK")
                                       End Sub)
        oDriver.Run(Sub() Call New IxreNo.PropTemplates().Execute(oApp.PropertyTemplates))

        Assert.Equal(1, oApp.PropertyTemplates.Project.Count)
        With oApp.PropertyTemplates.Project(0)
            ' Template1 is the name the first added template is expected to get.
            Assert.Equal("Template1", .Name)
            Assert.Equal(strAssembly, .AssemblyPath)
            Assert.Equal(GetType(P004DataFieldsPage).FullName, .Type)
            Assert.Equal("<General />", .Data)
        End With
        ' The data-field templates are untouched, still the two that NewApplication registered.
        Assert.Equal(2, oApp.PropertyTemplates.DataFields.Count)
    End Sub

    <Fact>
    Public Sub Templates_KindListsItsTemplatesAndNamesStayDistinct()
        Dim oApp As K2Studio.Application = NewApplication()
        ' Its key has fewer words than the node Dest. Queue General.
        oApp.PropertyTemplates.Exception.Add("Trap")
        Dim oListed As New List(Of String), oAdded As New List(Of String), oKept As New List(Of String)
        Dim iStayed As Integer
        Dim Items As Func(Of Form, IEnumerable(Of String)) = Function(f) CType(Find(f, "lstTemplates"), ListBox).Items.Cast(Of String)()
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("frmPropTemplates", Sub(f)
                                           Dim oTree As TreeView = CType(Find(f, "PropTree"), TreeView)
                                           ' The seventh kind node is expected to be the
                                           ' destination-queue kind, the one the final check
                                           ' reads.
                                           oTree.SelectedNode = oTree.Nodes(0).Nodes(6)
                                           Click(f, "cmdAdd")
                                           Click(f, "cmdAdd")
                                           oTree.SelectedNode = oTree.Nodes(0).Nodes(0)
                                           oTree.SelectedNode = oTree.Nodes(0).Nodes(6)
                                           ' Both added templates are still listed after switching
                                           ' to another kind and back.
                                           oListed.AddRange(Items(f))
                                           CType(Find(f, "lstTemplates"), ListBox).SelectedIndex = 0
                                           ' Removing Template1 is followed by a message box,
                                           ' which the next handler answers with OK.
                                           Click(f, "cmdRemove")
                                       End Sub) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "OK")) _
            .On("frmPropTemplates", Sub(f)
                                           Click(f, "cmdAdd")
                                           Click(f, "cmdAdd")
                                           ' After Template1 was removed, the two adds are
                                           ' expected to give Template1 and then Template3. The
                                           ' lowest free number is reused first.
                                           oAdded.AddRange(Items(f))
                                           ' The third entry, Template3, is renamed to Template2,
                                           ' which repeats an existing name, so OK is expected to
                                           ' raise a message.
                                           Type(f, "txtName", "Template2")
                                           Click(f, "cmdOK")
                                       End Sub) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "OK")) _
            .On("frmPropTemplates", Sub(f)
                                           ' With the repeated name, neither Add, the list nor the tree moves on.
                                           Click(f, "cmdAdd")
                                           Raise(Find(f, "txtName"), "OnLeave", EventArgs.Empty)
                                           CType(Find(f, "lstTemplates"), ListBox).SelectedIndex = 1
                                           ' iStayed = 2: the list refused to move off the entry
                                           ' with the repeated name.
                                           iStayed = CType(Find(f, "lstTemplates"), ListBox).SelectedIndex
                                           Dim oTree As TreeView = CType(Find(f, "PropTree"), TreeView)
                                           Raise(oTree, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                           oTree.SelectedNode = oTree.Nodes(0).Nodes(0)
                                           ' The tree refused to change kind as well, so the same
                                           ' three names, with the repeat, are still listed.
                                           oKept.AddRange(Items(f))
                                           CType(Find(f, "lstTemplates"), ListBox).SelectedIndex = 2
                                           ' A distinct name clears the conflict so that OK can
                                           ' save.
                                           Type(f, "txtName", "Template3")
                                           Click(f, "cmdOK")
                                       End Sub) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "OK")) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "OK")) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "OK")) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "OK"))
        oDriver.Run(Sub() Call New IxreNo.PropTemplates().Execute(oApp.PropertyTemplates))

        Assert.Equal({"Template1", "Template2"}, oListed.ToArray)
        Assert.Equal({"Template2", "Template1", "Template3"}, oAdded.ToArray)
        Assert.Equal(2, iStayed)
        Assert.Equal({"Template2", "Template1", "Template2"}, oKept.ToArray)
        ' The names are sorted before comparing, because the registry's order is not checked.
        Assert.Equal({"Template1", "Template2", "Template3"}, oApp.PropertyTemplates.DestinationQueue.Cast(Of K2Studio.PropertyTemplate).Select(Function(t) t.Name).OrderBy(Function(s) s).ToArray)
    End Sub

    <Fact>
    Public Sub Choose_SelectedTemplate_IsGivenToTheProcessPart()
        Dim oProcess As K2Studio.Process = SampleProcess(NewApplication())
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("frmTemplateSelection", Sub(f)
                                               ' The object is chosen first, and then the second
                                               ' data-field template for it.
                                               CType(Find(f, "cmbObjName"), ComboBox).SelectedItem = "Data Fields"
                                               CType(Find(f, "cmbTemplates"), ComboBox).SelectedItem = "OtherFieldsPage"
                                               Click(f, "cmdOK")
                                           End Sub)
        oDriver.Run(Sub() Call New IxreNo.ProcessPropertyTemplates().Execute(oProcess))

        ' The process part now refers to OtherFieldsPage instead of FieldsPage.
        Assert.Equal("OtherFieldsPage", oProcess.DataFields.PropertyTemplate.Name)
    End Sub

    ' Selects the sheet's page node of that name, which shows the page.
    Private Shared Function SelectNode(ByVal oSheet As Form, ByVal strPage As String) As TreeView
        ' Only the direct children of the first root node are searched. The tree is returned so a
        ' caller can move the selection further.
        Dim oTree As TreeView = CType(Find(oSheet, "K2Tree"), TreeView)
        For Each oNode As TreeNode In oTree.Nodes(0).Nodes
            If oNode.Text = strPage Then oTree.SelectedNode = oNode
        Next
        Return oTree
    End Function

End Class

' A property page made the way the studio's page classes are: its control holds a text box, it
' validates only with a field name in it, and Save adds the field and keeps the name as the
' template's data.
Public Class P004DataFieldsPage
    Implements SourceCode.K2PTI.IPTDataFields

    ''' <summary>
    ''' Set by Initialize so that a test can reach the page instance the host created. It holds the
    ''' most recently initialized page.
    ''' </summary>
    Public Shared Current As P004DataFieldsPage
    Public ReadOnly Box As New TextBox
    Private ReadOnly m_Control As New UserControl
    Private m_Fields As K2Studio.DataFields

    Public Function Initialize(ByVal data As K2Studio.DataFields, ByVal parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTDataFields.Initialize
        Current = Me
        m_Fields = data
        ' The box is placed on the page's control here, so the host shows it when it hosts
        ' GetControl's result.
        m_Control.Controls.Add(Box)
        Return True
    End Function

    Public Function GetControl() As UserControl Implements SourceCode.K2PTI.IPTDataFields.GetControl
        Return m_Control
    End Function

    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTDataFields.Validate
        ' Text that is empty or only whitespace fails.
        Return Box.Text.Trim <> ""
    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTDataFields.Save
        ' The same trimmed text becomes both the new field's name and the template's Data, which
        ' is what the sheet test checks.
        m_Fields.Add(Box.Text.Trim)
        m_Fields.PropertyTemplate.Data = Box.Text.Trim
    End Sub
End Class
