Imports System.Text.RegularExpressions

''' <summary>PontoPessoalHorario.aspx: planned versus worked hours per employee and month, and its edits.</summary>
Public Class Part003Tests

    ''' <summary>
    ''' Relative address that every test requests, either alone or with the Edicao query string
    ''' appended.
    ''' </summary>
    Const Pagina As String = "PontoPessoalHorario.aspx"

    ' January 2024: Bruno (2, cost centre A) planned 7:00 on the 15th and 16th, worked 7:30 and 8:00; Carla (3, B) planned
    ' 7:00 on the 15th, worked 0:00. Schedule 1 is Bruno's from 1 January; absence 10 is planned; filter 5 asks a date range.
    Const Dados As String = "INSERT INTO Pessoal (NumeroEmpregado, Nome, CentroCusto) VALUES (2, 'Bruno', 'A'), (3, 'Carla', 'B');
        INSERT INTO CentroCusto VALUES ('A', 'Armazém'), ('B', 'Balcão');
        INSERT INTO Horarios (Horario, Descricao, Abreviatura, CorTexto, UnidadeTempo) VALUES (1, 'Normal', 'N', 255, '0'), (2, 'Tarde', 'T', 0, '0');
        INSERT INTO HorariosPeriodos (Horario, DiaDeSemana, TipoPeriodo, HoraInicio, DiaInicio, HoraFim, DiaFim, MinimoHoras)
            SELECT 1, d, 1, '1899-12-30 09:00', 0, '1899-12-30 16:00', 0, '1899-12-30 07:00' FROM generate_series(1, 7) d;
        INSERT INTO HorarioEmpregado VALUES (2, '2024-01-01', 1, NULL);
        INSERT INTO Faltas (CodigoFalta, Descricao, Abreviatura, Prevista) VALUES (10, 'Férias', 'FE', -1);
        INSERT INTO DiasProcEmpregado (NumeroEmpregado, Inicio, DiaDeSemana, Horario, HorarioDiaTrabalho)
            VALUES (2, '2024-01-15', 2, 1, 1), (2, '2024-01-16', 3, 1, 1), (3, '2024-01-15', 2, 1, 1);
        INSERT INTO HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas, UnidadeTempo) VALUES
            (0, 2, '2024-01-15', '2024-01-15', '1899-12-30 07:30', '0'), (0, 2, '2024-01-16', '2024-01-16', '1899-12-30 08:00', '0'),
            (0, 3, '2024-01-15', '2024-01-15', '1899-12-30 00:00', '0');
        INSERT INTO OpcoesFiltros (Filtro, Opcao, Descricao, Web) VALUES (5, 15, 'Período', true);
        INSERT INTO OpcoesFiltrosLinhas (Filtro, Contador, Opcao, Campo, Condicao, Valor) VALUES (5, 1, 15, 'Data', 3, '?'), (5, 2, 15, 'Data', 4, '?');"

    ''' <summary>Loads the data (and extra rows), then opens url as the signed-in admin.</summary>
    Private Shared Function Abrir(Optional extra As String = "", Optional url As String = Pagina) As Browser
        ' Reset comes first, so each test sees only Dados plus its own extra rows. Extra runs in
        ' the same batch, and because Dados ends with a semicolon, extra may begin with any
        ' statement, including UPDATEs of rows already present.
        Db.Reset()
        Db.Exec(Dados & extra)
        Dim b As New Browser()
        b.Get(url)
        Return b
    End Function

    ''' <summary>Clicks an image button (the browser posts its click point).</summary>
    Private Shared Sub Imagem(b As Browser, nome As String, Optional campos As Dictionary(Of String, String) = Nothing)
        ' When campos is given, that same dictionary gets the click keys and is posted, so the
        ' caller's dictionary is changed.
        Dim f = If(campos, New Dictionary(Of String, String))
        ' A browser posts an image button's click as name.x and name.y. With an empty event
        ' target, these coordinates are the only sign of which button was pressed.
        f(nome & ".x") = "1" : f(nome & ".y") = "1"
        b.PostBack("", f)
    End Sub

    Private Shared Function Campos(ParamArray pares() As String) As Dictionary(Of String, String)
        Dim f As New Dictionary(Of String, String)
        ' Reads pares as name, value, name, value. A later pair with the same name overwrites an
        ' earlier one, e.g. Campos("a", "1", "a", "2") gives a = 2. An odd count makes pares(i +
        ' 1) run past the end.
        For i = 0 To pares.Length - 1 Step 2 : f(pares(i)) = pares(i + 1) : Next
        Return f
    End Function

    Private Shared Function Eventos() As String
        ' Each sisEventos row becomes type|first employee|last employee|start|end, joined by
        ' spaces in Contador order. A null start prints as nothing, so a type 12 row for employee
        ' 2 with no start and end 2024-01-15 reads 12|2|2||2024-01-15.
        Return Db.Scalar("SELECT string_agg(TipoEvento || '|' || EmpregadoInicial || '|' || EmpregadoFinal || '|' || coalesce(to_char(DataInicio, 'YYYY-MM-DD'), '') || '|' || to_char(DataFim, 'YYYY-MM-DD'), ' ' ORDER BY Contador) FROM sisEventos") & ""
    End Function

    Private Shared Function Selecionado(b As Browser, lista As String) As String
        ' Takes the value of the first option marked selected after the list's name attribute.
        ' Singleline lets .*? cross line breaks, and the result is an empty string when nothing
        ' matches.
        Return Regex.Match(b.Html, "name=""" & lista & """.*?<option selected=""selected"" value=""([^""]*)""", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub Abrir_mostra_exportacoes_e_aplica_as_opcoes_guardadas_da_grelha()
        ' The saved row for filter 5 and user 1 sets one line a page, pager position 1, pager type
        ' 0 and grid style 1. The asserts below read these back as the text box, the single select
        ' link, the pager ahead of the rows, and row-only rules.
        Dim b = Abrir("INSERT INTO OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, LinhasPagina, PaginacaoPosicao, PaginacaoTipo, Grelha) VALUES (5, 1, 1, 1, 0, 1)")
        Assert.Equal(200, b.Status)
        For Each botao In {"btnExcel", "btnWord", "btnOpenOffice", "btnImprimir"}
            Assert.Contains("name=""" & botao & """", b.Html)
        Next
        Assert.Equal("1", b.FormFields()("txtLinhasPagina"))
        Assert.Equal(1, Regex.Matches(b.Html, "Select\$").Count)     ' one row a page, the pager (NextPrevious) on top
        ' Checks the pager's place by position in the markup: its Next link must come before the
        ' first row's select link.
        Assert.True(b.Html.IndexOf("Page$Next") < b.Html.IndexOf("Select$0"))
        Assert.Contains("rules=""rows""", b.Html)                     ' horizontal lines
    End Sub

    <Fact>
    Public Sub Sem_permissao_62_a_pagina_e_recusada_e_sem_100_a_102_nao_ha_exportacoes()
        ' Without admin rights and with no permission rows, the page answers 403. The grant of
        ' option 62 below to employee 1, the signed-in user, opens it, but the two export buttons
        ' stay hidden while print remains.
        Dim b = Abrir("UPDATE Utilizadores SET Administrador = 0")
        Assert.Equal(403, b.Status)
        Assert.Contains("Acesso negado", b.Html)
        Db.Exec("INSERT INTO PermissoesUtilizador (NumeroEmpregado, Opcao) VALUES (1, 62)")
        b = New Browser()
        b.Get(Pagina)
        Assert.Equal(200, b.Status)
        Assert.DoesNotContain("btnExcel", b.Html)
        Assert.DoesNotContain("btnWord", b.Html)
        Assert.Contains("btnImprimir", b.Html)
    End Sub

    <Fact>
    Public Sub Lista_a_grelha_mensal_com_meses_ponto_a_azul_e_totais_vazios_e_pagina()
        Dim b = Abrir("INSERT INTO FixaOpcoesMenus VALUES (408, 2)")
        Dim r = b.Rows("grdDados")
        ' Skip(1) drops the leading select cell, so cell 1 is the number, cell 6 the type and cell
        ' 6 + d the day d column. Day 15 is therefore cell 21 and day 16 cell 22.
        Assert.Equal({"Núm", "Nome", "Centro Custo", "Ano", "Mês", "Tipo", "1"}, r(0).Skip(1).Take(7))
        Assert.Equal("Total", r(0).Last())
        ' Keeps only the rows that carry the day columns, which drops the pager row.
        r = r.Where(Function(l) l.Count > 30).ToList()
        Assert.Equal(3, r.Count)                                      ' the header and two rows a page
        Dim pagina1 = b.Html
        b.PostBack("grdDados", Nothing, "Page$2")
        ' Drops the header from both pages and joins their data rows into one list of four, two
        ' per employee, which Linha then searches regardless of page.
        r = r.Skip(1).Concat(b.Rows("grdDados").Skip(1).Where(Function(l) l.Count > 30)).ToList()
        ' Employee 2's schedule row shows the cost centre as code-description, the month as "jan",
        ' and 07:00 planned on days 15 and 16, taken from the processed days.
        Assert.Equal({"2", "Bruno", "A-Armazém", "2024", "jan", "07:00", "07:00"}, Linha(r, "2", "Horário").Skip(1).Take(5).Concat(Linha(r, "2", "Horário").Skip(21).Take(2)))
        Assert.Equal({"07:30", "08:00"}, Linha(r, "2", "Ponto").Skip(21).Take(2))
        Assert.Equal({"07:00", "00:00", ""}, {Linha(r, "3", "Horário")(21), Linha(r, "3", "Ponto")(21), Linha(r, "3", "Ponto").Last()})  ' a zero total is left blank
        ' The pattern also matches 07:00. A count of exactly 3 over both pages therefore means the
        ' three clocked cells (07:30, 08:00 and employee 3's 00:00) are blue and no planned 07:00
        ' cell is.
        Assert.Equal(3, Regex.Matches(pagina1 & b.Html, "style=""color:Blue;"">0[078]:[03]0<").Count)   ' clocked hours in blue
    End Sub

    ''' <summary>The grid row of employee num and type tipo (the rows come in no fixed order).</summary>
    Private Shared Function Linha(r As List(Of List(Of String)), num As String, tipo As String) As List(Of String)
        ' Single throws unless exactly one row has this number and type, so each employee must
        ' appear once per type across the joined pages.
        Return r.Single(Function(l) l(1) = num AndAlso l(6) = tipo)
    End Function

    <Fact>
    Public Sub So_as_proprias_linhas_ou_as_dos_centros_de_custo_do_utilizador()
        ' The user becomes non-admin employee 3 with Pessoal set on option 62, and only that
        ' employee's two rows are listed.
        Dim b = Abrir("UPDATE Utilizadores SET Administrador = 0, NumeroEmpregado = 3; INSERT INTO PermissoesUtilizador (NumeroEmpregado, Opcao, Pessoal) VALUES (3, 62, -1)")
        Assert.Equal({"3", "3"}, b.Rows("grdDados").Skip(1).Select(Function(l) l(1)))
        ' Switching to NotPessoal and linking user 3 to cost centre A moves the listing to
        ' employee 2, the only one in A.
        Db.Exec("UPDATE PermissoesUtilizador SET Pessoal = 0, NotPessoal = -1; INSERT INTO PessoalCentrosCusto VALUES (3, 'A')")
        b = New Browser()
        b.Get(Pagina)
        Assert.Equal({"2", "2"}, b.Rows("grdDados").Skip(1).Select(Function(l) l(1)))
    End Sub

    <Fact>
    Public Sub Escolhe_um_filtro_pesquisa_e_pede_o_reprocessamento_do_periodo()
        Dim b = Abrir()
        ' Choosing filter 5 lays out its two lines, conditions 3 and 4 on Data, as labelled value
        ' boxes.
        b.PostBack("txtFiltro", Campos("txtFiltro", "5"))
        Assert.Equal("Data Maior ou igual:", b.Text("LabelValor1"))
        Assert.Equal("Data Menor ou igual:", b.Text("LabelValor2"))
        ' Dates are typed day-month-year. The range 16 to 31 January keeps only the 16th, so
        ' employee 3, processed only on the 15th, drops out and employee 2's day 15 cell is blank.
        Imagem(b, "Pesquisar3", Campos("txtFiltroValor1", "16-01-2024", "txtFiltroValor2", "31-01-2024"))
        Dim r = b.Rows("grdDados")
        Assert.Equal(3, r.Count)                                      ' Bruno's two rows, the 16th only
        Assert.Equal({"", "07:00"}, Linha(r, "2", "Horário").Skip(21).Take(2))
        ' The search also writes one sisEventos row of type 15, for employees 1 to 3, covering the
        ' searched dates.
        Assert.Equal("15|1|3|2024-01-16|2024-01-31", Eventos())
    End Sub

    <Fact>
    Public Sub Grava_as_opcoes_da_grelha()
        ' The extra row is the only one in the table, so the unfiltered SELECT below reads the row
        ' that the save overwrote, 20 lines becoming 15.
        Dim b = Abrir("INSERT INTO OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, LinhasPagina) VALUES (5, 1, 20)")
        Imagem(b, "btnGravarOpoes", Campos("txtLinhasPagina", "15", "cboPaginacaoPosicao", "2", "cboPaginacaoTipo", "1", "cboGrelha", "2"))
        Assert.Equal("15|2|1|2", Db.Scalar("SELECT LinhasPagina || '|' || PaginacaoPosicao || '|' || PaginacaoTipo || '|' || Grelha FROM OpcoesFiltrosLinhasValores"))
    End Sub

    <Fact>
    Public Sub Exporta_para_Excel_Word_e_CSV()
        Dim b = Abrir()
        For Each p In {({"btnExcel", "TrabalhoPrevistoVersusEfectuado.xls"}), ({"btnWord", "TrabalhoPrevistoVersusEfectuado.doc"}), ({"btnOpenOffice", "Trabalho Previsto Versus Efectuado.csv"})}
            ' After a download, b holds the file rather than the page, so the page is fetched
            ' again to have a form to post from.
            b.Get(Pagina)
            Imagem(b, p(0))
            Assert.Contains("filename=""" & p(1) & """", b.Disposition)
            ' The exported body carries the grid's data, here employee 2's name.
            Assert.Contains("Bruno", b.Html)
        Next
    End Sub

    <Fact>
    Public Sub Imprimir_abre_o_relatorio_com_o_sql_e_o_titulo_guardados()
        Dim b = Abrir()
        Imagem(b, "btnImprimir")
        ' Print moves to the report page, which shows the saved title and rows that include
        ' employee 3.
        Assert.EndsWith("relatorios/rptHorariosPessoal.aspx", b.Url)
        Assert.Equal("Trabalho Previsto Versus Efectuado", b.Text("lblTitulo"))
        Assert.Contains("Carla", b.Html)
    End Sub

    ''' <summary>
    ''' Opens edit mode for 15-01-2024, employee 2, schedule 1, no absence and filter 5.
    ''' </summary>
    Const Edicao As String = "?acc=e&DataHoraEdicao=15-01-2024&EmpregadoEdicao=2&HorarioEdicao=1&FaltaEdicao=&Filtro=5"

    <Fact>
    Public Sub Edita_o_horario_e_a_ausencia_de_um_dia_e_ao_sair_reprocessa_ate_ao_fim_do_filtro()
        Dim b = Abrir("INSERT INTO OpcoesFiltrosLinhasValores (Filtro, NumeroEmpregado, Contador, Valor) VALUES (5, 1, 1, '01-01-2024'), (5, 1, 2, '31-01-2024');
            INSERT INTO OpcoesCampos (Opcao, Campo, Tipo) VALUES (15, 'Data', 2)", Pagina & Edicao)     ' the filter's values in the date boxes
        Assert.Contains("id=""pnlEdit""", b.Html)
        Assert.Equal("2", Selecionado(b, "cboNumeroEmpregado"))
        b.PostBack("cboHorario", Campos("cboHorario", "2"))
        ' Changing the schedule list saves at once: a HorarioEmpregado row for employee 2 takes
        ' effect on the edited day.
        Assert.Equal(2, Db.Scalar("SELECT Horario FROM HorarioEmpregado WHERE NumeroEmpregado = 2 AND DataVigor = '2024-01-15'"))
        b.PostBack("cboFalta", Campos("cboFalta", "10"))
        ' Changing the absence list also saves at once, as a TipoHora 1 row for the edited day
        ' holding code 10, 08:00 and Validado 2.
        Assert.Equal("10|08:00|2", Db.Scalar("SELECT CodigoFalta || '|' || to_char(Horas, 'HH24:MI') || '|' || Validado FROM HorasEmpregado WHERE TipoHora = 1 AND NumeroEmpregado = 2 AND DataInicio = '2024-01-15'"))
        b.PostBack("lnkSair")
        Assert.DoesNotContain("id=""pnlEdit""", b.Html)
        ' Leaving logs two events for employee 2. The first is type 12 with no start, ending on
        ' the edited day. The second is type 15 from the edited day to 31-01-2024, the filter's
        ' saved end value.
        Assert.Equal("12|2|2||2024-01-15 15|2|2|2024-01-15|2024-01-31", Eventos())
        ' Leaving with no employee picked closes the edit and asks for no processing.
        b.Get(Pagina & Edicao)
        ' Posting an empty employee number takes the no-employee path: no message, the panel
        ' closes, and the event string is unchanged from the one above.
        b.PostBack("lnkSair", Campos("cboNumeroEmpregado", ""))
        Assert.Null(b.Text("lblMsg"))
        Assert.DoesNotContain("id=""pnlEdit""", b.Html)
        Assert.Equal("12|2|2||2024-01-15 15|2|2|2024-01-15|2024-01-31", Eventos())
    End Sub

    <Fact>
    Public Sub Mes_fechado_mostra_a_mensagem_e_nao_edita()
        ' January 2024 has a MesesAberturaFecho row with Situacao 2, so the edit link for a day in
        ' it shows the closed-month message instead of the panel.
        Dim b = Abrir("INSERT INTO MesesAberturaFecho (Ano, Mes, Situacao) VALUES (2024, 1, 2)", Pagina & Edicao)
        Assert.Equal("Não pode alterar dados em meses fechados.", b.Text("lblMsg"))
        Assert.DoesNotContain("id=""pnlEdit""", b.Html)
    End Sub

    <Fact>
    Public Sub As_listas_de_numero_e_nome_andam_juntas()
        Dim b = Abrir(, Pagina & Edicao)
        ' Both lists carry employee numbers as values, so picking 3 in the name list selects 3 in
        ' the number list.
        b.PostBack("cboNome", Campos("cboNome", "3"))
        Assert.Equal("3", Selecionado(b, "cboNumeroEmpregado"))
    End Sub

    <Fact>
    Public Sub Edicao_do_mes_marca_fins_de_semana_e_grava_a_ausencia_com_as_horas_do_horario_e_o_horario_em_todos_os_dias()
        ' An extra processed and clocked day in November 2023 gives employee 2 a November row in
        ' the grid.
        Dim b = Abrir("INSERT INTO DiasProcEmpregado (NumeroEmpregado, Inicio, DiaDeSemana, Horario, HorarioDiaTrabalho) VALUES (2, '2023-11-15', 4, 1, 1);
            INSERT INTO HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas, UnidadeTempo) VALUES (0, 2, '2023-11-15', '2023-11-15', '1899-12-30 07:00', '0')")
        ' FindIndex runs over the data rows only, so its result is the row index that Select$
        ' expects.
        b.PostBack("grdDados", Nothing, "Select$" & b.Rows("grdDados").Skip(1).ToList().FindIndex(Function(l) l(5) = "nov"))
        Assert.DoesNotContain("id=""ChkDia31""", b.Html)                                 ' November first: 30 days
        b.PostBack("grdDados", Nothing, "Select$" & b.Rows("grdDados").Skip(1).ToList().FindIndex(Function(l) l(1) = "2" AndAlso l(5) = "jan" AndAlso l(6) = "Horário"))
        Assert.Equal("jan", b.FormFields()("TxtMes"))
        ' 6 January 2024 falls on a Saturday and is drawn red, while Monday the 15th is black.
        Assert.Matches("<span style=""color:Red;""><input id=""ChkDia6""", b.Html)     ' Saturday
        Assert.Matches("<span style=""color:Black;""><input id=""ChkDia15""", b.Html)
        b.PostBack("cboFalta2", Campos("cboFalta2", "10"))
        b.PostBack("btnGravar2", Campos("ChkDia15", "on", "ChkDia16", "on"))
        ' Each checked day gets the absence with schedule 1's period: start 09:00 and its minimum,
        ' 07:00, as hours, e.g. 2024-01-15 09:00|07:00.
        Assert.Equal("2024-01-15 09:00|07:00 2024-01-16 09:00|07:00", Db.Scalar("SELECT string_agg(to_char(DataInicio, 'YYYY-MM-DD HH24:MI') || '|' || to_char(Horas, 'HH24:MI'), ' ' ORDER BY DataInicio) FROM HorasEmpregado WHERE TipoHora = 1 AND CodigoFalta = 10"))
        Imagem(b, "btnActivarDias")
        ' btnActivarDias checks every day of January, all 31 boxes.
        Assert.Equal(31, Regex.Matches(b.Html, "id=""ChkDia\d+"" type=""checkbox"" name=""ChkDia\d+"" checked=""checked""").Count)
        b.PostBack("cboHorario2", Campos("cboHorario2", "2"))
        b.PostBack("btnGravar2")
        ' With every day checked, saving schedule 2 reaches the last day; the check reads the
        ' HorarioEmpregado row for the 31st.
        Assert.Equal(2, Db.Scalar("SELECT Horario FROM HorarioEmpregado WHERE NumeroEmpregado = 2 AND DataVigor = '2024-01-31'"))
    End Sub

    <Fact>
    Public Sub Mantem_horarios_e_turnos_e_escolhe_a_cor()
        ' Registers Horarios and Turnos as the auxiliary tables of option 15, adds two colours,
        ' and gives employee 3 shift 4 with no schedule.
        Dim b = Abrir("INSERT INTO FixaImportacaoTabelas VALUES (15, 1, 'Horarios', 'Horários'), (15, 2, 'Turnos', 'Turnos');
            INSERT INTO FixaCores VALUES (10, 'Red', 'Red', 255, -1), (11, 'Blue', 'Blue', 16711680, 1);
            INSERT INTO Turnos VALUES (4, 'Rotativo'); INSERT INTO HorarioEmpregado VALUES (3, '2024-01-01', NULL, 4)")
        Imagem(b, "btnTotais")
        ' btnTotais opens the auxiliary tables with Horarios first; the row after the header is
        ' schedule 1.
        Assert.Equal({"1", "Normal", "N", "255"}, b.Rows("grdDadosTabelasAuxiliares")(1).Skip(1).Take(4))
        b.PostBack("grdDadosTabelasAuxiliares", Nothing, "Select$0")
        Assert.Equal("N", b.FormFields()("txtcpo3"))
        b.PostBack("grdDadosTabelasAuxiliares", Nothing, "Delete$0")
        ' Schedule 1 is in employee 2's HorarioEmpregado row, so deleting it is refused with this
        ' message.
        Assert.Equal("Registo associado a Empregados, não pode ser eliminado.", b.Text("lblMsg2"))
        Imagem(b, "btnCor")
        b.PostBack("grdDadosCores", Nothing, "Select$0")
        ' Selecting the first colour row copies its value, 255, into the schedule's colour box.
        Assert.Equal("255", b.FormFields()("txtcpo4"))
        Imagem(b, "btnCor")
        ' Grid rows are named ctl(n + 2) for data row n, so ctl03 is the second colour, ID 11.
        ' Ticking its check box saves Activa at once.
        b.PostBack("grdDadosCores$ctl03$chkActiva", Campos("grdDadosCores$ctl03$chkActiva", "on"))
        Assert.Equal(-1, Db.Scalar("SELECT Activa FROM FixaCores WHERE ID = 11"))
        ' Saving with a code not yet in Horarios inserts schedule 7 with the typed abbreviation
        ' and colour.
        b.PostBack("lnkGravar2", Campos("txtCodigoTabelaAuxiliar", "7", "txtDescricaoTabelaAuxiliar", "Noite", "txtcpo3", "NO", "txtcpo4", "255"))
        Assert.Equal("Noite|NO|255", Db.Scalar("SELECT Descricao || '|' || Abreviatura || '|' || CorTexto FROM Horarios WHERE Horario = 7"))
        b.PostBack("cboTabela", Campos("cboTabela", "Turnos"))
        ' Switching the table to Turnos lists shift 4.
        Assert.Equal({"4", "Rotativo"}, b.Rows("grdDadosTabelasAuxiliares")(1).Skip(1))
        b.PostBack("lnkCancelar2")
        Assert.DoesNotContain("id=""pnlTabelasAuxiliares""", b.Html)
        Assert.Contains("id=""grdDados""", b.Html)
    End Sub

End Class
