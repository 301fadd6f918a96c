Imports System.Web.UI.WebControls
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB
Imports LordaVex.FuncoesWeb

Partial Public Class RelatorioAnual
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Report-grid rows whose type column (cell 6) holds this value keep their edit and delete
    ''' buttons. grdDadosRelatorio_RowDataBound hides both buttons on every other row.
    ''' </summary>
    Public Const indexEditTipo As Integer = 11
    ''' <summary>
    ''' Both delete handlers use this as the TipoEntrada or TipoSaida value that a movement header
    ''' must have before its lines can be deleted.
    ''' </summary>
    Public Const IndexFiltrosCamposgrdFiltro As Integer = 10

    Protected WithEvents txtPagamentosAnual As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' CarregaEdicao fills these controls from the row chosen in grdDadosPrevisao or
    ''' grdDadosPagamentos. It also reads grdDadosPagamentos' selected row directly.
    ''' </summary>
    Protected WithEvents grdDadosEdit As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlEdit As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents grdDadosPrevisao As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents grdDadosPagamentos As Global.System.Web.UI.WebControls.GridView


    ''' <summary>
    ''' Opens the edit panel for one existing row. strPrevisao_Pagamentos picks the mode: "Previsao"
    ''' and "Relatorio" show one of the despesa/receita boxes, and "Pagamentos" shows the annual
    ''' box. The amount strings are the selected row's cell text as passed by the
    ''' SelectedIndexChanged handlers.
    ''' </summary>
    Private Sub CarregaEdicao(ByVal strCodigoMaterial As String, ByVal dtData As Date, ByVal strDespesa As String, ByVal strReceita As String, ByVal strPrevisao_Pagamentos As String)

        grdDadosEdit.Visible = True


        ' The combo is rebound before any SelectedValue is set below. The material code must be
        ' one of the CodigoMaterial values this binding loads.
        CarregaGrelhaEdit()
        CarregaComboDescricao()
        RotuloCondomino.Visible = False
        cboNumeroEmpregado.Visible = False
        pnlEdit.Visible = True

        ' Starting visibility for each mode: Previsao and Relatorio show both amount boxes until
        ' the branches below narrow them to one. Pagamentos shows only the annual box. Any other
        ' mode string hides all three.
        RotuloReceita.Visible = strPrevisao_Pagamentos = "Previsao" Or strPrevisao_Pagamentos = "Relatorio"
        txtReceita.Visible = strPrevisao_Pagamentos = "Previsao" Or strPrevisao_Pagamentos = "Relatorio"
        RotuloDespesa.Visible = strPrevisao_Pagamentos = "Previsao" Or strPrevisao_Pagamentos = "Relatorio"
        txtDespesa.Visible = strPrevisao_Pagamentos = "Previsao" Or strPrevisao_Pagamentos = "Relatorio"
        RotuloPagamentosAnual.Visible = strPrevisao_Pagamentos = "Pagamentos"
        txtPagamentosAnual.Visible = strPrevisao_Pagamentos = "Pagamentos"


        ' Uses a fixed two-digit day, two-digit month and four-digit year joined by hyphens,
        ' whatever the culture.
        txtData.Text = Format(dtData, "dd-MM-yyyy")
        cboCodigoMaterialDescricao.SelectedValue = strCodigoMaterial


        ' ----------------------- Previsao (Ganhos/Perdas) ------------------------------------------------------
        If strPrevisao_Pagamentos = "Previsao" Then

            cboCodigoMaterialDescricao.SelectedValue = strCodigoMaterial

            ' An empty despesa is taken to mean the row is a receita. Only the box with a value is
            ' shown, so one panel edits both kinds.
            If strDespesa <> "" Then
                RotuloDespesa.Visible = True
                txtDespesa.Visible = True
                txtDespesa.Text = strDespesa
                RotuloReceita.Visible = False
                txtReceita.Visible = False
            Else
                RotuloDespesa.Visible = False
                txtDespesa.Visible = False
                RotuloReceita.Visible = True
                txtReceita.Visible = True
                txtReceita.Text = strReceita
            End If
        End If

        ' ----------------- Pagamentos -------------------------------------------------------------

        If strPrevisao_Pagamentos = "Pagamentos" Then
            cboCodigoMaterialDescricao.SelectedValue = strCodigoMaterial

            ' The annual amount is read from cell 2 of the selected Pagamentos row, not from a
            ' parameter. This mode therefore needs a row selected in grdDadosPagamentos. The
            ' &nbsp; that GridView writes for empty cells is stripped so a blank cell gives an
            ' empty box.
            txtPagamentosAnual.Text = grdDadosPagamentos.SelectedRow.Cells(2).Text.Replace("&nbsp;", "") & ""

        End If

        '-------------Filtros (Relatorio Receita/Despesa) ------------------
        If strPrevisao_Pagamentos = "Relatorio" Then
            ' Same rule as the Previsao branch: a non-empty despesa shows only the despesa box,
            ' otherwise only the receita box with its value.
            If strDespesa <> "" Then
                RotuloDespesa.Visible = True
                txtDespesa.Visible = True
                txtDespesa.Text = strDespesa
                RotuloReceita.Visible = False
                txtReceita.Visible = False


            Else
                RotuloDespesa.Visible = False
                txtDespesa.Visible = False
                RotuloReceita.Visible = True
                txtReceita.Visible = True
                txtReceita.Text = strReceita
            End If
        End If

    End Sub


    ''' <summary>
    ''' Binds every MeiosMateriais row, sorted by description, with the material code as the value.
    ''' On failure the error shows in lblMsg and the exception is not passed on.
    ''' </summary>
    Private Sub CarregaComboDescricao()
        Dim strSql As String
        Try
            strSql = "SELECT CodigoMaterial, Descricao FROM MeiosMateriais  Order By MeiosMateriais.Descricao"
            cboCodigoMaterialDescricao.DataValueField = "CodigoMaterial"
            cboCodigoMaterialDescricao.DataTextField = "Descricao"
            cboCodigoMaterialDescricao.DataSource = FastExecReader(strSql)
            cboCodigoMaterialDescricao.DataBind()
        Catch objErro As Exception
            lblMsg.Text = objErro.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the panel empty for a new entry, with both amount boxes visible and the annual box
    ''' hidden. The material combo is rebound without a selection.
    ''' </summary>
    Protected Sub lnkInserir_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles lnkInserir.Click

        lblTipoMovimento.Text = "10"
        CarregaComboDescricao()
        RotuloCondomino.Visible = False
        cboNumeroEmpregado.Visible = False
        RotuloReceita.Visible = True
        txtReceita.Visible = True
        RotuloDespesa.Visible = True
        txtDespesa.Visible = True
        RotuloPagamentosAnual.Visible = False
        txtPagamentosAnual.Visible = False
        txtData.Text = ""
        txtReceita.Text = ""
        txtDespesa.Text = ""

        pnlEdit.Visible = True
    End Sub

    ''' <summary>
    ''' Only hides the panel. The boxes keep their text until CarregaEdicao or lnkInserir_Click
    ''' fills them again.
    ''' </summary>
    Protected Sub lnkCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancelar.Click
        pnlEdit.Visible = False
    End Sub

    ''' <summary>
    ''' Cells 4 and 3 hold receita and despesa. Only non-empty cells are rewritten, as fixed two
    ''' decimals plus the currency suffix, so a row has one amount and a blank. For example, Receita
    ''' 1234.5 with strMoedaSimbolo " EUR" gives "1234.50 EUR" in a culture that uses a decimal
    ''' point.
    ''' </summary>
    Protected Sub grdDadosPrevisao_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosPrevisao.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                If e.Row.Cells(4).Text.Replace("&nbsp;", "") <> "" Then
                    e.Row.Cells(4).Text = Format(e.Row.DataItem("Receita"), "F") & strMoedaSimbolo

                End If
                If e.Row.Cells(3).Text.Replace("&nbsp;", "") <> "" Then
                    e.Row.Cells(3).Text = Format(e.Row.DataItem("Despesa"), "F") & strMoedaSimbolo

                End If
            End If

            ' Header and data rows lose the same last three columns, so the headings stay in line
            ' with the data.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If
        Catch objErro As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & objErro.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one material's line from a movement. It reads e.Values(4) as the movement type (0 or
    ''' 1), (5) as the material code and (6) as the date. The first click only arms a confirmation
    ''' kept in lblAccao. The second click finds the movement header and deletes the matching lines.
    ''' The closed-month check runs before the confirmation step.
    ''' </summary>
    Protected Sub grdDadosPrevisao_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosPrevisao.RowDeleting

        Dim TipoMovimento As Integer
        Dim TipoEntradaMovimento As Integer = IndexFiltrosCamposgrdFiltro
        Dim TipoSaidaMovimento As Integer = IndexFiltrosCamposgrdFiltro
        Dim lngID, lngRes As Long
        Dim strEliminar As String
        Dim strCodigoSql As String
        Dim dtData As Date
        Dim strMsgErro As String = ""
        Dim strLimitadorSql As String
        Dim strSqlString As String
        Try
            ' A row with no first value has nothing to delete and leaves without a message.
            If e.Values(0) = Nothing Then
                Exit Sub
            End If

            If permissoes.Apagar Then

                strEliminar = e.Values(5)

                ' Date literals use quotes when the connection string names the sqloledb provider,
                ' and # delimiters otherwise.
                If InStr(LerWebConfig("ConnStr"), "sqloledb") Then
                    strLimitadorSql = "'"
                Else
                    strLimitadorSql = "#"
                End If

                dtData = e.Values(6)

                ' The same date is passed as start and end, so only that date's month is checked.
                ' A result of 2 stops the delete and shows the message ValidaMesAberto filled in.
                If ValidaMesAberto(dtData, dtData, strMsgErro) = 2 Then
                    lblMsg.Text = strMsgErro
                    lblMsg.Visible = True
                    Exit Sub
                End If

                ' Two-click confirmation: the first click on code "M1" stores "M1" in lblAccao and
                ' asks for another click. A second click on a row with "M1" gets past this check,
                ' clears lblAccao and deletes. Clicking a different code restarts the prompt. An
                ' empty code skips the prompt.
                If Not strEliminar = "" And Not lblAccao.Text = strEliminar Then
                    lblAccao.Text = strEliminar
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "Voltar a clicar para confirmar eliminação."
                    lblMsg.Visible = True
                    Exit Sub
                End If

                lblAccao.Text = ""
                ' Doubling single quotes keeps a code that contains one inside the SQL string
                ' literal.
                strCodigoSql = Replace(strEliminar, "'", "''")

                ' Type 0 searches entry headers. Any other value searches exit headers, but only 0
                ' and 1 lead to a delete below.
                TipoMovimento = e.Values(4)

                If TipoMovimento = 0 Then

                    ' Finds the first entry header with the fixed TipoEntrada on that date that
                    ' owns a line for this material on the same date. If no header matches, the
                    ' delete below targets whatever lngID holds.
                    strSqlString = "Select Top 1 MeiosMateriaisEntradas.Entrada From MeiosMateriaisEntradas  WHERE MeiosMateriaisEntradas.TipoEntrada=" & TipoEntradaMovimento & " " & _
                    "AND MeiosMateriaisEntradas.Data=" & strLimitadorSql & Format(dtData, "yyyy-MM-dd") & strLimitadorSql & " And MeiosMateriaisEntradas.Entrada In (Select MeiosMateriaisEntradasLinhas.Entrada From MeiosMateriaisEntradasLinhas Where " & _
                    "MeiosMateriaisEntradasLinhas.CodigoMaterial='" & strCodigoSql & "' And MeiosMateriaisEntradasLinhas.Data=" & strLimitadorSql & Format(dtData, "yyyy-MM-dd") & strLimitadorSql & ")"
                    lngID = FastExecScalar(strSqlString)
                Else

                    strSqlString = "Select Top 1 MeiosMateriaisSaidas.Saida From MeiosMateriaisSaidas  WHERE MeiosMateriaisSaidas.TipoSaida=" & TipoSaidaMovimento & " " & _
                      "AND MeiosMateriaisSaidas.Data=" & strLimitadorSql & Format(dtData, "yyyy-MM-dd") & strLimitadorSql & " And MeiosMateriaisSaidas.Saida In (Select MeiosMateriaisSaidasLinhas.Saida From MeiosMateriaisSaidasLinhas Where " & _
                      "MeiosMateriaisSaidasLinhas.CodigoMaterial='" & strCodigoSql & "' And MeiosMateriaisSaidasLinhas.Data=" & strLimitadorSql & Format(dtData, "yyyy-MM-dd") & strLimitadorSql & ")"
                    lngID = FastExecScalar(strSqlString)

                End If

                ' Only the lines for this material are removed. The header and its other lines
                ' stay.
                If TipoMovimento = 0 Then
                    lngRes = FastExecNonQuery("Delete From MeiosMateriaisEntradasLinhas  WHERE MeiosMateriaisEntradasLinhas.Entrada=" & lngID & " AND MeiosMateriaisEntradasLinhas.CodigoMaterial='" & strCodigoSql & "'")
                ElseIf TipoMovimento = 1 Then
                    lngRes = FastExecNonQuery("Delete From MeiosMateriaisSaidasLinhas  WHERE MeiosMateriaisSaidasLinhas.Saida=" & lngID & " AND MeiosMateriaisSaidasLinhas.CodigoMaterial='" & strCodigoSql & "'")
                End If
                ' The grids reload only when at least one line was actually deleted.
                If lngRes > 0 Then CarregaGrelha()

            Else
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsg.Visible = True
            End If

        Catch objErro As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & objErro.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub btnMovimentos_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnMovimentos.Click
        AbrePagina("~/Condominios/Movimentos.aspx")
    End Sub

    ''' <summary>
    ''' Cell 6 holds the row type. Val turns a blank cell into 0, so such rows also lose their
    ''' buttons. Both image buttons must exist in the template of cell 0, or the CType cast fails
    ''' and the error lands in lblMsg.
    ''' </summary>
    Protected Sub grdDadosRelatorio_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosRelatorio.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim TipoEntrada As Integer = Val(e.Row.Cells(6).Text.Replace("&nbsp;", ""))
                If TipoEntrada <> RelatorioAnual.indexEditTipo Then
                    CType(e.Row.Cells(0).FindControl("btnEliminarMovimento"), System.Web.UI.WebControls.ImageButton).Visible = False
                    CType(e.Row.Cells(0).FindControl("btnEditarMovimento"), System.Web.UI.WebControls.ImageButton).Visible = False
                End If

                ' Same amount formatting as the Previsao grid: only non-empty receita and despesa
                ' cells get two decimals and the currency suffix.
                If e.Row.Cells(4).Text.Replace("&nbsp;", "") <> "" Then
                    e.Row.Cells(4).Text = Format(e.Row.DataItem("Receita"), "F") & strMoedaSimbolo

                End If
                If e.Row.Cells(3).Text.Replace("&nbsp;", "") <> "" Then
                    e.Row.Cells(3).Text = Format(e.Row.DataItem("Despesa"), "F") & strMoedaSimbolo

                End If

            End If

            ' Columns 5 to 8 are hidden on header and data rows. Cell 6 is still read above,
            ' before this step hides it.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(5).Visible = False
                e.Row.Cells(6).Visible = False
                e.Row.Cells(7).Visible = False
                e.Row.Cells(8).Visible = False
            End If
        Catch objErro As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & objErro.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Cell 2 is the annual amount and cell 3 the instalment. A cell whose text is exactly "0"
    ''' blanks both, so rows with no annual value show no amounts.
    ''' </summary>
    Protected Sub grdDadosPagamentos_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosPagamentos.RowDataBound
        Try

            If e.Row.RowType = DataControlRowType.DataRow Then

                If e.Row.Cells(2).Text.Replace("&nbsp;", "") = "0" Then
                    e.Row.Cells(2).Text = ""
                    e.Row.Cells(3).Text = ""
                Else

                    If e.Row.Cells(2).Text.Replace("&nbsp;", "") <> "" Then

                        e.Row.Cells(2).Text = Format(e.Row.DataItem("Anual"), "F") & strMoedaSimbolo

                    End If
                    If e.Row.Cells(3).Text.Replace("&nbsp;", "") <> "" Then
                        e.Row.Cells(3).Text = Format(e.Row.DataItem("Prestacao"), "F") & strMoedaSimbolo

                    End If
                End If
            End If

            ' Hides the last two columns on header and data rows. The Pagamentos handlers read the
            ' material and date from cells 4 and 5.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If
        Catch objErro As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & objErro.Message
            lblMsg.Visible = True
        End Try

    End Sub
    ''' <summary>
    ''' Only the receita amount in cell 2 is formatted. This grid hides no columns.
    ''' </summary>
    Protected Sub grdDadosContaPrazo_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosContaPrazo.RowDataBound
        Try

            If e.Row.RowType = DataControlRowType.DataRow Then
                If e.Row.Cells(2).Text.Replace("&nbsp;", "") <> "" Then
                    e.Row.Cells(2).Text = Format(e.Row.DataItem("Receita"), "F") & strMoedaSimbolo
                End If

            End If
        Catch objErro As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & objErro.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' A row whose cell 1 is blank is ignored without a message. Otherwise an edit needs the
    ''' Alterar permission. The type, material code and date come from cells 5 to 7. The date text
    ''' is parsed with CDate in the current culture.
    ''' </summary>
    Protected Sub grdDadosPrevisao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosPrevisao.SelectedIndexChanged

        If grdDadosPrevisao.SelectedRow.Cells(1).Text.Replace("&nbsp;", "") <> "" Then

            If permissoes.Alterar Then

                If grdDadosPrevisao.SelectedIndex > -1 Then

                    lblTipo.Text = grdDadosPrevisao.SelectedRow.Cells(5).Text.Replace("&nbsp;", "")
                    lblTipoMovimento.Text = "10"

                    Dim strCodigoMa As String = grdDadosPrevisao.SelectedRow.Cells(6).Text.Replace("&nbsp;", "")
                    Dim dtData As Date = CDate(grdDadosPrevisao.SelectedRow.Cells(7).Text.Replace("&nbsp;", ""))
                    ' Appending "" turns a missing value into an empty string, so CarregaEdicao
                    ' can choose the despesa or receita box by emptiness.
                    Dim strDespesa As String = grdDadosPrevisao.SelectedRow.Cells(3).Text.Replace("&nbsp;", "") & ""
                    Dim strReceita As String = grdDadosPrevisao.SelectedRow.Cells(4).Text.Replace("&nbsp;", "") & ""

                    CarregaEdicao(strCodigoMa, dtData, strDespesa, strReceita, "Previsao")
                Else
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "Aviso:  Nenhum registo seleccionado."
                    lblMsg.Visible = True
                End If
            Else
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
                lblMsg.Visible = True
            End If
        End If

    End Sub


    ''' <summary>
    ''' Works like grdDadosPrevisao_RowDeleting but always on entries, with the code in e.Values(3)
    ''' and the date in e.Values(4). Both the closed-month check and the two-click confirmation
    ''' through lblAccao apply in the same order.
    ''' </summary>
    Protected Sub grdDadosPagamentos_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosPagamentos.RowDeleting


        Dim TipoMovimento As Integer
        Dim TipoEntradaMovimento As Integer = IndexFiltrosCamposgrdFiltro
        Dim lngID, lngRes As Long
        Dim strEliminar As String
        Dim strCodigoSql As String
        Dim dtData As Date
        Dim strMsgErro As String = ""
        Dim strLimitadorSql As String
        Dim strSqlString As String
        Try
            If e.Values(0) = Nothing Then
                Exit Sub
            End If

            If permissoes.Apagar Then

                strEliminar = e.Values(3)

                If InStr(LerWebConfig("ConnStr"), "sqloledb") Then
                    strLimitadorSql = "'"
                Else
                    strLimitadorSql = "#"
                End If

                dtData = e.Values(4)

                If ValidaMesAberto(dtData, dtData, strMsgErro) = 2 Then
                    lblMsg.Text = strMsgErro
                    lblMsg.Visible = True
                    Exit Sub
                End If

                If Not strEliminar = "" And Not lblAccao.Text = strEliminar Then
                    lblAccao.Text = strEliminar
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "Voltar a clicar para confirmar eliminação."
                    lblMsg.Visible = True
                    Exit Sub
                End If

                lblAccao.Text = ""
                strCodigoSql = Replace(strEliminar, "'", "''")

                ' Fixed at 0, so the lookup and the delete below always use the entry tables.
                TipoMovimento = 0

                If TipoMovimento = 0 Then

                    strSqlString = "Select Top 1 MeiosMateriaisEntradas.Entrada From MeiosMateriaisEntradas  WHERE MeiosMateriaisEntradas.TipoEntrada=" & TipoEntradaMovimento & " " & _
                    "AND MeiosMateriaisEntradas.Data=" & strLimitadorSql & Format(dtData, "yyyy-MM-dd") & strLimitadorSql & " And MeiosMateriaisEntradas.Entrada In (Select MeiosMateriaisEntradasLinhas.Entrada From MeiosMateriaisEntradasLinhas Where " & _
                    "MeiosMateriaisEntradasLinhas.CodigoMaterial='" & strCodigoSql & "' And MeiosMateriaisEntradasLinhas.Data=" & strLimitadorSql & Format(dtData, "yyyy-MM-dd") & strLimitadorSql & ")"
                    lngID = FastExecScalar(strSqlString)
                End If

                If TipoMovimento = 0 Then
                    strSqlString = "Delete From MeiosMateriaisEntradasLinhas  WHERE MeiosMateriaisEntradasLinhas.Entrada=" & lngID & " AND MeiosMateriaisEntradasLinhas.CodigoMaterial='" & strCodigoSql & "'"
                    lngRes = FastExecNonQuery(strSqlString)
                End If

                If lngRes > 0 Then CarregaGrelha()

            Else
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsg.Visible = True
            End If

        Catch objErro As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & objErro.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Like the Previsao selection, but the type comes from cell 0 and the material and date from
    ''' cells 4 and 5. Both amounts are passed empty because the Pagamentos mode of CarregaEdicao
    ''' reads the annual amount from this grid's selected row.
    ''' </summary>
    Protected Sub grdDadosPagamentos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosPagamentos.SelectedIndexChanged
        If grdDadosPagamentos.SelectedRow.Cells(1).Text.Replace("&nbsp;", "") <> "" Then

            If permissoes.Alterar Then

                If grdDadosPagamentos.SelectedIndex > -1 Then

                    lblTipo.Text = grdDadosPagamentos.SelectedRow.Cells(0).Text.Replace("&nbsp;", "")
                    lblTipoMovimento.Text = "10"

                    Dim strCodigoMa As String = grdDadosPagamentos.SelectedRow.Cells(4).Text.Replace("&nbsp;", "")
                    Dim dtData As Date = CDate(grdDadosPagamentos.SelectedRow.Cells(5).Text.Replace("&nbsp;", ""))
                    Dim strDespesa As String = ""
                    Dim strReceita As String = ""
                    CarregaEdicao(strCodigoMa, dtData, strDespesa, strReceita, "Pagamentos")
                Else
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "Aviso:  Nenhum registo seleccionado."
                    lblMsg.Visible = True
                End If
            Else
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
                lblMsg.Visible = True
            End If
        End If
    End Sub

End Class
