' Part 001's process and project pages as the studio shows them: the host's sheet verb opens
' part 004's property sheet on the sample object, the page comes from the object's property
' template, the test edits it as a user would and presses OK, then checks what Save wrote.
Public Class SheetPageTests

    ' The web reference runs the SDK's tools: lay them out as .ci/run does.
    Shared Sub New()
        ' The repository root lies four folders above the test assembly's folder. install.sh is
        ' run through bash and waited for, so the tools are in place before any test in this class
        ' starts.
        Dim strRoot As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SheetPageTests).Assembly.Location), "..\..\..\.."))
        Process.Start("bash", IO.Path.Combine(strRoot, "stubs/FrameworkSDK/install.sh")).WaitForExit()
    End Sub

    ''' <summary>
    ''' Short aliases for the shared form helpers, so the handler lambdas below read as Find(f,
    ''' ...), Click(f, ...) and Type(f, ...).
    ''' </summary>
    Private Shared ReadOnly Find As Func(Of Form, String, Control) = AddressOf TemplateTests.Find
    Private Shared ReadOnly Click As Action(Of Form, String) = AddressOf TemplateTests.Click
    Private Shared ReadOnly Type As Action(Of Form, String, String) = AddressOf TemplateTests.Type

    ' Opens the sheet the host's verb opens on the sample object of that kind.
    Private Shared Sub RunSheet(ByVal oDriver As TemplateTests.Driver, ByVal oObject As Object, ByVal strKind As String)
        ' The kind names both the plug-in class and the sample object's sheet, e.g. "Process"
        ' gives IxreNo.Process. The driver answers each form the call opens with the handler
        ' registered for it.
        oDriver.Run(Sub() SheetVerbs.RunPlugIn("IxreNo", "IxreNo." & strKind, oObject))
    End Sub

    ' Shows the sheet's page of that name.
    Private Shared Sub ShowPage(ByVal oSheet As Form, ByVal strPage As String)
        ' Pages are found by their text in the sheet's K2Tree. The assertion fails the test at
        ' once when no page has that name, rather than letting later clicks act on the wrong page.
        Dim oTree As TreeView = CType(Find(oSheet, "K2Tree"), TreeView)
        oTree.SelectedNode = TemplateTests.FindNode(oTree.Nodes, strPage)
        Assert.NotNull(oTree.SelectedNode)
    End Sub

    Private Shared Sub SelectRow(ByVal oForm As Form, ByVal strList As String, ByVal strRow As String)
        Dim oList As ListView = CType(Find(oForm, strList), ListView)
        For Each oItem As ListViewItem In oList.Items
            ' Every row's selection is written, so rows selected earlier are cleared. The count
            ' check then fails when the text matches no row or more than one.
            oItem.Selected = (oItem.Text = strRow)
        Next
        Assert.Equal(1, oList.SelectedItems.Count)
        ' The click on the row, which some pages wait for to enable their buttons.
        TemplateTests.Raise(oList, "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Sub TickNode(ByVal oForm As Form, ByVal strTree As String, ByVal strNode As String)
        Dim oNode As TreeNode = TemplateTests.FindNode(CType(Find(oForm, strTree), TreeView).Nodes, strNode)
        Assert.NotNull(oNode)
        ' The assertion catches a node text that is not in the tree before Checked is set.
        oNode.Checked = True
    End Sub

    ' The import wizard from the page's Import button: process Invoice, one field ticked, the
    ' clashing name given anew, after a name already taken, when one is given, is refused.
    Private Shared Function Import(ByVal oDriver As TemplateTests.Driver, ByVal strTick As String, ByVal strNewName As String, Optional ByVal strTaken As String = Nothing) As TemplateTests.Driver
        ' The browse button opens the process browser, and its OK returns to the same select page.
        ' That page is therefore answered twice: once to browse, once to move on.
        oDriver.On("DataFieldImportWelcome", Sub(f) Click(f, "cmdNext")) _
            .On("DataFieldImportSelectProcAct", Sub(f) Click(f, "cmdBrowseProc")) _
            .On("frmBrowseProcesses", Sub(f)
                                          Dim oTree As TreeView = CType(Find(f, "tvSolution"), TreeView)
                                          oTree.SelectedNode = TemplateTests.FindNode(oTree.Nodes, "Invoice")
                                          Click(f, "cmdOK")
                                      End Sub) _
            .On("DataFieldImportSelectProcAct", Sub(f) Click(f, "cmdNext")) _
            .On("DataFieldImportSelectDataFields", Sub(f)
                                                       TickNode(f, "trDataFields", strTick)
                                                       Click(f, "cmdNext")
                                                   End Sub)
        ' With a taken name, the first NewFieldName answer is refused with the message below and
        ' the dialog comes back, so the new name is answered on its second showing. Without a
        ' taken name, the dialog is answered once.
        If strTaken IsNot Nothing Then
            oDriver.On("NewFieldName", Rename(strTaken)) _
                .On("K2.net Studio", Sub(f)
                                         ' The exact refusal text is checked inside the handler,
                                         ' before OK dismisses the message.
                                         Assert.Equal("Please enter the New Name for the Field to be imported as the selected name is already in use.", TemplateTests.MessageText(f))
                                         TemplateTests.Press(f, "OK")
                                     End Sub)
        End If
        ' Returns the driver so the caller can append the sheet's closing OK after the summary.
        Return oDriver.On("NewFieldName", Rename(strNewName)) _
            .On("DataFieldImportSummary", Sub(f) Click(f, "cmdNext"))
    End Function

    Private Shared Function Rename(ByVal strName As String) As Action(Of Form)
        Return Sub(f)
                   Type(f, "txtNewFieldName", strName)
                   Click(f, "cmdOK")
               End Sub
    End Function

    Private Shared Function Variable(ByVal strName As String, ByVal strType As String, ByVal strBox As String, ByVal strValue As String) As Action(Of Form)
        Return Sub(f)
                   Type(f, "txtName", strName)
                   ' An empty type leaves the type box alone, which the edit of an existing field
                   ' relies on. strBox names the value box: txtNumeric for decimals and
                   ' txtInitialValue for text.
                   If strType <> "" Then Type(f, "cmbData", strType)
                   Type(f, strBox, strValue)
                   Click(f, "cmdOK")
               End Sub
    End Function

    <Fact>
    Public Sub DataFieldsPageAddsEditsAndImportsFields()
        ' The sample process starts with 8 data fields, the count the refusal test leaves
        ' unchanged. This test adds Amount, Precise and InvoiceString, so 8 + 3 = 11; the edit of
        ' StringField adds none.
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oProcess As K2Studio.Process = SheetVerbs.SampleObject(oApp, "Process")
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("PropSheet", Sub(f)
                                    ShowPage(f, "Data Fields")
                                    Click(f, "cmdAdd")
                                End Sub) _
            .On("frmVariable", Variable("Amount", "Decimal", "txtNumeric", "12.5")) _
            .On("PropSheet", Sub(f) Click(f, "cmdAdd")) _
            .On("frmVariable", Variable("Precise", "Decimal", "txtNumeric", "1.2345678901234567891")) _
            .On("PropSheet", Sub(f)
                                 SelectRow(f, "lstData", "StringField")
                                 Click(f, "cmdEdit")
                             End Sub) _
            .On("frmVariable", Sub(f)
                                   TemplateTests.Check(f, "chkHiddenField")
                                   ' The hidden box is ticked first. The shared handler then fills
                                   ' the name and value and presses OK in the same showing of the
                                   ' dialog.
                                   Variable("StringField", "", "txtInitialValue", "hello")(f)
                               End Sub) _
            .On("PropSheet", Sub(f) Click(f, "cmdImport"))
        ' "StringField - String" is the field's text in the import tree. The first name given,
        ' StringField, clashes with the process's own field and is refused before InvoiceString is
        ' accepted.
        Import(oDriver, "StringField - String", "InvoiceString", "StringField").On("PropSheet", Sub(f) Click(f, "OK_cmd"))
        RunSheet(oDriver, oProcess, "Process")

        With oProcess.DataFields
            Assert.Equal(K2Studio.EnumDataType.dtDecimal, .Item("Amount").Type)
            Assert.Equal(12.5, CDbl(.Item("Amount").Value))
            ' A decimal keeps the digits a double would round away.
            Assert.Equal(1.2345678901234567891D, .Item("Precise").Value)
            Assert.Equal("hello", .Item("StringField").Value)
            ' Hidden is saved from the tick made in the edit dialog.
            Assert.True(.Item("StringField").Hidden)
            Assert.Equal(K2Studio.EnumDataType.dtString, .Item("InvoiceString").Type)
            Assert.Equal(11, .Count)
        End With
    End Sub

    ' Mono's file dialog: the file name typed into its name box, then Open.
    Private Shared Sub ChooseFile(ByVal oDialog As Form, ByVal strFile As String)
        ' The name box is taken as the first visible ComboBox with DropDown style. First throws if
        ' there is none, which fails the handler.
        Dim oBox As Control = AllControls(oDialog).First(Function(c) TypeOf c Is ComboBox AndAlso c.Visible AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)
        oBox.Text = strFile
        ' Button text is compared with ampersands removed, so a mnemonic such as "&Open" still
        ' matches.
        CType(AllControls(oDialog).First(Function(c) TypeOf c Is Button AndAlso c.Text.Replace("&", "") = "Open"), Button).PerformClick()
    End Sub

    Private Shared Function AllControls(ByVal oParent As Control) As IEnumerable(Of Control)
        ' Depth-first, with each control before its children, so First finds the earliest match in
        ' that order.
        Return oParent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    <Fact>
    Public Sub XmlFieldsPageAddsInferredSchemaColumnsAndImportedField()
        ' This folder is shared with the References test. CreateDirectory does nothing when the
        ' folder exists, and WriteAllText replaces files left by an earlier run.
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "SheetPageTests")
        IO.Directory.CreateDirectory(strFolder)
        Dim strXml As String = IO.Path.Combine(strFolder, "customer.xml")
        Dim strXsl As String = IO.Path.Combine(strFolder, "customer.xsl")
        ' The two child elements under Customer give the inferred tree "Customer Name Credit" and
        ' a schema that names Credit.
        IO.File.WriteAllText(strXml, "<?xml version=""1.0""?><Customer><Name>Ann</Name><Credit>12.5</Credit></Customer>")
        ' Its select path, Customer/Name, is the text the saved Xsl is checked for.
        IO.File.WriteAllText(strXsl, "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:template match=""/""><xsl:value-of select=""Customer/Name""/></xsl:template></xsl:stylesheet>")
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oProcess As K2Studio.Process = SheetVerbs.SampleObject(oApp, "Process")
        Dim strTree As String = Nothing
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("PropSheet", Sub(f)
                                    ShowPage(f, "XML Fields")
                                    Click(f, "cmdAdd")
                                End Sub) _
            .On("XMLFieldDetails", Sub(f)
                                       Type(f, "txtName", "Customer")
                                       Click(f, "cmdBrowse")
                                   End Sub) _
            .On("Open", Sub(f) ChooseFile(f, strXml)) _
            .On("XMLFieldDetails", Sub(f)
                                       ' The tree text is captured inside the handler while the
                                       ' dialog shows the loaded file, before switching to tab 1,
                                       ' where the XSLT browse button is.
                                       strTree = String.Join(" ", AllNodes(CType(Find(f, "DataTree"), TreeView).Nodes).Select(Function(n) n.Text))
                                       CType(Find(f, "TabControl1"), TabControl).SelectedIndex = 1
                                       Click(f, "cmdBrowseXSLT")
                                   End Sub) _
            .On("Open", Sub(f) ChooseFile(f, strXsl)) _
            .On("XMLFieldDetails", Sub(f) Click(f, "cmdOK")) _
            .On("PropSheet", Sub(f) Click(f, "cmdAddCols")) _
            .On("AddColumn", Sub(f)
                                 ' The item name contains a space, which the saved schema writes
                                 ' as Unit_Price with type xs:decimal.
                                 Type(f, "txtName", "Lines")
                                 Type(f, "txtItem", "Unit Price")
                                 Type(f, "cboType", "Decimal")
                                 Click(f, "cmdAdd")
                                 Click(f, "cmdOK")
                             End Sub) _
            .On("PropSheet", Sub(f) Click(f, "cmdImport"))
        ' No taken name is passed here, so Order is imported as InvoiceOrder on the first try. The
        ' sample's one XML field plus Customer, Lines and InvoiceOrder gives the count of 4.
        Import(oDriver, "Order", "InvoiceOrder").On("PropSheet", Sub(f) Click(f, "OK_cmd"))
        RunSheet(oDriver, oProcess, "Process")

        Assert.Equal("Customer Name Credit", strTree)
        With oProcess.XmlFields
            Assert.Contains("name=""Credit""", .Item("Customer").Schema)
            Assert.Contains("<Name>Ann</Name>", .Item("Customer").MetaData)
            Assert.Contains("Customer/Name", .Item("Customer").Xsl)
            Assert.Contains("<xs:element name=""Unit_Price"" type=""xs:decimal""", .Item("Lines").Schema)
            ' The imported field carries the source field's schema unchanged.
            Assert.Equal(.Item("Order").Schema, .Item("InvoiceOrder").Schema)
            Assert.Equal(4, .Count)
        End With
    End Sub

    Private Shared Function AllNodes(ByVal oNodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Pre-order like AllControls, so a node's text comes before its children's in the joined
        ' string.
        Return oNodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub ExceptionsPageEditsTheExceptionCodeAndClosesTheSheet()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oProcess As K2Studio.Process = SheetVerbs.SampleObject(oApp, "Process")
        Dim strCode As String = "Sub Main(K2 As ExceptionContext)" & vbCrLf & "    K2.LogError = True" & vbCrLf & "End Sub"
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("PropSheet", Sub(f)
                                    ShowPage(f, "Exceptions")
                                    Click(f, "cmdEditClientScript")
                                End Sub) _
            .On("Code", Sub(f)
                            ' The code window's first control receives the text, and the window is
                            ' closed directly rather than through a button.
                            f.Controls(0).Text = strCode
                            f.Close()
                        End Sub)
        RunSheet(oDriver, oProcess, "Process")

        Assert.Equal(strCode, oProcess.Exception.Code)
    End Sub

    Private Shared Function RowTexts(ByVal oForm As Form, ByVal strList As String) As String()
        Return CType(Find(oForm, strList), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
    End Function

    <Fact>
    Public Sub ReferencesPageAddsGacAndBrowsedAssembliesAndRemovesOne()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oProject As K2Studio.Project = SheetVerbs.SampleObject(oApp, "Project")
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "SheetPageTests")
        IO.Directory.CreateDirectory(strFolder)
        ' Any real assembly file serves for the browse. The studio's own assembly is copied under
        ' the new name, overwriting a copy from an earlier run.
        Dim strDll As String = IO.Path.Combine(strFolder, "OrderRules.dll")
        IO.File.Copy(GetType(K2Studio.Application).Assembly.Location, strDll, True)
        Dim strWsdl As String = IO.Path.Combine(strFolder, "OrderStatus.wsdl")
        Dim oReflector As New System.Web.Services.Description.ServiceDescriptionReflector
        oReflector.Reflect(GetType(OrderStatusService), "http://localhost/OrderStatus.asmx")
        oReflector.ServiceDescriptions(0).Write(strWsdl)
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("PropSheet", Sub(f)
                                    ShowPage(f, "References")
                                    Click(f, "cmdAdd")
                                End Sub) _
            .On("frmReferenceBrowser", Sub(f)
                                           SelectRow(f, "lstAssemblies", "System.Data")
                                           Click(f, "cmdSelect")
                                           Click(f, "cmdBrowse")
                                       End Sub) _
            .On("Open", Sub(f) ChooseFile(f, strDll)) _
            .On("frmReferenceBrowser", Sub(f)
                                           CType(Find(f, "TabControl1"), TabControl).SelectedTab = CType(Find(f, "tbWeb"), TabPage)
                                           Type(f, "txtURL", "file://" & strWsdl)
                                           Click(f, "cmdDiscover")
                                           Click(f, "cmdSelect")
                                           ' The selected list keeps the order of selection: the
                                           ' GAC entry, the browsed file, then the web reference
                                           ' by service name.
                                           Assert.Equal({"System.Data", "OrderRules.dll", "OrderStatus"}, RowTexts(f, "lstSelectedReferences"))
                                           Click(f, "cmdOK")
                                       End Sub) _
            .On("PropSheet", Sub(f)
                                 ' Removing a reference raises a message box, answered by the OK
                                 ' handler listed next.
                                 SelectRow(f, "lstRef", "System.Web")
                                 Click(f, "cmdRemove")
                             End Sub) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "OK")) _
            .On("PropSheet", Sub(f) Click(f, "OK_cmd"))
        RunSheet(oDriver, oProject, "Project")

        With oProject.References
            ' The GAC entry is stored with a .dll suffix, and the web reference becomes a compiled
            ' OrderStatus.dll. System.Web is gone, and System.Xml, which the sample already held,
            ' leads the list.
            Assert.Equal({"System.Xml", "System.Data.dll", "OrderRules.dll", "OrderStatus.dll"}, .Cast(Of K2Studio.Reference).Select(Function(r) r.Name).ToArray)
            Assert.True(.Item("System.Data.dll").GlobalAssemblyCache)
            ' The GAC reference carries its full assembly name, version included.
            Assert.StartsWith("System.Data, Version=4.0.0.0", .Item("System.Data.dll").FullName)
            Assert.False(.Item("OrderRules.dll").GlobalAssemblyCache)
            ' Browsed assemblies are copied into the project's reference folder.
            Assert.True(IO.File.Exists(IO.Path.Combine(.ReferenceFolder, "OrderRules.dll")))
            ' Loading the compiled web reference and finding a type named OrderStatusService shows
            ' the proxy was generated from the WSDL.
            Assert.NotNull(Reflection.Assembly.LoadFile(IO.Path.Combine(.ReferenceFolder, "OrderStatus.dll")).GetType("OrderStatusService"))
        End With
    End Sub

    <Fact>
    Public Sub ManualReferencesPageAddsATypedNameAndRemovesOne()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oMacros As K2Studio.Macros = SheetVerbs.SampleObject(oApp, "Macros")
        ' Both references are added first, so the removal below leaves one known entry to check.
        oMacros.References.Add("System.Web", "System.Web, Version=4.0.0.0", True)
        oMacros.References.Add("System.Xml", "System.Xml, Version=4.0.0.0", True)
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("PropSheet", Sub(f)
                                    ShowPage(f, "References")
                                    Click(f, "cmdAdd")
                                End Sub) _
            .On("Manual Reference", Sub(f)
                                        ' The dialog's first text box is given a name with
                                        ' surrounding spaces. The saved name is trimmed to
                                        ' OrderHelpers.dll and marked as outside the GAC.
                                        AllControls(f).OfType(Of TextBox).First.Text = " OrderHelpers.dll "
                                        TemplateTests.Press(f, "OK")
                                    End Sub) _
            .On("PropSheet", Sub(f)
                                 SelectRow(f, "lstRef", "System.Xml")
                                 Click(f, "cmdRemove")
                             End Sub) _
            .On("K2.net Studio", Sub(f) TemplateTests.Press(f, "OK")) _
            .On("PropSheet", Sub(f) Click(f, "OK_cmd"))
        RunSheet(oDriver, oMacros, "Macros")

        With oMacros.References
            ' The typed reference is appended after the kept System.Web, whose full name is saved
            ' unchanged.
            Assert.Equal({"System.Web", "OrderHelpers.dll"}, .Cast(Of K2Studio.Reference).Select(Function(r) r.Name).ToArray)
            Assert.Equal("System.Web, Version=4.0.0.0", .Item("System.Web").FullName)
            Assert.False(.Item("OrderHelpers.dll").GlobalAssemblyCache)
        End With
    End Sub

    Private Shared Function Refused(ByVal oSeen As List(Of String)) As Action(Of Form)
        Return Sub(f)
                   ' Messages are collected in order, so one assertion checks every refusal and
                   ' the order they came in.
                   oSeen.Add(TemplateTests.MessageText(f))
                   TemplateTests.Press(f, "OK")
               End Sub
    End Function

    <Fact>
    Public Sub DataFieldDialogRefusesDuplicateAndInvalidNames()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oProcess As K2Studio.Process = SheetVerbs.SampleObject(oApp, "Process")
        Dim oSeen As New List(Of String)
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("PropSheet", Sub(f)
                                    ShowPage(f, "Data Fields")
                                    Click(f, "cmdAdd")
                                End Sub) _
            .On("frmVariable", Variable(" stringfield ", "String", "txtInitialValue", "x")) _
            .On("K2.net Studio", Refused(oSeen)) _
            .On("frmVariable", Variable("Order(Total)", "String", "txtInitialValue", "x")) _
            .On("K2.net Studio", Refused(oSeen)) _
            .On("frmVariable", Sub(f) Click(f, "cmdCancel")) _
            .On("PropSheet", Sub(f) Click(f, "OK_cmd"))
        ' Surrounding spaces and a change of case do not get " stringfield " past the existing
        ' StringField, and the parentheses in "Order(Total)" are refused. After Cancel, the count
        ' stays at the sample's 8.
        RunSheet(oDriver, oProcess, "Process")

        Assert.Equal({"Data with this Name already exists. Please enter another Name.", "None of the following Characters may be used in a name: \ / : * ? "" < > , | ( )"}, oSeen)
        Assert.Equal(8, oProcess.DataFields.Count)
    End Sub

    <Fact>
    Public Sub XmlFieldDialogRefusesADuplicateName()
        Dim oApp As K2Studio.Application = Host.CreateApplication()
        Dim oProcess As K2Studio.Process = SheetVerbs.SampleObject(oApp, "Process")
        Dim oSeen As New List(Of String)
        Dim oDriver As New TemplateTests.Driver
        oDriver.On("PropSheet", Sub(f)
                                    ShowPage(f, "XML Fields")
                                    Click(f, "cmdAdd")
                                End Sub) _
            .On("XMLFieldDetails", Sub(f)
                                       ' "ORDER" clashes with the sample's Order field despite the
                                       ' different case, so after Cancel the count stays at 1.
                                       Type(f, "txtName", "ORDER")
                                       Click(f, "cmdOK")
                                   End Sub) _
            .On("K2.net Studio", Refused(oSeen)) _
            .On("XMLFieldDetails", Sub(f) Click(f, "cmdCancel")) _
            .On("PropSheet", Sub(f) Click(f, "OK_cmd"))
        RunSheet(oDriver, oProcess, "Process")

        Assert.Equal({"XML Field with this Name already exists. Please enter another Name."}, oSeen)
        Assert.Equal(1, oProcess.XmlFields.Count)
    End Sub

End Class

' A web service for the References page's Web tab to reference: its WSDL is written to a file.
<System.Web.Services.WebService(Namespace:="urn:orders")>
Public Class OrderStatusService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' This single web method gives the generated WSDL one operation to describe. The tests only
    ''' reflect it and do not call it.
    ''' </summary>
    <System.Web.Services.WebMethod()>
    Public Function GetStatus(ByVal OrderId As Integer) As String
        Return "Open"
    End Function
End Class
