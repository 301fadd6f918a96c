/*
 * Loads and runs a yearly absence report page from saved filters. CarregaCombosFiltros binds the
 * filter list for the current option and user, picks a filter and shows its prompts through
 * imputFiltro. lercampos builds the pivot's select list, with month columns "1" to "12", plus a
 * matching export list and header. grdDados_RowDataBound turns each month figure into a link back
 * to the page with acc=e, and CarregaGrelhaFaltas lists the absences for the employee or cost
 * centre held in lblNumeroEmpregado or lblCentroCusto. The other handlers save display options and
 * hidden columns, or run exports.
 */
using System;
using System.Data;
using System.Web.UI;
using System.Web.UI.WebControls;
using Microsoft.VisualBasic;
using LordaVex;
using LordaVex.DAL.OLEDB;

public partial class TotalFaltasAnual
{
    LordaVex.Classes.login login = new LordaVex.Classes.login();
    LordaVex.Classes.Permissoes permissoes = new LordaVex.Classes.Permissoes();
    LordaVex.Classes.Permissoes permissoesTabelasAuxiliares = new LordaVex.Classes.Permissoes();
    FuncoesWeb.StringWriter Exportacao = new FuncoesWeb.StringWriter();
    /// <summary>
    /// indexJaneiro is the grid cell index of the January column, so month m sits at cell
    /// indexJaneiro + m - 1 (March at 7); indexUnidades is the cell holding the time-unit flag.
    /// </summary>
    int intEsta_Opcao, indexUnidades, indexJaneiro = 5;
    /// <summary>
    /// blnOcultarEmpregado picks whether month links carry the cost centre or the employee number;
    /// PermissoesPorCC switches on the cost-centre restriction in CarregaGrelhaFaltas.
    /// </summary>
    bool blnOcultarEmpregado, blnOcultarFaltas, PermissoesPorCC;

    public TotalFaltasAnual()
    {
        permissoesTabelasAuxiliares.Login = login;
    }

    private void CarregaCombosFiltros(ref int intFiltro)
    {
        // Any failure while loading filters is shown in lblMsg instead of ending the request.
        try
        {
            txtFiltro.DataValueField = "Filtro";
            txtFiltro.DataTextField = "Descricao";
            // The two ? are bound in order: intEsta_Opcao, then the user's number; rows with a
            // null NumeroEmpregado are shared filters, offered to every user.
            txtFiltro.DataSource = LigacaoFastOLEDB.FastExecReader("SELECT Filtro, Descricao FROM OpcoesFiltros WHERE Web <> 0 And Opcao = ? And (NumeroEmpregado Is Null Or NumeroEmpregado = ?)" +
                " Order By OpcoesFiltros.NumeroEmpregado DESC, FiltroDefault, OpcoesFiltros.Filtro", intEsta_Opcao, login.NumeroEmpregado);
            txtFiltro.DataBind();
            // With no filter asked for, the list's selected value after binding (normally its
            // first item) is used; Conversion.Val gives 0 for empty or non-numeric text.
            if (intFiltro == 0)
            {
                intFiltro = Convert.ToInt32(Conversion.Val(txtFiltro.Text));
            }
            intFiltro = FuncoesWeb.FiltroFefault(intFiltro, intEsta_Opcao);
            // On a list with items, a value that matches none of them makes this setter throw,
            // which the catch shows in lblMsg.
            txtFiltro.SelectedValue = Convert.ToString(intFiltro);
            imputFiltro(intFiltro, intEsta_Opcao);
        }
        catch (Exception ex)
        {
            lblMsg.Text = ex.Message;
            lblMsg.Visible = true;
        }
    }

