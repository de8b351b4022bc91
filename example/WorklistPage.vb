' Code-behind of Default.aspx: lists the open worklist items of the workflow stand-in's store (the
' server's worklist, which the stand-in library does not offer) with links to the client page.
Public Class WorklistPage
    Inherits Page

    Protected litItems As System.Web.UI.WebControls.Literal

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim oDoc As New XmlDocument
        Dim sbList As New System.Text.StringBuilder
        Dim sStore As String = System.Configuration.ConfigurationManager.AppSettings("K2ROMStore")

        oDoc.XmlResolver = Nothing
        oDoc.Load(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sStore))
        For Each oItem As XmlElement In oDoc.SelectNodes("/K2ROMStore/ProcessInstance[@status='Active']/WorklistItem[@status='Available' or @status='Allocated']")
            Dim oInstance As XmlElement = oItem.ParentNode
            sbList.AppendFormat("<li><a href=""Client.aspx?sn={0}"">{1}</a> {2} ({3}{4})</li>", _
                Server.UrlEncode(oItem.GetAttribute("serialNumber")), Server.HtmlEncode(oItem.GetAttribute("serialNumber")), _
                Server.HtmlEncode(oInstance.GetAttribute("folio")), Server.HtmlEncode(oItem.GetAttribute("activity")), _
                IIf(oItem.GetAttribute("user") = "", "", ", " & Server.HtmlEncode(oItem.GetAttribute("user"))))
        Next
        If sbList.Length = 0 Then sbList.Append("<li>No open items.</li>")
        litItems.Text = "<ul>" & sbList.ToString & "</ul>"
        MyBase.OnLoad(e)
    End Sub

End Class
