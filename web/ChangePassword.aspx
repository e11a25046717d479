<%@ Page Language="C#" MasterPageFile="~/MasterLogin.master" AutoEventWireup="false" Inherits="ChangePassword" %>

<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:Label ID="lInfo" runat="server" />
<asp:ChangePassword ID="ChangePassword1" runat="server" />
</asp:Content>
