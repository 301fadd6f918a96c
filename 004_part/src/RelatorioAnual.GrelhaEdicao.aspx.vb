Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB

Partial Public Class RelatorioAnual
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Propriedades"
#End Region

    ''' <summary>
    ''' Builds the editable grid of a yearly report that lists the receipts and expenses of one
    ''' movement type side by side, with a running balance. CarregaGrelhaEdit turns the chosen
    ''' filter into a WHERE clause and makes sure the start year has a row in MesesAberturaFecho. It
    ''' then fills the year start and end labels and binds the union of entry lines and exit lines
    ''' to grdDadosEdit. During that bind, grdDadosEdit_RowDataBound runs once per row to format
    ''' dates and amounts and compute the balance from the year-start label. The two page fields
    ''' carry values from row to row within one bind and start at zero on each request.
    ''' </summary>
    Dim lngBSAcumulado As Long, lngBIAcumulado As Long

#Region "Variáveis"
#End Region

#Region "Função localizar"

    'Reamostrar a grelha após um comando "command" do utilizador
    Private Sub CarregaGrelhaEdit()
        Dim objConn As LordaVex.DAL.OLEDB.LigacaoOLEDB
        Dim dtDados As DataTable
        Dim dtDados2 As DataTable

        Dim strSQL2 As String = "", strSQL2Comp As String = "", strSQL2R As String = "", strSQL2D As String = ""
        Dim strCampoVazio = "<FONT style=""BACKGROUND-COLOR: #330099"" color=""#ffffff"">", strFimCampoVazio = "</FONT>"
        Dim strOrdenacao As String, strCampos As String, strResultado As String, strArmazem As String
        Dim strFiltro As String
        ' Rows 1 to 6 hold the six value/date pairs typed into the filter boxes, with the value in
        ' column 0 and the date in column 1; row 0 and column 2 stay empty.
        Dim ValoresFiltro(6, 2) As String
        Dim lResultado As Long
        Dim DataFim As Date
        Dim dataInicio As Date

        'Instancia a Classe 
        objConn = New LordaVex.DAL.OLEDB.LigacaoOLEDB

        dtDados = New DataTable
        dtDados2 = New DataTable

        Dim intAno As Integer

        Try
            strArmazem = ""
            strCampos = ""

            ' Warehouse is fixed at "1", and both halves of the union below filter on it.
            strArmazem = "1"

            strFiltro = ""
            ' A filter is built only when one is selected; with none, the query has no WHERE and
            ' the year labels keep their previous text.
            If txtFiltro.Text <> "" Then
                ValoresFiltro(1, 0) = txtFiltroValor1.Text
                ValoresFiltro(1, 1) = txtFiltroData1.Text
                ValoresFiltro(2, 0) = txtFiltroValor2.Text
                ValoresFiltro(2, 1) = txtFiltroData2.Text
                ValoresFiltro(3, 0) = txtFiltroValor3.Text
                ValoresFiltro(3, 1) = txtFiltroData3.Text
                ValoresFiltro(4, 0) = txtFiltroValor4.Text
                ValoresFiltro(4, 1) = txtFiltroData4.Text
                ValoresFiltro(5, 0) = txtFiltroValor5.Text
                ValoresFiltro(5, 1) = txtFiltroData5.Text
                ValoresFiltro(6, 0) = txtFiltroValor6.Text
                ValoresFiltro(6, 1) = txtFiltroData6.Text
                'Constroi a "pedaço" do SQL para cada filtro
                strFiltro = LordaVex.FuncoesWeb.CriaFiltro2(txtFiltro.SelectedValue, ValoresFiltro, "", "")
                If strFiltro <> "" Then
                    If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                        'Corrige o facto de alguns SQLs de acesso guardados na BD, usarem o caracter "#" em vez de ' para datas, o que é incompativel com o SQLServer
                        strFiltro = StrTran(strFiltro, "#", "'", 0, 0)
                    End If
                End If
            End If

            If strFiltro <> "" Then
                ' The result is a semicolon-separated list read by position: field 2 is the start
                ' date, field 3 the end date and field 12 the year. A list with fewer than 13
                ' fields makes Split(...)(12) throw, which lands in the Catch below.
                strResultado = LordaVex.FuncoesWeb.lerfiltroSeleccionado(txtFiltro.Text, txtFiltroValor1.Text, txtFiltroData1.Text, txtFiltroValor2.Text, txtFiltroData2.Text, txtFiltroValor3.Text, txtFiltroData3.Text, txtFiltroValor4.Text, txtFiltroData4.Text, txtFiltroValor5.Text, txtFiltroData5.Text, txtFiltroValor6.Text, txtFiltroData6.Text, "")
                If strResultado.Split(";")(2) <> "" Then
                    dataInicio = strResultado.Split(";")(2)
                End If
                ' An unset Date equals Nothing, so when the filter gave no start date the report
                ' starts from today.
                If dataInicio = Nothing Then
                    dataInicio = Now
                End If
                If strResultado.Split(";")(3) <> "" Then
                    DataFim = strResultado.Split(";")(3)
                Else
                    ' With no end date, the end falls on December 31 of the start date's year: a
                    ' start in year Y gives the text "Y-12-31", converted implicitly to Date.
                    DataFim = Year(dataInicio) & "-12-31"
                End If
                If strResultado.Split(";")(12) <> "" Then
                    ' intAno stays 0 when field 12 is empty, and that chooses the fallback branch
                    ' at the year-label lookup below.
                    intAno = strResultado.Split(";")(12)
                End If
                ' Appending "" turns a missing scalar into an empty string. When the start year
                ' has no row yet, one is inserted as month 1, situation 1, opened today, covering
                ' January 1 to December 31, so the label lookups that follow find it.
                If LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataInicio From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & Year(dataInicio)) & "" = "" Then
                    lResultado = LigacaoFastOLEDB.FastExecNonQuery("Insert Into MesesAberturaFecho(Ano, Mes, Situacao, Abertura, DataInicio, DataFim) Values(" & Year(dataInicio) & ", 1, 1, '" & Format(Now, "yyyy-MM-dd") & "', '" & Format(CDate(Year(dataInicio) & "-01-01"), "yyyy-MM-dd") & "', '" & Format(CDate(Year(dataInicio) & "-12-31"), "yyyy-MM-dd") & "')")
                End If
                ' With an explicit year, both labels come from that year's row. Otherwise the
                ' start comes from the start date's year and the end from the end date's year,
                ' which may be two different rows when the filter spans a year change.
                If intAno > 0 Then
                    lblDataInicioAno.Text = CStr(LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataInicio From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & intAno))
                    lblDataFimAno.Text = CStr(LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataFim From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & intAno))
                Else
                    lblDataInicioAno.Text = CStr(LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataInicio From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & Year(dataInicio)))
                    lblDataFimAno.Text = CStr(LigacaoFastOLEDB.FastExecScalar("Select Top 1 DataFim From MesesAberturaFecho Where MesesAberturaFecho.Ano=" & Year(DataFim)))
                End If
            End If

            'Constroi a string de receitas do SQL
            strSQL2R = " SELECT"
            If Val(lblTipoMovimento.Text) = 10 Then
                ' For movement type 10, receipts are ranked by material type: CodigoTipo 6 gives
                ' 0, 9 gives 3 and any other gives 4. Expenses always get 1, so ORDER BY Ordem
                ' puts type-6 receipts first, then expenses, then type 9, then the rest. For other
                ' movement types every row gets 1.
                strSQL2R = strSQL2R & " Case when MeiosMateriais.CodigoTipo In(6) Then 0 Else Case when MeiosMateriais.CodigoTipo In(9) Then 3 Else 4 End End As Ordem"
            Else
                strSQL2R = strSQL2R & " 1 As Ordem"
            End If
            ' Ano is the year whose DataInicio..DataFim range contains the movement date, and NULL
            ' when no row covers it.
            strSQL2R = strSQL2R & ", 1 As Tipo, MeiosMateriaisEntradas.Entrada As Movimento, (Select Top 1 MesesAberturaFecho.Ano From MesesAberturaFecho Where MeiosMateriaisEntradas.Data>=MesesAberturaFecho.DataInicio And MeiosMateriaisEntradas.Data<=MesesAberturaFecho.DataFim) As Ano, MeiosMateriaisEntradas.Data, MeiosMateriaisEntradas.IdObjecto,"
            ' The employee name is appended only when the header has an employee number above 0.
            strSQL2R = strSQL2R & " MeiosMateriais.Descricao + Case When MeiosMateriaisEntradas.NumeroEmpregado>0 Then ' - ' + (Select Pessoal.Nome From Pessoal Where Pessoal.NumeroEmpregado=MeiosMateriaisEntradas.NumeroEmpregado) Else '' End  As Descricao,"
            ' Both halves of the UNION ALL must list the same columns in the same order. Receipts
            ' (Tipo 1) fill QuantidadeEntrada and Receita, expenses (Tipo 2) fill QuantidadeSaida
            ' and Despesa, and each leaves the other side Null.
            strSQL2R = strSQL2R & " MeiosMateriaisEntradasLinhas.Contador, MeiosMateriaisEntradasLinhas.CodigoMaterial, MeiosMateriaisEntradasLinhas.UnidadeMovimentacao, MeiosMateriaisEntradasLinhas.Quantidade As QuantidadeEntrada, Null As QuantidadeSaida,"
            strSQL2R = strSQL2R & " MeiosMateriaisEntradasLinhas.Preco As Receita, Null As Despesa, '' As Saldo, MeiosMateriaisEntradas.NumeroEmpregado"
            strSQL2R = strSQL2R & " FROM MeiosMateriais INNER JOIN (MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas ON MeiosMateriaisEntradasLinhas.Entrada = MeiosMateriaisEntradas.Entrada And MeiosMateriaisEntradasLinhas.Armazem = MeiosMateriaisEntradas.Armazem) ON MeiosMateriais.CodigoMaterial = MeiosMateriaisEntradasLinhas.CodigoMaterial"
            strSQL2R = strSQL2R & " Where MeiosMateriaisEntradas.TipoEntrada=" & lblTipoMovimento.Text & " And MeiosMateriaisEntradas.Armazem='" & strArmazem & "'"

            'Constroi a string de despesas do SQL
            strSQL2D = "SELECT 1 As Ordem, 2 As Tipo, MeiosMateriaisSaidas.Saida As Movimento, (Select Top 1 MesesAberturaFecho.Ano From MesesAberturaFecho Where MeiosMateriaisSaidas.Data>=MesesAberturaFecho.DataInicio And MeiosMateriaisSaidas.Data<=MesesAberturaFecho.DataFim) As Ano, MeiosMateriaisSaidas.Data, MeiosMateriaisSaidas.IdObjecto, (Select MeiosMateriais.Descricao From MeiosMateriais Where MeiosMateriais.CodigoMaterial=MeiosMateriaisSaidasLinhas.CodigoMaterial) + Case When MeiosMateriaisSaidas.NumeroEmpregado>0 Then ' - ' + (Select Pessoal.Nome From Pessoal Where Pessoal.NumeroEmpregado=MeiosMateriaisSaidas.NumeroEmpregado) Else '' End  As Descricao, Null As Contador, MeiosMateriaisSaidasLinhas.CodigoMaterial, MeiosMateriaisSaidasLinhas.UnidadeMovimentacao, Null As QuantidadeEntrada, MeiosMateriaisSaidasLinhas.Quantidade as QuantidadeSaida, Null As Receita, MeiosMateriaisSaidasLinhas.Preco As Despesa, '' As Saldo, MeiosMateriaisSaidas.NumeroEmpregado FROM MeiosMateriaisSaidasLinhas INNER JOIN MeiosMateriaisSaidas ON MeiosMateriaisSaidasLinhas.Saida = MeiosMateriaisSaidas.Saida And MeiosMateriaisSaidasLinhas.Armazem = MeiosMateriaisSaidas.Armazem"
            strSQL2D = strSQL2D & " Where MeiosMateriaisSaidas.TipoSaida=" & lblTipoMovimento.Text & " And MeiosMateriaisSaidas.Armazem='" & strArmazem & "'"

            ' The filter is applied to the outer derived table, so it can use the alias columns of
            ' the union, such as Ano, Data, Receita or Tipo.
            strSQL2 = "Select * From ( " & strSQL2R & " Union All " & strSQL2D & ") As ReceitasDespesas" & IIf(strFiltro <> "", " Where " & strFiltro, "")
            ' Val turns a non-numeric filter id into 0. A stored ordering is placed after Ordem,
            ' so the material-type grouping above always comes first.
            strOrdenacao = LigacaoFastOLEDB.FastExecScalar("Select OpcoesFiltros.Ordenacao from OpcoesFiltros Where OpcoesFiltros.Filtro=" & Val(txtFiltro.Text)) & ""
            If strOrdenacao <> "" Then
                strSQL2 = strSQL2 & " Order By Ordem, " & strOrdenacao & ", Tipo, Movimento"
            Else
                strSQL2 = strSQL2 & " Order By Ordem, Data, Tipo, Movimento"
            End If

            objConn.DataAdapter.SelectCommand.CommandText = strSQL2

            'Preenche a tabel de objectos com os codigos retornados pela consulta à Base de dados.
            objConn.DataAdapter.Fill(dtDados2)

            ' DataBind raises RowDataBound for every row, which reads lblDataInicioAno as set
            ' above.
            grdDadosEdit.DataSource = dtDados2
            grdDadosEdit.DataBind()

            If dtDados2.Rows.Count = 0 Then
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Não existem registos para o filtro indicado"
                lblMsg.Visible = True
            Else
                lblMsg.Visible = False
            End If
        Catch ex As Exception
            ' Any failure, including a malformed filter result, is shown in red; if it happens
            ' before DataBind, the grid is not rebound.
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

#End Region

#Region "Grid de Dados"

#Region "Grelha de Alteração"

    ''' <summary>
    ''' Runs once per grid row during DataBind, in query order, which the balance carried in the
    ''' page fields relies on.
    ''' </summary>
    Protected Sub grdDadosEdit_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosEdit.RowDataBound

        ' Acumulado starts at 0 on every row and is passed to SaldoAcumuladoPreco as its last
        ' argument, so only the two page fields carry anything between rows.
        Dim Acumulado As Double
        Dim DataInicio As Date

        Dim Tipo As Integer

        Try
            If e.Row.RowType = DataControlRowType.DataRow Then

                Tipo = e.Row.Cells(indexEditTipo).Text.Replace("&nbsp;", "")

                ' The date is taken from the data item, not the cell text, and shown as
                ' day-month-year.
                e.Row.Cells(1).Text = Format(CDate(e.Row.DataItem("Data")), "dd-MM-yyyy")

                'Preenche a moeda devida
                If e.Row.Cells(4).Text.Replace("&nbsp;", "") <> "" Then
                    ' GridView renders empty values as "&nbsp;", so only cells that hold an amount
                    ' get the fixed-point format and currency symbol: cell 4 for receipts, cell 3
                    ' for expenses.
                    e.Row.Cells(4).Text = Format(e.Row.DataItem("Receita"), "F") & strMoedaSimbolo
                End If
                If e.Row.Cells(3).Text.Replace("&nbsp;", "") <> "" Then
                    e.Row.Cells(3).Text = Format(e.Row.DataItem("Despesa"), "F") & strMoedaSimbolo
                End If

                ' Without a year-start label, the balance starts on January 1 of the row's own
                ' year.
                If lblDataInicioAno.Text <> "" Then
                    DataInicio = CDate(lblDataInicioAno.Text)
                Else
                    DataInicio = LordaVex.FuncoesWeb.FormataStrData("01-01-" & Year(CDate(e.Row.DataItem("Data"))), "#")
                End If

                ' When the cell three from the end holds 1, the value eight from the end goes to
                ' lngBIAcumulado; otherwise it goes to lngBSAcumulado. The other field keeps the
                ' value from an earlier row.
                If Val(e.Row.Cells(e.Row.Cells.Count - 3).Text.Replace("&nbsp;", "")) = 1 Then
                    lngBIAcumulado = Val(e.Row.Cells(e.Row.Cells.Count - 8).Text.Replace("&nbsp;", ""))
                Else
                    lngBSAcumulado = Val(e.Row.Cells(e.Row.Cells.Count - 8).Text.Replace("&nbsp;", ""))
                End If

                ' Balance from the year start up to this row's date, for warehouse "1" and the
                ' current movement type.
                Acumulado = LordaVex.FuncoesWeb.SaldoAcumuladoPreco("1", lngBIAcumulado, lngBSAcumulado, DataInicio, CDate(e.Row.DataItem("Data")), Val(lblTipoMovimento.Text), Acumulado)

                e.Row.Cells(5).Text = Acumulado
                If e.Row.Cells(5).Text.Replace("&nbsp;", "") <> "" Then
                    'Coloca o formato Moeda
                    e.Row.Cells(5).Text = Format(Acumulado, "F") & strMoedaSimbolo
                End If

                ' Negative balances are shown in red.
                If Acumulado < 0 Then
                    e.Row.Cells(5).ForeColor = System.Drawing.Color.Red
                End If

            End If

            ' The last nine columns are hidden in header and data rows but keep their text, so
            ' code such as the reads above can still use them. Footer rows are left as they are.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(e.Row.Cells.Count - 9).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 8).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 7).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 6).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 5).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 4).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If

        Catch ex As Exception
            ' The exception is caught inside the handler, so one bad row shows an error but later
            ' rows still bind.
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

#End Region

#End Region

End Class
