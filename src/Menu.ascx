<%@ Control Language="VB" AutoEventWireup="false" Inherits="CalneLio.Menu" %>
<asp:Panel ID="PanelUser" runat="server">
<a href="<%= ResolveUrl("~/default.aspx") %>">Home</a> |
<a href="<%= ResolveUrl("~/weblog.aspx") %>">Web Log</a> |
<a href="<%= ResolveUrl("~/AlbumView.aspx") %>">Albums</a> |
<a href="<%= ResolveUrl("~/ImageArchive.aspx") %>">Image Archive</a> |
<a href="<%= ResolveUrl("~/rss.aspx") %>">RSS</a> |
<a href="<%= ResolveUrl("~/login.aspx") %>">Sign in</a>
</asp:Panel>
<asp:Panel ID="PanelAdmin" runat="server">
Admin:
<a href="<%= ResolveUrl("~/admin/blog.aspx") %>">New entry</a> |
<a href="<%= ResolveUrl("~/admin/blog.aspx?a=edit") %>">Edit entries</a> |
<a href="<%= ResolveUrl("~/admin/IXRORA_Upload.aspx") %>">Upload</a> |
<a href="<%= ResolveUrl("~/admin/config.aspx") %>">Configuration</a> |
<a href="<%= ResolveUrl("~/admin/proProfileImage.aspx") %>">My profile</a> |
<a href="<%= ResolveUrl("~/admin/stats.aspx") %>">Statistics</a>
</asp:Panel>
<hr />
