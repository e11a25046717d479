<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="StoricoAllarmi" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajax" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:ImageButton ID="bCerca" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Cerca" />
<asp:Label ID="Label2" runat="server" />
<asp:TextBox ID="tbDa" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="ImageButton1" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
<asp:Label ID="Label3" runat="server" />
<asp:TextBox ID="tbA" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="ImageButton2" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Calendario" />
<asp:Label ID="Label4" runat="server" />
<asp:DropDownList ID="ddlIng" runat="server" />
<asp:Label ID="label5" runat="server" />
<asp:DropDownList ID="ddlAll" runat="server" />
<asp:ImageButton ID="bEsporta" runat="server" ImageUrl="~/Images/Pulsante.gif" AlternateText="Esporta" />
<asp:DropDownList ID="ddlEsporta" runat="server" />
<asp:UpdateProgress ID="UpdateProgress1" runat="server"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
<ajax:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="tbDa" />
<ajax:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="tbA" />
<asp:Label ID="Label1" runat="server" />
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" DataSourceID="SqlDataSource1" AllowPaging="true" AllowSorting="true" PageSize="20">
  <Columns>
    <asp:BoundField DataField="SA_DataOra" HeaderText="DataOra" SortExpression="SA_DataOra" />
    <asp:BoundField DataField="SA_IDIngresso" HeaderText="IDIngresso" SortExpression="SA_IDIngresso" />
    <asp:BoundField DataField="SA_TipoAll" HeaderText="TipoAll" SortExpression="SA_TipoAll" />
    <asp:BoundField DataField="SA_DataOraAcc" HeaderText="DataOraAcc" SortExpression="SA_DataOraAcc" />
    <asp:BoundField DataField="SA_DataOraFine" HeaderText="DataOraFine" SortExpression="SA_DataOraFine" />
    <asp:BoundField DataField="SA_Codice" HeaderText="Codice" SortExpression="SA_Codice" />
    <asp:BoundField DataField="US_Nome" HeaderText="Nome" SortExpression="US_Nome" />
    <asp:BoundField DataField="SA_Descr" HeaderText="Descr" SortExpression="SA_Descr" />
    <asp:TemplateField HeaderText="Note"><ItemTemplate> <asp:ImageButton ID="bNote" runat="server" ImageUrl="~/Immagini/Note.bmp" AlternateText="Note" ToolTip='<%# Eval("SA_Note") %>' /></ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:SqlDataSource ID="SqlDataSource1" runat="server" ProviderName="System.Data.SqlClient" />
</asp:Content>
