<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.Homepage" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<asp:Panel ID="PanelMain" runat="server"><asp:Label ID="lblnews" runat="server" /></asp:Panel>
<asp:Panel ID="PanelArticle" runat="server" Visible="false"><asp:Label ID="lblArticleFull" runat="server" /></asp:Panel>
<site:PageFooter runat="server" />
</form>
</body>
</html>
