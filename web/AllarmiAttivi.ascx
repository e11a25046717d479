<%@ Control Language="C#" AutoEventWireup="false" Inherits="AllarmiAttivi" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajax" %>
<%@ Register Assembly="WebClassesMyASPMyControl" Namespace="WebClasses.MyASP.MyControl" TagPrefix="my" %>
<asp:SqlDataSource ID="SqlDataSource1" runat="server" ProviderName="System.Data.SqlClient" />
<asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanel1"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
<asp:Panel ID="pAllAtt" runat="server">
<my:cMyGridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" AutoGenerateColumns="false" AutoGenerateCheckBoxColumn="true" CheckBoxColumnIndex="0">
  <Columns>
    <asp:BoundField DataField="AA_IDAllarme" HeaderText="N." />
    <asp:BoundField DataField="AA_DataOra" HeaderText="Data/Ora" />
    <asp:BoundField DataField="AA_IDIngresso" HeaderText="Ingresso" />
    <asp:BoundField DataField="AA_TipoAll" HeaderText="Tipo" />
    <asp:BoundField DataField="AA_DataOraAcc" HeaderText="Accettato" />
    <asp:BoundField DataField="AA_DataOraFine" HeaderText="Fine" />
    <asp:BoundField DataField="US_Nome" HeaderText="Utente" />
    <asp:BoundField DataField="AA_Codice" HeaderText="Codice" />
    <asp:BoundField DataField="AA_Descr" HeaderText="Descrizione" />
    <asp:BoundField DataField="AA_Note" HeaderText="Note" />
  </Columns>
</my:cMyGridView>
</asp:Panel>
<asp:Panel ID="pCommand" runat="server">
<asp:Button ID="bAccetta" runat="server" Text="Accetta" OnClick="bAccetta_Click" />
<asp:Button ID="bCancella" runat="server" Text="Cancella selezione" OnClick="bCancella_Click" />
</asp:Panel>

<ajax:UpdatePanelAnimationExtender ID="upae" runat="server" TargetControlID="UpdatePanel1" />
<script type="text/javascript">if (window.addEventListener) window.addEventListener('load', function () { if (typeof callserver == 'function') callserver('', ''); });</script>
