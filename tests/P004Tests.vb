' Part 004 (IxreNo) through its entry classes' Execute, as the studio host calls them: the modal
' dialog is driven from a timer (select, edit, OK) and what it wrote back to the model is checked.
Public Class P004Tests

    ' A studio application whose registry names the test page for Data Fields, with a project
    ' holding two export servers and a process with an activity.
    Private Shared Function NewApplication() As K2Studio.Application
        Dim oApp As New K2Studio.Application
        For Each strName As String In {"FieldsPage", "OtherFieldsPage"}
            With oApp.PropertyTemplates.DataFields.Add(strName)
                .AssemblyPath = GetType(P004DataFieldsPage).Assembly.Location
                .Type = GetType(P004DataFieldsPage).FullName
            End With
        Next
        oApp.Solution = New K2Studio.Solution With {.Name = "Tests"}
        Dim oProject As K2Studio.Project = oApp.Solution.Projects.Add("Orders")
        oProject.ExportServers.Add("Development").StringTable.Add("SMTPServer", "localhost")
        oProject.ExportServers.Add("Production").StringTable.Add("SMTPServer", "mail")
        Dim oProcess As K2Studio.Process = oProject.ProcessFolder.Processes.Add("Approval")
        oProcess.Activities.Add("Approve")
        oProcess.DataFields.PropertyTemplate = oApp.PropertyTemplates.DataFields(0)
        Return oApp
    End Function

    Private Shared Function SampleProcess(ByVal oApp As K2Studio.Application) As K2Studio.Process
        Return oApp.Solution.Projects(0).ProcessFolder.Processes(0)
    End Function

    <Fact>
    Public Sub Sheet_OK_SavesThePagesIntoTheProcess()
        Dim oProcess As K2Studio.Process = SampleProcess(NewApplication())
        Dim oDriver As New DialogDriver
        oDriver.Then(Of IxreNo.PropSheet)(Sub(f)
                                              SelectNode(f, "Data Fields")
                                              P004DataFieldsPage.Current.Box.Text = "Amount"
                                              Find(Of Button)(f, "OK_cmd").PerformClick()
                                          End Sub)
        oDriver.Run(Sub() Call New IxreNo.Process().Execute(oProcess))

        Assert.Equal("Amount", oProcess.DataFields.PropertyTemplate.Data)
        Assert.NotNull(oProcess.DataFields("Amount"))
    End Sub

    <Fact>
    Public Sub Sheet_PageFailingValidation_KeepsTheSheetOnThatPage()
        Dim oProcess As K2Studio.Process = SampleProcess(NewApplication())
        Dim strStaysOn As String = Nothing
        Dim bOpenAfterOK As Boolean
        Dim oDriver As New DialogDriver
        oDriver.Then(Of IxreNo.PropSheet)(Sub(f)
                                              ' The page's text is empty, so it does not validate.
                                              Dim oTree As TreeView = SelectNode(f, "Data Fields")
                                              oTree.SelectedNode = oTree.Nodes(0).Nodes(3)
                                              strStaysOn = oTree.SelectedNode.Text
                                              Find(Of Button)(f, "OK_cmd").PerformClick()
                                              bOpenAfterOK = f.Visible
                                              Find(Of Button)(f, "Cancel_cmd").PerformClick()
                                          End Sub)
        oDriver.Run(Sub() Call New IxreNo.Process().Execute(oProcess))

        Assert.Equal("Data Fields", strStaysOn)
        Assert.True(bOpenAfterOK)
        Assert.Equal(0, oProcess.DataFields.Count)
    End Sub

    <Fact>
    Public Sub Strings_EntryAddedForAllServers_IsWrittenToEveryServer()
        Dim oProject As K2Studio.Project = NewApplication().Solution.Projects(0)
        Dim oDriver As New DialogDriver
        oDriver.Then(Of IxreNo.frmStringSheet)(Sub(f) Find(Of Button)(f, "cmdAdd").PerformClick())
        oDriver.Then(Of IxreNo.frmStrTableEntry)(Sub(f)
                                                     Find(Of TextBox)(f, "txtName").Text = " AdminEmail "
                                                     Find(Of TextBox)(f, "txtReplace").Text = "admin@localhost"
                                                     Find(Of Button)(f, "cmdOK").PerformClick()
                                                 End Sub)
        oDriver.Then(Of IxreNo.frmStringSheet)(Sub(f) Find(Of Button)(f, "OK_cmd").PerformClick())
        oDriver.Run(Sub() Call New IxreNo.StringTable().Execute(oProject))

        For Each strServer As String In {"Development", "Production"}
            Dim oTable As K2Studio.StringTable = oProject.ExportServers(strServer).StringTable
            Assert.Equal("admin@localhost", oTable("AdminEmail").Value)
            Assert.Equal(2, oTable.Count)
        Next
    End Sub

    <Fact>
    Public Sub Templates_AddedTemplate_IsWrittenToTheRegistry()
        Dim oApp As K2Studio.Application = NewApplication()
        Dim strAssembly As String = GetType(P004DataFieldsPage).Assembly.Location
        Dim oDriver As New DialogDriver
        oDriver.Then(Of IxreNo.frmPropTemplates)(Sub(f)
                                                     ' The first kind, Project General, is selected on load.
                                                     Find(Of Button)(f, "cmdAdd").PerformClick()
                                                     Find(Of TextBox)(f, "txtAssembly").Text = strAssembly
                                                     Find(Of ComboBox)(f, "cmbType").SelectedItem = GetType(P004DataFieldsPage).FullName
                                                     Find(Of TextBox)(f, "txtDataFields").Text = "<General />"
                                                     Find(Of Button)(f, "cmdOK").PerformClick()
                                                 End Sub)
        oDriver.Run(Sub() Call New IxreNo.PropTemplates().Execute(oApp.PropertyTemplates))

        Assert.Equal(1, oApp.PropertyTemplates.Project.Count)
        With oApp.PropertyTemplates.Project(0)
            Assert.Equal("Template1", .Name)
            Assert.Equal(strAssembly, .AssemblyPath)
            Assert.Equal(GetType(P004DataFieldsPage).FullName, .Type)
            Assert.Equal("<General />", .Data)
        End With
        Assert.Equal(2, oApp.PropertyTemplates.DataFields.Count)
    End Sub

    <Fact>
    Public Sub Choose_SelectedTemplate_IsGivenToTheProcessPart()
        Dim oProcess As K2Studio.Process = SampleProcess(NewApplication())
        Dim oDriver As New DialogDriver
        oDriver.Then(Of IxreNo.frmTemplateSelection)(Sub(f)
                                                         Find(Of ComboBox)(f, "cmbObjName").SelectedItem = "Data Fields"
                                                         Find(Of ComboBox)(f, "cmbTemplates").SelectedItem = "OtherFieldsPage"
                                                         Find(Of Button)(f, "cmdOK").PerformClick()
                                                     End Sub)
        oDriver.Run(Sub() Call New IxreNo.ProcessPropertyTemplates().Execute(oProcess))

        Assert.Equal("OtherFieldsPage", oProcess.DataFields.PropertyTemplate.Name)
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal oForm As Form, ByVal strName As String) As T
        Return CType(oForm.Controls.Find(strName, True)(0), T)
    End Function

    ' Selects the sheet's page node of that name, which shows the page.
    Private Shared Function SelectNode(ByVal oSheet As Form, ByVal strPage As String) As TreeView
        Dim oTree As TreeView = Find(Of TreeView)(oSheet, "K2Tree")
        For Each oNode As TreeNode In oTree.Nodes(0).Nodes
            If oNode.Text = strPage Then oTree.SelectedNode = oNode
        Next
        Return oTree
    End Function

