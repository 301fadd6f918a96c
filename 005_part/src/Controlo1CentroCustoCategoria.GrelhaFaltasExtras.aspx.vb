Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB
Imports System.Web.HttpContext
Imports System.Web.UI.WebControls

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the grid display options for the filter in txtFiltro and the employee in the session,
    ''' then reloads the data. Each option gets its own UPDATE on OpcoesFiltrosLinhasValores, keyed
    ''' by Filtro and NumeroEmpregado. If no row matches that pair, nothing is stored, because no
    ''' row is inserted.
    ''' </summary>
    Protected Sub btnGravarOpcoes_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnGravarOpcoes.Click
        ' The only guard is an empty lines-per-page box. Text that is not a number still gets
        ' through, and Val turns it into its leading digits, so "25abc" becomes 25 and "abc"
        ' becomes 0.
        If txtLinhasPagina.Text <> "" Then

            ' Val makes every value numeric before it is concatenated, so a non-numeric selection
            ' or filter text is written or compared as 0.
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.Visualizacao = " & Val(cboVisualizacao.SelectedValue) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Current.Session("NumeroEmpregado"))
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.LinhasPagina = " & Val(txtLinhasPagina.Text) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Current.Session("NumeroEmpregado"))
            ' The checkbox is stored as -1 when checked and 0 when cleared.
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.FiltroDefault = " & IIf(ChkFiltroporOmissao.Checked, -1, 0) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Current.Session("NumeroEmpregado"))
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.PaginacaoPosicao = " & Val(cboPaginacaoPosicao.SelectedValue) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Current.Session("NumeroEmpregado"))
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.PaginacaoTipo = " & Val(cboPaginacaoTipo.SelectedValue) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Current.Session("NumeroEmpregado"))
            ' Both grids get the same Val result. For example, "20" gives 20 rows per page, and
            ' the Double is converted to the Integer PageSize.
            grdDadosPonto.PageSize = Val(txtLinhasPagina.Text)
            grdDadosHorarios.PageSize = Val(txtLinhasPagina.Text)

            ' Visualizacao values "3" and "4" reload through Pesquisar2; every other value reloads
            ' through Pesquisar.
            If cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4" Then
                Pesquisar2()
            Else
                Pesquisar()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds grdDadosFaltasExtras from HorasEmpregado joined to Pessoal. Absences (TipoHora 1) and
    ''' extra hours (TipoHora 2 or 3) are merged into one row shape. The extra WHERE conditions come
    ''' from lblSqlFiltroRegisto. Any failure is reported in lblMsg instead of being raised. The
    ''' paging handler calls this method again on every page change.
    ''' </summary>
    Private Sub CarregaGrelhaFaltasExtras()
        '----------------------------------------------------------------------------------------------------------
        Dim ObjErro As Exception
        ' The connection object supplies the DataAdapter whose SelectCommand text is replaced
        ' below.
        Dim ObjLigacao As New LigacaoOLEDB
        Dim ObjTabela As New DataTable
        Dim strSql, FaltaConfirmacao, strSqlWhere As String
        Dim Tipo As Integer
        Dim StrOrder(6, 2) As String
        '----------------------------------------------------------------------------------------------------------
        Try
            '----------------------------------------------------------------------------------------------------------
            If lblNumeroEmpregado.Text <> "" Then
                ' The header label shows the employee number followed by the name found in Pessoal
                ' for that number.
                lblEmpregadoEmEdicao.Text = "Empregado: " & lblNumeroEmpregado.Text & " - " & LigacaoFastOLEDB.FastExecScalar("Select Nome From Pessoal Where Pessoal.NumeroEmpregado = " & Val(lblNumeroEmpregado.Text))
                lblEmpregadoEmEdicao.Visible = True
            End If
            '----------------------------------------------------------------------------------------------------------
            Tipo = lblTipoRegisto.Text
            ' The filter fragment travels between postbacks as label text.
            strSqlWhere = lblSqlFiltroRegisto.Text
            '----------------------------------------------------------------------------------------------------------------
            FaltaConfirmacao = " Case When HorasEmpregado.ConfirmacaoFalta Is Null Then ' ' Else (SELECT Top 1 CaracteristicasTipoTabelas.Descricao FROM (CaracteristicasGrupos INNER JOIN CaracteristicasTipo ON CaracteristicasGrupos.Codigo = CaracteristicasTipo.Grupo) INNER JOIN CaracteristicasTipoTabelas ON CaracteristicasTipo.CodigoCaracteristica = CaracteristicasTipoTabelas.CodigoCaracteristica Where CaracteristicasGrupos.TipoObjecto = 46 And CaracteristicasTipoTabelas.Contador=HorasEmpregado.ConfirmacaoFalta) End"

            ' The fragment is applied after a join of two tables, so bare column names are
            ' qualified. Each name is passed padded with spaces, so " CentroCusto = 5" becomes "
            ' Pessoal.CentroCusto = 5". A name without a space on both sides, such as "(Data>=",
            ' is passed over.
            If strSqlWhere <> "" Then
                strSqlWhere = StrTran(strSqlWhere, " CentroCusto ", " Pessoal.CentroCusto ", 0, 0)
                ' Pessoal also has a NumeroEmpregado column, so the filter's employee column is
                ' tied to HorasEmpregado.
                strSqlWhere = StrTran(strSqlWhere, " NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado ", 0, 0)
                strSqlWhere = StrTran(strSqlWhere, " Data ", " HorasEmpregado.Data ", 0, 0)
            End If
            ' Both SELECTs return the same column list. Each fills its own absence or extra
            ' columns and returns Null for the other side, so every row is one kind or the other.
            ' UNION also drops identical rows. The same filter is appended to both halves,
            ' preceded by " And " only when it is not empty. The outer SELECT lets Order By use
            ' the derived table's names. Rows are sorted by employee, then day, then TipoHora (so
            ' absences come before extras on the same day), then start. Pessoal.IdObjecto is
            ' renamed Notas and later read back from cell 16.
            strSql = "Select * From ( SELECT HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.DataInicio As IniFalta, HorasEmpregado.DataFim As FimFalta, HorasEmpregado.Horas As HorasFalta, HorasEmpregado.CodigoFalta, HorasEmpregado.ConfirmacaoFalta, Null As IniExtra, Null As FimExtra, Null As HorasExtra, Null As CodigoExtra, Null As JustificacaoExtra, HorasEmpregado.TipoHora, HorasEmpregado.DataInicio, Pessoal.IdObjecto As Notas, HorasEmpregado.Validado" & _
           " FROM HorasEmpregado INNER JOIN Pessoal ON HorasEmpregado.NumeroEmpregado = Pessoal.NumeroEmpregado" & _
           " WHERE HorasEmpregado.NumeroEmpregado>=1 AND HorasEmpregado.TipoHora In (1)" & IIf(strSqlWhere = "", "", " And ") & strSqlWhere & " Union" & _
           " SELECT HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, Null As IniFalta, Null As FimFalta, Null As HorasFalta, Null As CodigoFalta, Null As ConfirmacaoFalta," & _
           " HorasEmpregado.DataInicio As IniExtra, HorasEmpregado.DataFim As FimExtra, HorasEmpregado.Horas As HorasExtra, HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.TipoHora, HorasEmpregado.DataInicio, Pessoal.IdObjecto As Notas, HorasEmpregado.Validado" & _
           " FROM HorasEmpregado INNER JOIN Pessoal ON HorasEmpregado.NumeroEmpregado = Pessoal.NumeroEmpregado" & _
           " WHERE HorasEmpregado.NumeroEmpregado>=1 AND HorasEmpregado.TipoHora In (2,3)" & IIf(strSqlWhere = "", "", " And ") & strSqlWhere & ") As FaltasExtras" & _
           " Order By NumeroEmpregado, Data, TipoHora, DataInicio"
            '----------------------------------------------------------------------------------------------------------------
            ObjLigacao.DataAdapter.SelectCommand.CommandText = strSql
            ' Fill loads every matching row, and the grid pages over that full table, so each page
            ' change runs the whole query again.
            ObjLigacao.DataAdapter.Fill(ObjTabela)
            grdDadosFaltasExtras.DataSource = ObjTabela
            ' DataBind raises RowDataBound once per row; that handler formats the rows.
            grdDadosFaltasExtras.DataBind()
            '----------------------------------------------------------------------------------------------------------------
            If ObjTabela.Rows.Count = 0 And lblMsg.Text = "" Then
                ' The empty-result notice is shown only when no earlier message is present, so an
                ' error shown earlier is not overwritten.
                lblMsg.ForeColor = System.Drawing.Color.Blue
                lblMsg.Text = "Não existem registos para o filtro indicado"
                lblMsg.Visible = True
            End If
            '----------------------------------------------------------------------------------------------------------
        Catch ObjErro
            ' Errors from the name lookup, the query or the binding all end up here. The grid
            ' keeps its previous contents.
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ObjErro.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' The page index must be set before the rebind, because the grid shows the new page only after
    ''' its data is loaded again.
    ''' </summary>
    Protected Sub grdDadosFaltasExtras_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDadosFaltasExtras.PageIndexChanging
        grdDadosFaltasExtras.PageIndex = e.NewPageIndex
        CarregaGrelhaFaltasExtras()
    End Sub

    ''' <summary>
    ''' Formats each data row according to its kind, fills its dropdowns, notes link and checkbox,
    ''' and then hides the helper columns. Hidden cells 17 to 22 carry raw values: cell 21 holds the
    ''' row's type and cell 22 a date. The last cell holds the validation flag.
    ''' </summary>
    Protected Sub grdDadosFaltasExtras_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosFaltasExtras.RowDataBound
        '----------------------------------------------------------------------------------------------------------
        Dim Validado As Boolean
        ' These codes are read from hidden cells; an empty cell counts as 0, which means no code.
        Dim Faltas, Confirmacao, Extra, Justificacao, Tipo As Integer
        Dim IdObjecto As Long
        ' Holds the opening anchor tag that both branches place around the notes text.
        Dim LinkNotas As String
        '----------------------------------------------------------------------------------------------------------
        Dim tipoImagem As Integer = 42
        '----------------------------------------------------------------------------------------------------------
        Dim ObjErro As Exception
        '----------------------------------------------------------------------------------------------------------
        Try
            '----------------------------------------------------------------------------------------------------------
            Tipo = lblTipoRegisto.Text
            '----------------------------------------------------------------------------------------------------------
            If e.Row.RowType <> DataControlRowType.Pager Then
                '----------------------------------------------------------------------------------------------------------
            End If
            '----------------------------------------------------------------------------------------------------------
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Cell 3 gets the short weekday name in the current culture, and cell 4 gets the
                ' date as day-month-year with dashes, both from the same Data value.
                e.Row.Cells(3).Text = Format(CDate(e.Row.DataItem("Data")), "ddd")
                e.Row.Cells(4).Text = Format(CDate(e.Row.DataItem("Data")), "dd-MM-yyyy")
                ' The extra-time cells are formatted only when the value is not null. Absence rows
                ' carry Null in these columns, so those cells keep what the grid rendered.
                If Not IsDBNull(e.Row.DataItem("IniExtra")) Then e.Row.Cells(10).Text = Format(CDate(e.Row.DataItem("IniExtra")), "HH:mm")
                If Not IsDBNull(e.Row.DataItem("FimExtra")) Then e.Row.Cells(11).Text = Format(CDate(e.Row.DataItem("FimExtra")), "HH:mm")
                ' HorasExtra is printed as a time of day with a leading space, so an amount of two
                ' and a half hours shows as " 02:30".
                If Not IsDBNull(e.Row.DataItem("HorasExtra")) Then e.Row.Cells(12).Text = Format(CDate(e.Row.DataItem("HorasExtra")), " HH:mm")

                ' Cell 21 holding "1" marks an absence row. The extra-hours controls in cells 13
                ' and 14 are then disabled, and the absence times are formatted.
                If e.Row.Cells(21).Text = "1" Then
                    e.Row.Cells(13).Enabled = False
                    e.Row.Cells(14).Enabled = False
                    If Not IsDBNull(e.Row.DataItem("IniFalta")) Then e.Row.Cells(5).Text = Format(CDate(e.Row.DataItem("IniFalta")), "HH:mm")
                    If Not IsDBNull(e.Row.DataItem("FimFalta")) Then e.Row.Cells(6).Text = Format(CDate(e.Row.DataItem("FimFalta")), "HH:mm")
                    If Not IsDBNull(e.Row.DataItem("HorasFalta")) Then e.Row.Cells(7).Text = Format(CDate(e.Row.DataItem("HorasFalta")), " HH:mm")
                    '----------------------------------------------------------------------------------------------------------
                    Faltas = IIf(e.Row.Cells(17).Text = "", 0, Val(e.Row.Cells(17).Text))
                    ' A zero or empty absence code blanks the notes cell and leaves both dropdowns
                    ' at their default.
                    If Faltas <> 0 Then
                        '----------------------------------------------------------------------------------------------------------
                        Confirmacao = IIf(e.Row.Cells(18).Text = "", 0, Val(e.Row.Cells(18).Text))
                        '----------------------------------------------------------------------------------------------------------
                        If IsNumeric(e.Row.Cells(16).Text) Then IdObjecto = CLng(e.Row.Cells(16).Text) Else IdObjecto = 0
                        ' Cell 16 first holds the Pessoal id; text that is not numeric gives 0.
                        ' The cell is then replaced by what NotaObjectosImagens_Memo returns for
                        ' that id, the cell-22 date formatted with "#", and image type 42.
                        e.Row.Cells(16).Text = NotaObjectosImagens_Memo(IdObjecto, FormataStrData(e.Row.Cells(22).Text, "#"), tipoImagem)
                        '----------------------------------------------------------------------------------------------------------
                        LinkNotas = "<a href='" & HttpUtility.HtmlAttributeEncode("Controlo1CentroCustoCategoria.aspx?acc=editarFaltas&Filtro=" & HttpUtility.UrlEncode(txtFiltro.Text) & "&NumeroEmpregado=" & HttpUtility.UrlEncode(e.Row.DataItem("NumeroEmpregado") & "") & "&DataEdicao=" & HttpUtility.UrlEncode(e.Row.DataItem("Data") & "") & "&DataInicioEdicao=" & HttpUtility.UrlEncode(e.Row.DataItem("DataInicio") & "") & "&CodigoFaltaEdicao=" & HttpUtility.UrlEncode(e.Row.DataItem("CodigoFalta") & "") & "&ConfirmacaoFaltaEdicao=" & HttpUtility.UrlEncode(e.Row.DataItem("ConfirmacaoFalta") & "") & "&IdObjectoEdicao=" & CStr(IdObjecto) & "&NotasEdicao=" & HttpUtility.UrlEncode(e.Row.Cells(16).Text)) & "' style='text-decoration: none'>"
                        ' The link reopens this page with acc=editarFaltas and carries the filter,
                        ' employee, date, start, absence codes, id and current notes. Each value
                        ' is URL-encoded and the whole address is attribute-encoded. Empty notes
                        ' become "____" so the link still has visible text; other notes are
                        ' HTML-encoded.
                        If e.Row.Cells(16).Text = "" Then
                            e.Row.Cells(16).Text = LinkNotas & "<font color='#333333'>____</font></a>"
                        Else
                            e.Row.Cells(16).Text = LinkNotas & "<font color='#333333'>" & HttpUtility.HtmlEncode(e.Row.Cells(16).Text) & "</font></a>"
                        End If
                        '----------------------------------------------------------------------------------------------------------
                        CType(e.Row.Cells(8).FindControl("dropFaltas"), DropDownList).SelectedValue = Faltas
                        ' Setting SelectedValue to a code that is not in the list throws. The
                        ' catch below then reports it, and the rest of this row's handler
                        ' (checkbox and column hiding) is skipped.
                        CType(e.Row.Cells(9).FindControl("dropConfirmacao"), DropDownList).SelectedValue = Confirmacao
                    Else
                        ' A row with no absence code gets no notes link.
                        e.Row.Cells(16).Text = ""
                    End If
                    '----------------------------------------------------------------------------------------------------------
                Else
                    ' This branch mirrors the absence branch: the absence dropdowns in cells 8 and
                    ' 9 are disabled on extra rows.
                    e.Row.Cells(8).Enabled = False
                    e.Row.Cells(9).Enabled = False

                    ' The extra code comes from cell 19 and the justification from cell 20, each
                    ' read as 0 when empty.
                    Extra = IIf(e.Row.Cells(19).Text = "", 0, Val(e.Row.Cells(19).Text))
                    If Extra <> 0 Then
                        '----------------------------------------------------------------------------------------------------------
                        Justificacao = IIf(e.Row.Cells(20).Text = "", 0, Val(e.Row.Cells(20).Text))
                        '----------------------------------------------------------------------------------------------------------
                        If IsNumeric(e.Row.Cells(16).Text) Then IdObjecto = CLng(e.Row.Cells(16).Text) Else IdObjecto = 0
                        ' The notes text is looked up the same way as for absences: the id from
                        ' cell 16, the date from cell 22, and image type 42.
                        e.Row.Cells(16).Text = NotaObjectosImagens_Memo(IdObjecto, FormataStrData(e.Row.Cells(22).Text, "#"), tipoImagem)
                        '----------------------------------------------------------------------------------------------------------
                        LinkNotas = "<a href='" & HttpUtility.HtmlAttributeEncode("Controlo1CentroCustoCategoria.aspx?acc=editarFaltas&Filtro=" & HttpUtility.UrlEncode(txtFiltro.Text) & "&NumeroEmpregado=" & HttpUtility.UrlEncode(e.Row.DataItem("NumeroEmpregado") & "") & "&DataEdicao=" & HttpUtility.UrlEncode(e.Row.DataItem("Data") & "") & "&DataInicioEdicao=" & HttpUtility.UrlEncode(e.Row.DataItem("DataInicio") & "") & "&CodigoExtraEdicao=" & HttpUtility.UrlEncode(e.Row.DataItem("CodigoExtra") & "") & "&JustificacaoExtraEdicao=" & HttpUtility.UrlEncode(e.Row.DataItem("JustificacaoExtra") & "") & "&IdObjectoEdicao=" & CStr(IdObjecto) & "&NotasEdicao=" & HttpUtility.UrlEncode(e.Row.Cells(16).Text)) & "' style='text-decoration: none'>"
                        ' This link differs from the absence link only in passing
                        ' CodigoExtraEdicao and JustificacaoExtraEdicao instead of the absence
                        ' codes.
                        If e.Row.Cells(16).Text = "" Then
                            e.Row.Cells(16).Text = LinkNotas & "<font color='#333333'>____</font></a>"
                        Else
                            e.Row.Cells(16).Text = LinkNotas & "<font color='#333333'>" & HttpUtility.HtmlEncode(e.Row.Cells(16).Text) & "</font></a>"
                        End If
                        '----------------------------------------------------------------------------------------------------------
                        CType(e.Row.Cells(13).FindControl("dropExtras"), DropDownList).SelectedValue = Extra
                        ' A justification code that is not in the list throws and is reported the
                        ' same way as for absences.
                        CType(e.Row.Cells(14).FindControl("dropJustificacao"), DropDownList).SelectedValue = Justificacao
                    Else
                        ' A row with no extra code gets no notes link.
                        e.Row.Cells(16).Text = ""
                    End If
                End If
                '----------------------------------------------------------------------------------------------------------
                Validado = IIf(e.Row.Cells(e.Row.Cells.Count - 1).Text = "-1", True, False)
                ' Only the exact text "-1" in the last cell ticks the checkbox; empty text, "0" or
                ' anything else leaves it cleared.
                CType(e.Row.Cells(15).FindControl("chkValidadoFaltasExtras"), CheckBox).Checked = Validado
                '----------------------------------------------------------------------------------------------------------
            End If
            '----------------------------------------------------------------------------------------------------------
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType <> DataControlRowType.Pager Then
                '----------------------------------------------------------------------------------------------------------
                If Tipo = 2 And e.Row.Cells.Count > 1 Then
                    ' When lblTipoRegisto holds 2, cells 1 and 2 are hidden on every row that is
                    ' not a pager row. The check on more than one cell skips single-cell rows.
                    e.Row.Cells(1).Visible = False
                    e.Row.Cells(2).Visible = False
                End If
                '----------------------------------------------------------------------------------------------------------
                e.Row.Cells(17).Visible = False
                e.Row.Cells(18).Visible = False
                e.Row.Cells(19).Visible = False
                e.Row.Cells(20).Visible = False
                e.Row.Cells(21).Visible = False
                e.Row.Cells(22).Visible = False
                e.Row.Cells(23).Visible = False
                '----------------------------------------------------------------------------------------------------------
            End If
            '----------------------------------------------------------------------------------------------------------
        Catch ObjErro
            ' An error on one row is shown here and does not stop later rows from binding; a later
            ' error replaces the message.
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ObjErro.Message
            lblMsg.Visible = True
        End Try
        '----------------------------------------------------------------------------------------------------------
    End Sub

End Class