    // Shows the filter's rows whose Valor is "?" as prompts: row i in LabelValor i, with the date box for Tipo 2.
    private void imputFiltro(int Filtro, int intEsta_Opcao)
    {
        DataTable dtFiltro = LigacaoFastOLEDB.FastExecReader(FuncoesWeb.CriaSqlFiltro(Filtro));
        // An empty filter returns here before the loop, so the prompt boxes keep the visibility
        // they had.
        if (dtFiltro.Rows.Count == 0)
        {
            lblMsg.Text = "O filtro não tem nenhuma linha.";
            lblMsg.Visible = true;
            return;
        }
        // There are only six prompt slots: rows past the sixth are never shown and slots past the
        // last row are hidden. Example: a two-row filter whose second row has Valor "?" and Tipo 2
        // shows only LabelValor2 and txtFiltroData2.
        for (int i = 1; i <= 6; i++)
        {
            DataRow linha = i <= dtFiltro.Rows.Count ? dtFiltro.Rows[i - 1] : null;
            // Appending "" turns DBNull into an empty string, so a null Valor compares as not "?"
            // instead of throwing.
            bool pedir = linha != null && linha["Valor"] + "" == "?";
            bool data = pedir && Conversion.Val(linha["Tipo"] + "") == 2;
            Label rotulo = (Label)FindControl("LabelValor" + i);
            TextBox valor = (TextBox)FindControl("txtFiltroValor" + i), dataValor = (TextBox)FindControl("txtFiltroData" + i);
            rotulo.Visible = pedir;
            valor.Visible = pedir && !data;
            dataValor.Visible = data;
            if (pedir)
            {
                rotulo.Text = linha["Descricao"] + " " + FuncoesWeb.StrTran(linha["DescricaoOperador"] + "", "Semelhante", "") + ":";
                (data ? dataValor : valor).Text = linha["ValorFiltro"] + "";
            }
        }
    }

    // The outer select of the pivot: the employee, cost centre and absence columns per OcultarEmpregado/OcultarFaltas,
    // the unit flag (not in occurrences), months "1".."12"; the same without the flag for export, and its header.
    private string lercampos(string strSql, ref string strCamposExportacao, ref string strCabecalho, bool blnOcultarEmp, bool blnOcultarFalta)
    {
        // Hiding the employee or absence columns makes several source rows share one output row,
        // so the months are summed instead of read.
        bool agrupar = blnOcultarEmp | blnOcultarFalta;
        string campos = "", exportacao = "", cabecalho = "";
        // Campo appends to the select list and, unless strTitulo is null, also to the export list
        // and the ';' header, keeping those two in the same column order.
        void Campo(string strExpressao, string strNome, string strTitulo)
        {
            campos += ", " + strExpressao + " As [" + strNome + "]";
            if (strTitulo == null) return;
            exportacao += ", " + strExpressao + " As [" + strNome + "]";
            cabecalho += ";" + strTitulo;
        }
        if (!blnOcultarEmp)
        {
            Campo("F.NumeroEmpregado", "Número", "Número");
            Campo("F.Nome", "Nome", "Nome");
        }
        Campo("F.CentroCusto", "Centro Custo", "Centro Custo");
        if (!blnOcultarFalta) Campo("F.DescFalta", "Falta", "Falta");
        // InStr returns 0 when "Ocorrencias" is absent (binary, so case-sensitive); only then is
        // the unit flag added, and it is never exported.
        if (Strings.InStr(strSql, "Ocorrencias", CompareMethod.Binary) == 0) Campo("F.UnidadeTempo", "UnidadeTempo", null);
        for (int intMes = 1; intMes <= 12; intMes++)
        {
            Campo(agrupar ? "Sum(F.[" + intMes + "])" : "F.[" + intMes + "]", Convert.ToString(intMes), FuncoesWeb.descMes(intMes));
        }
        // Each list starts with a separator, cut off here; Centro Custo and the months are always
        // added, so no list is empty. Example with both flags false and no occurrences: the header
        // is Número;Nome;Centro Custo;Falta followed by twelve month names, while the select also
        // carries F.UnidadeTempo.
        strCamposExportacao = exportacao.Substring(2);
        strCabecalho = cabecalho.Substring(1);
        return campos.Substring(2);
    }

