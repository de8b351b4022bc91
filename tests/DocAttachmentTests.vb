' Document attachments: K2DocAttachment on the example's client page against the document
' library stand-in (stubs/DocumentLibrary, served by the same host at _vti_bin/K2SpsList.asmx),
' driven as a browser posts the page (the whole form as multipart/form-data, with the file), and
' the library folder and the workflow store read back.
Public Class DocAttachmentTests
    Implements IClassFixture(Of WebTests.ExampleSite)

    ''' <summary>
    ''' The prefix of every field name the attachment control posts. Button and input names are
    ''' appended to it.
    ''' </summary>
    Private Const Control As String = "docAttachments$docAttachments_"
    Private ReadOnly _site As WebTests.ExampleSite
    Private ReadOnly _library As String

    Public Sub New(ByVal site As WebTests.ExampleSite)
        _site = site
        ' The library folder is App_Data/Library, found two levels above the store file.
        _library = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(site.StorePath)), "App_Data/Library")
    End Sub

    ' The client page's browser: the form's fields as the page last gave them, posted back as
    ' multipart/form-data with the changes and an optional file for the control's file input.
    Private Class DocBrowser
        Private ReadOnly _site As WebTests.ExampleSite
        ''' <summary>
        ''' One cookie container serves every request, so the site's session carries from page to
        ''' page.
        ''' </summary>
        Private ReadOnly _cookies As New CookieContainer
        ''' <summary>
        ''' Rebuilt from each response by Send. Post starts from these values.
        ''' </summary>
        Private _fields As New List(Of KeyValuePair(Of String, String))
        Public Html As String
        Public Url As String

        Public Sub New(ByVal site As WebTests.ExampleSite)
            _site = site
        End Sub

        Public Function Open(ByVal sPage As String) As DocBrowser
            Return Send(WebRequest.Create(_site.BaseUrl & sPage))
        End Function

        ' Changes are name, value pairs replacing the page's values of that name.
        Public Function Post(ByVal sFileName As String, ByVal bFile() As Byte, ByVal ParamArray Changes() As String) As DocBrowser
            ' Works on a copy, so the page's fields stay as the last response gave them until the
            ' next Send.
            Dim oFields As New List(Of KeyValuePair(Of String, String))(_fields)
            ' Changes are read in pairs. An odd count fails when the missing value is read.
            For i As Integer = 0 To Changes.Length - 1 Step 2
                Dim sName As String = Changes(i)
                ' Every field of that name is dropped first, so a change replaces the value
                ' instead of posting it twice.
                oFields.RemoveAll(Function(f) f.Key = sName)
                oFields.Add(New KeyValuePair(Of String, String)(sName, Changes(i + 1)))
            Next
            Dim sBoundary As String = Guid.NewGuid.ToString("N")
            Dim oBody As New IO.MemoryStream
            ' Strings are UTF-8 encoded. File bytes are written raw below, so binary content
            ' passes through unchanged.
            Dim Write As Action(Of String) = Sub(s) oBody.Write(Text.Encoding.UTF8.GetBytes(s), 0, Text.Encoding.UTF8.GetByteCount(s))
            For Each oField As KeyValuePair(Of String, String) In oFields
                Write("--" & sBoundary & vbCrLf & "Content-Disposition: form-data; name=""" & oField.Key & """" & vbCrLf & vbCrLf & oField.Value & vbCrLf)
            Next
            ' The file part is sent on every post, even with no name and no bytes, as a browser
            ' sends an empty file input.
            Write("--" & sBoundary & vbCrLf & "Content-Disposition: form-data; name=""" & Control & "AddFileBrowse""; filename=""" & sFileName & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
            If Not bFile Is Nothing Then oBody.Write(bFile, 0, bFile.Length)
            Write(vbCrLf & "--" & sBoundary & "--" & vbCrLf)
            ' Posts back to the URL of the last response, which follows any redirect, rather than
            ' to the path first opened.
            Dim oRequest As HttpWebRequest = WebRequest.Create(Url)
            oRequest.Method = "POST"
            oRequest.ContentType = "multipart/form-data; boundary=" & sBoundary
            oRequest.GetRequestStream.Write(oBody.ToArray, 0, CInt(oBody.Length))
            Return Send(oRequest)
        End Function

        ' A button of the control: an image button posts its click point, a submit button its text.
        Public Function Click(ByVal sButton As String, ByVal ParamArray Changes() As String) As DocBrowser
            Dim oChanges As New List(Of String)(Changes)
            Dim oSubmit As Match = Regex.Match(Html, "<input type=""submit"" name=""" & Regex.Escape(Control & sButton) & """ value=""([^""]*)""")
            ' A submit button posts its name with its shown value. Anything else is treated as an
            ' image button and posts a click point of 4,4.
            If oSubmit.Success Then oChanges.AddRange({Control & sButton, oSubmit.Groups(1).Value}) Else oChanges.AddRange({Control & sButton & ".x", "4", Control & sButton & ".y", "4"})
            Return Post("", Nothing, oChanges.ToArray)
        End Function

        ' A click on the plus sign ("e") or the text ("s") of the destination tree's node with this text.
        Public Function Tree(ByVal sAction As String, ByVal sNode As String) As DocBrowser
            ' Group 1 is the tree control's postback target and group 2 the node's value path,
            ' taken from the link whose text is the node's text.
            Dim oNode As Match = Regex.Match(Html, "__doPostBack\(&#39;(docAttachments\$ctl\d+)&#39;,&#39;[ecs]:([\d.]+)&#39;\)""[^>]*>" & Regex.Escape(sNode) & "<")
            ' The plus-sign link for the same value path posts e when the node is closed and c
            ' when it is open.
            Dim oPlus As Match = Regex.Match(Html, "__doPostBack\(&#39;[^&]*&#39;,&#39;(e|c):" & Regex.Escape(oNode.Groups(2).Value) & "&#39;\)")
            Assert.True(oNode.Success, "no tree node " & sNode)
            ' An expand asserts the node is closed, so the click cannot collapse it by mistake.
            If sAction = "e" Then Assert.Equal("e", oPlus.Groups(1).Value)
            ' Sets the event target and argument the way the page's __doPostBack script would.
            Return Post("", Nothing, "__EVENTTARGET", oNode.Groups(1).Value, "__EVENTARGUMENT", sAction & ":" & oNode.Groups(2).Value)
        End Function

        Private Function Send(ByVal oRequest As HttpWebRequest) As DocBrowser
            oRequest.CookieContainer = _cookies
            oRequest.Timeout = 120000
            Using oResponse As WebResponse = oRequest.GetResponse, oReader As New IO.StreamReader(oResponse.GetResponseStream)
                Html = oReader.ReadToEnd
                ' ResponseUri is the URL after any redirect, and later posts go there.
                Url = oResponse.ResponseUri.ToString
            End Using
            _fields.Clear()
            For Each oInput As Match In Regex.Matches(Html, "<input ([^>]*)>")
                Dim sType As String = Attribute(oInput.Value, "type")
                ' Only the inputs a browser would submit are captured: hidden and text inputs, and
                ' checkboxes and radios that are checked.
                If sType = "hidden" OrElse sType = "text" OrElse ((sType = "checkbox" OrElse sType = "radio") AndAlso oInput.Value.Contains("checked=")) Then
                    ' A checked checkbox without a value posts "on", as browsers do.
                    _fields.Add(New KeyValuePair(Of String, String)(Attribute(oInput.Value, "name"), IIf(sType = "checkbox" AndAlso Not oInput.Value.Contains("value="), "on", Attribute(oInput.Value, "value"))))
                End If
            Next
            For Each oSelect As Match In Regex.Matches(Html, "<select name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
                ' Only options written with selected before value are matched.
                For Each oOption As Match In Regex.Matches(oSelect.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
                    _fields.Add(New KeyValuePair(Of String, String)(oSelect.Groups(1).Value, WebUtility.HtmlDecode(oOption.Groups(1).Value)))
                Next
            Next
            For Each oArea As Match In Regex.Matches(Html, "<textarea[^>]* name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
                ' Text-area contents are trimmed of surrounding whitespace and HTML-decoded.
                _fields.Add(New KeyValuePair(Of String, String)(oArea.Groups(1).Value, WebUtility.HtmlDecode(oArea.Groups(2).Value.Trim)))
            Next
            Return Me
        End Function

        Private Shared Function Attribute(ByVal sTag As String, ByVal sName As String) As String
            ' The leading space keeps one attribute name from matching the end of another. A
            ' missing attribute yields "".
            Return WebUtility.HtmlDecode(Regex.Match(sTag, " " & sName & "=""([^""]*)""").Groups(1).Value)
        End Function

        ' The listed documents' names.
        Public Function Documents() As String()
            ' One name for each listed row, taken from its docname attribute and decoded.
            Return Regex.Matches(Html, "<tr server=""[^""]*"" site=""[^""]*"" workspace=""[^""]*"" folder=""[^""]*"" docname=""([^""]*)""").Cast(Of Match).Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).ToArray
        End Function

        ' The error panel's text when it shows, else "".
        Public Function ErrorShown() As String
            Dim oError As Match = Regex.Match(Html, "id=""docAttachments_errorDiv"" style=""display: ([^""]*)"".*?<span runat=""server""[^>]*>([^<]*)</span>", RegexOptions.Singleline)
            ' A panel styled display: none gives "". Otherwise the first span's text after the
            ' panel is returned.
            Return IIf(oError.Groups(1).Value = "none", "", WebUtility.HtmlDecode(oError.Groups(2).Value))
        End Function

        Public Function Panel(ByVal sName As String) As Boolean
            ' A panel counts as open when its style reads display: with an empty value.
            Return Regex.IsMatch(Html, "id=""docAttachments_" & sName & "Div""[^>]* style=""display: """)
        End Function
    End Class

    ' A new order's client page, with the add panel open at the folder Reports of site demo
    ' (browsed as a user does: Portal Sites, the site's plus sign, the folder's plus sign, the folder).
    Private Function OpenAtReports(ByRef sFolio As String) As DocBrowser
        ' Each click acts on the page the previous click returned, so the order is the path a user
        ' browses.
        Return OpenAddPanel(sFolio, "Client.aspx").Tree("s", "Portal Sites").Tree("e", "demo").Tree("e", "Shared Documents").Tree("s", "Reports")
    End Function

    ' A new order's client page of that name, with the add panel open.
    Private Function OpenAddPanel(ByRef sFolio As String, ByVal sPage As String) As DocBrowser
        ' A fresh folio on every call, so tests sharing the store never pick up each other's
        ' instance.
        sFolio = "D-" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim oPlan As WebTests.Browser = New WebTests.Browser(_site).Open("Plan.aspx")
        ' Edits grid row 1, fills it with Bolts and 1, and starts the plan under the new folio.
        oPlan.PostBack(oPlan.GridLink(1, "Edit"))
        oPlan.PostBack(oPlan.GridLink(1, "Update"), "grdLines$ctl01$ctl00", "Bolts", "grdLines$ctl01$ctl01", "1")
        oPlan.Post("txtFolio", sFolio, "btnPlan", "Start")
        ' The worklist item's serial number for that folio opens the client page for the order.
        Dim sSerial As String = _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']/WorklistItem/@serialNumber").Value
        Dim oBrowser As DocBrowser = New DocBrowser(_site).Open(sPage & "?sn=" & sSerial)
        oBrowser.Click("AddImageButton")
        Assert.True(oBrowser.Panel("add"))
        Return oBrowser
    End Function

    Private Function SavedDocuments(ByVal sFolio As String) As XmlDocument
        Dim oDocuments As New XmlDocument
        ' The field holds the document list as XML text inside the store, so it is parsed a second
        ' time.
        oDocuments.LoadXml(_site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']/XmlField[@name='AttachedDocuments']/Value").InnerText)
        Return oDocuments
    End Function

    <Fact>
    Public Sub AttachCheckOutCheckInAndRemoveADocument()
        Dim sFolio As String = Nothing
        ' The & in the name checks that the control encodes and decodes names along the whole
        ' path.
        Dim sName As String = "R&D Report " & Guid.NewGuid.ToString("N").Substring(0, 6) & ".txt"
        Dim sFile As String = IO.Path.Combine(_library, "sites/demo/Shared Documents/Reports", sName)
        Dim oBrowser As DocBrowser = OpenAtReports(sFolio)

        oBrowser.Post(sName, Text.Encoding.ASCII.GetBytes("first draft"), Control & "AddFileOKButton", "Add")
        Assert.Equal("", oBrowser.ErrorShown)
        Assert.Equal({sName}, oBrowser.Documents)
        Assert.Equal("first draft", IO.File.ReadAllText(sFile))
        Assert.Contains("Document is checked in", oBrowser.Html)

        ' Suffix _1 addresses the first listed document.
        oBrowser.Click("CheckOutImage_1")
        Assert.Equal("", oBrowser.ErrorShown)
        Assert.Contains("checkedoutbyuser.gif", oBrowser.Html)
        Dim oState As New XmlDocument
        ' Check-out state is kept in a .checkouts.xml file in the document's folder.
        oState.Load(IO.Path.Combine(IO.Path.GetDirectoryName(sFile), ".checkouts.xml"))
        Assert.Equal("CheckedOut", oState.SelectSingleNode("/CheckOuts/Document[@Name='" & sName & "']/@Status").Value)

        oBrowser.Click("CheckInImage_1")
        Assert.True(oBrowser.Panel("checkin"))
        Assert.Contains("Check In Document: " & WebUtility.HtmlEncode(sName) & "<", oBrowser.Html)
        oBrowser.Click("CheckInFileOKButton", Control & "CheckInFileComments", "looked at")
        Assert.Equal("", oBrowser.ErrorShown)
        Assert.Contains("Document is checked in", oBrowser.Html)
        oState.Load(IO.Path.Combine(IO.Path.GetDirectoryName(sFile), ".checkouts.xml"))
        Assert.Equal("None", oState.SelectSingleNode("/CheckOuts/Document[@Name='" & sName & "']/@Status").Value)
        Assert.Equal("looked at", oState.SelectSingleNode("/CheckOuts/Document[@Name='" & sName & "']/@Comment").Value)

        ' Save writes the control's list into the instance's AttachedDocuments field.
        oBrowser.Post("", Nothing, "btnUpdate", "Save")
        Dim oSaved As XmlNode = SavedDocuments(sFolio).SelectSingleNode("/spsdocuments/documents/document[@id='1']")
        Assert.Equal(sName, oSaved.SelectSingleNode("docname").InnerText)
        Assert.Equal("sites/demo", oSaved.SelectSingleNode("site").InnerText)
        Assert.Equal("Shared Documents/Reports", oSaved.SelectSingleNode("folder").InnerText)
        ' server is the base URL without its trailing slash. filefullurl joins the base URL, site,
        ' folder and name.
        Assert.Equal(_site.BaseUrl.TrimEnd("/"c), oSaved.SelectSingleNode("server").InnerText)
        Assert.Equal(_site.BaseUrl & "sites/demo/Shared Documents/Reports/" & sName, oSaved.SelectSingleNode("filefullurl").InnerText)

        oBrowser.Click("RemoveImage_1")
        Assert.True(oBrowser.Panel("remove"))
        Assert.Contains("the document, " & WebUtility.HtmlEncode(sName) & ", from", oBrowser.Html)
        ' The remove-files checkbox is found by its label, and checking it posts "on".
        oBrowser.Click("RemoveOKButton", Regex.Match(oBrowser.Html, "name=""([^""]*)"" /><label[^>]*>Remove Physical Files").Groups(1).Value, "on")
        Assert.Empty(oBrowser.Documents)
        Assert.False(IO.File.Exists(sFile))
        oBrowser.Post("", Nothing, "btnUpdate", "Save")
        ' After removal and a second save, the saved list has no documents.
        Assert.Equal(0, SavedDocuments(sFolio).SelectNodes("/spsdocuments/documents/document").Count)
    End Sub

    <Fact>
    Public Sub UploadOverADocumentCheckedOutToAnotherUserShowsTheLibrarysRefusal()
        Dim sFolio As String = Nothing
        Dim sName As String = "Held " & Guid.NewGuid.ToString("N").Substring(0, 6) & ".txt"
        Dim oBrowser As DocBrowser = OpenAtReports(sFolio)
        Dim sFolder As String = IO.Path.Combine(_library, "sites/demo/Shared Documents/Reports")
        IO.File.WriteAllText(IO.Path.Combine(sFolder, sName), "alice's")
        Dim oState As New XmlDocument
        ' Extends the folder's existing check-out file, or starts a new one, so that other records
        ' are kept.
        If IO.File.Exists(IO.Path.Combine(sFolder, ".checkouts.xml")) Then oState.Load(IO.Path.Combine(sFolder, ".checkouts.xml")) Else oState.LoadXml("<CheckOuts />")
        Dim oHeld As XmlElement = oState.DocumentElement.AppendChild(oState.CreateElement("Document"))
        oHeld.SetAttribute("Name", sName)
        oHeld.SetAttribute("Status", "CheckedOut")
        oHeld.SetAttribute("CheckedOutBy", "alice")
        oState.Save(IO.Path.Combine(sFolder, ".checkouts.xml"))

        oBrowser.Post(sName, Text.Encoding.ASCII.GetBytes("mine"), Control & "AddFileOKButton", "Add")
        ' The library's refusal is shown exactly as given, with the document's full URL and the
        ' holder.
        Assert.Equal("The document " & _site.BaseUrl & "sites/demo/Shared Documents/Reports/" & sName & " is checked out to alice.", oBrowser.ErrorShown)
        Assert.Empty(oBrowser.Documents)
        ' The held file keeps its content; the upload did not overwrite it.
        Assert.Equal("alice's", IO.File.ReadAllText(IO.Path.Combine(sFolder, sName)))
    End Sub

    <Fact>
    Public Sub UploadedXmlKeepsACharacterSplitBetweenReadChunks()
        Dim sFolio As String = Nothing
        Dim sName As String = "Order " & Guid.NewGuid.ToString("N").Substring(0, 6) & ".xml"
        ' Worked example: 7 characters of the opening tag plus 247 letters make 254 ASCII bytes,
        ' so é's two UTF-8 bytes sit at offsets 254 and 255. A reader that decodes each chunk
        ' separately would break the character if a chunk boundary fell between them.
        Dim sXml As String = "<Order>" & New String("a"c, 247) & ChrW(233) & "</Order>"
        Dim oBrowser As DocBrowser = OpenAtReports(sFolio)

        oBrowser.Post(sName, Text.Encoding.UTF8.GetBytes(sXml), Control & "AddFileOKButton", "Add")
        Assert.Equal("", oBrowser.ErrorShown)
        Assert.Equal(sXml, IO.File.ReadAllText(IO.Path.Combine(_library, "sites/demo/Shared Documents/Reports", sName)))
    End Sub

    ' The client page with its library set to a nested folder, which the add panel starts at.
    <Fact>
    Public Sub UploadGoesIntoTheNestedLibraryFolderThePageNames()
        Dim sFolio As String = Nothing
        Dim sName As String = "Filed " & Guid.NewGuid.ToString("N").Substring(0, 6) & ".txt"
        ' The copied page goes next to Client.aspx, so the site serves it by name.
        Dim sPage As String = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(_site.StorePath)), "ClientLibrary.aspx")
        ' Adds a DocumentLibrary attribute right before the control's id. Everything else is a
        ' copy of Client.aspx.
        IO.File.WriteAllText(sPage, IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(sPage), "Client.aspx")).Replace("id=""docAttachments""", "DocumentLibrary=""sites/demo/Shared Documents/Reports"" id=""docAttachments"""))
        Try
            OpenAddPanel(sFolio, "ClientLibrary.aspx").Post(sName, Text.Encoding.ASCII.GetBytes("filed"), Control & "AddFileOKButton", "Add")
            Assert.Equal("filed", IO.File.ReadAllText(IO.Path.Combine(_library, "sites/demo/Shared Documents/Reports", sName)))
        Finally
            ' The extra page is deleted even when the test fails.
            IO.File.Delete(sPage)
        End Try
    End Sub

    <Fact>
    Public Sub FolderTreeReadThroughTheProxy()
        Dim sNew As String = "Q" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim oList As New SourceCode.K2SmartForms.K2SPS.K2SPSList With {.Url = _site.BaseUrl & "_vti_bin/K2SpsList.asmx"}
        Dim sError As String = Nothing
        ' The result is ignored. This call only makes the library exist before a folder is created
        ' in it.
        oList.GetSiteFolderTree("sites/demo", sError) ' the library is made on its first call
        ' The folder is made directly on disk, so the next tree shows what is in the folder.
        IO.Directory.CreateDirectory(IO.Path.Combine(_library, "sites/demo/Shared Documents/Reports", sNew))
        Try
            Dim oTree As New XmlDocument
            oTree.LoadXml(oList.GetSiteFolderTree("sites/demo", sError))
            Assert.Equal("", sError)
            Dim oNew As XmlElement = oTree.SelectSingleNode("/Folders/Folder[@Name='Shared Documents']/Folder[@Name='Reports']/Folder[@Name='" & sNew & "']")
            Assert.Equal("Shared Documents/Reports/" & sNew, oNew.GetAttribute("Url"))

            ' An unknown site returns an empty tree and reports the reason through the error
            ' argument.
            Assert.Equal("", oList.GetSiteFolderTree("sites/none", sError))
            Assert.Equal("The site sites/none does not exist.", sError)
        Finally
            IO.Directory.Delete(IO.Path.Combine(_library, "sites/demo/Shared Documents/Reports", sNew))
        End Try
    End Sub

End Class
