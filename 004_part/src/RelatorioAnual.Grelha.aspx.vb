' Builds a yearly report of receipts and expenses for one year, plus that year's forecast, its
' instalments and its term-account entries. CarregaGrelha runs the whole pipeline. It inserts any
' missing lookup rows, takes the year from the selected filter and resolves that year's date
' range. It then sends two CREATE FUNCTION statements for scalar SQL functions, builds UNION
' queries, binds their results to four grids and passes the same SQL to the LordaVex.Relatorios
' export module. CarregaCombosFiltros fills and selects the filter dropdown, and a change to that
' dropdown applies the filter and reloads the grids through CarregaGrelha.
Imports LordaVex.Classes
Imports LordaVex.FuncoesWeb


Partial Public Class RelatorioAnual
  Inherits System.Web.UI.Page

  ''' <summary>
  ''' Runs the report end to end. Lookup rows must exist and the date range must be known before the
  ''' queries are built, because every query embeds data_inicio and data_fim as literal yyyy-MM-dd
  ''' strings. If no filter is active, both dates keep the Date default of 0001-01-01, so each query
  ''' covers that single day.
  ''' </summary>
  Private Sub CarregaGrelha()
    Dim objLigacao As New LordaVex.DAL.OLEDB.LigacaoOLEDB
    ' In VB each variable in this declaration gets its own New DataTable, so each Fill below
    ' writes to a separate table.
    Dim dtSQL1, dtSQL2, dtSQL3, dtSQL4, dtSQL5 As New DataTable
    Dim data_inicio As Date
    Dim data_fim As Date
    Dim strsql As String = ""
    Dim strSqlEntradas As String = ""
    Dim strSqlSaidas As String = ""
    Dim strSqlFechaFixa As String = ""
    Dim strsql2 As String
    Dim strSqlExport As String
    Dim strSqlExport2 As String
    Dim strSqlExport3 As String
    Dim strSQLHeader, strSqlFixa, strSqlReceita, strSqlDespesa, strSqlPrestacoes, strSqlContaPrazo As String
    Dim lngResultado As Long
    strsql2 = ""
    strSqlReceita = ""
    strSqlDespesa = ""
    strSqlPrestacoes = ""
    strSqlContaPrazo = ""
    strSQLHeader = ""
    Dim IniCores As String = "<FONT style=""BACKGROUND-COLOR: #330099"" color=""#ffffff"">"
    Dim FimCores As String = "</FONT>"
    ' Indices run from 0 to 6 and from 0 to 2. Only rows 1 to 6 are filled, with column 0 holding
    ' the value text and column 1 the date text, so row 0 and column 2 stay Nothing.
    Dim matriz(6, 2) As String
    Try
      ' Makes sure the Opcoes table has a row for this page's option id. An empty string is the
      ' default that LerCampoTabela returns when no row matches.
      If LerCampoTabela("Opcoes", "Opcao", "Opcao=" & intEsta_Opcao, "") = "" Then
        lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into Opcoes(Opcao, Descricao)  values(" & intEsta_Opcao & ", 'Condomínios relatório anual')")
      End If
      ' Adds entry types 10 and 11 if they are missing, with 0 as the "not found" default. Type 10
      ' marks the forecast rows read by strSqlReceita, strSqlPrestacoes and strSqlContaPrazo, and
      ' type 11 is read together with 0 by the actual-movement queries.
      If LerCampoTabela("FixaMeiosMateriaisEntradasTipos", "TipoEntrada", "FixaMeiosMateriaisEntradasTipos.TipoEntrada=10", 0) = 0 Then
        strSqlFixa = "Insert Into FixaMeiosMateriaisEntradasTipos(TipoEntrada, Descricao) Values(10, 'Previsões')"
        lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSqlFixa)
      End If
      If LerCampoTabela("FixaMeiosMateriaisEntradasTipos", "TipoEntrada", "FixaMeiosMateriaisEntradasTipos.TipoEntrada=11", 0) = 0 Then
        strSqlFixa = "Insert Into FixaMeiosMateriaisEntradasTipos(TipoEntrada, Descricao) Values(11, 'Relatório anual')"
        lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSqlFixa)
      End If
      ' Adds the same two types on the exit side, with Activo set to -1.
      If LerCampoTabela("FixaMeiosMateriaisSaidasTipos", "TipoSaida", "FixaMeiosMateriaisSaidasTipos.TipoSaida=10", 0) = 0 Then
        strSqlFixa = "Insert Into FixaMeiosMateriaisSaidasTipos(TipoSaida, Descricao, Activo) Values(10, 'Previsões', -1)"
        lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSqlFixa)
      End If
      If LerCampoTabela("FixaMeiosMateriaisSaidasTipos", "TipoSaida", "FixaMeiosMateriaisSaidasTipos.TipoSaida=11", 0) = 0 Then
        strSqlFixa = "Insert Into FixaMeiosMateriaisSaidasTipos(TipoSaida, Descricao, Activo) Values(11, 'Relatório anual', -1)"
        lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSqlFixa)
      End If
      ' Clears the filter so that a filter from an earlier load does not gate the year lookup
      ' below.
      strSqlFiltro = ""
      If txtFiltro.Text <> "" Then
        matriz(1, 0) = txtFiltroValor1.Text
        matriz(1, 1) = txtFiltroData1.Text
        matriz(2, 0) = txtFiltroValor2.Text
        matriz(2, 1) = txtFiltroData2.Text
        matriz(3, 0) = txtFiltroValor3.Text
        matriz(3, 1) = txtFiltroData3.Text
        matriz(4, 0) = txtFiltroValor4.Text
        matriz(4, 1) = txtFiltroData4.Text
        matriz(5, 0) = txtFiltroValor5.Text
        matriz(5, 1) = txtFiltroData5.Text
        matriz(6, 0) = txtFiltroValor6.Text
        matriz(6, 1) = txtFiltroData6.Text
        ' Builds the filter text from the selected filter id and the six value/date pairs.
        strSqlFiltro = CriaFiltro2(CInt(txtFiltro.SelectedValue), matriz, "", "")
        If strSqlFiltro <> "" Then
          ' When the connection string contains "sqloledb", the # date delimiters are swapped for
          ' single quotes, because SQL Server expects quoted date literals.
          If InStr(LerWebConfig("ConnStr"), "sqloledb") Then
            strSqlFiltro = StrTran(strSqlFiltro, "#", "'", 0, 0)
          End If
        End If
      End If

      ' Only the fact that the filter text is not empty matters here; the text itself is not
      ' spliced into the queries in this method. The year comes from the first value box through
      ' Val, so "2023" gives 2023, and the forecast label becomes the next year, 2024.
      If strSqlFiltro <> "" Then
        lblAno.Text = CStr(Val(txtFiltroValor1.Text))
        lblAnoRelatorio.Text = lblAno.Text
        lblAnoPrevisao.Text = Val(lblAno.Text) + 1
        ' Appending "" turns a Nothing or DBNull scalar into an empty string before the test. If
        ' the year has no row, one is inserted spanning the full calendar year; for 2023 that is
        ' DataInicio 2023-01-01 to DataFim 2023-12-31, with Abertura set to today.
        If LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataInicio From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & lblAno.Text) & "" = "" Then
          lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert Into MesesAberturaFecho(Ano, Mes, Situacao, Abertura, DataInicio, DataFim) Values(" & lblAno.Text & ", 1, 1, '" & Format(Now, "yyyy-MM-dd") & "', '" & Format(CDate(lblAno.Text & "-01-01"), "yyyy-MM-dd") & "', '" & Format(CDate(lblAno.Text & "-12-31"), "yyyy-MM-dd") & "')")
        End If
        ' Reads back the range that the report will use, which comes either from an existing row
        ' or from the row just inserted.
        data_inicio = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataInicio From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & lblAno.Text)
        data_fim = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataFim From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & lblAno.Text)
      End If
      ' The SQL function lists the names of every distinct NumeroEmpregado with type 0 or 11
      ' entries for one material inside the date range. It walks employee numbers in ascending
      ' order and finds the next one with "Not NumeroEmpregado <= current". The loop ends when
      ' that lookup returns NULL, because NULL > 0 is not true. For employees 3 and 7 the result
      ' is "name of 3 ; name of 7", capped at VARCHAR(100).
      strSqlFixa = "CREATE FUNCTION [dbo].[NomeCondominosEntradas](@strCodigoMaterial As VarChar(20), @dtDataInicio Date, @dtDataFim Date) " & _
        "RETURNS VARCHAR(100) " & _
        "AS " & _
        "BEGIN " & _
        " DECLARE @ResultVar VARCHAR(100) " & _
        "DECLARE @ResultVar1 VARCHAR(100) " & _
        "DECLARE @NumeroEmpregado Int " & _
        "DECLARE @i Int " & _
        "Select @i = 0 " & _
        "Select @NumeroEmpregado = (Select Top 1 MeiosMateriaisEntradas.NumeroEmpregado FROM (MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas  ON MeiosMateriaisEntradasLinhas.Armazem=MeiosMateriaisEntradas.Armazem And MeiosMateriaisEntradasLinhas.Entrada=MeiosMateriaisEntradas.Entrada) INNER JOIN MeiosMateriais ON MeiosMateriaisEntradasLinhas.CodigoMaterial=MeiosMateriais.CodigoMaterial Where MeiosMateriais.CodigoMaterial=@strCodigoMaterial And MeiosMateriaisEntradas.TipoEntrada In(0,11) And MeiosMateriaisEntradasLinhas.Data>=@dtDataInicio And MeiosMateriaisEntradasLinhas.Data<=@dtDataFim Order By MeiosMateriaisEntradas.NumeroEmpregado) " & _
        "While @NumeroEmpregado >0 " & _
        "Begin " & _
        "Select @ResultVar1 = (Select Nome From Pessoal Where Pessoal.NumeroEmpregado=@NumeroEmpregado) " & _
        "Select @NumeroEmpregado = Cast((Select Top 1 MeiosMateriaisEntradas.NumeroEmpregado FROM (MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas ON MeiosMateriaisEntradasLinhas.Armazem=MeiosMateriaisEntradas.Armazem And MeiosMateriaisEntradasLinhas.Entrada=MeiosMateriaisEntradas.Entrada) INNER JOIN MeiosMateriais ON MeiosMateriaisEntradasLinhas.CodigoMaterial=MeiosMateriais.CodigoMaterial Where MeiosMateriais.CodigoMaterial=@strCodigoMaterial And MeiosMateriaisEntradas.TipoEntrada In(0,11) And MeiosMateriaisEntradasLinhas.Data>=@dtDataInicio And MeiosMateriaisEntradasLinhas.Data<=@dtDataFim And Not MeiosMateriaisEntradas.NumeroEmpregado<=@NumeroEmpregado Order By MeiosMateriaisEntradas.NumeroEmpregado) As Int) " & _
        "Select @ResultVar = Case When @i > 0 Then @ResultVar + ' ; ' + @ResultVar1 Else @ResultVar1 End " & _
        "Select @i = @i + 1 " & _
        "End " & _
        "RETURN @ResultVar " & _
        " END;"
      ' The CREATE FUNCTION is sent on every load; what FastExecNonQuery does when the server
      ' raises an error is not shown here.
      lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSqlFixa)
      ' The exit-side twin of the function above, built with the same loop over
      ' MeiosMateriaisSaidas rows of type 0 or 11.
      strSqlFixa = "CREATE FUNCTION [dbo].[NomeCondominosSaidas](@strCodigoMaterial As VarChar(20), @dtDataInicio Date, @dtDataFim Date) " & _
        "RETURNS VARCHAR(100) " & _
        "AS " & _
        "BEGIN " & _
        " DECLARE @ResultVar VARCHAR(100) " & _
        "DECLARE @ResultVar1 VARCHAR(100) " & _
        "DECLARE @NumeroEmpregado Int " & _
        "DECLARE @i Int " & _
        "Select @i = 0 " & _
        "Select @NumeroEmpregado = (Select Top 1 MeiosMateriaisSaidas.NumeroEmpregado FROM (MeiosMateriaisSaidasLinhas INNER JOIN MeiosMateriaisSaidas  ON MeiosMateriaisSaidasLinhas.Armazem=MeiosMateriaisSaidas.Armazem And MeiosMateriaisSaidasLinhas.Saida=MeiosMateriaisSaidas.Saida) INNER JOIN MeiosMateriais ON MeiosMateriaisSaidasLinhas.CodigoMaterial=MeiosMateriais.CodigoMaterial Where MeiosMateriais.CodigoMaterial=@strCodigoMaterial And MeiosMateriaisSaidas.TipoSaida In(0,11) And MeiosMateriaisSaidasLinhas.Data>=@dtDataInicio And MeiosMateriaisSaidasLinhas.Data<=@dtDataFim Order By MeiosMateriaisSaidas.NumeroEmpregado) " & _
        "While @NumeroEmpregado >0 " & _
        "Begin " & _
        "Select @ResultVar1 = (Select Nome From Pessoal Where Pessoal.NumeroEmpregado=@NumeroEmpregado) " & _
        "Select @NumeroEmpregado = Cast((Select Top 1 MeiosMateriaisSaidas.NumeroEmpregado FROM (MeiosMateriaisSaidasLinhas INNER JOIN MeiosMateriaisSaidas ON MeiosMateriaisSaidasLinhas.Armazem=MeiosMateriaisSaidas.Armazem And MeiosMateriaisSaidasLinhas.Saida=MeiosMateriaisSaidas.Saida) INNER JOIN MeiosMateriais ON MeiosMateriaisSaidasLinhas.CodigoMaterial=MeiosMateriais.CodigoMaterial Where MeiosMateriais.CodigoMaterial=@strCodigoMaterial And MeiosMateriaisSaidas.TipoSaida In(0,11) And MeiosMateriaisSaidasLinhas.Data>=@dtDataInicio And MeiosMateriaisSaidasLinhas.Data<=@dtDataFim And Not MeiosMateriaisSaidas.NumeroEmpregado<=@NumeroEmpregado Order By MeiosMateriaisSaidas.NumeroEmpregado) As Int) " & _
        "Select @ResultVar = Case When @i > 0 Then @ResultVar + ' ; ' + @ResultVar1 Else @ResultVar1 End " & _
        "Select @i = @i + 1 " & _
        "End " & _
        "RETURN @ResultVar " & _
        " END;"
      lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSqlFixa)
      ' Actual receipts: one row per material, with the summed Preco as Receita and Despesa left
      ' NULL. For materials of CodigoTipo 7 where some entry has an employee number above 0, the
      ' description gets " - " plus the name list. In the UNION, the column names come from this
      ' first SELECT, which is why the totals row uses CodigoMaterial.
      strSqlEntradas = "SELECT 0 AS Ordem, 0 AS Tipo, MeiosMateriais.ImprimirEtiquetas As Ordem2, Min(MeiosMateriaisEntradasLinhas.Data) As Data, MeiosMateriais.CodigoMaterial, MeiosMateriais.Descricao " & _
      "+ Case " & _
      "When MeiosMateriais.CodigoTipo=7 And Max(MeiosMateriaisEntradas.NumeroEmpregado)>0 " & _
      "Then ' - ' + dbo.NomeCondominosEntradas(MeiosMateriais.CodigoMaterial,'" & Format(data_inicio, "yyyy-MM-dd") & "','" & Format(data_fim, "yyyy-MM-dd") & "') " & _
      "Else '' " & _
      "End  " & _
      "As Descricao, Null As Totais, Sum(MeiosMateriaisEntradasLinhas.Preco) AS Receita, Null AS Despesa, Max(MeiosMateriaisEntradas.TipoEntrada) As TipoMovimento " & _
      "FROM (MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas ON (MeiosMateriaisEntradasLinhas.Armazem = MeiosMateriaisEntradas.Armazem) AND (MeiosMateriaisEntradasLinhas.Entrada = MeiosMateriaisEntradas.Entrada)) INNER JOIN MeiosMateriais ON MeiosMateriaisEntradasLinhas.CodigoMaterial = MeiosMateriais.CodigoMaterial " & _
      "Where MeiosMateriaisEntradas.TipoEntrada In(0,11) And MeiosMateriaisEntradasLinhas.Data>='" & Format(data_inicio, "yyyy-MM-dd") & "' And MeiosMateriaisEntradasLinhas.Data<='" & Format(data_fim, "yyyy-MM-dd") & "' " & _
      "GROUP BY MeiosMateriais.ImprimirEtiquetas, MeiosMateriais.CodigoMaterial, MeiosMateriais.Descricao, MeiosMateriais.CodigoTipo"
      ' Actual expenses, mirroring the receipts query, with Receita NULL and Ordem 1 so they sort
      ' after receipts. Because TipoSaida is also grouped, a material with both type 0 and type 11
      ' exits produces two rows.
      strSqlSaidas = "SELECT 1 AS Ordem, 1 AS Tipo, MeiosMateriais.ImprimirEtiquetas As Ordem2, Min(MeiosMateriaisSaidasLinhas.Data) As Data, MeiosMateriais.CodigoMaterial As Codigo, " & _
        "MeiosMateriais.Descricao " & _
        "+ Case " & _
        "When MeiosMateriais.CodigoTipo=7 And Max(MeiosMateriaisSaidas.NumeroEmpregado)>0 " & _
        "Then ' - ' + dbo.NomeCondominosSaidas(MeiosMateriais.CodigoMaterial,'" & Format(data_inicio, "yyyy-MM-dd") & "','" & Format(data_fim, "yyyy-MM-dd") & "') " & _
        "Else '' " & _
        "End  " & _
        "As Descricao, Null As Totais, Null AS Receita, Sum(MeiosMateriaisSaidasLinhas.Preco) AS Despesa, MeiosMateriaisSaidas.TipoSaida As TipoMovimento " & _
        "FROM (MeiosMateriaisSaidasLinhas INNER JOIN MeiosMateriaisSaidas ON (MeiosMateriaisSaidasLinhas.Saida = MeiosMateriaisSaidas.Saida) AND (MeiosMateriaisSaidasLinhas.Armazem = MeiosMateriaisSaidas.Armazem)) INNER JOIN MeiosMateriais ON MeiosMateriaisSaidasLinhas.CodigoMaterial = MeiosMateriais.CodigoMaterial " & _
        "Where MeiosMateriaisSaidas.TipoSaida In(0,11) And MeiosMateriaisSaidasLinhas.Data>='" & Format(data_inicio, "yyyy-MM-dd") & "' And MeiosMateriaisSaidasLinhas.Data<='" & Format(data_fim, "yyyy-MM-dd") & "' " & _
        "GROUP BY MeiosMateriais.ImprimirEtiquetas, MeiosMateriais.CodigoMaterial, MeiosMateriais.Descricao, MeiosMateriais.CodigoTipo, MeiosMateriaisSaidas.TipoSaida"
      ' Forecast receipts use entry type 10. CodigoTipo 9 and 10 are left out because they go to
      ' the instalment grid and the term-account grid instead.
      strSqlReceita = "SELECT 0 AS Ordem, 0 AS Tipo, MeiosMateriais.ImprimirEtiquetas As Ordem2, Min(MeiosMateriaisEntradasLinhas.Data) As Data, MeiosMateriais.CodigoMaterial As Codigo, " & _
        "MeiosMateriais.Descricao, Null As Totais, Sum(MeiosMateriaisEntradasLinhas.Preco) AS Receita, Null AS Despesa " & _
        "FROM (MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas ON (MeiosMateriaisEntradasLinhas.Armazem = MeiosMateriaisEntradas.Armazem) AND (MeiosMateriaisEntradasLinhas.Entrada = MeiosMateriaisEntradas.Entrada)) INNER JOIN MeiosMateriais ON MeiosMateriaisEntradasLinhas.CodigoMaterial = MeiosMateriais.CodigoMaterial " & _
        "Where Not MeiosMateriais.CodigoTipo In(9,10) And MeiosMateriaisEntradas.TipoEntrada=10 And MeiosMateriaisEntradasLinhas.Data>='" & Format(data_inicio, "yyyy-MM-dd") & "' And MeiosMateriaisEntradasLinhas.Data<='" & Format(data_fim, "yyyy-MM-dd") & "' " & _
        "GROUP BY MeiosMateriais.ImprimirEtiquetas, MeiosMateriais.CodigoMaterial, MeiosMateriais.Descricao"
      ' Forecast expenses use exit type 10, with the same exclusion of CodigoTipo 9 and 10.
      strSqlDespesa = "SELECT 1 AS Ordem, 1 AS Tipo, MeiosMateriais.ImprimirEtiquetas As Ordem2, Min(MeiosMateriaisSaidasLinhas.Data) As Data, MeiosMateriais.CodigoMaterial As Codigo, " & _
        "MeiosMateriais.Descricao, Null As Totais, Null AS Receita, Sum(MeiosMateriaisSaidasLinhas.Preco) AS Despesa " & _
        "FROM (MeiosMateriaisSaidasLinhas INNER JOIN MeiosMateriaisSaidas ON (MeiosMateriaisSaidasLinhas.Saida = MeiosMateriaisSaidas.Saida) AND (MeiosMateriaisSaidasLinhas.Armazem = MeiosMateriaisSaidas.Armazem)) INNER JOIN MeiosMateriais ON MeiosMateriaisSaidasLinhas.CodigoMaterial = MeiosMateriais.CodigoMaterial " & _
        "Where Not MeiosMateriais.CodigoTipo In(9,10) And MeiosMateriaisSaidas.TipoSaida=10 And MeiosMateriaisSaidasLinhas.Data>='" & Format(data_inicio, "yyyy-MM-dd") & "' And MeiosMateriaisSaidasLinhas.Data<='" & Format(data_fim, "yyyy-MM-dd") & "' " & _
        "GROUP BY MeiosMateriais.ImprimirEtiquetas, MeiosMateriais.CodigoMaterial, MeiosMateriais.Descricao"
      ' Instalments: CodigoTipo 9 forecast entries with the annual sum and half of it, so an
      ' annual total of 1200 gives a Prestacao of 600.
      strSqlPrestacoes = "SELECT 0 AS Ordem, 0 AS Tipo, MeiosMateriais.ImprimirEtiquetas As Ordem2, Min(MeiosMateriaisEntradasLinhas.Data) As Data, MeiosMateriais.CodigoMaterial As Codigo, MeiosMateriais.Descricao, Sum(MeiosMateriaisEntradasLinhas.Preco) AS Anual, Sum(MeiosMateriaisEntradasLinhas.Preco)/2 AS Prestacao " & _
        "FROM (MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas ON (MeiosMateriaisEntradasLinhas.Armazem = MeiosMateriaisEntradas.Armazem) AND (MeiosMateriaisEntradasLinhas.Entrada = MeiosMateriaisEntradas.Entrada)) INNER JOIN MeiosMateriais ON MeiosMateriaisEntradasLinhas.CodigoMaterial = MeiosMateriais.CodigoMaterial " & _
        "Where MeiosMateriais.CodigoTipo=9 And MeiosMateriaisEntradas.TipoEntrada=10 And MeiosMateriaisEntradasLinhas.Data>='" & Format(data_inicio, "yyyy-MM-dd") & "' And MeiosMateriaisEntradasLinhas.Data<='" & Format(data_fim, "yyyy-MM-dd") & "' " & _
        "GROUP BY MeiosMateriais.ImprimirEtiquetas, MeiosMateriais.CodigoMaterial, MeiosMateriais.Descricao"
      ' Term-account forecast entries of CodigoTipo 10, in the same column layout as
      ' strSqlReceita.
      strSqlContaPrazo = "SELECT 0 AS Ordem, 0 AS Tipo, MeiosMateriais.ImprimirEtiquetas As Ordem2, Min(MeiosMateriaisEntradasLinhas.Data) As Data, MeiosMateriais.CodigoMaterial As Codigo, " & _
        "MeiosMateriais.Descricao, Null As Totais, Sum(MeiosMateriaisEntradasLinhas.Preco) AS Receita, Null AS Despesa " & _
        "FROM (MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas ON (MeiosMateriaisEntradasLinhas.Armazem = MeiosMateriaisEntradas.Armazem) AND (MeiosMateriaisEntradasLinhas.Entrada = MeiosMateriaisEntradas.Entrada)) INNER JOIN MeiosMateriais ON MeiosMateriaisEntradasLinhas.CodigoMaterial = MeiosMateriais.CodigoMaterial " & _
        "Where MeiosMateriais.CodigoTipo=10 And MeiosMateriaisEntradas.TipoEntrada=10 And MeiosMateriaisEntradasLinhas.Data>='" & Format(data_inicio, "yyyy-MM-dd") & "' And MeiosMateriaisEntradasLinhas.Data<='" & Format(data_fim, "yyyy-MM-dd") & "' " & _
        "GROUP BY MeiosMateriais.ImprimirEtiquetas, MeiosMateriais.CodigoMaterial, MeiosMateriais.Descricao"
      ' Wraps the actual-movement UNION as a derived table so the same text can also serve as the
      ' source for the totals row.
      strsql = "Select * From ( " & strSqlEntradas & " Union " & strSqlSaidas & ") As ReceitasDespesas"
      ' The totals row uses Ordem 2 so it sorts after the detail rows, which use Ordem 0 and 1.
      ' SUM ignores NULLs, so receipts of 100 and 50 plus an expense of 30 give Receita 150 and
      ' Despesa 30. The column count of 10 must match both detail branches.
      strSqlFechaFixa = " SELECT 2 As Ordem, 3 As Tipo, Null As Ordem2, Null As Data, Null As CodigoMaterial, Null As Descricao, 'Totais:' As Totais, Sum(ReceitasDespesas.Receita) As Receita, Sum(ReceitasDespesas.Despesa) As Despesa, Null As TipoMovimento" & _
        " FROM (" & strsql & ") As ReceitasDespesas "
      ' Plain UNION removes duplicates, so two detail rows with identical values in every column
      ' would appear only once.
      strsql &= " Union " & strSqlFechaFixa
      ' This ORDER BY applies to the combined result, placing receipts, then expenses, then
      ' totals, with ImprimirEtiquetas ordering rows within each group.
      strsql &= " Order By Ordem, Tipo, Ordem2"
      ' The forecast UNION has 9 columns because it has no TipoMovimento, and its totals row below
      ' is built to match.
      strsql2 = "Select * From ( " & strSqlReceita & " Union " & strSqlDespesa & ") As ReceitasDespesas"
      strSqlFechaFixa = " SELECT 2 As Ordem, 3 As Tipo, Null As Ordem2, Null As Data, Null As CodigoMaterial, Null As Descricao, 'Totais:' As Totais, Sum(ReceitasDespesas.Receita) As Receita, Sum(ReceitasDespesas.Despesa) As Despesa" & _
        " FROM (" & strsql2 & ") As ReceitasDespesas "
      ' No ORDER BY is added here, so the database decides the row order of the forecast grid.
      strsql2 &= " Union " & strSqlFechaFixa
      ' The export copies are taken after the totals and the ordering have been appended, so the
      ' export sees the same rows as the grids.
      strSqlExport = strsql
      strSqlExport3 = strsql
      strSqlExport2 = strsql2
      ' One adapter is reused for all four grids; only the command text changes between the Fill
      ' calls.
      objLigacao.DataAdapter.SelectCommand.CommandText = strsql
      objLigacao.DataAdapter.Fill(dtSQL2)
      grdDadosRelatorio.DataSource = dtSQL2
      grdDadosRelatorio.DataBind()
      objLigacao.DataAdapter.SelectCommand.CommandText = strSqlContaPrazo
      objLigacao.DataAdapter.Fill(dtSQL5)
      grdDadosContaPrazo.DataSource = dtSQL5
      grdDadosContaPrazo.DataBind()
      objLigacao.DataAdapter.SelectCommand.CommandText = strsql2
      objLigacao.DataAdapter.Fill(dtSQL4)
      grdDadosPrevisao.DataSource = dtSQL4
      grdDadosPrevisao.DataBind()
      objLigacao.DataAdapter.SelectCommand.CommandText = strSqlPrestacoes
      objLigacao.DataAdapter.Fill(dtSQL3)
      grdDadosPagamentos.DataSource = dtSQL3
      grdDadosPagamentos.DataBind()

      ' Passes the four grid queries, the year and a title to the report module. strSQLHeader is
      ' still an empty string at this point.
      LordaVex.Relatorios.DefinirSQL(strSqlExport3)
      LordaVex.Relatorios.DefinirSQL2(strSqlContaPrazo)
      LordaVex.Relatorios.DefinirSQL3(strSqlExport2)
      LordaVex.Relatorios.DefinirSQL4(strSqlPrestacoes)
      LordaVex.Relatorios.DefinirSqlFiltro(lblAno.Text)
      LordaVex.Relatorios.DefinirTitulo("Documentos")
      LordaVex.Relatorios.DefinirSQLExportacaoHeader(strSQLHeader)
      LordaVex.Relatorios.DefinirSQLExportacao(strSqlExport)
    Catch ex As Exception
      lblMsg.ForeColor = System.Drawing.Color.Red
      lblMsg.Text = "Erro: " & ex.Message
      lblMsg.Visible = True
    End Try
  End Sub

  ''' <summary>
  ''' Reloads the grids. The handler after MyError is empty, so any error raised by the call is
  ''' dropped without a message.
  ''' </summary>
  Protected Sub Pesquisar()
    On Error GoTo MyError
    CarregaGrelha()
    Exit Sub
