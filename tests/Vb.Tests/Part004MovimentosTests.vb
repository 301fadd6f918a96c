' Condominios/Movimentos.aspx: the receipts and expenses ledger of a condominium's bank accounts.
Public Class Part004MovimentosTests
    ''' <summary>
    ''' Relative address that Abrir opens and that tests request again before each export.
    ''' </summary>
    Const Pagina As String = "Condominios/Movimentos.aspx"

    ' Accounts C1 and C2; in C1 a receipt of 1500 (quotas of condómino Ana) on 10-01-2024 and an expense of 200,50
    ' (electricity) on 05-02-2024, in C2 an expense of 10 (electricity). The page is opened once (it seeds its structure,
    ' rubrics and the filter "Descrição", number 1), then antes runs and the page is opened again.
    Private Shared Function Abrir(Optional antes As String = "") As Browser
        ' Inserts two accounts, a location A1 of another TipoArmazem, a default currency and
        ' employee 2, which are the rows the first visit needs.
        Db.Reset()
        Db.Exec("Insert Into Localizacoes (Localizacao, Descricao, TipoArmazem) Values ('C1', 'Conta 1', 10), ('C2', 'Conta 2', 10), ('A1', 'Armazém', 1);
            Insert Into Moedas (Moeda, Descricao, Simbolo, MoedaDefault) Values ('EUR', 'Euro', '€', -1);
            Insert Into Pessoal (NumeroEmpregado, Nome) Values (2, 'Ana')")
        Dim b As New Browser()
        ' This first visit seeds the structure, rubrics and filter 1. It must come before the
        ' batch below, which updates rubric 02002 and posts lines for rubrics 02002 and 03001.
        b.Get(Pagina)
        ' antes is appended after the movements, so it can change rows that the first visit
        ' seeded, as the tests that update OpcoesFiltrosLinhasValores or OpcoesCampos do.
        Db.Exec("Update MeiosMateriais Set CodigoTipo=6 Where CodigoMaterial='02002';
            Insert Into MeiosMateriaisEntradas (Entrada, Armazem, TipoEntrada, Data, NumeroEmpregado) Values (1, 'C1', 0, '2024-01-10', 2);
            Insert Into MeiosMateriaisEntradasLinhas (Entrada, Armazem, Contador, CodigoMaterial, Preco) Values (1, 'C1', 1, '02002', 1500);
            Insert Into MeiosMateriaisSaidas (Saida, Armazem, TipoSaida, Data) Values (1, 'C1', 0, '2024-02-05'), (2, 'C2', 0, '2024-02-06');
            Insert Into MeiosMateriaisSaidasLinhas (Saida, Armazem, CodigoMaterial, Preco, UnidadeMovimentacao) Values (1, 'C1', '03001', 200.5, 0), (2, 'C2', '03001', 10, 0);" & antes)
        ' The second visit shows the ledger with the movements and whatever antes changed.
        b.Get(Pagina)
        Return b
    End Function

    ' An image button posts its click point; campos are name, value pairs of changed fields.
    Private Shared Sub Clicar(b As Browser, nome As String, ParamArray campos() As String)
        ' Unlike Enviar, this goes through b.Click with the click-point keys. The loop stops at
        ' Length - 2, so a trailing name without a value is ignored, e.g. three items post only
        ' the first pair.
        Dim f As New Dictionary(Of String, String) From {{nome & ".x", "1"}, {nome & ".y", "1"}}
        For i As Integer = 0 To campos.Length - 2 Step 2 : f(campos(i)) = campos(i + 1) : Next
        b.Click(nome, f)
    End Sub

    ' A link button or a list that posts back when changed.
    Private Shared Sub Enviar(b As Browser, nome As String, ParamArray campos() As String)
        Dim f As New Dictionary(Of String, String)
        For i As Integer = 0 To campos.Length - 2 Step 2 : f(campos(i)) = campos(i + 1) : Next
        ' With no campos, an empty dictionary is posted, leaving the control name as the only
        ' event data.
        b.PostBack(nome, f)
    End Sub

    ' A link button that sends a file.
    Private Shared Sub EnviarFicheiro(b As Browser, nome As String, campo As String, ficheiro As String, conteudo As Byte())
        ' __EVENTTARGET names the link, and the file goes under the upload field with the given
        ' file name and bytes.
        b.Click(nome, New Dictionary(Of String, String) From {{"__EVENTTARGET", nome}}, campo, ficheiro, conteudo)
    End Sub

    ' The shown cells 1-5 (date, description, expense, receipt, balance) of the data rows of grdDados.
    Private Shared Function Linhas(b As Browser) As String()
        ' Rows of exactly seven cells are the movement and totals rows; the pager has another
        ' count. Cells 1 to 5 are joined with "|", so an empty cell shows as two bars, e.g.
        ' "||200,50 €|1 500,00 €|" for a totals row.
        Return b.Rows("grdDados").Skip(1).Where(Function(r) r.Count = 7).Select(Function(r) String.Join("|", r.Skip(1).Take(5))).ToArray()
    End Function

    ' The index of the data row of a grid whose cell coluna reads texto.
    Private Shared Function Indice(b As Browser, grelha As String, coluna As Integer, texto As String) As Integer
        ' FindIndex counts the header, hence the -1 to match Select$ and Delete$ indexes; a text
        ' not found gives -2.
        Return b.Rows(grelha).FindIndex(Function(r) r.Count > coluna AndAlso r(coluna) = texto) - 1
    End Function

    Private Shared Function Opcoes(b As Browser, lista As String) As String
        ' Regex.Escape is needed because grid control names contain $, which the pattern would
        ' otherwise read as an anchor. The whole select element is returned, or an empty string
        ' when it is absent.
        Return Text.RegularExpressions.Regex.Match(b.Html, "<select name=""" & Text.RegularExpressions.Regex.Escape(lista) & """.*?</select>", Text.RegularExpressions.RegexOptions.Singleline).Value
    End Function

    <Fact>
    Sub Abrir_PermissoesMoedaOpcoesGuardadasEContas()
        ' With options 95, 63 and 100 the page opens, whereas 63 alone is refused in the next
        ' test. Here btnExcel shows and btnWord does not.
        Dim b = Abrir("Update OpcoesFiltrosLinhasValores Set LinhasPagina=1, Grelha=1; Update Utilizadores Set Administrador=0;
            Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao) Values (1, 95), (1, 63), (1, 100)")
        Assert.Contains("name=""btnExcel""", b.Html)
        Assert.DoesNotContain("name=""btnWord""", b.Html)
        Assert.Equal("1", b.FormFields()("txtLinhasPagina"))
        Assert.Contains("rules=""rows""", b.Html)
        ' One line a page shows only the receipt, with the balance equal to it. Amounts use a
        ' space for thousands and a comma for decimals.
        Assert.Equal({"10-01-2024|Entregas Condóminos (Quotas) - Ana||1 500,00 €|1 500,00 €"}, Linhas(b))
        ' Only C1 and C2 are listed as accounts, with C1 selected; A1, of another TipoArmazem, is
        ' left out.
        Assert.Contains("<option selected=""selected"" value=""C1"">Conta 1</option>", Opcoes(b, "cboArmazensContas"))
        Assert.Contains("value=""C2""", Opcoes(b, "cboArmazensContas"))
        Assert.DoesNotContain("A1", Opcoes(b, "cboArmazensContas"))
    End Sub

    <Fact>
    Sub Abrir_SemPermissaoRecusado()
        Dim b = Abrir("Update Utilizadores Set Administrador=0; Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao) Values (1, 63)")
        Assert.Equal(403, b.Status)
        Assert.Equal("Acesso negado", b.Html)
    End Sub

    <Fact>
    Sub Listar_ReceitasDespesasTotaisSaldoPaginasEConta()
        Dim b = Abrir("Update OpcoesFiltrosLinhasValores Set LinhasPagina=2")
        ' Only the selected account's lines are listed, so C2's expense is absent. The balance
        ' after the expense is 1 500,00 − 200,50 = 1 299,50.
        Assert.Equal({"10-01-2024|Entregas Condóminos (Quotas) - Ana||1 500,00 €|1 500,00 €", "05-02-2024|Electricidade|200,50 €||1 299,50 €"}, Linhas(b))
        b.PostBack("grdDados", Nothing, "Page$2")
        ' Page 2 holds only the totals row: expenses 200,50, receipts 1 500,00, and an empty
        ' balance cell.
        Assert.Equal({"||200,50 €|1 500,00 €|"}, Linhas(b))
        ' Two equal lines of one expense are two movements.
        Db.Exec("Insert Into MeiosMateriaisSaidasLinhas (Saida, Armazem, CodigoMaterial, Preco, UnidadeMovimentacao) Values (2, 'C2', '03001', 10, 0)")
        ' Switching to C2 keeps page 2; C2's two lines of 10 total 20,00 with no receipts.
        Enviar(b, "cboArmazensContas", "cboArmazensContas", "C2")
        Assert.Equal({"||20,00 €||"}, Linhas(b)) ' page 2: the totals
    End Sub

    <Fact>
    Sub Filtro_EscolherPreencherEPesquisar()
        Dim b = Abrir("Insert Into OpcoesFiltros (Filtro, Opcao, Descricao, FiltroDefault, Web) Values (2, 38, 'Período', 0, true);
            Insert Into OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) Values (2, 1, 38, 3, 'Data', '?', 0), (2, 2, 38, 4, 'Data', '?', Null);
            Insert Into OpcoesCampos (Opcao, Campo, Descricao, Tipo) Values (38, 'Data', 'Data', 2)")
        ' Filter 2 has two Data lines, and OpcoesCampos types Data as 2, so the filter shows boxes
        ' named txtFiltroData1 and txtFiltroData2.
        Enviar(b, "txtFiltro", "txtFiltro", "2")
        Assert.Contains("name=""txtFiltroData2""", b.Html)
        Clicar(b, "Pesquisar3", "txtFiltroData1", "01-01-2024", "txtFiltroData2", "31-01-2024")
        ' January holds only the receipt, and its totals row has no expense and no balance.
        Assert.Equal({"10-01-2024|Entregas Condóminos (Quotas) - Ana||1 500,00 €|1 500,00 €", "|||1 500,00 €|"}, Linhas(b))
        ' The search stores each typed value per filter line and user; Contador 2 keeps the end
        ' date.
        Assert.Equal("31-01-2024", Db.Scalar("Select Valor From OpcoesFiltrosLinhasValores Where Filtro=2 And Contador=2 And NumeroEmpregado=1"))
    End Sub

    <Fact>
    Sub Filtro_ListaDePesquisaDoCampo()
        ' Gives the Descricao field of option 38 a lookup query over the rubrics.
        Dim b = Abrir("Update OpcoesCampos Set LookupSQL='Select Descricao As Codigo, Descricao From MeiosMateriais Order By Descricao' Where Opcao=38 And Campo='Descricao'")
        Clicar(b, "btnPesquisarCampo1")
        ' btnPesquisarCampo1 turns the value box into a list whose options read code -
        ' description. The choice is kept as PesquisarCampo -1 for filter 1 and user 1.
        Assert.Contains("<option value=""Electricidade"">Electricidade - Electricidade</option>", Opcoes(b, "cboCampo1"))
        Assert.Equal(-1, Db.Scalar("Select PesquisarCampo From OpcoesFiltrosLinhasValores Where Filtro=1 And Contador=1 And NumeroEmpregado=1"))
        Enviar(b, "cboCampo1", "cboCampo1", "Electricidade")
        ' Only the expense matches, yet its balance still reads 1 299,50 €, which includes the
        ' hidden 1 500 receipt.
        Assert.Equal({"05-02-2024|Electricidade|200,50 €||1 299,50 €", "||200,50 €||"}, Linhas(b))
    End Sub

    <Fact>
    Sub GravarOpcoes_LinhasPaginacaoEGrelha()
        Dim b = Abrir()
        ' The values are stored on filter 1's first line for user 1. After a fresh request they
        ' come back; style 2 draws all rules, and pager type 0 shows Next links.
        Clicar(b, "btnGravarOpoes", "txtLinhasPagina", "1", "cboPaginacaoPosicao", "2", "cboPaginacaoTipo", "0", "cboGrelha", "2")
        Assert.Equal("1 2 0 2", Db.Scalar("Select LinhasPagina || ' ' || PaginacaoPosicao || ' ' || PaginacaoTipo || ' ' || Grelha From OpcoesFiltrosLinhasValores Where Filtro=1 And Contador=1 And NumeroEmpregado=1"))
        b.Get(Pagina)
        Assert.Equal({"1", "2", "0", "2"}, {"txtLinhasPagina", "cboPaginacaoPosicao", "cboPaginacaoTipo", "cboGrelha"}.Select(Function(c) b.FormFields()(c)))
        Assert.Contains("rules=""all""", b.Html)
        Assert.Contains("Page$Next", b.Html)
    End Sub

    <Fact>
    Sub Inserir_ReceitaDeCondominoEDespesa()
        Dim b = Abrir()
        Clicar(b, "lnkInserir")
        ' The condómino list is absent until a rubric is chosen. Choosing 02002 brings it, and the
        ' next post fills it with employee 2.
        Assert.DoesNotContain("name=""cboNumeroEmpregado""", b.Html)
        Enviar(b, "cboCodigoMaterialDescricao", "cboCodigoMaterialDescricao", "02002")
        Clicar(b, "btnMovimentosNovoRegisto", "txtData", "15-03-2024", "txtReceita", "75,25", "cboNumeroEmpregado", "2")
        ' The receipt becomes entry 2 in the selected account C1 with TipoEntrada 0. "75,25" is
        ' read with a decimal comma and stored as 75.25.
        Assert.Equal("C1 0 2024-03-15 2 02002 75.25", Db.Scalar("Select E.Armazem || ' ' || TipoEntrada || ' ' || E.Data::date || ' ' || NumeroEmpregado || ' ' || CodigoMaterial || ' ' || Preco From MeiosMateriaisEntradas E Join MeiosMateriaisEntradasLinhas L On L.Entrada=E.Entrada Where E.Entrada=2"))
        Clicar(b, "lnkInserir")
        Enviar(b, "cboCodigoMaterialDescricao", "cboCodigoMaterialDescricao", "04001")
        Clicar(b, "btnMovimentosNovoRegisto", "txtData", "16-03-2024", "txtReceita", "", "txtDespesa", "30")
        ' The expense becomes exit 3 in C1 with no employee.
        Assert.Equal("C1 2024-03-16 04001 30", Db.Scalar("Select S.Armazem || ' ' || S.Data::date || ' ' || CodigoMaterial || ' ' || Preco From MeiosMateriaisSaidas S Join MeiosMateriaisSaidasLinhas L On L.Saida=S.Saida Where S.Saida=3 And S.NumeroEmpregado Is Null"))
        ' Rows 3 and 4 carry the running balance: 1 299,50 + 75,25 = 1 374,75, then − 30 = 1
        ' 344,75.
        Assert.Equal({"15-03-2024|Entregas Condóminos (Quotas) - Ana||75,25 €|1 374,75 €", "16-03-2024|Água|30,00 €||1 344,75 €"}, Linhas(b).Skip(2).Take(2))
    End Sub

    <Fact>
    Sub Editar_MovimentoDeMilharesEApagarLinhaComConfirmacao()
        Dim b = Abrir()
        b.PostBack("grdDados", Nothing, "Select$0")
        ' The edit form shows the receipt as 1500,00 €, without the thousands space that the grid
        ' uses.
        Assert.Equal({"10-01-2024", "02002", "2", "1500,00 €"}, {"txtData", "cboCodigoMaterialDescricao", "cboNumeroEmpregado", "txtReceita"}.Select(Function(c) b.FormFields()(c)))
        Clicar(b, "btnMovimentosAlterarRegisto", "txtData", "11-01-2024")
        ' Only the date was posted, so the price stays 1500.
        Assert.Equal("2024-01-11 1500", Db.Scalar("Select E.Data::date || ' ' || Preco From MeiosMateriaisEntradas E Join MeiosMateriaisEntradasLinhas L On L.Entrada=E.Entrada"))
        b.PostBack("grdDados", Nothing, "Delete$1")
        ' The first delete of row 1, the expense, only asks for confirmation; the same delete
        ' posted again removes it.
        Assert.Equal("Voltar a clicar para confirmar eliminação.", b.Text("lblMsg"))
        Assert.Equal(1L, Db.Scalar("Select Count(*) From MeiosMateriaisSaidasLinhas Where Saida=1"))
        b.PostBack("grdDados", Nothing, "Delete$1")
        Assert.Equal(0L, Db.Scalar("Select Count(*) From MeiosMateriaisSaidasLinhas Where Saida=1"))
        Assert.Equal({"11-01-2024|Entregas Condóminos (Quotas) - Ana||1 500,00 €|1 500,00 €", "|||1 500,00 €|"}, Linhas(b))
    End Sub

    <Fact>
    Sub Apagar_MesFechadoRecusado()
        ' February 2024 is closed over its date range, so deleting the expense of 05-02-2024 is
        ' refused and its line stays.
        Dim b = Abrir("Insert Into MesesAberturaFecho (Ano, Mes, Situacao, DataInicio, DataFim) Values (2024, 2, 2, '2024-02-01', '2024-02-29')")
        b.PostBack("grdDados", Nothing, "Delete$1")
        Assert.Equal("Não pode alterar dados em meses fechados.", b.Text("lblMsg"))
        Assert.Equal(1L, Db.Scalar("Select Count(*) From MeiosMateriaisSaidasLinhas Where Saida=1"))
    End Sub

    <Fact>
    Sub AlterarDePara_RubricaDasDespesasFiltradas()
        Dim b = Abrir("Insert Into MeiosMateriaisSaidas (Saida, Armazem, TipoSaida, Data) Values (3, 'C1', 0, '2024-03-10');
            Insert Into MeiosMateriaisSaidasLinhas (Saida, Armazem, CodigoMaterial, Preco, UnidadeMovimentacao) Values (3, 'C1', '03001', 50, 0)")
        ' The search limits the ledger to January and February in account C1: exit 1 falls inside,
        ' exit 2 belongs to C2, and exit 3 is dated March.
        Clicar(b, "Pesquisar3", "txtFiltroValor2", "01-01-2024", "txtFiltroValor3", "29-02-2024")
        Clicar(b, "lnkAlterardePara")
        Enviar(b, "cboCampoAlterarDePara", "cboCampoAlterarDePara", "CodigoMaterial")
        ' Replacing 03001 with 09001 touches only the filtered lines, hence exit 1 changes while
        ' exits 2 and 3 keep 03001.
        Enviar(b, "lnkConfirmarAlterarDePara", "cboAlterarDe", "03001", "cboAlterarPara", "09001")
        Assert.Equal("1 09001, 2 03001, 3 03001", Db.Scalar("Select string_agg(Saida || ' ' || CodigoMaterial, ', ' Order By Saida) From MeiosMateriaisSaidasLinhas"))
        ' The ledger's second line now shows rubric 09001's description.
        Assert.Equal("05-02-2024|Diversos|200,50 €||1 299,50 €", Linhas(b)(1))
    End Sub

    <Fact>
    Sub Exportar_CsvExcelWordEImprimir()
        Dim b = Abrir()
        Clicar(b, "btnOpenOffice")
        Assert.Contains("Movimentos Receitas  Despesas.csv", b.Disposition)
        Dim csv = Text.Encoding.GetEncoding("iso-8859-1").GetString(b.Body)
        ' The body is read as ISO-8859-1. The header has a space after each semicolon while data
        ' lines do not, and amounts are plain numbers, e.g. 1500 for the receipt.
        Assert.StartsWith("Data; Descricao; Despesa; Receita" & vbCrLf, csv)
        Assert.Contains(vbCrLf & "10-01-2024;Entregas Condóminos (Quotas) - Ana;;1500" & vbCrLf, csv)
        For Each x In {New String() {"btnExcel", "application/vnd.ms-excel", "Movimentos.xls"}, New String() {"btnWord", "application/msword", "Movimentos Receitas / Despesas.doc"}}
            ' After a download, b holds the file, so the page is fetched again before each click.
            b.Get(Pagina)
            Clicar(b, x(0))
            Assert.Equal(x(1), b.ContentType.Split(";"c)(0))
            Assert.Contains("filename=""" & x(2) & """", b.Disposition)
            Assert.Contains("<td>Electricidade</td>", Text.Encoding.GetEncoding("iso-8859-1").GetString(b.Body))
        Next
        b.Get(Pagina)
        Clicar(b, "btnImprimir")
        ' Print moves to the report under Condominios/relatorios, carrying the ledger's title and
        ' rows.
        Assert.EndsWith("/Condominios/relatorios/rptMovimentos.aspx", b.Url)
        Assert.Equal("Movimentos Receitas / Despesas", b.Text("lblTitulo"))
        Assert.Contains(b.Rows("grdDados"), Function(r) r.Contains("Electricidade"))
    End Sub

    <Fact>
    Sub Pdf_AnexarVerEEliminarComConfirmacao()
        Dim b = Abrir()
        Dim pdf = Text.Encoding.ASCII.GetBytes("%PDF-1.4 fatura")
        ' ctl03 is data row 1, the expense of 05-02-2024.
        Clicar(b, "grdDados$ctl03$btnAnexarPdf")
        EnviarFicheiro(b, "lnkAnexarPdfGravar", "FileUploadPdf", "C:\Docs\fatura.pdf", pdf)
        ' Attaching sets exit 1's IdObjecto to 1 and stores the bytes in ObjectosImagens under
        ' that object, with TipoImagem 36 and the movement's date.
        Assert.Equal(1, Db.Scalar("Select IdObjecto From MeiosMateriaisSaidas Where Saida=1"))
        Assert.Equal(pdf, CType(Db.Scalar("Select Imagem From ObjectosImagens Where IdObjecto=1 And TipoImagem=36 And Data='2024-02-05'"), Byte()))
        ' Once a document is attached, the row no longer offers the attach button.
        Assert.DoesNotContain("grdDados$ctl03$btnAnexarPdf", b.Html)
        Clicar(b, "grdDados$ctl03$btnPdf")
        Assert.Equal("application/pdf", b.ContentType)
        ' Viewing returns the stored bytes unchanged as application/pdf.
        Assert.Equal(pdf, b.Body)
        b.Get(Pagina)
        Clicar(b, "grdDados$ctl03$btnEliminarPdf")
        ' Deleting first asks for confirmation and keeps the document. lnkConfirmarEliminacao then
        ' removes it, and the attach button returns.
        Assert.Equal("Confirma eliminar documento?", b.Text("lblMsg"))
        Assert.NotNull(Db.Scalar("Select Imagem From ObjectosImagens"))
        b.PostBack("lnkConfirmarEliminacao")
        Assert.Null(Db.Scalar("Select Imagem From ObjectosImagens"))
        Assert.Contains("grdDados$ctl03$btnAnexarPdf", b.Html)
    End Sub

    ' Import table 5 (expense lines), file 1: column 1 the expense, 2 the date, 3 the rubric, 4 the amount; account C1.
    Const FicheiroDespesas As String = "Insert Into FixaImportacaoTabelas (Opcao, CodigoTabela, Tabela, Descricao) Values (38, 5, 'MeiosMateriaisSaidasLinhas', 'Despesas');
        Insert Into FixaImportacaoCampos (Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) Values (38, 5, 'Saida', 'Saída', -1, 1), (38, 5, 'Armazem', 'Armazém', -1, 0),
            (38, 5, 'Data', 'Data', -1, 2), (38, 5, 'CodigoMaterial', 'Código Material', 0, 0), (38, 5, 'Preco', 'Preço', 0, 1);"

    <Fact>
    Sub Importar_FicheiroDeDespesas()
        ' Links file 1 to the table: Saida, Data, CodigoMaterial and Preco come from file columns
        ' 1 to 4, Armazem is fixed at C1, and NumeroEmpregado has neither a column nor a value.
        Dim b = Abrir(FicheiroDespesas & "Insert Into ImportacaoTabelas (Opcao, CodigoTabela, NumeroFicheiro, DescricaoFicheiro, Ordem, Separador) Values (38, 5, 1, 'Banco', 1, ';');
            Insert Into ImportacaoCampos (Opcao, CodigoTabela, NumeroFicheiro, Campo, Ordem, Dados, Valor) Values (38, 5, 1, 'Saida', 1, '1', Null), (38, 5, 1, 'Armazem', 2, Null, 'C1'),
                (38, 5, 1, 'Data', 3, '2', Null), (38, 5, 1, 'CodigoMaterial', 4, '3', Null), (38, 5, 1, 'Preco', 5, '4', Null), (38, 5, 1, 'NumeroEmpregado', 1, Null, Null)")
        Clicar(b, "btnImportacaoDados")
        Assert.Contains(">Despesas - Banco</option>", Opcoes(b, "cboFicheiroImportacao"))
        ' One line, "1;06-02-2024;04001;1.150,50". The amount has a dot for thousands and a comma
        ' for decimals, and it is stored as 1150.5 under exit 1.
        EnviarFicheiro(b, "lnkConfirmarImportacaoFicheiro", "FileUploadFicheiroDados", "banco.csv", Text.Encoding.UTF8.GetBytes("1;06-02-2024;04001;1.150,50" & vbCrLf))
        Assert.Equal("03001 200.5, 04001 1150.5", Db.Scalar("Select string_agg(CodigoMaterial || ' ' || Preco, ', ' Order By CodigoMaterial) From MeiosMateriaisSaidasLinhas Where Saida=1"))
        ' The added line is listed under exit 1's date, 05-02-2024, with a balance of 1 299,50 − 1
        ' 150,50 = 149,00.
        Assert.Contains("05-02-2024|Água|1 150,50 €||149,00 €", Linhas(b))
    End Sub

    <Fact>
    Sub Importacao_ConfigurarFicheiroECampos()
        Dim b = Abrir(FicheiroDespesas)
        Clicar(b, "btnImportacaoDados")
        Clicar(b, "btnConfigurarImportacao")
        Clicar(b, "btnFicheiroImportacaoNovoRegisto", "txtFicheiroImportacao", "Banco", "cboCodigoTabelaImportacao", "5", "txtSeparadorColunas", ";")
        ' A new file takes number 1 and order 1 and keeps the typed separator.
        Assert.Equal("Banco 1 ;", Db.Scalar("Select DescricaoFicheiro || ' ' || Ordem || ' ' || Separador From ImportacaoTabelas Where Opcao=38 And CodigoTabela=5 And NumeroFicheiro=1"))
        b.PostBack("grdDadosImportacaoTabelas", Nothing, "Select$1")
        Enviar(b, "lnkTabelaImportacaoSubGravar", "cboCodigoCampoImportacao", "Preco", "txtColunaNumero", "4", "txtOrdenacaoCampo", "")
        ' Cells from 4 on read order, field description, column and ordering; Preco is saved as
        ' order 2 for column 4 with no ordering.
        Assert.Contains(b.Rows("grdDadosImportacaoTabelas"), Function(r) String.Join("|", r.Skip(4)) = "2|Preço|4|")
        b.PostBack("grdDadosImportacaoTabelas", Nothing, "Delete$1")
        ' After deleting row 1, only Preco remains among the file's fields, with order 2 and
        ' column 4.
        Assert.Equal("Preco 2 4", Db.Scalar("Select string_agg(Campo || ' ' || Ordem || ' ' || Dados, ', ') From ImportacaoCampos Where Opcao=38 And CodigoTabela=5 And NumeroFicheiro=1"))
    End Sub

    <Fact>
    Sub Importacao_TabelaDeConversaoDeCodigos()
        Dim b = Abrir("Insert Into FixaImportacaoTabelas (Opcao, CodigoTabela, Tabela, Descricao) Values (38, 1, 'MeiosMateriaisConversaoCodigos', 'Códigos');
            Insert Into ImportacaoTabelas (Opcao, CodigoTabela, NumeroFicheiro, DescricaoFicheiro, Ordem, Separador) Values (38, 1, 1, 'Banco', 1, ';');
            Insert Into MeiosMateriaisConversaoCodigos (Tipo, CodigoExterno, CodigoMaterial, NumeroEmpregado) Values (1, 'EDP', '03001', Null), (2, 'TRF', '02002', 2)")
        Clicar(b, "btnImportacaoDados")
        Clicar(b, "btnConfigurarImportacao")
        ' ctl02 is the first data row, the code of type 1.
        Const Linha As String = "grdDadosImportacaoMeiosMateriaisConfiguracao$ctl02$"
        Assert.Contains("<option selected=""selected"" value=""03001"">", Opcoes(b, Linha & "dropCodigoMaterial"))
        ' Each list in the row saves as soon as it changes, with no save button.
        Enviar(b, Linha & "dropCodigoMaterial", Linha & "dropCodigoMaterial", "04001")
        Enviar(b, Linha & "DropCondomino", Linha & "DropCondomino", "2")
        b.PostBack("grdDadosImportacaoMeiosMateriaisConfiguracao", Nothing, "Delete$1")
        ' Row 1, the code of type 2, is deleted; the type 1 code now maps to 04001 and condómino
        ' 2.
        Assert.Equal("1 EDP 04001 2", Db.Scalar("Select string_agg(Tipo || ' ' || CodigoExterno || ' ' || CodigoMaterial || ' ' || NumeroEmpregado, ', ') From MeiosMateriaisConversaoCodigos"))
    End Sub

    <Fact>
    Sub TabelasAuxiliares_ContasEEstrutura()
        Dim b = Abrir()
        ' The accounts table lists only the TipoArmazem 10 locations, so the new C3 is data row 2,
        ' after C1 and C2.
        Clicar(b, "btnTabelasAuxiliares")
        Enviar(b, "cboTabela", "cboTabela", "Localizacoes")
        Enviar(b, "lnkTabelaAuxiliarGravar", "txtCodigoTabelaAuxiliar", "C3", "txtDescricaoTabelaAuxiliar", "Conta prazo")
        Assert.Equal({"C3", "Conta prazo"}, b.Rows("grdDadosTabelasAuxiliares")(3).Skip(1))
        b.PostBack("grdDadosTabelasAuxiliares", Nothing, "Select$2")
        Assert.Equal("Conta prazo", b.FormFields()("txtDescricaoTabelaAuxiliar"))
        Enviar(b, "lnkTabelaAuxiliarGravar", "txtDescricaoTabelaAuxiliar", "Conta a prazo")
        ' The new account gets TipoArmazem 10 like the seeded ones, and saving again on the
        ' selected row renames it.
        Assert.Equal("Conta a prazo 10", Db.Scalar("Select Descricao || ' ' || TipoArmazem From Localizacoes Where Localizacao='C3'"))
        b.PostBack("grdDadosTabelasAuxiliares", Nothing, "Delete$2")
        Assert.Equal(0L, Db.Scalar("Select Count(*) From Localizacoes Where Localizacao='C3'"))
        Enviar(b, "cboTabela", "cboTabela", "MeiosMateriaisEstrutura")
        ' Data row 10 is structure code 11.
        b.PostBack("grdDadosTabelasAuxiliares", Nothing, "Select$10")
        Assert.Equal({"11", "Saldo para próximo ano"}, {"txtCodigoTabelaAuxiliar", "txtDescricaoTabelaAuxiliar"}.Select(Function(c) b.FormFields()(c)))
        Enviar(b, "lnkTabelaAuxiliarGravar", "txtDescricaoTabelaAuxiliar", "Saldo seguinte")
        Assert.Equal("Saldo seguinte", Db.Scalar("Select Descricao From MeiosMateriaisEstrutura Where Codigo='11'"))
        b.PostBack("grdDadosTabelasAuxiliares", Nothing, "Delete$10")
        ' Deleting code 11 leaves the other ten seeded structure rows.
        Assert.Equal(10L, Db.Scalar("Select Count(*) From MeiosMateriaisEstrutura Where Codigo<>'11'"))
        Assert.Equal(0L, Db.Scalar("Select Count(*) From MeiosMateriaisEstrutura Where Codigo='11'"))
    End Sub

    <Fact>
    Sub Filtros_NovoRenomearOrdenarActivarEApagar()
        Dim b = Abrir()
        Clicar(b, "btnTabelasAuxiliares")
        Clicar(b, "btnTabelaAuxiliarNovoFiltro", "txtDescricaoTabelaAuxiliar", "Rubrica")
        ' A new filter gets number 2 on option 38, marked for the web.
        Assert.Equal("38 Rubrica true", Db.Scalar("Select Opcao || ' ' || Descricao || ' ' || Web From OpcoesFiltros Where Filtro=2"))
        b.PostBack("grdDadosOpcoesFiltros", Nothing, "Select$1")
        Clicar(b, "btnTabelaAuxiliarAlterarFiltro", "txtDescricaoTabelaAuxiliar", "Por rubrica", "cboCampo1Ordenacao", "CodigoMaterial", "cboCampo1OrdenacaoTipo", "1")
        ' Sort type 1 stores the field followed by Desc.
        Assert.Equal("Por rubrica CodigoMaterial Desc", Db.Scalar("Select Descricao || ' ' || Ordenacao From OpcoesFiltros Where Filtro=2"))
        ' ctl03 is data row 1, the new filter, and its check box saves at once.
        Enviar(b, "grdDadosOpcoesFiltros$ctl03$chkFiltroActivo", "grdDadosOpcoesFiltros$ctl03$chkFiltroActivo", "on")
        Assert.Equal(True, Db.Scalar("Select Web From OpcoesFiltros Where Filtro=2"))
        b.PostBack("grdDadosOpcoesFiltros", Nothing, "Delete$1")
        Assert.Equal(0L, Db.Scalar("Select Count(*) From OpcoesFiltros Where Filtro=2"))
        ' Only the seeded filter "Descrição" remains.
        Assert.Equal({"Descrição"}, b.Rows("grdDadosOpcoesFiltros").Skip(1).Select(Function(r) r(1)))
    End Sub

    <Fact>
    Sub Filtros_LinhasNovaCampoOperadorConjuncaoAlterarEApagar()
        Dim b = Abrir("Insert Into OpcoesFiltros (Filtro, Opcao, Descricao, FiltroDefault, Web) Values (2, 38, 'Rubrica', 0, true)")
        Clicar(b, "btnTabelasAuxiliares")
        b.PostBack("grdDadosOpcoesFiltros", Nothing, "Select$1")
        ' Each btnNovoCampo adds a line to filter 2 with field, operator, value and conjunction;
        ' the second line has an empty conjunction.
        Clicar(b, "btnNovoCampo", "cboCamposOpcoesFiltros", "Descricao", "cboOperadores", "6", "txtValorOpcoesFiltros", "?", "cboCondicao", "2")
        Clicar(b, "btnNovoCampo", "cboCamposOpcoesFiltros", "CodigoMaterial", "cboOperadores", "1", "txtValorOpcoesFiltros", "03001", "cboCondicao", "")
        Const Linha As String = "grdDadosOpcoesFiltrosCampos$ctl04$"
        Assert.Contains("<option selected=""selected"" value=""CodigoMaterial"">", Opcoes(b, Linha & "dropOpcoesCampos"))
        ' Changing a list in the grid row saves that line's field, operator or conjunction at
        ' once.
        Enviar(b, Linha & "dropOpcoesCampos", Linha & "dropOpcoesCampos", "NumeroEmpregado")
        Enviar(b, Linha & "DropOperacao", Linha & "DropOperacao", "6")
        Enviar(b, Linha & "DropConjuncao", Linha & "DropConjuncao", "1")
        b.PostBack("grdDadosOpcoesFiltrosCampos", Nothing, "Select$2")
        Assert.Equal("03001", b.FormFields()("txtValorOpcoesFiltros"))
        ' Line 2 is changed and moved to 1.
        Clicar(b, "btnAlterarCampo", "txtContador", "1", "txtValorOpcoesFiltros", "2", "txtParenteses2", ")")
        ' The changed line takes Contador 1 and the other moves to 2. Parenteses2 follows the
        ' value, giving "2)".
        Assert.Equal("1 NumeroEmpregado 6 2) 1, 2 Descricao 6 ? 2", Db.Scalar("Select string_agg(Contador || ' ' || Campo || ' ' || Condicao || ' ' || Valor || Coalesce(Parenteses2, '') || ' ' || Conjuncao, ', ' Order By Contador) From OpcoesFiltrosLinhas Where Filtro=2"))
        ' With line 2 selected, line 1 is deleted: the change button stays, and with its line gone it changes nothing.
        b.PostBack("grdDadosOpcoesFiltrosCampos", Nothing, "Select$2")
        b.PostBack("grdDadosOpcoesFiltrosCampos", Nothing, "Delete$1")
        Assert.Equal("1 Descricao", Db.Scalar("Select string_agg(Contador || ' ' || Campo, ', ') From OpcoesFiltrosLinhas Where Filtro=2"))
        Assert.Contains("name=""btnAlterarCampo""", b.Html)
        Clicar(b, "btnAlterarCampo", "txtValorOpcoesFiltros", "3")
        Assert.Equal(200, b.Status)
        ' The change after the delete still answers 200 and leaves the remaining line's value "?".
        Assert.Equal("?", Db.Scalar("Select Valor From OpcoesFiltrosLinhas Where Filtro=2"))
    End Sub

    <Fact>
    Sub Rubricas_NovaAlterarTipoUnidadeEApagar()
        Dim b = Abrir("Insert Into UnidadesMovimentacao (Codigo, Descricao) Values (1, 'Litros')")
        Clicar(b, "btnTabelasAuxiliares")
        Enviar(b, "cboTabela", "cboTabela", "MeiosMateriais")
        ' The type list starts with the ordinary rubric (0), which asks for no condómino.
        Clicar(b, "btnNovoMaterial", "cboEstrutura", "03", "txtCodigoMaterial", "03002", "txtDescricaoMaterial", "Iluminação")
        ' Column 2 holds the rubric code, and Indice turns its position into a data row index.
        Dim i = Indice(b, "grdDadosMeiosMateriais", 2, "03002")
        b.PostBack("grdDadosMeiosMateriais", Nothing, "Select$" & i)
        Assert.Equal({"03", "03002", "Iluminação", "0"}, {"cboEstrutura", "txtCodigoMaterial", "txtDescricaoMaterial", "cboCodigoTipo"}.Select(Function(c) b.FormFields()(c)))
        Clicar(b, "btnAlterarMaterial", "txtDescricaoMaterial", "Iluminação comum")
        ' Grid rows are named ctl(n + 2), so data row 1 gives ctl03.
        Dim linha = "grdDadosMeiosMateriais$ctl" & (i + 2).ToString("00") & "$"
        Enviar(b, linha & "dropCodigoTipo", linha & "dropCodigoTipo", "7")
        Enviar(b, linha & "dropUnidades", linha & "dropUnidades", "1")
        ' The type and unit lists save at once, and structure 03 is kept.
        Assert.Equal("Iluminação comum 7 1 03", Db.Scalar("Select Descricao || ' ' || CodigoTipo || ' ' || Unidades || ' ' || CodigoEstrutura From MeiosMateriais Where CodigoMaterial='03002'"))
        b.PostBack("grdDadosMeiosMateriais", Nothing, "Delete$" & Indice(b, "grdDadosMeiosMateriais", 2, "03001"))
        ' Rubric 03001 has movements, so its delete is refused.
        Assert.Equal("Aviso: Não pode eliminar dados já associadas a movimentos.", b.Text("lblMsg"))
        b.PostBack("grdDadosMeiosMateriais", Nothing, "Delete$" & i)
        ' Deleting the new rubric leaves 03001 alone in structure 03.
        Assert.Equal("03001", Db.Scalar("Select string_agg(CodigoMaterial, ', ') From MeiosMateriais Where CodigoEstrutura='03'"))
        ' Closing the panel shows the ledger again.
        Enviar(b, "lnkTabelaAuxiliarMateriaisSair")
        Assert.NotEmpty(Linhas(b))
    End Sub
End Class
