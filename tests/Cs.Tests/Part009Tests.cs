/*
 * Checks the annual absence-totals page: a pivot of absence time per employee or cost centre,
 * absence and month, plus its detail, paging, filter, export and print paths. Abrir reseeds two
 * employees and their absences in the current year. Abrir also sets whether option 67 hides the
 * employee or absence field, and these flags decide how rows are grouped. Tests that change the
 * user or preferences pass a null url, which makes Abrir skip the first request, so the page is
 * only read after the Db changes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Harness;
using Xunit;

// TotalFaltasAnual.aspx: annual absence totals per employee (or cost centre), absence and month.
public class Part009Tests
{
    /// <summary>
    /// The absence dates are built in the year the tests run, so the seed stays inside the year the
    /// page shows whenever the suite runs.
    /// </summary>
    static readonly int Ano = DateTime.Now.Year;

    // Ana (2, C1): two 2-hour absences of code 10 (hours) and a day of code 11 (days) in March; Rui (3, C2): one of code 10 in May.
    static Browser Abrir(string url = "TotalFaltasAnual.aspx", int ocultarEmpregado = 0, int ocultarFaltas = 0)
    {
        Db.Reset();
        Db.Exec("Insert Into Pessoal (NumeroEmpregado, Nome, CentroCusto) Values (2, 'Ana', 'C1'), (3, 'Rui', 'C2')");
        // UnidadeTempo '0' makes code 10 total as hours (2:00 + 2:00 shows as 4:00), and '1' makes
        // code 11 count days (one day shows as 1).
        Db.Exec("Insert Into Faltas (CodigoFalta, Descricao, UnidadeTempo) Values (10, 'Doença', '0'), (11, 'Férias', '1')");
        Db.Exec("Insert Into HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas, CodigoFalta) Values" +
            " (1, 2, @p0, @p0, '1899-12-30 02:00', 10), (1, 2, @p1, @p1, '1899-12-30 02:00', 10), (1, 2, @p2, @p2, '1899-12-30 08:00', 11), (1, 3, @p3, @p3, '1899-12-30 01:30', 10)",
            new DateTime(Ano, 3, 2), new DateTime(Ano, 3, 3), new DateTime(Ano, 3, 4), new DateTime(Ano, 5, 6));
        // An Ocultar value of -1 hides that field from the pivot: a hidden employee groups by cost
        // centre, and a hidden absence sums all absences of the employee.
        Db.Exec("Insert Into OpcoesCampos (Opcao, Campo, Descricao, Ocultar) Values (67, 'HorasEmpregado.NumeroEmpregado', 'Empregado', @p0), (67, 'HorasEmpregado.CodigoFalta', 'Falta', @p1)",
            ocultarEmpregado, ocultarFaltas);
        var b = new Browser();
        if (url != null) b.Get(url);
        return b;
    }

    static void Clicar(Browser b, string botao) => b.Click(botao, new Dictionary<string, string> { { botao + ".x", "1" }, { botao + ".y", "1" } });

    /// <summary>
    /// Returns the first row whose first cell matches and throws if there is none. The Count check
    /// skips rows that hold no cells.
    /// </summary>
    static List<string> Linha(Browser b, string id, string primeira) => b.Rows(id).First(r => r.Count > 0 && r[0] == primeira);

    [Fact]
    public void Abre_pivot_por_empregado_falta_e_mes_com_ligacoes()
    {
        var b = Abrir();
        Assert.Equal(200, b.Status);
        // Months start at column 4, so March is index 6 and May index 8.
        Assert.Equal(new[] { "Número", "Nome", "Centro Custo", "Falta", "Janeiro", "Fevereiro", "Março" }, b.Rows("grdDados")[0].Take(7));
        var ana = b.Rows("grdDados").Where(r => r[0] == "2").ToList();
        Assert.Equal(new[] { "Doença", "4:00" }, new[] { ana[0][3], ana[0][6] });
        Assert.Equal(new[] { "Férias", "1" }, new[] { ana[1][3], ana[1][6] });
        Assert.Equal("1:30", Linha(b, "grdDados", "3")[8]);
        // Each month total links to its detail for that employee and month.
        Assert.Contains("TotalFaltasAnual.aspx?acc=e&NumeroEmpregadoEdicao=2&MesEdicao=3'", b.Html);
    }

    [Fact]
    public void Abre_sem_a_opcao_54_e_recusado()
    {
        var b = Abrir(null);
        // User 1 loses the administrator flag and keeps only option 66, so the page answers 403.
        Db.Exec("Update Utilizadores Set Administrador = 0; Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao) Values (1, 66)");
        b.Get("TotalFaltasAnual.aspx");
        Assert.Equal(403, b.Status);
    }

    [Fact]
    public void Abre_com_empregado_oculto_agrupa_por_centro_de_custo()
    {
        var b = Abrir(ocultarEmpregado: -1);
        // With the employee hidden, the first cell is the cost centre and the March hours land at
        // index 4.
        Assert.Equal(new[] { "C1", "Doença", "", "", "4:00" }, Linha(b, "grdDados", "C1").Take(5));
        Assert.Contains("acc=e&CentroCustoEdicao=C1&MesEdicao=3'", b.Html);
    }

    [Fact]
    public void Abre_com_faltas_ocultas_soma_as_faltas_do_empregado()
    {
        var b = Abrir(ocultarFaltas: -1);
        // The r[5] check picks the row with March hours. Both absence codes are summed into it and
        // the absence column stays empty.
        Assert.Equal(new[] { "2", "Ana", "C1", "", "", "4:00" }, b.Rows("grdDados").First(r => r[0] == "2" && r[5] != "").Take(6));
    }

    [Fact]
    public void Pessoal_ve_so_as_suas_faltas()
    {
        var b = Abrir(null);
        // User 1 becomes employee 3 with the Pessoal flag on option 54. That user sees only their
        // own rows, even when asking for employee 2's detail.
        Db.Exec("Update Utilizadores Set Administrador = 0, NumeroEmpregado = 3; Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao, Pessoal) Values (3, 54, -1), (3, 66, 0)");
        b.Get("TotalFaltasAnual.aspx");
        Assert.Equal(new[] { "3" }, b.Rows("grdDados").Skip(1).Select(r => r[0]).Distinct());
        b.Get("TotalFaltasAnual.aspx?acc=e&NumeroEmpregadoEdicao=2&MesEdicao=3");
        Assert.DoesNotContain(b.Rows("grdDados").Concat(b.Rows("grdFaltas")), r => r.Contains("Ana") || r.Contains("2"));
    }

    [Fact]
    public void Responsavel_de_centros_de_custo_ve_so_esses_centros()
    {
        var b = Abrir(null);
        // User 1 answers for cost centre C2 alone, so only employee 3 (C2) is listed, and employee
        // 2's detail stays empty.
        Db.Exec("Update Utilizadores Set Administrador = 0; Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao) Values (1, 54), (1, 66); Insert Into PessoalCentrosCusto Values (1, 'C2')");
        b.Get("TotalFaltasAnual.aspx");
        Assert.Equal(new[] { "3" }, b.Rows("grdDados").Skip(1).Select(r => r[0]).Distinct());
        b.Get("TotalFaltasAnual.aspx?acc=e&NumeroEmpregadoEdicao=2&MesEdicao=3");
        Assert.DoesNotContain(b.Rows("grdDados").Concat(b.Rows("grdFaltas")), r => r.Contains("Ana") || r.Contains("2"));
    }

    [Fact]
    public void Preferencias_guardadas_sao_repostas_e_paginam()
    {
        var b = Abrir(null);
        // Saved preferences of user 1: one line per page, Visualizacao 1 (occurrence counts) and
        // Grelha 2. The page must apply them on load.
        Db.Exec("Insert Into OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, LinhasPagina, Visualizacao, PaginacaoPosicao, PaginacaoTipo, Grelha) Values (0, 1, 1, 1, 0, 1, 2)");
        b.Get("TotalFaltasAnual.aspx");
        Assert.Equal("1", b.FormFields()["txtLinhasPagina"]);
        // In count mode the two code-10 absences in March show as 2.
        Assert.Equal("2", Linha(b, "grdDados", "2")[6]);
        b.PostBack("grdDados", eventArgument: "Page$2");
        // At one line per page, employee 2's second absence, code 11, is on page 2.
        Assert.Equal("Férias", Linha(b, "grdDados", "2")[3]);
        Db.Exec("Insert Into HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas, CodigoFalta) Values (1, 3, @p0, @p0, '1899-12-30 08:00', 11)", new DateTime(Ano, 5, 7));
        // A second absence of employee 3 makes the May detail need a second page as well.
        b.Get("TotalFaltasAnual.aspx?acc=e&NumeroEmpregadoEdicao=3&MesEdicao=5");
        b.PostBack("grdDados", eventArgument: "Page$2");
        Assert.Equal("Férias", Linha(b, "grdDados", "3")[3]);
    }

    [Fact]
    public void Mudar_a_consulta_para_ocorrencias_conta_e_guarda()
    {
        var b = Abrir(null);
        Db.Exec("Insert Into OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, LinhasPagina) Values (0, 1, 20)");
        b.Get("TotalFaltasAnual.aspx");
        // Switching to occurrence counts turns the two 2-hour absences into 2 and saves
        // Visualizacao = 1.
        b.PostBack("cboTipoConsulta", new { cboTipoConsulta = "1", cboGrelha = "1" });
        Assert.Equal("2", Linha(b, "grdDados", "2")[6]);
        // The twelve months run from index 4 to 15.
        Assert.Equal(new[] { "Falta", "Janeiro", "Dezembro" }, new[] { 3, 4, 15 }.Select(i => b.Rows("grdDados")[0][i]));
        Assert.Equal(1, Db.Scalar("Select Visualizacao From OpcoesFiltrosLinhasValores Where Filtro = 0 And NumeroEmpregado = 1"));
    }

    [Fact]
    public void Detalhe_do_empregado_e_mes_lista_as_faltas()
    {
        var b = Abrir("TotalFaltasAnual.aspx?acc=e&NumeroEmpregadoEdicao=2&MesEdicao=3");
        Assert.Equal(new[] { "2" }, b.Rows("grdDados").Skip(1).Select(r => r[0]).Distinct());
        // The detail lists one row per absence: date, description and hours in columns 2 to 4.
        Assert.Equal(new[] { "02-03-" + Ano + " Doença 02:00", "03-03-" + Ano + " Doença 02:00", "04-03-" + Ano + " Férias 08:00" },
            b.Rows("grdFaltas").Skip(1).Select(r => r[2] + " " + r[3] + " " + r[4]));
    }

    [Fact]
    public void Detalhe_do_centro_de_custo_e_mes_lista_as_faltas()
    {
        var b = Abrir("TotalFaltasAnual.aspx?acc=e&CentroCustoEdicao=C2&MesEdicao=5", ocultarEmpregado: -1);
        Assert.Equal(new[] { "3 Rui" }, b.Rows("grdFaltas").Skip(1).Select(r => r[0] + " " + r[1]));
    }

    [Fact]
    public void Filtro_guardado_pede_o_valor_e_filtra_a_grelha()
    {
        var b = Abrir(null);
        // Filter 6 has the value '?', so the page must ask for it. The label joins the field
        // description with condition 1, shown as "Igual".
        Db.Exec("Insert Into OpcoesCampos (Opcao, Campo, Descricao, Tipo) Values (67, 'CentroCusto', 'Centro custo', 0);" +
            " Insert Into OpcoesFiltros (Filtro, Opcao, Descricao, FiltroDefault, Web) Values (5, 67, 'Todos', 0, true), (6, 67, 'Por centro', 0, true);" +
            " Insert Into OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Campo, Condicao, Valor) Values (5, 1, 67, 'NumeroEmpregado', 3, '1'), (6, 1, 67, 'CentroCusto', 1, '?')");
        b.Get("TotalFaltasAnual.aspx");
        b.PostBack("txtFiltro", new { txtFiltro = "6" });
        Assert.Equal("Centro custo Igual:", b.Text("LabelValor1"));
        // Posting C2 as the value leaves only employee 3 in the grid.
        b.PostBack("txtFiltroValor1", new { txtFiltroValor1 = "C2" });
        Assert.Equal(new[] { "3" }, b.Rows("grdDados").Skip(1).Select(r => r[0]).Distinct());
    }

    [Fact]
    public void Exporta_csv_excel_e_word()
    {
        var b = Abrir();
        Clicar(b, "btnOpenOffice");
        // The csv export is read as Windows-1252 and separated by semicolons.
        string csv = Encoding.GetEncoding(1252).GetString(b.Body);
        Assert.Contains(".csv", b.Disposition);
        Assert.StartsWith("Número;Nome;Centro Custo;Falta;Janeiro;Fevereiro;Março;", csv);
        // Hours are exported as minutes: the 4:00 of March becomes 240, after two empty months.
        Assert.Contains("2;Ana;C1;Doença;;;240;", csv);
        // The export replaced the page in the session, so the page is loaded again before the next
        // button.
        b.Get("TotalFaltasAnual.aspx");
        Clicar(b, "btnExcel");
        Assert.StartsWith("application/vnd.ms-excel", b.ContentType);
        b.Get("TotalFaltasAnual.aspx");
        Clicar(b, "btnWord");
        Assert.StartsWith("application/msword", b.ContentType);
    }

    [Fact]
    public void Imprimir_abre_o_relatorio_com_as_linhas()
    {
        var b = Abrir();
        Clicar(b, "btnImprimir");
        // Printing ends on the report page, reached after any redirects that Send follows.
        Assert.Contains("relatorios/rptObras.aspx", b.Url);
        Assert.Equal("Total Anual Faltas / Ausências", b.Text("lblTitulo"));
        Assert.Contains(b.Rows("grdDados"), r => r.Contains("Ana") && r.Contains("240"));
    }

    [Fact]
    public void Opcoes_de_campos_ocultam_o_empregado()
    {
        var b = Abrir();
        Clicar(b, "btnOpcoesCampos");
        // Checking the employee field in the field options stores Ocultar = -1, and the grid
        // regroups by cost centre.
        b.PostBack("chkOpcoesCampos$1", new Dictionary<string, string> { { "chkOpcoesCampos$1", "HorasEmpregado.NumeroEmpregado" } });
        Assert.Equal(-1, Db.Scalar("Select Ocultar From OpcoesCampos Where Campo = 'HorasEmpregado.NumeroEmpregado'"));
        Assert.NotNull(Linha(b, "grdDados", "C1"));
    }
}