MyError:
  End Sub

  ''' <summary>
  ''' intFiltro is ByRef, so the filter id resolved here is passed back to the caller.
  ''' </summary>
  Private Sub CarregaCombosFiltros(ByRef intFiltro As Integer)
    Dim strSql As String
    Dim lngResultado As Int64
    Try
      ' If this option has no web filter described as 'Ano' and no 'Ano' field, a field definition
      ' of Tipo 1 is inserted.
      If LerCampoTabela("OpcoesFiltros", "Opcao", "Opcao=" & intEsta_Opcao & " And OpcoesFiltros.Web<>0 And Descricao='Ano'", "") = "" Then
        If LerCampoTabela("OpcoesCampos", "Opcao", "Opcao=" & intEsta_Opcao & " And Campo='Ano'", "") = "" Then
          lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCampos(Opcao, Campo, Descricao, Tipo)  values(" & intEsta_Opcao & ", 'Ano', 'Ano', 1)")
        End If
      End If
      ' Offers shared filters, where NumeroEmpregado is NULL, and the logged-in user's own
      ' filters. With the descending sort, SQL Server places NULLs last, so the user's own filters
      ' are listed first.
      strSql = "SELECT Filtro, Descricao FROM OpcoesFiltros  WHERE Web <> 0 And Opcao=" & intEsta_Opcao & " And (NumeroEmpregado Is Null Or NumeroEmpregado=" & login.NumeroEmpregado & ") Order By OpcoesFiltros.NumeroEmpregado DESC, FiltroDefault, OpcoesFiltros.Filtro"
      With txtFiltro
        .DataValueField = "Filtro"
        .DataTextField = "Descricao"
        .DataSource = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql)
        .DataBind()
        ' When the caller passes 0, the value of the first bound item is used; Val returns 0 if
        ' the list is empty.
        If intFiltro = 0 Then
          intFiltro = Val(.Text)
        End If
        ' The value returned by FiltroFefault becomes both the selected item and the ByRef result.
        intFiltro = FiltroFefault(intFiltro, intEsta_Opcao)
        .SelectedValue = intFiltro
      End With
      imputFiltro(intFiltro, intEsta_Opcao)
    Catch ex As Exception
      lblMsg.Text = ex.Message
      lblMsg.Visible = True
    End Try
  End Sub

  ''' <summary>
  ''' On a new filter selection, the chosen filter is applied with 0 as the second argument, and
  ''' then the grids are rebuilt with it.
  ''' </summary>
  Protected Sub txtFiltro_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltro.SelectedIndexChanged

    imputFiltro(CInt(txtFiltro.Text), 0)
    CarregaGrelha()


  End Sub

End Class
