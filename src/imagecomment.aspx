<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.imagecomment" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<asp:Label ID="lblDetails" runat="server" />
<p><asp:HyperLink ID="HLOrigImg" runat="server" Text="Back to the picture" /> |
<asp:LinkButton ID="LBViewComments" runat="server" Text="View Comments" />
<asp:LinkButton ID="LBCAdd" runat="server" Text="Add a Comment" Visible="false" /></p>
<asp:Label ID="lblResult" runat="server" Visible="false" />
<asp:Panel ID="PanelCAdd" runat="server">
<p>Name: <asp:TextBox ID="TBName" runat="server" /></p>
<p>Rating: <asp:DropDownList ID="DDLRating" runat="server">
<asp:ListItem Value="0">No rating</asp:ListItem>
<asp:ListItem>1</asp:ListItem>
<asp:ListItem>2</asp:ListItem>
<asp:ListItem>3</asp:ListItem>
<asp:ListItem>4</asp:ListItem>
<asp:ListItem>5</asp:ListItem>
</asp:DropDownList></p>
<p><asp:TextBox ID="TBComment" runat="server" TextMode="MultiLine" Rows="6" Columns="50" /></p>
<p><asp:Button ID="ButtSubmit" runat="server" Text="Add Comment" /></p>
</asp:Panel>
<asp:Panel ID="PanelCView" runat="server" Visible="false">
<asp:Label ID="LblMessageView" runat="server" />
</asp:Panel>
<site:PageFooter runat="server" />
</form>
</body>
</html>
