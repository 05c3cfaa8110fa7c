<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.ImageArchive" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<asp:Calendar ID="ImageCalendar" runat="server" />
<asp:Label ID="lblArchivePrint" runat="server" />
<site:PageFooter runat="server" />
</form>
</body>
</html>
