<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="Statistiche" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajax" %>
<%@ Register Src="~/StatCtl.ascx" TagName="StatCtl" TagPrefix="uc" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:ImageButton ID="bCalcola" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calcola" />
<asp:Label ID="Label4" runat="server" />
<asp:DropDownList ID="ddlIng" runat="server" />
<asp:ImageButton ID="bIntervallo" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Intervallo" />
<asp:ImageButton ID="bPar" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Parametri" />
<asp:ImageButton ID="bEsporta" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Esporta" />
<asp:DropDownList ID="ddlEsporta" runat="server" />
<asp:ImageButton ID="bArchivio" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Archivio" />
<asp:UpdateProgress ID="UpdateProgress1" runat="server"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
<uc:StatCtl ID="StatCtl1" runat="server" />
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Panel ID="Panel2" runat="server">
<asp:UpdatePanel ID="UpPanelTempo" runat="server" UpdateMode="Conditional"><ContentTemplate>
<asp:Label ID="lIntervallo" runat="server" />
<asp:Label ID="lInizio" runat="server" />
<asp:TextBox ID="tbDa" runat="server" />
<asp:ImageButton ID="ImageButton1" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
<asp:Label ID="lFine" runat="server" />
<asp:TextBox ID="tbA" runat="server" />
<asp:ImageButton ID="ImageButton2" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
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
<asp:Panel ID="Panel1" runat="server">
<asp:UpdatePanel ID="UpdatePanel4" runat="server" UpdateMode="Conditional"><ContentTemplate>
<asp:Label ID="lPar" runat="server" />
<asp:Label ID="lMin" runat="server" />
<asp:TextBox ID="tbMin" runat="server" />
<asp:Label ID="lMax" runat="server" />
<asp:TextBox ID="tbMax" runat="server" />
<asp:Label ID="lInt" runat="server" />
<asp:DropDownList ID="ddlInt" runat="server" />
<asp:Label ID="lAmp" runat="server" />
<asp:TextBox ID="tbAmp" runat="server" />
</ContentTemplate></asp:UpdatePanel>
<asp:Button ID="bOkPar" runat="server" />
<asp:Button ID="bCancelPar" runat="server" />
<asp:Button ID="bOkParFitt" runat="server" style="display:none" />
</asp:Panel>
<ajax:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="bPar" PopupControlID="Panel1" OkControlID="bOkParFitt" CancelControlID="bCancelPar" />
</asp:Content>
