Imports System.Data
Imports System.Data.OleDb

Imports LordaVex.DAL.OLEDB
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB
Imports LordaVex.FuncoesWeb

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs when the InserirDescontoBH checkbox in a row of the field-options grid is clicked and
    ''' saves the new state straight to the database. Column 5 of the row holds the field name. An
    ''' empty column 7 means the row is a general field option, stored in OpcoesCampos; otherwise it
    ''' is a per-category option, stored in OpcoesCamposCategoria.
    ''' </summary>
    Protected Sub chkInserirDescontoBH_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bChecked As Boolean = sender.FindControl("chkInserirDescontoBH").Checked
        ' The checkbox's parent is the grid cell and the cell's parent is the GridViewRow, so
        ' moving the checkbox inside another container would break this cast.
        Dim rUtilizador As GridViewRow = sender.parent.parent
        Dim strCampo As String = rUtilizador.Cells(5).Text
        Dim intOpcao As Integer

        ' The grid renders empty cells as "&nbsp;", so that text is removed before testing whether
        ' column 7 is empty.
        If rUtilizador.Cells(7).Text.Replace("&nbsp;", "") = "" Then
            'Opções Campos
            intOpcao = 110
            ' A checked box is stored as -1 and an unchecked one as 0, which is the same "-1" test
            ' grdDadosOpcoesCampos_RowDataBound uses to tick the box again.
            FastExecNonQuery("UPDATE OpcoesCampos SET InserirDescontoBH=" & IIf(bChecked, -1, 0) & " WHERE OpcoesCampos.Opcao =" & intOpcao & " And OpcoesCampos.Campo='" & strCampo.Replace("'", "''") & "'")
        ElseIf rUtilizador.Cells(7).Text.Replace("&nbsp;", "") <> "" Then
            'Opções Campos Categoria
            If lblNumeroEmpregado.Text <> "" Then
                ' While an employee is being edited, the option number depends on the view:
                ' cboVisualizacao "1" or "2" gives 111, "3" or "4" gives 112, and any other value
                ' gives 113.
                intOpcao = 110 + IIf(cboVisualizacao.SelectedValue = "1" Or cboVisualizacao.SelectedValue = "2", 1, IIf(cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4", 2, 3))

            Else
                ' With no employee in edit (lblNumeroEmpregado cleared by
                ' lnkFaltasExtrasSair_Click), the category options use the base option 110.
                intOpcao = 110
            End If
            ' The update also matches the category shown in lblCategoria, so only that category's
            ' row for this field changes. Single quotes are doubled to keep the literals valid.
            FastExecNonQuery("UPDATE OpcoesCamposCategoria SET InserirDescontoBH=" & IIf(bChecked, -1, 0) & " WHERE OpcoesCamposCategoria.Opcao =" & (intOpcao) & " And OpcoesCamposCategoria.Categoria='" & lblCategoria.Text.Replace("'", "''") & "'" & " And OpcoesCamposCategoria.Campo='" & strCampo.Replace("'", "''") & "'")
        End If

    End Sub

    ''' <summary>
    ''' Copies the flag values from trailing data columns into the row's checkboxes, then hides the
    ''' last four columns. The columns stay bound, so their text can still be read, but they are not
    ''' shown.
    ''' </summary>
    Protected Sub grdDadosOpcoesCampos_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosOpcoesCampos.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            'Ocultar Campos
            Dim bValor As Boolean = IIf(e.Row.Cells(e.Row.Cells.Count - 3).Text = "-1", True, False)
            ' The column third from the end holds the hide flag. Only the exact text "-1" ticks
            ' the box, so 0, empty or "&nbsp;" leave it clear.
            CType(e.Row.Cells(2).FindControl("chkOcultar"), CheckBox).Checked = bValor

            'InserirDescontoBH
            bValor = IIf(e.Row.Cells(e.Row.Cells.Count - 1).Text = "-1", True, False)
            ' The last column holds the InserirDescontoBH flag written by
            ' chkInserirDescontoBH_Clicked.
            CType(e.Row.Cells(3).FindControl("chkInserirDescontoBH"), CheckBox).Checked = bValor

        End If

        ' This runs outside the data-row test, so header and footer cells in the same positions
        ' are hidden too and the columns stay aligned.
        e.Row.Cells(e.Row.Cells.Count - 4).Visible = False
        e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
        e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
        e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
    End Sub
    ''' <summary>
    ''' Closing the options panel re-runs the main search. Views 3 and 4 use Pesquisar2 and all
    ''' other views use Pesquisar.
    ''' </summary>
    Protected Sub lnkOpcoesCamposSair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkOpcoesCamposSair.Click

        pnlOpcoesCampos.Visible = False
        If cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4" Then
            Call Pesquisar2()
        Else
            Call Pesquisar()
        End If
    End Sub
    Protected Sub lnkFaltasExtrasSair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkFaltasExtrasSair.Click
        ' Views 5, 6 and 7 edit in pnlFaltasExtrasPonto, and the other views edit in
        ' pnlFaltasExtras, so only the matching panel is hidden.
        If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
            pnlFaltasExtrasPonto.Visible = False
            pnlPessoalDetalhe.Visible = False
        Else
            pnlFaltasExtras.Visible = False
            pnlPessoalDetalhe.Visible = False
        End If

        pnlPonto.Visible = False
        lblEmpregadoEmEdicao.Visible = False
        lnkFaltasExtrasSair.Visible = False
        ' Clearing the employee number ends the edit state, and chkInserirDescontoBH_Clicked then
        ' goes back to option 110.
        lblNumeroEmpregado.Text = ""
        lnkEmpregadoDetalhe.Visible = False
        lnkEmpregadoDetalheOcultar.Visible = False
        If cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4" Then
            ' Views 3 and 4 reload the whole page from its own URL instead of rebinding the staff
            ' grid.
            AbrePagina(Me.Request.Url.AbsoluteUri)
        Else
            ' The staff grid is rebuilt from three stored filter fragments joined with And, so
            ' each label must hold a valid condition for the combined clause to work.
            CarregaGrelhaPessoal(lblSqlFiltro.Text & " And " & lblSqlFiltroCentroCusto.Text & " And " & lblSqlFiltroCategoria.Text, False)
        End If
    End Sub
    ''' <summary>
    ''' Deletes an absence (TipoHora 1) or an extra-hours row itself through SQL and then rebinds
    ''' the grid. Values are read by position: 0 is the employee, 2 the date, 14 the hour type and
    ''' 15 the start value used in the delete.
    ''' </summary>
    Protected Sub grdDadosFaltasExtras_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosFaltasExtras.RowDeleting
        Dim strMsgErro As String = ""
        Dim intTipoHora As Integer
        Dim lngNumeroEmpregado As Long
        Dim strData As String
        Dim strDataHora As String
        Dim strCampoProprio As String
        Dim strData1 As String
        Dim strCharInicio As String

        Try
            For Each k As Object In New ArrayList(e.Values.Keys) : e.Values(k) = IIf(e.Values(k) & "" = "&nbsp;", Nothing, e.Values(k)) : Next ' empty cells as Nothing, as .NET gives them
            'Verificar se está bloqueado
            If e.Values(0) = Nothing Then Exit Sub

            'Obtém tipo hora
            intTipoHora = e.Values(14)

            'Se a eliminação veio da confirmação
            If intTipoHora = 1 Then
                ' Absences keep their own field in value 10 and its date/time in value 11; other
                ' types use values 12 and 13.
                strCampoProprio = e.Values(10)
            Else
                strCampoProprio = e.Values(12)
            End If

            'Verifica permissões para eliminar
            If IIf(intTipoHora = 1, permissoesFaltas.Apagar, permissoesExtras.Apagar) Then
                'Valida se a data é actual para permitir ou não a eliminação
                'Verifica se o mês está aberto
                If intTipoHora = 1 Then
                    strDataHora = e.Values(11)
                Else
                    strDataHora = e.Values(13)
                End If
                ' A connection string containing "sqloledb" points to SQL Server, which takes
                ' dates in single quotes; otherwise the Access-style # delimiter is used. The
                ' month check below always uses #.
                If Not InStr(LerWebConfig("ConnStr"), "sqloledb") = 0 Then
                    strCharInicio = "'"
                Else
                    strCharInicio = "#"
                End If
                ' Deletion is only attempted when the record has no date/time in its own field;
                ' otherwise the "cannot delete" branch further down runs.
                If strDataHora = "" Then
                    ' The month check uses the row's date, its first 10 characters, as both the
                    ' start and the end of the range. A result of 2 is treated as a closed month
                    ' and blocks the delete.
                    If ValidaMesAberto(FormataStrData(Left(e.Values(2), 10), "#"), FormataStrData(Left(e.Values(2), 10), "#"), strMsgErro) = 2 Then
                        lblMsgFaltasExtras.Text = "Não pode Eliminar dados em meses fechados."
                        lblMsgFaltasExtras.Visible = True
                    ElseIf strDataHora <> "" Then
                        lblMsgFaltasExtras.Text = "Não pode Eliminar este registo. "
                        lblMsgFaltasExtras.Visible = True
                    Else
                        lngNumeroEmpregado = e.Values(0)
                        strData = FormataStrData(Left(e.Values(2), 10), strCharInicio)
                        strData1 = FormataStrData(e.Values(15), strCharInicio)
                        ' This is a two-click confirmation for justified absences. The first click
                        ' stores the employee number plus the start value in lblAccao and only
                        ' shows a warning. A second click on the same row finds the matching key
                        ' and goes on to delete. For example, employee 42 with start S stores
                        ' "42"&S, and clicking another row replaces the key.
                        If intTipoHora = 1 And strCampoProprio <> "" And lblAccao.Text <> lngNumeroEmpregado & strData1 Then
                            lblAccao.Text = lngNumeroEmpregado & strData1
                            lblMsgFaltasExtras.ForeColor = Drawing.Color.Blue
                            lblMsgFaltasExtras.Text = "Ausência justificada. Voltar a clicar para confirmar eliminação."
                            lblMsgFaltasExtras.Visible = True
                        Else
                            ' The key is cleared so that the next justified absence asks for
                            ' confirmation again.
                            lblAccao.Text = ""

                            ' Removes the hours record of this type for the employee and exact
                            ' start. For that day it then also removes punch records that are
                            ' cancelled (Anulado<>0) and lack a manual flag or a schedule time.
                            FastExecNonQuery("Delete From HorasEmpregado " & " WHERE HorasEmpregado.TipoHora=" & intTipoHora & " And HorasEmpregado.NumeroEmpregado = " & lngNumeroEmpregado & " AND HorasEmpregado.DataInicio = " & strData1 & "")
                            FastExecNonQuery("Delete From Ponto " & " WHERE (Ponto.Manual Is Null Or Ponto.DataHoraHorario Is Null) and Ponto.Anulado<>0 And Ponto.NumeroEmpregado = " & lngNumeroEmpregado & " AND Ponto.Data = " & strData & "")
                            'Actualiza Controlos (IN)
                            'inserir um registo no ficheiro de eventos (De Administração)
                            'IN ler da Config Aplicação (Opção 12 - Portaria, 13 - Obras)
                            Dim intOpcao As Integer
                            ' The event option follows the configured application: "Obras" gives
                            ' 13 and any other value gives 12.
                            If LerCampoTabela("SisConfiguracaoGeral", "Aplicacao", "Codigo=1", "Cronos") = "Obras" Then
                                intOpcao = 13
                            Else
                                intOpcao = 12
                            End If
                            'Número empregado = Quadrícula e Código empregado = lngNumeroEmpregado
                            InserirNovoEvento(33, intOpcao, login.NumeroEmpregado, Now, "", "", lngNumeroEmpregado, lngNumeroEmpregado, FormataStrData(Left(e.Values(2), 10), "#"), FormataStrData(Left(e.Values(2), 10), "#"), "", "", True, "")
                            ' The grid is reloaded so the deleted row disappears.
                            CarregaGrelhaFaltasExtras()
                        End If
                    End If
                Else
                    ' Reached when the record's own date/time field is filled in.
                    lblMsgFaltasExtras.ForeColor = Drawing.Color.Red
                    lblMsgFaltasExtras.Text = "Não pode eliminar este registo."
                    lblMsgFaltasExtras.Visible = True
                End If
            Else
                lblMsgFaltasExtras.ForeColor = Drawing.Color.Blue
                lblMsgFaltasExtras.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsgFaltasExtras.Visible = True
            End If

        Catch Err As Exception
            ' Any failure, including converting value 14 to an integer, is shown in the message
            ' label instead of being raised.
            lblMsgFaltasExtras.ForeColor = Drawing.Color.Red
            lblMsgFaltasExtras.Text = "Erro: " & Err.Message
            lblMsgFaltasExtras.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Picks a fixed query for the table chosen in cboTabela and binds the result to the auxiliary
    ''' grid. An unrecognised value leaves the grid as it was. Any error jumps to the handler, which
    ''' shows it in lblMsg.
    ''' </summary>
    Private Sub CarregaGrelhaTabelaAuxiliar()
        On Error GoTo ErrTrataAlterarDados

        Dim MyConn As New LigacaoOLEDB
        Dim MyDtPrincipal As New DataTable
        Dim MyDt As New DataTable
        Dim strSql As String = ""


        If cboTabela.SelectedValue = "CentroCusto" Then
            strSql = "Select CentroCusto.CentroCusto As Código, CentroCusto.Descricao As Descrição From CentroCusto Order By CentroCusto.CentroCusto"
        ElseIf cboTabela.SelectedValue = "Categorias" Then
            strSql = "Select Categorias.Categoria, Categorias.Descricao As Descrição, Categorias.HorasTurnosMes As [Turnos mês], Categorias.HorasTurnosSemana As [Turnos Semana] From Categorias Order By Categorias.Categoria"
        ElseIf cboTabela.SelectedValue = "CoresGrelha" Then
            ' Only colour codes -30 to -35 are listed, in descending order. Cor is the last
            ' column, which is what grdDadosTabelaAuxiliar_RowDataBound colours.
            strSql = "Select CoresGrelha.Codigo, CoresGrelha.Descricao As Descrição, CoresGrelha.Cor From CoresGrelha Where Codigo In(-30,-31,-32,-33,-34,-35) Order By CoresGrelha.Codigo DESC"
        ElseIf cboTabela.SelectedValue = "MesesAberturaFecho" Then
            strSql = "Select MesesAberturaFecho.Ano, MesesAberturaFecho.Mes, MesesAberturaFecho.DataInicio As [Data início], MesesAberturaFecho.DataFim As [Data fim] From MesesAberturaFecho Order By MesesAberturaFecho.Ano, MesesAberturaFecho.Mes"
        End If

        If strSql <> "" Then
            MyConn.DataAdapter.SelectCommand.CommandText = strSql
            MyConn.DataAdapter.Fill(MyDt)
            grdDadosTabelaAuxiliar.DataSource = MyDt
            grdDadosTabelaAuxiliar.DataBind()
        End If

        ' Leaves before the error label so a successful load does not fall into the error display.
        Exit Sub

ErrTrataAlterarDados:
        lblMsg.ForeColor = Drawing.Color.Red
        lblMsg.Text = "Erro: " & Err.Description
        lblMsg.Visible = True
        Exit Sub
    End Sub
    Protected Sub grdDadosTabelaAuxiliar_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosTabelaAuxiliar.RowDataBound

        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Text that is not a number gives 0 from Val. This runs for every table, so the
                ' last column of non-colour tables is also passed through ConverterCorName.
                e.Row.Cells(e.Row.Cells.Count - 1).ForeColor = ConverterCorName(CLng(Val(e.Row.Cells(e.Row.Cells.Count - 1).Text)))
            End If

        Catch Err As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & Err.Message
            lblMsg.Visible = True

        End Try
    End Sub
    Protected Sub lnkTabelasAuxiliares_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles lnkTabelasAuxiliares.Click
        CarregaEdicaoTabelaAuxiliar(False)
    End Sub
    ''' <summary>
    ''' With refrescar True (the table selection changed), it reloads the grid, clears the inputs
    ''' and sets which input fields show for the chosen table. With False (the panel is being
    ''' opened), it fills the combo first and then shows the panel. In both cases code and
    ''' description can only be edited for CoresGrelha.
    ''' </summary>
    Private Sub CarregaEdicaoTabelaAuxiliar(ByVal refrescar As Boolean)
        If refrescar Then
            Call CarregaGrelhaTabelaAuxiliar()
            txtCodigoTabelaAuxiliar.Text = ""

            txtDescricaoTabelaAuxiliar.Text = ""
            txtCodigoTabelaAuxiliar.Enabled = cboTabela.SelectedValue = "CoresGrelha"
            txtDescricaoTabelaAuxiliar.Enabled = cboTabela.SelectedValue = "CoresGrelha"
            RotuloTurnosMes.Visible = cboTabela.SelectedValue = "Categorias"
            txtTurnosMesTabelaAuxiliar.Visible = cboTabela.SelectedValue = "Categorias"
            RotuloTurnosSemana.Visible = cboTabela.SelectedValue = "Categorias"
            txtTurnosSemanaTabelaAuxiliar.Visible = cboTabela.SelectedValue = "Categorias"
            RotuloCorTabelaAuxiliar.Visible = cboTabela.SelectedValue = "CoresGrelha"
            txtCorTabelaAuxiliar.Visible = cboTabela.SelectedValue = "CoresGrelha"
            btnCorTabelaAuxiliar.Visible = cboTabela.SelectedValue = "CoresGrelha"
            RotuloCodigoTabelaAuxiliar.Visible = cboTabela.SelectedValue <> "MesesAberturaFecho"
            txtCodigoTabelaAuxiliar.Visible = cboTabela.SelectedValue <> "MesesAberturaFecho"
            RotuloDescricaoTabelaAuxiliar.Visible = cboTabela.SelectedValue <> "MesesAberturaFecho"
            txtDescricaoTabelaAuxiliar.Visible = cboTabela.SelectedValue <> "MesesAberturaFecho"
            RotuloAnoTabelaAuxiliar.Visible = cboTabela.SelectedValue = "MesesAberturaFecho"
            txtAnoTabelaAuxiliar.Visible = cboTabela.SelectedValue = "MesesAberturaFecho"
            RotuloMesTabelaAuxiliar.Visible = cboTabela.SelectedValue = "MesesAberturaFecho"
            txtMesTabelaAuxiliar.Visible = cboTabela.SelectedValue = "MesesAberturaFecho"
            RotuloDataInicioTabelaAuxiliar.Visible = cboTabela.SelectedValue = "MesesAberturaFecho"
            txtDataInicio.Visible = cboTabela.SelectedValue = "MesesAberturaFecho"
            RotuloDataFimTabelaAuxiliar.Visible = cboTabela.SelectedValue = "MesesAberturaFecho"
            txtDataFim.Visible = cboTabela.SelectedValue = "MesesAberturaFecho"
            Exit Sub
        Else
            ' The combo is filled before the grid so the grid loads the table selected there.
            CarregaCombosTabelas()
            Call CarregaGrelhaTabelaAuxiliar()
            lnkTabelasAuxiliares.Visible = False
            pnlTabelaAuxiliar.Visible = True
            RotuloTurnosMes.Visible = cboTabela.SelectedValue = "Categorias"
            txtTurnosMesTabelaAuxiliar.Visible = cboTabela.SelectedValue = "Categorias"
            RotuloTurnosSemana.Visible = cboTabela.SelectedValue = "Categorias"
            txtTurnosSemanaTabelaAuxiliar.Visible = cboTabela.SelectedValue = "Categorias"
            txtCodigoTabelaAuxiliar.Enabled = cboTabela.SelectedValue = "CoresGrelha"
            txtDescricaoTabelaAuxiliar.Enabled = cboTabela.SelectedValue = "CoresGrelha"
            RotuloCorTabelaAuxiliar.Visible = cboTabela.SelectedValue = "CoresGrelha"
            txtCorTabelaAuxiliar.Visible = cboTabela.SelectedValue = "CoresGrelha"
            btnCorTabelaAuxiliar.Visible = cboTabela.SelectedValue = "CoresGrelha"
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Adds this option's rows to FixaImportacaoTabelas when they are missing, then binds the table
    ''' combo from them. The check for CodigoTabela 1 controls inserting both the CentroCusto and
    ''' Categorias rows.
    ''' </summary>
    Private Sub CarregaCombosTabelas()
        Dim Sql As String
        If LerCampoTabela("FixaImportacaoTabelas", "Opcao", "Opcao = " & intEsta_Opcao & " And CodigoTabela = 1 And Tabela = 'CentroCusto'", 0) = 0 Then
            'CODIGOTABELA = 1 CentroCusto
            Sql = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & " values( " & intEsta_Opcao & ", 1, 'CentroCusto', 'Centro Custo')"
            FastExecNonQuery(Sql)
            Sql = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & " values( " & intEsta_Opcao & ", 2, 'Categorias', 'Categorias')"
            FastExecNonQuery(Sql)

        End If
        If LerCampoTabela("FixaImportacaoTabelas", "Opcao", "Opcao = " & intEsta_Opcao & " And CodigoTabela = 3 And Tabela = 'CoresGrelha'", 0) = 0 Then
            'CODIGOTABELA = 3 Cores Grelha
            Sql = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & " values( " & intEsta_Opcao & ", 3, 'CoresGrelha', 'Cores')"
            FastExecNonQuery(Sql)
        End If

        ' Only CentroCusto, Categorias and CoresGrelha rows for this option are offered, sorted by
        ' their description.
        Sql = "SELECT Tabela, Descricao FROM FixaImportacaoTabelas Where FixaImportacaoTabelas.Opcao=" & intEsta_Opcao & " And (FixaImportacaoTabelas.Tabela = 'CentroCusto' Or FixaImportacaoTabelas.Tabela = 'Categorias' Or FixaImportacaoTabelas.Tabela = 'CoresGrelha')"
        cboTabela.DataValueField = "Tabela"
        cboTabela.DataTextField = "Descricao"
        cboTabela.DataSource = FastExecReader(Sql & " ORDER BY Descricao")
        cboTabela.DataBind()
        ' Categorias starts out selected whenever the combo is filled.
        cboTabela.SelectedValue = "Categorias"

    End Sub
    ''' <summary>
    ''' Fires on postback when the selection changes, and takes the refresh path that reloads the
    ''' grid and switches the input fields.
    ''' </summary>
    Protected Sub cboTabela_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTabela.TextChanged
        CarregaEdicaoTabelaAuxiliar(True)
    End Sub
End Class
