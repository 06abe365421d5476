<%@ Page Title="Log in" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="Login.aspx.vb" Inherits="DDLApplication.Login" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Log in</h2>
    <p><asp:Literal runat="server" ID="FailureText" /></p>
    <p>
        <asp:Label runat="server" AssociatedControlID="Email">Email</asp:Label>
        <asp:TextBox runat="server" ID="Email" />
    </p>
    <p>
        <asp:Label runat="server" AssociatedControlID="Password">Password</asp:Label>
        <asp:TextBox runat="server" ID="Password" TextMode="Password" />
    </p>
    <asp:Button runat="server" ID="LogInButton" OnClick="LogIn" Text="Log in" />
</asp:Content>
