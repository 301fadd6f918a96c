/*
 * Edits one employee's clockings for a single day and lists that employee's processed days for a
 * period, a month by default. Page_Load checks rights and fills the filter and employee lists. It
 * puts the day in edition into lblDataProcDiaOriginal and restores the stored DiasPonto and
 * VisualizarTotais choices, then calls CarregaEdicaoDia and CarregaGrelha. Each clocking sits in a
 * numbered row of controls, and the row's hidden label keeps the original timestamp that every
 * change uses as its key. Row buttons take their row number from the sender's ID and go through
 * gravarRegisto, which writes Ponto, saves a note, raises a reprocessing event and reloads the
 * grid.
 */
using System;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Web.UI;
using System.Web.UI.WebControls;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using LordaVex;
using LordaVex.DAL.OLEDB;

public partial class pontopessoal
{
    /// <summary>
    /// Login of the current request; Page_Load fills it with getLogin and hands it to permissoes
    /// before the permission check, so Alterar, Apagar and Pessoal reflect this user.
    /// </summary>
    LordaVex.Classes.login login = new LordaVex.Classes.login();
    LordaVex.Classes.Permissoes permissoes = new LordaVex.Classes.Permissoes();
    /// <summary>
    /// Option number passed to the permission check and used to pick this page's filters in
    /// OpcoesFiltros.
    /// </summary>
    int intEsta_Opcao = 52;
    /// <summary>
    /// Image type under which clocking notes and their attachments are kept in ObjectosImagens;
    /// note write, read, upload, download and attachment removal all pair it with the employee's
    /// object and the clocking timestamp.
    /// </summary>
    const int TIPO_NOTAS = 42;

    /// <summary>
    /// Selected employee number; Conversion.Val turns an empty or non-numeric value into 0 instead
    /// of throwing.
    /// </summary>
    long Empregado => Convert.ToInt64(Conversion.Val(cboNumeroEmpregadoDia.SelectedValue));
    /// <summary>
    /// Row text box by name and row number, e.g. Caixa("txtHoraDia", 3) is the control txtHoraDia3.
    /// </summary>
    TextBox Caixa(string strNome, int N) => (TextBox)FindControl(strNome + N);
    /// <summary>
    /// Original timestamp of row N, written into its hidden label by CarregaEdicaoDia; with the
    /// employee it identifies the Ponto row to update, so it must be read before the rows are
    /// reloaded.
    /// </summary>
    DateTime DataHoraLinha(int N) => Conversions.ToDate(((Label)FindControl("lblDataHoraDiaOriginal" + N)).Text);
    /// <summary>
    /// Timestamp of the row whose change was opened; ViewState["LinhaNotas"] is set only by
    /// btnAlterarRegistoDia_Click, so the notes handlers need that click first.
    /// </summary>
    DateTime DataHoraNotas => DataHoraLinha((int)ViewState["LinhaNotas"]);
    /// <summary>
    /// Employee's object id from Pessoal, 0 when no row is found because the default "0" goes
    /// through Val.
    /// </summary>
    long IdObjecto => Convert.ToInt64(Conversion.Val(FuncoesWeb.LerCampoTabela("Pessoal", "IdObjecto", "NumeroEmpregado = " + Empregado, "0")));
    /// <summary>
    /// Row number from the trailing digits of the sender's ID: "btnGravarDia7" gives 7; an ID
    /// without trailing digits gives an empty match, which Convert.ToInt32 rejects.
    /// </summary>
    static int Linha(object sender) => Convert.ToInt32(Regex.Match(((Control)sender).ID, @"\d+$").Value);

