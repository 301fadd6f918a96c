' Formats the per-day punch grid of an ASP.NET page and loads the lookups it depends on.
' InicializarCoresValidacao fills the lngCor colour fields from the CoresGrelha table, and the
' grid's RowDataBound handler reads them to colour each punch link. When the header row is bound,
' the handler stores in UltimaColunaExtras and UltimaColunaFaltas where the extra-hours and
' absence columns end. Each data row bound after it uses those fields to colour its trailing
' columns, so the header must be bound first. CarregaCombosFiltros fills the filter combo and
' applies the chosen filter, and changing the combo applies a filter again and reruns one of two
' searches, depending on the view mode.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '    // Variáveis de escopo public----------------------------------------------------

    Protected Sub grdDadosPonto_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosPonto.RowDataBound
        ' Any exception while formatting a row is shown in lblMsg instead of propagating, and the
        ' cells already changed in that row keep their new values.
        Try
            Dim intBase As Integer
            Dim intNumCol As Integer
            Dim dtData As Date
            Dim dtDataHoraEdicao As Date
            Dim intPontoAtual As Integer
            Dim intTemp As Integer
            Dim intNumEmpregado As Long
            Dim lngCorAux As Long
            Dim strData As String
            Dim strDataHoraEdicao As String
            Dim strLinkEditar2 As String
            Dim strHora2 As String
            Dim intValorTotalizador As Integer
            Dim strCodigoJustificacao As String

            ' Column 5 is the first punch column. Columns 3 and 4 take the weekday and the date,
            ' column intBase + maxPontosDia holds the daily total, the next one holds the balance,
            ' and the columns after that hold the extras, absences and other totals.
            intBase = 5
            ' intNumCol is taken before any cell is hidden. Hiding does not remove cells, so the
            ' last four columns stay at intNumCol - 4 to intNumCol - 1.
            intNumCol = e.Row.Cells.Count
            If e.Row.RowType = DataControlRowType.Header Then
                '            // Acrescenta Data e separador Latino após o indice 5
                '            // empurrando as colunas seguintes para a direita
                '            // Coloca o inicio das horas extras no ínicio após os pontos
                '            // Coloca o inicio das horas faltas no ínicio após as extras
                For intTemp = 0 To maxPontosDia
                    '                    // Substitui os cabeçalhos com um valor numérico para uma string
                    If IsNumeric(e.Row.Cells(intBase + intTemp).Text) Then
                        ' Numbered punch headers alternate: 1 becomes Entrada, 2 becomes Saída, 3
                        ' becomes Entrada, and so on. The loop runs to maxPontosDia inclusive, so
                        ' it also reaches the total column, which is renamed only if its header is
                        ' numeric.
                        e.Row.Cells(intBase + intTemp).Text =
                            IIf((CInt(e.Row.Cells(intBase + intTemp).Text) Mod 2) = 1, "Entrada", "Saída")
                    End If
                Next

                ' Prefixes mark the group of each trailing column and are stripped from the header
                ' text, and for E_ and F_ the column index is stored. The fields are overwritten
                ' on every match, so each ends holding the index of the last column of its group,
                ' which the data rows use as an upper bound.
                For intTemp = intBase + maxPontosDia + 2 To e.Row.Cells.Count - 1
                    ' E_ is accepted at position 1 or 2, so a single leading character before it
                    ' is dropped along with the prefix, as in xE_Horas becoming Horas.
                    If InStr(e.Row.Cells(intTemp).Text, "E_", CompareMethod.Binary) = 1 Or InStr(e.Row.Cells(intTemp).Text, "E_", CompareMethod.Binary) = 2 Then
                        e.Row.Cells(intTemp).Text = Mid(e.Row.Cells(intTemp).Text, InStr(e.Row.Cells(intTemp).Text, "E_", CompareMethod.Binary) + 2)
                        '                    // Guarda a primeira coluna de extras
                        UltimaColunaExtras = intTemp
                    End If
                    If Left(e.Row.Cells(intTemp).Text, 2) = "F_" Then
                        e.Row.Cells(intTemp).Text = Mid(e.Row.Cells(intTemp).Text, 3)
                        '                    // Guarda a primeira coluna de faltas
                        UltimaColunaFaltas = intTemp
                    End If
                    If Left(e.Row.Cells(intTemp).Text, 2) = "S_" Then
                        e.Row.Cells(intTemp).Text = Mid(e.Row.Cells(intTemp).Text, 3)
                    End If
                Next
            End If

            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                ' Columns 1 and 2 and the last four are hidden in both header and data rows, which
                ' keeps the header aligned with the body. The hidden cells still hold data that
                ' later steps read, such as the day code in the last column.
                e.Row.Cells(1).Visible = False
                e.Row.Cells(2).Visible = False
                e.Row.Cells(intNumCol - 4).Visible = False
                e.Row.Cells(intNumCol - 3).Visible = False
                e.Row.Cells(intNumCol - 2).Visible = False
                e.Row.Cells(intNumCol - 1).Visible = False
            End If
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' The balance is tested here on its bound text, and again after it is rewritten
                ' further down.
                If InStr(e.Row.Cells(intBase + maxPontosDia + 1).Text, "-", CompareMethod.Binary) <> 0 Then
                    e.Row.Cells(intBase + maxPontosDia + 1).ForeColor = System.Drawing.Color.Red
                End If
                ' GridView renders empty cells as &nbsp;. Such rows get no date, links or totals.
                If e.Row.Cells(1).Text.Replace("&nbsp;", "") = "" Then
                    ' Leaving here also skips the balance rewrite, the trailing-column colours and
                    ' the BH balance for this row.
                    Exit Sub
                End If
                ' The employee number goes into every edit link built below and into the BH
                ' balance lookup.
                intNumEmpregado = e.Row.DataItem("Núm")

                e.Row.Cells(intBase - 2).Text = Format(CDate(e.Row.DataItem("Data")), "ddd")
                '            // Linha das Datas

                '            //Font Vermelho no caso de sabado(7 na BD)se segunda é(1 na BD)
                If e.Row.Cells(intNumCol - 1).Text = "1" Or e.Row.Cells(intNumCol - 1).Text = "7" Or e.Row.Cells(e.Row.Cells.Count - 1).Text = "-1" Then
                    e.Row.Cells(intBase - 2).ForeColor = System.Drawing.Color.Red
                End If

                e.Row.Cells(intBase - 1).Text = Format(CDate(e.Row.DataItem("Data")), "dd-MM-yyyy")
                ' intPontoAtual stays 0 throughout, so punch n is read from data field intBase + n
                ' - 1 and written to cell intBase + n, one position to the right of its field
                ' index.
                intPontoAtual = 0
                intPontoAtual = 0
                For intTemp = 0 To maxPontosDia - 1
                    If e.Row.DataItem(intBase + intTemp - 1 + intPontoAtual) & "" <> "" Then
                        ' A punch cell is read as HH:mm followed by an optional justification
                        ' code, so 08:30-2 gives the time 08:30 and the code -2. A one-character
                        ' cell gives an empty time, and the date is then parsed on its own.
                        strHora2 = Left(RTrim(e.Row.Cells(intBase + intTemp + intPontoAtual).Text), 5)
                        If Len(strHora2) = 1 Then
                            strHora2 = ""
                        End If
                        strData = Left(e.Row.DataItem("Data"), 10) & " " & strHora2

                        dtData = CDate(strData)
                        ' The edit key is built by hand as day-month-year plus the time, with day
                        ' and month zero-padded, so day 7 becomes 07.
                        strDataHoraEdicao = Right("0" & CStr(Day(dtData)), 2) & "-" & Right("0" & CStr(Month(dtData)), 2) & "-" & CStr(Year(dtData)) & " " & strHora2
                        strCodigoJustificacao = Mid(e.Row.Cells(intBase + intTemp + intPontoAtual).Text, 6)
                        ' A missing or non-numeric code counts as 0.
                        If (strCodigoJustificacao = "") Or (Not IsNumeric(strCodigoJustificacao)) Then
                            intValorTotalizador = 0
                        Else
                            intValorTotalizador = CInt(strCodigoJustificacao)
                        End If
                        ' Codes 0 to -6 pick lngCor0 to lngCor6, and any other code, including -7
                        ' or a positive value, falls to lngCor7. These fields are set by
                        ' InicializarCoresValidacao.
                        lngCorAux = CLng(IIf(intValorTotalizador = 0, lngCor0, IIf(intValorTotalizador = -1, lngCor1, IIf(intValorTotalizador = -2, lngCor2, IIf(intValorTotalizador = -3, lngCor3, IIf(intValorTotalizador = -4, lngCor4, IIf(intValorTotalizador = -5, lngCor5, IIf(intValorTotalizador = -6, lngCor6, lngCor7))))))))
                        ' The link reopens this page in punch-edit mode, with the selected filter,
                        ' the employee and the edit date-time in the query string.
                        strLinkEditar2 = "<a href='Controlo1CentroCustoCategoria.aspx?acc=editarPonto&Filtro=" & Me.txtFiltro.Text & "&NumeroEmpregado=" & intNumEmpregado & "&DataHoraEdicao=" & strDataHoraEdicao & "' style='text-decoration: none' >"
                        e.Row.Cells(intBase + intTemp + intPontoAtual).Text = strLinkEditar2 & "<font color='" & FuncoesWeb.ConverterCorStr(lngCorAux) & "'>" & strHora2 & "</font></a>"
                    Else
                        ' An empty punch slot still gets an edit link, keyed by the date alone and
                        ' drawn with strHoraVazia in colour 0.
                        dtDataHoraEdicao = CDate(Left(e.Row.DataItem("Data"), 10))
                        strDataHoraEdicao = Right("0" & CStr(Day(dtDataHoraEdicao)), 2) & "-" & Right("0" & CStr(Month(dtDataHoraEdicao)), 2) & "-" & CStr(Year(dtDataHoraEdicao))

                        strLinkEditar2 = "<a href='Controlo1CentroCustoCategoria.aspx?acc=editarPonto&Filtro=" & Me.txtFiltro.Text & "&NumeroEmpregado=" & intNumEmpregado & "&DataHoraEdicao=" & strDataHoraEdicao & "' style='text-decoration: none'>"
                        e.Row.Cells(intBase + intTemp + intPontoAtual).Text = strLinkEditar2 & "<font color='" & FuncoesWeb.ConverterCorStr(lngCor0) & "'>" & strHoraVazia & "</font></a>"
                    End If
                Next
                ' Totals are trimmed only when the connection string names the sqloledb provider.
                ' With any other provider, the bound Total and Saldo values are shown as they are.
                If InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", CompareMethod.Binary) <> 0 Then

                    '        //Total Horas Diárias`
                    If Not IsDBNull(e.Row.DataItem("Total")) Then
                        ' Keeping five characters turns a value such as 08:00:00 into 08:00.
                        e.Row.Cells(intBase + maxPontosDia).Text = Left(e.Row.DataItem("Total"), 5)

                        '            //Somar Saldo` 
                        If Left(e.Row.Cells(intBase + maxPontosDia + 1).Text, 1) = "-" Then
                            e.Row.Cells(intBase + maxPontosDia + 1).Text = Left(e.Row.DataItem("Saldo"), 6)
                        Else
                            e.Row.Cells(intBase + maxPontosDia + 1).Text = Left(e.Row.DataItem("Saldo"), 5)
                        End If
                    End If
                Else
                    e.Row.Cells(intBase + maxPontosDia).Text = (e.Row.DataItem("Total"))
                    e.Row.Cells(intBase + maxPontosDia + 1).Text = (e.Row.DataItem("Saldo"))
                End If
                '            // Font vermelho`
                If Left(e.Row.Cells(intBase + maxPontosDia + 1).Text, 1) = "-" Then
                    e.Row.Cells(intBase + maxPontosDia + 1).ForeColor = System.Drawing.Color.Red
                End If

                '    // Extras Particulares`
                For intTemp = intBase + maxPontosDia + 2 To e.Row.Cells.Count - 1
                    If intTemp <= UltimaColunaExtras Then
                        If InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", CompareMethod.Binary) <> 0 Then
                            ' With sqloledb, a time-like value (a date that contains a colon and
                            ' is longer than six characters) or a plain number is passed to
                            ' strSomaHoras and replaced by its result. Any other text is left as
                            ' it is.
                            If IsDate(e.Row.Cells(intTemp).Text) And Len(e.Row.Cells(intTemp).Text) > 6 And InStr(e.Row.Cells(intTemp).Text, ":", CompareMethod.Binary) <> 0 Then
                                e.Row.Cells(intTemp).Text = FuncoesWeb.strSomaHoras(CDate(e.Row.Cells(intTemp).Text))
                            Else
                                If IsNumeric(e.Row.Cells(intTemp).Text) Then
                                    e.Row.Cells(intTemp).Text = FuncoesWeb.strSomaHoras(e.Row.Cells(intTemp).Text)
                                End If
                            End If
                        End If
                        e.Row.Cells(intTemp).ForeColor = Drawing.Color.Green
                    ElseIf intTemp <= UltimaColunaFaltas Then
                        If InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", CompareMethod.Binary) <> 0 Then
                            If IsDate(e.Row.Cells(intTemp).Text) And Len(e.Row.Cells(intTemp).Text) > 6 And InStr(e.Row.Cells(intTemp).Text, ":", CompareMethod.Binary) <> 0 Then
                                e.Row.Cells(intTemp).Text = FuncoesWeb.strSomaHoras(CDate(e.Row.Cells(intTemp).Text))
                            Else
                                If IsNumeric(e.Row.Cells(intTemp).Text) Then
                                    e.Row.Cells(intTemp).Text = FuncoesWeb.strSomaHoras(e.Row.Cells(intTemp).Text)
                                End If
                            End If
                        End If
                        e.Row.Cells(intTemp).ForeColor = Drawing.Color.IndianRed
                    Else
                        e.Row.Cells(intTemp).ForeColor = Drawing.Color.Black
                    End If
                Next

                '    // Compensação BH
                If strCodigosFaltaCompensacao <> "" Then
                    Dim strSaldoBH As String
                    strSaldoBH = FuncoesWeb.SaldoAcumuladoBH(intNumEmpregado, dtDataInicioProcessamento, CDate(e.Row.DataItem("Data")), strCodigosFaltaCompensacao, CInt(Val(lblPeriodicidadeCompensacao.Text)))
                    ' Count - 5 is the last visible column, just before the four hidden ones, and
                    ' intNumCol - 5 on the following lines is the same cell.
                    e.Row.Cells(e.Row.Cells.Count - 5).Text = strSaldoBH
                    If InStr(e.Row.Cells(e.Row.Cells.Count - 5).Text, "-", CompareMethod.Binary) > 0 Then
                        e.Row.Cells(intNumCol - 5).ForeColor = System.Drawing.Color.Red
                    End If
                End If

            End If

        Catch ex As Exception
            Me.lblMsg.ForeColor = System.Drawing.Color.Red
            Me.lblMsg.Text = "Erro: " & ex.Message
            Me.lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' This loads codes -30 to -35 and the punch colours 0 to -7 (lngCor0 to lngCor7). Any code
    ''' absent from the table keeps colour 0. It always returns True.
    ''' </summary>
    Function InicializarCoresValidacao() As Boolean
        Dim strSql As String
        Dim dataTableAuxiliar As New System.Data.DataTable
        Dim intTemp As Integer

        ' Only codes -30 to -35 are taken from this query, and any other code at or below -21 is
        ' read and ignored.
        strSql = "Select Codigo, Cor From CoresGrelha Where Codigo <= -21"
        dataTableAuxiliar = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql)
        ' Rows are counted from 1 and read at intTemp - 1, so an empty table skips the loop.
        For intTemp = 1 To dataTableAuxiliar.Rows.Count
            If dataTableAuxiliar.Rows(intTemp - 1)(0) = -30 Then
                lngCor30 = CLng(dataTableAuxiliar.Rows(intTemp - 1)(1))
            ElseIf dataTableAuxiliar.Rows(intTemp - 1)(0) = -31 Then
                lngCor31 = CLng(dataTableAuxiliar.Rows(intTemp - 1)(1))
            ElseIf dataTableAuxiliar.Rows(intTemp - 1)(0) = -32 Then
                lngCor32 = CLng(dataTableAuxiliar.Rows(intTemp - 1)(1))
            ElseIf dataTableAuxiliar.Rows(intTemp - 1)(0) = -33 Then
                lngCor33 = CLng(dataTableAuxiliar.Rows(intTemp - 1)(1))
            ElseIf dataTableAuxiliar.Rows(intTemp - 1)(0) = -34 Then
                lngCor34 = CLng(dataTableAuxiliar.Rows(intTemp - 1)(1))
            ElseIf dataTableAuxiliar.Rows(intTemp - 1)(0) = -35 Then
                lngCor35 = CLng(dataTableAuxiliar.Rows(intTemp - 1)(1))
            End If
        Next
        ' Each code from -7 to 0 is negated to form the member name, so through late binding code
        ' -3 sets lngCor3 and code 0 sets lngCor0.
        For Each r As DataRow In DAL.OLEDB.LigacaoFastOLEDB.FastExecReader("Select Codigo, Cor From CoresGrelha Where Codigo Between ? And ?", -7, 0).Rows : CallByName(Me, "lngCor" & -r(0), CallType.Let, CLng(r(1))) : Next
        Return True
    End Function

    '    //'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '    //'                             Combo Filtros                                         '
    '    //'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CarregaCombosFiltros(ByRef intFiltro As Integer)
        Dim dtTabela As New DataTable
        Dim strSQL As String
        Dim lngNum As Long

        Try
            '    // ------------------------------------------------------------
            '    // Escolhe opção de filtros fixos (65535) ou do utilizador (login)
            If LordaVex.FuncoesWeb.LerCampoTabela("OpcoesFiltros", "Opcao", "Opcao=" & intEsta_Opcao & " And OpcoesFiltros.Web<>-1 And Descricao='Centro Custo'", "") = "" Then
                lngNum = FuncoesWeb.ProximoNumero("Filtro", "OpcoesFiltros", 1, "", 0, 1)
                DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesFiltros(Filtro, Opcao, Descricao, FiltroDefault, Web) " & " values(" & lngNum & " , " & intEsta_Opcao & ", 'Centro Custo', 0, -1)")
                ' The condition lines cover CentroCusto, Categoria, NumeroEmpregado and Data
                ' twice, each with the value '?', and only the last line has a Null Conjuncao.
                DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) " & " values(" & lngNum & ", 1 , " & intEsta_Opcao & ", 6, 'CentroCusto', '?', 0)")
                DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) " & " values(" & lngNum & ", 2 , " & intEsta_Opcao & ", 6, 'Categoria', '?', 0)")
                DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) " & " values(" & lngNum & ", 3 , " & intEsta_Opcao & ", 7, 'NumeroEmpregado', '?', 0)")
                DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) " & " values(" & lngNum & ", 4 , " & intEsta_Opcao & ", 3, 'Data', '?', 0)")
                DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Condicao, Campo, Valor, Conjuncao) " & " values(" & lngNum & ", 5 , " & intEsta_Opcao & ", 4, 'Data', '?', Null)")
            End If

            ' The combo lists filters of this option whose Web is not 0, either without an owner
            ' or owned by the logged-in employee.
            strSQL = "SELECT Filtro, Descricao " & "FROM OpcoesFiltros  WHERE Web <> 0 And Opcao=" & intEsta_Opcao & " And (NumeroEmpregado Is Null Or NumeroEmpregado=" & login.NumeroEmpregado & ") " & "ORDER BY OpcoesFiltros.NumeroEmpregado DESC, FiltroDefault, OpcoesFiltros.Filtro"

            txtFiltro.DataValueField = "Filtro"
            txtFiltro.DataTextField = "Descricao"
            txtFiltro.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)
            txtFiltro.DataBind()

            ' intFiltro is ByRef, so a 0 from the caller is replaced by the combo's value after
            ' binding, and the final choice from FiltroFefault is written back to the caller. An
            ' empty list makes CInt fail, which ends in the Catch.
            If intFiltro = 0 Then
                intFiltro = CInt(txtFiltro.Text)
            End If
            '    // Se não tiver seleccionado nenhum filtro
            intFiltro = FuncoesWeb.FiltroFefault(intFiltro, intEsta_Opcao)
            txtFiltro.SelectedValue = CStr(intFiltro)
            ' The chosen filter is applied with the page's option number.
            imputFiltro(intFiltro, intEsta_Opcao)

        Catch ex As Exception
            Me.lblMsg.ForeColor = System.Drawing.Color.Red
            Me.lblMsg.Text = ex.Message
            Me.lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub txtFiltro_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltro.SelectedIndexChanged
        ' Unlike the initial load, the filter is applied here with option 0. The category and
        ' staff panels are hidden, view modes 3 and 4 search with Pesquisar2, and every other mode
        ' uses Pesquisar.
        imputFiltro(CInt(txtFiltro.Text), 0)
        Me.pnlCategorias.Visible = False
        Me.pnlPessoal.Visible = False
        If cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4" Then
            Pesquisar2()
        Else
            Pesquisar()
        End If
    End Sub

End Class
