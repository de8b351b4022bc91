<%@ Page Language="C#" Inherits="Example.ClientPage" %>
<%@ Register TagPrefix="K2" Namespace="SourceCode.K2SmartForms" Assembly="SourceCode.K2SmartForms" %>
<html>
<head><title>Order - work item</title></head>
<body>
<form id="frmClient" runat="server">
<h2>Order <K2:K2Label id="lblFolio" runat="server" DataField="Proc:Folio" /></h2>
<p><a href="Default.aspx">Worklist</a></p>
<table>
  <tr><td>Customer</td><td><K2:K2Label id="lblCustomer" runat="server" DataField="ProcData:Customer" /></td></tr>
  <tr><td>Status</td><td><K2:K2Label id="lblStatus" runat="server" DataField="ProcData:Status" /></td></tr>
  <tr><td>Amount</td><td><K2:K2TextBox id="txtAmount" runat="server" DataField="ProcData:Amount" /></td></tr>
  <tr><td>Reference</td><td><K2:K2TextBox id="txtReference" runat="server" DataField="ProcXML:Order" DataXPath="/Order/Reference" /></td></tr>
  <tr><td>Priority</td><td><K2:K2DropDownList id="ddlPriority" runat="server" DataField="ProcData:Priority">
      <asp:ListItem>Low</asp:ListItem><asp:ListItem>Normal</asp:ListItem><asp:ListItem>High</asp:ListItem>
    </K2:K2DropDownList></td></tr>
  <tr><td>Region</td><td><K2:K2RadioButtonList id="rblRegion" runat="server" DataField="ProcData:Region" RepeatDirection="Horizontal">
      <asp:ListItem>North</asp:ListItem><asp:ListItem>South</asp:ListItem><asp:ListItem>East</asp:ListItem><asp:ListItem>West</asp:ListItem>
    </K2:K2RadioButtonList></td></tr>
  <tr><td>Rush</td><td><K2:K2Checkbox id="chkRush" runat="server" DataField="ProcData:Rush" Text="Rush order" /></td></tr>
  <tr><td>Link</td><td><K2:K2Hyperlink id="lnkOrder" runat="server" NavigateURLDataField="ProcData:Link" TextDataField="Proc:Folio" /></td></tr>
  <tr><td>Tags</td><td><K2:K2CheckboxList id="cblTags" runat="server" DataField="ProcXML:Order" DataXPath="/Order/Tags/Tag" RepeatDirection="Horizontal">
      <asp:ListItem>Fragile</asp:ListItem><asp:ListItem>Gift</asp:ListItem><asp:ListItem>Export</asp:ListItem>
    </K2:K2CheckboxList></td></tr>
  <tr><td>Channels</td><td><K2:K2Listbox id="lstChannels" runat="server" DataField="ProcXML:Order" DataXPath="/Order/Channels/Channel" SelectionMode="Multiple" Rows="3">
      <asp:ListItem>Web</asp:ListItem><asp:ListItem>Phone</asp:ListItem><asp:ListItem>Shop</asp:ListItem>
    </K2:K2Listbox></td></tr>
  <tr><td>Due date</td><td><K2:K2Calendar id="calDue" runat="server" DataField="ProcData:DueDate" /></td></tr>
  <tr><td>Comment</td><td><K2:K2TextBox id="txtComment" runat="server" DataField="ActData:Comment" TextMode="MultiLine" /></td></tr>
</table>
<K2:K2Panel id="pnlDetails" runat="server" DataField="ProcData:ShowDetails">
<h3>Lines</h3>
<p>Total: <K2:K2GridFormula id="frmTotal" runat="server" GridName="grdLines" ColumnName="Amount" Operation="Sum" DataField="ProcData:Total" FormatOption="Fixed" />
   Lines: <K2:K2GridFormula id="frmCount" runat="server" GridName="grdLines" ColumnName="Amount" Operation="Count" /></p>
<K2:K2DataGrid id="grdLines" runat="server" DataField="ProcXML:Order" DataXPath="/Order/Lines/Line" AllowEdit="True" AllowAdd="True" AllowDelete="True" AutoGenerateColumns="False">
  <Columns>
    <asp:BoundColumn DataField="Item" HeaderText="Item" />
    <asp:BoundColumn DataField="Amount" HeaderText="Amount" />
    <asp:EditCommandColumn EditText="Add" UpdateText="" CancelText="" />
    <asp:EditCommandColumn EditText="Edit" UpdateText="Update" CancelText="Cancel" />
    <asp:ButtonColumn Text="Delete" CommandName="Delete" />
  </Columns>
</K2:K2DataGrid>
</K2:K2Panel>
<h3>Documents</h3>
<K2:K2DocAttachment id="docAttachments" runat="server" AttachedDocuments="ProcXML: AttachedDocuments" Width="600px" />
<p>
  <K2:K2Button id="btnUpdate" runat="server" Text="Save" Type="UpdateButton" AfterClickAction="DoNothing" />
  <K2:K2ImageButton id="btnUpdateImage" runat="server" ImageUrl="save.gif" AlternateText="Save" Type="UpdateButton" AfterClickAction="DoNothing" />
  <K2:K2Button id="btnFinish" runat="server" Text="Finish" Type="FinishButton" DataField="ProcData:Status" DataValue="Finished" />
</p>
<p>Go to <K2:K2GotoDropDown id="ddlGoto" runat="server">
    <asp:ListItem>Approve</asp:ListItem><asp:ListItem>Review</asp:ListItem><asp:ListItem>Archive</asp:ListItem>
  </K2:K2GotoDropDown>
  <K2:K2GotoButton id="btnGoto" runat="server" Text="Go" GotoDropDownName="ddlGoto" DataField="ProcData:Status" DataValue="Moved" /></p>
<p>Redirect to <asp:TextBox id="txtRedirectUser" runat="server" />
  <K2:K2RedirectButton id="btnRedirect" runat="server" Text="Redirect" RedirectTextBoxName="txtRedirectUser" /></p>
</form>
</body>
</html>
