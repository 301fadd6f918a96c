Imports System.Data
Imports System.Web.UI.WebControls
Imports LordaVex.Strings
Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB

Imports System.Data.OleDb
Imports System.IO

Partial Public Class Movimentos
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' These fields live only for one request because each request gets a new Page. The running
    ''' balance restarts on every bind.
    ''' </summary>
    Dim lngBIAcumulado As Long
    ''' <summary>
    ''' Receives the figure from cell Count-8 on rows whose third-from-last cell is not 1. It is
    ''' passed to SaldoAcumuladoPreco next to lngBIAcumulado, and the other side's figure is kept or
    ''' reset depending on the date.
    ''' </summary>
    Dim lngBSAcumulado As Long
    ''' <summary>
    ''' Holds the Data of the previous data row so that a date change can be detected. It starts at
    ''' the Date default of 01-01-0001, so the first row of a bind nearly always counts as a new
    ''' date and zeroes the other side's figure.
    ''' </summary>
    Dim dtPrevDataAnterior As Date


    ''' <summary>
    ''' Runs once per grid row in bind order. It formats the date and the money cells with
    ''' strMoedaSimbolo, shows or hides the three PDF buttons, and fills cell 5 with a balance from
    ''' SaldoAcumuladoPreco. The columns it relies on are cell 12 for the type, cell 13 for the
    ''' attachment id, and the last eight columns, which stay hidden.
    ''' </summary>
    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound
        Dim dblSaldoAcumulado As Double
        Dim dataAnterior As Date
        Dim intTipo As Integer
        ' Stays 0 when cell 13 is empty. A zero id leaves StrNota empty, so the attach button is
        ' the only one of the three left visible.
        Dim lngIDFoto As Long
        Dim CodMat As String
        Dim StrNota As String = ""

        Try
            '
            '
            If e.Row.RowType = DataControlRowType.Header Then
            End If
            '
            '
            '
            If (e.Row.RowType = DataControlRowType.Pager) Then
            End If
            '
            '
            If e.Row.RowType = DataControlRowType.DataRow Then
                '
                intTipo = e.Row.Cells(12).Text.Replace("&nbsp;", "")
                ' Type 3 rows are balance lines. They have no date or attachment, so the date is
                ' left unformatted and all three PDF buttons are hidden.
                If intTipo = 3 Then ' Indica Saldo
                    '
                    If e.Row.Cells(4).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(4).Text = Format(e.Row.DataItem("Receita"), "#,###.00") + strMoedaSimbolo
                    '
                    If e.Row.Cells(3).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(3).Text = Format(e.Row.DataItem("Despesa"), "#,###.00") + strMoedaSimbolo
                    '
                    'Esconde Colunas
                    '
                    DirectCast(e.Row.Cells(0).FindControl("btnAnexarPdf"), ImageButton).Visible = False
                    DirectCast(e.Row.Cells(0).FindControl("btnPdf"), ImageButton).Visible = False
                    DirectCast(e.Row.Cells(0).FindControl("btnEliminarPdf"), ImageButton).Visible = False

                    '
                Else
                    '
                    '
                    '
                    e.Row.Cells(1).Text = Format(CDate(e.Row.DataItem("Data")), "dd-MM-yyyy")
                    '
                    If e.Row.Cells(4).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(4).Text = Format(e.Row.DataItem("Receita"), "#,###.00") + strMoedaSimbolo
                    '
                    If e.Row.Cells(3).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(3).Text = Format(e.Row.DataItem("Despesa"), "#,###.00") + strMoedaSimbolo
                    '
                    'Collocar PDF
                    '
                    If e.Row.Cells(13).Text.Replace("&nbsp;", "") <> "" Then
                        ' Val reads only the leading digits, so "12abc" gives 12 and non-numeric
                        ' text gives 0.
                        lngIDFoto = Val(e.Row.Cells(13).Text.Replace("&nbsp;", ""))
                        ' Cells(1) was already rewritten to dd-MM-yyyy above, so that text is what
                        ' gets parsed here. Moving the date formatting below this line changes the
                        ' input. Type 1 rows use OBJ_ENTRADAS and every other type uses
                        ' OBJ_SAIDAS.
                        StrNota = NotaObjectosImagens_Memo(lngIDFoto, FormataStrData(e.Row.Cells(1).Text, "#"), IIf(intTipo = 1, OBJ_ENTRADAS, OBJ_SAIDAS))
                    End If
                    '
                    If Right(StrNota, 1) <> ChrW(160) Then ' Anexou ficheiro
                        ' A note that does not end in a non-breaking space hides the view and
                        ' delete buttons and leaves attach visible. This includes the empty note
                        ' of a row without an id, because Right("", 1) is "".
                        DirectCast(e.Row.Cells(0).FindControl("btnPdf"), ImageButton).Visible = False
                        DirectCast(e.Row.Cells(0).FindControl("btnEliminarPdf"), ImageButton).Visible = False
                    Else
                        ' A note that ends in ChrW(160) with a positive id hides attach and leaves
                        ' view and delete visible.
                        If lngIDFoto > 0 Then
                            DirectCast(e.Row.Cells(0).FindControl("btnAnexarPdf"), ImageButton).Visible = False
                        End If
                    End If
                    '
                    'Calcular Saldo acumulado
                    '
                    If lblDataInicioAno.Text <> "" Then
                        ' This is an implicit string-to-Date conversion, so the label text must
                        ' parse in the server culture.
                        dataAnterior = lblDataInicioAno.Text
                    Else
                        ' Without a year-start label, the start date is 1 January of the row's own
                        ' year, so a row dated 15-03-2010 uses 01-01-2010.
                        dataAnterior = FormataStrData("01-01-" & Year(e.Row.DataItem("Data")), "#")
                    End If

                    '20100947 Código do Armazém
                    If Val(e.Row.Cells(e.Row.Cells.Count - 3).Text.Replace("&nbsp;", "")) = 1 Then
                        ' Rows must bind in query order, because lngBIAcumulado, lngBSAcumulado
                        ' and dtPrevDataAnterior carry values from one row to the next. A cell
                        ' value of 1 two cells before the end marks a warehouse row. The other
                        ' value, eight cells from the end, becomes that side's figure.
                        lngBIAcumulado = Val(e.Row.Cells(e.Row.Cells.Count - 8).Text.Replace("&nbsp;", ""))
                        '
                        If dtPrevDataAnterior <> CDate(e.Row.DataItem("Data")) Then
                            ' A warehouse row on the same date as the previous row keeps the
                            ' previous account figure. A new date zeroes it. For example, a
                            ' warehouse row on 02-01 after an account row on 02-01 keeps that
                            ' row's figure, but one on 03-01 passes 0.
                            lngBSAcumulado = 0
                        End If
                    Else 'Conta
                        ' This mirrors the warehouse branch. The account figure is taken from the
                        ' same cell, Count-8, and the warehouse figure survives only while the
                        ' date is unchanged.
                        lngBSAcumulado = Val(e.Row.Cells(e.Row.Cells.Count - 8).Text.Replace("&nbsp;", ""))
                        '
                        If dtPrevDataAnterior <> CDate(e.Row.DataItem("Data")) Then
                            ' On a new date the warehouse figure is zeroed, so a figure is never
                            ' paired with one carried over from another day.
                            lngBIAcumulado = 0
                        End If
                    End If
                    '
                    dtPrevDataAnterior = e.Row.DataItem("Data")
                    '
                    CodMat = cboArmazensContas.SelectedValue
                    ' dblSaldoAcumulado is a local, so it enters this call as 0 on every row.
                    dblSaldoAcumulado = LordaVex.FuncoesWeb.SaldoAcumuladoPreco(CodMat, lngBIAcumulado, lngBSAcumulado, dataAnterior, dtPrevDataAnterior, 0, dblSaldoAcumulado)
                    ' Assigning a Double to Text converts it with the server culture. The Format
                    ' call below then replaces this text with the currency form.
                    e.Row.Cells(5).Text = dblSaldoAcumulado
                    ' The cell was just set from a Double, so it is never empty and the formatting
                    ' always applies.
                    If e.Row.Cells(5).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(5).Text = Format(dblSaldoAcumulado, "#,###.00") + strMoedaSimbolo
                    '
                    If dblSaldoAcumulado < 0 Then
                        ' Only negative balances are coloured. Zero and positive balances keep the
                        ' grid's default colour.
                        e.Row.Cells(5).ForeColor = Drawing.Color.Red
                    End If
                    '
                End If
            End If
            '
            '
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                ' Only header and data rows hide the last eight columns. Their text stays readable
                ' server-side, which the balance code above relies on.
                e.Row.Cells(e.Row.Cells.Count - 8).Visible = False
                ' Count-relative indexes keep working if columns are added before the hidden
                ' block, as long as the last eight stay in the same order.
                e.Row.Cells(e.Row.Cells.Count - 7).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 6).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 5).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 4).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If
        Catch ex As Exception
            ' Errors are caught per row, so binding goes on and lblMsg holds the last row's error.
            lblMsg.ForeColor = Drawing.Color.Red
            ' The ex.Message replaces any earlier text, so when several rows fail, only the last
            ' failure is shown.
            lblMsg.Text = "Erro: " + ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Exports the query from LerSQLExportacao as a CSV file. The header query and the report title
    ''' come from the same Relatorios module.
    ''' </summary>
    Protected Sub btnOpenOffice_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOpenOffice.Click
        Dim strSQL, strSQLHeader As String
        strSQL = LordaVex.Relatorios.LerSQLExportacao()
        ' Comparing a String with Nothing by <> treats Nothing as "", so an empty query also skips
        ' the export.
        If strSQL <> Nothing Then
            ' The header query is read only after the main query proved non-empty, so an empty
            ' export makes no second call.
            strSQLHeader = LordaVex.Relatorios.LerSQLExportacaoHeader()
            ' Slashes are removed from the title so it can serve as a file name, for example "A/B"
            ' becomes "AB.csv".
            Exportacao.ExportarParaCsv(strSQL, strSQLHeader, LordaVex.Relatorios.LerTitulo().Replace("/", "") + ".csv")
        End If
    End Sub


    ''' <summary>
    ''' Exports the same stored query to Excel. The second, optional argument is left at its default
    ''' and "Movimentos" is passed as the third.
    ''' </summary>
    Protected Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim strSQL As String
        strSQL = LordaVex.Relatorios.LerSQLExportacao()
        If strSQL <> Nothing Then
            Exportacao.ExportarParaExcel(strSQL, , "Movimentos")
        End If
    End Sub

    ''' <summary>
    ''' The Word export uses the same empty-query check and passes a fixed title with a slash.
    ''' Unlike the CSV path, this title is not turned into a file name here.
    ''' </summary>
    Protected Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim strSQL As String
        strSQL = LordaVex.Relatorios.LerSQLExportacao()
        If strSQL <> Nothing Then
            Exportacao.ExportarParaWord(strSQL, , "Movimentos Receitas / Despesas")
        End If
    End Sub

