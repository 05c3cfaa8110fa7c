<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.stats" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<h2>Statistics</h2>
<table>
<tr><th>Data</th><th>Items</th><th>Size</th></tr>
<tr><td>Blog</td><td><asp:Label ID="lblBlogItem" runat="server" /></td><td><asp:Label ID="lblBlogSize" runat="server" /></td></tr>
<tr><td>Blog comments</td><td><asp:Label ID="lblBlogCommItem" runat="server" /></td><td><asp:Label ID="lblBlogCommSize" runat="server" /></td></tr>
<tr><td>Image comments</td><td><asp:Label ID="lblImageCommItem" runat="server" /></td><td><asp:Label ID="lblImageCommSize" runat="server" /></td></tr>
<tr><td>Image descriptions</td><td><asp:Label ID="lblImageDescItem" runat="server" /></td><td><asp:Label ID="lblImageDescSize" runat="server" /></td></tr>
<tr><td>Albums</td><td><asp:Label ID="lblAlbumItem" runat="server" /></td><td><asp:Label ID="lblAlbumSize" runat="server" /></td></tr>
</table>
<site:PageFooter runat="server" />
</form>
</body>
</html>
