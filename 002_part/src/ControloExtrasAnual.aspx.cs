/*
 * Code-behind for a page that shows a yearly grid of employee hour balances for one chosen
 * justification, and lets the user pick a saved filter, edit an opening balance and export the
 * data. Event handlers change state in two places, the database and the page's controls and
 * fields, and then call CarregaGrelha to rebind the grid. The chosen justification is stored in
 * the database as the JustificacaoExtras row whose Filtro is -1, and
 * CarregaCombosJustificacaoExtra reads it back from there. Several steps test the connection
 * string for "sqloledb" to pick SQL Server syntax over Access syntax, such as the date delimiter
 * or the string concatenation operator. grdDados_RowDataBound then turns the raw columns into
 * month names, signed hour strings, colours and an edit link.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Microsoft.VisualBasic;
using LordaVex.DAL;
using LordaVex.DAL.OLEDB;
using LordaVex;
using System.Data.SqlClient;
using System.Drawing;

public partial class ControloExtrasAnual : System.Web.UI.Page
{
    protected void grdDados_PageIndexChanging(object sender, GridViewPageEventArgs e)
    {
        // The new page index must be set before the rebind, or the grid would redraw the page it
        // was already on.
        grdDados.PageIndex = e.NewPageIndex;
        CarregaGrelha(0, 0, false);
    }

    protected void lnkSair_Click(object sender, EventArgs e)
    {
        DataTable tabela = new DataTable();
        string[] txtFiltroValor;

        try
        {
            // Cleared first so that an empty filter selection reloads the grid with no filter
            // condition at all.
            strSqlFiltro = "";
            if (txtFiltro.Text != "")
            {
                // Slots 1 to 6 carry the six value boxes and slot 0 is left null, so the boxes are
                // passed by position to FuncoesWeb.CriaFiltro.
                txtFiltroValor = new string[7];
                txtFiltroValor[1] = txtFiltroValor1.Text;
                txtFiltroValor[2] = txtFiltroValor2.Text;
                txtFiltroValor[3] = txtFiltroValor3.Text;
                txtFiltroValor[4] = txtFiltroValor4.Text;
                txtFiltroValor[5] = txtFiltroValor5.Text;
                txtFiltroValor[6] = txtFiltroValor6.Text;
                string strErro = "";
                strSqlFiltro = FuncoesWeb.CriaFiltro(Convert.ToInt32(txtFiltro.Text), txtFiltroValor, "", ref strErro);
                // Access writes date literals between '#' characters, while SQL Server through the
                // sqloledb provider needs quotes. The built filter is rewritten only when that
                // provider is in use.
                if (strSqlFiltro != "" && Strings.InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", CompareMethod.Binary) != 0)
                {
                    strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, "#", "'", 0);
                }
            }

            pnlEdit.Visible = false;
            CarregaGrelha(0, 0, false);
        }
        catch (Exception er)
        {
            // Any failure while building the filter or reloading is shown in the red message
            // label, and the edit panel keeps whatever visibility it had before.
            lblMsg.ForeColor = Color.Red;
            lblMsg.Text = "Erro: " + er.Message;
            lblMsg.Visible = true;
        }
    }

    private void CarregaEdicao(bool Editar)
    {
        bool edit;

        // Editing is allowed when an employee is already chosen or when the caller forces it. The
        // `|` operator evaluates both sides, which has no effect here because both sides are plain
        // reads. When edit is false, the panel's visibility is left unchanged.
        edit = !(cboNumeroEmpregado.Text == "") | Editar;
        if (edit)
        {
            // The edit panel is only filled and shown while a grid row is selected. With
            // SelectedIndex -1 it is hidden.
            if (grdDados.SelectedIndex > -1)
            {
                // linha seleccionada.
                CarregaEdit();
                pnlEdit.Visible = true;
            }
            else
            {
                // Linha Não seleccionada.
                pnlEdit.Visible = false;
            }
        }
    }

    private void CarregaEdit()
    {
        try
        {
            // GridView renders empty cells as "&nbsp;", so that text is stripped before the cell
            // is used as a list value. Both combos take cell 1, which keeps number and name
            // pointing at the same employee. A value missing from the list makes SelectedValue
            // throw, and the catch below reports it.
            cboNumeroEmpregado.SelectedValue = grdDados.SelectedRow.Cells[1].Text.Replace("&nbsp;", "") + "";
            cboNome.SelectedValue = grdDados.SelectedRow.Cells[1].Text.Replace("&nbsp;", "") + "";

            txtAno.Text = grdDados.SelectedRow.Cells[3].Text;

            // Employee and year are the key of the row being edited, so they are locked while the
            // row is in the panel.
            cboNumeroEmpregado.Enabled = false;
            cboNome.Enabled = false;

            txtAno.Enabled = false;

            // Keeps the edited key as "employee;year", for example "125;2024".
            lblAccao.Text = cboNumeroEmpregado.SelectedValue + ";" + txtAno.Text;
        }
        catch (Exception ex)
        {
            lblMsg.Text = "Erro: " + ex.Message;
            lblMsg.ForeColor = Color.Red;
            lblMsg.Visible = true;
        }
    }

    protected void cboJustificacaoExtra_SelectedIndexChanged(object sender, EventArgs e)
    {
        DataTable tabela = new DataTable();
        long lngJustificacaoExtra = Convert.ToInt64(cboJustificacaoExtra.SelectedValue);
        // The flag is cleared on every row before it is set on the chosen one. That order keeps a
        // single row with Filtro = -1, which CarregaCombosJustificacaoExtra and
        // grdDados_RowDataBound rely on when reading the selection.
        long lngErro = LigacaoFastOLEDB.FastExecNonQuery("Update JustificacaoExtras Set JustificacaoExtras.Filtro = 0 Where JustificacaoExtras.Filtro=-1");
        lngErro = LigacaoFastOLEDB.FastExecNonQuery("Update JustificacaoExtras Set JustificacaoExtras.Filtro = -1 Where JustificacaoExtras.JustificacaoExtra=" + lngJustificacaoExtra);

        string filtrar = "Update JustificacaoExtras Set JustificacaoExtras.Filtro = -1 Where JustificacaoExtras.JustificacaoExtra=" + lngJustificacaoExtra;

        CarregaGrelha(0, 0, false);
    }

    private void CarregaCombosJustificacaoExtra()
    {
        // Only justifications with Valor = 0 are listed, in id order.
        string filtrar = "SELECT JustificacaoExtra, Descricao FROM JustificacaoExtras Where JustificacaoExtras.Valor = 0";


        cboJustificacaoExtra.DataValueField = "JustificacaoExtra";
        cboJustificacaoExtra.DataTextField = "Descricao";
        cboJustificacaoExtra.DataSource = LigacaoFastOLEDB.FastExecReader(filtrar + " Order By JustificacaoExtras.JustificacaoExtra");
        cboJustificacaoExtra.DataBind();

        // Restores the justification persisted by cboJustificacaoExtra_SelectedIndexChanged, with
        // the same Valor = 0 restriction as the list, so the selected value exists among the bound
        // items.
        cboJustificacaoExtra.SelectedValue = FuncoesWeb.LerCampoTabela("JustificacaoExtras", "JustificacaoExtra", "JustificacaoExtras.Filtro = -1 And JustificacaoExtras.Valor = 0", Convert.ToString(2));
    }

    private void CarregaCombosPessoal(string txtIndex, long lngNumeroEmpregado)
    {
        // True only when the logged-in user has at least one row in PessoalCentrosCusto and lacks
        // permissoes.Pessoal.
        bool verSeCentrocusto = !(FuncoesWeb.LerCampoTabela("PessoalCentrosCusto", "CentroCusto", "NumeroEmpregado=" + login.NumeroEmpregado, "") == "") & !permissoes.Pessoal;
        string filtrar;

       
        // There are three visibility scopes. A user with permissoes.Pessoal sees only themselves.
        // A cost-centre user sees the employees of their centres and, unless permissoes.NotPessoal
        // is set, also themselves. Everyone else sees every employee with NumeroEmpregado > 0.
        if (permissoes.Pessoal)
        {
            filtrar = "NumeroEmpregado=" + login.NumeroEmpregado;
        }
        else if (verSeCentrocusto)
        {
            // CentroCusto nos Login por centro de custo
            filtrar = " (Pessoal.CentroCusto In (Select PessoalCentrosCusto.CentroCusto From PessoalCentrosCusto Where PessoalCentrosCusto.NumeroEmpregado=" + login.NumeroEmpregado + ")";
            // For user 7 without NotPessoal the result is " (Pessoal.CentroCusto In (Select ...
            // NumeroEmpregado=7) Or Pessoal.NumeroEmpregado = 7)".
            filtrar = filtrar + Interaction.IIf(permissoes.NotPessoal, "", " Or Pessoal.NumeroEmpregado = " + login.NumeroEmpregado) + ")";
        }
        else { filtrar = "NumeroEmpregado>0"; }

        string strSql;
        // Both dialects union a single blank row, taken through TOP 1 from Pessoal, ahead of the
        // employees, so each combo starts with an empty entry. SQL Server gives it a Null key and
        // joins text with "+". Access gives it '' and joins with "&".
        if (Strings.InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", CompareMethod.Binary) != 0)
        {
            // Sql Server
            strSql = " Select NumeroEmpregado, Nome, DescNome From (SELECT TOP 1 Null AS NumeroEmpregado, '' AS Nome, '' AS DescNome FROM Pessoal UNION " +
            "SELECT NumeroEmpregado, Nome, str(NumeroEmpregado) + ' - ' + Nome As DescNome FROM Pessoal Where " + filtrar + ") As P";
        }
        else
        {
            // Acess
            strSql = " Select NumeroEmpregado, Nome, DescNome From (SELECT TOP 1 '' AS NumeroEmpregado, '' AS Nome, '' AS DescNome FROM Pessoal UNION " +
            "SELECT NumeroEmpregado, Nome, str(NumeroEmpregado) & ' - ' & Nome As DescNome FROM Pessoal Where " + filtrar + ") As P";
        }
        cboNumeroEmpregado.DataValueField = "Numeroempregado";
        cboNumeroEmpregado.DataTextField = "DescNome";

        cboNome.DataValueField = "Numeroempregado";
        cboNome.DataTextField = "DescNome";

        // Both combos are bound to the same query with the same value field, so a value in one
        // always exists in the other. The two SelectedIndexChanged handlers depend on this to keep
        // them in step. txtIndex is appended as the ORDER BY expression.
        cboNumeroEmpregado.DataSource = LigacaoFastOLEDB.FastExecReader(strSql + " Order By " + txtIndex);
        cboNumeroEmpregado.DataBind();

        cboNome.DataSource = LigacaoFastOLEDB.FastExecReader(strSql + " Order By " + txtIndex);
        cboNome.DataBind();

        // A Pessoal user is forced onto their own record in both combos. Otherwise a non-zero
        // lngNumeroEmpregado preselects only cboNumeroEmpregado.
        if (permissoes.Pessoal)
        {
            cboNumeroEmpregado.SelectedValue = Convert.ToString(login.NumeroEmpregado);
            cboNome.SelectedValue = Convert.ToString(login.NumeroEmpregado);
        }
        else if (lngNumeroEmpregado != 0)
        {
            cboNumeroEmpregado.SelectedValue = Convert.ToString(lngNumeroEmpregado);
        }
    }    

    protected void txtSaldoInicial_TextChanged(object sender, EventArgs e)
    {
        DateTime dttHoras;
        int intSinal;
        long lngErro;

        string strData;
        string strHoras;

        string strAD;
        string strSql;
        string[] strSqlA = new string[7];

        try
        {
            // Delimiter for the date and time literals built below: a quote for SQL Server, '#'
            // for Access.
            if (Strings.InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", CompareMethod.Binary) != 0)
            {
                strAD = "'";
            }
            else
            {
                strAD = "#";
            }

            long lngNumeroEmpregado = Convert.ToInt64(cboNumeroEmpregado.SelectedValue);
            long lngJustificacaoExtra = Convert.ToInt64(cboJustificacaoExtra.SelectedValue);

            // The date key is made from the justification number passed through FuncoesWeb.rshift
            // with "0" and 2, then "-01-", then the year. For justification 3 and year "2024" the
            // input to FormataStrData is rshift("3","0",2) + "-01-2024".
            strData = FuncoesWeb.FormataStrData(FuncoesWeb.rshift(Convert.ToString(lngJustificacaoExtra), "0", 2) + "-01-" + Conversion.Val(txtAno.Text), strAD);

            // Any "-" in the typed balance makes the sign -1. The magnitude is stored separately
            // as a date-time value in Horas, for example "-5:30" gives Sinal -1 with 5:30 in
            // Horas.
            intSinal = 1; if (Strings.InStr(txtSaldoInicial.Text, "-", CompareMethod.Binary) != 0) { intSinal = -1; }
            dttHoras = FuncoesWeb.ConverteHorasData(txtSaldoInicial.Text);
            strHoras = Strings.Format(dttHoras, "yyyy-MM-dd HH:mm");

            // A non-zero employee number read back means a TipoHora 6 row already exists for this
            // employee and date, so that row is updated. Otherwise a new row is inserted, which
            // makes each employee, date and TipoHora 6 a single balance row.
            if (Convert.ToDouble(FuncoesWeb.LerCampoTabela("HorasEmpregado", "NumeroEmpregado", "HorasEmpregado.TipoHora=6 And NumeroEmpregado=" + lngNumeroEmpregado + " And DataInicio=" + strData, Convert.ToString(0))) != 0)
            {
                // Actualiza registo
                strSql = "Update HorasEmpregado Set " +
                    "Horas = " + strAD + strHoras + strAD + ", Sinal = " + intSinal + ", " +
                    "RegistadoPor =" + login.NumeroEmpregado + ", RegistadoEm='" + FuncoesWeb.DataInglesaString(DateAndTime.Now) + "'";
                // The update leaves JustificacaoExtra untouched, because the justification is
                // already part of the DataInicio key.
                strSql = strSql + " Where HorasEmpregado.TipoHora=6 And NumeroEmpregado = " + lngNumeroEmpregado + " And DataInicio = " + strData;

                lngErro = LigacaoFastOLEDB.FastExecNonQuery(strSql);
            }
            else
            {
                //Normal
                strSql = "INSERT INTO HorasEmpregado (NumeroEmpregado, TipoHora, Data, DataInicio, DataFim, Horas, Sinal, JustificacaoExtra, RegistadoPor, RegistadoEm) ";
                // Data, DataInicio and DataFim all receive the same derived date.
                strSql = strSql + " VALUES (" + lngNumeroEmpregado + ", 6, " + strData + ", " + strData + ", ";
                strSql = strSql + strData + ", " + strAD + strHoras + strAD + ", " + intSinal + ", " + lngJustificacaoExtra;
                strSql = strSql + ", " + login.NumeroEmpregado + ", '" + FuncoesWeb.DataInglesaString(DateAndTime.Now) + "')";
                lngErro = LigacaoFastOLEDB.FastExecNonQuery(strSql);
            }

            // Reloads for this employee and year. Convert.ToInt32 throws on a non-integer year,
            // and that failure goes to the catch.
            CarregaGrelha(lngNumeroEmpregado, Convert.ToInt32(txtAno.Text), false);
        }
        catch (Exception ex)
        {
            // Failures here are written to the error log through FuncoesWeb.RegistaErro rather
            // than to lblMsg, so the user sees no message.
            FuncoesWeb.RegistaErro(0, "txtSaldoInicial_TextChanged ", ex.Message);
        }
    }

    protected void cboNumeroEmpregado_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Works because both combos are bound with identical values, as set up in
        // CarregaCombosPessoal.
        cboNome.SelectedValue = cboNumeroEmpregado.SelectedValue;
    }

    protected void cboNome_SelectedIndexChanged(object sender, EventArgs e)
    {
        cboNumeroEmpregado.SelectedValue = cboNome.SelectedValue;
    }    

    protected void grdDados_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        int intIndexTotH;
        int intIndexCompHTrab;

        int intIndexCompHTrabSaldoPos;
        int intIndexCompHTrabSaldoNeg;

        int intNumColunas;
        int intNMes;
        int intColuna;

        long lngCor;
        string strValor;
        string strLink;

        try
        {
            // Column layout depends on the period count of the selected justification. A missing
            // or non-numeric value gives 0 through Conversion.Val, and 0 becomes 12.
            intNumColunas = Convert.ToInt32(Math.Round(Conversion.Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select JustificacaoExtras.MesesPeriodicidade From JustificacaoExtras Where JustificacaoExtras.JustificacaoExtra=" + Convert.ToInt64(cboJustificacaoExtra.SelectedValue)) + "")));
            if (intNumColunas == 0) { intNumColunas = 12; }

            // The summary columns sit after two columns per period. With 12 periods the indexes
            // are TotH 31, CompHTrab 32, SaldoPos 33 and SaldoNeg 34.
            intIndexTotH = intNumColunas * 2 + 7;
            intIndexCompHTrab = intNumColunas * 2 + 8;
            intIndexCompHTrabSaldoPos = intNumColunas * 2 + 9;
            intIndexCompHTrabSaldoNeg = intNumColunas * 2 + 10;

            if (e.Row.RowType == DataControlRowType.Header)
            {
                // Numeric header texts become month names. A value of 100 or more is divided by
                // 100 and rounded, so "305" gives month 3, while "12" stays 12.
                for (intColuna = 5; intColuna <= e.Row.Cells.Count - 4; intColuna++)
                {
                    if (Information.IsNumeric(e.Row.Cells[intColuna].Text))
                    {
                        if (Conversion.Val(e.Row.Cells[intColuna].Text) >= 100)
                        {
                            intNMes = Convert.ToInt32(Math.Round(Conversion.Val(e.Row.Cells[intColuna].Text) / 100));
                        }
                        else
                        {
                            intNMes = Convert.ToInt32(e.Row.Cells[intColuna].Text);
                        }
                        e.Row.Cells[intColuna].Text = FuncoesWeb.descMes(intNMes);
                    }
                }
                // The last two columns are hidden in header and data rows alike, so the visible
                // cells stay aligned.
                e.Row.Cells[e.Row.Cells.Count - 2].Visible = false;
                e.Row.Cells[e.Row.Cells.Count - 1].Visible = false;
            }
            if (e.Row.RowType == DataControlRowType.DataRow)
            {
                // The loop stops one column earlier when ColunaValorVisivel is set, which leaves
                // the value column out of the hour formatting.
                for (intColuna = 4; intColuna <= (e.Row.Cells.Count - Convert.ToInt32(Interaction.IIf(ColunaValorVisivel, 4, 3))); intColuna++)
                {
                    // With 12 periods, columns 4 to 17 are green and 18 to 32 are IndianRed. Later
                    // steps can still override a cell to red.
                    if (intColuna <= (4 + intNumColunas + 1))
                    {
                        e.Row.Cells[intColuna].ForeColor = Color.Green;
                    }
                    if ((intColuna > (4 + intNumColunas + 1)) & (intColuna <= 32))
                    {
                        e.Row.Cells[intColuna].ForeColor = Color.IndianRed;
                    }
                    
                    string strIndex;

                    // Date-like texts longer than 6 characters that contain ":" are treated as
                    // times and reformatted as hour totals.
                    if (Information.IsDate(e.Row.Cells[intColuna].Text) & Strings.Len(e.Row.Cells[intColuna].Text) > 6 && Strings.InStr(e.Row.Cells[intColuna].Text, ":", CompareMethod.Binary) != 0)
                    {
                        e.Row.Cells[intColuna].Text = FuncoesWeb.strSomaHoras(Convert.ToDateTime(e.Row.Cells[intColuna].Text));
                    }
                    else if (Information.IsNumeric(e.Row.Cells[intColuna].Text))
                    {
                        if (Strings.Left(e.Row.Cells[intColuna].Text, 1) == "-")
                        {
                            // Negative numbers are formatted without their sign, and the sign is
                            // added back afterwards. A result equal to the no-break-space form of
                            // "-0:00" loses its minus sign, so a zero never shows as negative.
                            e.Row.Cells[intColuna].Text = FuncoesWeb.strSomaHoras(Strings.Mid(e.Row.Cells[intColuna].Text, 2));
                            if (e.Row.Cells[intColuna].Text == "\u00A0-0:00")
                            {
                                e.Row.Cells[intColuna].Text = FuncoesWeb.StrTran(e.Row.Cells[intColuna].Text, "-", "", 0); // Não apagar espaços.
                            }
                            else
                            {
                                e.Row.Cells[intColuna].Text = "-" + FuncoesWeb.StrTran(e.Row.Cells[intColuna].Text, "\u00A0", "", 0); // Não apagar espaços.
                                e.Row.Cells[intColuna].ForeColor = Color.Red;
                            }
                        }
                        else
                        {
                            e.Row.Cells[intColuna].Text = FuncoesWeb.strSomaHoras(e.Row.Cells[intColuna].Text);
                        }
                    }
                    else if (intColuna == intIndexTotH | intColuna == intIndexCompHTrab)
                    {
                        // These summary cells may hold "a;b". Only the part after ';' decides
                        // whether the cell is blanked as "0:00".
                        if (Strings.InStr(e.Row.Cells[intColuna].Text, ";", CompareMethod.Binary) > 0)
                        {
                            strIndex = e.Row.Cells[intColuna].Text.Split(';')[1];
                        }
                        else
                        {
                            strIndex = e.Row.Cells[intColuna].Text;
                        }

                        if (strIndex == "0:00")
                        {
                            e.Row.Cells[intColuna].Text = "";
                        }
                    }    
                }

                lngCor = 0;
                // A SinalA of -1 marks the opening balance in cell 4 as negative. The minus sign
                // is added and lngCor is set, which becomes the link's font colour below.
                if (Convert.ToInt32(((System.Data.DataRowView)e.Row.DataItem)["SinalA"]) == -1)
                {
                    lngCor = 255;
                    e.Row.Cells[4].Text = "-" + FuncoesWeb.StrTran(e.Row.Cells[4].Text, "\u00A0", "", 0); // Não apagar espaços.
                }
                // A Sinal of -1 turns SaldoPos red, except when it shows zero in either of its two
                // padded forms. A minus sign is added only if none is present yet, and SaldoNeg is
                // turned red too.
                if (((Convert.ToInt32(((System.Data.DataRowView)e.Row.DataItem)["Sinal"]) == -1) && (e.Row.Cells[intIndexCompHTrabSaldoPos].Text != "\u00A0\u00A00:00") && (e.Row.Cells[intIndexCompHTrabSaldoPos].Text != "\u00A00:00"))) 
                {
                    e.Row.Cells[intIndexCompHTrabSaldoPos].ForeColor = Color.Red;
                    if (Strings.InStr(e.Row.Cells[intIndexCompHTrabSaldoPos].Text, "-", CompareMethod.Binary) == 0)
                    {
                        e.Row.Cells[intIndexCompHTrabSaldoPos].Text = "-" + Strings.Trim(e.Row.Cells[intIndexCompHTrabSaldoPos].Text);
                    }
                    e.Row.Cells[intIndexCompHTrabSaldoNeg].ForeColor = Color.Red;
                }

                e.Row.Cells[e.Row.Cells.Count - 2].Visible = false;
                e.Row.Cells[e.Row.Cells.Count - 1].Visible = false;

                // Cell 4 becomes a link back to this page that carries the filter, employee, year
                // and current balance for editing. Without a time value, the raw Inicial column is
                // formatted as HH:mm and "___" is shown instead, so an empty balance can still be
                // clicked.
                if (Strings.InStr(e.Row.Cells[4].Text, ":", CompareMethod.Binary) != 0)
                {
                    strLink = "<a href='ControloExtrasAnual.aspx?acc=e&Filtro=" + txtFiltro.Text + "&EmpregadoEdicao=" + ((System.Data.DataRowView)e.Row.DataItem)["Núm"] +
                        "&AnoEdicao=" + ((System.Data.DataRowView)e.Row.DataItem)["Ano"] +
                        "&SaldoInicialEdicao=" + e.Row.Cells[4].Text +
                        "'" +
                        " style='text-decoration: none'>";
                    e.Row.Cells[4].Text = strLink + "<font color='" + FuncoesWeb.ConverterCorStr(lngCor) + "'>" + e.Row.Cells[4].Text + "</font></a>";
                }
                else
                {
                    strLink = "<a href='ControloExtrasAnual.aspx?acc=e&Filtro=" + txtFiltro.Text + "&EmpregadoEdicao=" + ((System.Data.DataRowView)e.Row.DataItem)["Núm"] +
                        "&AnoEdicao=" + ((System.Data.DataRowView)e.Row.DataItem)["Ano"] +
                        "&SaldoInicialEdicao=" + Strings.Format(((System.Data.DataRowView)e.Row.DataItem)["Inicial"] as DateTime?, "HH:mm") +
                        "' style='text-decoration: none'>"; 
                    e.Row.Cells[4].Text = strLink + "<font color=''>___</font></a>";
                }
                if (ColunaValorVisivel)
                {
                    // Format "#.00" prints 12.5 as "12.50" and 0 as ".00". A non-numeric text
                    // throws, and the catch below reports it.
                    e.Row.Cells[intIndexCompHTrabSaldoNeg].Text = Strings.Format(Convert.ToDouble(e.Row.Cells[intIndexCompHTrabSaldoNeg].Text), "#.00");
                }
            }
            // Applied to every row type where the index exists, so the header, data and footer
            // cells of this column all share one visibility.
            if (intIndexCompHTrabSaldoNeg < e.Row.Cells.Count)
            {
                e.Row.Cells[intIndexCompHTrabSaldoNeg].Visible = ColunaValorVisivel;
            }
        }
        catch (Exception ex)
        {
            lblMsg.ForeColor = Color.Red;
            lblMsg.Text = "Erro: " + ex.Message;
            lblMsg.Visible = true;
        }
    }

    private void CarregaCombosFiltros(ref int intFiltro)
    {
        DataTable tabela = new DataTable();
        int i; long lngErro;

        bool verSeCentrocusto;
        string filtrar;

        string centro = "";

        try
        {
            // Same cost-centre test as in CarregaCombosPessoal.
            verSeCentrocusto = !(FuncoesWeb.LerCampoTabela("PessoalCentrosCusto", "CentroCusto", "NumeroEmpregado=" + login.NumeroEmpregado, "") == "") & !permissoes.Pessoal;
            if (verSeCentrocusto)
            {
                // CentroCusto nos Login por centro de custo         
                filtrar = "Select PessoalCentrosCusto.CentroCusto From PessoalCentrosCusto Where PessoalCentrosCusto.NumeroEmpregado =" + login.NumeroEmpregado;
                tabela = LigacaoFastOLEDB.FastExecReader(filtrar);
                for (i = 0; i <= tabela.Rows.Count - 1; i++)
                {
                    // Builds a quoted list such as "('A','B')" from the user's cost centres and
                    // keeps it in lblCentrosCusto.
                    centro = centro + (Interaction.IIf(centro == "", "(", ",")) + "'" + tabela.Rows[i][0] + "'";
                }
                centro = centro + ")";
                lblCentrosCusto.Text = centro;
            }
            // ----------------------------------------------------------------------------
            // ------------------ Carrega Combo Filtros com valores ------------------------
            filtrar = "SELECT Filtro, Descricao FROM OpcoesFiltros ";
            // Lists filters marked for the web under this page's option, both shared filters
            // (NumeroEmpregado Is Null) and the user's own, with NumeroEmpregado sorted descending
            // first.
            filtrar = filtrar + " WHERE Web <> 0 And Opcao=" + intEsta_Opcao;
            filtrar = filtrar + " And (NumeroEmpregado Is Null Or NumeroEmpregado=" + login.NumeroEmpregado + ")";
            filtrar = filtrar + " Order By OpcoesFiltros.NumeroEmpregado DESC, FiltroDefault, OpcoesFiltros.Filtro";

            txtFiltro.DataValueField = "Filtro";
            txtFiltro.DataTextField = "Descricao";
            txtFiltro.DataSource = LigacaoFastOLEDB.FastExecReader(filtrar);
            txtFiltro.DataBind();

            // A caller passing 0 gets the first bound filter, because a freshly bound list reports
            // its first item as Text. FuncoesWeb.FiltroFefault may then replace it, and the final
            // value is returned to the caller through ref.
            if (intFiltro == 0)
            {
                intFiltro = Convert.ToInt32(Math.Round(Conversion.Val(txtFiltro.Text)));
            }
            intFiltro = FuncoesWeb.FiltroFefault(intFiltro, intEsta_Opcao);

            txtFiltro.SelectedValue = Convert.ToString(intFiltro);

            imputFiltro(intFiltro, intEsta_Opcao);
            // Tags the logged-in session user's filter line values for option 51 with this page's
            // file name.
            lngErro = LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.Form='ControloExtrasAnual.aspx' Where OpcoesFiltrosLinhasValores.Filtro In (Select OpcoesFiltrosLinhas.Filtro From OpcoesFiltrosLinhas Where OpcoesFiltrosLinhas.Opcao = 51) And OpcoesFiltrosLinhasValores.NumeroEmpregado=" + HttpContext.Current.Session["NumeroEmpregado"]);
        }
        catch (Exception ex)
        {
            lblMsg.Text = ex.Message;
            lblMsg.Visible = true;
        }
    }

    protected void txtFiltro_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Unlike CarregaCombosFiltros, this passes 0 as the second argument. The grid then reloads
        // with strSqlFiltro as it was last built in lnkSair_Click.
        imputFiltro(Convert.ToInt32(txtFiltro.Text), 0);
        CarregaGrelha(0, 0, false);
    }

    protected void btnOpenOffice_Click(object sender, ImageClickEventArgs e)
    {
        // Each export runs only when a stored export query exists. The CSV export also sends a
        // header and builds its file name from the report title with "/" removed.
        string csvSql = LordaVex.Relatorios.LerSQLExportacao();
        if (!string.IsNullOrEmpty(csvSql))
        {
            string strHeader = Relatorios.LerSQLExportacaoHeader();
            Exportacao.ExportarParaCsv(csvSql, strHeader, Relatorios.LerTitulo().Replace("/", "") + ".csv");
        }
    }

    protected void btnExcel_Click(object sender, ImageClickEventArgs e)
    {
        // The Excel and Word exports pass no header and use a fixed title.
        string csvSql = LordaVex.Relatorios.LerSQLExportacao();
        if (!string.IsNullOrEmpty(csvSql))
        {
            Exportacao.ExportarParaExcel(csvSql, "", "Banco Horas");
        }
    }

    protected void btnWord_Click(object sender, ImageClickEventArgs e)
    {
        string csvSql = LordaVex.Relatorios.LerSQLExportacao();
        if (!string.IsNullOrEmpty(csvSql))
        {
            Exportacao.ExportarParaWord(csvSql, "", "Banco Horas");
        }
    }
}
