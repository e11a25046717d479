<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="StatoManutenzione" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajax" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:ImageButton ID="bModStato" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Cambia stato" />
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
    <asp:BoundField DataField="SN_Tempo" HeaderText="Tempo" SortExpression="SN_Tempo" />
    <asp:BoundField DataField="SN_TipoSonda" HeaderText="TipoSonda" SortExpression="SN_TipoSonda" />
    <asp:BoundField DataField="SN_ID" HeaderText="ID" SortExpression="SN_ID" />
    <asp:BoundField DataField="SN_Campo" HeaderText="Campo" SortExpression="SN_Campo" />
    <asp:BoundField DataField="SN_Valore" HeaderText="Valore" SortExpression="SN_Valore" />
    <asp:BoundField DataField="US_Nome" HeaderText="Nome" SortExpression="US_Nome" />
  </Columns>
</asp:GridView>
<asp:Panel ID="pStato" runat="server" />
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:SqlDataSource ID="SqlDataSource1" runat="server" ProviderName="System.Data.SqlClient" />
<asp:Panel ID="pCambiaStato" runat="server">
<asp:UpdatePanel ID="UpdatePanel3" runat="server" UpdateMode="Conditional"><ContentTemplate>
<asp:Label ID="Label6" runat="server" />
<asp:Label ID="Label7" runat="server" />
<asp:DropDownList ID="ddlModTipo" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddlModTipo_SelectedIndexChanged" />
<asp:Label ID="Label8" runat="server" />
<asp:DropDownList ID="ddlModID" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddlModID_SelectedIndexChanged" />
<asp:CheckBox ID="cbAbilitato" runat="server" />
<asp:CheckBox ID="cbManut" runat="server" />
<asp:CheckBox ID="cbCal" runat="server" />
</ContentTemplate></asp:UpdatePanel>
<asp:Button ID="bOkPar" runat="server" />
<asp:Button ID="bCancelPar" runat="server" />
<asp:Button ID="bOkParFitt" runat="server" style="display:none" />
</asp:Panel>
<ajax:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="bModStato" PopupControlID="pCambiaStato" OkControlID="bOkParFitt" CancelControlID="bCancelPar" />
</asp:Content>
