' The 006 library classes that no part calls, used as a caller would use them.
<Collection("WinForms")>
Public Class LibraryTests

#Region "RequiredFieldValidator"

    ' A shown form with three validated text boxes: Name (required), Age (Byte 18..99), Code (three digits).
    Private Function ValidatorForm(ByVal v As RequiredFieldValidator, ByRef name As TextBox, ByRef age As TextBox, ByRef code As TextBox) As Form
        ' The three boxes are handed back through ByRef parameters so each test can set their Text
        ' directly. The rules are attached per control through the validator, keyed by the TextBox
        ' instance.
        Dim f As New Form
        name = New TextBox With {.Name = "txtName", .Location = New Point(10, 10)}
        age = New TextBox With {.Name = "txtAge", .Location = New Point(10, 40)}
        code = New TextBox With {.Name = "txtCode", .Location = New Point(10, 70)}
        f.Controls.AddRange(New Control() {name, age, code})
        v.SetRequired(name, True) : v.SetFieldTitle(name, "Name")
        v.SetDataType(age, DataTypeConstants.Byte) : v.SetMinValue(age, "18") : v.SetMaxValue(age, "99") : v.SetFieldTitle(age, "Age")
        v.SetRegularExpression(code, "\d{3}")
        ' The form is shown and its message queue pumped once, so the controls have handles and
        ' are visible before the validator is asked anything.
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    <Fact>
    Public Sub Validator_ValidEntriesGiveNoMessages_FirstBrokenRuleIsReportedFirst()
        Dim v As New RequiredFieldValidator
        Dim name As TextBox = Nothing, age As TextBox = Nothing, code As TextBox = Nothing
        Using f As Form = ValidatorForm(v, name, age, code)
            name.Text = "Ann" : age.Text = "42" : code.Text = "123"
            ' All three entries pass: "Ann" is not empty, 42 converts to Byte and lies in 18..99,
            ' and "123" matches \d{3}.
            Assert.Empty(v.InvalidMessages)
            Assert.Null(v.ValidationSummary)
            name.Text = "" : code.Text = "12a"
            ' Name is empty and "12a" fails the three-digit pattern, so exactly these two messages
            ' are expected, in the order the controls were set up. Age at 42 adds none. The Code
            ' message uses the control's Name, txtCode, because no field title was set for it.
            Assert.Equal(New String() {"Name is required.", "Entry in txtCode doesn't match expected format"}, v.InvalidMessages.ToArray(GetType(String)))
            ' The summary joins the same messages, each prefixed with " - ", with a CrLf between
            ' them and none after the last. With no messages it is Nothing rather than an empty
            ' string, as the earlier Null check shows.
            Assert.Equal(" - Name is required." & vbCrLf & " - Entry in txtCode doesn't match expected format", v.ValidationSummary)
            ' A disabled control is not checked.
            name.Enabled = False
            ' A control with no message yields an empty string, not Nothing.
            Assert.Equal("", v.GetErrorMessage(name))
        End Using
    End Sub

    ''' <summary>
    ''' Each case is checked on the Age box alone. "abc" is not a number and "300" exceeds Byte's
    ''' 255, so both fail conversion. "17" is below the minimum of 18 and "100" is above the maximum
    ''' of 99. The expected minimum and maximum messages are worded differently and are compared
    ''' exactly. Whitespace-only input is expected to give no message.
    ''' </summary>
    <Theory>
    <InlineData("abc", "Entry in Age can't be converted to type Byte")>
    <InlineData("300", "Entry in Age can't be converted to type Byte")>
    <InlineData("17", "Entry in Age is lesser than the minimum or 18")>
    <InlineData("100", "Age is greater than the maximum value of 99")>
    <InlineData("  ", "")>
    Public Sub Validator_TypeAndRangeRules(ByVal text As String, ByVal expected As String)
        Dim v As New RequiredFieldValidator
        Dim name As TextBox = Nothing, age As TextBox = Nothing, code As TextBox = Nothing
        Using f As Form = ValidatorForm(v, name, age, code)
            ' Name stays empty, but GetErrorMessage checks only the control passed to it, so the
            ' required rule on Name cannot show up here.
            age.Text = text
            Assert.Equal(expected, v.GetErrorMessage(age))
        End Using
    End Sub

    <Fact>
    Public Sub Validator_CustomMessageWinsOverEveryRule()
        Dim v As New RequiredFieldValidator
        Dim name As TextBox = Nothing, age As TextBox = Nothing, code As TextBox = Nothing
        Using f As Form = ValidatorForm(v, name, age, code)
            ' 50 passes both the type and the range rule, yet the custom text is still expected
            ' back. So a custom message is returned whether or not the rules pass.
            age.Text = "50"
            v.SetCustomMessage(age, "Age is locked")
            Assert.Equal("Age is locked", v.GetErrorMessage(age))
        End Using
    End Sub

