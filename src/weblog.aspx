<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.WebLog" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<asp:Calendar ID="Calendar1" runat="server" />
<asp:Label ID="lblError" runat="server" />
<asp:Panel ID="Panel1" runat="server">
<h2>Entries of <asp:Label ID="lblDate" runat="server" />: <asp:Label ID="lblCount" runat="server" /></h2>
<asp:Label ID="lblArticles" runat="server" />
</asp:Panel>
<site:PageFooter runat="server" />
</form>
</body>
</html>
