/*
 * Checks the page that edits one employee's clockings for a processing day. Every test rebuilds
 * the data through Abrir, which also opens the page as the default user. The test then acts
 * through image-button clicks or postbacks and checks two things: the fields and grids the page
 * renders, and the rows it leaves in Ponto, sisEventos, ObjectosImagens and
 * OpcoesFiltrosLinhasValores. Row numbers in button and field names (btnDiaMaisDia4, txtHoraDia2)
 * count the day's clockings from 1 in time order, so the seeded times fix which clocking each test
 * touches.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Harness;
using Xunit;

// pontopessoal.aspx: one employee's clockings of a processing day.
public class Part008Tests
{
    /// <summary>
    /// Opens employee 2 on 5 March 2026; the date is written day-month-year.
    /// </summary>
    const string Dia = "pontopessoal.aspx?acc=e&EmpregadoEdicao=2&DataEdicao=05-03-2026";

    // Ana (2): processed days 4, 5 and 6 March 2026; on the 5th clockings at 08:00, 12:00, 13:00, 17:00 (8 hours worked),
    // on the 6th an absence. Extra clockings of the 5th from 18:00 on every 5 minutes when asked.
    static Browser Abrir(int extras = 0, bool administrador = true)
    {
        // Empties every table first, so each test starts from the same data and no state carries
        // over between tests.
        Db.Reset();
        Db.Exec("Insert Into Pessoal (NumeroEmpregado, Nome) Values (2, 'Ana'); Insert Into Faltas (CodigoFalta, Descricao) Values (10, 'Doença')");
        Db.Exec("Insert Into DiasProcEmpregado (NumeroEmpregado, Inicio) Values (2, '2026-03-04'), (2, '2026-03-05'), (2, '2026-03-06')");
        Db.Exec("Insert Into Ponto (NumeroEmpregado, Data, DataHora) Values (2, '2026-03-05', '2026-03-05 08:00'), (2, '2026-03-05', '2026-03-05 12:00')," +
            " (2, '2026-03-05', '2026-03-05 13:00'), (2, '2026-03-05', '2026-03-05 17:00')");
        // generate_series(1, @p0) counts n from 1, so the first extra clocking is 18:05; with
        // extras = 8 the last is 18:40. With the default 0 the series is empty and no extra rows
        // are inserted.
        Db.Exec("Insert Into Ponto (NumeroEmpregado, Data, DataHora) Select 2, '2026-03-05', timestamp '2026-03-05 18:00' + n * interval '5 minutes' From generate_series(1, @p0) n", extras);
        // Hours are stored as a time of day on 30 December 1899. The type 0 row carries the 8
        // hours worked on the 5th, and the type 1 row carries absence 10 on the 6th.
        Db.Exec("Insert Into HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas, CodigoFalta) Values (0, 2, '2026-03-05', '2026-03-05', '1899-12-30 08:00', Null)," +
            " (1, 2, '2026-03-06', '2026-03-06', '1899-12-30 08:00', 10)");
        // Preferences of user 1 under filter 0: DiasPonto 0 and totals off. The totals tests read
        // and change this row.
        Db.Exec("Insert Into OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, DiasPonto, VisualizarTotais) Values (0, 1, 0, 0)");
        // Removes the administrator flag from every user and gives user 1 option 52 with Apagar 0,
        // so the page must hide delete buttons.
        if (!administrador) Db.Exec("Update Utilizadores Set Administrador = 0; Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao, Apagar) Values (1, 52, 0)");
        var b = new Browser();
        b.Get(Dia);
        return b;
    }

    static void Clicar(Browser b, string botao, object campos = null)
    {
        // An image button submits its click position as name.x and name.y; sending both makes the
        // server treat the button as clicked.
        var f = new Dictionary<string, string> { { botao + ".x", "1" }, { botao + ".y", "1" } };
        // Copies each property of the anonymous object by its exact name. Unlike Browser.Merge, no
        // "__" to "$" replacement is done here.
        if (campos != null) foreach (var p in campos.GetType().GetProperties()) f[p.Name] = Convert.ToString(p.GetValue(campos));
        b.Click(botao, f);
    }

    /// <summary>
    /// Null when the page renders no such field. For a checkbox, null also means it is unchecked.
    /// </summary>
    static string Campo(Browser b, string nome) => b.FormFields().TryGetValue(nome, out var v) ? v : null;

    // The employee's clockings not cancelled, as "processing day / clocking" (dd HH:mm).
    static string Registos() => (string)Db.Scalar("Select string_agg(to_char(Data, 'DD') || '/' || to_char(DataHora, 'DD HH24:MI'), ', ' Order By DataHora) From Ponto Where coalesce(Anulado, 0) <> -1");

    // The reprocessing queued: option, event, employees and processing days.
    static object Evento() => Db.Scalar("Select string_agg(Opcao || ' ' || TipoEvento || ' ' || EmpregadoInicial || '-' || EmpregadoFinal || ' ' || to_char(DataInicio, 'DD') || '-' || to_char(DataFim, 'DD'), ', ') From sisEventos");

    [Fact]
    public void Abre_com_as_marcacoes_do_dia_e_a_lista_dos_dias()
    {
        var b = Abrir();
        Assert.Equal("2", Campo(b, "cboNumeroEmpregadoDia"));
        // Four clockings fill rows 1 to 4; the null for row 5 shows no empty fifth field is
        // rendered.
        Assert.Equal(new[] { "08:00", "12:00", "13:00", "17:00", null }, Enumerable.Range(1, 5).Select(n => Campo(b, "txtHoraDia" + n)));
        Assert.Equal("05-03-2026", Campo(b, "txtDataProcDia1"));
        // One data row: the date, the four times, four empty cells, the 8:00 worked at index 9 and
        // an empty absence cell at index 10.
        Assert.Equal(new[] { "05-03-2026", "08:00", "12:00", "13:00", "17:00", "", "", "", "", "08:00", "" }, b.Rows("grdDados").Skip(1).Single());
    }

    [Fact]
    public void Mover_para_o_dia_seguinte_e_anterior_e_voltar()
    {
        var b = Abrir();
        Clicar(b, "btnDiaMaisDia4");
        // The 17:00 clocking keeps its time but now belongs to processing day 6. The queued
        // reprocessing then spans days 5 to 6 for employee 2 only.
        Assert.Equal("05/05 08:00, 05/05 12:00, 05/05 13:00, 06/05 17:00", Registos());
        Assert.Equal("33 12 2-2 05-06", Evento());
        Assert.Equal("06-03-2026", Campo(b, "txtDataProcDia4"));
        Clicar(b, "btnDiaMenosDia1");
        Clicar(b, "btnDiaMaisDia4");
        // After the first clocking is moved back and row 4 is clicked again, clocking 1 belongs to
        // day 4 and all the others to day 5.
        Assert.Equal("04/05 08:00, 05/05 12:00, 05/05 13:00, 05/05 17:00", Registos());
    }

    [Fact]
    public void Linhas_9_a_12_movem_e_eliminam()
    {
        // Eight extras give twelve clockings: rows 5 to 12 are 18:05 to 18:40 in 5-minute steps.
        var b = Abrir(extras: 8);
        Clicar(b, "btnDiaMaisDia12");
        Assert.Equal("06", Db.Scalar("Select to_char(Data, 'DD') From Ponto Where DataHora = '2026-03-05 18:40'"));
        Clicar(b, "btnEliminarDia10");
        // Row 10 is the sixth extra, 18:30. Eliminating a clocking marks it Anulado = -1 rather
        // than deleting the row.
        Assert.Equal(-1, Db.Scalar("Select Anulado From Ponto Where DataHora = '2026-03-05 18:30'"));
        // With one clocking cancelled, at most eleven remain listed, so no twelfth field is
        // rendered.
        Assert.Null(Campo(b, "txtHoraDia12"));
    }

    [Fact]
    public void Alterar_e_gravar_uma_marcacao()
    {
        var b = Abrir();
        Clicar(b, "btnAlterarRegistoDia2");
        // Altering a row enables its time field, which is disabled otherwise, and shows the notes
        // panel.
        Assert.DoesNotMatch("<input[^>]*name=\"txtHoraDia2\"[^>]*disabled", b.Html);
        Assert.Contains("id=\"pnlEditNotasPonto\"", b.Html);
        Clicar(b, "btnGravarDia2", new { txtHoraDia2 = "12:30" });
        Assert.Equal("05/05 08:00, 05/05 12:30, 05/05 13:00, 05/05 17:00", Registos());
        Assert.Equal("12:30", Campo(b, "txtHoraDia2"));
    }

    [Fact]
    public void Gravar_hora_invalida_avisa_e_nao_grava()
    {
        var b = Abrir();
        Clicar(b, "btnAlterarRegistoDia2");
        // 25:00 is out of range: a warning is shown and Ponto keeps 12:00.
        Clicar(b, "btnGravarDia2", new { txtHoraDia2 = "25:00" });
        Assert.Equal("Aviso: Hora inválida.", b.Text("lblMsg"));
        Assert.Equal("05/05 08:00, 05/05 12:00, 05/05 13:00, 05/05 17:00", Registos());
    }

    [Fact]
    public void Anular_a_alteracao_repoe_a_marcacao()
    {
        var b = Abrir();
        Clicar(b, "btnAlterarRegistoDia2");
        // The typed 12:45 is discarded. The field returns to the stored time and is disabled
        // again.
        Clicar(b, "btnAnularAlteracaoDia2", new { txtHoraDia2 = "12:45" });
        Assert.Equal("12:00", Campo(b, "txtHoraDia2"));
        Assert.Matches("<input[^>]*name=\"txtHoraDia2\"[^>]*disabled", b.Html);
        Assert.Equal("05/05 08:00, 05/05 12:00, 05/05 13:00, 05/05 17:00", Registos());
    }

    [Fact]
    public void Eliminar_anula_a_marcacao()
    {
        var b = Abrir();
        Clicar(b, "btnEliminarDia3");
        Assert.Equal("05/05 08:00, 05/05 12:00, 05/05 17:00", Registos());
        // Removing a clocking queues reprocessing of day 5 alone.
        Assert.Equal("33 12 2-2 05-05", Evento());
        // The remaining clockings move up one row, so row 3 now holds 17:00 and row 4 is gone.
        Assert.Equal(new[] { "08:00", "12:00", "17:00", null }, Enumerable.Range(1, 4).Select(n => Campo(b, "txtHoraDia" + n)));
    }

    [Fact]
    public void Sem_direito_a_apagar_nao_ha_eliminar()
    {
        var b = Abrir(administrador: false);
        Assert.Contains("name=\"btnAlterarRegistoDia1\"", b.Html);
        Assert.DoesNotContain("name=\"btnEliminarDia1\"", b.Html);
    }

    [Fact]
    public void Notas_gravam_anexam_baixam_e_eliminam_o_documento()
    {
        var b = Abrir();
        // The note and attachment of the 08:00 clocking: its Memo, then the file name or "-" when
        // no file is stored.
        const string Anexo = "Select Memo || ' ' || coalesce(NomeFicheiro, '-') From ObjectosImagens Where TipoImagem = 42 And Data = '2026-03-05 08:00'";
        Clicar(b, "btnAlterarRegistoDia1");
        Clicar(b, "btnEditNotasGravarJustificacaoExtras", new { txtEditNotasPonto = "Esqueceu o cartão" });
        Assert.Equal("Esqueceu o cartão -", Db.Scalar(Anexo));
        byte[] pdf = { 0x25, 0x50, 0x44, 0x46, 0x2d, 0x31 };
        // The upload is a LinkButton postback, so __EVENTTARGET is set and the form goes out as
        // multipart with the file part.
        b.Click("lnkEditGravarNotasPonto", new Dictionary<string, string> { { "__EVENTTARGET", "lnkEditGravarNotasPonto" } }, "FileUploadEditNotasPonto", "cartao.pdf", pdf);
        Assert.Equal("Esqueceu o cartão cartao.pdf", Db.Scalar(Anexo));
        // Reloading proves the note is read back from the database and not just kept in the posted
        // form.
        b.Get(Dia);
        Clicar(b, "btnAlterarRegistoDia1");
        Assert.Equal("Esqueceu o cartão", Campo(b, "txtEditNotasPonto"));
        Clicar(b, "btnEditNotasBaixarPdf");
        // The download must return exactly the bytes uploaded.
        Assert.Equal(pdf, b.Body);
        b.Get(Dia);
        Clicar(b, "btnAlterarRegistoDia1");
        Clicar(b, "btnEditNotasEliminarPdf");
        // Deleting the document clears the file name but keeps the note.
        Assert.Equal("Esqueceu o cartão -", Db.Scalar(Anexo));
    }

    [Fact]
    public void Totais_e_dias_guardados_por_utilizador()
    {
        var b = Abrir();
        b.PostBack("cboDiasPonto", new { cboDiasPonto = "2" });
        // With DiasPonto 2 the grid lists all three processing days. Index 10 holds the absence
        // description, shown for the 6th only.
        Assert.Equal(new[] { "04-03-2026", "05-03-2026", "06-03-2026 Doença" }, b.Rows("grdDados").Skip(1).Select(r => (r[0] + " " + r[10]).Trim()));
        b.PostBack("ChkVisualizarTotais", new { ChkVisualizarTotais = "on" });
        // The last row is the total: "Total" in the first cell and the 8:00 worked in column 9.
        Assert.Equal(new[] { "Total", "8:00" }, new[] { 0, 9 }.Select(i => b.Rows("grdDados").Last()[i]));
        // Both choices are saved on user 1's preference row, with the checked box stored as -1.
        Assert.Equal("2 -1", Db.Scalar("Select DiasPonto || ' ' || VisualizarTotais From OpcoesFiltrosLinhasValores Where Filtro = 0 And NumeroEmpregado = 1"));
        b.Get(Dia);
        // A fresh GET restores both choices from that row.
        Assert.Equal(new[] { "2", "on" }, new[] { Campo(b, "cboDiasPonto"), Campo(b, "ChkVisualizarTotais") });
    }

    [Fact]
    public void Totais_so_com_ponto_e_faltas_ou_todos_os_dias()
    {
        var b = Abrir();
        b.PostBack("ChkVisualizarTotais", new { ChkVisualizarTotais = "on" });
        // With the seeded DiasPonto 0, totals are refused with a message and the box stays
        // unchecked.
        Assert.StartsWith("Para activar opção totais", b.Text("lblMsg"));
        Assert.Null(Campo(b, "ChkVisualizarTotais"));
    }
}
