Imports LordaVex
Imports LordaVex.DAL.OLEDB

Partial Public Class Movimentos
    Inherits System.Web.UI.Page

    Dim a As Long

    ''' <summary>
    ''' Rebuilds the receipts and expenses grid for the account chosen in cboArmazensContas. Before
    ''' querying, it runs a fixed series of database statements: it copies header dates onto entry
    ''' and exit lines, adds a Preco column to requisition lines when absent, clears the structure
    ''' table unless its '01' row is present, and inserts the standard types, structure, materials
    ''' and unit. It then turns the filter boxes into a Where clause, sets the year labels, queries
    ''' the movements with a totals row, binds the grid and hands the SQL to Relatorios for printing
    ''' and export. Any exception stops it and shows the message in lblMsg.
    ''' </summary>
    Private Sub CarregaGrelha()
        ' Variáveis
        Dim Conn As New LigacaoOLEDB
        Dim Tabela As New DataTable
        Dim TabelaRefs As New DataTable
        Dim DataInicioSessao As Date
        Dim DataFimSessao As Date
        Dim SQL As String
        Dim SQLRef As String
        Dim SQLCrits As String
        Dim TabelasJuntar As String
        Dim CampoComRef As String = ""
        Dim SQLExportarHeader As String = ""
        Dim SQLExportar As String
        Dim SQLMovimentosRecebimentos As String = ""
        Dim SQLMovimentosDespesas As String = ""
        Dim SQLTotais As String = ""
        Dim Inicio As String = "<FONT style=""BACKGROUND-COLOR: #330099"" color=""#ffffff"">"
        Dim Fim As String = "</FONT>"
        Dim strArmazem As String
        Dim FiltroSeleccionado As String
        Dim CriteriosUtilizador As String
        Dim AnoFuturo As Integer
        Dim Resultado As Long
        Dim Registo As String
        ' Bounds are 0 to 6 by 0 to 2. Only rows 1 to 6 are filled below, column 0 from a value
        ' box and column 1 from a date box, so row 0 and column 2 stay Nothing when the array is
        ' passed to CriaFiltro2.
        Dim ValoresFiltro(6, 2) As String

        Try

            ' TrazerDataEntradaUltimo
            Registo = "Update MeiosMateriaisEntradasLinhas Set MeiosMateriaisEntradasLinhas.Data=(Select MeiosMateriaisEntradas.Data From MeiosMateriaisEntradas Where MeiosMateriaisEntradas.Entrada=MeiosMateriaisEntradasLinhas.Entrada And MeiosMateriaisEntradas.Armazem=MeiosMateriaisEntradasLinhas.Armazem)"
            ' Each entry line takes the Data of its header, matched on both Entrada and Armazem,
            ' so the line carries its movement date. A line with no matching header gets NULL,
            ' since the subquery then returns no row.
            LigacaoFastOLEDB.FastExecNonQuery(Registo)

            ' TrazerDataSaidaUltimo
            Registo = "Update MeiosMateriaisSaidasLinhas Set MeiosMateriaisSaidasLinhas.Data=(Select MeiosMateriaisSaidas.Data From MeiosMateriaisSaidas Where MeiosMateriaisSaidas.Saida=MeiosMateriaisSaidasLinhas.Saida And MeiosMateriaisSaidas.Armazem=MeiosMateriaisSaidasLinhas.Armazem)"
            ' Same refresh for exit lines, matched on Saida and Armazem.
            LigacaoFastOLEDB.FastExecNonQuery(Registo)

            ' Verificar existência do campo Preço nas Requisicoes
            If TemCampo("MeiosMateriaisRequisicoesLinhas", "Preco") = False Then
                ' The column is added as nullable, so existing requisition lines get NULL, and
                ' this branch runs only while TemCampo reports the column as absent.
                Registo = "Alter TABLE MeiosMateriaisRequisicoesLinhas Add Preco float NULL;"
                Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            End If

            ' Verificar a estrutura inicial
            If LigacaoFastOLEDB.FastExecScalar("Select Codigo From MeiosMateriaisEstrutura Where Codigo='01' And Descricao='Saldo do ano anterior'") & "" = "" Then

                ' Apaga estrutura
                Registo = "Delete From MeiosMateriaisEstrutura"
                ' Appending "" turns a missing result into an empty string, so the whole structure
                ' table is cleared whenever row '01' with exactly this description is not found.
                ' The inserts below then rebuild it.
                Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            End If

            ' Insere tipos
            Registo = "Insert Into MeiosMateriaisTipos(CodigoTipo, Descricao) Values(6, 'Quotas')"
            ' Types 6 to 9 are inserted on every call, like the structure, material and unit rows
            ' below, with no existence check before each insert.
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriaisTipos(CodigoTipo, Descricao) Values(7, 'Quotas em dívida')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriaisTipos(CodigoTipo, Descricao) Values(8, 'Pagamentos')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriaisTipos(CodigoTipo, Descricao) Values(9, 'Saldos')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            ' Eleven level-1 structure rows follow, codes '01' to '11'. Only '02' is linked to a
            ' type (6); the others use type 0.
            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('01', 1, 'Saldo do ano anterior', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('02', 1, 'Entregas Condóminos (Quotas)', 6)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('03', 1, 'Electricidade', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('04', 1, 'Água', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('05', 1, 'Elevador (Contrato manutenção)', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('06', 1, 'Inspecção Elevador', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('07', 1, 'Limpeza (Ordenados)', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('08', 1, 'Manutenção conta', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('09', 1, 'Diversos', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('10', 1, 'Transferência conta a prazo', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            Registo = "Insert Into MeiosMateriaisEstrutura(Codigo, Nivel, Descricao, CodigoTipo) Values('11', 1, 'Saldo para próximo ano', 0)"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            ' Insere produtos
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('01001', 0, 'Saldo do ano anterior', '01')"
            ' Each material code is its structure code followed by a three-digit sequence, and
            ' CodigoEstrutura repeats that prefix. For example, '02001' and '02002' both belong to
            ' structure '02', while every other structure gets one material ending in 001.
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('02001', 0, 'Entregas Condóminos (Quotas) ano anterior', '02')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('02002', 0, 'Entregas Condóminos (Quotas)', '02')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('03001', 0, 'Electricidade', '03')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('04001', 0, 'Água', '04')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('05001', 0, 'Elevador (Contrato manutenção)', '05')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('06001', 0, 'Inspecção Elevador', '06')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('07001', 0, 'Limpeza (Ordenados)', '07')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('08001', 0, 'Manutenção conta', '08')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('09001', 0, 'Diversos', '09')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('10001', 0, 'Transferência conta a prazo', '10')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
            Registo = "Insert Into MeiosMateriais(CodigoMaterial, CodigoTipo, Descricao, CodigoEstrutura) Values('11001', 0, 'Saldo para próximo ano', '11')"
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            ' Insere unidades
            Registo = "Insert Into UnidadesMovimentacao(Codigo, Descricao) Values(0, 'Unidades')"
            ' A single unit with code 0.
            Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)

            ' Limpar
            TabelasJuntar = ""
            FiltroSeleccionado = ""

            ' Quais os armazens/contas dos quais se listará informações
            strArmazem = Replace(cboArmazensContas.SelectedValue, "'", "''")

            ' An empty value means no Where clause is added to the movement queries and the year
            ' labels are left unchanged.
            CriteriosUtilizador = ""

            ' Tratamento de Filtros
            If Me.txtFiltro.Text <> "" Then

                ' Inicializar variaveis de campos
                ValoresFiltro(1, 0) = Me.txtFiltroValor1.Text
                ' Row n pairs the nth value box with the nth date box; CriaFiltro2 receives the
                ' whole array together with the selected filter number.
                ValoresFiltro(1, 1) = Me.txtFiltroData1.Text
                ValoresFiltro(2, 0) = Me.txtFiltroValor2.Text
                ValoresFiltro(2, 1) = Me.txtFiltroData2.Text
                ValoresFiltro(3, 0) = Me.txtFiltroValor3.Text
                ValoresFiltro(3, 1) = Me.txtFiltroData3.Text
                ValoresFiltro(4, 0) = Me.txtFiltroValor4.Text
                ValoresFiltro(4, 1) = Me.txtFiltroData4.Text
                ValoresFiltro(5, 0) = Me.txtFiltroValor5.Text
                ValoresFiltro(5, 1) = Me.txtFiltroData5.Text
                ValoresFiltro(6, 0) = Me.txtFiltroValor6.Text
                ValoresFiltro(6, 1) = Me.txtFiltroData6.Text

                ' Criar critérios
                CriteriosUtilizador = CriaFiltro2(CInt(Me.txtFiltro.SelectedValue), ValoresFiltro, "", "")

                ' Verificações se a Base de Dados é SQL 
                If CriteriosUtilizador <> "" Then
                    ' The criteria come with # around dates. When the connection string names the
                    ' sqloledb provider, those markers are changed to single quotes, the date
                    ' literal form SQL Server accepts.
                    If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                        CriteriosUtilizador = StrTran(CriteriosUtilizador, "#", "'", 0, 0)
                    End If
                End If

            End If

            ' The session dates and year labels are worked out only when the filter produced
            ' criteria.
            If CriteriosUtilizador <> "" Then

                ' Ler parâmetros do filtro
                FiltroSeleccionado = lerfiltroSeleccionado(CInt(Me.txtFiltro.Text), Me.txtFiltroValor1.Text, Me.txtFiltroData1.Text, _
                        Me.txtFiltroValor2.Text, Me.txtFiltroData2.Text, _
                        Me.txtFiltroValor3.Text, Me.txtFiltroData3.Text, _
                        Me.txtFiltroValor4.Text, Me.txtFiltroData4.Text, _
                        Me.txtFiltroValor5.Text, Me.txtFiltroData5.Text, _
                        Me.txtFiltroValor6.Text, Me.txtFiltroData6.Text, _
                        "")

                ' lerfiltroSeleccionado returns a ';'-separated string read here by position:
                ' field 2 is the start date, field 3 the end date and field 12 a year. A string
                ' with fewer than 13 fields raises an index error, which ends in the Catch below.
                If FiltroSeleccionado.Split(";"c)(2) <> "" Then
                    DataInicioSessao = CDate(FiltroSeleccionado.Split(";"c)(2))
                End If
                ' An unset Date equals Nothing, its default value, so a blank start field falls
                ' back to the current date and time.
                If DataInicioSessao = Nothing Then
                    DataInicioSessao = Now()
                End If

                If FiltroSeleccionado.Split(";"c)(3) <> "" Then
                    DataFimSessao = CDate(FiltroSeleccionado.Split(";"c)(3))
                Else
                    ' Without an end date the period runs to the end of the start year: the year
                    ' number is joined to "-12-31" and converted back to a date.
                    DataFimSessao = CDate(Year(DataInicioSessao) & "-12-31")
                End If

                If FiltroSeleccionado.Split(";"c)(12) <> "" Then
                    ' AnoFuturo stays 0 when field 12 is blank, which selects the second branch
                    ' below.
                    AnoFuturo = CInt(FiltroSeleccionado.Split(";"c)(12))
                End If

                ' Preencher na tabela MesesAberturaFecho, se ainda não existir
                If LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataInicio From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & Year(DataInicioSessao)) & "" = "" Then
                    ' Inserir no meses fechados para depois poder editar
                    Registo = "Insert Into MesesAberturaFecho(Ano, Mes, Situacao, Abertura, DataInicio, DataFim) " _
                            & "Values(" _
                                & Year(DataInicioSessao) & ", " _
                                & "1" & ", " _
                                & "1" & ", " _
                                & "'" & Format(Now(), "yyyy-MM-dd") & "', " _
                                & "'" & Format(CDate(Year(DataInicioSessao) & "-01-01"), "yyyy-MM-dd") & "', " _
                                & "'" & Format(CDate(Year(DataInicioSessao) & "-12-31"), "yyyy-MM-dd") & "'" _
                                & ")"
                    ' Only when no row exists for the start year, one row is inserted covering the
                    ' whole year: Mes 1, Situacao 1, today's date as Abertura, and DataInicio and
                    ' DataFim set to the first and last day of that year. Later loads then find it
                    ' through the check above.
                    Resultado = LigacaoFastOLEDB.FastExecNonQuery(Registo)
                End If

                ' With a year in field 12, both labels show that year's stored range. Otherwise
                ' the start label shows the first range beginning on or after the session start,
                ' and the end label shows the range stored for the end date's year.
                If AnoFuturo > 0 Then

                    ' Actualiza DataInicio e DataFim
                    lblDataInicioAno.Text = CStr(LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataInicio From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & AnoFuturo))
                    lblDataFimAno.Text = CStr(LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataFim From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & AnoFuturo))

                Else

                    ' Actualiza DataInicio e DataFim
                    lblDataInicioAno.Text = CStr(LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataInicio From MesesAberturaFecho Where MesesAberturaFecho.DataInicio>='" & Format(DataInicioSessao, "yyyy-MM-dd") & "'"))
                    lblDataFimAno.Text = CStr(LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataFim From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & Year(DataFimSessao)))

                End If

                ' Actualiza Anos
                CarregaCombosFiltros(Me.txtFiltro.Text)

            End If

            ' Receitas
            ' ========
            SQLMovimentosRecebimentos = " SELECT 1 As Ordem, 1 As Tipo, MeiosMateriaisEntradas.Entrada As Movimento, " _
                        & "(Select Top 1 MesesAberturaFecho.Ano From MesesAberturaFecho Where MeiosMateriaisEntradas.Data>=MesesAberturaFecho.DataInicio And MeiosMateriaisEntradas.Data<=MesesAberturaFecho.DataFim) As Ano, " _
                        & "MeiosMateriaisEntradas.Data, " _
                        & "MeiosMateriaisEntradas.IdObjecto, " _
                        & "(Select MeiosMateriais.Descricao From MeiosMateriais Where MeiosMateriais.CodigoMaterial=MeiosMateriaisEntradasLinhas.CodigoMaterial) + " _
                            & "Case " _
                                & "When MeiosMateriaisEntradas.NumeroEmpregado>0 Then " _
                                & "' - ' + (Select Pessoal.Nome From Pessoal Where Pessoal.NumeroEmpregado=MeiosMateriaisEntradas.NumeroEmpregado) " _
                                & "Else '' " _
                            & "End " _
                        & " As Descricao, " _
                        & "MeiosMateriaisEntradasLinhas.Contador, " _
                        & "MeiosMateriaisEntradasLinhas.CodigoMaterial, " _
                        & "MeiosMateriaisEntradasLinhas.UnidadeMovimentacao, " _
                        & "MeiosMateriaisEntradasLinhas.Quantidade As QuantidadeEntrada, " _
                        & "Null As QuantidadeSaida, " _
                        & "MeiosMateriaisEntradasLinhas.Preco As Receita, " _
                        & "Null As Despesa, " _
                        & "'' As Saldo, " _
                        & "MeiosMateriaisEntradas.NumeroEmpregado, " _
                        & "'" & strArmazem & "' As Armazem " _
                        & "FROM MeiosMateriaisEntradasLinhas " _
                        & "INNER JOIN MeiosMateriaisEntradas ON MeiosMateriaisEntradasLinhas.Entrada = MeiosMateriaisEntradas.Entrada And MeiosMateriaisEntradasLinhas.Armazem = MeiosMateriaisEntradas.Armazem " _
                        & "Where MeiosMateriaisEntradas.TipoEntrada=0 And MeiosMateriaisEntradas.Armazem='" & strArmazem & "'"

            ' Despesas
            ' ========
            SQLMovimentosDespesas = "SELECT 1 As Ordem, 2 As Tipo, MeiosMateriaisSaidas.Saida As Movimento, " _
                    & "(Select Top 1 MesesAberturaFecho.Ano From MesesAberturaFecho Where MeiosMateriaisSaidas.Data>=MesesAberturaFecho.DataInicio And MeiosMateriaisSaidas.Data<=MesesAberturaFecho.DataFim) As Ano, " _
                    & "MeiosMateriaisSaidas.Data, " _
                    & "MeiosMateriaisSaidas.IdObjecto, " _
                    & "(Select MeiosMateriais.Descricao From MeiosMateriais Where MeiosMateriais.CodigoMaterial=MeiosMateriaisSaidasLinhas.CodigoMaterial) + " _
                        & "Case " _
                            & "When MeiosMateriaisSaidas.NumeroEmpregado>0 Then " _
                            & "' - ' + (Select Pessoal.Nome From Pessoal Where Pessoal.NumeroEmpregado=MeiosMateriaisSaidas.NumeroEmpregado) " _
                            & "Else '' " _
                        & "End " _
                    & " As Descricao, " _
                    & "Null As Contador, " _
                    & "MeiosMateriaisSaidasLinhas.CodigoMaterial, " _
                    & "MeiosMateriaisSaidasLinhas.UnidadeMovimentacao, " _
                    & "Null As QuantidadeEntrada, " _
                    & "MeiosMateriaisSaidasLinhas.Quantidade as QuantidadeSaida, " _
                    & "Null As Receita, " _
                    & "MeiosMateriaisSaidasLinhas.Preco As Despesa, " _
                    & "'' As Saldo, " _
                    & "MeiosMateriaisSaidas.NumeroEmpregado, " _
                    & "'" & strArmazem & "' As Armazem " _
                    & "FROM MeiosMateriaisSaidasLinhas " _
                    & "INNER JOIN MeiosMateriaisSaidas ON MeiosMateriaisSaidasLinhas.Saida = MeiosMateriaisSaidas.Saida And MeiosMateriaisSaidasLinhas.Armazem = MeiosMateriaisSaidas.Armazem " _
                    & "Where MeiosMateriaisSaidas.TipoSaida=0 And MeiosMateriaisSaidas.Armazem='" & strArmazem & "'"

            ' Receipts come from entry lines whose header has TipoEntrada 0 and expenses from exit
            ' lines whose header has TipoSaida 0, both for strArmazem, whose quotes were doubled
            ' so it fits inside a SQL literal. Both parts list the same columns in the same order
            ' because Union All matches them by position. Each row's Ano comes from the
            ' MesesAberturaFecho range containing its date, and Descricao adds " - " and the
            ' employee name when NumeroEmpregado is above 0. The user criteria apply to the
            ' combined set, so they can use these derived columns.
            SQL = "Select * From ( " _
                    & SQLMovimentosRecebimentos _
                    & " Union All " _
                    & SQLMovimentosDespesas _
                    & ") As ReceitasDespesas" _
                    & IIf(CriteriosUtilizador <> "", " Where " & CriteriosUtilizador, "")
            ' The label receives a condition on a Saida column that keeps only the exit numbers
            ' (Tipo 2) passing the current filter, built from the unsorted query before the totals
            ' row is appended.
            lblSqlFiltro.Text = "Saida In (Select Movimento From (" & SQL & ") As Filtrados Where Tipo=2)"
            ' One totals row: Ordem 2 sorts it after every movement row, which all have Ordem 1.
            ' Sum skips NULLs, so each total counts only its own side; receipts of 100 and 50 with
            ' an expense of 30 give Receita 150 and Despesa 30.
            SQLTotais = " SELECT 2 As Ordem, 3 As Tipo, Null As Movimento, Null As ano, Null As Data, Null As IdObjecto, Null As Descricao, Null As Contador, Null As CodigoMaterial, Null As UnidadeMovimentacao, " _
                    & "Null As QuantidadeEntrada, " _
                    & "Null As QuantidadeSaida, " _
                    & "Sum(ReceitasDespesas.Receita) As Receita, " _
                    & "Sum(ReceitasDespesas.Despesa) As Despesa, " _
                    & "'' As Saldo, " _
                    & "Null As NumeroEmpregado, " _
                    & "Null As Armazem " _
                    & "FROM (" & SQL & ") As ReceitasDespesas "
            ' The totals query wraps the filtered SQL as it stood before this append, so the
            ' totals row never sums itself.
            SQL = SQL & " Union All " & SQLTotais

            ' Ordenação para a pesquisa
            SQLCrits = LigacaoFastOLEDB.FastExecScalar("Select OpcoesFiltros.Ordenacao from OpcoesFiltros Where OpcoesFiltros.Filtro=" & Val(Me.txtFiltro.Text)) & ""
            ' The filter's stored ordering is placed after Ordem, so the totals row stays last
            ' whatever that ordering says. Val gives 0 for an empty filter box, which then looks
            ' up filter 0.
            If SQLCrits <> "" Then
                ' When the stored ordering contains " Desc", Tipo and Movimento are also sorted
                ' descending; for example "Data Desc" yields "Order By Ordem, Data Desc, Tipo
                ' Desc, Movimento Desc".
                If InStr(SQLCrits, " Desc") > 0 Then
                    SQL = SQL & " Order By Ordem, " & SQLCrits & ", Tipo Desc, Movimento Desc"
                Else
                    SQL = SQL & " Order By Ordem, " & SQLCrits & ", Tipo, Movimento"
                End If
            Else
                ' Sem ordenação
                SQL = SQL & " Order By Ordem, Data, Tipo, Movimento"
            End If

            ' Log Exportação
            ' ==============

            ' Header
            SQLRef = "Select * From ( " _
                    & SQLMovimentosRecebimentos _
                    & " Union All " _
                    & SQLMovimentosDespesas _
                    & ") As ReceitasDespesas" _
                    & IIf(CriteriosUtilizador <> "", " Where " & CriteriosUtilizador, "")
            ' The export totals row is built the same way over SQLRef, which at this point equals
            ' the filtered union without any ordering.
            SQLTotais = " SELECT 2 As Ordem, 3 As Tipo, Null As Movimento, Null As Ano, Null As Data, Null As IdObjecto, Null As Descricao, Null As Contador, Null As CodigoMaterial, Null As UnidadeMovimentacao, " _
                    & "Null As QuantidadeEntrada, " _
                    & "Null As QuantidadeSaida, " _
                    & "Sum(ReceitasDespesas.Receita) As Receita, " _
                    & "Sum(ReceitasDespesas.Despesa) As Despesa, " _
                    & "'' As Saldo, " _
                    & "Null As NumeroEmpregado, " _
                    & "Null As Armazem " _
                    & "FROM (" & SQLRef & ") As ReceitasDespesas "
            SQLRef = SQLRef & " Union All " & SQLTotais
            ' These header names match, in order, the four columns selected on the next line.
            SQLExportarHeader = "Data; Descricao; Despesa; Receita"
            ' The export keeps only Data, Descricao, Despesa and Receita and turns the date into
            ' day-month-year text; the totals row has a NULL date.
            SQLRef = "Select Format(Data, 'dd-MM-yyyy') As Data, Descricao, Despesa, Receita From (" & SQLRef & ") As ReceitasDespesas2"

            ' Detalhe
            SQLExportar = SQL

            ' Carrega grelha com dados
            ' ========================
            Conn.DataAdapter.SelectCommand.CommandText = SQL
            ' Runs the ordered query, totals row included, through a new connection object.
            Conn.DataAdapter.Fill(Tabela)

            Me.grdDados.DataSource = Tabela
            Me.grdDados.DataBind()

            ' Verificar se existem informações
            If Tabela.Rows.Count = 0 Then
                ' Blue marks an information message; the Catch below uses red for errors.
                Me.lblMsg.ForeColor = Drawing.Color.Blue
                Me.lblMsg.Text = "Não existem registos para o filtro indicado"
                Me.lblMsg.Visible = True
            Else
                Me.lblMsg.Visible = False
            End If

            ' Actualiza ambiente de impressão
            Relatorios.DefinirSQL(SQLExportar)
            Relatorios.DefinirTitulo("Movimentos Receitas / Despesas")

            ' Actualiza ambiente de Exportação
            Relatorios.DefinirSQLExportacaoHeader(SQLExportarHeader)
            Relatorios.DefinirSQLExportacao(SQLRef)

        Catch ex As Exception
            ' Presentation
            Me.lblMsg.ForeColor = Drawing.Color.Red
            ' Only the exception text is shown. Exit Sub skips every later step, so a failure
            ' before the bind leaves the grid and the Relatorios settings as they were.
            Me.lblMsg.Text = "Erro: " & ex.Message
            Me.lblMsg.Visible = True

            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Runs a search by reloading the grid. CarregaGrelha already catches its own exceptions; the
    ''' On Error handler returns silently on anything that still escapes.
    ''' </summary>
    Protected Sub Pesquisar()

        ' Erro Local
        ' ----------
        On Error GoTo Erro_Pesquisar

        ' Chama o método de carregar a grelha
        ' ------------------------------------
        Call CarregaGrelha()

        ' Sair
        ' ----
        Exit Sub

        ' Erro Local
        ' ----------
Erro_Pesquisar:
        Exit Sub
    End Sub

    ''' <summary>
    ''' The new page index must be set before the reload, because DataBind shows the page that
    ''' PageIndex names. Each page change therefore reruns the setup statements and the full query.
    ''' </summary>
    Protected Sub grdDados_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDados.PageIndexChanging
        grdDados.PageIndex = e.NewPageIndex
        Call CarregaGrelha()

    End Sub

End Class
