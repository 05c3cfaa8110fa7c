<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.AdminNews" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server" id="Form1">
<site:Menu runat="server" />
<p>Signed in as <asp:Label ID="lblUser" runat="server" /></p>
<asp:Panel ID="PanelAdd" runat="server">
<h2>New entry</h2>
<p>Subject: <asp:TextBox ID="TxtSubject" runat="server" Columns="60" /></p>
<p><asp:TextBox ID="TxtText" runat="server" TextMode="MultiLine" Rows="12" Columns="60" /></p>
<p><asp:Button ID="ButtonPreview" runat="server" Text="Preview" /> <asp:Button ID="BtnSubmit" runat="server" Text="Post" /></p>
<asp:Panel ID="PanelPreview" runat="server" Visible="false">
<asp:Label ID="lblPreview" runat="server" />
<p><asp:Button ID="BtnBlogAdd" runat="server" Text="Post this entry" /></p>
</asp:Panel>
</asp:Panel>
<asp:Panel ID="PanelEdit" runat="server" Visible="false">
<h2>Entries</h2>
<table><asp:Label ID="lblEditLinks" runat="server" /></table>
</asp:Panel>
<asp:Panel ID="PanelEditText" runat="server" Visible="false">
<h2>Edit entry</h2>
<p>Subject: <asp:TextBox ID="TxtUpdateSubject" runat="server" Columns="60" /></p>
<p><asp:TextBox ID="TxtUpdateText" runat="server" TextMode="MultiLine" Rows="12" Columns="60" /></p>
<p><asp:Button ID="Button2" runat="server" Text="Update" /> <asp:Button ID="Button3" runat="server" Text="Delete" /></p>
</asp:Panel>
<asp:Label ID="lblError" runat="server" />
<site:PageFooter runat="server" />
</form>
</body>
</html>