#End Region

#Region "XMLBrowser"

    ''' <summary>
    ''' The schema has root Order holding Id and Item, and Item holding Qty. So Order/Item/Qty
    ''' exists in it and Order/Item/Price does not, which is the difference the two browser tests
    ''' turn on.
    ''' </summary>
    Private Const OrderXsd As String = "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
        "<xs:element name=""Order""><xs:complexType><xs:sequence>" &
        "<xs:element name=""Id"" type=""xs:int""/>" &
        "<xs:element name=""Item""><xs:complexType><xs:sequence><xs:element name=""Qty"" type=""xs:int""/></xs:sequence></xs:complexType></xs:element>" &
        "</xs:sequence></xs:complexType></xs:element></xs:schema>"

    ' Shows the browser modally; once it is idle, presses OK then Cancel (Cancel only matters if OK did nothing).
    ' Any other window (a message box) or a dialog still open after a few seconds is closed, so the test is bounded.
    Private Function RunBrowser(ByVal b As XMLBrowser, ByRef okEnabled As Boolean) As DialogResult
        ' enabled records the OK button's state at the moment of the press. It is copied out to
        ' okEnabled only in the Finally block, after ShowDialog has returned.
        Dim ticks As Integer = 0, enabled As Boolean
        ' A WinForms timer ticks on the UI thread and keeps ticking inside ShowDialog's modal
        ' loop, which is what lets the handler press buttons on a dialog that blocks this method.
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ticks += 1
                               ' The third tick comes about 300 ms after Start, which gives the
                               ' browser time to load the schema and select the default path
                               ' before OK is read and pressed.
                               If ticks = 3 Then
                                   Dim ok As Button = CType(b.Controls("cmdOK"), Button)
                                   enabled = ok.Enabled
                                   ok.PerformClick()
                                   If b.Visible Then CType(b.Controls("cmdCancel"), Button).PerformClick()
                               ElseIf ticks > 50 Then
                                   ' Application.OpenForms is copied into an ArrayList first
                                   ' because closing a form removes it from that collection while
                                   ' it is being enumerated.
                                   For Each f As Form In New ArrayList(Application.OpenForms)
                                       f.Close()
                                   Next
                               End If
                           End Sub
        t.Start()
        Try
            Return b.ShowDialog()
        Finally
            ' The timer is stopped whether ShowDialog returns or throws, so it cannot fire into a
            ' later test.
            t.Stop()
            okEnabled = enabled
        End Try
    End Function

    <Fact>
    Public Sub XMLBrowser_GoesToDefaultXPathAndReturnsIt()
        Dim okEnabled As Boolean
        ' The default path is given with surrounding spaces. The test expects OK to be accepted
        ' and XPath to come back trimmed.
        Using b As New XMLBrowser(OrderXsd, " Order/Item/Qty ")
            Assert.Equal(DialogResult.OK, RunBrowser(b, okEnabled))
            Assert.Equal("Order/Item/Qty", b.XPath)
        End Using
    End Sub

    <Fact>
    Public Sub XMLBrowser_XPathNotInSchemaSelectsNothing()
        ' okEnabled starts True, so the later False check proves the button was read as disabled
        ' rather than left at its default.
        Dim okEnabled As Boolean = True
        Using b As New XMLBrowser(OrderXsd, "Order/Item/Price")
            ' No schema node matches Price, so nothing is selected and OK stays disabled. Only the
            ' Cancel press can end the dialog, and XPath is expected to be empty.
            Assert.Equal(DialogResult.Cancel, RunBrowser(b, okEnabled))
            Assert.False(okEnabled)
            Assert.Equal("", b.XPath)
        End Using
    End Sub

#End Region

#Region "DataSourceTreeView and DataSourceObjects"

    ''' <summary>
    ''' A minimal item for the tree: plain auto-properties with no behaviour of their own.
    ''' </summary>
    Private Class Item
        Implements DataSourceTreeView.IDataSourceItem
        Public Property Name As String Implements DataSourceTreeView.IDataSourceItem.Name
        Public Property HasDummyNode As Boolean Implements DataSourceTreeView.IDataSourceItem.HasDummyNode
        Public Property Tag As Object Implements DataSourceTreeView.IDataSourceItem.Tag
        Public Property Draggable As Boolean Implements DataSourceTreeView.IDataSourceItem.Draggable
        Public Property ImageName As String Implements DataSourceTreeView.IDataSourceItem.ImageName
    End Class

    ''' <summary>
    ''' A list backed by an ArrayList. The indexer casts on read, so only the item interface type is
    ''' stored, and indexes are bounded by the ArrayList.
    ''' </summary>
    Private Class ItemList
        Implements DataSourceTreeView.IDataSourceList
        Private ReadOnly mItems As New ArrayList
        Default Public Property Item(ByVal Index As Integer) As DataSourceTreeView.IDataSourceItem Implements DataSourceTreeView.IDataSourceList.Item
            Get
                Return CType(mItems(Index), DataSourceTreeView.IDataSourceItem)
            End Get
            Set(ByVal value As DataSourceTreeView.IDataSourceItem)
                mItems(Index) = value
            End Set
        End Property
        Public Sub Add(ByVal Item As DataSourceTreeView.IDataSourceItem) Implements DataSourceTreeView.IDataSourceList.Add
            mItems.Add(Item)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    ' A folder-like source: the top item "Servers" yields two servers; a server yields its two queues.
    Private Class Source
        Implements DataSourceTreeView.IDataSource
        ''' <summary>
        ''' Names passed to FetchData, in call order, so a test can tell which nodes were loaded and
        ''' when.
        ''' </summary>
        Public Fetches As New ArrayList
        Public Property Name As String = "Queues" Implements DataSourceTreeView.IDataSource.Name
        Public Property ImageName As String = "root" Implements DataSourceTreeView.IDataSource.ImageName
        Public Property DataSourceItems As DataSourceTreeView.IDataSourceList = New ItemList Implements DataSourceTreeView.IDataSource.DataSourceItems
        ''' <summary>
        ''' Each call returns a new list. "Servers" yields srv1 and srv2, each flagged with a dummy
        ''' node so it can be expanded. Any other item yields two draggable queue items, for example
        ''' "srv2/in" and "srv2/out", whose Tag is "in" or "out".
        ''' </summary>
        Public Function FetchData(ByVal DataSourceItem As DataSourceTreeView.IDataSourceItem) As DataSourceTreeView.IDataSourceList Implements DataSourceTreeView.IDataSource.FetchData
            Fetches.Add(DataSourceItem.Name)
            Dim l As New ItemList
            If DataSourceItem.Name = "Servers" Then
                For Each s As String In {"srv1", "srv2"}
                    l.Add(New Item With {.Name = s, .HasDummyNode = True, .ImageName = "server"})
                Next
            Else
                For Each q As String In {"in", "out"}
                    l.Add(New Item With {.Name = DataSourceItem.Name & "/" & q, .ImageName = "queue", .Draggable = True, .Tag = q})
                Next
            End If
            Return l
        End Function
    End Class

    ''' <summary>
    ''' A blank 16x16 icon, so the tree can be given an image for each name without icon files. The
    ''' bitmap is disposed once GetHicon has produced the icon handle.
    ''' </summary>
    Private Shared Function BlankIcon() As Icon
        Using bmp As New Bitmap(16, 16)
            Return Icon.FromHandle(bmp.GetHicon())
        End Using
    End Function

    <Fact>
    Public Sub DataSourceTreeView_LoadsChildrenWhenNodeExpands()
        Dim src As New Source
        src.DataSourceItems.Add(New Item With {.Name = "Servers"})
        Using f As New Form, tv As New DataSourceTreeView
            f.Controls.Add(tv)
            ' The icons are added in the order root, server, queue, which gives them image indexes
            ' 0, 1 and 2. The ImageIndex checks below rely on that order.
            For Each n As String In {"root", "server", "queue"}
                tv.AddIcon(BlankIcon(), n)
            Next
            tv.DataSources.Add(src, src.Name)
            ' RefreshTree builds a root node for each data source, labelled with the source's Name
            ' and using its ImageName.
            tv.RefreshTree()
            f.Show()
            Application.DoEvents()
            Dim root As TreeNode = tv.Nodes(0)
            Assert.Equal("Queues", root.Text)
            Assert.Equal(0, root.ImageIndex)
            ' No fetch has happened before any node is expanded, so children are loaded only when
            ' a node expands.
            Assert.Empty(src.Fetches)

            ' Expanding the root fetches the children of "Servers" and replaces the placeholder
            ' with srv1 and srv2.
            root.Expand()
            Assert.Equal(New String() {"srv1", "srv2"}, (From n As TreeNode In root.Nodes Select n.Text).ToArray())
            Assert.Equal(1, root.Nodes(0).ImageIndex)
            ' Only srv2 is expanded, so srv1's queues are never fetched.
            root.Nodes(1).Expand()
            Assert.Equal(New String() {"srv2/in", "srv2/out"}, (From n As TreeNode In root.Nodes(1).Nodes Select n.Text).ToArray())
            Assert.Equal(2, root.Nodes(1).Nodes(0).ImageIndex)
            ' A node's Tag holds the item itself, and the item's own Tag, "in", comes from
            ' FetchData.
            Assert.Equal("in", CType(root.Nodes(1).Nodes(0).Tag, DataSourceTreeView.IDataSourceItem).Tag)

            ' Collapsing and expanding again fetches nothing more.
            root.Collapse()
            root.Expand()
            ' The log holds only "Servers" and "srv2". Expanding the root again reused its loaded
            ' children, and srv1 was never expanded.
            Assert.Equal(New String() {"Servers", "srv2"}, src.Fetches.ToArray(GetType(String)))
            ' Still exactly two children, so a second expansion adds no duplicates.
            Assert.Equal(2, root.Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DataSourceObjects_ItemsMirrorIntoTheTree()
        Dim il As New ImageList
        Dim names As New CImageListNames(il)
        ' Add returns the image index registered under a name, and it accepts a Bitmap as well as
        ' an Icon.
        Assert.Equal(0, names.Add("user.ico", BlankIcon()))
        Assert.Equal(1, names.Add("groups.ico", New Bitmap(16, 16)))
        Assert.Equal(2, names.Add("destination_Q.ico", BlankIcon()))
        ' A name that is already registered returns its first index and adds no image, so four
        ' calls leave three images.
        Assert.Equal(0, names.Add("user.ico", BlankIcon()))
        Assert.Equal(3, il.Images.Count)

        ' Directory: a group under the root, a user under the group.
        Dim adNode As New TreeNode("Directory")
        ' With ImageListNames set, items are expected to take image indexes by their type string.
        ' "Group" maps to 1 (groups.ico) and "USER" maps to 0 (user.ico).
        Dim ad As New CADRoot(adNode) With {.ImageListNames = names}
        Dim grp As CADItem = ad.ADItems.Add(New CADItem("Sales", "Group", "LDAP://cn=Sales"))
        Dim usr As CADItem = grp.ADItems.Add(New CADItem("ann", "USER", "LDAP://cn=ann"))
        ' The root stores itself in its tree node's Tag, and each item stores itself in its own
        ' node's Tag.
        Assert.Same(ad, adNode.Tag)
        Assert.Equal("Sales", adNode.Nodes(0).Text)
        Assert.Equal(1, adNode.Nodes(0).ImageIndex)
        Assert.Equal(0, adNode.Nodes(0).Nodes(0).ImageIndex)
        Assert.Same(usr, adNode.Nodes(0).Nodes(0).Tag)
        ' Renaming an item is expected to update its node's text at once.
        usr.Name = "Ann"
        Assert.Equal("Ann", adNode.Nodes(0).Nodes(0).Text)
        ' Remove takes the item out of its parent's collection and takes its node out of the
        ' parent node.
        usr.Remove()
        Assert.Equal(0, grp.ADItems.Count)
        Assert.Equal(0, adNode.Nodes(0).Nodes.Count)

        ' Destination queues: the same wiring, every item with the queue image.
        Dim dqNode As New TreeNode("Queues")
        Dim dq As New CDQRoot(dqNode) With {.ImageListNames = names}
        Dim q As CDQItem = dq.DQItems.Add(New CDQItem("Approvers", "Queue", "Q1"))
        q.DQItems.Add(New CDQItem("Managers", "Queue", "Q1/M"))
        Assert.Same(q, dq.DQItems(0))
        ' The queue item is expected at index 2, destination_Q.ico, even though its type string is
        ' "Queue".
        Assert.Equal(2, dqNode.Nodes(0).ImageIndex)
        Assert.Equal("Managers", dqNode.Nodes(0).Nodes(0).Text)
        ' Removing the parent item leaves the root collection and the root node empty. Its child
        ' goes with it.
        q.Remove()
        Assert.Equal(0, dq.DQItems.Count)
        Assert.Equal(0, dqNode.Nodes.Count)
    End Sub

#End Region

#Region "K2ContextProvider"

    Private Shared Function Attr(ByVal doc As XmlDocument, ByVal xpath As String) As String
        Dim n As XmlNode = doc.SelectSingleNode(xpath)
        ' The node's existence is asserted with a message naming the path, so a missing path fails
        ' with a readable message rather than a NullReferenceException on Value.
        Assert.True(n IsNot Nothing, "missing " & xpath)
        Return n.Value
    End Function

    <Fact>
    Public Sub ContextProvider_DesignTimeSkeletonHasEveryPathEmpty()
        Dim doc As New XmlDocument
        ' The design-time XML is built with no context object. Every listed attribute, down to
        ' deeply nested ones, is expected to be present and empty.
        doc.LoadXml(New K2ContextProvider().CreateLineRuleContextXML())
        Const lrc As String = "/K2ContextData/LineRuleContext"
        For Each p As String In {lrc & "/@LineRule", lrc & "/LineInstance/@ID", lrc & "/LineInstance/Line/@Name",
                                 lrc & "/LineInstance/StartActivityInstance/Destinations/Destination/User/ManagedUsers/@Count",
                                 lrc & "/ProcessInstance/@Folio", lrc & "/ProcessInstance/Originator/@Email",
                                 lrc & "/ProcessInstance/ActivityInstances/Item/FinishLineInstance/Line/@Name",
                                 lrc & "/ProcessInstance/Process/Activities/Activity/Events/Event/@Name",
                                 lrc & "/ProcessInstance/Process/Activities/Activity/StartLines/Line/@Name",
                                 lrc & "/ProcessInstance/Process/Lines/@Count"}
            Assert.Equal("", Attr(doc, p))
        Next
        ' StringTable needs only to contain an Item element; no value is checked.
        Assert.NotNull(doc.SelectSingleNode(lrc & "/StringTable/Item"))
    End Sub

    <Fact>
    Public Sub ContextProvider_RuntimeContextFillsValues()
        ' The sample context declared below supplies every value the assertions expect.
        Dim ctx As New Global.SourceCode.KO.LineRuleContext
        Dim doc As New XmlDocument
        doc.LoadXml(New K2ContextProvider().CreateRuntimeContextXML(ctx))
        Const lrc As String = "/K2ContextData/LineRuleContext"
        Assert.Equal("Approved = True", Attr(doc, lrc & "/@LineRule"))
        Assert.Equal("7", Attr(doc, lrc & "/LineInstance/@ID"))
        Assert.Equal("To Manager", Attr(doc, lrc & "/LineInstance/Line/@Name"))
        ' The sample's Result is the Boolean True and is expected as the text of an element,
        ' "True". IDs and names are expected as attributes.
        Assert.Equal("True", doc.SelectSingleNode(lrc & "/LineInstance/Result").InnerText)
        Assert.Equal("PO-1", Attr(doc, lrc & "/ProcessInstance/@Folio"))
        Assert.Equal("ann", Attr(doc, lrc & "/ProcessInstance/Originator/@Name"))
        ' ManagedUsers is a list holding "bob", which is expected as the text of a User element
        ' under the originator.
        Assert.Equal("bob", doc.SelectSingleNode(lrc & "/ProcessInstance/Originator/ManagedUsers/User").InnerText)
        Assert.Equal("Running", doc.SelectSingleNode(lrc & "/ProcessInstance/Status").InnerText)
        ' Count attributes follow the sample lists: one activity instance, whose ID is 3.
        Assert.Equal("1", Attr(doc, lrc & "/ProcessInstance/ActivityInstances/@Count"))
        Assert.Equal("3", Attr(doc, lrc & "/ProcessInstance/ActivityInstances/Item/@ID"))
        ' The activity instance's finish line comes from its own nested line instance, so the same
        ' line name appears again here.
        Assert.Equal("To Manager", Attr(doc, lrc & "/ProcessInstance/ActivityInstances/Item/FinishLineInstance/Line/@Name"))
        Assert.Equal("Purchase", Attr(doc, lrc & "/ProcessInstance/Process/@Name"))
        Assert.Equal("Approve", Attr(doc, lrc & "/ProcessInstance/Process/Activities/Activity/@Name"))
        Assert.Equal("1", Attr(doc, lrc & "/ProcessInstance/Process/Activities/@Count"))
    End Sub

    <Fact>
    Public Sub ContextProvider_OtherObjectsAndMissingMembersAreRefused()
        ' An object that is not a line-rule context yields Nothing rather than an exception.
        Assert.Null(New K2ContextProvider().CreateRuntimeContextXML(New Object))
        ' A context whose line instance lacks the members read fails with a plain Exception.
        Dim ctx As New Global.SourceCode.KO.LineRuleContext With {.LineInstance = "not a line instance"}
        ' ThrowsAny also accepts subclasses, so the exact-type check that follows is what pins the
        ' error to Exception itself.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() New K2ContextProvider().CreateRuntimeContextXML(ctx))
        Assert.Equal(GetType(Exception), ex.GetType())
    End Sub

#End Region

#Region "GeneralFunctions.HTTPPost, Encoding, K2CodeLineFactory"

    ' Serves one request on loopback: replies with the given status and "got:" + the body read, repeated to pass 256 chars.
    Private Function Serve(ByVal status As Integer, ByRef url As String) As System.Threading.Thread
        ' Port 0 lets the OS pick a free port. The URL is then built from the port actually bound.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        url = "http://127.0.0.1:" & CType(l.LocalEndpoint, IPEndPoint).Port & "/post/"
        Dim th As New System.Threading.Thread(Sub()
                                 Try
                                     Dim r As IAsyncResult = l.BeginAcceptTcpClient(Nothing, Nothing)
                                     ' The accept waits at most 10 seconds, so the server thread
                                     ' ends even when the client never connects.
                                     If Not r.AsyncWaitHandle.WaitOne(10000) Then Exit Sub
                                     Using c As Sockets.TcpClient = l.EndAcceptTcpClient(r)
                                         Dim s As Sockets.NetworkStream = c.GetStream()
                                         Dim head As String = ""
                                         ' The header is read one byte at a time until the blank
                                         ' line. ChrW maps each byte to one character, which holds
                                         ' for ASCII headers.
                                         While Not head.EndsWith(vbCrLf & vbCrLf)
                                             head &= ChrW(s.ReadByte())
                                         End While
                                         Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(head, "Content-Length: *(\d+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                                         ' The array's upper bound is length minus one.
                                         ' Content-Length 7 gives body(6), which is 7 bytes, and a
                                         ' missing header gives body(-1), which is an empty array.
                                         Dim body(If(m.Success, CInt(m.Groups(1).Value), 0) - 1) As Byte
                                         Dim n As Integer = 0
                                         ' Read may return fewer bytes than asked for, so it is
                                         ' repeated until the body is full.
                                         While n < body.Length
                                             n += s.Read(body, n, body.Length - n)
                                         End While
                                         ' The request line's first word is the method. For the
                                         ' body "a=1&b=2" the text is "POST got:a=1&b=2" plus 300
                                         ' dots: 9 + 7 + 300 = 316 characters.
                                         Dim text As String = head.Split(" "c)(0) & " got:" & System.Text.Encoding.ASCII.GetString(body) & New String("."c, 300)
                                         ' Content-Length uses the character count, which equals
                                         ' the byte count for ASCII. "Connection: close" tells the
                                         ' client that nothing more follows on this socket.
                                         Dim reply As Byte() = System.Text.Encoding.ASCII.GetBytes("HTTP/1.1 " & status & " X" & vbCrLf & "Content-Length: " & text.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & text)
                                         s.Write(reply, 0, reply.Length)
                                     End Using
                                 Finally
                                     ' The listener is stopped in every case, whether or not a
                                     ' request was served.
                                     l.Stop()
                                 End Try
                             End Sub)
        ' A background thread cannot keep the test process alive if it is still waiting.
        th.IsBackground = True
        th.Start()
        Return th
    End Function

    <Fact>
    Public Sub HTTPPost_PostsDataAndReturnsWholeReply()
        Dim url As String = Nothing
        Dim th As System.Threading.Thread = Serve(200, url)
        Dim reply As String = New GeneralFunctions().HTTPPost(url, "a=1&b=2")
        ' The whole 316-character reply is expected back, not a truncated first part.
        Assert.Equal("POST got:a=1&b=2" & New String("."c, 300), reply)
        th.Join(10000)
        ' Each server answers only one request, so a new one is started for the second post.
        th = Serve(200, url)
        ' With an empty body the dots follow "got:" directly.
        Assert.StartsWith("POST got:.", New GeneralFunctions().HTTPPost(url, ""))
        th.Join(10000)
    End Sub

    <Fact>
    Public Sub HTTPPost_ServerErrorIsThrown()
        Dim url As String = Nothing
        Dim th As System.Threading.Thread = Serve(500, url)
        ' A 500 status is expected to surface as a WebException whose Response is the server's
        ' HttpWebResponse.
        Dim ex As WebException = Assert.Throws(Of WebException)(Function() New GeneralFunctions().HTTPPost(url, "x"))
        Assert.Equal(HttpStatusCode.InternalServerError, CType(ex.Response, HttpWebResponse).StatusCode)
        th.Join(10000)
    End Sub

    <Fact>
    Public Sub Encoding_Base64RoundTripsEveryPaddingLength()
        Dim enc As New SourceCode.K2Utilities.Encoding
        ' Lengths 0 to 10 cover every remainder mod 3, so each padding case is checked: none, one
        ' "=" and two "=". The empty array is included.
        For n As Integer = 0 To 10
            ' data(n - 1) holds n bytes. n = 0 gives an empty array.
            Dim data(n - 1) As Byte
            ' i * 37 Mod 256 spreads the byte values. The largest here is 9 * 37 = 333, which
            ' becomes 77.
            For i As Integer = 0 To n - 1 : data(i) = CByte(i * 37 Mod 256) : Next
            Dim s As String = enc.EncodeBase64(data)
            ' The framework's encoder is the reference output, and the decode must give back the
            ' same bytes.
            Assert.Equal(Convert.ToBase64String(data), s)
            Assert.Equal(data, enc.DecodeBase64(s))
        Next
    End Sub

    <Fact>
    Public Sub K2CodeLineFactory_SplitsTextAndFieldTokens()
        Dim f As New K2CodeLineFactory
        ' Text is split into literal runs and [{...}] tokens, in order.
        f.K2String = "Dear [{Originator}], order [{Folio}] is ready"
        Assert.Equal(New String() {"Dear ", "[{Originator}]", ", order ", "[{Folio}]", " is ready"}, f.FieldCodeLines.ToArray(GetType(String)))
        ' Two adjacent tokens give no empty piece between them.
        Assert.Equal(New String() {"[{A}]", "[{B}]"}, f.FieldCodeLines("[{A}][{B}]").ToArray(GetType(String)))
        ' An empty input is expected to give one empty string, not an empty list.
        Assert.Equal(New String() {""}, f.FieldCodeLines("").ToArray(GetType(String)))
    End Sub

#End Region

End Class

' Stands in for the workflow server's line-rule context object (the server's runtime is not here): the members
' K2ContextProvider reads, with small sample values. Collections are 0-based lists with Count and Item(i).
Namespace Global.SourceCode.KO
    Public Class LineRuleContext
        Public Property LineRule As String = "Approved = True"
        ''' <summary>
        ''' Typed Object so that a test can put any value here, as the refusal test does with a
        ''' string.
        ''' </summary>
        Public Property LineInstance As Object = New CtxLineInstance
        Public Property ProcessInstance As Object = New CtxProcessInstance
        Public Property StringTable As Object = Nothing
    End Class

    Public Class CtxLine
        Public Property Name As String = "To Manager"
        Public Property Description As String = "manager approval"
        Public Property MetaData As String = ""
    End Class

    Public Class CtxLineInstance
        Public Property ID As Integer = 7
        Public Property Line As Object = New CtxLine
        ''' <summary>
        ''' A Boolean, not a string. The provider is expected to render it as "True".
        ''' </summary>
        Public Property Result As Object = True
        Public Property StartActivityInstance As Object = Nothing
        Public Property FinishActivityInstance As Object = Nothing
    End Class

    Public Class CtxUser
        Public Property Name As String = "ann"
        Public Property Email As String = "ann@example.org"
        Public Property Description As String = ""
        Public Property Manager As String = "carl"
        Public Property ManagedUsers As Object = New List(Of String) From {"bob"}
    End Class

    Public Class CtxActivityInstance
        Public Property ID As Integer = 3
        Public Property Destinations As Object = Nothing
        Public Property ExpectedDuration As Integer = 60
        Public Property FinishDate As String = ""
        Public Property StartDate As String = "2024-01-02"
        ''' <summary>
        ''' A nested line instance, so the finish line's name matches the line instance's line name.
        ''' </summary>
        Public Property FinishLineInstance As Object = New CtxLineInstance
        Public Property Priority As Integer = 1
        Public Property Slots As Integer = 1
        Public Property Status As String = "Active"
    End Class

    Public Class CtxActivity
        Public Property Name As String = "Approve"
        Public Property Description As String = ""
        Public Property MetaData As String = ""
        Public Property ExpectedDuration As Integer = 60
        Public Property Priority As Integer = 1
        Public Property Slots As Integer = 1
        Public Property Events As Object = Nothing
        Public Property StartLines As Object = Nothing
        Public Property FinishLines As Object = New List(Of Object) From {New CtxLine}
    End Class

    Public Class CtxProcess
        Public Property Name As String = "Purchase"
        Public Property Description As String = ""
        Public Property MetaData As String = ""
        Public Property ExpectedDuration As Integer = 0
        Public Property Priority As Integer = 1
        Public Property Activities As Object = New List(Of Object) From {New CtxActivity}
        Public Property Lines As Object = New List(Of Object) From {New CtxLine}
    End Class

    Public Class CtxProcessInstance
        Public Property ID As Integer = 42
        Public Property Folio As String = "PO-1"
        Public Property Priority As Integer = 1
        Public Property ExpectedDuration As Integer = 0
        Public Property StartDate As String = "2024-01-02"
        Public Property Status As String = "Running"
        Public Property Originator As Object = New CtxUser
        Public Property Process As Object = New CtxProcess
        ''' <summary>
        ''' One-element lists, so the provider's Count attributes are expected to be "1".
        ''' </summary>
        Public Property ActivityInstances As Object = New List(Of Object) From {New CtxActivityInstance}
    End Class
End Namespace
