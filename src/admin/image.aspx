<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.ImageEdit" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<h2>Description of <asp:Label ID="lblFile" runat="server" /></h2>
<p>Name: <asp:TextBox ID="TxtName" runat="server" Columns="50" /></p>
<p><asp:TextBox ID="TxtDescription" runat="server" TextMode="MultiLine" Rows="6" Columns="50" /></p>
<p><asp:Button ID="BtnSave" runat="server" Text="Save" /> <asp:Label ID="lblError" runat="server" /></p>
<site:PageFooter runat="server" />
</form>
</body>
</html>
