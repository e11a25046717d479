<%@ Control Language="C#" AutoEventWireup="false" Inherits="Syn" %>
<asp:Panel ID="pSyn" runat="server" Width="640px" Height="480px" />
