<%@ Page Language="C#" MasterPageFile="~/MasterMain.master" AutoEventWireup="false" Inherits="MainView" %>
<%@ Register Assembly="WebClassesMyASPMyControl" Namespace="WebClasses.MyASP.MyControl" TagPrefix="my" %>
<%@ Register Assembly="WebStandIns" Namespace="System.Web.UI.WebControls.WebParts" TagPrefix="wp" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder2" runat="server">
<my:MyPartManager ID="WebPartManager1" runat="server" />
<wp:EditorZone ID="EditorZone1" runat="server"><wp:PropertyGridEditorPart ID="PropertyGridEditorPart1" runat="server" /></wp:EditorZone>
<table style="width:100%"><tr>
<td style="vertical-align:top;width:25%"><wp:WebPartZone ID="Zone1" runat="server" HeaderText="Zone 1" /></td>
<td style="vertical-align:top;width:25%"><wp:WebPartZone ID="Zone2" runat="server" HeaderText="Zone 2" /></td>
<td style="vertical-align:top;width:25%"><wp:WebPartZone ID="Zone3" runat="server" HeaderText="Zone 3" /></td>
<td style="vertical-align:top;width:25%"><wp:WebPartZone ID="Zone4" runat="server" HeaderText="Zone 4" /></td>
</tr></table>
</asp:Content>
