/*
 * Builds a yearly absence report that shows absences per month and binds it to grdDados. On first
 * load, Page_Load checks permissions, applies the user's saved paging, grid-line and view settings
 * to the grid, and then calls CarregaGrelha. CarregaGrelha picks between a summed-totals pivot and
 * an occurrence-count pivot from cboTipoConsulta. It narrows the rows by employee, year,
 * permission scope and the filter boxes, then wraps the pivot in an outer select whose grouping
 * depends on which columns are hidden. It hands the final SQL, title, export header and export
 * query to LordaVex.Relatorios, and paging reruns the same builder.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data;
using System.Data.SqlClient;
using LordaVex;
using LordaVex.DAL.OLEDB;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

public partial class TotalFaltasAnual : System.Web.UI.Page
{

    protected void Page_Load(object sender, System.EventArgs e)
    {
        // The login is loaded first and then assigned to permissoes, so every permission call
        // below runs with both already set.
        login.getLogin("");
        permissoes.Login = login;
        intEsta_Opcao = 67;

        permissoes.VerificaPermissao(54, "");
        permissoesTabelasAuxiliares.VerificaPermissao(66, "");

        // Each export button is shown only when its own permission check for "Ler" returns a
        // non-zero value.
        btnExcel.Visible = (permissoes.VerificaPermissao(100, "Ler") != 0);
        btnOpenOffice.Visible = (permissoes.VerificaPermissao(101, "Ler") !=
                                 0);
        btnWord.Visible = (permissoes.VerificaPermissao(102, "Ler") != 0);
        btnTotalMensal.Visible = false;
        // These two flags come from the per-field options of this page and decide which outer
        // grouping CarregaGrelha uses. If LerCampoTabela returns the "-1" it is given as a
        // fallback, Conversions.ToBoolean turns it into true, so the column counts as hidden.
        blnOcultarEmpregado = Conversions.ToBoolean(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" + Convert.ToString(intEsta_Opcao) + " And OpcoesCampos.Campo Like '%NumeroEmpregado'", Convert.ToString(-1)));
        blnOcultarFaltas = Conversions.ToBoolean(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" + Convert.ToString(intEsta_Opcao) + " And OpcoesCampos.Campo Like '%CodigoFalta'", Convert.ToString(-1)));
        // The comparison is binary, so it is case-sensitive: the button appears only when the
        // connection string contains "sqloledb" in lower case.
        btnOpcoesCampos.Visible = (Strings.InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", CompareMethod.Binary) != 0);
        // Appending "" turns a null scalar into an empty string, which Val reads as 0. A
        // configuration value of 3 or more makes the print button open in a new window.
        if ((Conversion.Val(LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") + "") >= 3))
        {
            btnImprimir.OnClientClick = "target='_blank'";
        }
        // The message label is hidden on every request and made visible again only by the branches
        // that set a message.
        lblMsg.Visible = false;

        // The saved settings are applied only on the first request; on postbacks the controls keep
        // the values they already hold.
        if ((!IsPostBack))
        {
            if (permissoes.Executar)
            {
                // With acc=e the page opens for one employee and month, and the query-string
                // values fill either the employee label or the cost-centre label, depending on
                // which column is hidden.
                if (Request["acc"] == "e")
                {
                    if ((!blnOcultarEmpregado))
                    {
                        // Query-string text is HTML-encoded before it is placed in the label.
                        lblNumeroEmpregado.Text = HttpUtility.HtmlEncode(Request["NumeroEmpregadoEdicao"]);
                    }
                    else
                    {
                        lblCentroCusto.Text = HttpUtility.HtmlEncode(Request["CentroCustoEdicao"]);
                        if ((Strings.InStr(lblCentroCusto.Text, "-", CompareMethod.Binary) != 0))
                        {
                            // Only the part before the first dash is kept, so "12-Sales" becomes
                            // "12".
                            lblCentroCusto.Text = lblCentroCusto.Text.Split(new char[] { '-' })[0];
                        }
                    }
                    // The label holds a SQL condition rather than display text; for example,
                    // MesEdicao=3 gives " Month(HorasEmpregado.Data)=3".
                    lblFiltroMes.Text = " Month(HorasEmpregado.Data)=" + Request["MesEdicao"];
                }
                int intFiltro = 0;
                // intFiltro is passed by reference, and the value CarregaCombosFiltros leaves in
                // it keys every OpcoesFiltrosLinhasValores lookup below, together with the
                // session's employee number.
                CarregaCombosFiltros(ref intFiltro);
                int iLinhasPag = Conversions.ToInteger(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores",
                                                                   "LinhasPagina",
                                                                   "OpcoesFiltrosLinhasValores.Filtro = " +
                                                                       Convert.ToString(intFiltro) +
                                                                       " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" +
                                                                       HttpContext.Current.Session[
                                                                           "NumeroEmpregado"], "0"));
                // A value of 0 means the user has no saved row, so the page falls back to the
                // OpcaoMenu=403 menu setting and then to 20.
                if ((iLinhasPag == 0))
                {
                    iLinhasPag =
                        Conversions.ToInteger(FuncoesWeb.LerCampoTabela("FixaOpcoesMenus", "LinhasPagina", "OpcaoMenu=403",
                                                                  "20"));
                }
                txtLinhasPagina.Text = Convert.ToString(iLinhasPag);
                grdDados.PageSize = iLinhasPag;
                // A saved Visualizacao of 1 selects query type "1", the occurrence-count pivot in
                // CarregaGrelha; any other value leaves the combo's existing selection.
                if (
                    (Conversions.ToInteger(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores",
                                                               "Visualizacao",
                                                               "OpcoesFiltrosLinhasValores.Filtro = " +
                                                               Convert.ToString(intFiltro) +
                                                               " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" +
                                                               HttpContext.Current.Session["NumeroEmpregado"], "0")) ==
                     1))
                {
                    cboTipoConsulta.SelectedValue = "1";
                }
                cboPaginacaoPosicao.SelectedValue = Convert.ToString(
                    Conversions.ToInteger(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores",
                                                              "PaginacaoPosicao",
                                                              "OpcoesFiltrosLinhasValores.Filtro = " +
                                                              Convert.ToString(intFiltro) +
                                                              " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" +
                                                              HttpContext.Current.Session["NumeroEmpregado"], "0")));
                // The stored number is cast straight to PagerPosition: 0 is Bottom, 1 is Top and 2
                // is TopAndBottom.
                grdDados.PagerSettings.Position = (PagerPosition)(Conversions.ToInteger(cboPaginacaoPosicao.SelectedValue));
                cboPaginacaoTipo.SelectedValue = Convert.ToString(
                    Conversions.ToInteger(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores",
                                                              "PaginacaoTipo",
                                                              "OpcoesFiltrosLinhasValores.Filtro = " +
                                                              Convert.ToString(intFiltro) +
                                                              " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" +
                                                              HttpContext.Current.Session["NumeroEmpregado"], "3")));
                // The number is cast to PagerButtons, where 0 is NextPrevious and 3 (the fallback
                // here) is NumericFirstLast.
                grdDados.PagerSettings.Mode = (PagerButtons)Conversions.ToInteger(cboPaginacaoTipo.SelectedValue);
                cboGrelha.SelectedValue = Convert.ToString(
                    Conversions.ToInteger(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores",
                                                              "Grelha",
                                                              "OpcoesFiltrosLinhasValores.Filtro = " +
                                                              Convert.ToString(intFiltro) +
                                                              " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" +
                                                              HttpContext.Current.Session["NumeroEmpregado"], "0")));
                // 0 gives vertical lines, 1 gives horizontal lines, and any other value gives
                // both.
                grdDados.GridLines =
                    ((Conversions.ToDouble(cboGrelha.SelectedValue) == 0)
                         ? GridLines.Vertical
                         : ((Conversions.ToDouble(cboGrelha.SelectedValue) == 1)
                                ? GridLines.Horizontal
                                : GridLines.Both));
                // Val rounds the employee number taken from the query string, and a value of 0
                // makes CarregaGrelha list every employee the user may see. Passing year 0 makes
                // CarregaGrelha use the current year.
                CarregaGrelha(Convert.ToInt64(Math.Round(Conversion.Val(Request["NumeroEmpregadoEdicao"]))),0, Conversions.ToInteger(Request["MesEdicao"]), false);
                if ((Request["acc"] == "e"))
                {
                    // The detail panel of individual absences is shown and filled only when the
                    // page was opened with acc=e.
                    pnlFaltas.Visible = true;
                    CarregaGrelhaFaltas();
                }

            }
            else
            {
                lblMsg.ForeColor = System.Drawing.Color.Blue;
                lblMsg.Text = "Aviso: Não tem permissão para executar esta opção.";
                lblMsg.Visible = true;
            }
        }

    }

    /// <summary>
    /// Builds the pivot query, binds its result to grdDados and registers the report and export
    /// SQL. An employee number of 0 means all permitted employees and turns on the text-box filter,
    /// while a year of 0 means the current year.
    /// </summary>
    private void CarregaGrelha(long lngNumeroEmpregado, int intAno, int intMes, bool blnPesquisar)
    {
        DataTable objTabelaDados = new DataTable();
        DataTable objTabelaDados2 = new DataTable();
        string strFiltro;
        string strStyleIni = "<FONT style=\"BACKGROUND-COLOR: #330099\" color=\"#ffffff\">";
        string strStyleFim = "</FONT>";
        // Only rows 1 to 6 are filled, with column 0 holding the value box and column 1 the date
        // box of each filter slot; row 0 and column 2 stay null.
        string[,] strArrayFiltro = new string[7, 3];
        LordaVex.DAL.OLEDB.LigacaoOLEDB ligacao = new LordaVex.DAL.OLEDB.LigacaoOLEDB();
        string strSql = "";
        string strSqlHeader = "";
        string strSqlOcorrencias = "";
        string strSqlPlus = "";
        string strSqlFalta = "";
        string strSqlGroupBy = "";
        string strSqlOrderBy = "";
        string strAuxiliar = "";
        long tRes;
        int intTipoConsulta;

        try
        {
            if (intAno == 0)
            {
                // For example, a call with intAno 0 during 2024 builds the query for 2024.
                intAno = Microsoft.VisualBasic.DateAndTime.Year(Microsoft.VisualBasic.DateAndTime.Now);
            }
            // Query type 0 sums days or minutes per month, and type 1 counts occurrences per
            // month.
            intTipoConsulta = Conversions.ToInteger(cboTipoConsulta.SelectedValue);
            // The two views are created only when TemCampo reports that the first view lacks a
            // NumeroEmpregado column. They must be created in this order because the second view
            // reads TotalAno from the first. The results in tRes are not checked.
            if (!FuncoesWeb.TemCampo("qryTotalFaltasAnoOcorrencias", "NumeroEmpregado"))
            {
                strSqlOcorrencias = "CREATE VIEW [dbo].[qryTotalFaltasAnoOcorrencias] As ";
                strSqlOcorrencias += " SELECT HorasEmpregado.NumeroEmpregado, Year(HorasEmpregado.Data) As Ano, HorasEmpregado.CodigoFalta, Faltas.Compensacao";
                strSqlOcorrencias += ", Count(HorasEmpregado.Horas) As TotalAno";             
                strSqlOcorrencias += " FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta";
                strSqlOcorrencias += " WHERE HorasEmpregado.NumeroEmpregado>=1 AND HorasEmpregado.TipoHora=1";
                strSqlOcorrencias += " Group By HorasEmpregado.NumeroEmpregado, Year(HorasEmpregado.Data), HorasEmpregado.CodigoFalta, Faltas.Compensacao";

                tRes = LigacaoFastOLEDB.FastExecNonQuery(strSqlOcorrencias);
                strSqlOcorrencias = "CREATE VIEW [dbo].[qryControloFaltasAnualOcorrencias] As ";
                strSqlOcorrencias += " SELECT * FROM (Select HorasEmpregado.NumeroEmpregado, Pessoal.Nome, Year(HorasEmpregado.Data) AS Ano, Month(HorasEmpregado.Data) As Mes, HorasEmpregado.CodigoFalta, Faltas.Descricao AS DescFalta, Pessoal.CentroCusto";             
                strSqlOcorrencias += ", (Select Sum(TotalAno) From qryTotalFaltasAnoOcorrencias Where qryTotalFaltasAnoOcorrencias.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And qryTotalFaltasAnoOcorrencias.CodigoFalta=HorasEmpregado.CodigoFalta And qryTotalFaltasAnoOcorrencias.Ano=Year(HorasEmpregado.Data)) As TotalAno, Count(HorasEmpregado.Horas) AS TotalMes";
                strSqlOcorrencias += " FROM Pessoal INNER JOIN (Faltas RIGHT JOIN (DiasProcEmpregado RIGHT JOIN HorasEmpregado ON (DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado) AND (DiasProcEmpregado.Inicio = HorasEmpregado.Data)) ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado WHERE HorasEmpregado.TipoHora=1 AND HorasEmpregado.NumeroEmpregado>=1";
                strSqlOcorrencias += " Group By HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.CodigoFalta, Faltas.Descricao, Pessoal.CentroCusto) As FO";
                // PIVOT turns the month numbers 1 to 12 into the columns [1] to [12], one row per
                // remaining column combination.
                strSqlOcorrencias += " PIVOT (Count(TotalMes) FOR Mes In ([1],[2],[3],[4],[5],[6],[7],[8],[9],[10],[11],[12]) ) As Ocorrencias";

                tRes = LigacaoFastOLEDB.FastExecNonQuery(strSqlOcorrencias);
            }
            // Cost-centre scope applies when the user has at least one PessoalCentrosCusto row and
            // does not have personal-only permission. Because & is used, both sides are evaluated.
            PermissoesPorCC = (FuncoesWeb.LerCampoTabela("PessoalCentrosCusto",
                                                         "CentroCusto",
                                                         "NumeroEmpregado=" + login.NumeroEmpregado,
                                                         "") != "") & !permissoes.Pessoal;

            if (intTipoConsulta == 0)
            {
                strSql = "Select qryControloFaltasAnual.* From (Select HorasEmpregado.NumeroEmpregado, Pessoal.Nome, Year(HorasEmpregado.Data) AS Ano, HorasEmpregado.CodigoFalta, Faltas.Descricao AS DescFalta, Faltas.UnidadeTempo, Pessoal.CentroCusto,";
                strSql += " Sum(Case When Faltas.UnidadeTempo='1' Then HorasEmpregado.Dias Else HorasEmpregado.Minutos End) AS TotalMes, Month(HorasEmpregado.Data) As Mes ";
                strSql += " FROM Pessoal INNER JOIN (Faltas RIGHT JOIN (DiasProcEmpregado RIGHT JOIN HorasEmpregado ON (DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado) AND (DiasProcEmpregado.Inicio = HorasEmpregado.Data)) ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado WHERE HorasEmpregado.TipoHora=1 AND HorasEmpregado.NumeroEmpregado>=1";
            }
            else
            {
                strSql = "Select qryControloFaltasAnualOcorrencias.* From (Select HorasEmpregado.NumeroEmpregado, Pessoal.Nome, Year(HorasEmpregado.Data) AS Ano, Month(HorasEmpregado.Data) As Mes, HorasEmpregado.CodigoFalta, Faltas.Descricao AS DescFalta, Faltas.UnidadeTempo, Pessoal.CentroCusto,";
            }

            // When an employee is given, the personal-only scope still adds the user's own number.
            // For example, asking for employee 15 as user 7 produces two NumeroEmpregado
            // conditions that no row can meet together.
            if (lngNumeroEmpregado != 0)
            {
                strSqlPlus = " And HorasEmpregado.NumeroEmpregado=" + lngNumeroEmpregado + " And HorasEmpregado.Ano = " + intAno;
                if (permissoes.Pessoal)
                    strSqlPlus += " And HorasEmpregado.NumeroEmpregado=" + login.NumeroEmpregado;
                else if (PermissoesPorCC)
                    strSqlPlus += " And Pessoal.CentroCusto In (Select PessoalCentrosCusto.CentroCusto From PessoalCentrosCusto Where PessoalCentrosCusto.NumeroEmpregado =" + login.NumeroEmpregado + ")";
            }
            else if (permissoes.Pessoal)
            {
                // With personal-only permission and no employee given, only the user's own rows
                // for the year are selected.
                strSqlPlus = " And HorasEmpregado.NumeroEmpregado=" + login.NumeroEmpregado + " And HorasEmpregado.Ano = " + intAno;
            }
            else if (PermissoesPorCC)
            {
                // The subquery limits rows to employees whose cost centre is assigned to the
                // current user in PessoalCentrosCusto.
                strSqlPlus = " And Pessoal.CentroCusto In (Select PessoalCentrosCusto.CentroCusto From PessoalCentrosCusto Where PessoalCentrosCusto.NumeroEmpregado =" + login.NumeroEmpregado + ") And HorasEmpregado.Ano = " + intAno;
            }
            else
            {
                // Without any permission restriction, every employee's rows for the year are
                // selected.
                strSqlPlus =  " And HorasEmpregado.Ano = " + intAno;
            }
            // The text-box filter applies only when no single employee was requested.
            if (lngNumeroEmpregado == 0)
            {
                strFiltro = "";
                // txtFiltro holds the filter number as text and must convert to an integer,
                // otherwise the conversion throws and the catch block shows the error.
                if ((String.Compare(txtFiltro.Text, "", false) != 0))
                {
                    strArrayFiltro[1, 0] = txtFiltroValor1.Text;
                    strArrayFiltro[1, 1] = txtFiltroData1.Text;
                    strArrayFiltro[2, 0] = txtFiltroValor2.Text;
                    strArrayFiltro[2, 1] = txtFiltroData2.Text;
                    strArrayFiltro[3, 0] = txtFiltroValor3.Text;
                    strArrayFiltro[3, 1] = txtFiltroData3.Text;
                    strArrayFiltro[4, 0] = txtFiltroValor4.Text;
                    strArrayFiltro[4, 1] = txtFiltroData4.Text;
                    strArrayFiltro[5, 0] = txtFiltroValor5.Text;
                    strArrayFiltro[5, 1] = txtFiltroData5.Text;
                    strArrayFiltro[6, 0] = txtFiltroValor6.Text;
                    strArrayFiltro[6, 1] = txtFiltroData6.Text;
                    strFiltro = FuncoesWeb.CriaFiltro2(Conversions.ToInteger(txtFiltro.Text), strArrayFiltro, "", ref strAuxiliar);
                    if (strFiltro != "")
                    {
                        if ((Strings.InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", CompareMethod.Binary) != 0))
                        {
                            // For the sqloledb provider, every "#" in the filter becomes a single
                            // quote.
                            strFiltro = FuncoesWeb.StrTran(strFiltro, "#", "'");
                        }
                        // Bare column names are qualified with their table so they are unambiguous
                        // in the joined query; only names with a space on both sides are replaced.
                        strFiltro = FuncoesWeb.StrTran(strFiltro, " CentroCusto ", " Pessoal.CentroCusto ");
                        strFiltro = FuncoesWeb.StrTran(strFiltro, " NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado ");
                        strFiltro = FuncoesWeb.StrTran(strFiltro, " CodigoFalta ", " HorasEmpregado.CodigoFalta ");
                    }
                }
            }
            else
            {
                strFiltro = "";
            }
            if (strFiltro != "")
            {
                // The filter is ANDed after the scope conditions, and its text is kept in
                // lblSqlFiltro.
                strSqlPlus = strSqlPlus + " And " + strFiltro;
                lblSqlFiltro.Text = strFiltro;
            }

            if (intTipoConsulta == 0)
            {
                // The inner select totals each day, then the pivot sums the days into month
                // columns. For example, 2 days in March and 1 in April for one employee and code
                // give one row with [3]=2, [4]=1 and null in the other months.
                strSql = strSql + strSqlPlus + " Group By HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.CodigoFalta, Faltas.Descricao, Faltas.UnidadeTempo, Pessoal.CentroCusto) As F PIVOT (Sum(TotalMes) FOR Mes In ([1],[2],[3],[4],[5],[6],[7],[8],[9],[10],[11],[12]) ) As qryControloFaltasAnual";
            }
            else
            {
                // Count(HorasEmpregado.Horas) is per group, and the pivot's Count(TotalMes) then
                // counts inner rows per month. Two entries with the same date and DataInicio
                // therefore count as one occurrence.
                strSql += " Count(HorasEmpregado.Horas) AS TotalMes";             
                strSql += " FROM Pessoal INNER JOIN (Faltas RIGHT JOIN (DiasProcEmpregado RIGHT JOIN HorasEmpregado ON (DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado) AND (DiasProcEmpregado.Inicio = HorasEmpregado.Data)) ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado WHERE HorasEmpregado.TipoHora=1 AND HorasEmpregado.NumeroEmpregado>=1";
                strSql = strSql + strSqlPlus + " Group By HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.CodigoFalta, Faltas.Descricao, Faltas.UnidadeTempo, Pessoal.CentroCusto) As FO PIVOT (Count(TotalMes) FOR Mes In ([1],[2],[3],[4],[5],[6],[7],[8],[9],[10],[11],[12]) ) As qryControloFaltasAnualOcorrencias";
            }
                strSqlOrderBy = strSql;


            strAuxiliar = "";
            // lercampos returns the select list for the displayed query. Through its reference
            // arguments it also fills strAuxiliar, used as the export select list, and
            // strSqlGroupBy, used as the export header.
            strSqlFalta = lercampos(strSql, ref strAuxiliar, ref strSqlGroupBy, blnOcultarEmpregado, blnOcultarFaltas);
            strSqlHeader = strSqlGroupBy;
            strSql = "Select " + strSqlFalta + " From (" + strSql + ") As F";
            strSqlOrderBy = "Select " + strAuxiliar + " From (" + strSqlOrderBy + ") As F";
            // indexJaneiro starts at 5 and is reduced according to the hidden columns. For
            // example, with both columns hidden in count mode it becomes 5-3-1=1, and with nothing
            // hidden in totals mode it stays 5.
            indexJaneiro = 5;
            // With both columns hidden, the rows collapse to one per cost centre and year, and
            // also per time unit in totals mode.
            if ((blnOcultarEmpregado && blnOcultarFaltas))
            {
                if (intTipoConsulta == 0)
                {
                    strSql = strSql + " Group By F.CentroCusto, F.Ano, F.[UnidadeTempo] Order By F.CentroCusto, F.Ano, F.[UnidadeTempo]";
                    strSqlOrderBy = strSqlOrderBy + " Group By F.CentroCusto, F.Ano, F.[UnidadeTempo] Order By F.CentroCusto, F.Ano, F.[UnidadeTempo]";
                }
                else
                {
                    strSql = strSql + " Group By F.CentroCusto, F.Ano Order By F.CentroCusto, F.Ano";
                    strSqlOrderBy = strSqlOrderBy + " Group By F.CentroCusto, F.Ano Order By F.CentroCusto, F.Ano";
                }
                // indexUnidades takes a distinct value, from 1 to 4, for each of the four hide
                // combinations.
                indexUnidades = 1;
                indexJaneiro = indexJaneiro - 3;
            }
            else if (blnOcultarEmpregado)
            {
                if (intTipoConsulta == 0)
                {
                    strSql = strSql + " Group By F.CentroCusto, F.CodigoFalta, F.DescFalta, F.Ano, F.[UnidadeTempo] Order By F.CentroCusto, F.Ano, F.CodigoFalta, F.[UnidadeTempo]";
                    strSqlOrderBy = strSqlOrderBy + " Group By F.CentroCusto, F.CodigoFalta, F.DescFalta, F.Ano, F.[UnidadeTempo] Order By F.CentroCusto, F.Ano, F.CodigoFalta, F.[UnidadeTempo]";
                }
                else
                {
                    strSql = strSql + " Group By F.CentroCusto, F.CodigoFalta, F.DescFalta, F.Ano Order By F.CentroCusto, F.Ano, F.CodigoFalta";
                    strSqlOrderBy = strSqlOrderBy + " Group By F.CentroCusto, F.CodigoFalta, F.DescFalta, F.Ano Order By F.CentroCusto, F.Ano, F.CodigoFalta";
                }
                indexUnidades = 2;
                indexJaneiro = indexJaneiro - 2;
            }
            else if (blnOcultarFaltas)
            {
                if (intTipoConsulta == 0)
                {
                    strSql = strSql + " Group By F.NumeroEmpregado, F.Nome, F.CentroCusto, F.Ano, F.[UnidadeTempo] Order By F.NumeroEmpregado, F.Ano, F.[UnidadeTempo]";
                    strSqlOrderBy = strSqlOrderBy + " Group By F.NumeroEmpregado, F.Nome, F.CentroCusto, F.Ano, F.[UnidadeTempo] Order By F.NumeroEmpregado, F.Ano, F.[UnidadeTempo]";
                }
                else
                {
                    strSql = strSql + " Group By F.NumeroEmpregado, F.Nome, F.CentroCusto, F.Ano Order By F.NumeroEmpregado, F.Ano";
                    strSqlOrderBy = strSqlOrderBy + " Group By F.NumeroEmpregado, F.Nome, F.CentroCusto, F.Ano Order By F.NumeroEmpregado, F.Ano";
                }
                indexUnidades = 3;
                indexJaneiro = indexJaneiro - 1;
            }
            else
            {
                // With nothing hidden there is no outer Group By, so the rows keep the pivot's
                // detail and are only ordered.
                strSql = strSql + " Order By F.NumeroEmpregado, F.Ano, F.CodigoFalta, F.[UnidadeTempo]";
                strSqlOrderBy = strSqlOrderBy + " Order By F.NumeroEmpregado, F.Ano, F.CodigoFalta, F.[UnidadeTempo]";
                indexUnidades = 4;
            }
            // Count mode lowers indexJaneiro by one more, after the hide-based adjustment.
            if (intTipoConsulta == 1)
                indexJaneiro = indexJaneiro - 1;
            
            // The final query is stored before binding so that the report registration below uses
            // exactly what the grid shows.
            string strQueryFinalShow = strSql;
            ligacao.DataAdapter.SelectCommand.CommandText = strSql;
            ligacao.DataAdapter.Fill(objTabelaDados2);
            grdDados.DataSource = objTabelaDados2;
            grdDados.DataBind();
            // An empty result is not an error; it shows a blue notice instead of the red error
            // message.
            if ((objTabelaDados2.Rows.Count == 0))
            {
                lblMsg.ForeColor = System.Drawing.Color.Blue;
                lblMsg.Text = "Não existem registos para o filtro indicado";
                lblMsg.Visible = true;
            }

            else
            {
                lblMsg.Visible = false;
            }

            // These registrations run even when no rows were found, so report and export use the
            // current query either way.
            LordaVex.Relatorios.DefinirSQL(strQueryFinalShow);
            LordaVex.Relatorios.DefinirTitulo("Total Anual Faltas / Ausências");
            LordaVex.Relatorios.DefinirSQLExportacaoHeader(strSqlHeader);
            LordaVex.Relatorios.DefinirSQLExportacao(strSqlOrderBy);
            // Val reads an empty filter box as 0 before the filter number is stored.
            LordaVex.Variaveis.DefinirintFiltro(Convert.ToInt32(Math.Round(Conversion.Val(txtFiltro.Text))));
        }
        catch (Exception exc)
        {
            // Any failure, whether in view creation, SQL building or filling, is reported in red
            // on the page instead of being raised.
            lblMsg.ForeColor = System.Drawing.Color.Red;
            lblMsg.Text = "Erro: " + exc.Message;
            lblMsg.Visible = true;
        }
    }

    /// <summary>
    /// Paging reruns the whole query, because the bound table is not kept between requests.
    /// </summary>
    protected void grdDados_PageIndexChanging(object sender, System.Web.UI.WebControls.GridViewPageEventArgs e)
    {
        // The new page index is set before CarregaGrelha rebinds, so the fresh DataBind shows the
        // requested page. The query reuses the employee from the query string, the current year
        // and the current cboTipoConsulta selection.
        grdDados.PageIndex = e.NewPageIndex;
        CarregaGrelha(Convert.ToInt64(Math.Round(Conversion.Val(Request["NumeroEmpregadoEdicao"]))), 0, 0, false);
    }
}
