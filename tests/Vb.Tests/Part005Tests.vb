Imports System.Collections.Generic

' Controlo1CentroCustoCategoria: hours control by cost centre, category and employee, driven over HTTP as the signed-in admin.
' Data: employee 2 (CC1 / CAT1) with normal hours on 4-8 March 2024, an overtime row on the 4th (code 1) and a justified
' absence on the 5th (code 10); the saved filter 1 asks for the period (01-03-2024 to 29-03-2024 by default).
Public Class Part005Tests

    Const Pagina As String = "Controlo1CentroCustoCategoria.aspx"

    Public Sub New()
        Db.Reset()
        ' Employee 3 has no IdObjecto and no schedule row, and in the seed only employee 2 has
        ' absences, overtime and punches.
        Db.Exec("INSERT INTO CentroCusto VALUES ('CC1', 'Centro Um'), ('CC2', 'Centro Dois');
            INSERT INTO Categorias VALUES ('CAT1', 'Categoria Um', 22, 5);
            INSERT INTO Pessoal (NumeroEmpregado, Nome, CentroCusto, Categoria, IdObjecto) VALUES (2, 'Ana Silva', 'CC1', 'CAT1', 50), (3, 'Rui Costa', 'CC2', 'CAT1', NULL);
            INSERT INTO OpcoesCampos (Opcao, Campo, Descricao, Tipo, Ocultar) VALUES (110, 'Horas', 'Horas', 0, 0), (110, 'Turnos', 'Turnos', 0, 0);
            INSERT INTO CoresGrelha VALUES (0, 'Normal', 255);
            INSERT INTO FixaDiasSemana VALUES (1, 'Domingo', -1), (2, 'Segunda', -1), (3, 'Terça', -1), (4, 'Quarta', -1), (5, 'Quinta', -1), (6, 'Sexta', -1), (7, 'Sábado', -1);
            INSERT INTO Horarios (Horario, Descricao, Abreviatura, TipoHorario, UnidadeTempo, HorasTurno, ToleranciaDia, HoraInicioDia, HoraFimDia, IntervaloActualizarHorario)
              VALUES (1, 'Normal', 'N', 1, '0', '1899-12-30 08:00', '1899-12-30 00:00', '1899-12-30 07:00', '1899-12-30 20:00', '1899-12-30 00:30');
            INSERT INTO HorariosPeriodos SELECT 1, d, 1, '1899-12-30 09:00', 0, '1899-12-30 00:00', '1899-12-30 17:00', 0, '1899-12-30 00:00', '1899-12-30 08:00', '1899-12-30 10:00' FROM generate_series(1, 6) d;
            INSERT INTO HorarioEmpregado (NumeroEmpregado, DataVigor, Horario) VALUES (2, '2024-01-01', 1);
            INSERT INTO DiasProcEmpregado SELECT e, d, extract(dow FROM d)::int + 1, 1, 1, 0, 0, 2 FROM generate_series('2024-03-04'::timestamp, '2024-03-08', '1 day') d, (VALUES (2), (3)) AS x(e);
            INSERT INTO HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, DataFim, Horas, HorasNormais, UnidadeTempo)
              SELECT 0, e, d + interval '9 hour', d, d + interval '17 hour', '1899-12-30 08:00', '1899-12-30 08:00', '0' FROM generate_series('2024-03-04'::timestamp, '2024-03-08', '1 day') d, (VALUES (2), (3)) AS x(e);
            INSERT INTO Faltas (CodigoFalta, Descricao, Abreviatura, TipoFalta, ServicoExterno, UnidadeTempo, Web) VALUES (10, 'Doença', 'D', 1, 0, '0', -1), (11, 'Formação', 'F', 1, 0, '0', -1), (12, 'Atraso', 'A', 1, 0, '0', -1);
            INSERT INTO Atrasos (CodigoFalta) VALUES (12);
            INSERT INTO EspecialidadesEscaloes (Escalao, Descricao, Abreviatura, PercentagemBH, Web) VALUES (1, 'Extra 50%', 'E50', 1, -1), (2, 'Extra 100%', 'E100', 1, -1);
            INSERT INTO JustificacaoExtras (JustificacaoExtra, Descricao, Filtro, Valor) VALUES (1, 'Aprovado', 0, 0), (2, 'Recusado', 0, 0);
            INSERT INTO CaracteristicasGrupos VALUES (1, 46); INSERT INTO CaracteristicasTipo VALUES (1, 1); INSERT INTO CaracteristicasTipoTabelas VALUES (1, 1, 'Confirmada'), (2, 1, 'Recusada');
            INSERT INTO HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, DataFim, Horas, CodigoFalta, CodigoExtra) VALUES
              (1, 2, '2024-03-05 09:00', '2024-03-05', '2024-03-05 17:00', '1899-12-30 08:00', 10, NULL), (2, 2, '2024-03-04 17:00', '2024-03-04', '2024-03-04 19:00', '1899-12-30 02:00', NULL, 1);
            INSERT INTO Ponto (NumeroEmpregado, Data, DataHora, Anulado) VALUES (2, '2024-03-04', '2024-03-04 09:00', 0), (2, '2024-03-04', '2024-03-04 17:00', 0), (2, '2024-03-05', '2024-03-05 09:00', 0);
            INSERT INTO OpcoesFiltros (Filtro, Opcao, Descricao, FiltroDefault, Web) VALUES (1, 110, 'Centro Custo', 0, true), (5, 110, 'Só CC2', 0, true);
            INSERT INTO OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) VALUES (1, 1, 110, 6, 'CentroCusto', '?', 0), (1, 2, 110, 6, 'Categoria', '?', 0),
              (1, 3, 110, 7, 'NumeroEmpregado', '?', 0), (1, 4, 110, 3, 'Data', '?', 0), (1, 5, 110, 4, 'Data', '?', NULL), (5, 1, 110, 1, 'CentroCusto', 'CC2', 0);
            INSERT INTO OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, Contador, Campo, Valor, LinhasPagina, PaginacaoPosicao, PaginacaoTipo, Visualizacao, FiltroDefault)
              SELECT 1, 1, c, 'x', CASE c WHEN 4 THEN '01-03-2024' WHEN 5 THEN '29-03-2024' END, 20, 0, 2, 1, 0 FROM generate_series(1, 5) c")
    End Sub

    ''' <summary>Opens the page in view vis with the period ending on fim (the first search runs on opening).</summary>
    Private Function Abrir(Optional vis As Integer = 1, Optional fim As String = "29-03-2024") As Browser
        Db.Exec("UPDATE OpcoesFiltrosLinhasValores SET Visualizacao = @p0, Valor = CASE Contador WHEN 5 THEN @p1 ELSE Valor END", vis, fim)
        Dim b As New Browser()
        b.Get(Pagina)
        Assert.Equal(200, b.Status)
        Return b
    End Function

    ''' <summary>Opens the page and selects employee 2: cost centre, category, employee (tree: the employee row).</summary>
    Private Function Empregado(Optional vis As Integer = 1, Optional fim As String = "29-03-2024") As Browser
        Dim b = Abrir(vis, fim)
        ' Views 3 and 4 show one tree grid, where row index 2 is the employee under CC1 and CAT1;
        ' other views need the three grids selected in turn.
        If vis = 3 Or vis = 4 Then
            b.PostBack("grdDadosCentroCusto", Nothing, "Select$2")
        Else
            b.PostBack("grdDadosCentrosCusto", Nothing, "Select$0")
            b.PostBack("grdDadosCategorias", Nothing, "Select$0")
            b.PostBack("grdDadosPessoal", Nothing, "Select$0")
        End If
        ' Every path must end with employee 2 in edit, so a drifted row index fails here.
        Assert.Equal("Empregado: 2 - Ana Silva", b.Text("lblEmpregadoEmEdicao"))
        Return b
    End Function

    Private Shared Function Campos(ParamArray pares() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' The loop stops at Length - 2, so an unpaired last name is ignored instead of throwing,
        ' and a repeated name keeps its last value.
        For i As Integer = 0 To pares.Length - 2 Step 2 : d(pares(i)) = pares(i + 1) : Next
        Return d
    End Function

    ''' <summary>Clicks an image button (posts its .x/.y) with other changed fields.</summary>
    Private Shared Sub Imagem(b As Browser, nome As String, ParamArray pares() As String)
        ' The coordinates are written after the pairs, so they win over a pair with the same name.
        ' Unlike Abrir, no status is checked here.
        Dim d = Campos(pares) : d(nome & ".x") = "1" : d(nome & ".y") = "1"
        b.Click(nome, d)
    End Sub

    ''' <summary>Changes a field that posts back by itself (a list or a check box).</summary>
    Private Shared Sub Mudar(b As Browser, nome As String, valor As String)
        ' Only the field itself is posted as changed.
        b.PostBack(nome, Campos(nome, valor))
    End Sub

    Private Shared Function Valor(sql As String) As String
        ' Concatenating with an empty string turns Nothing into "" and any other value into its
        ' .NET string. A Postgres boolean returned directly therefore reads "True" or "False",
        ' while one converted inside SQL, as in concat_ws, reads "t" or "f".
        Return Db.Scalar(sql) & ""
    End Function

    Private Shared Sub SemAdministrador(codigosConfirmacao As String)
        ' Every user loses administrator rights, and user 1 gets one permission row on each of
        ' options 52, 53, 54, 55 and 63, with Valor set to the given code list such as "1,2", "2"
        ' or empty.
        Db.Exec("UPDATE Utilizadores SET Administrador = 0; INSERT INTO PermissoesUtilizador (NumeroEmpregado, Opcao, Valor) SELECT 1, o, @p0 FROM unnest(ARRAY[52, 53, 54, 55, 63]) o", codigosConfirmacao)
    End Sub

    Private Shared Sub MesFechado()
        ' Sets Situacao 2 on March 2024, the month in which all seeded hours fall; callers expect
        ' changes in that month to be refused.
        Db.Exec("INSERT INTO MesesAberturaFecho (Ano, Mes, Situacao) VALUES (2024, 3, 2)")
    End Sub

    ' --- Jobs -----------------------------------------------------------------------------------------------------

    <Fact>
    Public Sub Abrir_pesquisa_os_centros_de_custo_e_avisa_processamento_pendente()
        ' An event of type 12 still 'A processar' makes the page warn on opening.
        Db.Exec("INSERT INTO sisEventos (TipoEvento, Situacao) VALUES (12, 'A processar')")
        Dim b = Abrir()
        Assert.Contains("Situação: A processar", b.Text("lblMsg"))
        ' CC1 holds only employee 2, so 40:00 is the five seeded days of 8:00.
        Assert.Equal({"Select", "CC1 - Centro Um", "0", "40:00", "40:00", "0", "5", "5", ""}, b.Rows("grdDadosCentrosCusto")(1))
        Assert.Equal("20", b.FormFields()("txtLinhasPagina"))
        ' Opening the page a second time must not add another 'Centro Custo' filter beside the
        ' seeded one.
        Abrir()
        Assert.Equal(1L, Db.Scalar("SELECT count(*) FROM OpcoesFiltros WHERE Descricao = 'Centro Custo'"))
    End Sub

    <Fact>
    Public Sub Filtro_guardado_e_pesquisa()
        Dim b = Abrir()
        ' The three rows are the header, CC1 and CC2.
        Assert.Equal(3, b.Rows("grdDadosCentrosCusto").Count)
        ' Filter 5 has the fixed condition CentroCusto = CC2, so it needs no prompt.
        Mudar(b, "txtFiltro", "5")
        Assert.Equal({"CC2 - Centro Dois"}, b.Rows("grdDadosCentrosCusto").Skip(1).Select(Function(r) r(1)))
        Mudar(b, "txtFiltro", "1")
        ' Back on filter 1, the first prompt takes the cost centre, and Pesquisar5 runs the
        ' search.
        Imagem(b, "Pesquisar5", "txtFiltroValor1", "CC1")
        Assert.Equal({"CC1 - Centro Um"}, b.Rows("grdDadosCentrosCusto").Skip(1).Select(Function(r) r(1)))
        ' An unknown centre leaves the grid empty and sets the no-records message.
        Imagem(b, "Pesquisar5", "txtFiltroValor1", "CC9")
        Assert.Equal("Não existem registos para o filtro indicado", b.Text("lblMsg"))
    End Sub

    <Fact>
    Public Sub Desce_de_centro_de_custo_a_categoria_e_empregado()
        Dim b = Abrir()
        ' Select$0 picks the first data row, which Rows holds at index 1.
        b.PostBack("grdDadosCentrosCusto", Nothing, "Select$0")
        Assert.Equal("CAT1 - Categoria Um", b.Rows("grdDadosCategorias")(1)(1))
        b.PostBack("grdDadosCategorias", Nothing, "Select$0")
        Assert.Contains("2 - Ana Silva", b.Rows("grdDadosPessoal")(1)(1))
    End Sub

    <Fact>
    Public Sub Arvore_de_centros_de_custo_e_seleccao_do_empregado()
        Dim b = Abrir(3)
        ' The tree puts each level in its own column: CC1 in column 1 with columns 2 and 3 blank,
        ' CAT1 in column 2 on the next row, and the employee in column 3.
        Assert.Equal({"CC1 - Centro Um", "", ""}, b.Rows("grdDadosCentroCusto")(1).Skip(1).Take(3))
        Assert.Equal("CAT1 - Categoria Um", b.Rows("grdDadosCentroCusto")(2)(2))
        Assert.Contains("Ana Silva", b.Rows("grdDadosCentroCusto")(3)(3))
        b.PostBack("grdDadosCentroCusto", Nothing, "Select$2")
        Assert.Equal("Empregado: 2 - Ana Silva", b.Text("lblEmpregadoEmEdicao"))
        ' The three rows are the header plus the overtime on the 4th and the absence on the 5th.
        Assert.Equal(3, b.Rows("grdDadosFaltasExtras").Count)
    End Sub

    <Fact>
    Public Sub Empregado_mostra_ausencias_extras_e_detalhe_diario()
        ' View 5 lists absences and overtime by day.
        Dim b = Empregado(5)
        Dim linhas = b.Rows("grdDadosFaltasExtrasPonto")
        Assert.Equal(3, linhas.Count)
        Assert.EndsWith(" 04-03-2024", linhas(1)(1))
        Assert.EndsWith(" 05-03-2024", linhas(2)(1))
        b.PostBack("lnkEmpregadoDetalhe")
        ' The six rows are the header plus one row for each seeded day, 4 to 8 March.
        Assert.Equal(6, b.Rows("grdDadosPessoalDetalhe").Count)
        Assert.EndsWith(" 04-03-2024", b.Rows("grdDadosPessoalDetalhe")(1)(1))
    End Sub

    <Fact>
    Public Sub Valida_horas_normais_do_empregado()
        ' Only the absence is validated beforehand; the overtime row stays unvalidated, and the
        ' validation still goes through.
        Db.Exec("UPDATE HorasEmpregado SET Validado = -1 WHERE TipoHora = 1")
        Dim b = Empregado()
        ' ctl02 is employee 2's row, and checking it validates all five normal-hour rows.
        Mudar(b, "grdDadosPessoal$ctl02$chkValidado", "on")
        Assert.Equal("5", Valor("SELECT count(*) FROM HorasEmpregado WHERE TipoHora = 0 AND NumeroEmpregado = 2 AND Validado = -1"))
    End Sub

    <Fact>
    Public Sub Valida_ausencia_e_depois_todas_do_periodo()
        Dim b = Empregado(5)
        ' ctl03 is the 05-03 absence; -1| shows the absence validated and the overtime still null.
        Mudar(b, "grdDadosFaltasExtrasPonto$ctl03$chkValidadoFaltasExtras", "on")
        Assert.Equal("-1|", Valor("SELECT string_agg(coalesce(Validado::text, ''), '|' ORDER BY TipoHora) FROM HorasEmpregado WHERE TipoHora IN (1, 2)"))
        ' The bulk button also validates the remaining overtime.
        Imagem(b, "btnValidarFaltasExtras")
        Assert.Equal("-1|-1", Valor("SELECT string_agg(coalesce(Validado::text, ''), '|' ORDER BY TipoHora) FROM HorasEmpregado WHERE TipoHora IN (1, 2)"))
    End Sub

    <Fact>
    Public Sub Altera_codigos_de_ausencia_e_extra_e_justifica_extra()
        Dim b = Empregado()
        ' In this grid ctl02 is the overtime and ctl03 is the absence.
        Mudar(b, "grdDadosFaltasExtras$ctl03$dropFaltas", "11")
        ' The justification is posted blank together with the new overtime code.
        b.PostBack("grdDadosFaltasExtras$ctl02$dropExtras", Campos("grdDadosFaltasExtras$ctl02$dropExtras", "2", "grdDadosFaltasExtras$ctl02$dropJustificacao", ""))
        ' Picking justification 1 also validates the row, giving 2|1|-1.
        Mudar(b, "grdDadosFaltasExtras$ctl02$dropJustificacao", "1")
        Assert.Equal("11", Valor("SELECT CodigoFalta FROM HorasEmpregado WHERE TipoHora = 1"))
        Assert.Equal("2|1|-1", Valor("SELECT concat_ws('|', CodigoExtra, JustificacaoExtra, Validado) FROM HorasEmpregado WHERE TipoHora = 2"))
        ' In the daily view, with its justification column shown, the blank justification clears it.
        Db.Exec("INSERT INTO OpcoesCamposCategoria (Opcao, Categoria, Campo, Descricao, Ocultar) VALUES (113, 'CAT1', 'HorasNormaisEfectuadas', 'Normais', 0)")
        ' ctl02 in the daily grid is the 04-03 overtime. concat_ws skips NULLs, so 2|0 means code
        ' 2, justification cleared and Validado back to 0.
        Mudar(Empregado(5), "grdDadosFaltasExtrasPonto$ctl02$dropJustificacao", "")
        Assert.Equal("2|0", Valor("SELECT concat_ws('|', CodigoExtra, JustificacaoExtra, Validado) FROM HorasEmpregado WHERE TipoHora = 2"))
    End Sub

    <Fact>
    Public Sub Confirma_ausencia_com_codigo_autorizado()
        ' As administrator, any code is accepted, and confirming also validates, giving 2|-1.
        Mudar(Empregado(), "grdDadosFaltasExtras$ctl03$dropConfirmacao", "2")
        Assert.Equal("2|-1", Valor("SELECT concat_ws('|', ConfirmacaoFalta, Validado) FROM HorasEmpregado WHERE TipoHora = 1"))
        ' With codes 1,2 allowed, the non-administrator can confirm with code 1.
        SemAdministrador("1,2")
        Dim b = Empregado()
        Mudar(b, "grdDadosFaltasExtras$ctl03$dropConfirmacao", "1")
        Assert.Equal("1|-1", Valor("SELECT concat_ws('|', ConfirmacaoFalta, Validado) FROM HorasEmpregado WHERE TipoHora = 1"))
    End Sub

    <Fact>
    Public Sub Elimina_extra_e_ausencia_justificada_com_dois_cliques()
        Dim b = Empregado()
        ' The overtime is removed on the first Delete, with no confirmation.
        b.PostBack("grdDadosFaltasExtras", Nothing, "Delete$0")
        Assert.Equal("0", Valor("SELECT count(*) FROM HorasEmpregado WHERE TipoHora = 2"))
        ' Row 0 is now the justified absence, which asks for a second click and is still present
        ' after this one.
        b.PostBack("grdDadosFaltasExtras", Nothing, "Delete$0")
        Assert.Contains("Voltar a clicar", b.Text("lblMsgFaltasExtras"))
        Assert.Equal("1", Valor("SELECT count(*) FROM HorasEmpregado WHERE TipoHora = 1"))
        b.PostBack("grdDadosFaltasExtras", Nothing, "Delete$0")
        Assert.Equal("0", Valor("SELECT count(*) FROM HorasEmpregado WHERE TipoHora = 1"))
    End Sub

    <Fact>
    Public Sub Notas_e_pdf_da_ausencia()
        Dim b = Empregado(5)
        ' ctl03 in the daily grid is the 05-03 absence. Its notes are stored against the
        ' employee's IdObjecto 50, TipoImagem 42 and the absence start time.
        Imagem(b, "grdDadosFaltasExtrasPonto$ctl03$btnNotas")
        Dim pdf = Text.Encoding.ASCII.GetBytes("%PDF-1.4 atestado")
        ' The note and the uploaded file go in one post, with the file under FileUploadFaltas.
        b.Click("lnkGravarNotas", Campos("txtNotas", "Atestado médico"), "FileUploadFaltas", "atestado.pdf", pdf)
        Assert.Equal("Atestado médico|t", Valor("SELECT concat_ws('|', Memo, Imagem IS NOT NULL) FROM ObjectosImagens WHERE IdObjecto = 50 AND TipoImagem = 42 AND Data = '2024-03-05 09:00'"))
        Imagem(b, "grdDadosFaltasExtrasPonto$ctl03$btnPdf")
        ' The download returns the uploaded bytes unchanged.
        Assert.Equal(pdf, b.Body)
        b = Empregado(5)
        Imagem(b, "grdDadosFaltasExtrasPonto$ctl03$btnNotas")
        ' Saving again with nothing posted keeps the stored note.
        b.Click("lnkGravarNotas")
        Assert.Equal("Atestado médico", Valor("SELECT Memo FROM ObjectosImagens WHERE IdObjecto = 50"))
        Imagem(b, "grdDadosFaltasExtrasPonto$ctl03$btnNotas")
        Imagem(b, "btnEliminarPdf")
        ' Deleting the PDF clears Imagem but keeps the row, so the check reads False rather than
        ' empty.
        Assert.Equal("False", Valor("SELECT Imagem IS NOT NULL FROM ObjectosImagens WHERE IdObjecto = 50"))
        ' The absences grid shows the note as written.
        Db.Exec("UPDATE ObjectosImagens SET Memo = 'Atestado <3 dias> & baixa' WHERE IdObjecto = 50")
        ' Rows gives the cell text, so the note is matched with its <, > and & as stored.
        Assert.Contains(Empregado().Rows("grdDadosFaltasExtras"), Function(r) r.Contains("Atestado <3 dias> & baixa"))
    End Sub

    <Fact>
    Public Sub Folga_na_primeira_semana_desconta_um_turno()
        Db.Exec("INSERT INTO OpcoesCamposCategoria (Opcao, Categoria, Campo, Descricao, Ocultar) VALUES (110, 'CAT1', 'HorasTeoricas', 'Turnos teóricos', 0);
            INSERT INTO HorasEmpregadoMesPrevisto (NumeroEmpregado, Ano, Mes, HorasMes) VALUES (2, 2024, 3, 20)")
        ' The period runs to 31 March, covering the whole month.
        Dim b = Abrir(1, "31-03-2024")
        b.PostBack("grdDadosCentrosCusto", Nothing, "Select$0")
        b.PostBack("grdDadosCategorias", Nothing, "Select$0")
        ' Opening the category replaces the forecast 20 with 22, the category's HorasTurnosMes.
        Assert.Equal("22", Valor("SELECT HorasMes FROM HorasEmpregadoMesPrevisto WHERE NumeroEmpregado = 2 AND Ano = 2024 AND Mes = 3"))
        ' btnMenos takes one turn off and records the first-week day off: 22 − 1 = 21, with
        ' FolgaPrimeiraSemana 1.
        b.Click("grdDadosPessoal$ctl02$btnMenos")
        Assert.Equal("21|1", Valor("SELECT concat_ws('|', HorasMes, FolgaPrimeiraSemana) FROM HorasEmpregadoMesPrevisto WHERE NumeroEmpregado = 2 AND Ano = 2024 AND Mes = 3"))
        ' The button then shows F, with the value and the id accepted in either order.
        Assert.Matches("btnMenos""[^>]*value=""F""|value=""F""[^>]*btnMenos", b.Html)
    End Sub

    <Fact>
    Public Sub Reprocessa_o_empregado()
        Dim b = Empregado()
        ' Reprocessing flags the employee with Processar -1.
        Imagem(b, "lnkProcessar")
        Assert.Equal("-1", Valor("SELECT Processar FROM Pessoal WHERE NumeroEmpregado = 2"))
    End Sub

    <Fact>
    Public Sub Picagens_com_ligacoes_de_edicao_e_cor()
        ' The 4th gets 7:30 of normal hours instead of 8:00, and the 5th gets a type-6 row of 1:30
        ' with sign 1, alongside a new Faltas code of type 4.
        Db.Exec("UPDATE HorasEmpregado SET Horas = '1899-12-30 07:30' WHERE TipoHora = 0 AND NumeroEmpregado = 2 AND Data = '2024-03-04';
            INSERT INTO Faltas (CodigoFalta, Descricao, TipoFalta) VALUES (13, 'Compensação', 4);
            INSERT INTO HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas, Sinal) VALUES (6, 2, '2024-03-05', '2024-03-05', '1899-12-30 01:30', 1)")
        Dim b = Empregado(2)
        Dim linhas = b.Rows("grdDadosPonto")
        Assert.Equal({"0:00", "1:30"}, {linhas(1).Last(), linhas(2).Last()})
        Assert.Equal("-0:30", linhas(3)(6))
        ' &amp; is turned back into & so the expected link can be written plainly; the 09:00 punch
        ' of the 4th links to its edit in red.
        Assert.Contains("acc=editarPonto&Filtro=1&NumeroEmpregado=2&DataHoraEdicao=04-03-2024 09:00' style='text-decoration: none' ><font color='#FF0000'>09:00</font>", b.Html.Replace("&amp;", "&"))
        ' A link that carries only the date shows ____ in place of a time.
        Assert.Contains("DataHoraEdicao=05-03-2024' style='text-decoration: none'><font color='#FF0000'>____</font>", b.Html.Replace("&amp;", "&"))
    End Sub

    <Fact>
    Public Sub Responsavel_de_centro_de_custo_ve_so_as_picagens_dos_seus_centros()
        ' With no codes and no administrator, the punches shown depend on the cost centres
        ' assigned to the user.
        SemAdministrador("")
        ' User 1 is assigned CC1 only, and employee 3 of CC2 gets an 08:00 punch that must stay
        ' hidden.
        Db.Exec("INSERT INTO PessoalCentrosCusto VALUES (1, 'CC1'); INSERT INTO Ponto (NumeroEmpregado, Data, DataHora, Anulado) VALUES (3, '2024-03-04', '2024-03-04 08:00', 0)")
        Dim b = Abrir(4)
        b.PostBack("grdDadosCentroCusto", Nothing, "Select$0")
        Assert.Contains(b.Rows("grdDadosPonto"), Function(r) r.Contains("09:00"))
        ' Row index 3 lies past CC1's rows, and the 08:00 punch of CC2 is not listed.
        b.PostBack("grdDadosCentroCusto", Nothing, "Select$3")
        Assert.DoesNotContain(b.Rows("grdDadosPonto"), Function(r) r.Contains("08:00"))
    End Sub

    <Fact>
    Public Sub Horarios_periodos_e_edicao()
        ' Adds a holiday on 1 March and a colour Lime, 65280, for the colour picker.
        Db.Exec("INSERT INTO Feriados VALUES ('2024-03-01', 'Feriado'); INSERT INTO FixaCores (ID, Cor, Codigo) VALUES (1, 'Lime', 65280)")
        Dim b = Empregado()
        Imagem(b, "lnkHorarios")
        Assert.Contains("Normal", b.Rows("grdDadosHorarios")(1)(1))
        b.PostBack("grdDadosHorarios", Nothing, "Select$0")
        Assert.Equal("Normal", b.FormFields()("txtHorariosHorarioDesc"))
        ' The seven rows are the header plus six periods, one for each seeded day 1 to 6.
        Assert.Equal(7, b.Rows("grdDadosHorariosPeriodos").Count)
        Imagem(b, "btnCor")
        ' The first colour, 65280, is picked before the renamed schedule is saved.
        b.PostBack("grdDadosCores", Nothing, "Select$0")
        b.PostBack("lnkGravarHorarios", Campos("txtHorariosHorarioDesc", "Diurno"))
        Assert.Equal("Diurno|65280", Valor("SELECT concat_ws('|', Descricao, CorTexto) FROM Horarios WHERE Horario = 1"))
        ' With the end date cleared the period runs to today, so every weekday's periods show.
        b = Empregado()
        ' txtFiltroValor5 is the period end, posted empty with the click.
        Imagem(b, "lnkHorarios", "txtFiltroValor5", "")
        b.PostBack("grdDadosHorarios", Nothing, "Select$0")
        Assert.Equal(7, b.Rows("grdDadosHorariosPeriodos").Count)
    End Sub

    <Fact>
    Public Sub Tabelas_auxiliares_grava_e_elimina_categoria()
        Dim b = Abrir()
        Imagem(b, "lnkTabelasAuxiliares")
        ' The auxiliary table opens on categories.
        Assert.Equal("CAT1", b.Rows("grdDadosTabelaAuxiliar")(1)(1))
        b.PostBack("grdDadosTabelaAuxiliar", Nothing, "Select$0")
        ' Saving the selected category unchanged keeps 22 and 5.
        b.PostBack("lnkTabelaAuxiliarGravar")
        Assert.Equal("22|5", Valor("SELECT concat_ws('|', HorasTurnosMes, HorasTurnosSemana) FROM Categorias WHERE Categoria = 'CAT1'"))
        ' An empty description is refused, with the message shown in lblMsg2.
        b.PostBack("lnkTabelaAuxiliarGravar", Campos("txtDescricaoTabelaAuxiliar", ""))
        Assert.Equal("É necessário indicar uma descrição.", b.Text("lblMsg2"))
        b.PostBack("lnkTabelaAuxiliarGravar", Campos("txtCodigoTabelaAuxiliar", "CAT9", "txtDescricaoTabelaAuxiliar", "Nova", "txtTurnosMesTabelaAuxiliar", "20,5", "txtTurnosSemanaTabelaAuxiliar", "5"))
        ' 20,5 is read with a comma decimal and stored as 20.5.
        Assert.Equal("Nova|20.5|5", Valor("SELECT concat_ws('|', Descricao, HorasTurnosMes, HorasTurnosSemana) FROM Categorias WHERE Categoria = 'CAT9'"))
        ' Delete$1, the second row, removes CAT9 at once.
        b.PostBack("grdDadosTabelaAuxiliar", Nothing, "Delete$1")
        Assert.Equal("0", Valor("SELECT count(*) FROM Categorias WHERE Categoria = 'CAT9'"))
        Mudar(b, "cboTabela", "CentroCusto")
        Assert.Equal("CC1", b.Rows("grdDadosTabelaAuxiliar")(1)(1))
        ' A colour row is inserted with its colour, and a second save changes it.
        Mudar(b, "cboTabela", "CoresGrelha")
        ' Code -33 is new, so this save inserts a row with colour 65280.
        b.PostBack("lnkTabelaAuxiliarGravar", Campos("txtCodigoTabelaAuxiliar", "-33", "txtDescricaoTabelaAuxiliar", "Rejeitada", "txtCorTabelaAuxiliar", "65280"))
        Assert.Equal("Rejeitada|65280", Valor("SELECT concat_ws('|', Descricao, Cor) FROM CoresGrelha WHERE Codigo = -33"))
        b = Abrir()
        Imagem(b, "lnkTabelasAuxiliares")
        Mudar(b, "cboTabela", "CoresGrelha")
        ' Select$0 reaches -33, which is listed ahead of the seeded code 0.
        b.PostBack("grdDadosTabelaAuxiliar", Nothing, "Select$0")
        ' Only the colour is posted, and the description stays Rejeitada.
        b.PostBack("lnkTabelaAuxiliarGravar", Campos("txtCorTabelaAuxiliar", "255"))
        Assert.Equal("Rejeitada|255", Valor("SELECT concat_ws('|', Descricao, Cor) FROM CoresGrelha WHERE Codigo = -33"))
    End Sub

    <Fact>
    Public Sub Opcoes_dos_campos_oculta_renomeia_e_desconto_BH()
        Dim b = Abrir()
        Imagem(b, "btnOpcoesCampos")
        ' ctl02 is Horas, and checking Ocultar hides it.
        Mudar(b, "grdDadosOpcoesCampos$ctl02$chkOcultar", "on")
        b.PostBack("grdDadosOpcoesCampos", Nothing, "Select$1")
        ' Select$1, the second field (Turnos), is renamed.
        b.PostBack("lnkOpcoesCamposGravar", Campos("TxtCampoColunaOpcoesCampos", "Turnos mês"))
        ' Ordered by Campo, Horas is hidden (-1) and Turnos is shown (0) with its new name.
        Assert.Equal("-1|Horas;0|Turnos mês", Valor("SELECT string_agg(Ocultar || '|' || Descricao, ';' ORDER BY Campo) FROM OpcoesCampos WHERE Opcao = 110"))
        b.PostBack("grdDadosCentrosCusto", Nothing, "Select$0")
        b.PostBack("grdDadosCategorias", Nothing, "Select$0")
        ' With a category selected, the personnel options act on OpcoesCamposCategoria for option
        ' 110 and CAT1.
        Imagem(b, "btnOpcoesCamposPessoal")
        Mudar(b, "grdDadosOpcoesCampos$ctl02$chkInserirDescontoBH", "on")
        ' ctl02 in this list is BancoHorasAcumulado.
        Assert.Equal("-1", Valor("SELECT InserirDescontoBH FROM OpcoesCamposCategoria WHERE Opcao = 110 AND Categoria = 'CAT1' AND Campo = 'BancoHorasAcumulado'"))
        ' In the daily view, after the personnel options, the absences/extras options (option 113) hide their own field.
        Db.Exec("INSERT INTO OpcoesCamposCategoria (Opcao, Categoria, Campo, Descricao, Ocultar) VALUES (113, 'CAT1', 'HorasNormaisEfectuadas', 'Normais', 0)")
        b = Empregado(5)
        Imagem(b, "btnOpcoesCamposPessoal")
        ' The absences/extras button is reached from the personnel options.
        Imagem(b, "btnOpcoesCamposFaltasExtras")
        Mudar(b, "grdDadosOpcoesCampos$ctl02$chkOcultar", "on")
        Assert.Equal("-1", Valor("SELECT Ocultar FROM OpcoesCamposCategoria WHERE Opcao = 113 AND Campo = 'HorasNormaisEfectuadas'"))
    End Sub

    <Fact>
    Public Sub Grava_opcoes_de_visualizacao()
        Dim b = Abrir()
        ' View 3 and 15 lines per page are posted with the save button.
        Imagem(b, "btnGravarOpcoes", "cboVisualizacao", "3", "txtLinhasPagina", "15")
        ' DISTINCT yields a single value, so every saved-value row of filter 1 took the same
        ' settings.
        Assert.Equal("3|15", Valor("SELECT DISTINCT Visualizacao || '|' || LinhasPagina FROM OpcoesFiltrosLinhasValores WHERE Filtro = 1"))
        b = New Browser()
        ' A fresh browser reads the saved options back.
        b.Get(Pagina)
        Assert.Equal({"3", "15"}, {b.FormFields()("cboVisualizacao"), b.FormFields()("txtLinhasPagina")})
    End Sub

    <Fact>
    Public Sub Fecha_o_painel_de_ausencias()
        Dim b = Empregado()
        b.PostBack("lnkFaltasExtrasSair")
        Assert.DoesNotContain("grdDadosFaltasExtras", b.Html)
        ' The edit label is no longer rendered, so Text gives null.
        Assert.Null(b.Text("lblEmpregadoEmEdicao"))
        Assert.Contains("Ana Silva", b.Rows("grdDadosPessoal")(1)(1))
    End Sub

    ' --- Rules ----------------------------------------------------------------------------------------------------

    <Fact>
    Public Sub Mes_fechado_recusa_alterar_eliminar_e_reprocessar()
        Dim b = Empregado()
        ' The month is closed after the page is open, so the employee stays selected and each
        ' action meets the closed-month check.
        MesFechado()
        Mudar(b, "grdDadosFaltasExtras$ctl03$dropFaltas", "11")
        Assert.Equal("Não pode alterar dados em meses fechados.", b.Text("lblMsg"))
        b.PostBack("grdDadosFaltasExtras", Nothing, "Delete$0")
        ' Delete has its own message, shown on the absences panel.
        Assert.Equal("Não pode Eliminar dados em meses fechados.", b.Text("lblMsgFaltasExtras"))
        Imagem(b, "lnkProcessar")
        Assert.Equal("Não pode reprocessar dados em meses fechados.", b.Text("lblMsg"))
        ' concat_ws skips NULLs, so 10|2 means code 10 unchanged, both rows still present and
        ' Processar still null.
        Assert.Equal("10|2", Valor("SELECT concat_ws('|', (SELECT CodigoFalta FROM HorasEmpregado WHERE TipoHora = 1), (SELECT count(*) FROM HorasEmpregado WHERE TipoHora IN (1, 2)), (SELECT Processar FROM Pessoal WHERE NumeroEmpregado = 2))"))
    End Sub

    <Fact>
    Public Sub Proprios_registos_nao_se_confirmam_nem_justificam()
        ' Every user is now employee 2, so the rows in edit are the user's own.
        Db.Exec("UPDATE Utilizadores SET NumeroEmpregado = 2")
        Dim b = Empregado()
        Mudar(b, "grdDadosFaltasExtras$ctl03$dropConfirmacao", "1")
        Assert.Equal("Confirmação não autorizada.", b.Text("lblMsg"))
        Mudar(b, "grdDadosFaltasExtras$ctl02$dropJustificacao", "1")
        Assert.Equal("Justificação não autorizada.", b.Text("lblMsg"))
        ' concat turns NULLs into empty text, so "|" means neither value was saved.
        Assert.Equal("|", Valor("SELECT concat((SELECT ConfirmacaoFalta FROM HorasEmpregado WHERE TipoHora = 1), '|', (SELECT JustificacaoExtra FROM HorasEmpregado WHERE TipoHora = 2))"))
    End Sub

    <Fact>
    Public Sub Codigo_automatico_nao_se_atribui_a_mao()
        Dim b = Empregado()
        ' Code 12 is the one listed in Atrasos, and the page refuses it with the message below.
        Mudar(b, "grdDadosFaltasExtras$ctl03$dropFaltas", "12")
        Assert.Equal("Não pode inserir o código de falta '12'. (Código processado pela aplicação.)", b.Text("lblMsg"))
        Assert.Equal("10", Valor("SELECT CodigoFalta FROM HorasEmpregado WHERE TipoHora = 1"))
    End Sub

    <Fact>
    Public Sub So_confirma_com_codigos_autorizados()
        SemAdministrador("2")
        Dim b = Empregado()
        Mudar(b, "grdDadosFaltasExtras$ctl03$dropConfirmacao", "1")
        ' The refusal lists the allowed codes.
        Assert.Equal("Confirmação não autorizada. códigos autorizados: 2", b.Text("lblMsg"))
        ' Valor turns the null confirmation into an empty string.
        Assert.Equal("", Valor("SELECT ConfirmacaoFalta FROM HorasEmpregado WHERE TipoHora = 1"))
    End Sub

    <Fact>
    Public Sub Validar_horas_recusado_com_ausencias_por_validar()
        Dim b = Empregado()
        ' The absence is not validated, so validating the employee's hours is refused.
        Mudar(b, "grdDadosPessoal$ctl02$chkValidado", "on")
        Assert.Equal("Validar primeiro as anomalias associadas ao empregado.", b.Text("lblMsg"))
        Assert.Equal("0", Valor("SELECT count(*) FROM HorasEmpregado WHERE TipoHora = 0 AND Validado = -1"))
    End Sub

    <Fact>
    Public Sub Folga_recusada_em_semana_sem_dias_uteis_e_reprocessar_mais_de_31_dias()
        Db.Exec("INSERT INTO OpcoesCamposCategoria (Opcao, Categoria, Campo, Descricao, Ocultar) VALUES (110, 'CAT1', 'HorasTeoricas', 'Turnos teóricos', 0);
            INSERT INTO HorasEmpregadoMesPrevisto (NumeroEmpregado, Ano, Mes, HorasMes) VALUES (2, 2024, 3, 20)")
        Dim b = Abrir(1, "31-03-2024")
        b.PostBack("grdDadosCentrosCusto", Nothing, "Select$0")
        b.PostBack("grdDadosCategorias", Nothing, "Select$0")
        ' btnMais on the last week of March is refused with the message below.
        b.Click("grdDadosPessoal$ctl02$btnMais")
        Assert.Equal("Última semana sem dias úteis. Não pode alterar.", b.Text("lblMsg"))
        ' HorasMes stays 22, and FolgaUltimaSemana is null and so dropped by concat_ws.
        Assert.Equal("22", Valor("SELECT concat_ws('|', HorasMes, FolgaUltimaSemana) FROM HorasEmpregadoMesPrevisto WHERE NumeroEmpregado = 2"))
        ' 1 March to 30 April is longer than a month.
        b = Empregado(1, "30-04-2024")
        Imagem(b, "lnkProcessar")
        Assert.Equal("Defina um período menor ou igual a um mês.", b.Text("lblMsg"))
    End Sub

End Class
