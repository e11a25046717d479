<%@ Page Language="C#" MasterPageFile="~/MasterLogin.master" AutoEventWireup="false" Inherits="Login" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:Login ID="Login1" runat="server" DisplayRememberMe="false" />
</asp:Content>
