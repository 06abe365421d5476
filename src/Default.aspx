<%@ Page Title="Home Page" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="_Default.aspx.vb" Inherits="DDLApplication._Default" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Home</h2>
    <p>Welcome. Pick plumbers on the <a href="DropdownListFeatures">plumber page</a>.</p>
</asp:Content>
