<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.PicView" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<p><asp:HyperLink ID="HLBack" runat="server" /></p>
<p><img id="ImageMain" runat="server" /></p>
<p>Size: <asp:DropDownList ID="DDLResolutions" runat="server" AutoPostBack="true">
<asp:ListItem Value="0">Default</asp:ListItem>
<asp:ListItem>320</asp:ListItem>
<asp:ListItem>480</asp:ListItem>
<asp:ListItem>640</asp:ListItem>
<asp:ListItem>800</asp:ListItem>
<asp:ListItem>1024</asp:ListItem>
<asp:ListItem>1280</asp:ListItem>
<asp:ListItem>1600</asp:ListItem>
</asp:DropDownList></p>
<asp:Label ID="lblDescPrint" runat="server" />
<p><asp:HyperLink ID="HLComment" runat="server" Text="Comments and rating" /> |
<asp:HyperLink ID="HLDescAdd" runat="server" Text="Edit description" /> |
<asp:LinkButton ID="LBImageDelete" runat="server" Text="Delete picture" /></p>
<asp:Label ID="lblError" runat="server" />
<h3>Albums</h3>
<asp:Label ID="lblAlbumListHTML" runat="server" />
<site:PageFooter runat="server" />
</form>
</body>
</html>
