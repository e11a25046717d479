<%@ Control Language="C#" AutoEventWireup="false" Inherits="RiepilogoIngressi" %>
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Table ID="MyTable" runat="server" Width="100%" />

