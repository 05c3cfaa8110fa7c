<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.SignIn" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<h2>Sign in</h2>
<p>User name: <asp:TextBox ID="TxtUserName" runat="server" /></p>
<p>Password: <asp:TextBox ID="TxtPassword" runat="server" TextMode="Password" /></p>
<p><asp:Button ID="BtnSignIn" runat="server" Text="Sign in" /> <asp:Label ID="lblError" runat="server" /></p>
<site:PageFooter runat="server" />
</form>
</body>
</html>
