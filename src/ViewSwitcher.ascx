<%@ Control Language="VB" AutoEventWireup="true" CodeBehind="ViewSwitcher.ascx.vb" Inherits="DDLApplication.ViewSwitcher" %>
<p id="viewSwitcher">
    <%: CurrentView %> view | <a href="<%: SwitchUrl %>">Switch to <%: AlternateView %></a>
</p>
