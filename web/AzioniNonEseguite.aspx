<%@ Page Language="C#" MasterPageFile="~/MasterPopup.master" AutoEventWireup="false" Inherits="AzioniNonEseguite" %>

<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<asp:UpdateProgress ID="UpdateProgress1" runat="server"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
<asp:Label ID="Label1" runat="server" />
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" DataSourceID="SqlDataSource1">
  <Columns>
    <asp:BoundField DataField="AZ_Ing" HeaderText="Ing" SortExpression="AZ_Ing" />
    <asp:BoundField DataField="AZ_Uscita" HeaderText="Uscita" SortExpression="AZ_Uscita" />
    <asp:BoundField DataField="AZ_All" HeaderText="All" SortExpression="AZ_All" />
    <asp:BoundField DataField="AZ_Azione" HeaderText="Azione" SortExpression="AZ_Azione" />
    <asp:BoundField DataField="AZ_Tempo" HeaderText="Tempo" SortExpression="AZ_Tempo" />
  </Columns>
</asp:GridView>
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:SqlDataSource ID="SqlDataSource1" runat="server" ProviderName="System.Data.SqlClient" />
</asp:Content>
