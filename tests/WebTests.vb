' The smart forms (part 005) as their users meet them: the example site (example/) served by
' example/serve.sh (fastcgi-mono-server4 behind nginx on a loopback port), driven by posting its
' forms, and the workflow stand-in's store file read back.
Public Class WebTests
    Implements IClassFixture(Of WebTests.ExampleSite)

    ''' <summary>
    ''' One site serves the whole class through IClassFixture, so all tests share one server and
    ''' store file; each keeps apart through its own folio.
    ''' </summary>
    Private ReadOnly _site As ExampleSite

    Public Sub New(ByVal site As ExampleSite)
        _site = site
    End Sub

    ' Starts example/serve.sh on a free loopback port and stops it (SIGTERM, so it stops its servers).
    Public Class ExampleSite
        Implements IDisposable
        Public ReadOnly BaseUrl As String
        Public ReadOnly StorePath As String
        Private ReadOnly _server As Process

        Public Sub New()
            Dim sRoot As String = AppDomain.CurrentDomain.BaseDirectory
            ' Walks up from the output folder to the one holding K2.slnx. TrimEnd drops a trailing
            ' slash so each GetDirectoryName removes a whole folder.
            Do Until IO.File.Exists(IO.Path.Combine(sRoot, "K2.slnx"))
                sRoot = IO.Path.GetDirectoryName(sRoot.TrimEnd("/"c))
            Loop
            StorePath = IO.Path.Combine(sRoot, "example/App_Data/K2ROMStore.xml")
            ' Port 0 lets the system choose a free loopback port; the listener is stopped at once
            ' so the script can bind that port.
            Dim oListener As New Sockets.TcpListener(IPAddress.Loopback, 0)
            oListener.Start()
            Dim iPort As Integer = CType(oListener.LocalEndpoint, IPEndPoint).Port
            oListener.Stop()
            BaseUrl = "http://127.0.0.1:" & iPort & "/"
            ' Output is redirected and read asynchronously so a full pipe cannot block the script.
            _server = Process.Start(New ProcessStartInfo("bash", IO.Path.Combine(sRoot, "example/serve.sh") & " " & iPort) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            _server.BeginOutputReadLine()
            ' Polls every half second until a request is answered. A WebException, which an error
            ' status raises too, is retried until 120 seconds pass and then fails the fixture; a
            ' script that exits first fails at once.
            Dim dtUntil As Date = Now.AddSeconds(120)
            Do
                Threading.Thread.Sleep(500)
                If _server.HasExited Then Throw New Exception("example/serve.sh stopped with code " & _server.ExitCode)
                Try
                    Call New Browser(Me).Open("Default.aspx")
                    Exit Do
                Catch ex As WebException When Now < dtUntil
                End Try
            Loop
        End Sub

        ''' <summary>
        ''' The file is loaded afresh on each call, so a read sees what the site last wrote.
        ''' </summary>
        Public Function Store() As XmlDocument
            Dim oDoc As New XmlDocument
            oDoc.Load(StorePath)
            Return oDoc
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' SIGTERM goes to the bash process running the script, which then gets up to 20
            ' seconds to end.
            Process.Start("kill", "-TERM " & _server.Id).WaitForExit()
            _server.WaitForExit(20000)
        End Sub
    End Class

    ' One user's browser: keeps the session cookie and the fields of the last page's form as a
    ' browser would post them.
    Public Class Browser
        Private ReadOnly _site As ExampleSite
        ''' <summary>
        ''' One container per Browser makes each Browser its own session; a second Browser on one
        ''' item acts as another user.
        ''' </summary>
        Private ReadOnly _cookies As New CookieContainer
        ''' <summary>
        ''' Path of the last page relative to BaseUrl, taken from the final response address so a
        ''' redirect moves it; Post sends to it.
        ''' </summary>
        Private _page As String
        Public Html As String
        Public Url As String
        Public Fields As New Dictionary(Of String, List(Of String))

        Public Sub New(ByVal site As ExampleSite)
            _site = site
        End Sub

        Public Function Open(ByVal sPage As String) As Browser
            Return Send(sPage, Nothing)
        End Function

        ' Posts the form with changes given as name, value pairs: a name's first pair replaces what
        ' the page holds, later pairs add values (multiple selections); a value of Nothing removes it.
        Public Function Post(ByVal ParamArray Changes() As String) As Browser
            ' Each list is copied, so the changes leave Fields of the shown page untouched.
            Dim oFields As New Dictionary(Of String, List(Of String))
            For Each sName As String In Fields.Keys
                oFields(sName) = New List(Of String)(Fields(sName))
            Next
            For Each sName As String In {"__EVENTTARGET", "__EVENTARGUMENT"}
                oFields(sName) = New List(Of String)({""})
            Next
            Dim oSet As New List(Of String)
            ' Pairs are read two at a time. ("lstChannels","Web","lstChannels","Shop") posts both
            ' values, while ("chkShowDetails", Nothing) leaves an empty list, so that field is not
            ' posted.
            For i As Integer = 0 To Changes.Length - 1 Step 2
                If Not oSet.Contains(Changes(i)) Then oFields(Changes(i)) = New List(Of String) : oSet.Add(Changes(i))
                If Not Changes(i + 1) Is Nothing Then oFields(Changes(i)).Add(Changes(i + 1))
            Next
            Dim sBody As New System.Text.StringBuilder
            For Each oField As KeyValuePair(Of String, List(Of String)) In oFields
                For Each sValue As String In oField.Value
                    sBody.Append(Uri.EscapeDataString(oField.Key) & "=" & Uri.EscapeDataString(sValue) & "&")
                Next
            Next
            Return Send(_page, sBody.ToString)
        End Function

        ' A postback from a link (__doPostBack), such as a grid's Edit.
        Public Function PostBack(ByVal sTarget As String, ByVal ParamArray Changes() As String) As Browser
            Dim oChanges As New List(Of String)(Changes)
            ' The target goes in as one more pair, replacing the empty target Post sets.
            oChanges.AddRange({"__EVENTTARGET", sTarget})
            Return Post(oChanges.ToArray)
        End Function

        Private Function Send(ByVal sPage As String, ByVal sBody As String) As Browser
            ' A Nothing body makes this a GET; otherwise it is a urlencoded UTF-8 POST. The
            ' address reached after redirects becomes the next Post's page.
            Dim oRequest As HttpWebRequest = WebRequest.Create(_site.BaseUrl & sPage)
            oRequest.CookieContainer = _cookies
            oRequest.Timeout = 120000
            If Not sBody Is Nothing Then
                oRequest.Method = "POST"
                oRequest.ContentType = "application/x-www-form-urlencoded"
                Dim bBody() As Byte = System.Text.Encoding.UTF8.GetBytes(sBody)
                oRequest.GetRequestStream.Write(bBody, 0, bBody.Length)
            End If
            ' GetResponse throws WebException on an error status, which the fixture's start-up
            ' loop relies on.
            Using oResponse As WebResponse = oRequest.GetResponse, oReader As New IO.StreamReader(oResponse.GetResponseStream)
                Html = oReader.ReadToEnd
                Url = oResponse.ResponseUri.ToString
            End Using
            _page = Url.Substring(_site.BaseUrl.Length)
            Fields.Clear()
            ' Hidden and text inputs keep their value; checkboxes and radios count only when
            ' checked, and a checked checkbox without a value posts "on". Submit and image inputs
            ' are left out, since a test posts the button it presses.
            For Each oMatch As Match In Regex.Matches(Html, "<input ([^>]*)>")
                Dim sType As String = Attribute(oMatch.Value, "type")
                If sType = "hidden" OrElse sType = "text" OrElse ((sType = "checkbox" OrElse sType = "radio") AndAlso oMatch.Value.Contains("checked=")) Then
                    Fields(Attribute(oMatch.Value, "name")) = New List(Of String)({IIf(sType = "checkbox" AndAlso Not oMatch.Value.Contains("value="), "on", Attribute(oMatch.Value, "value"))})
                End If
            Next
            ' The values of options marked selected, in page order; with none selected the list
            ' stays empty and nothing is posted.
            For Each oMatch As Match In Regex.Matches(Html, "<select name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
                Fields(oMatch.Groups(1).Value) = New List(Of String)
                For Each oOption As Match In Regex.Matches(oMatch.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
                    Fields(oMatch.Groups(1).Value).Add(WebUtility.HtmlDecode(oOption.Groups(1).Value))
                Next
            Next
            For Each oMatch As Match In Regex.Matches(Html, "<textarea[^>]* name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
                Fields(oMatch.Groups(1).Value) = New List(Of String)({WebUtility.HtmlDecode(oMatch.Groups(2).Value.Trim)})
            Next
            Return Me
        End Function

        Private Shared Function Attribute(ByVal sTag As String, ByVal sName As String) As String
            ' The leading space keeps "type" from matching the end of another attribute's name. A
            ' missing attribute gives an empty string.
            Return WebUtility.HtmlDecode(Regex.Match(sTag, " " & sName & "=""([^""]*)""").Groups(1).Value)
        End Function

        ' The __doPostBack target of the link with this text in the given grid row (1 = first data row).
        Public Function GridLink(ByVal iRow As Integer, ByVal sText As String) As String
            ' Row numbers take two digits in control ids, so row 1 looks for grdLines$ctl01$ctlNN,
            ' with quotes written as &#39;. Empty when that row has no such link.
            Return Regex.Match(Html, "__doPostBack\(&#39;(grdLines\$ctl" & iRow.ToString("00") & "\$ctl\d\d)&#39;,&#39;&#39;\)"">" & sText & "<").Groups(1).Value
        End Function

        Public Function Text(ByVal sId As String) As String
            ' Only text before the element's first child tag; empty when no element has the id.
            Return WebUtility.HtmlDecode(Regex.Match(Html, "id=""" & sId & """[^>]*>([^<]*)<").Groups(1).Value)
        End Function
    End Class

    ' Fills the first grid row through Edit and Update, then posts the plan page with the values.
    Private Function StartOrder(ByVal sFolio As String, ByVal ParamArray Changes() As String) As XmlElement
        ' Plan.aspx opens with a grid total that is not numeric, so row 1 first gets an item and
        ' 12.5. Then the order values and the caller's pairs are posted with Start.
        Dim oBrowser As Browser = New Browser(_site).Open("Plan.aspx")
        oBrowser.PostBack(oBrowser.GridLink(1, "Edit"))
        oBrowser.PostBack(oBrowser.GridLink(1, "Update"), "grdLines$ctl01$ctl00", "Bolts", "grdLines$ctl01$ctl01", "12.5")
        Dim oChanges As New List(Of String)({"txtFolio", sFolio, "txtCustomer", "Globex", "txtAmount", "99.5", "btnPlan", "Start"})
        oChanges.AddRange(Changes)
        oBrowser.Post(oChanges.ToArray)
        Assert.EndsWith("/Default.aspx", oBrowser.Url)
        ' Nothing when the store has no instance with that folio.
        Return _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']")
    End Function

    Private Shared Function NewFolio() As String
        ' Eight hex digits of a new GUID keep each test's instance apart in the shared store.
        Return "T-" & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    Private Shared Function OpenItem(ByVal oInstance As XmlElement) As String
        ' Serial number of the first Available or Allocated item; if none exists, .Value throws.
        Return oInstance.SelectSingleNode("WorklistItem[@status='Available' or @status='Allocated']/@serialNumber").Value
    End Function

    <Fact>
    Public Sub PlanPageStartsAProcessWithTheTypedValues()
        Dim sFolio As String = NewFolio()
        ' chkRush "on" is what a browser posts for a box with no value.
        Dim oInstance As XmlElement = StartOrder(sFolio, "txtReference", "R-77", "rblRegion", "East", "chkRush", "on", "ddlPriority", "High")

        Assert.Equal("Active", oInstance.GetAttribute("status"))
        Assert.Equal("Globex", oInstance.SelectSingleNode("DataField[@name='Customer']").InnerText)
        Assert.Equal("99.5", oInstance.SelectSingleNode("DataField[@name='Amount']").InnerText)
        Assert.Equal("East", oInstance.SelectSingleNode("DataField[@name='Region']").InnerText)
        Assert.Equal("High", oInstance.SelectSingleNode("DataField[@name='Priority']").InnerText)
        ' Rush is stored as true and Total as the one grid row's 12.5.
        Assert.Equal("true", oInstance.SelectSingleNode("DataField[@name='Rush']").InnerText)
        Assert.Equal("Submitted", oInstance.SelectSingleNode("DataField[@name='Status']").InnerText)
        Assert.Equal("12.5", oInstance.SelectSingleNode("DataField[@name='Total']").InnerText)
        Dim oOrder As New XmlDocument
        oOrder.LoadXml(oInstance.SelectSingleNode("XmlField[@name='Order']/Value").InnerText)
        Assert.Equal("R-77", oOrder.SelectSingleNode("/Order/Reference").InnerText)
        Assert.Equal("Bolts", oOrder.SelectSingleNode("/Order/Lines/Line/Item").InnerText)
        Assert.Equal("Approve", oInstance.SelectSingleNode("WorklistItem").Attributes("activity").Value)
    End Sub

    <Fact>
    Public Sub PlanWithANonNumericGridTotalStartsNothing()
        ' Without a grid edit the total stays ##ERROR##, so Start must leave no instance with this
        ' folio.
        Dim sFolio As String = NewFolio()
        Dim oBrowser As Browser = New Browser(_site).Open("Plan.aspx")
        Assert.Equal("##ERROR##", oBrowser.Text("frmTotal"))
        oBrowser.Post("txtFolio", sFolio, "btnPlan", "Start")

        Assert.Null(_site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']"))
    End Sub

    <Fact>
    Public Sub ClientPageShowsTheItemThenUpdatesAndFinishesIt()
        Dim sFolio As String = NewFolio()
        Dim sSerial As String = OpenItem(StartOrder(sFolio))
        Dim oBrowser As Browser = New Browser(_site).Open("Client.aspx?sn=" & sSerial)
        Assert.Equal(sFolio, oBrowser.Text("lblFolio"))
        Assert.Equal("Globex", oBrowser.Text("lblCustomer"))
        Assert.Equal("99.5", oBrowser.Fields("txtAmount")(0))

        ' Save changes Amount on the instance and Comment on the item, and the same item stays
        ' open.
        oBrowser.Post("txtAmount", "150", "txtComment", "checked", "btnUpdate", "Save")
        Dim oInstance As XmlElement = _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']")
        Assert.Equal("150", oInstance.SelectSingleNode("DataField[@name='Amount']").InnerText)
        Assert.Equal("checked", oInstance.SelectSingleNode("WorklistItem[@serialNumber='" & sSerial & "']/DataField[@name='Comment']").InnerText)
        Assert.Equal(sSerial, OpenItem(oInstance))

        ' Finish returns the page with Finish disabled; the item is Completed and a new Available
        ' item waits at Review.
        oBrowser.Post("btnFinish", "Finish")
        Assert.Matches("<input type=""submit"" name=""btnFinish""[^>]* disabled=""disabled""", oBrowser.Html)
        oInstance = _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']")
        Assert.Equal("Completed", oInstance.SelectSingleNode("WorklistItem[@serialNumber='" & sSerial & "']/@status").Value)
        Assert.Equal("Finished", oInstance.SelectSingleNode("DataField[@name='Status']").InnerText)
        Assert.Equal("Review", oInstance.SelectSingleNode("WorklistItem[@status='Available']/@activity").Value)
    End Sub

    ''' <summary>
    ''' Redirect hands the item to another user; Go to Archive marks the item and the status Moved
    ''' and opens an item at Archive.
    ''' </summary>
    <Fact>
    Public Sub GotoAndRedirectMoveTheItem()
        Dim sFolio As String = NewFolio()
        Dim sSerial As String = OpenItem(StartOrder(sFolio))
        Call New Browser(_site).Open("Client.aspx?sn=" & sSerial).Post("txtRedirectUser", "alice", "btnRedirect", "Redirect")
        Dim oInstance As XmlElement = _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']")
        Assert.Equal("alice", oInstance.SelectSingleNode("WorklistItem[@serialNumber='" & sSerial & "']/@user").Value)

        Call New Browser(_site).Open("Client.aspx?sn=" & sSerial).Post("ddlGoto", "Archive", "btnGoto", "Go")
        oInstance = _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']")
        Assert.Equal("Moved", oInstance.SelectSingleNode("WorklistItem[@serialNumber='" & sSerial & "']/@status").Value)
        Assert.Equal("Moved", oInstance.SelectSingleNode("DataField[@name='Status']").InnerText)
        Assert.Equal("Archive", oInstance.SelectSingleNode("WorklistItem[@status='Available']/@activity").Value)
    End Sub

    ''' <summary>
    ''' Totals: 12.50 from row 1. A new row 2 at 7.25 gives 19.75, count 2. Row 1 changed to 20
    ''' gives 27.25. Deleting row 1 leaves 7.25, count 1, and Save stores only the Nuts line.
    ''' </summary>
    <Fact>
    Public Sub GridRowsAreAddedEditedAndDeletedWithTotalsUpdated()
        Dim sFolio As String = NewFolio()
        Dim oBrowser As Browser = New Browser(_site).Open("Client.aspx?sn=" & OpenItem(StartOrder(sFolio)))
        Assert.Equal("12.50", oBrowser.Text("frmTotal"))

        oBrowser.PostBack(oBrowser.GridLink(1, "Add"))
        oBrowser.PostBack(oBrowser.GridLink(2, "Edit"))
        oBrowser.PostBack(oBrowser.GridLink(2, "Update"), "grdLines$ctl02$ctl00", "Nuts", "grdLines$ctl02$ctl01", "7.25")
        Assert.Equal("19.75", oBrowser.Text("frmTotal"))
        Assert.Equal("2", oBrowser.Text("frmCount"))

        oBrowser.PostBack(oBrowser.GridLink(1, "Edit"))
        oBrowser.PostBack(oBrowser.GridLink(1, "Update"), "grdLines$ctl01$ctl00", "Bolts", "grdLines$ctl01$ctl01", "20")
        Assert.Equal("27.25", oBrowser.Text("frmTotal"))

        oBrowser.PostBack(oBrowser.GridLink(1, "Delete"))
        Assert.Equal("7.25", oBrowser.Text("frmTotal"))
        Assert.Equal("1", oBrowser.Text("frmCount"))

        oBrowser.Post("btnUpdate", "Save")
        Dim oInstance As XmlElement = _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']")
        Dim oOrder As New XmlDocument
        oOrder.LoadXml(oInstance.SelectSingleNode("XmlField[@name='Order']/Value").InnerText)
        Assert.Equal(1, oOrder.SelectNodes("/Order/Lines/Line").Count)
        Assert.Equal("Nuts", oOrder.SelectSingleNode("/Order/Lines/Line/Item").InnerText)
        Assert.Equal("7.25", oInstance.SelectSingleNode("DataField[@name='Total']").InnerText)
    End Sub

    <Fact>
    Public Sub BoundControlsShowAndKeepTheValues()
        Dim sFolio As String = NewFolio()
        Dim oPlan As Browser = New Browser(_site).Open("Plan.aspx")
        ' A calendar day link carries a day number; posted as the event argument it picks that
        ' day, and DueDate must start with the base date plus that many days.
        Dim sDay As String = Regex.Match(oPlan.Html, "__doPostBack\('calDue','(\d+)'\)").Groups(1).Value
        oPlan.Post("__EVENTTARGET", "calDue", "__EVENTARGUMENT", sDay)
        oPlan.PostBack(oPlan.GridLink(1, "Edit"))
        oPlan.PostBack(oPlan.GridLink(1, "Update"), "grdLines$ctl01$ctl00", "Bolts", "grdLines$ctl01$ctl01", "1")
        ' cblTags$1 and $2 tick the second and third boxes, lstChannels twice selects two entries,
        ' and Nothing leaves chkShowDetails out of the post, unticked.
        oPlan.Post("txtFolio", sFolio, "rblRegion", "West", "cblTags$1", "Gift", "cblTags$2", "Export", "lstChannels", "Web", "lstChannels", "Shop", "txtLink", "http://example.org/", "chkShowDetails", Nothing, "btnPlan", "Start")
        Dim oInstance As XmlElement = _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']")
        Dim sDueDate As String = oInstance.SelectSingleNode("DataField[@name='DueDate']").InnerText
        Assert.StartsWith(New Date(2000, 1, 1).AddDays(CInt(sDay)).ToString("yyyy-MM-dd"), sDueDate)

        Dim oBrowser As Browser = New Browser(_site).Open("Client.aspx?sn=" & OpenItem(oInstance))
        Assert.Equal({"rblRegion"}, Regex.Matches(oBrowser.Html, "name=""(rblRegion)""[^>]*checked").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray)
        Assert.Equal({"West"}, oBrowser.Fields("rblRegion").ToArray)
        Assert.Equal({"Gift"}, oBrowser.Fields("cblTags$1").ToArray)
        Assert.Equal({"Export"}, oBrowser.Fields("cblTags$2").ToArray)
        ' The first box was not ticked, so it has no field at all.
        Assert.False(oBrowser.Fields.ContainsKey("cblTags$0"))
        Assert.Equal({"Web", "Shop"}, oBrowser.Fields("lstChannels").ToArray)
        Assert.Equal({"Normal"}, oBrowser.Fields("ddlPriority").ToArray)
        Assert.Contains("<a id=""lnkOrder"" href=""http://example.org/"">" & sFolio & "</a>", oBrowser.Html)
        Assert.DoesNotContain("id=""pnlDetails""", oBrowser.Html)

        ' An image button posts its click point as name.x and name.y; this save must change Amount
        ' and keep the due date, region and tags.
        oBrowser.Post("txtAmount", "175", "btnUpdateImage.x", "3", "btnUpdateImage.y", "4")
        oInstance = _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']")
        Assert.Equal("175", oInstance.SelectSingleNode("DataField[@name='Amount']").InnerText)
        Assert.Equal(sDueDate, oInstance.SelectSingleNode("DataField[@name='DueDate']").InnerText)
        Assert.Equal("West", oInstance.SelectSingleNode("DataField[@name='Region']").InnerText)
        Assert.Contains("<Tags><Tag>Gift</Tag><Tag>Export</Tag></Tags>", oInstance.SelectSingleNode("XmlField[@name='Order']/Value").InnerText)
    End Sub

    <Fact>
    Public Sub ClientPageWithoutASerialNumberShowsNoForm()
        Dim oBrowser As Browser = New Browser(_site).Open("Client.aspx")
        Assert.StartsWith("Page can not be initialized. The item either does not exist or it has already been completed", oBrowser.Html)
        Assert.DoesNotContain("txtAmount", oBrowser.Html)
    End Sub

    <Fact>
    Public Sub SavingAnItemAlreadyFinishedChangesNothing()
        Dim sFolio As String = NewFolio()
        Dim sSerial As String = OpenItem(StartOrder(sFolio))
        ' oStale loaded the page before another browser finished the item; its Save comes back
        ' with no disabled button and leaves Amount at 99.5.
        Dim oStale As Browser = New Browser(_site).Open("Client.aspx?sn=" & sSerial)
        Call New Browser(_site).Open("Client.aspx?sn=" & sSerial).Post("btnFinish", "Finish")

        oStale.Post("txtAmount", "500", "btnUpdate", "Save")
        Assert.DoesNotMatch("name=""btn\w+""[^>]* disabled=", oStale.Html)
        Dim oInstance As XmlElement = _site.Store.SelectSingleNode("/K2ROMStore/ProcessInstance[@folio='" & sFolio & "']")
        Assert.Equal("99.5", oInstance.SelectSingleNode("DataField[@name='Amount']").InnerText)
    End Sub

End Class