    // The absences of the employee (or cost centre) and month the acc=e link chose, in the current year;
    // a personal or cost-centre user sees only their own or their centres' rows.
    private void CarregaGrelhaFaltas()
    {
        // An empty employee label means the link carried a cost centre, so the query filters on
        // Pessoal.CentroCusto instead.
        bool porEmpregado = lblNumeroEmpregado.Text != "";
        // The ? are positional: year, employee or centre, Pessoal flag, user number, cost-centre
        // flag, user number. lblFiltroMes.Text is pasted straight after "And", so it must bring
        // its own leading space or bracket and hold a complete condition.
        grdFaltas.DataSource = LigacaoFastOLEDB.FastExecReader("Select HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, Faltas.Descricao, HorasEmpregado.Horas" +
            " From (HorasEmpregado Inner Join Pessoal On Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado) Left Join Faltas On Faltas.CodigoFalta = HorasEmpregado.CodigoFalta" +
            " Where HorasEmpregado.TipoHora = 1 And HorasEmpregado.Ano = ? And " + (porEmpregado ? "HorasEmpregado.NumeroEmpregado" : "Pessoal.CentroCusto") + " = ? And (? = 0 Or HorasEmpregado.NumeroEmpregado = ?)" +
            " And (? = 0 Or Pessoal.CentroCusto In (Select CentroCusto From PessoalCentrosCusto Where NumeroEmpregado = ?)) And" + lblFiltroMes.Text +
            " Order By HorasEmpregado.Data, HorasEmpregado.NumeroEmpregado",
            DateAndTime.Year(DateAndTime.Now), porEmpregado ? (object)Convert.ToInt64(Conversion.Val(lblNumeroEmpregado.Text)) : Server.HtmlDecode(lblCentroCusto.Text.Trim()),
            permissoes.Pessoal ? 1 : 0, login.NumeroEmpregado, PermissoesPorCC ? 1 : 0, login.NumeroEmpregado);
        grdFaltas.DataBind();
    }

