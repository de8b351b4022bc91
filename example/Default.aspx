<%@ Page Language="C#" Inherits="Example.WorklistPage" %>
<html>
<head><title>Worklist</title></head>
<body>
<h2>Worklist</h2>
<p><a href="Plan.aspx">New order (plan page)</a></p>
<asp:Literal id="litItems" runat="server" />
</body>
</html>
