<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="ScadenzeManutenzione" %>

<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:UpdateProgress ID="UpdateProgress1" runat="server"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="lProssManut" runat="server" />
<asp:Label ID="lProssCal" runat="server" />
<asp:Label ID="lScadManut" runat="server" />
<asp:Label ID="lScadCal" runat="server" />
<asp:Label ID="lIDManut" runat="server" />
<asp:Label ID="lIDCal" runat="server" />
<asp:Panel ID="pProxScad" runat="server" />
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" DataSourceID="SqlDataSource1">
  <Columns>
    <asp:BoundField DataField="SM_Tempo" HeaderText="Tempo" SortExpression="SM_Tempo" />
    <asp:BoundField DataField="SM_TipoSonda" HeaderText="TipoSonda" SortExpression="SM_TipoSonda" />
    <asp:BoundField DataField="SM_ID" HeaderText="ID" SortExpression="SM_ID" />
    <asp:BoundField DataField="SM_TipoScadenza" HeaderText="TipoScadenza" SortExpression="SM_TipoScadenza" />
  </Columns>
</asp:GridView>
<asp:Panel ID="pTutteSc" runat="server" />
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:SqlDataSource ID="SqlDataSource1" runat="server" ProviderName="System.Data.SqlClient" />
</asp:Content>
