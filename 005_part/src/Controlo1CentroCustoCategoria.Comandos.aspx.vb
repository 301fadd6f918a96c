Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex.Classes
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB
Imports LordaVex.FuncoesWeb

Partial Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

#Region "Variaveis Globais"
#End Region

#Region "Propriedades"

#End Region

#Region "Controlos"
#End Region

#Region "Metodos Tabelas Auxiliares"

    ''' <summary>
    ''' Saves the auxiliary-table editor. The key column comes from cboTabela. FastExecScalar checks
    ''' whether the code already exists, then an Update or an Insert is built and run, and the grid
    ''' is reloaded. Both code and description must be filled. When the code alone is missing,
    ''' nothing is saved and no message is shown.
    ''' </summary>
    Protected Sub lnkTabelaAuxiliarGravar_Click(sender As Object, e As EventArgs) Handles lnkTabelaAuxiliarGravar.Click
        Dim dt As New DataTable
        Dim strCampoCodigo, str, csql, strValor, strTabela As String

        Try

            If Me.txtCodigoTabelaAuxiliar.Text <> "" And Me.txtDescricaoTabelaAuxiliar.Text <> "" Then 'Se tem código e  descricao

                strTabela = cboTabela.SelectedValue

                ' CentroCusto is the default key column for any selected table other than
                ' Categorias or CoresGrelha. Single quotes are doubled so the code stays inside
                ' the SQL literal: O'Neil becomes O''Neil.
                strCampoCodigo = "CentroCusto"
                str = "CentroCusto='" & Replace(txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"

                If strTabela = "Categorias" Then
                    strCampoCodigo = "Categoria"
                    str = "Categoria='" & Replace(txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"
                ElseIf strTabela = "CoresGrelha" Then
                    strCampoCodigo = "Codigo"
                    str = "Codigo='" & Replace(txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"
                End If

                'verificamos se existe
                csql = "Select " & strCampoCodigo & " From " & strTabela & " Where " & str
                ' FastExecScalar yields the stored key when a row matches. The Nothing test below
                ' decides between update and insert, so a missing row leads to an Insert.
                strValor = FastExecScalar(csql)

                ' lblAccao is shared page state. lnkOpcoesCamposGravar splits it on ";" and reads
                ' element 1, which needs at least one separator to be present.
                If lblAccao.Text = "" Then
                    lblAccao.Text = ";"
                End If
                'Inserir ou actualiza
                If strValor <> Nothing Then 'Actualiza
                    csql = "Update " & strTabela & " Set Descricao = '" & Replace(txtDescricaoTabelaAuxiliar.Text, "'", "''") & "'"

                    If strTabela = "Categorias" Then
                        ' Commas become dots before Val, because Val only accepts a period as the
                        ' decimal separator. The invariant culture then writes a dot into the SQL:
                        ' "7,5" becomes "7.5", which parses to 7.5 and is written as 7.5. Val
                        ' stops at the first non-numeric character, so "abc" is stored as 0.
                        csql &= ", HorasTurnosMes=" & Val(txtTurnosMesTabelaAuxiliar.Text.Replace(",", ".")).ToString(Globalization.CultureInfo.InvariantCulture) & ", HorasTurnosSemana=" & Val(txtTurnosSemanaTabelaAuxiliar.Text.Replace(",", ".")).ToString(Globalization.CultureInfo.InvariantCulture)
                    End If
                    If strTabela = "CoresGrelha" Then
                        ' Cor is written as a bare number. Non-numeric text gives 0 through Val.
                        csql &= ", Cor=" & Val(txtCorTabelaAuxiliar.Text)
                    End If

                    ' The Where clause uses the same key column and quoted code as the existence
                    ' check, so it targets the row that was found.
                    csql &= " Where " & strCampoCodigo & " = '" & Replace(txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"
                Else 'Insere
                    ' The column list and the Values list grow with the same table tests in the
                    ' same order: Categorias adds the two hour columns and CoresGrelha adds Cor.
                    ' Changing one list requires the matching change in the other.
                    csql = "Insert Into " & strTabela & "(" & strCampoCodigo & ", Descricao"
                    If strTabela = "Categorias" Then
                        csql &= ", HorasTurnosMes, HorasTurnosSemana"
                    ElseIf strTabela = "CoresGrelha" Then
                        csql &= ", Cor"
                    End If
                    csql &= ")"
                    csql &= " Values('" & Replace(txtCodigoTabelaAuxiliar.Text, "'", "''") & "', '" & Replace(txtDescricaoTabelaAuxiliar.Text, "'", "''") & "'"
                    If strTabela = "Categorias" Then
                        csql &= ", " & Val(txtTurnosMesTabelaAuxiliar.Text.Replace(",", ".")).ToString(Globalization.CultureInfo.InvariantCulture) & ", " & Val(txtTurnosSemanaTabelaAuxiliar.Text.Replace(",", ".")).ToString(Globalization.CultureInfo.InvariantCulture)
                    ElseIf strTabela = "CoresGrelha" Then
                        csql &= ", " & Val(txtCorTabelaAuxiliar.Text)
                    End If
                    csql &= ")"
                End If

                ' Runs whichever statement was built above, Update or Insert.
                Call FastExecNonQuery(csql)

            Else
                ' Only a missing description gets a message. A missing code with a filled
                ' description falls through silently.
                If Me.txtDescricaoTabelaAuxiliar.Text = "" Then
                    Me.lblMsg2.ForeColor = Drawing.Color.Blue
                    Me.lblMsg2.Text = "É necessário indicar uma descrição."
                    Me.lblMsg2.Visible = True
                End If
            End If

            ' The grid is reloaded on both the save path and the validation path, but not when an
            ' exception is caught.
            Call CarregaGrelhaTabelaAuxiliar()

        Catch ex As Exception
            lblMsg2.ForeColor = Drawing.Color.Red
            lblMsg2.Text = "Erro: " & ex.Message
            lblMsg2.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Closes the editor: hides the panel and the colour grid, and shows the link that reopens the
    ''' auxiliary tables.
    ''' </summary>
    Protected Sub lnkTabelaAuxiliarCancelar_Click(sender As Object, e As EventArgs) Handles lnkTabelaAuxiliarCancelar.Click
        grdDadosCores.Visible = False
        pnlTabelaAuxiliar.Visible = False
        lnkTabelasAuxiliares.Visible = True
    End Sub
    ''' <summary>
    ''' Deletes a row of the selected auxiliary table. It needs Apagar permission and a table other
    ''' than CoresGrelha, so CoresGrelha always gets the permission warning. The key comes from the
    ''' row's first value. The delete is refused when LerCampoTabela finds an employee in Pessoal
    ''' using that key.
    ''' </summary>
    Protected Sub grdDadosTabelaAuxiliar_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles grdDadosTabelaAuxiliar.RowDeleting
        Dim strCampoCodigo As String = ""
        Dim str, strTabela As String
        Dim strWhere As String = ""

        Try
            strTabela = cboTabela.SelectedValue
            If permissoesTabAuxiliares.Apagar = True And strTabela <> "CoresGrelha" Then
                str = e.Values(0)

                If strTabela = "CentroCusto" Then
                    strCampoCodigo = "CentroCusto"
                    strWhere = "CentroCusto='" & Replace(str, "'", "''") & "'"
                ElseIf strTabela = "Categorias" Then
                    strCampoCodigo = "Categoria"
                    strWhere = "Categoria='" & Replace(str, "'", "''") & "'"
                End If

                If strTabela = "CentroCusto" Then
                    strCampoCodigo = "CentroCusto"
                End If

                'Vamos verificar que não existe associação a outras tabelas
                If LerCampoTabela("Pessoal", strCampoCodigo, strWhere, "") <> "" Then
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "Registo associado a Empregados, não pode ser eliminado."
                    lblMsg.Visible = True
                    Exit Sub
                End If

                'vamos actualizar a tabela
                If str <> "" Then
                    ' Clearing lblAccao discards any pending two-click confirmation or options
                    ' selection held in that label.
                    lblAccao.Text = ""
                    Call FastExecNonQuery("Delete From " & strTabela & " WHERE " & strWhere)

                    Call CarregaGrelhaTabelaAuxiliar()
                End If
            Else
                'Gera mensagem de erro. 
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsg.Visible = True
            End If

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try


    End Sub
    ''' <summary>
    ''' Loads the selected row into the edit fields. The code comes from cell 1, with "&amp;nbsp;"
    ''' removed because GridView renders empty cells that way. Table-specific fields are read with
    ''' LerCampoTabela using a Where clause on the key. The description is read last, for every
    ''' table.
    ''' </summary>
    Protected Sub grdDadosTabelaAuxiliar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles grdDadosTabelaAuxiliar.SelectedIndexChanged
        Dim strWhere As String = ""

        If permissoesTabAuxiliares.Alterar = True Then
            'Chamamos os dados da row seleccionada
            If grdDadosTabelaAuxiliar.SelectedIndex > -1 Then
                Me.txtCodigoTabelaAuxiliar.Text = grdDadosTabelaAuxiliar.SelectedRow.Cells(1).Text.Replace("&nbsp;", "")
                Dim strTabela As String = cboTabela.SelectedValue
                If strTabela = "CentroCusto" Then
                    strWhere = "CentroCusto='" & Replace(Me.txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"
                ElseIf strTabela = "Categorias" Then
                    strWhere = "Categoria='" & Replace(Me.txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"
                    Me.txtTurnosMesTabelaAuxiliar.Text = LerCampoTabela(strTabela, "HorasTurnosMes", strWhere, "")
                    Me.txtTurnosSemanaTabelaAuxiliar.Text = LerCampoTabela(strTabela, "HorasTurnosSemana", strWhere, "")
                ElseIf strTabela = "CoresGrelha" Then
                    strWhere = "Codigo='" & Replace(Me.txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"
                    Me.txtCorTabelaAuxiliar.Text = LerCampoTabela(strTabela, "Cor", strWhere, "")
                End If
                Me.txtDescricaoTabelaAuxiliar.Text = LerCampoTabela(strTabela, "Descricao", strWhere, "")

            End If
        Else
            'Gera mensagem de erro. 
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
            lblMsg.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Cell 2 holds the editable description. Cells 5 and 7 are stored in lblAccao as
    ''' "Campo;Categoria", which lnkOpcoesCamposGravar later splits.
    ''' </summary>
    Protected Sub grdDadosOpcoesCampos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles grdDadosOpcoesCampos.SelectedIndexChanged
        If grdDadosOpcoesCampos.SelectedIndex > -1 Then
            Me.TxtCampoColunaOpcoesCampos.Text = grdDadosOpcoesCampos.SelectedRow.Cells(2).Text.Replace("&nbsp;", "")
            lblAccao.Text = grdDadosOpcoesCampos.SelectedRow.Cells(5).Text.Replace("&nbsp;", "") & ";" & grdDadosOpcoesCampos.SelectedRow.Cells(7).Text.Replace("&nbsp;", "")
        End If
    End Sub
    ''' <summary>
    ''' Updates a field-option description. With lblAccao "Nome;" the Categoria is empty and
    ''' OpcoesCampos is updated by Campo. With "Nome;A" OpcoesCamposCategoria is updated by both
    ''' Campo and Categoria. There is no insert, so an unmatched key changes nothing.
    ''' </summary>
    Protected Sub lnkOpcoesCamposGravar_Click(sender As Object, e As EventArgs) Handles lnkOpcoesCamposGravar.Click
        Dim dt As New DataTable
        Dim Campo, Categoria, str, csql, strTabela As String

        Try

            If Me.TxtCampoColunaOpcoesCampos.Text <> "" Then 'Se tem descrição

                Campo = Trim(lblAccao.Text.Split(";")(0))
                Categoria = Trim(lblAccao.Text.Split(";")(1))
                strTabela = "OpcoesCampos"
                str = " Campo='" & Replace(Campo, "'", "''") & "'"
                If Categoria <> "" Then
                    strTabela = "OpcoesCamposCategoria"
                    str = " Campo='" & Replace(Campo, "'", "''") & "' And Categoria='" & Replace(Categoria, "'", "''") & "'"
                End If


                csql = "Update " & strTabela & " Set Descricao = '" & Replace(TxtCampoColunaOpcoesCampos.Text, "'", "''") & "'"
                csql &= " Where " & str

                Call FastExecNonQuery(csql)

                ' Reloads the grid that matches the table just updated. The category grid is
                ' reloaded for the same Categoria.
                If Categoria <> "" Then
                    Call CarregaGrelhaOpcoesCamposPessoal(Categoria)
                Else
                    Call CarregaGrelhaOpcoesCampos()
                End If
            Else
                If Me.txtDescricaoTabelaAuxiliar.Text = "" Then
                    Me.lblMsg2.ForeColor = Drawing.Color.Blue
                    Me.lblMsg2.Text = "É necessário indicar uma descrição."
                    Me.lblMsg2.Visible = True
                End If
            End If

        Catch ex As Exception
            lblMsg2.ForeColor = Drawing.Color.Red
            lblMsg2.Text = "Erro: " & ex.Message
            lblMsg2.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Each click toggles the colour grid's visibility. The ViewState flag is set before
    ''' CarregaGrelhaCores runs. The text box's own numeric code is then used as its text colour,
    ''' with non-numeric text treated as 0.
    ''' </summary>
    Protected Sub btnCorTabelaAuxiliar_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCorTabelaAuxiliar.Click
        grdDadosCores.Visible = Not grdDadosCores.Visible
        ViewState("CorHorarios") = False
        Call CarregaGrelhaCores()
        txtCorTabelaAuxiliar.ForeColor = ConverterCorName(Val(txtCorTabelaAuxiliar.Text))
    End Sub
#End Region

#Region "Metodos Pessoal Detalhe"
    ''' <summary>
    ''' PageIndex must be set before the reload so the grid binds the requested page.
    ''' </summary>
    Protected Sub grdDadosPessoalDetalhe_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles grdDadosPessoalDetalhe.PageIndexChanging
        grdDadosPessoalDetalhe.PageIndex = e.NewPageIndex
        CarregaGrelhaPessoalDetalhe(False, False, False, False, False)
    End Sub
    ''' <summary>
    ''' Hides the detail panel and swaps which of the two links is visible.
    ''' </summary>
    Protected Sub lnkEmpregadoDetalheOcultar_Click(sender As Object, e As EventArgs) Handles lnkEmpregadoDetalheOcultar.Click
        lnkEmpregadoDetalhe.Visible = True
        lnkEmpregadoDetalheOcultar.Visible = False
        pnlPessoalDetalhe.Visible = False
    End Sub
    ''' <summary>
    ''' Formats the date cell and highlights mismatched schedule data. When both column indexes are
    ''' non-zero and the scheduled cell differs from the registered cell, every cell from the first
    ''' index to the second, inclusive, is wrapped in a font tag coloured by ConverterCorStr(255).
    ''' With indexes 4 and 6, cells 4, 5 and 6 are wrapped. If the second index is smaller, the loop
    ''' does not run.
    ''' </summary>
    Protected Sub grdDadosPessoalDetalhe_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles grdDadosPessoalDetalhe.RowDataBound
        Try

            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Format "ddd dd-MM-yyyy" prefixes the abbreviated weekday. CDate throws on a
                ' non-date value, and the Catch below reports it.
                e.Row.Cells(1).Text = Format(CDate(e.Row.DataItem("Data")), "ddd dd-MM-yyyy")

                Dim Corstr As Int64 = 255
                Dim str As String
                If IndexPessoalDetalheTurnosHorario <> 0 And IndexPessoalDetalheTurnosRegistados <> 0 Then
                    If e.Row.Cells(IndexPessoalDetalheTurnosHorario).Text <> e.Row.Cells(IndexPessoalDetalheTurnosRegistados).Text Then
                        For i As Int32 = IndexPessoalDetalheTurnosHorario To IndexPessoalDetalheTurnosRegistados
                            str = "<a style='text-decoration: none'>"
                            e.Row.Cells(i).Text = str & "<font color='" & ConverterCorStr(Corstr) & "'>" & e.Row.Cells(i).Text & "</font></a>"
                        Next i
                    End If
                End If

            End If

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub
#End Region

#Region "Metodos OK"
    ''' <summary>
    ''' Deletes an absence or extra-hours row. Type 0 rows are blocked, type 1 is an absence and any
    ''' other type is an extra. The user needs the matching Apagar permission, and the row must have
    ''' no confirmation or justification. Rows in a closed month are refused. Justified absences
    ''' need a second click. Then the HorasEmpregado and Ponto rows are removed, an event is logged
    ''' and the grid is reloaded.
    ''' </summary>
    Protected Sub grdDadosFaltasExtrasPonto_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles grdDadosFaltasExtrasPonto.RowDeleting
        Dim str, strDatasFaltas, strCodigo As String
        Dim strMsgVal As String = ""
        Dim TipoLinha As Int32
        Dim lngNumeroEmpregado As Int64
        Dim strConfirmacaoJustificacao As String
        Dim strDelimitador As String

        Try

            ' Keys are copied into a new ArrayList first, because assigning into e.Values while
            ' enumerating its own Keys collection would throw.
            For Each k As Object In New ArrayList(e.Values.Keys) : e.Values(k) = IIf(e.Values(k) & "" = "&nbsp;", Nothing, e.Values(k)) : Next ' empty cells as Nothing, as .NET gives them
            'Verifica se é evento gerado aquando da importação do ficheiro de justificação de faltas ou extras
            If e.Values.Item(IndexFaltasExtrasPontoe_NumeroEmpregado) = Nothing Then
                Exit Sub
            End If

            'Ver Tipo Linha
            TipoLinha = e.Values.Item(IndexFaltasExtrasPontoe_TipoHora)
            ' Type 0 lines can never be deleted from this grid.
            If TipoLinha = 0 Then
                lblMsg.Text = "Não pode Eliminar este registo. "
                lblMsg.Visible = True
                Exit Sub
            End If

            If TipoLinha = 1 Then
                ' An absence line uses the absence code column, and other types use the extra code
                ' column. The code only matters for the confirmation step further down.
                strCodigo = e.Values.Item(IndexFaltasExtrasPontoe_CodigoFalta)
            Else
                strCodigo = e.Values.Item(IndexFaltasExtrasPontoe_CodigoExtra)
            End If

            'verificar se o utilizador tem permissões para Eliminar
            If IIf(TipoLinha = 1, permissoesFaltas.Apagar, permissoesExtras.Apagar) Then

                'Obter confirmação (falta) ou justificação (extra)
                If TipoLinha = 1 Then
                    strConfirmacaoJustificacao = e.Values.Item(IndexFaltasExtrasPontoe_ConfirmacaoFalta)
                Else
                    strConfirmacaoJustificacao = e.Values.Item(IndexFaltasExtrasPontoe_CodigoJustificacao)
                End If
                ' SQL date literals are quoted when the connection string contains "sqloledb", and
                ' wrapped in # otherwise. Only the two DELETE statements use this delimiter.
                ' ValidaMesAberto and the event call always receive "#".
                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                    strDelimitador = "'"
                Else
                    strDelimitador = "#"
                End If

                If strConfirmacaoJustificacao = "" Then
                    ' The row date is passed as both period start and end. A result of 2 blocks
                    ' the deletion.
                    If ValidaMesAberto(FormataStrData(Left(e.Values.Item(IndexFaltasExtrasPontoe_Data), 10), "#"), FormataStrData(Left(e.Values.Item(IndexFaltasExtrasPontoe_Data), 10), "#"), strMsgVal) = 2 Then
                        lblMsg.Text = "Não pode Eliminar dados em meses fechados."
                        lblMsg.Visible = True
                        Exit Sub
                    End If

                    If strConfirmacaoJustificacao <> "" Then
                        lblMsg.Text = "Não pode Eliminar este registo. "
                        lblMsg.Visible = True
                        Exit Sub
                    End If
                    lngNumeroEmpregado = e.Values.Item(IndexFaltasExtrasPontoe_NumeroEmpregado)
                    str = FormataStrData(Left(e.Values.Item(IndexFaltasExtrasPontoe_Data), 10), strDelimitador)
                    strDatasFaltas = FormataStrData(e.Values.Item(IndexFaltasExtrasPontoe_DataInicio), strDelimitador)
                    ' Two-click confirmation. The first click on a coded absence stores the
                    ' employee number concatenated with the formatted start date in lblAccao and
                    ' stops. A second click on the same row finds the same value and proceeds.
                    ' Clicking a different row replaces the stored value and restarts the prompt.
                    If TipoLinha = 1 And strCodigo <> "" And lblAccao.Text <> lngNumeroEmpregado & strDatasFaltas Then
                        lblAccao.Text = lngNumeroEmpregado & strDatasFaltas
                        lblMsg.ForeColor = Drawing.Color.Blue
                        lblMsg.Text = "Ausência justificada. Voltar a clicar para confirmar eliminação."
                        lblMsg.Visible = True
                        Exit Sub
                    End If

                    ' Cleared so the next justified absence asks for confirmation again.
                    lblAccao.Text = ""

                    ' HorasEmpregado rows are matched by type, employee and DataInicio. The Ponto
                    ' delete below is matched by employee and the row's date, limited to the
                    ' listed Manual, DataHoraHorario and Anulado conditions.
                    Call FastExecNonQuery("Delete From HorasEmpregado " &
                                       " WHERE HorasEmpregado.TipoHora=" & TipoLinha &
                                       " And HorasEmpregado.NumeroEmpregado = " & lngNumeroEmpregado &
                                       " AND HorasEmpregado.DataInicio = " & strDatasFaltas)

                    Call FastExecNonQuery("Delete From Ponto " &
                                       " WHERE (Ponto.Manual Is Null Or Ponto.DataHoraHorario Is Null) and Ponto.Anulado<>0 And Ponto.NumeroEmpregado = " & lngNumeroEmpregado &
                                       " AND Ponto.Data = " & str)

                    Dim intTipoEvento As Int32
                    ' LerCampoTabela is given "Cronos" as its last argument. The event type is 13
                    ' when Aplicacao reads "Obras", and 12 otherwise.
                    If LerCampoTabela("SisConfiguracaoGeral", "Aplicacao", "Codigo=1", "Cronos") = "Obras" Then
                        intTipoEvento = 13
                    Else
                        intTipoEvento = 12
                    End If

                    ' Logs the change under the logged-in user. The affected employee is passed as
                    ' both ends of the employee range, and the row date as both ends of the
                    ' period.
                    Call InserirNovoEvento(33, intTipoEvento, login.NumeroEmpregado, Now, "", "", lngNumeroEmpregado, lngNumeroEmpregado, FormataStrData(Left(e.Values.Item(IndexFaltasExtrasPontoe_Data), 10), "#"), FormataStrData(Left(e.Values.Item(IndexFaltasExtrasPontoe_Data), 10), "#"), "", "", True, "")

                    Call CarregaGrelhaFaltasExtrasPonto()
                Else
                    lblMsg.ForeColor = Drawing.Color.Red
                    lblMsg.Text = "Não pode eliminar este registo."
                    lblMsg.Visible = True
                End If
            Else
                'Gera mensagem de erro. 
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsg.Visible = True
            End If


        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub
#End Region

#Region "Outros Metodos"
    ''' <summary>
    ''' Requests reprocessing for one employee over the period shown in the labels. Checks, in
    ''' order: a start date exists, the span is at most 31 days, and the month is not closed. Then
    ''' the employee is flagged with Processar = -1 and an event is inserted. When the insert is
    ''' refused and an event of that type already exists, a busy message is shown.
    ''' </summary>
    Protected Sub lnkProcessar_Click(sender As Object, e As ImageClickEventArgs) Handles lnkProcessar.Click
        Dim dt As New DataTable
        Dim dataFim, dataInicio As Date
        Dim Estado As Int32
        Dim msgLogPassoCorrente As String = ""
        Dim intTipoEvento As Int32
        Dim NumeroEmpregado As Int64

        ' The label texts are converted implicitly to Long and Date. This handler has no Try
        ' block.
        NumeroEmpregado = lblNumeroEmpregado.Text
        dataInicio = lblDataInicio.Text
        dataFim = lblDataFim.Text
        'Verificamos que está definido um período para processar)
        If dataInicio = Nothing Then
            'mostrar mensagem
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "É necessário definir uma data de início."
            lblMsg.Visible = True
            Exit Sub
        End If
        ' DateDiff counts whole days, so a gap of 31 passes and a gap of 32 is refused. An end
        ' date before the start gives a negative value and passes.
        If DateAndTime.DateDiff(DateInterval.Day, dataInicio, dataFim) > 31 Then
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Defina um período menor ou igual a um mês."
            lblMsg.Visible = True
            Exit Sub
        End If
        Estado = ValidaMesAberto(dataInicio, dataFim, msgLogPassoCorrente)
        If Estado = 2 Then 'Se estiver fechado
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Não pode reprocessar dados em meses fechados."
            lblMsg.Visible = True
            Exit Sub
        Else


            ' The same number is used as both bounds, so only that one employee is flagged.
            Call FastExecNonQuery("UPDATE Pessoal SET Pessoal.Processar = -1 " &
                                  "Where Pessoal.NumeroEmpregado >= " & NumeroEmpregado & " And Pessoal.NumeroEmpregado <= " & NumeroEmpregado)

            If LerCampoTabela("SisConfiguracaoGeral", "Aplicacao", "Codigo=1", "Cronos") = "Obras" Then
                intTipoEvento = 13
            Else
                intTipoEvento = 12
            End If

            ' A busy message appears only when InserirNovoEvento returns False and sisEventos
            ' already holds an event of this type. Otherwise a refusal stays silent.
            If Not InserirNovoEvento(33, intTipoEvento, login.NumeroEmpregado, Now, "", "", NumeroEmpregado, NumeroEmpregado, dataInicio, dataFim, "", "", True, msgLogPassoCorrente) Then
                If Val(FastExecScalar("Select sisEventos.TipoEvento From sisEventos Where sisEventos.TipoEvento=" & intTipoEvento) & "") > 0 Then
                    Dim strEstado As String = FastExecScalar("Select Situacao From sisEventos Where sisEventos.TipoEvento=" & intTipoEvento) & ""
                    lblMsg.ForeColor = Drawing.Color.Blue
                    ' The " Situação: " label is added only when Situacao is non-empty.
                    lblMsg.Text = "Está a ser executado um processamento. Aguarde um pouco sff..." & IIf(strEstado <> "", " Situação: ", "") & strEstado
                    lblMsg.Visible = True
                End If


            End If
        End If

    End Sub
    ''' <summary>
    ''' Opens the justification file for the clicked grid row. The button's parent's parent is taken
    ''' as the GridViewRow. The start date and object id are read from that row's cells and passed
    ''' with type 42 to LerFicheiroJustificacaoFaltaExtra.
    ''' </summary>
    Protected Sub btnVerPdf_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs)
        Dim TipoHorasEmpregado As Int32 = 42
        Dim IdObjecto As Int64

        Dim rowAtual As GridViewRow = sender.parent.parent
        Dim DataInicio As Date

        DataInicio = IIf(rowAtual.Cells(6).Text <> "", CDate(rowAtual.Cells(IndexFaltasExtrasPontogrdDataInicio).Text), 0)
        ' An empty cell gives id 0. Otherwise Val reads the leading number of the cell text.
        IdObjecto = IIf(rowAtual.Cells(indexFaltasExtrasPontogrdIdObjecto).Text <> "", Val(rowAtual.Cells(indexFaltasExtrasPontogrdIdObjecto).Text), 0)

        LerFicheiroJustificacaoFaltaExtra(TipoHorasEmpregado, IdObjecto, DataInicio)

    End Sub
#End Region

End Class