    protected void Page_Load(object sender, EventArgs e)
    {
        // The permission check runs on every request, postbacks included, before anything is
        // loaded.
        login.getLogin("");
        permissoes.Login = login;
        permissoes.VerificaPermissao(intEsta_Opcao, "");
        // Hidden on every request so a message shows only on the postback that sets it;
        // btnGravarDia_Click relies on this to tell whether gravarRegisto refused the save.
        lblMsg.Visible = false;
        if (IsPostBack) return;
        // Filters of this option that are general (no employee) or belong to the logged-in user.
        txtFiltro.DataSource = LigacaoFastOLEDB.FastExecReader("Select Filtro, Descricao From OpcoesFiltros Where Web <> 0 And Opcao = ? And (NumeroEmpregado Is Null Or NumeroEmpregado = ?)" +
            " Order By OpcoesFiltros.NumeroEmpregado DESC, FiltroDefault, OpcoesFiltros.Filtro", intEsta_Opcao, login.NumeroEmpregado);
        txtFiltro.DataBind();
        // Users limited by Pessoal see only their own number in the employee list.
        cboNumeroEmpregadoDia.DataSource = LigacaoFastOLEDB.FastExecReader("Select NumeroEmpregado, Nome From Pessoal Where NumeroEmpregado >= 1" +
            (permissoes.Pessoal ? " And NumeroEmpregado = " + login.NumeroEmpregado : "") + " Order By NumeroEmpregado");
        cboNumeroEmpregadoDia.DataBind();
        // EmpregadoEdicao from the query string preselects the employee, otherwise the logged-in
        // user; a value not in the list leaves the list's default selection.
        string strEmpregado = Request["EmpregadoEdicao"] ?? Convert.ToString(login.NumeroEmpregado);
        if (cboNumeroEmpregadoDia.Items.FindByValue(strEmpregado) != null) cboNumeroEmpregadoDia.SelectedValue = strEmpregado;
        // The day in edition lives in this label from here on; every handler parses it back with
        // Conversions.ToDate.
        lblDataProcDiaOriginal.Text = Request["DataEdicao"] ?? DateTime.Today.ToString("dd-MM-yyyy");
        // Key of the stored view preferences, the chosen filter and the session's employee number,
        // matching what ChkVisualizarTotais_CheckedChanged writes.
        string strOpcoes = "OpcoesFiltrosLinhasValores.Filtro = " + Conversion.Val(txtFiltro.Text) + " And OpcoesFiltrosLinhasValores.NumeroEmpregado = " + Session["NumeroEmpregado"];
        cboDiasPonto.SelectedValue = Convert.ToString(Conversion.Val(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores", "DiasPonto", strOpcoes, "0")));
        // Any stored non-zero value turns the totals footer on; the checkbox handler stores -1 for
        // checked.
        ChkVisualizarTotais.Checked = Conversion.Val(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores", "VisualizarTotais", strOpcoes, "0")) != 0;
        // Rows first, then grid; both read the employee and the day from the controls just set.
        CarregaEdicaoDia(Empregado);
        CarregaGrelha(0, DateTime.MinValue, DateTime.MinValue, false, false);
    }

    protected void cboNumeroEmpregadoDia_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Both views follow the new employee; the day in edition stays as it was.
        CarregaEdicaoDia(Empregado);
        CarregaGrelha(0, DateTime.MinValue, DateTime.MinValue, false, false);
    }

    // The processed days of the employee in the period (default: the month of the day in edition) with their clockings,
    // worked hours and absence: only days with clockings (DiasPonto 0), also days with an absence (1) or all (2);
    // with VisualizarTotais, the worked hours of the period in the footer.
    private void CarregaGrelha(long lngNumeroEmpregado, DateTime dtInicio, DateTime dtFim, bool blnInserir, bool blnPesquisar)
    {
        // Zero and DateTime.MinValue mean defaults: the selected employee and the whole month of
        // the day in edition, e.g. a day of 15-03 gives 01-03 up to the month's last day from
        // UltimoDiaMes.
        if (lngNumeroEmpregado == 0) lngNumeroEmpregado = Empregado;
        DateTime dtDia = Conversions.ToDate(lblDataProcDiaOriginal.Text);
        if (dtInicio == DateTime.MinValue) dtInicio = new DateTime(dtDia.Year, dtDia.Month, 1);
        if (dtFim == DateTime.MinValue) dtFim = FuncoesWeb.UltimoDiaMes(dtInicio);
        // Correlated fragment for the day's absence records (TipoHora 1) joined to Faltas, reused
        // for the DiasPonto 1 condition and for the Falta column.
        string strFalta = " From HorasEmpregado Inner Join Faltas On Faltas.CodigoFalta = HorasEmpregado.CodigoFalta Where HorasEmpregado.TipoHora = 1" +
            " And HorasEmpregado.NumeroEmpregado = D.NumeroEmpregado And HorasEmpregado.Data = D.Inicio";
        // Any value other than "0" and "1" adds no condition, so every processed day in the range
        // is listed.
        string strDias = cboDiasPonto.SelectedValue == "0" ? " And Not P.NumeroEmpregado Is Null" :
            cboDiasPonto.SelectedValue == "1" ? " And (Not P.NumeroEmpregado Is Null Or Exists (Select Faltas.CodigoFalta" + strFalta + "))" : "";
        grdDados.ShowFooter = ChkVisualizarTotais.Checked;
        // The left join keeps processed days without clockings, with null clocking columns;
        // P.Anulado = 0 sits in the join, so a non-matching row only blanks the columns instead of
        // removing the day. Only the first absence description of the day is shown.
        grdDados.DataSource = LigacaoFastOLEDB.FastExecReader("Select D.NumeroEmpregado, D.Inicio As Data, P.[1], P.[2], P.[3], P.[4], P.[5], P.[6], P.[7], P.[8], P.Horas," +
            " (Select Top 1 Faltas.Descricao" + strFalta + ") As Falta From DiasProcEmpregado D Left Join qryPontoRefCruzada P" +
            " On P.NumeroEmpregado = D.NumeroEmpregado And P.Data = D.Inicio And P.Anulado = 0 Where D.NumeroEmpregado = ? And D.Inicio >= ? And D.Inicio <= ?" + strDias +
            " Order By D.Inicio", lngNumeroEmpregado, dtInicio, dtFim);
        grdDados.DataBind();
        // FooterRow is null when the grid has no rows, so totals are written only when the footer
        // exists.
        if (grdDados.ShowFooter && grdDados.FooterRow != null)
        {
            grdDados.FooterRow.Cells[0].Text = "Total";
            // Sum of MinutosDia over the same employee and range, formatted by strSomaHoras;
            // appending "" turns the scalar into a string even when the sum is null.
            grdDados.FooterRow.Cells[9].Text = FuncoesWeb.strSomaHoras(LigacaoFastOLEDB.FastExecScalar("Select Sum(MinutosDia) From qryTotaisRefCruzada Where NumeroEmpregado = ? And Data >= ? And Data <= ?",
                lngNumeroEmpregado, dtInicio, dtFim) + "");
        }
    }

    // The clockings (not cancelled) of the day in edition, or clocked on it, in rows 1-12: shown, not in change, with the
    // buttons the user's rights allow.
    private void CarregaEdicaoDia(long lngNumeroEmpregado)
    {
        // Clockings processed on the day or stamped within [day, day+1): a 00:30 clocking of the
        // 16th processed on the 15th shows when editing either day. Rows marked -1 are left out.
        DateTime dtDia = Conversions.ToDate(lblDataProcDiaOriginal.Text);
        DataTable tabela = LigacaoFastOLEDB.FastExecReader("Select Data, DataHora From Ponto Where NumeroEmpregado = ? And (Data = ? Or (DataHora >= ? And DataHora < ?))" +
            " And (Anulado Is Null Or Anulado <> -1) Order By DataHora", lngNumeroEmpregado, dtDia, dtDia, dtDia.AddDays(1));
        // Clockings beyond the twelfth get no row; unused rows hide all nine of their controls.
        for (int N = 1; N <= 12; N++)
        {
            bool blnExiste = N <= tabela.Rows.Count;
            foreach (string strControlo in new[] { "btnDiaMenosDia", "txtDataProcDia", "btnDiaMaisDia", "txtDataDia", "txtHoraDia", "btnAlterarRegistoDia", "btnGravarDia", "btnEliminarDia", "btnAnularAlteracaoDia" })
            {
                FindControl(strControlo + N).Visible = blnExiste;
            }
            if (!blnExiste) continue;
            // Row N shows the Nth clocking in timestamp order.
            DateTime dtDataHora = (DateTime)tabela.Rows[N - 1]["DataHora"];
            ((Label)FindControl("lblDataHoraDiaOriginal" + N)).Text = dtDataHora.ToString();
            Caixa("txtDataProcDia", N).Text = Strings.Format(tabela.Rows[N - 1]["Data"], "dd-MM-yyyy");
            Caixa("txtDataDia", N).Text = dtDataHora.ToString("dd-MM-yyyy");
            Caixa("txtHoraDia", N).Text = dtDataHora.ToString("HH:mm");
            // Rows start read-only; date and time open only through btnAlterarRegistoDia_Click.
            Caixa("txtDataDia", N).Enabled = Caixa("txtHoraDia", N).Enabled = false;
            FindControl("btnGravarDia" + N).Visible = FindControl("btnAnularAlteracaoDia" + N).Visible = false;
            // Day shift and change need Alterar, delete needs Apagar.
            FindControl("btnDiaMenosDia" + N).Visible = FindControl("btnDiaMaisDia" + N).Visible = FindControl("btnAlterarRegistoDia" + N).Visible = permissoes.Alterar;
            FindControl("btnEliminarDia" + N).Visible = permissoes.Apagar;
        }
        // The second and third sub-panels open once there are more than 4 and more than 8
        // clockings.
        pnlEditDiaSub1.Visible = tabela.Rows.Count > 4;
        pnlEditDiaSub2.Visible = tabela.Rows.Count > 8;
        // Any reload closes the notes panel and drops an open change.
        pnlEditNotasPonto.Visible = false;
    }

    // Changes the clocking dtDataHoraOriginal of the employee to processing day dtDataProcesso and time strHora of day dtData
    // (keeping strNotas as its note when given), or cancels it (blnAnular); the processing day(s) touched are queued for
    // reprocessing and the list grid is reloaded.
    private void gravarRegisto(long lngNumeroEmpregado, DateTime dtDataHoraOriginal, DateTime dtDataProcesso, DateTime dtData, string strHora, string strNotas, bool blnAnular)
    {
        // Processing day before the change, read first because the update overwrites it; it bounds
        // the reprocessing range.
        DateTime dtDataAntes = Conversions.ToDate(LigacaoFastOLEDB.FastExecScalar("Select Data From Ponto Where NumeroEmpregado = ? And DataHora = ?", lngNumeroEmpregado, dtDataHoraOriginal));
        if (blnAnular)
        {
            // Cancelling keeps the row and marks it -1, which CarregaEdicaoDia filters out.
            LigacaoFastOLEDB.FastExecNonQuery("Update Ponto Set Anulado = -1 Where NumeroEmpregado = ? And DataHora = ?", lngNumeroEmpregado, dtDataHoraOriginal);
        }
        else if (strHora == "")
        {
            lblMsg.ForeColor = System.Drawing.Color.Blue;
            lblMsg.Text = "Aviso: Hora inválida.";
            lblMsg.Visible = true;
            return;
        }
        else
        {
            // The new timestamp is the chosen date plus the typed time, e.g. 16-03 and "07:45"
            // give 16-03 07:45; TimeSpan.Parse throws on text it cannot read.
            DateTime dtDataHora = dtData.Date + TimeSpan.Parse(strHora);
            // The original timestamp selects the row; both the processing day and the timestamp
            // are replaced.
            LigacaoFastOLEDB.FastExecNonQuery("Update Ponto Set Data = ?, DataHora = ? Where NumeroEmpregado = ? And DataHora = ?", dtDataProcesso, dtDataHora, lngNumeroEmpregado, dtDataHoraOriginal);
            // The note is keyed by the new timestamp, since notes are looked up by the clocking's
            // timestamp.
            if (strNotas != "") GravarNota(dtDataHora, strNotas);
        }
        string strMensagem = "";
        // For a cancel the day does not move, so the range is the old day alone.
        DateTime dtDataDepois = blnAnular ? dtDataAntes : dtDataProcesso;
        // Event range from the earlier to the later of the old and new processing days: moving
        // from 15-03 to 14-03 gives 14-03 to 15-03. The second code depends on the configured
        // Aplicacao, read as "Cronos" when absent.
        FuncoesWeb.InserirNovoEvento(33, FuncoesWeb.LerCampoTabela("SisConfiguracaoGeral", "Aplicacao", "Codigo=1", "Cronos") == "Obras" ? 13 : 12, login.NumeroEmpregado, DateAndTime.Now, "", "", lngNumeroEmpregado, lngNumeroEmpregado,
            dtDataAntes < dtDataDepois ? dtDataAntes : dtDataDepois, dtDataAntes > dtDataDepois ? dtDataAntes : dtDataDepois, "", "", true, ref strMensagem);
        CarregaGrelha(lngNumeroEmpregado, DateTime.MinValue, DateTime.MinValue, false, false);
    }

    // The note of the clocking dtDataHora in the employee's object.
    private void GravarNota(DateTime dtDataHora, string strNota)
    {
        // Object id from CriarOjectoEmpregados for the selected employee, used as the owner of the
        // note.
        long lngIdObjecto = FuncoesWeb.CriarOjectoEmpregados(Empregado);
        // Update first; when no row is affected, insert one with the next Contador within that
        // object.
        if (LigacaoFastOLEDB.FastExecNonQuery("Update ObjectosImagens Set Memo = ? Where IdObjecto = ? And TipoImagem = ? And Data = ?", strNota, lngIdObjecto, TIPO_NOTAS, dtDataHora) <= 0)
        {
            LigacaoFastOLEDB.FastExecNonQuery("Insert Into ObjectosImagens (IdObjecto, Contador, TipoImagem, Data, Memo) Values (?, ?, ?, ?, ?)",
                lngIdObjecto, FuncoesWeb.ProximoNumero("Contador", "ObjectosImagens", 1, "IdObjecto = " + lngIdObjecto), TIPO_NOTAS, dtDataHora, strNota);
        }
    }

    // Row N's actions; rows 1-8 (and 1-9 for the previous day) reach them through their named handlers below.
    protected void btnDiaMenosDia_Click(object sender, ImageClickEventArgs e)
    {
        // Toggles the processing day: a clocking processed on the day in edition moves to the day
        // before, any other goes back to the day in edition; editing 15-03, 15-03 becomes 14-03
        // and 14-03 becomes 15-03. Date and time stay as shown in the row.
        int N = Linha(sender);
        DateTime dtDia = Conversions.ToDate(lblDataProcDiaOriginal.Text);
        DateTime dtProcesso = Conversions.ToDate(FuncoesWeb.FormataStrData(Strings.Left(Caixa("txtDataProcDia", N).Text, 10), "#"));
        gravarRegisto(Empregado, DataHoraLinha(N), dtProcesso == dtDia ? dtDia.AddDays(-1) : dtDia, Conversions.ToDate(FuncoesWeb.FormataStrData(Strings.Left(Caixa("txtDataDia", N).Text, 10), "#")),
            FuncoesWeb.validaHorasMinutos(Caixa("txtHoraDia", N).Text), "", false);
        // Reload so the rows show the new processing day, or drop a clocking that no longer
        // belongs to the day.
        CarregaEdicaoDia(Empregado);
    }

    /// <summary>
    /// Opens row N for change: enables date and time, swaps change and delete for save and discard,
    /// remembers the row in ViewState and fills the notes panel with its note.
    /// </summary>
    protected void btnAlterarRegistoDia_Click(object sender, ImageClickEventArgs e)
    {
        int N = Linha(sender);
        Caixa("txtDataDia", N).Enabled = Caixa("txtHoraDia", N).Enabled = true;
        FindControl("btnGravarDia" + N).Visible = FindControl("btnAnularAlteracaoDia" + N).Visible = true;
        FindControl("btnAlterarRegistoDia" + N).Visible = FindControl("btnEliminarDia" + N).Visible = false;
        ViewState["LinhaNotas"] = N;
        // A note ending in a no-break space marks an attachment; every no-break space is stripped
        // from the shown text, and the marker switches between the download and remove buttons and
        // the upload box.
        string strNota = FuncoesWeb.NotaObjectosImagens_Memo(IdObjecto, DataHoraLinha(N), TIPO_NOTAS);
        txtEditNotasPonto.Text = strNota.Replace("\u00A0", "");
        bool blnAnexo = strNota.EndsWith("\u00A0");
        btnEditNotasBaixarPdf.Visible = btnEditNotasEliminarPdf.Visible = blnAnexo;
        FileUploadEditNotasPonto.Visible = RotuloFileUploadEditNotasPonto.Visible = !blnAnexo;
        pnlEditNotasPonto.Visible = true;
    }

    /// <summary>
    /// Saves row N with the typed date and time and with the notes panel's text as its note.
    /// </summary>
    protected void btnGravarDia_Click(object sender, ImageClickEventArgs e)
    {
        int N = Linha(sender);
        gravarRegisto(Empregado, DataHoraLinha(N), Conversions.ToDate(FuncoesWeb.FormataStrData(Strings.Left(Caixa("txtDataProcDia", N).Text, 10), "#")),
            Conversions.ToDate(FuncoesWeb.FormataStrData(Strings.Left(Caixa("txtDataDia", N).Text, 10), "#")), FuncoesWeb.validaHorasMinutos(Caixa("txtHoraDia", N).Text), txtEditNotasPonto.Text, false);
        // On a refused save the warning is visible and the rows are not reloaded, so the open
        // change survives.
        if (!lblMsg.Visible) CarregaEdicaoDia(Empregado);
    }

    /// <summary>
    /// Cancels row N's clocking; after the reload it no longer appears.
    /// </summary>
    protected void btnEliminarDia_Click(object sender, ImageClickEventArgs e)
    {
        gravarRegisto(Empregado, DataHoraLinha(Linha(sender)), DateTime.MinValue, DateTime.MinValue, "", "", true);
        CarregaEdicaoDia(Empregado);
    }

    /// <summary>
    /// Discards the open change, since reloading rewrites every row from the database.
    /// </summary>
    protected void btnAnularAlteracaoDia_Click(object sender, ImageClickEventArgs e)
    {
        CarregaEdicaoDia(Empregado);
    }

    /// <summary>
    /// One named handler per row, each forwarding to the shared handler that reads the row from the
    /// sender's ID.
    /// </summary>
    protected void btnDiaMenosDia1_Click(object sender, ImageClickEventArgs e) => btnDiaMenosDia_Click(sender, e);
    protected void btnDiaMenosDia2_Click(object sender, ImageClickEventArgs e) => btnDiaMenosDia_Click(sender, e);
    protected void btnDiaMenosDia3_Click(object sender, ImageClickEventArgs e) => btnDiaMenosDia_Click(sender, e);
    protected void btnDiaMenosDia4_Click(object sender, ImageClickEventArgs e) => btnDiaMenosDia_Click(sender, e);
    protected void btnDiaMenosDia5_Click(object sender, ImageClickEventArgs e) => btnDiaMenosDia_Click(sender, e);
    protected void btnDiaMenosDia6_Click(object sender, ImageClickEventArgs e) => btnDiaMenosDia_Click(sender, e);
    protected void btnDiaMenosDia7_Click(object sender, ImageClickEventArgs e) => btnDiaMenosDia_Click(sender, e);
    protected void btnDiaMenosDia8_Click(object sender, ImageClickEventArgs e) => btnDiaMenosDia_Click(sender, e);
    protected void btnDiaMenosDia9_Click(object sender, ImageClickEventArgs e) => btnDiaMenosDia_Click(sender, e);
    protected void btnAlterarRegistoDia1_Click(object sender, ImageClickEventArgs e) => btnAlterarRegistoDia_Click(sender, e);
    protected void btnAlterarRegistoDia2_Click(object sender, ImageClickEventArgs e) => btnAlterarRegistoDia_Click(sender, e);
    protected void btnAlterarRegistoDia3_Click(object sender, ImageClickEventArgs e) => btnAlterarRegistoDia_Click(sender, e);
    protected void btnAlterarRegistoDia4_Click(object sender, ImageClickEventArgs e) => btnAlterarRegistoDia_Click(sender, e);
    protected void btnAlterarRegistoDia5_Click(object sender, ImageClickEventArgs e) => btnAlterarRegistoDia_Click(sender, e);
    protected void btnAlterarRegistoDia6_Click(object sender, ImageClickEventArgs e) => btnAlterarRegistoDia_Click(sender, e);
    protected void btnAlterarRegistoDia7_Click(object sender, ImageClickEventArgs e) => btnAlterarRegistoDia_Click(sender, e);
    protected void btnAlterarRegistoDia8_Click(object sender, ImageClickEventArgs e) => btnAlterarRegistoDia_Click(sender, e);
    protected void btnGravarDia1_Click(object sender, ImageClickEventArgs e) => btnGravarDia_Click(sender, e);
    protected void btnGravarDia2_Click(object sender, ImageClickEventArgs e) => btnGravarDia_Click(sender, e);
    protected void btnGravarDia3_Click(object sender, ImageClickEventArgs e) => btnGravarDia_Click(sender, e);
    protected void btnGravarDia4_Click(object sender, ImageClickEventArgs e) => btnGravarDia_Click(sender, e);
    protected void btnGravarDia5_Click(object sender, ImageClickEventArgs e) => btnGravarDia_Click(sender, e);
    protected void btnGravarDia6_Click(object sender, ImageClickEventArgs e) => btnGravarDia_Click(sender, e);
    protected void btnGravarDia7_Click(object sender, ImageClickEventArgs e) => btnGravarDia_Click(sender, e);
    protected void btnGravarDia8_Click(object sender, ImageClickEventArgs e) => btnGravarDia_Click(sender, e);
    protected void btnEliminarDia1_Click(object sender, ImageClickEventArgs e) => btnEliminarDia_Click(sender, e);
    protected void btnEliminarDia2_Click(object sender, ImageClickEventArgs e) => btnEliminarDia_Click(sender, e);
    protected void btnEliminarDia3_Click(object sender, ImageClickEventArgs e) => btnEliminarDia_Click(sender, e);
    protected void btnEliminarDia4_Click(object sender, ImageClickEventArgs e) => btnEliminarDia_Click(sender, e);
    protected void btnEliminarDia5_Click(object sender, ImageClickEventArgs e) => btnEliminarDia_Click(sender, e);
    protected void btnEliminarDia6_Click(object sender, ImageClickEventArgs e) => btnEliminarDia_Click(sender, e);
    protected void btnEliminarDia7_Click(object sender, ImageClickEventArgs e) => btnEliminarDia_Click(sender, e);
    protected void btnEliminarDia8_Click(object sender, ImageClickEventArgs e) => btnEliminarDia_Click(sender, e);
    protected void btnAnularAlteracaoDia1_Click(object sender, ImageClickEventArgs e) => btnAnularAlteracaoDia_Click(sender, e);
    protected void btnAnularAlteracaoDia2_Click(object sender, ImageClickEventArgs e) => btnAnularAlteracaoDia_Click(sender, e);
    protected void btnAnularAlteracaoDia3_Click(object sender, ImageClickEventArgs e) => btnAnularAlteracaoDia_Click(sender, e);
    protected void btnAnularAlteracaoDia4_Click(object sender, ImageClickEventArgs e) => btnAnularAlteracaoDia_Click(sender, e);
    protected void btnAnularAlteracaoDia5_Click(object sender, ImageClickEventArgs e) => btnAnularAlteracaoDia_Click(sender, e);
    protected void btnAnularAlteracaoDia6_Click(object sender, ImageClickEventArgs e) => btnAnularAlteracaoDia_Click(sender, e);
    protected void btnAnularAlteracaoDia7_Click(object sender, ImageClickEventArgs e) => btnAnularAlteracaoDia_Click(sender, e);
    protected void btnAnularAlteracaoDia8_Click(object sender, ImageClickEventArgs e) => btnAnularAlteracaoDia_Click(sender, e);

    // The notes panel of the clocking whose change was opened (row LinhaNotas).
    protected void btnEditNotasGravarJustificacaoExtras_Click(object sender, ImageClickEventArgs e)
    {
        // Saves only the note text, leaving any attachment as it is.
        GravarNota(DataHoraNotas, txtEditNotasPonto.Text);
    }

    /// <summary>
    /// Saves the note, then an optional file through a copy in the temp folder that is deleted
    /// whether or not the upload succeeded.
    /// </summary>
    protected void lnkEditGravarNotasPonto_Click(object sender, EventArgs e)
    {
        GravarNota(DataHoraNotas, txtEditNotasPonto.Text);
        if (FileUploadEditNotasPonto.HasFile)
        {
            // The file keeps its own name in the temp folder; Path.GetFileName drops any client
            // path.
            string strPasta = Path.GetTempPath(), strFicheiro = Path.GetFileName(FileUploadEditNotasPonto.PostedFile.FileName);
            FileUploadEditNotasPonto.SaveAs(strPasta + strFicheiro);
            if (!FuncoesWeb.UploadObjectosImagens(TIPO_NOTAS, IdObjecto, DataHoraNotas, strPasta + strFicheiro, ""))
            {
                lblMsg.ForeColor = System.Drawing.Color.Blue;
                lblMsg.Text = "Não foi possível anexar o documento.";
                lblMsg.Visible = true;
            }
            FuncoesWeb.ApagarFicheiros(strPasta, strFicheiro);
        }
        // The panel closes even when the attachment failed; the warning stays visible.
        pnlEditNotasPonto.Visible = false;
    }

    protected void btnEditNotasBaixarPdf_Click(object sender, ImageClickEventArgs e)
    {
        // Sends back the attachment stored with the open row's note.
        FuncoesWeb.LerFicheiroObjectosImagens(TIPO_NOTAS, IdObjecto, DataHoraNotas);
    }

    protected void btnEditNotasEliminarPdf_Click(object sender, ImageClickEventArgs e)
    {
        // Removes only the file and its name; the note text in Memo stays.
        LigacaoFastOLEDB.FastExecNonQuery("Update ObjectosImagens Set Imagem = Null, NomeFicheiro = Null Where IdObjecto = ? And TipoImagem = ? And Data = ?", IdObjecto, TIPO_NOTAS, DataHoraNotas);
        btnEditNotasBaixarPdf.Visible = btnEditNotasEliminarPdf.Visible = false;
        FileUploadEditNotasPonto.Visible = RotuloFileUploadEditNotasPonto.Visible = true;
    }
}
