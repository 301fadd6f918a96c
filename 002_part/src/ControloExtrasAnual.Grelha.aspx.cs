/*
 * Builds the yearly hour-bank grid. For the selected justification, one SQL query sums each
 * employee's overtime and compensable absences per month; the result is bound to grdDados, and the
 * same SQL goes to Relatorios for printing and export. Page_Load checks the page and export
 * permissions on every request. On the first request it also fills the combos, applies an edit
 * request from the query string and loads the grid for all employees and years. CarregaGrelha
 * narrows the rows by the user's own number or cost centres and by an optional filter chosen in
 * txtFiltro, whose prompted values imputFiltro shows in LabelValor1-6 and txtFiltroValor1-6.
 */
using System;
using System.Data;
using System.Web.UI.WebControls;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using LordaVex;
using LordaVex.DAL.OLEDB;

public partial class ControloExtrasAnual
{
    /// <summary>
    /// Filled by login.getLogin in Page_Load and handed to permissoes; CarregaGrelha uses its
    /// NumeroEmpregado to limit rows to the user's own records.
    /// </summary>
    LordaVex.Classes.login login = new LordaVex.Classes.login();
    LordaVex.Classes.Permissoes permissoes = new LordaVex.Classes.Permissoes();
    FuncoesWeb.StringWriter Exportacao = new FuncoesWeb.StringWriter();
    /// <summary>
    /// Condition built from the chosen filter, with its column names qualified; cleared at the
    /// start of each CarregaGrelha.
    /// </summary>
    string strSqlFiltro = "";
    bool ColunaValorVisivel;
    int intEsta_Opcao = 51;

