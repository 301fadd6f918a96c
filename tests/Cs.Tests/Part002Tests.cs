/*
 * Tests for the annual hour-bank page and the month day-box page, run through a Browser against a
 * database that is reset for each test. Abrir reseeds the database and can skip the first page
 * load, so a test can add rows before opening the page. Tests then post back controls or grid
 * commands and check two things: the grid cells, read through Linha by employee number, and the
 * rows stored in HorasEmpregado or JustificacaoExtras. Expected cells are picked by column index:
 * month columns start at 5 and a second monthly block starts at 18.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Harness;
using Xunit;

// ControloExtrasAnual.aspx (annual hour bank) and TurnoDataGrelha.aspx (day boxes of a month).
public class Part002Tests
{
    /// <summary>
    /// Read once when the class loads, so every seeded date, edit link and expected year cell in a
    /// run use the same year.
    /// </summary>
    static readonly int Ano = DateTime.Now.Year;
    /// <summary>
    /// Builds the edit-mode URL with the balance exactly as passed, e.g. Edicao(2, "-5:00") ends in
    /// EmpregadoEdicao=2&amp;AnoEdicao=&lt;Ano&gt;&amp;SaldoInicialEdicao=-5:00.
    /// </summary>
    static string Edicao(int empregado, string saldo) => "ControloExtrasAnual.aspx?acc=e&Filtro=&EmpregadoEdicao=" + empregado + "&AnoEdicao=" + Ano + "&SaldoInicialEdicao=" + saldo;

    // Hour bank type 2 (chosen): Ana (2, C1) starts the year at -5:00, has 2:00 of extras in March and a 3:00 compensated
    // absence in May, and 1:00 of extras of type 1 in April; Rui (3, C2) has 1:00 of extras in June and no initial balance.
    // Filters of option 51: 6 fixed (all employees), 7 asks the cost centre.
    static Browser Abrir(string url = "ControloExtrasAnual.aspx")
    {
        // Every test that calls Abrir starts from the same seeded rows.
        Db.Reset();
        Db.Exec("Insert Into Pessoal (NumeroEmpregado, Nome, CentroCusto) Values (2, 'Ana', 'C1'), (3, 'Rui', 'C2')");
        Db.Exec("Insert Into JustificacaoExtras (JustificacaoExtra, Descricao, Filtro, Valor, MesesPeriodicidade) Values (1, 'Normal', 0, 0, 12), (2, 'Banco horas', -1, 0, 12)");
        Db.Exec("Insert Into Faltas (CodigoFalta, Descricao, Compensacao) Values (20, 'Compensação', -1)");
        // Hours sit on the 1899-12-30 base date, so only the time part counts. @p0 to @p4 take the
        // five DateTimes in order, and each fills both DataInicio and Data. The TipoHora 6 row
        // with Sinal -1 is the opening balance of -5:00, dated 2 January, which is the row
        // SaldoInicial reads.
        Db.Exec("Insert Into HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas, JustificacaoExtra, CodigoFalta, Sinal) Values" +
            " (2, 2, @p0, @p0, '1899-12-30 02:00', 2, Null, Null), (2, 2, @p1, @p1, '1899-12-30 01:00', 1, Null, Null), (1, 2, @p2, @p2, '1899-12-30 03:00', Null, 20, Null)," +
            " (6, 2, @p3, @p3, '1899-12-30 05:00', 2, Null, -1), (3, 3, @p4, @p4, '1899-12-30 01:00', 2, Null, Null)",
            new DateTime(Ano, 3, 5, 18, 0, 0), new DateTime(Ano, 4, 6, 18, 0, 0), new DateTime(Ano, 5, 7), new DateTime(Ano, 1, 2), new DateTime(Ano, 6, 8, 18, 0, 0));
        Db.Exec("Insert Into OpcoesCampos (Opcao, Campo, Descricao, Tipo) Values (51, 'CentroCusto', 'Centro custo', 0), (51, 'NumeroEmpregado', 'Número', 1)");
        Db.Exec("Insert Into OpcoesFiltros (Filtro, Opcao, Descricao, FiltroDefault, Web) Values (6, 51, 'Todos', 0, true), (7, 51, 'Por centro', 0, true)");
        // Filter 7 stores '?' as its value, and the page answers it by asking the user for a value
        // (LabelValor1 in the filter test).
        Db.Exec("Insert Into OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Campo, Condicao, Valor) Values (6, 1, 51, 'NumeroEmpregado', 3, '1'), (7, 1, 51, 'CentroCusto', 1, '?')");
        var b = new Browser();
        // A null url leaves the browser without a page, so the test can change the data first and
        // open the page itself.
        if (url != null) b.Get(url);
        return b;
    }

    // A grid row by employee number, its cells without spaces (hours are padded, a negative balance keeps its padding).
    static List<string> Linha(Browser b, string numero) => b.Rows("grdDados").First(r => r.Count > 1 && r[1] == numero).Select(c => c.Replace(" ", "")).ToList();

    /// <summary>
    /// Image buttons post their click coordinates as name.x and name.y, so the click sends these
    /// two fields with the button's name.
    /// </summary>
    static void Clicar(Browser b, string botao) => b.Click(botao, new Dictionary<string, string> { { botao + ".x", "1" }, { botao + ".y", "1" } });

    /// <summary>
    /// Gives "HH:MI sign type", e.g. "07:30 1 2" for a positive 7:30 balance of hour-bank type 2.
    /// </summary>
    static object SaldoInicial(int empregado) => Db.Scalar("Select to_char(Horas, 'HH24:MI') || ' ' || Sinal || ' ' || JustificacaoExtra From HorasEmpregado Where TipoHora = 6 And NumeroEmpregado = @p0 And DataInicio = @p1",
        empregado, new DateTime(Ano, 1, 2));

    [Fact]
    public void Abre_com_o_banco_de_horas_por_empregado_e_ano()
    {
        var b = Abrir();
        Assert.Equal("2", b.FormFields()["cboJustificacaoExtra"]);
        var cabecalho = b.Rows("grdDados")[0];
        Assert.Equal(new[] { "Núm", "Nome", "Ano", "Inicial", "Janeiro" }, cabecalho.Skip(1).Take(5));
        Assert.Equal(new[] { "Total Extras", "Janeiro" }, cabecalho.Skip(17).Take(2));
        var ana = Linha(b, "2");
        // Index 7 is March (5 + 2) and index 22 is May in the second block (18 + 4). The April
        // extra of type 1 appears nowhere. -1:00 is 2:00 of extras less the 3:00 compensated, and
        // -6:00 adds the -5:00 opening balance.
        Assert.Equal(new[] { "Ana", Ano.ToString(), "-5:00", "2:00", "2:00", "3:00", "3:00", "-1:00", "-6:00", "-6:00" },
            new[] { 2, 3, 4, 7, 17, 22, 30, 31, 32, 33 }.Select(i => ana[i]));
        Assert.Equal(34, ana.Count);
        // Employee 3 has no opening balance, so index 4 shows "___". Index 10 is June (5 + 5).
        Assert.Equal(new[] { "___", "1:00", "1:00" }, new[] { 4, 10, 33 }.Select(i => Linha(b, "3")[i]));
        // The row's edit link carries the active filter and the balance as displayed. The trailing
        // quote closes the attribute, so a longer value cannot match.
        Assert.Contains("ControloExtrasAnual.aspx?acc=e&Filtro=6&EmpregadoEdicao=2&AnoEdicao=" + Ano + "&SaldoInicialEdicao=-5:00'", b.Html);
        Assert.Null(b.Text("lblMsg"));
    }

    [Fact]
    public void Coluna_valor_visivel_segundo_as_opcoes_dos_campos()
    {
        var b = Abrir(null);
        Db.Exec("Insert Into OpcoesCampos (Opcao, Campo, Descricao, Ocultar) Values (41, 'Pessoal.CodigoVencimento', 'Vencimento', 0)");
        // With an opening balance of -8:30 the year closes at -8:30 + 2:00 - 3:00 = -9:30, which
        // the Valor column shows as -9,50 hours.
        Db.Exec("Update HorasEmpregado Set Horas = '1899-12-30 08:30' Where TipoHora = 6");
        b.Get("ControloExtrasAnual.aspx");
        Assert.Equal("Valor", b.Rows("grdDados")[0][34]);
        Assert.Equal(35, Linha(b, "2").Count);
        Assert.Equal("-9,50", Linha(b, "2")[34]);
    }

    [Fact]
    public void Ligacao_de_edicao_abre_o_empregado_e_o_ano()
    {
        var b = Abrir(Edicao(2, "-5:00"));
        var campos = b.FormFields();
        Assert.Equal(new[] { "2", "2", Ano.ToString(), "-5:00" }, new[] { "cboNumeroEmpregado", "cboNome", "txtAno", "txtSaldoInicial" }.Select(c => campos[c]));
        // Select$1 is the second grid row, employee 3. Afterwards all three key fields must render
        // disabled, hence the count of 3.
        b.PostBack("grdDados", eventArgument: "Select$1");
        Assert.Equal(new[] { "3", "3", Ano.ToString() }, new[] { "cboNumeroEmpregado", "cboNome", "txtAno" }.Select(c => b.FormFields()[c]));
        Assert.Equal(3, Regex.Matches(b.Html, "<(select|input)[^>]*name=\"(cboNumeroEmpregado|cboNome|txtAno)\"[^>]*(disabled|aspNetDisabled)").Count);
    }

    [Fact]
    public void Pagina_a_grelha()
    {
        var b = Abrir(null);
        Db.Exec("Insert Into Pessoal (NumeroEmpregado, Nome) Select n, 'E' || n From generate_series(10, 20) n");
        Db.Exec("Insert Into HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas, JustificacaoExtra) Select 2, n, @p0, @p0, '1899-12-30 01:00', 2 From generate_series(10, 20) n",
            new DateTime(Ano, 2, 3));
        b.Get("ControloExtrasAnual.aspx");
        b.PostBack("grdDados", eventArgument: "Page$2");
        // 13 employees sort as 2, 3, 10 to 20, so with ten rows per page the first page ends at 17
        // and page 2 holds 18, 19 and 20. Rows with more than 30 cells skip the pager, and Skip(1)
        // drops the header.
        Assert.Equal(new[] { "18", "19", "20" }, b.Rows("grdDados").Where(r => r.Count > 30).Skip(1).Select(r => r[1]));
    }

    [Fact]
    public void Filtro_escolhido_pede_o_valor_e_sair_da_edicao_aplica_o()
    {
        var b = Abrir(null);
        // Filter 8 keeps only last year, so applying it leaves an empty grid and no message.
        Db.Exec("Insert Into OpcoesFiltros (Filtro, Opcao, Descricao, FiltroDefault, Web) Values (8, 51, 'Ano passado', 0, true); Insert Into OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Campo, Condicao, Valor) Values (8, 1, 51, 'Ano', 1, @p0)", (Ano - 1).ToString());
        b.Get(Edicao(2, "-5:00"));
        b.PostBack("txtFiltro", new { txtFiltro = "7" });
        Assert.Equal("Centro custo Igual:", b.Text("LabelValor1"));
        // Leaving edit mode applies the pending filter value C1, which keeps only employee 2, and
        // removes the edit panel.
        b.PostBack("lnkSair", new { txtFiltroValor1 = "C1" });
        Assert.Equal(new[] { "2" }, b.Rows("grdDados").Skip(1).Select(r => r[1]));
        Assert.DoesNotContain("id=\"pnlEdit\"", b.Html);
        b.PostBack("txtFiltro", new { txtFiltro = "8" });
        Assert.Null(b.Text("lblMsg"));
        Assert.Empty(b.Rows("grdDados"));
    }

    [Fact]
    public void Escolher_o_tipo_de_banco_de_horas()
    {
        var b = Abrir();
        b.PostBack("cboJustificacaoExtra", new { cboJustificacaoExtra = "1" });
        // Choosing type 1 moves the Filtro flag (-1) from type 2 to type 1, so the choice is
        // stored in the table.
        Assert.Equal(new object[] { 0, -1 }, new[] { 2, 1 }.Select(j => Db.Scalar("Select Filtro From JustificacaoExtras Where JustificacaoExtra = @p0", j)));
        // Under type 1 the April extra shows at index 8 (5 + 3). The opening balance belongs to
        // type 2, so index 4 shows "___".
        Assert.Equal(new[] { "___", "1:00" }, new[] { 4, 8 }.Select(i => Linha(b, "2")[i]));
    }

    [Fact]
    public void Alterar_o_saldo_inicial_grava_o_ano_do_empregado()
    {
        var b = Abrir(Edicao(2, "-5:00"));
        b.PostBack("txtSaldoInicial", new { txtSaldoInicial = "7:30" });
        // to_char pads the hour to 07, and a positive entry is stored with Sinal 1.
        Assert.Equal("07:30 1 2", SaldoInicial(2));
        Assert.Equal("7:30", Linha(b, "2")[4]);
    }

    [Fact]
    public void Saldo_inicial_novo_insere_o_registo()
    {
        var b = Abrir(Edicao(3, ""));
        b.PostBack("txtSaldoInicial", new { txtSaldoInicial = "-2:15" });
        // A negative entry is stored as its magnitude with Sinal -1.
        Assert.Equal("02:15 -1 2", SaldoInicial(3));
        Assert.Equal("-2:15", Linha(b, "3")[4]);
    }

    [Fact]
    public void Listas_de_numero_e_nome_acompanham_se()
    {
        var b = Abrir(Edicao(2, "-5:00"));
        b.PostBack("cboNome", new { cboNome = "3" });
        Assert.Equal("3", b.FormFields()["cboNumeroEmpregado"]);
        b.PostBack("cboNumeroEmpregado", new { cboNumeroEmpregado = "2" });
        Assert.Equal("2", b.FormFields()["cboNome"]);
    }

    [Fact]
    public void Exporta_csv_excel_e_word()
    {
        var b = Abrir();
        Clicar(b, "btnOpenOffice");
        // The CSV bytes are decoded as code page 1252 so that "Núm" compares correctly. In the CSV
        // header the months are numbered 1 to 12.
        string csv = Encoding.GetEncoding(1252).GetString(b.Body);
        Assert.Contains("Banco Horas.csv", b.Disposition);
        Assert.StartsWith("Núm;Nome;Ano;Inicial;1;2;3;", csv);
        Assert.Contains("\n2;Ana;" + Ano + ";", csv);
        // The page is loaded again before each export click.
        b.Get("ControloExtrasAnual.aspx");
        Clicar(b, "btnExcel");
        Assert.StartsWith("application/vnd.ms-excel", b.ContentType);
        b.Get("ControloExtrasAnual.aspx");
        Clicar(b, "btnWord");
        Assert.StartsWith("application/msword", b.ContentType);
    }

    [Fact]
    public void Responsavel_de_centros_de_custo_ve_so_esses_centros()
    {
        var b = Abrir(null);
        // User 1 loses administrator rights and keeps option 55 with cost centre C2 only, so only
        // employee 3 (C2) remains.
        Db.Exec("Update Utilizadores Set Administrador = 0; Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao) Values (1, 55); Insert Into PessoalCentrosCusto Values (1, 'C2')");
        b.Get("ControloExtrasAnual.aspx");
        Assert.Equal(new[] { "3" }, b.Rows("grdDados").Skip(1).Select(r => r[1]));
    }

    // A day box shown red (weekend or holiday) or black; null when the day is not in the month.
    static string Cor(Browser b, string caixa)
    {
        // Gives the colour of the span that wraps the box, "" for a box without a colour, and null
        // for a box that is absent.
        var m = Regex.Match(b.Html, "<span[^>]*color:(\\w+)[^>]*>\\s*<input id=\"" + caixa + "\"");
        return m.Success ? m.Groups[1].Value : b.Html.Contains("id=\"" + caixa + "\"") ? "" : null;
    }

    [Fact]
    public void TurnoDataGrelha_mostra_os_dias_do_mes_com_fins_de_semana_e_feriados_a_vermelho()
    {
        Db.Reset();
        // The second holiday falls on the 1st of the current month, which the loop over the
        // current month expects in red.
        Db.Exec("Insert Into Feriados (Data, Descricao) Values ('2026-02-17', 'Carnaval'), (@p0, 'Feriado')", new DateTime(Ano, DateTime.Now.Month, 1));
        var b = new Browser();
        b.Get("TurnoDataGrelha.aspx?acc=e&Filtro=3&DataEdicao=15/02/2026");
        // In February 2026 the 7th is a Saturday, the 9th a Monday and the 17th the seeded
        // holiday. 2026 is not a leap year, so there is no 29th.
        Assert.Equal(new[] { "Red", "Black", "Red", "Red", null }, new[] { "ChkDiaIni7", "ChkDiaIni9", "ChkDiaIni17", "ChkDiaFim17", "ChkDiaIni29" }.Select(c => Cor(b, c)));
        b.Get("TurnoDataGrelha.aspx?acc=e&Valor=4 ");
        var hoje = DateTime.Today;
        for (var dia = new DateTime(hoje.Year, hoje.Month, 1); dia.Month == hoje.Month; dia = dia.AddDays(1))
        {
            // Red days are the seeded 1st and every Saturday and Sunday.
            bool vermelho = dia.Day == 1 || dia.DayOfWeek == DayOfWeek.Saturday || dia.DayOfWeek == DayOfWeek.Sunday;
            Assert.Equal(vermelho ? "Red" : "Black", Cor(b, "ChkDiaFim" + dia.Day));
        }
    }
}
