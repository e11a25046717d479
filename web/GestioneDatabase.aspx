<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="GestioneDatabase" %>
<%@ Register Assembly="WebClassesMyASPMyControl" Namespace="WebClasses.MyASP.MyControl" TagPrefix="my" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="lDati" runat="server" />
<my:SimpleGaugeBar ID="sgbDati" runat="server" />
<asp:Panel ID="Panel1" runat="server" />
<asp:Label ID="lConfig" runat="server" />
<my:SimpleGaugeBar ID="sgbConf" runat="server" />
<asp:Panel ID="Panel2" runat="server" />
</asp:Content>
