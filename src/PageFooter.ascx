<%@ Control Language="VB" AutoEventWireup="false" Inherits="CalneLio.PageFooter" %>
<hr />
<p>Version <asp:Label ID="lblVersion" runat="server" />, compiled <asp:Label ID="lblCompile" runat="server" /></p>
