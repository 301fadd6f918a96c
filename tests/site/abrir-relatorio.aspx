<%@ Page Language="C#" %>
<script runat="server">
// Test-only caller: signs the user in, stores a report's SQL and title through Relatorios as a screen does, then
// opens the report.
void Page_Load(object sender, EventArgs e)
{
    new LordaVex.Classes.login().getLogin("");
    LordaVex.Relatorios.DefinirSQL(Request["sql"]);
    LordaVex.Relatorios.DefinirTitulo(Request["titulo"]);
    Response.Redirect("~/" + Request["pagina"]);
}
</script>
