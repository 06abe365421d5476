<%@ Page Title="Register" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="Register.aspx.vb" Inherits="DDLApplication.Register" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Register</h2>
    <p><asp:Literal runat="server" ID="ErrorMessage" Mode="Encode" /></p>
    <p>
        <asp:Label runat="server" AssociatedControlID="Email">Email</asp:Label>
        <asp:TextBox runat="server" ID="Email" />
        <asp:RequiredFieldValidator runat="server" ControlToValidate="Email" ErrorMessage="The email field is required." />
    </p>
    <p>
        <asp:Label runat="server" AssociatedControlID="Password">Password</asp:Label>
        <asp:TextBox runat="server" ID="Password" TextMode="Password" />
        <asp:RequiredFieldValidator runat="server" ControlToValidate="Password" ErrorMessage="The password field is required." />
    </p>
    <asp:Button runat="server" ID="RegisterButton" OnClick="CreateUser_Click" Text="Register" />
</asp:Content>
