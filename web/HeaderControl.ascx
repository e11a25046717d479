<%@ Control Language="C#" AutoEventWireup="false" Inherits="HeaderControl" %>

<asp:Label ID="Label1" runat="server" />
