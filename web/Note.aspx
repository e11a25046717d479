<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="Note" %>

<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:Label ID="Label1" runat="server" />
<asp:TextBox ID="tbNote" runat="server" />
<asp:Button ID="bOk" runat="server" Text="Ok" />
<asp:Button ID="bCancel" runat="server" Text="Annulla" />
<asp:Panel ID="Panel1" runat="server" />
</asp:Content>