    protected void Page_Load(object sender, EventArgs e)
    {
        // Runs before the postback check, so the permission check and the export buttons'
        // visibility are refreshed on every request.
        login.getLogin("");
        permissoes.Login = login;
        permissoes.VerificaPermissao(55, "");
        btnExcel.Visible = permissoes.VerificaPermissao(100, "Ler") != 0;
        btnOpenOffice.Visible = permissoes.VerificaPermissao(101, "Ler") != 0;
        btnWord.Visible = permissoes.VerificaPermissao(102, "Ler") != 0;
        // As the print page: Ocultar 0 shows the value column, -1 or no row hides it.
        ColunaValorVisivel = ~Convert.ToInt64(Conversion.Val(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao In(41,42) And OpcoesCampos.Campo Like '%CodigoVencimento'", "-1"))) != 0;
        // Hidden at the start of each request, so a message only shows when this request sets it.
        lblMsg.Visible = false;
        if (!IsPostBack)
        {
            // Val turns a missing or non-numeric Filtro into 0; the value is passed by reference
            // to CarregaCombosFiltros.
            int intFiltro = Conversions.ToInteger(Conversion.Val(Request["Filtro"]));
            CarregaCombosFiltros(ref intFiltro);
            CarregaCombosJustificacaoExtra();
            CarregaCombosPessoal("NumeroEmpregado", Convert.ToInt64(Conversion.Val(Request["EmpregadoEdicao"])));
            // acc=e opens the edit panel with the year and initial balance from the query string,
            // and sets the name combo to the employee number picked from EmpregadoEdicao.
            if (Request["acc"] == "e")
            {
                cboNome.SelectedValue = cboNumeroEmpregado.SelectedValue;
                txtAno.Text = Request["AnoEdicao"];
                txtSaldoInicial.Text = Request["SaldoInicialEdicao"];
                pnlEdit.Visible = true;
            }
            // Zeros mean no restriction on employee or year.
            CarregaGrelha(0, 0, false);
        }
    }

    // "Seleccionar" opens the row's employee and year for edition.
    protected void grdDados_SelectedIndexChanged(object sender, EventArgs e)
    {
        CarregaEdicao(true);
    }

    // Per employee and year of the chosen hour-bank type: initial balance (TipoHora 6), extras of that justification and
    // compensated absences in minutes per month ("1".."N", "100".."N00"), their totals, the year's movement, the
    // balance, its absolute value, value in hours, the signs of the balance and of the initial balance.
    private void CarregaGrelha(long lngNumeroEmpregado, int intAno, bool blnPesquisar)
    {
        // A failure while building or running the query leaves the grid as it was and shows the
        // message in red.
        try
        {
            long lngJustificacaoExtra = Convert.ToInt64(Conversion.Val(cboJustificacaoExtra.SelectedValue));
            // The number of month columns is the justification's MesesPeriodicidade; appending ""
            // turns a null result into an empty string, which Val reads as 0.
            int intNumColunas = Convert.ToInt32(Conversion.Val(LigacaoFastOLEDB.FastExecScalar("Select MesesPeriodicidade From JustificacaoExtras Where JustificacaoExtra = ?", lngJustificacaoExtra) + ""));
            // No period, or an unknown justification, falls back to twelve months.
            if (intNumColunas == 0) intNumColunas = 12;
            // Extras are TipoHora 2 and 3 and absences TipoHora 1; TipoHora 6 rows hold the
            // initial balance and count in neither. Because the Where clause also admits them, an
            // employee with only an initial balance still gets a line.
            string strExtra = "HorasEmpregado.TipoHora In (2,3)", strFalta = "HorasEmpregado.TipoHora = 1";
            string strMovimento = "Sum(Case When " + strExtra + " Then HorasEmpregado.Minutos When " + strFalta + " Then -HorasEmpregado.Minutos Else 0 End)";
            // Worked example: initial I.Sinal -1 and I.Minutos 90, extras 300 and absences 60 give
            // Movimento 240 and Acumulado -90 + 240 = 150. With no initial row the sign defaults
            // to 1 and the minutes to 0.
            string strSaldo = "(IsNull(I.Sinal, 1) * IsNull(I.Minutos, 0) + " + strMovimento + ")";
            string strSql = "Select HorasEmpregado.NumeroEmpregado As [Núm], Pessoal.Nome, HorasEmpregado.Ano, I.Horas As Inicial";
            foreach (string strTipo in new[] { strExtra, strFalta })
            {
                for (int intMes = 1; intMes <= intNumColunas; intMes++)
                {
                    // With 12 months, the extras produce columns [1]..[12] and the absences
                    // [100]..[1200], so the two sets never share a name.
                    strSql += ", Sum(Case When " + strTipo + " And HorasEmpregado.Mes = " + intMes + " Then HorasEmpregado.Minutos Else 0 End) As [" + (strTipo == strExtra ? intMes : intMes * 100) + "]";
                }
                strSql += ", Sum(Case When " + strTipo + " Then HorasEmpregado.Minutos Else 0 End) As [" + (strTipo == strExtra ? "Total Extras" : "Total Faltas") + "]";
            }
            // Saldo is the absolute balance and Sinal keeps its sign separately. Valor divides by
            // 60.0 so the hours keep their fraction: 150 minutes give 2.5.
            strSql += ", " + strMovimento + " As Movimento, " + strSaldo + " As Acumulado, Abs(" + strSaldo + ") As Saldo, " + strSaldo + " / 60.0 As Valor" +
                ", Case When " + strSaldo + " < 0 Then -1 Else 1 End As Sinal, IsNull(I.Sinal, 1) As SinalA" +
                " From ((HorasEmpregado Inner Join Pessoal On Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado) Left Join Faltas On Faltas.CodigoFalta = HorasEmpregado.CodigoFalta)" +
                " Left Join HorasEmpregado I On I.TipoHora = 6 And I.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And I.Ano = HorasEmpregado.Ano And I.JustificacaoExtra = " + lngJustificacaoExtra +
                " Where ((" + strExtra + " And HorasEmpregado.JustificacaoExtra = " + lngJustificacaoExtra + ") Or (" + strFalta + " And Faltas.Compensacao <> 0)" +
                " Or (HorasEmpregado.TipoHora = 6 And HorasEmpregado.JustificacaoExtra = " + lngJustificacaoExtra + "))";
            if (lngNumeroEmpregado != 0) strSql += " And HorasEmpregado.NumeroEmpregado = " + lngNumeroEmpregado;
            if (intAno != 0) strSql += " And HorasEmpregado.Ano = " + intAno;
            // A user limited to their own records sees only their own number. Otherwise a
            // non-empty lblCentrosCusto is pasted after In as it stands, so it must hold a
            // parenthesised list; unless NotPessoal is set, the user's own rows are added with Or.
            if (permissoes.Pessoal)
            {
                strSql += " And HorasEmpregado.NumeroEmpregado = " + login.NumeroEmpregado;
            }
            else if (lblCentrosCusto.Text != "")
            {
                strSql += " And (Pessoal.CentroCusto In " + lblCentrosCusto.Text + (permissoes.NotPessoal ? "" : " Or HorasEmpregado.NumeroEmpregado = " + login.NumeroEmpregado) + ")";
            }
            strSqlFiltro = "";
            if (txtFiltro.Text != "")
            {
                string strErro = "";
                // The leading empty string shifts the values so that index i matches
                // txtFiltroValor i.
                strSqlFiltro = FuncoesWeb.CriaFiltro(Convert.ToInt32(txtFiltro.Text), new[] { "", txtFiltroValor1.Text, txtFiltroValor2.Text, txtFiltroValor3.Text, txtFiltroValor4.Text, txtFiltroValor5.Text, txtFiltroValor6.Text }, "", ref strErro);
                // When the connection string names sqloledb, replacing # with ' turns #-delimited
                // date literals into quoted strings that SQL Server accepts.
                if (strSqlFiltro != "" && Strings.InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", CompareMethod.Binary) != 0)
                {
                    strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, "#", "'");
                }
            }
            if (strSqlFiltro != "")
            {
                // Bare column names are qualified because NumeroEmpregado and Ano exist in both
                // HorasEmpregado aliases and in Pessoal; the patterns include spaces on both
                // sides, so only whole names are replaced.
                strSqlFiltro = FuncoesWeb.StrTran(FuncoesWeb.StrTran(FuncoesWeb.StrTran(strSqlFiltro, " CentroCusto ", " Pessoal.CentroCusto "), " NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado "), " Ano ", " HorasEmpregado.Ano ");
                strSql += " And " + strSqlFiltro;
            }
            // I's columns are grouped so that Inicial, I.Sinal and I.Minutos can appear in the
            // select list.
            strSql += " Group By HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Ano, I.Horas, I.Sinal, I.Minutos Order By HorasEmpregado.NumeroEmpregado, HorasEmpregado.Ano";
            grdDados.DataSource = LigacaoFastOLEDB.FastExecReader(strSql);
            grdDados.DataBind();
            // Print and export receive the grid's own SQL, so they show the same rows.
            Relatorios.DefinirSQL(strSql);
            Relatorios.DefinirTitulo("Banco Horas");
            Relatorios.DefinirSQLExportacaoHeader("");
            Relatorios.DefinirSQLExportacao(strSql);
        }
        catch (Exception ex)
        {
            lblMsg.ForeColor = System.Drawing.Color.Red;
            lblMsg.Text = "Erro: " + ex.Message;
            lblMsg.Visible = true;
        }
    }

    // Shows the filter's rows whose Valor is "?" as prompts: row i in LabelValor i and txtFiltroValor i.
    private void imputFiltro(int Filtro, int intEsta_Opcao)
    {
        // An empty filter shows a message and returns, leaving the prompts as they were.
        DataTable dtFiltro = LigacaoFastOLEDB.FastExecReader(FuncoesWeb.CriaSqlFiltro(Filtro));
        if (dtFiltro.Rows.Count == 0)
        {
            lblMsg.Text = "O filtro não tem nenhuma linha.";
            lblMsg.Visible = true;
            return;
        }
        for (int i = 1; i <= 6; i++)
        {
            // Slots beyond the filter's row count get no row and are hidden.
            DataRow linha = i <= dtFiltro.Rows.Count ? dtFiltro.Rows[i - 1] : null;
            bool pedir = linha != null && linha["Valor"] + "" == "?";
            Label rotulo = (Label)FindControl("LabelValor" + i);
            TextBox valor = (TextBox)FindControl("txtFiltroValor" + i);
            rotulo.Visible = valor.Visible = pedir;
            if (pedir)
            {
                // The label joins the description, the operator text with "Semelhante" removed,
                // and a colon; the box starts with the stored ValorFiltro.
                rotulo.Text = linha["Descricao"] + " " + FuncoesWeb.StrTran(linha["DescricaoOperador"] + "", "Semelhante", "") + ":";
                valor.Text = linha["ValorFiltro"] + "";
            }
        }
    }
}
