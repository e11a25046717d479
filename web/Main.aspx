<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="Main" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajax" %>
<%@ Register Src="~/WebGraphControl.ascx" TagName="WebGraphControl" TagPrefix="uc" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:Label ID="Label1" runat="server" />
<asp:DropDownList ID="ddlPagina" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="bZoomIn" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Zoom avanti" />
<asp:ImageButton ID="bZoomOut" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Zoom indietro" />
<asp:ImageButton ID="bZoomPred" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Zoom precedente" />
<asp:ImageButton ID="bIndietro" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Indietro" />
<asp:ImageButton ID="bAvanti" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Avanti" />
<asp:ImageButton ID="bIntervallo" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Intervallo" />
<asp:ImageButton ID="bScala" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Scala" />
<asp:ImageButton ID="bEsporta" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Esporta" />
<asp:DropDownList ID="ddlEsporta" runat="server" />
<asp:Label ID="Label5" runat="server" />
<asp:DropDownList ID="ddlSfondo" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="bArchivio" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Archivio" />
<asp:UpdateProgress ID="UpdateProgress1" runat="server"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
<uc:WebGraphControl ID="MyGraph" runat="server" />
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:CheckBoxList ID="clbTrend" runat="server" AutoPostBack="true" />
<asp:UpdatePanel ID="UpdatePanelCheck" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Panel ID="Panel1" runat="server">
<asp:UpdatePanel ID="UpdatePanelScala" runat="server" UpdateMode="Conditional"><ContentTemplate>
<asp:Label ID="Label2" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:TextBox ID="tbAlto" runat="server" AutoPostBack="true" />
<asp:Label ID="Label4" runat="server" />
<asp:TextBox ID="tbBasso" runat="server" AutoPostBack="true" />
</ContentTemplate></asp:UpdatePanel>
<asp:Button ID="OkButton" runat="server" />
<asp:Button ID="CancelButton" runat="server" />
<asp:Button ID="bOkButtonFitt" runat="server" style="display:none" />
</asp:Panel>
<ajax:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="bScala" PopupControlID="Panel1" OkControlID="bOkButtonFitt" CancelControlID="CancelButton" />
<asp:Panel ID="Panel2" runat="server">
<asp:UpdatePanel ID="UpPanelTempo" runat="server" UpdateMode="Conditional"><ContentTemplate>
<asp:Label ID="Label6" runat="server" />
<asp:Label ID="Label8" runat="server" />
<asp:TextBox ID="tbDa" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="CalButton1" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
<asp:Label ID="Label7" runat="server" />
<asp:TextBox ID="tbA" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="CalButton2" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
<ajax:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="tbDa" />
<ajax:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="tbA" />
</ContentTemplate></asp:UpdatePanel>
<asp:Button ID="bOkTempo" runat="server" />
<asp:Button ID="bCancelTempo" runat="server" />
<asp:Button ID="bOkTempoFitt" runat="server" style="display:none" />
</asp:Panel>
<ajax:ModalPopupExtender ID="ModalPopupExtender2" runat="server" TargetControlID="bIntervallo" PopupControlID="Panel2" OkControlID="bOkTempoFitt" CancelControlID="bCancelTempo" />
<asp:Panel ID="Panel3" runat="server">
<asp:Label ID="lArchivio" runat="server" />
<asp:DropDownList ID="ddlArchivio" runat="server" />
<asp:Button ID="bOkArchivio" runat="server" />
<asp:Button ID="bCancelArchivio" runat="server" />
<asp:Button ID="bOkArchivioFitt" runat="server" style="display:none" />
</asp:Panel>
<ajax:ModalPopupExtender ID="ModalPopupExtender3" runat="server" TargetControlID="bArchivio" PopupControlID="Panel3" OkControlID="bOkArchivioFitt" CancelControlID="bCancelArchivio" />
<div id="IndOr"></div><div id="IndVer"></div>
</asp:Content>
