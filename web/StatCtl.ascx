<%@ Control Language="C#" AutoEventWireup="false" Inherits="StatCtl" %>

<asp:Label ID="lCamp" runat="server" />
<asp:Label ID="lCampVal" runat="server" />
<asp:Label ID="lMin" runat="server" />
<asp:Label ID="lMinVal" runat="server" />
<asp:Label ID="lDev" runat="server" />
<asp:Label ID="lDevVal" runat="server" />
<asp:Label ID="lMedia" runat="server" />
<asp:Label ID="lMediaVal" runat="server" />
<asp:Label ID="lMax" runat="server" />
<asp:Label ID="lMaxVal" runat="server" />
<asp:Label ID="lVar" runat="server" />
<asp:Label ID="lVarVal" runat="server" />
<asp:Panel ID="pVal" runat="server" />
<asp:Image ID="Image1" runat="server" Width="600" Height="300" />
<asp:Panel ID="pGraph" runat="server" />
