<%@ Page Language="C#" %>
<script runat="server">
    // The site's start page (FormsAuthentication sends here after sign-in): the dashboard.
    protected void Page_Load(object sender, EventArgs e) { Response.Redirect("~/MainView.aspx"); }
</script>
