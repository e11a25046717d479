<%@ Page Language="C#" AutoEventWireup="false" Inherits="NoteInterventoView" %>

<!DOCTYPE html>
<html>
<head runat="server"><title></title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" />
</form>
</body>
</html>
