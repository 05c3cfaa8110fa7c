<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.proProfileImage" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server" enctype="multipart/form-data">
<site:Menu runat="server" />
<h2>Profile of <asp:Label ID="lblUser" runat="server" /></h2>
<asp:Image ID="ImageProfile" runat="server" AlternateText="Profile picture" />
<p>Name: <asp:TextBox ID="TBName" runat="server" /></p>
<p>Occupation: <asp:TextBox ID="TBOccupation" runat="server" /></p>
<p>Location: <asp:TextBox ID="TBLocation" runat="server" /></p>
<p>Interests: <asp:TextBox ID="TBIntrests" runat="server" /></p>
<p>Email: <asp:TextBox ID="TBEmail" runat="server" /> <asp:CheckBox ID="CBDisplayEmail" runat="server" Text="Show my email" /></p>
<p>Bio: <asp:TextBox ID="TBBio" runat="server" TextMode="MultiLine" Rows="5" Columns="50" /></p>
<p>AIM: <asp:TextBox ID="TBAim" runat="server" /> MSN: <asp:TextBox ID="TBMSN" runat="server" /></p>
<p>ICQ: <asp:TextBox ID="TBICQ" runat="server" /> Yahoo: <asp:TextBox ID="TBYahoo" runat="server" /></p>
<p>Picture URL: <asp:TextBox ID="TBPictureURL" runat="server" /> or upload one: <input type="file" id="ProfileImage" runat="server" /></p>
<p><asp:Button ID="ButtonUpdate" runat="server" Text="Update" /> <asp:Label ID="lblError" runat="server" /></p>
<site:PageFooter runat="server" />
</form>
</body>
</html>
