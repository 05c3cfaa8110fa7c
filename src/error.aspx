<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio._error" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<h2>Sorry, the page failed</h2>
<p>Page: <asp:Label ID="lblErrorPage" runat="server" /></p>
<p>Time: <asp:Label ID="lblErrorTime" runat="server" /></p>
<site:PageFooter runat="server" />
</form>
</body>
</html>
