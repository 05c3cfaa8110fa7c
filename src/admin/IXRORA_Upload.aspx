<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.uploader" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server" enctype="multipart/form-data">
<site:Menu runat="server" />
<h2>Upload a picture</h2>
<p>Album: <asp:DropDownList ID="DDLAlbum" runat="server" /></p>
<p>Picture: <input type="file" id="File1" runat="server" /></p>
<p>Name: <asp:TextBox ID="TxtName" runat="server" /> <asp:CheckBox ID="CBGenRandom" runat="server" Text="Random name" /> <asp:CheckBox ID="CBOverwrite" runat="server" Text="Overwrite" /></p>
<p><asp:Button ID="Button1" runat="server" Text="Upload" /></p>
<p><asp:Label ID="lblError" runat="server" /></p>
<asp:Image ID="Image1" runat="server" Visible="false" />
<site:PageFooter runat="server" />
</form>
</body>
</html>
