''' <summary>
''' Drives the Condominios annual report page over HTTP and checks both the rendered grids and the
''' database rows behind them. Every test begins with a database reset, either through Abrir or
''' directly. Abrir seeds one year of movements, opens the page and can run the report. Clicar,
''' Linha and Valor then post image buttons, turn a grid row into its postback index and read single
''' amounts back. The expected euro strings are traced from the seeded amounts, so changing a seed
''' value shifts assertions in several tests.
''' </summary>
Public Class Part004RelatorioAnualTests

    Const Pagina As String = "Condominios/RelatorioAnual.aspx"

    ''' <summary>Filter 1 asks the year; in 2024: income Quotas 1200 and expense Limpeza 300 of the annual report (type 11),
    ''' forecasts (type 10) Quotas 1500 and Limpeza 350, a payment of 600 (rubric P) and a term deposit of 5000 (rubric C).
    ''' Opens the page and, with ano, runs the report for that year.</summary>
    Private Shared Function Abrir(Optional ano As String = "2024", Optional extra As String = "") As Browser
        ' Resetting first keeps the seeded keys (Entrada 1 to 5, Saida 1 and 2, Filtro 1) clear of
        ' rows left by another test.
        Db.Reset()
        ' The extra SQL is appended to the same batch after the seed, so it can update seeded rows
        ' or add rows with the next free keys. Worked totals: report Quotas 1280 is entry 1 (type
        ' 11, 1200) plus entry 5 (type 0, 80). Forecast Quotas 1500 is entry 2 (type 10). Payments
        ' 600 is entry 3 on rubric P, and the term deposit 5000 is entry 4 on rubric C.
        Db.Exec("Insert Into Moedas (Moeda, Descricao, Simbolo, MoedaDefault) Values ('EUR', 'Euro', '€', -1);
            Insert Into OpcoesCampos (Opcao, Campo, Descricao, Tipo) Values (120, 'Ano', 'Ano', 1), (120, 'Nome', 'Nome', 0);
            Insert Into OpcoesFiltros (Filtro, Opcao, Descricao, Web) Values (1, 120, 'Ano', true);
            Insert Into OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Campo, Condicao, Valor) Values (1, 1, 120, 'Ano', 1, '?');
            Insert Into MesesAberturaFecho (Ano, Mes, Situacao, DataInicio, DataFim) Values (2024, 1, 1, '2024-01-01', '2024-12-31');
            Insert Into MeiosMateriais (CodigoMaterial, Descricao, CodigoTipo, ImprimirEtiquetas) Values ('Q', 'Quotas', 1, 1), ('L', 'Limpeza', 1, 2), ('P', 'Prestações', 9, 3), ('C', 'Conta a prazo', 10, 4);
            Insert Into MeiosMateriaisEntradas (Entrada, Armazem, TipoEntrada, Data) Values (1, '1', 11, '2024-03-05'), (2, '1', 10, '2024-02-01'), (3, '1', 10, '2024-01-10'), (4, '1', 10, '2024-04-01'), (5, '1', 0, '2024-01-02');
            Insert Into MeiosMateriaisEntradasLinhas (Entrada, Armazem, Contador, CodigoMaterial, Data, Preco) Values (1, '1', 1, 'Q', '2024-03-05', 1200), (2, '1', 1, 'Q', '2024-02-01', 1500), (3, '1', 1, 'P', '2024-01-10', 600), (4, '1', 1, 'C', '2024-04-01', 5000), (5, '1', 1, 'Q', '2024-01-02', 80);
            Insert Into MeiosMateriaisSaidas (Saida, Armazem, TipoSaida, Data) Values (1, '1', 11, '2024-06-01'), (2, '1', 10, '2024-06-01');
            Insert Into MeiosMateriaisSaidasLinhas (Saida, Armazem, CodigoMaterial, Data, Preco) Values (1, '1', 'L', '2024-06-01', 300), (2, '1', 'L', '2024-06-01', 350);" & extra)
        Dim b As New Browser()
        b.Get(Pagina)
        ' An empty ano skips the search and leaves the page as first rendered;
        ' Abrir_PromptDoAnoSimboloEPrimeiroRelatorio relies on that to see the report drawn from
        ' the saved filter value alone.
        If ano <> "" Then Clicar(b, "Pesquisar3", "txtFiltroValor1", ano)
        Return b
    End Function

    ''' <summary>Clicks an image button, with changed fields as name/value pairs.</summary>
    Private Shared Sub Clicar(b As Browser, botao As String, ParamArray campos() As String)
        ' Image buttons post their click coordinates as name.x and name.y. A campos pair with the
        ' same key would overwrite them, because campos is written afterwards.
        Dim f As New Dictionary(Of String, String) From {{botao & ".x", "1"}, {botao & ".y", "1"}}
        ' Pairs are read two at a time, so an odd-length list throws on the missing value instead
        ' of ignoring it; a repeated name keeps its last value.
        For i = 0 To campos.Length - 1 Step 2 : f(campos(i)) = campos(i + 1) : Next
        b.Click(botao, f)
        ' Each click through here must answer 200, so a server error fails the test at the click
        ' rather than at a later assertion.
        Assert.Equal(200, b.Status)
    End Sub

    Private Shared Function Valor(sql As String) As Decimal
        ' A null scalar (no matching row) reads as 0, so a missing row and a zero amount look the
        ' same to the assertion.
        Return CDec(If(Db.Scalar(sql), 0D))
    End Function

    Private Shared Function Linha(b As Browser, grelha As String, texto As String) As Integer
        ' Rows holds the header at index 0, so subtracting one gives the index that a Select$ or
        ' Delete$ postback expects. If no row contains the text, FindIndex gives -1 and the result
        ' is -2.
        Return b.Rows(grelha).FindIndex(Function(r) r.Contains(texto)) - 1
    End Function

    <Fact>
    Sub Abrir_PromptDoAnoSimboloEPrimeiroRelatorio()
        Dim b = Abrir("", "Insert Into OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, Contador, Campo, Valor) Values (1, 1, 1, 'Ano', '2024');")
        Assert.Equal(200, b.Status)
        Assert.Equal("Ano Igual:", b.Text("LabelValor1"))
        Assert.Equal("2024", b.FormFields()("txtFiltroValor1"))
        ' 1280,00 € is the 1200 type-11 entry plus the 80 type-0 entry, written with a comma
        ' decimal and the symbol of the default currency seeded in Moedas.
        Assert.Contains({"", "Quotas", "", "", "1280,00 €"}.ToList(), b.Rows("grdDadosRelatorio"))
        ' The forecast year is the report year plus one.
        Assert.Equal({"2024", "2025"}, {b.Text("lblAnoRelatorio"), b.Text("lblAnoPrevisao")})
        Assert.Contains("name=""lnkInserir""", b.Html)
        ' The option and the movement types 10 and 11 (entries and exits) are registered on the way.
        Assert.Equal(1L, Db.Scalar("Select Count(*) From Opcoes Where Opcao=120"))
        Assert.Equal(2L, Db.Scalar("Select Count(*) From FixaMeiosMateriaisEntradasTipos Where TipoEntrada In (10, 11)"))
        Assert.Equal(2L, Db.Scalar("Select Count(*) From FixaMeiosMateriaisSaidasTipos Where TipoSaida In (10, 11)"))
        ' btnMovimentos is an image button, so it goes through Clicar, and the browser ends on the
        ' movements page.
        Clicar(b, "btnMovimentos")
        Assert.EndsWith("/Condominios/Movimentos.aspx", b.Url)
    End Sub

    <Fact>
    Sub Abrir_SemPermissaoRecusadoSemInserirSemBotao()
        Db.Reset()
        ' With no user left as administrator, access depends on PermissoesUtilizador alone; with
        ' no row there, the page answers 403.
        Db.Exec("Update Utilizadores Set Administrador=0")
        Dim b As New Browser()
        b.Get(Pagina)
        Assert.Equal(403, b.Status)
        Assert.Contains("Acesso negado", b.Html)
        ' Executar -1 with Inserir 0 for user 1 on option 96 opens the page but hides the insert
        ' link.
        Db.Exec("Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao, Executar, Inserir) Values (1, 96, -1, 0)")
        b.Get(Pagina)
        Assert.Equal(200, b.Status)
        Assert.DoesNotContain("name=""lnkInserir""", b.Html)
        ' With no web filter named Ano, the Ano field is offered for one.
        Assert.Equal(1L, Db.Scalar("Select Count(*) From OpcoesCampos Where Opcao=120 And Campo='Ano'"))
    End Sub

    <Fact>
    Sub Filtro_EscolherPromptsListaGuardadaPorUtilizador()
        Dim b = Abrir("", "Insert Into OpcoesCampos (Opcao, Campo, Descricao, Tipo, LookupSQL) Values (120, 'CodigoMaterial', 'Rubrica', 0, 'Select CodigoMaterial, Descricao From MeiosMateriais Order By CodigoMaterial');
            Insert Into OpcoesFiltros (Filtro, Opcao, Descricao, Web) Values (2, 120, 'Rubrica', true);
            Insert Into OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Campo, Condicao, Valor) Values (2, 1, 120, 'Ano', 1, '?'), (2, 2, 120, 'CodigoMaterial', 1, '?');")
        ' Changing txtFiltro posts back and swaps the prompts to filter 2, whose two lines ask for
        ' the year and the rubric.
        b.PostBack("txtFiltro", New Dictionary(Of String, String) From {{"txtFiltro", "2"}})
        Assert.Equal({"Ano Igual:", "Rubrica Igual:"}, {b.Text("LabelValor1"), b.Text("LabelValor2")})
        ' Until the list is turned on, the rubric prompt is a text box.
        Assert.DoesNotContain("name=""cboCampo2""", b.Html)
        ' The list replaces the text box and the choice is kept for this user; picking an entry runs the report.
        Clicar(b, "btnPesquisarCampo2")
        Assert.DoesNotContain("name=""txtFiltroValor2""", b.Html)
        Assert.Contains("<option value=""Q"">Q - Quotas</option>", b.Html)
        Assert.Equal(-1, Db.Scalar("Select PesquisarCampo From OpcoesFiltrosLinhasValores Where Filtro=2 And Contador=2 And NumeroEmpregado=1"))
        ' The year is posted along with the rubric, so both prompts hold values when the list's
        ' postback runs the report.
        b.PostBack("cboCampo2", New Dictionary(Of String, String) From {{"cboCampo2", "Q"}, {"txtFiltroValor1", "2024"}})
        Assert.Equal("Q", Db.Scalar("Select Valor From OpcoesFiltrosLinhasValores Where Filtro=2 And Contador=2"))
        Assert.Equal("Quotas", b.Rows("grdDadosRelatorio")(1)(1))
        Clicar(b, "btnOcultarPesquisarCampo2")
        Assert.Contains("name=""txtFiltroValor2""", b.Html)
        ' Hiding the list stores 0 in the same per-user row and brings the text box back.
        Assert.Equal(0, Db.Scalar("Select PesquisarCampo From OpcoesFiltrosLinhasValores Where Filtro=2 And Contador=2 And NumeroEmpregado=1"))
    End Sub

    <Fact>
    Sub Relatorio_ReceitasDespesasContaPrazoPrevisaoEPagamentos()
        Dim b = Abrir()
        ' Row 0 holds the column headers, and data starts at row 1.
        Assert.Equal({"", "Rubrica", "", "Despesa", "Receita"}, b.Rows("grdDadosRelatorio")(0))
        Assert.Equal({"", "Quotas", "", "", "1280,00 €"}, b.Rows("grdDadosRelatorio")(1))
        Assert.Equal({"", "Limpeza", "", "300,00 €", ""}, b.Rows("grdDadosRelatorio")(2))
        ' The totals row sums each column: 300 of expense and 1280 of income.
        Assert.Equal({"", "", "Totais:", "300,00 €", "1280,00 €"}, b.Rows("grdDadosRelatorio")(3))
        ' Rubric C has type 10 in MeiosMateriais and appears in its own grid with the 5000 of
        ' entry 4.
        Assert.Equal({"C", "Conta a prazo", "5000,00 €"}, b.Rows("grdDadosContaPrazo")(1))
        Dim previsao = b.Rows("grdDadosPrevisao")
        ' Forecast rows come from the type-10 movements (entry 2 and exit 2), each with Delete and
        ' Select links. Contains is used because the order of these rows is not asserted.
        Assert.Contains({"Delete Select", "Quotas", "", "", "1500,00 €"}.ToList(), previsao)
        Assert.Contains({"Delete Select", "Limpeza", "", "350,00 €", ""}.ToList(), previsao)
        Assert.Contains({"Delete Select", "", "Totais:", "350,00 €", "1500,00 €"}.ToList(), previsao)
        ' Prestações shows the 600 of entry 3 and, in its last column, 300, which is half of it;
        ' Inserir_ReceitaDespesaEPagamentoPrevistos later moves both to 900 and 450.
        Assert.Equal({"Delete Select", "Prestações", "600,00 €", "300,00 €"}, b.Rows("grdDadosPagamentos")(1))
    End Sub

    <Fact>
    Sub Imprimir_AbreORelatorioComOSqlGuardado()
        ' ImprimirLogo is set to 3 by the appended SQL before the page opens.
        Dim b = Abrir(extra:="Update sisConfiguracaoGeral Set ImprimirLogo=3;")
        ' The button carries an onclick that sets the form target to _blank, seen here with its
        ' quotes HTML-encoded.
        Assert.Matches("name=""btnImprimir""[^>]*onclick=""target=&#39;_blank&#39;", b.Html)
        Clicar(b, "btnImprimir")
        ' The click lands on rptRelatorioAnual.aspx, which lists the Quotas and Totais rows
        ' without the year being posted again.
        Assert.EndsWith("/Condominios/relatorios/rptRelatorioAnual.aspx", b.Url)
        Assert.Equal("Documentos", b.Text("lblTitulo"))
        Assert.Contains(b.Rows("grdDados"), Function(r) r.Contains("Quotas"))
        Assert.Contains(b.Rows("grdDados"), Function(r) r.Contains("Totais:"))
    End Sub

    <Fact>
    Sub Inserir_ReceitaDespesaEPagamentoPrevistos()
        Dim b = Abrir()
        ' After an edit of a receipt, Inserir starts a new forecast with both amounts empty.
        Clicar(b, "grdDadosRelatorio$ctl02$btnEditarMovimento")
        Clicar(b, "lnkInserir")
        Assert.Equal({"", "", ""}, {b.FormFields()("txtData"), b.FormFields()("txtReceita"), b.FormFields()("txtDespesa")})
        ' Dates are typed as dd-MM-yyyy and stored as 2024-05-15, and a receipt on rubric Q is
        ' saved as a type-10 entry line.
        Clicar(b, "btnNovoRegisto", "txtData", "15-05-2024", "cboCodigoMaterialDescricao", "Q", "txtReceita", "99")
        ' txtReceita is posted empty alongside the despesa, and the assertion below finds the 45,5
        ' (read as 45.5) on a type-10 exit line.
        Clicar(b, "btnNovoRegisto", "txtData", "16-05-2024", "cboCodigoMaterialDescricao", "L", "txtReceita", "", "txtDespesa", "45,5")
        Assert.Equal(99D, Valor("Select L.Preco From MeiosMateriaisEntradasLinhas L Join MeiosMateriaisEntradas E Using (Entrada, Armazem) Where E.TipoEntrada=10 And L.CodigoMaterial='Q' And L.Data='2024-05-15'"))
        Assert.Equal(45.5D, Valor("Select L.Preco From MeiosMateriaisSaidasLinhas L Join MeiosMateriaisSaidas S Using (Saida, Armazem) Where S.TipoSaida=10 And L.CodigoMaterial='L' And L.Data='2024-05-16'"))
        ' 1599 is the seeded 1500 forecast plus the new 99.
        Assert.Contains({"Delete Select", "Quotas", "", "", "1599,00 €"}.ToList(), b.Rows("grdDadosPrevisao"))
        ' From the payments grid the form asks the annual amount.
        b.PostBack("grdDadosPagamentos", eventArgument:="Select$0")
        ' In the payments form the amount goes in txtPagamentosAnual, and the 300 becomes a
        ' type-10 entry line on rubric P.
        Clicar(b, "btnNovoRegisto", "txtData", "10-07-2024", "txtPagamentosAnual", "300")
        Assert.Equal(300D, Valor("Select L.Preco From MeiosMateriaisEntradasLinhas L Join MeiosMateriaisEntradas E Using (Entrada, Armazem) Where E.TipoEntrada=10 And L.CodigoMaterial='P' And L.Data='2024-07-10'"))
        ' 600 + 300 gives 900, and the last column is again half of it, 450.
        Assert.Equal({"Delete Select", "Prestações", "900,00 €", "450,00 €"}, b.Rows("grdDadosPagamentos")(1))
    End Sub

    <Fact>
    Sub Alterar_CarregaMovimentosComSaldoEGravaOValor()
        ' These rows give Limpeza a second type-11 exit of 50.25 in 2024 and Quotas a type-11
        ' entry of 500 in 2025. One report row now spans two lines, and another year has its own
        ' line.
        Dim b = Abrir(extra:="Insert Into MeiosMateriaisSaidas (Saida, Armazem, TipoSaida, Data) Values (3, '1', 11, '2024-09-01');
            Insert Into MeiosMateriaisSaidasLinhas (Saida, Armazem, CodigoMaterial, Data, Preco) Values (3, '1', 'L', '2024-09-01', 50.25);
            Insert Into MeiosMateriaisEntradas (Entrada, Armazem, TipoEntrada, Data) Values (6, '1', 11, '2025-02-10');
            Insert Into MeiosMateriaisEntradasLinhas (Entrada, Armazem, Contador, CodigoMaterial, Data, Preco) Values (6, '1', 1, 'Q', '2025-02-10', 500);")
        Clicar(b, "grdDadosRelatorio$ctl02$btnEditarMovimento")
        ' Editing the first data row fills the date, amount and rubric from entry 1, with the
        ' amount unformatted here.
        Assert.Equal({"05-03-2024", "1200", "Q"}, {b.FormFields()("txtData"), b.FormFields()("txtReceita"), b.FormFields()("cboCodigoMaterialDescricao")})
        ' The annual-report movements, with their balance (its entries less its exits) up to each.
        Assert.Equal({"", "05-03-2024", "Quotas", "", "1200,00 €", "1200,00 €"}, b.Rows("grdDadosEdit")(1))
        ' The balance after the Limpeza exit is 1200 − 300 = 900, and the 80 of the type-0 entry
        ' is not counted in this grid.
        Assert.Equal({"", "01-06-2024", "Limpeza", "300,00 €", "", "900,00 €"}, b.Rows("grdDadosEdit")(2))
        ' Only the receipt changes, and 1250,5 is stored as 1250.5 on entry 1.
        Clicar(b, "btnAlterarRegisto", "txtReceita", "1250,5")
        Assert.Equal(1250.5D, Valor("Select Preco From MeiosMateriaisEntradasLinhas Where Entrada=1"))
        ' The report row becomes 1250.5 + 80 = 1330.50.
        Assert.Equal({"", "Quotas", "", "", "1330,50 €"}, b.Rows("grdDadosRelatorio")(1))
        ' A forecast expense: its exit line.
        b.PostBack("grdDadosPrevisao", eventArgument:="Select$" & Linha(b, "grdDadosPrevisao", "Limpeza"))
        ' This form shows the amount formatted, unlike the plain 1200 of the report edit.
        Assert.Equal("350,00 €", b.FormFields()("txtDespesa"))
        Clicar(b, "btnAlterarRegisto", "txtDespesa", "400")
        ' Only exit 2, the forecast, changes; the annual-report exit 1 keeps its 300.
        Assert.Equal({300D, 400D}, {Valor("Select Preco From MeiosMateriaisSaidasLinhas Where Saida=1"), Valor("Select Preco From MeiosMateriaisSaidasLinhas Where Saida=2")})
        ' A report row over two lines (Limpeza 350,25) loads and saves its first line; a year's row, that year's line.
        Clicar(b, "grdDadosRelatorio$ctl03$btnEditarMovimento")
        ' ctl03 is the Limpeza row, now 350,25 over exits 1 and 3, and the form loads the June
        ' line of 300.
        Assert.Equal({"01-06-2024", "300"}, {b.FormFields()("txtData"), b.FormFields()("txtDespesa")})
        Clicar(b, "btnAlterarRegisto", "txtDespesa", "310")
        ' Saving 310 writes to exit 1 only and leaves exit 3 at 50.25.
        Assert.Equal({310D, 50.25D}, {Valor("Select Preco From MeiosMateriaisSaidasLinhas Where Saida=1"), Valor("Select Preco From MeiosMateriaisSaidasLinhas Where Saida=3")})
        ' Running the report for 2025 makes ctl02 the Quotas row of that year, which loads entry
        ' 6.
        Clicar(b, "Pesquisar3", "txtFiltroValor1", "2025")
        Clicar(b, "grdDadosRelatorio$ctl02$btnEditarMovimento")
        Assert.Equal({"10-02-2025", "500"}, {b.FormFields()("txtData"), b.FormFields()("txtReceita")})
        Clicar(b, "btnAlterarRegisto", "txtReceita", "510")
        ' Entry 1 keeps its earlier 1250.5, and only entry 6 takes the 510.
        Assert.Equal({1250.5D, 510D}, {Valor("Select Preco From MeiosMateriaisEntradasLinhas Where Entrada=1"), Valor("Select Preco From MeiosMateriaisEntradasLinhas Where Entrada=6")})
    End Sub

    <Fact>
    Sub Alterar_DuasLinhasIguaisDaMesmaSaidaContamNoSaldo()
        ' Adds a second Limpeza line to exit 1 that is identical to the first in code, date and
        ' amount.
        Dim b = Abrir(extra:="Insert Into MeiosMateriaisSaidasLinhas (Saida, Armazem, CodigoMaterial, Data, Preco) Values (1, '1', 'L', '2024-06-01', 300);")
        Clicar(b, "grdDadosRelatorio$ctl02$btnEditarMovimento")
        ' Both identical lines count: row 3 shows 1200 − 300 − 300 = 600, so equal lines are not
        ' merged in the balance.
        Assert.Equal({"", "01-06-2024", "Limpeza", "300,00 €", "", "600,00 €"}, b.Rows("grdDadosEdit")(3))
    End Sub

    <Fact>
    Sub Eliminar_ConfirmaComSegundoClique()
        Dim b = Abrir()
        ' ctl03 is Limpeza (exit 1), and the first click only shows the confirmation message.
        Clicar(b, "grdDadosRelatorio$ctl03$btnEliminarMovimento")
        Assert.Equal("Voltar a clicar para confirmar eliminação.", b.Text("lblMsg"))
        ' Both exit lines are still present after the first click.
        Assert.Equal(2L, Db.Scalar("Select Count(*) From MeiosMateriaisSaidasLinhas"))
        ' The second click on the same row deletes the lines of exit 1.
        Clicar(b, "grdDadosRelatorio$ctl03$btnEliminarMovimento")
        Assert.Equal(0L, Db.Scalar("Select Count(*) From MeiosMateriaisSaidasLinhas Where Saida=1"))
        Assert.DoesNotContain(b.Rows("grdDadosRelatorio"), Function(r) r.Contains("Limpeza"))
        For Each g In {"grdDadosPrevisao", "grdDadosPagamentos"}
            ' Each grid gets the same Delete$ twice, with the index taken once before the first
            ' postback, mirroring the two-click confirmation above.
            Dim i = Linha(b, g, If(g = "grdDadosPrevisao", "Quotas", "Prestações"))
            b.PostBack(g, eventArgument:="Delete$" & i)
            b.PostBack(g, eventArgument:="Delete$" & i)
        Next
        Assert.Equal(0L, Db.Scalar("Select Count(*) From MeiosMateriaisEntradasLinhas Where Entrada In (2, 3)"))
        ' Entries 1, 4 and 5 remain, which is 3 of the 5 seeded.
        Assert.Equal(3L, Db.Scalar("Select Count(*) From MeiosMateriaisEntradasLinhas"))
    End Sub

    <Fact>
    Sub Eliminar_MesFechadoRecusado()
        ' Situacao 2 is set on the single period row, 2024-01-01 to 2024-12-31, which covers every
        ' seeded movement.
        Dim b = Abrir(extra:="Update MesesAberturaFecho Set Situacao=2;")
        ' Two clicks, as a confirmed delete would need, but the closed month is reported instead.
        For i = 1 To 2 : Clicar(b, "grdDadosRelatorio$ctl03$btnEliminarMovimento") : Next
        Assert.Equal("Não pode alterar dados em meses fechados.", b.Text("lblMsg"))
        b.PostBack("grdDadosPagamentos", eventArgument:="Delete$0")
        b.PostBack("grdDadosPagamentos", eventArgument:="Delete$0")
        ' Neither delete removed anything: 2 exit lines and 5 entry lines remain, as seeded.
        Assert.Equal(2L, Db.Scalar("Select Count(*) From MeiosMateriaisSaidasLinhas"))
        Assert.Equal(5L, Db.Scalar("Select Count(*) From MeiosMateriaisEntradasLinhas"))
    End Sub

    <Fact>
    Sub Documento_AbreAActaDoDia()
        ' Adds an Actas object with one stored file dated 2024-03-05, the date of the Quotas
        ' movement on entry 1.
        Dim b = Abrir(extra:="Insert Into Objectos (IdObjecto, Descricao, TipoObjecto) Values (7, 'Actas', 4);
            Insert Into ObjectosImagens (IdObjecto, Contador, TipoImagem, Data, Imagem, NomeFicheiro) Values (7, 1, 4, '2024-03-05', 'PDF-ACTA'::bytea, 'acta.pdf');")
        Clicar(b, "grdDadosRelatorio$ctl02$btnEditarMovimento")
        ' The first edit-grid row is the 05-03-2024 movement, and its button returns the file of
        ' that day.
        Clicar(b, "grdDadosEdit$ctl02$btnPdfAta")
        Assert.Equal("application/pdf", b.ContentType)
        Assert.Contains("acta.pdf", b.Disposition)
        ' The body is the stored bytes unchanged, and the download name comes from NomeFicheiro.
        Assert.Equal("PDF-ACTA", System.Text.Encoding.ASCII.GetString(b.Body))
    End Sub

    <Fact>
    Sub Filtros_NovoNomeOrdenacaoActivoEliminar()
        ' Adds a second filter, hidden from the web, so the filters grid has two rows before the
        ' new one.
        Dim b = Abrir("", "Insert Into OpcoesFiltros (Filtro, Opcao, Descricao, Web) Values (2, 120, 'Outro', false);")
        Clicar(b, "btnTabelasAuxiliares")
        ' The new filter takes Filtro 3, the next after the seeded 1 and 2.
        Clicar(b, "btnTabelaAuxiliarNovoFiltro", "txtDescricaoTabelaAuxiliar", "Novo")
        Assert.Equal("Novo", Db.Scalar("Select Descricao From OpcoesFiltros Where Filtro=3 And Opcao=120"))
        ' Row index 2 is the third filter, the new one.
        b.PostBack("grdDadosOpcoesFiltros", eventArgument:="Select$2")
        Clicar(b, "btnTabelaAuxiliarAlterarFiltro", "txtDescricaoTabelaAuxiliar", "Por nome", "cboCampo1Ordenacao", "Nome")
        ' The description and the ordering field are saved together.
        Assert.Equal("Por nome|Nome", Db.Scalar("Select Descricao || '|' || Ordenacao From OpcoesFiltros Where Filtro=3"))
        ' Checking Activo on the ctl03 row (filter 2) sets Web to true.
        b.PostBack("grdDadosOpcoesFiltros$ctl03$chkFiltroActivo", New Dictionary(Of String, String) From {{"grdDadosOpcoesFiltros$ctl03$chkFiltroActivo", "on"}})
        Assert.Equal(True, Db.Scalar("Select Web From OpcoesFiltros Where Filtro=2"))
        Dim c As New Browser()
        ' A new browser that opens the page afresh still finds the check box for filter 2 in the
        ' auxiliary tables.
        c.Get("Condominios/RelatorioAnual.aspx")
        Clicar(c, "btnTabelasAuxiliares")
        Assert.Contains("grdDadosOpcoesFiltros$ctl03$chkFiltroActivo", c.FormFields().Keys)
        ' A single Delete$ postback removes filter 3 with no confirmation step, leaving the two
        ' seeded filters.
        b.PostBack("grdDadosOpcoesFiltros", eventArgument:="Delete$2")
        Assert.Equal(2L, Db.Scalar("Select Count(*) From OpcoesFiltros"))
        Assert.Null(Db.Scalar("Select Filtro From OpcoesFiltros Where Filtro=3"))
    End Sub

    <Fact>
    Sub FiltroLinhas_InserirAlterarNaGrelhaEEliminar()
        Dim b = Abrir("", "Insert Into OpcoesFiltros (Filtro, Opcao, Descricao, Web) Values (2, 120, 'Outro', false);
            Insert Into OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Campo, Condicao, Valor) Values (2, 1, 120, 'Nome', 1, '?');")
        Clicar(b, "btnTabelasAuxiliares")
        ' Row 1 is filter 2, whose only line asks for Nome.
        b.PostBack("grdDadosOpcoesFiltros", eventArgument:="Select$1")
        Clicar(b, "btnNovoCampo", "cboCamposOpcoesFiltros", "Ano", "cboOperadores", "1", "txtValorOpcoesFiltros", "2024")
        ' The new line takes Contador 2, after the seeded line.
        Assert.Equal("Ano|1|2024", Db.Scalar("Select Campo || '|' || Condicao || '|' || Valor From OpcoesFiltrosLinhas Where Filtro=2 And Contador=2"))
        ' Editing line 2 and moving it to 1 changes that line, then renumbers.
        b.PostBack("grdDadosOpcoesFiltrosCampos", eventArgument:="Select$2")
        ' Setting txtContador to 1 moves the edited line first. It keeps condition 1 and takes the
        ' value 2025 with an opening parenthesis.
        Clicar(b, "btnAlterarCampo", "txtContador", "1", "txtValorOpcoesFiltros", "2025", "txtParenteses1", "(")
        Assert.Equal("Ano|2025|(", Db.Scalar("Select Campo || '|' || Valor || '|' || Parenteses1 From OpcoesFiltrosLinhas Where Filtro=2 And Contador=1"))
        Assert.Equal("Nome|?", Db.Scalar("Select Campo || '|' || Valor From OpcoesFiltrosLinhas Where Filtro=2 And Contador=2"))
        b.PostBack("grdDadosOpcoesFiltrosCampos$ctl04$DropOperacao", New Dictionary(Of String, String) From {{"grdDadosOpcoesFiltrosCampos$ctl04$DropOperacao", "3"}})
        Assert.Equal(3, Db.Scalar("Select Condicao From OpcoesFiltrosLinhas Where Filtro=2 And Contador=2"))
        ' With line 2 selected, line 1 is deleted: the change button stays, and with its line gone it changes nothing.
        b.PostBack("grdDadosOpcoesFiltrosCampos", eventArgument:="Select$2")
        b.PostBack("grdDadosOpcoesFiltrosCampos", eventArgument:="Delete$1")
        Assert.Equal("Nome", Db.Scalar("Select String_Agg(Campo, ',') From OpcoesFiltrosLinhas Where Filtro=2"))
        Assert.Contains("name=""btnAlterarCampo""", b.Html)
        Clicar(b, "btnAlterarCampo", "txtValorOpcoesFiltros", "3")
        Assert.Equal(200, b.Status)
        ' The change button still answers 200, but no line takes the value 3, and Nome keeps its
        ' '?'.
        Assert.Equal("?", Db.Scalar("Select Valor From OpcoesFiltrosLinhas Where Filtro=2"))
    End Sub
End Class
