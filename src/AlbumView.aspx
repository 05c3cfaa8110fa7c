<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.view" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<asp:Panel ID="PanelAlbumList" runat="server">
<h2>Albums</h2>
<asp:Label ID="lblAlbumListHTML" runat="server" />
</asp:Panel>
<asp:Panel ID="PanelThumbs" runat="server">
<h2><asp:Label ID="lblAlbumTitle" runat="server" /></h2>
<p><asp:Label ID="lblAlbumDesc" runat="server" /> (<asp:Label ID="lblAlbumCount" runat="server" />)</p>
<asp:Label ID="lblAlbumThumbHTML" runat="server" />
</asp:Panel>
<site:PageFooter runat="server" />
</form>
</body>
</html>
