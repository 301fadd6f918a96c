/*
 * Sets up the absences page. It attaches the login to two permission objects, checking page
 * permission 54 and auxiliary-table permission 63. On the first request only, it fills
 * cboCodigoAtrasos and binds the lateness-rule grid from Atrasos. The constants are cell positions
 * in that grid, read by the grid handlers.
 */
using System;
using LordaVex.Classes;
using LordaVex.DAL.OLEDB;

public partial class faltas
{
    login login = new login();
    Permissoes permissoes = new Permissoes();
    /// <summary>
    /// Governs the in-grid list edits, separately from the page's own permission.
    /// </summary>
    Permissoes permissoesTabelasAuxiliares = new Permissoes();
    const int OBJ_PESSOAL = 30;
    const int indexcpCodigoFalta = 1, IndexArredondarPara = 14, IndexLimiteSuperiorTempoFalta = 16, indexAtrasosCpoCodigoExtra = 19;

    protected void Page_Load(object sender, EventArgs e)
    {
        login.getLogin("");
        permissoes.Login = login;
        permissoesTabelasAuxiliares.Login = login;
        permissoes.VerificaPermissao(54, "");
        permissoesTabelasAuxiliares.VerificaPermissao(63, "");
        lblMsg.Visible = false;
        // On postbacks the grid is not rebound here; the handlers reload it after a write.
        if (!IsPostBack)
        {
            cboCodigoAtrasos.DataSource = LigacaoFastOLEDB.FastExecReader("Select CodigoFalta, Descricao From Faltas Order By CodigoFalta");
            cboCodigoAtrasos.DataBind();
            CarregaGrelhaTabelaAtrasos();
        }
    }

    // The rules in the cell order the handlers read: lists and their hidden codes (17-22), times, credit in minutes.
    private void CarregaGrelhaTabelaAtrasos()
    {
        // Activo is returned as the text 'True' or 'False', which RowDataBound compares exactly.
        grdDadosTabelaAtrasos.DataSource = LigacaoFastOLEDB.FastExecReader("Select Atrasos.TipoAtraso, Atrasos.CodigoFalta, Atrasos.AtrasoDe, Atrasos.AtrasoAte, Atrasos.CodigoExtra, Atrasos.TempoExtra," +
            " Atrasos.CreditoMensal, Atrasos.AposCodigoFalta, Atrasos.JustificacaoExtra, Case When Atrasos.Activo <> 0 Then 'True' Else 'False' End As Activo, Atrasos.LimiteHorasFalta," +
            " Atrasos.PercentagemPenalizacao, Atrasos.ArredondarPara, Atrasos.ArredondarDepoisDe, Atrasos.LimiteSuperiorTempoFalta From Atrasos Order By Atrasos.CodigoFalta");
        grdDadosTabelaAtrasos.DataBind();
    }
}
