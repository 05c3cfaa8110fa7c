<%@ Page Language="VB" AutoEventWireup="false" Inherits="CalneLio.config" %>
<%@ Register TagPrefix="site" TagName="Menu" Src="~/Menu.ascx" %>
<%@ Register TagPrefix="site" TagName="PageFooter" Src="~/PageFooter.ascx" %>
<html>
<head><title><% LoadTitle() %></title></head>
<body>
<form runat="server">
<site:Menu runat="server" />
<p><asp:LinkButton ID="LBMainConfig" runat="server" Text="Site options" /> |
<asp:LinkButton ID="LBPhotoConfig" runat="server" Text="Albums" /> |
<asp:LinkButton ID="LBHTMLConfig" runat="server" Text="Templates" /> |
<asp:LinkButton ID="LBUserConfig" runat="server" Text="Users" /></p>
<p><asp:Label ID="lblError" runat="server" /></p>
<asp:Panel ID="PanelMainConfig" runat="server">
<h2>Site options</h2>
<p>Anti-leech: <asp:DropDownList ID="DDLAntiLeech" runat="server"><asp:ListItem>True</asp:ListItem><asp:ListItem>False</asp:ListItem></asp:DropDownList></p>
<p>Time stamp on pictures: <asp:DropDownList ID="DDLTimeStamp" runat="server"><asp:ListItem>True</asp:ListItem><asp:ListItem>False</asp:ListItem></asp:DropDownList></p>
<p>Square thumbnails: <asp:DropDownList ID="DDLThumbLock" runat="server"><asp:ListItem>True</asp:ListItem><asp:ListItem>False</asp:ListItem></asp:DropDownList></p>
<p>Title: <asp:TextBox ID="TxtSiteTitle" runat="server" /></p>
<p>Description: <asp:TextBox ID="TxtSiteDesc" runat="server" Columns="50" /></p>
<p>Preview length: <asp:TextBox ID="TxtPreviewChars" runat="server" /></p>
<p>Default picture width: <asp:DropDownList ID="DDLDefaultRes" runat="server">
<asp:ListItem>320</asp:ListItem><asp:ListItem>480</asp:ListItem><asp:ListItem>640</asp:ListItem><asp:ListItem>800</asp:ListItem>
<asp:ListItem>1024</asp:ListItem><asp:ListItem>1280</asp:ListItem><asp:ListItem>1600</asp:ListItem></asp:DropDownList></p>
<p>RSS language: <asp:DropDownList ID="DDLLanguage" runat="server">
<asp:ListItem>en-us</asp:ListItem><asp:ListItem>en-gb</asp:ListItem><asp:ListItem>de-de</asp:ListItem><asp:ListItem>fr-fr</asp:ListItem>
<asp:ListItem>es-es</asp:ListItem><asp:ListItem>it-it</asp:ListItem><asp:ListItem>nl-nl</asp:ListItem></asp:DropDownList></p>
<p><asp:Button ID="BtnMainConfigApply" runat="server" Text="Apply" /></p>
</asp:Panel>
<asp:Panel ID="PanelPhotoConfig" runat="server" Visible="false">
<h2>New album</h2>
<p>Name: <asp:TextBox ID="TxtNewName" runat="server" /> Description: <asp:TextBox ID="TxtNewDesc" runat="server" /></p>
<p>Location: <asp:TextBox ID="TxtNewLoc" runat="server" Text="~/photos/" /> <asp:Button ID="BtnPhotoAdd" runat="server" Text="Add album" /></p>
<h2>Albums</h2>
<p><asp:DropDownList ID="DDLAlbum" runat="server" AutoPostBack="true" /> <asp:CheckBox ID="CBDelete" runat="server" Text="Delete" AutoPostBack="true" /></p>
<p>Name: <asp:TextBox ID="TxtUpName" runat="server" /> Description: <asp:TextBox ID="TxtUpDesc" runat="server" /></p>
<p>Location: <asp:TextBox ID="TxtUpLoc" runat="server" /> <asp:Button ID="BtnPhotoUpdate" runat="server" Text="Update album" /></p>
</asp:Panel>
<asp:Panel ID="PanelHTMLConfig" runat="server" Visible="false">
<h2>Templates</h2>
<p>The page templates are the HTML rows of config/ps_config.config.</p>
</asp:Panel>
<asp:Panel ID="PanelUserConfig" runat="server" Visible="false">
<h2>New user</h2>
<p>User name: <asp:TextBox ID="TxtNewUser" runat="server" /> Display name: <asp:TextBox ID="TxtNewDisplay" runat="server" /></p>
<p>Password: <asp:TextBox ID="TxtNewPass" runat="server" TextMode="Password" /> <asp:Button ID="BtnNewUser" runat="server" Text="Add user" /></p>
<h2>Users</h2>
<p><asp:DropDownList ID="DDLUsers" runat="server" AutoPostBack="true" /> <asp:CheckBox ID="CBUserDelete" runat="server" Text="Delete" AutoPostBack="true" /></p>
<p>User name: <asp:TextBox ID="TxtUpUserName" runat="server" /> Display name: <asp:TextBox ID="TxtUpDisplay" runat="server" /></p>
<p>New password: <asp:TextBox ID="TxtUpPassword" runat="server" TextMode="Password" /> <asp:Button ID="BtnUserUpdate" runat="server" Text="Update user" /></p>
</asp:Panel>
<site:PageFooter runat="server" />
</form>
</body>
</html>
