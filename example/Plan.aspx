<%@ Page Language="C#" Inherits="Example.PlanPage" %>
<%@ Register TagPrefix="K2" Namespace="SourceCode.K2SmartForms" Assembly="SourceCode.K2SmartForms" %>
<html>
<head><title>Order - plan</title></head>
<body>
<h2>New order</h2>
<p><a href="Default.aspx">Worklist</a></p>
<form id="frmPlan" runat="server">
<table>
  <tr><td>Folio</td><td><K2:K2TextBox id="txtFolio" runat="server" DataField="Proc:Folio" /></td></tr>
  <tr><td>Customer</td><td><K2:K2TextBox id="txtCustomer" runat="server" DataField="ProcData:Customer" /></td></tr>
  <tr><td>Amount</td><td><K2:K2TextBox id="txtAmount" runat="server" DataField="ProcData:Amount" /></td></tr>
  <tr><td>Reference</td><td><K2:K2TextBox id="txtReference" runat="server" DataField="ProcXML:Order" DataXPath="/Order/Reference" /></td></tr>
  <tr><td>Priority</td><td><K2:K2DropDownList id="ddlPriority" runat="server" DataField="ProcData:Priority">
      <asp:ListItem>Low</asp:ListItem><asp:ListItem>Normal</asp:ListItem><asp:ListItem>High</asp:ListItem>
    </K2:K2DropDownList></td></tr>
  <tr><td>Region</td><td><K2:K2RadioButtonList id="rblRegion" runat="server" DataField="ProcData:Region" RepeatDirection="Horizontal">
      <asp:ListItem>North</asp:ListItem><asp:ListItem>South</asp:ListItem><asp:ListItem>East</asp:ListItem><asp:ListItem>West</asp:ListItem>
    </K2:K2RadioButtonList></td></tr>
  <tr><td>Rush</td><td><K2:K2Checkbox id="chkRush" runat="server" DataField="ProcData:Rush" Text="Rush order" /></td></tr>
  <tr><td>Show details</td><td><K2:K2Checkbox id="chkShowDetails" runat="server" DataField="ProcData:ShowDetails" Text="Details on the client page" /></td></tr>
  <tr><td>Link</td><td><K2:K2TextBox id="txtLink" runat="server" DataField="ProcData:Link" /></td></tr>
  <tr><td>Tags</td><td><K2:K2CheckboxList id="cblTags" runat="server" DataField="ProcXML:Order" DataXPath="/Order/Tags/Tag" RepeatDirection="Horizontal">
      <asp:ListItem>Fragile</asp:ListItem><asp:ListItem>Gift</asp:ListItem><asp:ListItem>Export</asp:ListItem>
    </K2:K2CheckboxList></td></tr>
  <tr><td>Channels</td><td><K2:K2Listbox id="lstChannels" runat="server" DataField="ProcXML:Order" DataXPath="/Order/Channels/Channel" SelectionMode="Multiple" Rows="3">
      <asp:ListItem>Web</asp:ListItem><asp:ListItem>Phone</asp:ListItem><asp:ListItem>Shop</asp:ListItem>
    </K2:K2Listbox></td></tr>
  <tr><td>Due date</td><td><K2:K2Calendar id="calDue" runat="server" DataField="ProcData:DueDate" /></td></tr>
</table>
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
<p><K2:K2Button id="btnPlan" runat="server" Text="Start" Type="PlanButton" DataField="ProcData:Status" DataValue="Submitted" AfterClickAction="Redirect" RedirectURL="Default.aspx" /></p>
</form>
</body>
</html>