#Region "Filtros"
    ''' <summary>
    ''' intFiltro is ByRef, so the caller sees the filter finally chosen.
    ''' </summary>
    Private Sub CarregaCombosFiltros(ByRef intFiltro As Integer)
        ' Receives the return value of each FastExecNonQuery call during the first-run setup.
        Dim lngRegisto As Long
        Dim lngFiltro As Long
        Dim strSQL As String
        Try

            ' The first time an option is used with no web filter named Descrição, the needed
            ' fields and a three-line filter are created. Each line's Valor '?' is what
            ' imputFiltro turns into a prompted input.
            If LerCampoTabela("OpcoesFiltros", "Opcao", "Opcao=" & intEsta_Opcao & " And OpcoesFiltros.Web<>0 And Descricao='Descrição'", "") = "" Then
                ' Each OpcoesCampos row is inserted only if missing, so reruns after a partial
                ' failure do not duplicate the Descricao or CodigoMaterial fields.
                If LerCampoTabela("OpcoesCampos", "Opcao", "Opcao=" & intEsta_Opcao & " And Campo='Descricao'", "") = "" Then
                    lngRegisto = FastExecNonQuery("Insert into OpcoesCampos(Opcao, Campo, Descricao, Tipo) " & _
                    " values(" & intEsta_Opcao & ", 'Descricao', 'Descrição', 0)")
                End If
                '
                If LerCampoTabela("OpcoesCampos", "Opcao", "Opcao=" & intEsta_Opcao & " And Campo='CodigoMaterial'", "") = "" Then
                    ' CodigoMaterial is registered with the label Código and Tipo 0, the same Tipo
                    ' as Descricao.
                    lngRegisto = FastExecNonQuery("Insert into OpcoesCampos(Opcao, Campo, Descricao, Tipo) " & _
                    " values(" & intEsta_Opcao & ", 'CodigoMaterial', 'Código', 0)")
                End If
                '
                lngFiltro = ProximoNumero("Filtro", "OpcoesFiltros")
                ' The new filter takes the next Filtro number, FiltroDefault 0 and Web -1, and no
                ' NumeroEmpregado is supplied. It gets three lines, numbered by Contador 1 to 3,
                ' on Descricao, Data and Data. The last line stores Null in Conjuncao, while the
                ' first two store 0.
                lngRegisto = FastExecNonQuery("Insert into OpcoesFiltros(Filtro, Opcao, Descricao, FiltroDefault, Web) " & _
                " values(" & lngFiltro & " , " & intEsta_Opcao & ", 'Descrição', 0, -1)")
                '
                lngRegisto = FastExecNonQuery("Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) " & _
                " values(" & lngFiltro & ", 1 , " & intEsta_Opcao & ", 6, 'Descricao', '?', 0)")
                '
                lngRegisto = FastExecNonQuery("Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) " & _
                " values(" & lngFiltro & ", 2 , " & intEsta_Opcao & ", 3, 'Data', '?', 0)")
                '
                lngRegisto = FastExecNonQuery("Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) " & _
                " values(" & lngFiltro & ", 3 , " & intEsta_Opcao & ", 4, 'Data', '?', Null)")
            End If
            '
            '
            '
            If LerCampoTabela("OpcoesCampos", "Opcao", "Opcao=" & intEsta_Opcao & " And Campo='Ano'", "") = "" Then
                ' This check runs on every call, whether or not the Descrição filter already
                ' existed. That way the Ano field with Tipo 1 and Ocultar 0 is added to options
                ' set up earlier too.
                FastExecNonQuery("Insert into OpcoesCampos(Opcao, Campo, Descricao, Tipo, Ocultar) " & _
                " values(" & intEsta_Opcao & ", 'Ano', 'Ano', 1, 0)")
            End If

            ' This lists shared filters, where NumeroEmpregado is Null, together with filters
            ' owned by the logged-in employee.
            strSQL = "SELECT Filtro, Descricao FROM OpcoesFiltros " & _
            " WHERE Web <> 0 And Opcao=" & intEsta_Opcao & " And (NumeroEmpregado Is Null Or NumeroEmpregado=" & login.NumeroEmpregado & ")" & _
            " Order By OpcoesFiltros.NumeroEmpregado DESC, FiltroDefault, OpcoesFiltros.Filtro"
            ' The list is ordered by NumeroEmpregado descending, then FiltroDefault, then Filtro.
            ' Filtro is the stored value and Descricao the shown text.
            txtFiltro.DataValueField = "Filtro"
            txtFiltro.DataTextField = "Descricao"
            txtFiltro.DataSource = FastExecReader(strSQL)
            txtFiltro.DataBind()
            '
            If intFiltro = 0 Then intFiltro = Val(txtFiltro.Text)
            ' A caller passing 0 first gets the value of the list's selected item, or 0 from Val
            ' when the list is empty. FiltroFefault then decides the final id, which is written
            ' back through the ByRef parameter.
            intFiltro = FiltroFefault(intFiltro, intEsta_Opcao)
            ' A value missing from the list makes SelectedValue throw, and the Catch shows the
            ' message.
            txtFiltro.SelectedValue = intFiltro
            '
            imputFiltro(intFiltro, intEsta_Opcao)
            '
        Catch ex As Exception
            ' Unlike the grid handler, this does not set ForeColor, so the message keeps whatever
            ' colour lblMsg had.
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the prompted inputs for the newly selected filter and then reloads the grid. Text
    ''' is converted to Integer implicitly, so empty text would throw here, and this handler has no
    ''' Try.
    ''' </summary>
    Protected Sub txtFiltro_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFiltro.SelectedIndexChanged
        '
        imputFiltro(txtFiltro.Text)
        '
        CarregaGrelha()
        '
    End Sub

    ''' <summary>
    ''' Reads the filter's lines through CriaSqlFiltro. Each line whose Valor is '?' becomes a
    ''' prompt in one of six slots, chosen by its row position rather than by Contador. One
    ''' Pesquisar button is then shown according to the number of lines. StrFiltro is never changed
    ''' after being set to "", so every path shown returns an empty string.
    ''' </summary>
    Function imputFiltro(ByVal Filtro As Integer, Optional ByVal intEsta_Opcao As Integer = 0) As String
        Dim dt As New DataTable, StrQuery, StrFiltro As String, lngRegisto As Long, intLinha As Integer = 1
        '
        '
        '
        '
        ' 20080804
        If temCampo("OpcoesCampos", "LookupSQL1") = False Then
            ' On a database without LookupSQL1, the column is added and then filled for the fields
            ' these updates match. The check makes later calls skip the whole block.
            lngRegisto = FastExecNonQuery("ALTER TABLE OpcoesCampos Add LookupSQL1 Text Null;")
            ' This update matches fields whose LookupSQL contains ", Nome F" or ", Nome, N", or
            ' whose Campo ends in NumeroEmpregado, and gives them a lookup of employee numbers
            ' with names.
            StrQuery = "Update OpcoesCampos Set LookupSQL1='Select * From (Select NumeroEmpregado As Número, (Select Objectos.Descricao From Objectos Where Objectos.IdObjecto=Pessoal.IdObjecto) As Nome FROM Pessoal Where NumeroEmpregado >= 1) As Pesquisa Order By Nome' Where OpcoesCampos.LookupSQL Like '%, Nome F%' Or OpcoesCampos.LookupSQL Like '%, Nome, N%' Or OpcoesCampos.Campo Like '%NumeroEmpregado'"
            lngRegisto = FastExecNonQuery(StrQuery)
            ' This update matches fields named CentroCusto or ending in ".CentroCusto" and gives
            ' them a lookup of cost centres with descriptions.
            StrQuery = "Update OpcoesCampos Set LookupSQL1='Select * From (Select CentroCusto As [Centro Custo], Descricao As Descrição FROM CentroCusto) As Pesquisa Order By [Descrição]' Where OpcoesCampos.Campo Like '%.CentroCusto' Or OpcoesCampos.Campo='CentroCusto'"
            lngRegisto = FastExecNonQuery(StrQuery)
        End If
        '
        '
        StrQuery = CriaSqlFiltro(Filtro)
        ' Each row is one filter line and supplies Valor, ValorFiltro, Descricao,
        ' DescricaoOperador, Tipo, Campo, LookupSql and Contador.
        dt = FastExecReader(StrQuery)
        '
        StrFiltro = ""
        '
        If dt.Rows.Count = 0 Then
            ' This returns before the six slots are reset, so inputs from the previously shown
            ' filter stay on screen.
            lblMsg.Text = "O filtro não tem nenhuma linha."
            ' The message is shown without a colour change, and the grid reload in the caller
            ' still runs.
            lblMsg.Visible = True
            Return StrFiltro
        End If
        '
        lblFiltroContador.Text = ""
        ' All six slots go through InicializarFiltro before any is filled. A slot whose line is
        ' not prompted is not touched again in the loop below.
        InicializarFiltro(1)
        InicializarFiltro(2)
        InicializarFiltro(3)
        InicializarFiltro(4)
        InicializarFiltro(5)
        InicializarFiltro(6)
        '
        intLinha = 1
        '
        '
        Do Until intLinha > dt.Rows.Count
            ' A line with any other Valor, or with Null, is a fixed condition and gets no input.
            ' Because slots follow row position, a fixed second line leaves slot 2 unused while a
            ' prompted third line fills slot 3.
            If Not IsDBNull(dt.Rows(intLinha - 1).Item("Valor")) AndAlso _
            CStr(dt.Rows(intLinha - 1).Item("Valor")) = "?" Then
                Dim StrCampo As String, StrOperador As String, strValorFiltro As String
                '
                '
                '
                If IsDBNull(dt.Rows(intLinha - 1).Item("Descricao")) Then
                    StrCampo = ""
                Else
                    StrCampo = dt.Rows(intLinha - 1).Item("Descricao")
                End If
                '
                If IsDBNull(dt.Rows(intLinha - 1).Item("DescricaoOperador")) Then
                    StrOperador = ""
                Else
                    ' The word "Semelhante" is removed from the operator before it goes into the
                    ' label.
                    StrOperador = StrTran(dt.Rows(intLinha - 1).Item("DescricaoOperador"), "Semelhante", "")
                End If
                '
                If IsDBNull(dt.Rows(intLinha - 1).Item("ValorFiltro")) Then
                    strValorFiltro = ""
                Else
                    ' Concatenating with "" keeps the value a String even when the column type is
                    ' not text.
                    strValorFiltro = "" + CStr(dt.Rows(intLinha - 1).Item("ValorFiltro"))
                End If
                '
                '
                If intLinha = 1 Then
                    '
                    If Val(dt.Rows(intLinha - 1).Item("Tipo")) = 2 And Right(dt.Rows(intLinha - 1).Item("Campo"), 1) <> ")" Then
                        ' Tipo 2 gets the date box only when Campo does not end in ")". A Campo
                        ' written as an expression such as "Month(Data)" gets the text box
                        ' instead. The unused box of the pair is cleared, so it carries no stale
                        ' value.
                        txtFiltroData1.Visible = True
                        txtFiltroData1.Text = strValorFiltro
                        txtFiltroValor1.Text = ""
                    Else
                        txtFiltroValor1.Visible = True
                        txtFiltroValor1.Text = strValorFiltro
                        txtFiltroData1.Text = ""
                    End If
                    '
                    LabelValor1.Visible = True
                    ' The label joins field and operator with a space. For example, Descrição with
                    ' the operator "Semelhante a" becomes "Descrição  a:" once Semelhante is
                    ' removed.
                    LabelValor1.Text = StrCampo + " " + StrOperador + ":"
                    '
                    txtFiltroValor1.Focus()
                    '
                ElseIf intLinha = 2 Then
                    '
                    If Val(dt.Rows(intLinha - 1).Item("Tipo")) = 2 And Right(dt.Rows(intLinha - 1).Item("Campo"), 1) <> ")" Then
                        ' Slot 2 follows the same date-or-text rule as slot 1, but only slot 1
                        ' receives focus.
                        txtFiltroData2.Visible = True
                        txtFiltroData2.Text = strValorFiltro
                        txtFiltroValor2.Text = ""
                    Else
                        txtFiltroValor2.Visible = True
                        txtFiltroValor2.Text = strValorFiltro
                        txtFiltroData2.Text = ""
                    End If
                    '
                    LabelValor2.Visible = True
                    LabelValor2.Text = StrCampo + " " + StrOperador + ":"
                    '
                ElseIf intLinha = 3 Then
                    '
                    If Val(dt.Rows(intLinha - 1).Item("Tipo")) = 2 And Right(dt.Rows(intLinha - 1).Item("Campo"), 1) <> ")" Then
                        txtFiltroData3.Visible = True
                        txtFiltroData3.Text = strValorFiltro
                        txtFiltroValor3.Text = ""
                    Else
                        txtFiltroValor3.Visible = True
                        txtFiltroValor3.Text = strValorFiltro
                        txtFiltroData3.Text = ""
                    End If
                    '
                    LabelValor3.Visible = True
                    LabelValor3.Text = StrCampo + " " + StrOperador + ":"
                    '
                ElseIf intLinha = 4 Then
                    '
                    If Val(dt.Rows(intLinha - 1).Item("Tipo")) = 2 And Right(dt.Rows(intLinha - 1).Item("Campo"), 1) <> ")" Then
                        txtFiltroData4.Visible = True
                        txtFiltroData4.Text = strValorFiltro
                        txtFiltroValor4.Text = ""
                    Else
                        txtFiltroValor4.Visible = True
                        txtFiltroValor4.Text = strValorFiltro
                        txtFiltroData4.Text = ""
                    End If
                    '
                    LabelValor4.Visible = True
                    LabelValor4.Text = StrCampo + " " + StrOperador + ":"
                    '
                ElseIf intLinha = 5 Then
                    '
                    If Val(dt.Rows(intLinha - 1).Item("Tipo")) = 2 And Right(dt.Rows(intLinha - 1).Item("Campo"), 1) <> ")" Then
                        txtFiltroData5.Visible = True
                        txtFiltroData5.Text = strValorFiltro
                        txtFiltroValor5.Text = ""
                    Else
                        txtFiltroValor5.Visible = True
                        txtFiltroValor5.Text = strValorFiltro
                        txtFiltroData5.Text = ""
                    End If
                    '
                    LabelValor5.Visible = True
                    LabelValor5.Text = StrCampo + " " + StrOperador + ":"
                    '
                ElseIf intLinha = 6 Then
                    '
                    If Val(dt.Rows(intLinha - 1).Item("Tipo")) = 2 And Right(dt.Rows(intLinha - 1).Item("Campo"), 1) <> ")" Then
                        txtFiltroData6.Visible = True
                        txtFiltroData6.Text = strValorFiltro
                        txtFiltroValor6.Text = ""
                    Else
                        txtFiltroValor6.Visible = True
                        txtFiltroValor6.Text = strValorFiltro
                        txtFiltroData6.Text = ""
                    End If
                    '
                    LabelValor6.Visible = True
                    LabelValor6.Text = StrCampo + " " + StrOperador + ":"
                    '
                End If
                '
                If Not IsDBNull(dt.Rows(intLinha - 1).Item("LookupSql")) Then
                    ' The lookup combo is loaded only when LookupSql is not Null. It gets the slot
                    ' number, the filter, the current value and the line's Contador. Rows past the
                    ' sixth match no slot branch but still reach this call.
                    CarregaComboCampoPesquisa(intLinha, dt.Rows(intLinha - 1).Item("LookupSql"), Filtro, strValorFiltro, dt.Rows(intLinha - 1).Item("Contador"))
                End If
            End If
            '
            intLinha = intLinha + 1
            '
        Loop

        '
        '20081217
        If intLinha <= 4 Then
            ' After the loop intLinha is the row count plus one, counting fixed lines too. Up to
            ' three rows show Pesquisar3, four show Pesquisar4, five show Pesquisar5, and six or
            ' more show Pesquisar6. For example, two rows leave intLinha at 3.
            Pesquisar3.Visible = True
        ElseIf intLinha = 5 Then
            Pesquisar4.Visible = True
        ElseIf intLinha = 6 Then
            Pesquisar5.Visible = True
        Else
            Pesquisar6.Visible = True
        End If
        '
        imputFiltro = StrFiltro

    End Function

#End Region

End Class
