' The 006 rules the wizards and pages rest on: field code strings, settings kept as XML, schemas built
' from the XML field tree, and the wizard controller's page order.
Public Class UtilitiesTests

    <Fact>
    Public Sub FieldTextBecomesVbAndCSharpExpressions()
        ' Each literal run is quoted and the parts are joined with &, while a [{...}] marker
        ' becomes its bare expression: "Hi [{x}] there" gives "Hi " & x & " there".
        Assert.Equal("""Hi "" & K2.ProcessInstance.Folio & "" there""", GeneralMod.GetK2Str("Hi [{K2.ProcessInstance.Folio}] there"))
        ' A text that is one marker alone yields only its expression, with no empty literals
        ' around it.
        Assert.Equal("K2.ProcessInstance.DataFields(""Amount"").Value", GeneralMod.GetK2Str("[{K2.ProcessInstance.DataFields(""Amount"").Value}]"))
        Assert.Equal("""a"" & System.Environment.NewLine & ""b""", GeneralMod.GetK2Str("a" & vbCrLf & "b"))
        ' A text that starts with a line break, or holds a + before a field, stays one literal.
        Assert.Equal("System.Environment.NewLine & ""abc""", GeneralMod.GetK2Str(vbCrLf & "abc"))
        ' The C# variant joins with + instead of &.
        Assert.Equal("""1+1 "" + K2.ProcessInstance.Folio", GeneralMod.GetK2StrCSharp("1+1 [{K2.ProcessInstance.Folio}]"))
        ' In C# literals a backslash becomes \\ and a quote \", and StringTable("...") becomes
        ' StringTable["..."].
        Assert.Equal("""Say \""\\"" + K2.StringTable[""Server""]", GeneralMod.GetK2StrCSharp("Say ""\[{K2.StringTable(""Server"")}]"))
    End Sub

    Public Class Settings
        Public Property Name As String
        Public Property Enabled As Boolean
        Public Property Count As Integer
        Public Property Extra As SourceCode.K2Utilities.PropertyCollection
    End Class

    <Fact>
    Public Sub SettingsRoundTripThroughXml()
        ' The name holds < and >, so the round trip also shows they survive being written and read
        ' back.
        Dim oSaved As New Settings With {.Name = "Mail <to>", .Enabled = True, .Count = 42, .Extra = New SourceCode.K2Utilities.PropertyCollection}
        oSaved.Extra.Add("Server", "localhost")
        Dim strXML As String = New XMLHelper().XMLFromClass(oSaved, "Settings")

        ' Declared As Object, so the reads below are late-bound; ClassFromXML fills this instance
        ' from the XML.
        Dim oRead As Object = New Settings
        Call New XMLHelper().ClassFromXML(oRead, strXML)
        Assert.Equal("Mail <to>", oRead.Name)
        Assert.True(oRead.Enabled)
        Assert.Equal(42, oRead.Count)
        Assert.Equal("localhost", oRead.Extra.Item("Server"))
    End Sub

    ''' <summary>
    ''' The node's Tag carries an XMLObject giving the data type and element or attribute;
    ''' BuildXSDSchema reads the tree through these tags.
    ''' </summary>
    Private Function NewNode(ByVal strName As String, ByVal eType As XMLObject.DataTypeEnum, ByVal eSchema As XMLObject.SchemaTypeEnum) As TreeNode
        Return New TreeNode(strName) With {.Tag = New XMLObject With {.DataType = eType, .SchemaType = eSchema}}
    End Function

    <Fact>
    Public Sub SchemaIsBuiltFromTheFieldTree()
        Dim oTree As New TreeView
        Dim oOrder As TreeNode = NewNode("Order", XMLObject.DataTypeEnum.dString, XMLObject.SchemaTypeEnum.dElement)
        oOrder.Nodes.Add(NewNode("Customer", XMLObject.DataTypeEnum.dString, XMLObject.SchemaTypeEnum.dElement))
        oOrder.Nodes.Add(NewNode("Quantity", XMLObject.DataTypeEnum.dInteger, XMLObject.SchemaTypeEnum.dElement))
        oOrder.Nodes.Add(NewNode("id", XMLObject.DataTypeEnum.dLong, XMLObject.SchemaTypeEnum.dAttribute))
        oTree.Nodes.Add(oOrder)

        Dim strSchema As String = New XMLObject().BuildXSDSchema(oTree)
        Dim oSet As New Schema.XmlSchemaSet
        oSet.Add(Schema.XmlSchema.Read(New IO.StringReader(strSchema), Nothing))
        oSet.Compile()
        Dim oDoc As New XmlDocument
        oDoc.LoadXml("<Order id=""7""><Customer>Ann</Customer><Quantity>3</Quantity></Order>")
        oDoc.Schemas = oSet
        ' With a Nothing handler, Validate throws on the first error instead of reporting it; this
        ' document passes.
        oDoc.Validate(Nothing)
        oDoc.LoadXml("<Order id=""7""><Customer>Ann</Customer><Quantity>three</Quantity></Order>")
        oDoc.Schemas = oSet
        Assert.Throws(Of Schema.XmlSchemaValidationException)(Sub() oDoc.Validate(Nothing))
    End Sub

    <Fact>
    Public Sub SchemaInferredFromASampleWithTwoNamespacesIsOneDocument()
        Dim oObject As New XMLObject
        ' The root and its child use two namespaces, yet the inferred schema is one document
        ' targeting the root's namespace.
        oObject.DetermineXSDString("", "<o:Order xmlns:o=""urn:orders"" xmlns:p=""urn:parties""><p:Customer>Ann</p:Customer></o:Order>")
        Dim oSchema As New XmlDocument
        oSchema.LoadXml(oObject.K2XMLSchema)
        Assert.Equal("urn:orders", oSchema.DocumentElement.GetAttribute("targetNamespace"))
    End Sub

    ''' <summary>
    ''' The test sets SkipMe and Problem; IsValid reports Problem and is true only when Problem is
    ''' empty.
    ''' </summary>
    Private Class Page
        Inherits UserControl
        Implements ITemplateItem
        Public Property SkipMe As Boolean Implements ITemplateItem.SkipMe
        Public Problem As String = ""
        Public Function IsValid(ByRef ErrorMessage As String) As Boolean Implements ITemplateItem.IsValid
            ErrorMessage = Problem
            Return Problem = ""
        End Function
    End Class

    <Fact>
    Public Sub WizardSkipsPagesAndStopsOnInvalidPage()
        Dim oFirst As New Page, oSkipped As New Page With {.SkipMe = True}, oLast As New Page With {.Problem = "Type a subject"}
        Dim oForm As New Form
        Dim oBack As New Button, oNext As New Button, oCancel As New Button
        oForm.Controls.AddRange({oBack, oNext, oCancel})
        Dim oController As New Controller("Wizard")
        With oController
            .ContainerForm = oForm
            .BackButton = oBack
            .NextButton = oNext
            .CancelButton = oCancel
            .TemplateItems.Add(oFirst)
            .TemplateItems.Add(oSkipped)
            .TemplateItems.Add(oLast)
        End With
        Dim oSeen As New List(Of String)
        AddHandler oController.ValidationFailed, Sub(i, msg) oSeen.Add("invalid " & i & ": " & msg)
        AddHandler oController.ClickFinish, Sub() oSeen.Add("finish")
        ' Trace: Next from 0 skips page 1 and lands on 2. Next on 2 fails validation and stays.
        ' Back skips 1 again to reach 0. Next goes to 2, and with the problem cleared, Next on the
        ' last page raises ClickFinish.
        AddHandler oForm.Shown, Sub()
                                    oNext.PerformClick()
                                    oSeen.Add("at " & oController.CurrentIndex)
                                    oNext.PerformClick()
                                    oSeen.Add("at " & oController.CurrentIndex)
                                    oBack.PerformClick()
                                    oSeen.Add("at " & oController.CurrentIndex)
                                    oNext.PerformClick()
                                    oLast.Problem = ""
                                    oNext.PerformClick()
                                End Sub
        oController.Start()
        Assert.Equal({"at 2", "invalid 2: Type a subject", "at 2", "at 0", "finish"}, oSeen.ToArray)
    End Sub

End Class