    protected void grdDados_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        try
        {
            // Pager rows do not carry the report's columns, so they are left alone.
            if (e.Row.RowType == DataControlRowType.Pager) return;
            bool blnMinutos = cboTipoConsulta.SelectedValue == "0";
            // In minutes view the unit column is hidden on header, data and footer rows alike, so
            // the columns stay aligned.
            if (blnMinutos) e.Row.Cells[indexUnidades].Visible = false;
            for (int intMes = 1; intMes <= 12; intMes++)
            {
                TableCell celula = e.Row.Cells[indexJaneiro + intMes - 1];
                if (e.Row.RowType == DataControlRowType.Header)
                {
                    celula.Text = FuncoesWeb.descMes(intMes);
                }
                else if (e.Row.RowType == DataControlRowType.DataRow && Information.IsNumeric(celula.Text))
                {
                    // Rows whose unit flag is "1" keep their figure; in minutes view other rows
                    // have it passed through strSomaHoras.
                    if (blnMinutos && e.Row.Cells[indexUnidades].Text != "1") celula.Text = FuncoesWeb.strSomaHoras(celula.Text);
                    // Only numeric cells reach here, so empty months stay plain text. Cell 0's
                    // text is HTML-decoded and then URL-encoded so that a name or centre with
                    // special characters survives the query string.
                    celula.Text = "<a href='TotalFaltasAnual.aspx?acc=e&" + (blnOcultarEmpregado ? "CentroCustoEdicao=" : "NumeroEmpregadoEdicao=") +
                        Server.UrlEncode(Server.HtmlDecode(e.Row.Cells[0].Text)) + "&MesEdicao=" + intMes + "' style='text-decoration: none'>" + celula.Text + "</a>";
                }
            }
        }
        catch (Exception ex)
        {
            lblMsg.ForeColor = System.Drawing.Color.Red;
            lblMsg.Text = "Erro: " + ex.Message;
            lblMsg.Visible = true;
        }
    }

    protected void txtFiltro_SelectedIndexChanged(object sender, EventArgs e)
    {
        imputFiltro(Convert.ToInt32(txtFiltro.Text), 0);
        CarregaGrelha(0, 0, 0, false);
    }

    // A value typed in a filter prompt box searches with it.
    protected void txtFiltroValor_TextChanged(object sender, EventArgs e)
    {
        CarregaGrelha(0, 0, 0, true);
    }

    // Query type, rows per page, pager and grid lines: kept for the filter and user, applied, grid reloaded.
    protected void Opcoes_Changed(object sender, EventArgs e)
    {
        int intLinhas = Convert.ToInt32(Conversion.Val(txtLinhasPagina.Text));
        // Only an existing row for this filter and user is updated; with none, the choices apply
        // to this request only.
        LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set Visualizacao = ?, LinhasPagina = ?, PaginacaoPosicao = ?, PaginacaoTipo = ?, Grelha = ?" +
            " Where Filtro = ? And NumeroEmpregado = ?", Convert.ToInt32(cboTipoConsulta.SelectedValue), intLinhas, Convert.ToInt32(cboPaginacaoPosicao.SelectedValue),
            Convert.ToInt32(cboPaginacaoTipo.SelectedValue), Convert.ToInt32(cboGrelha.SelectedValue), Convert.ToInt32(Conversion.Val(txtFiltro.Text)), login.NumeroEmpregado);
        // A page size of 0, or non-numeric text, is still saved but leaves the grid's page size
        // unchanged.
        if (intLinhas > 0) grdDados.PageSize = intLinhas;
        // The list values are cast straight to the enums: for PagerPosition 0 is Bottom, 1 Top, 2
        // TopAndBottom; for PagerButtons 0 is NextPrevious, 1 Numeric, 2 NextPreviousFirstLast, 3
        // NumericFirstLast.
        grdDados.PagerSettings.Position = (PagerPosition)Convert.ToInt32(cboPaginacaoPosicao.SelectedValue);
        grdDados.PagerSettings.Mode = (PagerButtons)Convert.ToInt32(cboPaginacaoTipo.SelectedValue);
        // "0" gives vertical lines, "1" horizontal lines, and any other value both.
        grdDados.GridLines = cboGrelha.SelectedValue == "0" ? GridLines.Vertical : cboGrelha.SelectedValue == "1" ? GridLines.Horizontal : GridLines.Both;
        CarregaGrelha(0, 0, 0, false);
    }

    protected void btnOpenOffice_Click(object sender, ImageClickEventArgs e)
    {
        string strSql = Relatorios.LerSQLExportacao();
        // An empty export SQL exports nothing; "/" is taken out of the title because the title
        // becomes the file name.
        if (strSql != "") Exportacao.ExportarParaCsv(strSql, Relatorios.LerSQLExportacaoHeader(), Relatorios.LerTitulo().Replace("/", "") + ".csv");
    }

    protected void btnExcel_Click(object sender, ImageClickEventArgs e)
    {
        string strSql = Relatorios.LerSQLExportacao();
        if (strSql != "") Exportacao.ExportarParaExcel(strSql, "", Relatorios.LerTitulo().Replace("/", ""));
    }

    protected void btnWord_Click(object sender, ImageClickEventArgs e)
    {
        string strSql = Relatorios.LerSQLExportacao();
        if (strSql != "") Exportacao.ExportarParaWord(strSql, "", Relatorios.LerTitulo().Replace("/", ""));
    }

    protected void btnImprimir_Click(object sender, ImageClickEventArgs e)
    {
        FuncoesWeb.AbrePagina("~/relatorios/rptObras.aspx");
    }

    // Column options: the option's fields, ticked when hidden (Ocultar); a change is saved and the page reopened.
    protected void btnOpcoesCampos_Click(object sender, ImageClickEventArgs e)
    {
        DataTable tabela = LigacaoFastOLEDB.FastExecReader("Select Campo, Descricao, Ocultar From OpcoesCampos Where Opcao = ? Order By NumOrdem, Campo", intEsta_Opcao);
        chkOpcoesCampos.DataSource = tabela;
        chkOpcoesCampos.DataBind();
        // Binding makes one item per row in the same order, so item i matches row i.
        for (int i = 0; i < tabela.Rows.Count; i++)
        {
            // Ocultar is stored as -1 or 0; any nonzero value ticks the field as hidden.
            chkOpcoesCampos.Items[i].Selected = Conversion.Val(tabela.Rows[i]["Ocultar"] + "") != 0;
        }
        pnlOpcoesCampos.Visible = true;
    }

    protected void chkOpcoesCampos_SelectedIndexChanged(object sender, EventArgs e)
    {
        foreach (ListItem campo in chkOpcoesCampos.Items)
        {
            // Every item is written, not just the one that changed: ticked as -1, not ticked as 0.
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesCampos Set Ocultar = ? Where Opcao = ? And Campo = ?", campo.Selected ? -1 : 0, intEsta_Opcao, campo.Value);
        }
        // The redirect drops any query string, such as acc=e, and rebuilds the page with the new
        // hidden columns.
        Response.Redirect("TotalFaltasAnual.aspx");
    }
}
