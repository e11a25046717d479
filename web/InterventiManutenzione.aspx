<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="InterventiManutenzione" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajax" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:ImageButton ID="bRegInt" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Registra intervento" />
<asp:ImageButton ID="bCerca" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Cerca" />
<asp:Label ID="Label2" runat="server" />
<asp:TextBox ID="tbDa" runat="server" />
<asp:ImageButton ID="ImageButton1" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
<asp:Label ID="Label3" runat="server" />
<asp:TextBox ID="tbA" runat="server" />
<ajax:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="tbA" />
<asp:UpdatePanel ID="UpdatePanel4" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:ImageButton ID="ImageButton2" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
<asp:Label ID="Label4" runat="server" />
<asp:DropDownList ID="ddlTipoSonda" runat="server" AutoPostBack="true" />
<asp:Label ID="label5" runat="server" />
<asp:DropDownList ID="ddlID" runat="server" />
<asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:ImageButton ID="bEsporta" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Esporta" />
<asp:DropDownList ID="ddlEsporta" runat="server" />
<asp:UpdateProgress ID="UpdateProgress1" runat="server"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
<ajax:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="tbDa" />
<asp:Label ID="Label1" runat="server" />
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" DataSourceID="SqlDataSource1" AllowPaging="true" AllowSorting="true" PageSize="20">
  <Columns>
    <asp:BoundField DataField="IM_TempoInizio" HeaderText="TempoInizio" SortExpression="IM_TempoInizio" />
    <asp:BoundField DataField="IM_TempoFine" HeaderText="TempoFine" SortExpression="IM_TempoFine" />
    <asp:BoundField DataField="IM_TipoSonda" HeaderText="TipoSonda" SortExpression="IM_TipoSonda" />
    <asp:BoundField DataField="IM_ID" HeaderText="ID" SortExpression="IM_ID" />
    <asp:BoundField DataField="IM_TipoIntervento" HeaderText="TipoIntervento" SortExpression="IM_TipoIntervento" />
    <asp:BoundField DataField="IM_CalibrazioneAlterata" HeaderText="CalibrazioneAlterata" SortExpression="IM_CalibrazioneAlterata" />
    <asp:BoundField DataField="IM_ValiditaCalibrazione" HeaderText="ValiditaCalibrazione" SortExpression="IM_ValiditaCalibrazione" />
    <asp:BoundField DataField="US_Nome" HeaderText="Nome" SortExpression="US_Nome" />
    <asp:ButtonField ButtonType="Image" ImageUrl="~/Immagini/Note.bmp" Text="Note" HeaderText="Note" />
  </Columns>
</asp:GridView>
<asp:Panel ID="pInterventi" runat="server" />
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:SqlDataSource ID="SqlDataSource1" runat="server" ProviderName="System.Data.SqlClient" />
<asp:Panel ID="pCambiaStato" runat="server">
<asp:UpdatePanel ID="UpdatePanel3" runat="server" UpdateMode="Conditional"><ContentTemplate>
<asp:Label ID="Label6" runat="server" />
<asp:Label ID="Label7" runat="server" />
<asp:TextBox ID="tbDaInt" runat="server" />
<asp:ImageButton ID="ImageButton6" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
<asp:Label ID="Label8" runat="server" />
<asp:TextBox ID="tbAInt" runat="server" />
<asp:ImageButton ID="ImageButton7" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
<asp:Label ID="Label9" runat="server" />
<asp:DropDownList ID="ddlInt" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddlInt_SelectedIndexChanged" />
<asp:Label ID="Label10" runat="server" />
<asp:DropDownList ID="ddlTipoInt" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddlTipoInt_SelectedIndexChanged" />
<asp:Label ID="Label11" runat="server" />
<asp:DropDownList ID="ddlIDInt" runat="server" />
<asp:Label ID="Label12" runat="server" />
<asp:TextBox ID="tbValCal" runat="server" />
<asp:Label ID="Label14" runat="server" />
<asp:Label ID="Label13" runat="server" />
<asp:TextBox ID="tbNote" runat="server" />
<asp:CheckBox ID="cbAltCal" runat="server" />
<ajax:CalendarExtender ID="CalendarExtender3" runat="server" TargetControlID="tbDaInt" />
<ajax:CalendarExtender ID="CalendarExtender4" runat="server" TargetControlID="tbAInt" />
</ContentTemplate></asp:UpdatePanel>
<asp:Button ID="bOkPar" runat="server" />
<asp:Button ID="bCancelPar" runat="server" />
<asp:Button ID="bOkParFitt" runat="server" style="display:none" />
</asp:Panel>
<ajax:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="bRegInt" PopupControlID="pCambiaStato" OkControlID="bOkParFitt" CancelControlID="bCancelPar" />
</asp:Content>
