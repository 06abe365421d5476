<%@ Page Title="Plumbers" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="DropdownListFeatures.aspx.vb" Inherits="DDLApplication.DropdownListFeatures" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Plumbers</h2>
    <p>Choose one or more plumbers.</p>
    <ej:DropDownList ID="ddlMulPlumber" runat="server" />
    <asp:HiddenField ID="HiddenField1" runat="server" Value="True" />
    <ej:Button ID="button10" runat="server" Text="Submit" OnClick="button10_Click" />
</asp:Content>
