<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.blogcomments" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<h2>Comments</h2>
<asp:Label ID="lblStats" runat="server" />
<asp:Label ID="lblComments" runat="server" />
<p><asp:HyperLink ID="HLPrev" runat="server" Text="&lt;&lt; Previous" /> <asp:Label ID="lblPages" runat="server" /> <asp:HyperLink ID="HLNext" runat="server" Text="Next &gt;&gt;" /></p>
<h3>Add a comment</h3>
<p>Name: <asp:TextBox ID="TxtName" runat="server" /></p>
<p>Email: <asp:TextBox ID="TxtEmail" runat="server" /> <asp:CheckBox ID="CBShowMail" runat="server" Text="Show my email" /></p>
<p>Subject: <asp:TextBox ID="TxtSubject" runat="server" /></p>
<p><asp:TextBox ID="TxtComment" runat="server" TextMode="MultiLine" Rows="6" Columns="50" /></p>
<p><asp:Button ID="Button1" runat="server" Text="Add Comment" /> <asp:Label ID="lblError" runat="server" /></p>
<site:PageFooter runat="server" />
</form>
</body>
</html>
