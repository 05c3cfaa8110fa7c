<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.Profile" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<asp:Label ID="lblError" runat="server" />
<asp:Panel ID="PanelProfile" runat="server">
<h2>Profile of <asp:Label ID="lblUser" runat="server" /></h2>
<asp:Image ID="ImageProfile" runat="server" AlternateText="Profile picture" />
<p>Name: <asp:Label ID="lblName" runat="server" /></p>
<p>Occupation: <asp:Label ID="lblOccupation" runat="server" /></p>
<p>Location: <asp:Label ID="lblLocation" runat="server" /></p>
<p>Interests: <asp:Label ID="lblIntrests" runat="server" /></p>
<p>Email: <asp:Label ID="lblEmail" runat="server" /></p>
<p>Bio: <asp:Label ID="lblBIO" runat="server" /></p>
<p>AIM: <asp:Label ID="lblAIM" runat="server" /> MSN: <asp:Label ID="lblMSN" runat="server" /> ICQ: <asp:Label ID="lblICQ" runat="server" /> Yahoo: <asp:Label ID="lblYahoo" runat="server" /></p>
</asp:Panel>
<site:PageFooter runat="server" />
</form>
</body>
</html>