End Class

' Drives modal dialogs: each step waits until a form of its type is the last one open, then acts
' on it. A dialog still open after the time limit is closed, and Run then fails.
Public Class DialogDriver
    Private ReadOnly m_Steps As New Queue(Of Tuple(Of Type, Action(Of Form)))
    Private WithEvents m_Timer As New Timer With {.Interval = 100}
    Private m_Started As DateTime
    Private m_Error As Exception

    Public Sub [Then](Of T As Form)(ByVal oStep As Action(Of T))
        m_Steps.Enqueue(Tuple.Create(Of Type, Action(Of Form))(GetType(T), Sub(f) oStep(CType(f, T))))
    End Sub

    Public Sub Run(ByVal oExecute As Action)
        m_Started = DateTime.Now
        m_Timer.Start()
        Try
            oExecute()
        Finally
            m_Timer.Stop()
        End Try
        If m_Error IsNot Nothing Then Throw New Exception("Dialog step failed", m_Error)
        Assert.True(m_Steps.Count = 0, "Dialog steps left: " & m_Steps.Count)
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        Dim iOpen As Integer = Application.OpenForms.Count
        If (DateTime.Now - m_Started).TotalSeconds > 30 Then
            m_Timer.Stop()
            For i As Integer = iOpen - 1 To 0 Step -1
                Application.OpenForms(i).Close()
            Next
            Exit Sub
        End If
        If m_Steps.Count = 0 OrElse iOpen = 0 Then Exit Sub
        Dim oForm As Form = Application.OpenForms(iOpen - 1)
        If oForm.GetType IsNot m_Steps.Peek.Item1 OrElse Not oForm.Visible Then Exit Sub
        ' Posted, so that a step that opens another dialog does not hold up this timer.
        Dim oStep As Action(Of Form) = m_Steps.Dequeue.Item2
        oForm.BeginInvoke(New MethodInvoker(Sub()
                                                Try
                                                    oStep(oForm)
                                                Catch ex As Exception
                                                    m_Error = ex
                                                    oForm.Close()
                                                End Try
                                            End Sub))
    End Sub
End Class

' A property page made the way the studio's page classes are: its control holds a text box, it
' validates only with a field name in it, and Save adds the field and keeps the name as the
' template's data.
Public Class P004DataFieldsPage
    Implements SourceCode.K2PTI.IPTDataFields

    Public Shared Current As P004DataFieldsPage
    Public ReadOnly Box As New TextBox
    Private ReadOnly m_Control As New UserControl
    Private m_Fields As K2Studio.DataFields

    Public Function Initialize(ByVal data As K2Studio.DataFields, ByVal parent As SourceCode.K2PTI.IPTParent) As Boolean Implements SourceCode.K2PTI.IPTDataFields.Initialize
        Current = Me
        m_Fields = data
        m_Control.Controls.Add(Box)
        Return True
    End Function

    Public Function GetControl() As UserControl Implements SourceCode.K2PTI.IPTDataFields.GetControl
        Return m_Control
    End Function

    Public Function Validate() As Boolean Implements SourceCode.K2PTI.IPTDataFields.Validate
        Return Box.Text.Trim <> ""
    End Function

    Public Sub Save() Implements SourceCode.K2PTI.IPTDataFields.Save
        m_Fields.Add(Box.Text.Trim)
        m_Fields.PropertyTemplate.Data = Box.Text.Trim
    End Sub
End Class
