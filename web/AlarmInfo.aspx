<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="AlarmInfo" %>

<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:Label ID="Label1" runat="server" />
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="true" />
</asp:Content>
