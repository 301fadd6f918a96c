Imports LordaVex.DAL.OLEDB
Imports LordaVex.Ficheiros
Imports LordaVex.FuncoesWeb
Imports LordaVex.Classes

Partial Public Class Movimentos
    Inherits System.Web.UI.Page

    '
    'SE O NÚMERO DO ÍNDICE FOR ALTERADO TEM DE SER ALTERADO TAMBÉM OS VALORES INTEIROS CORRESPONDENTES NO SELECCIONAR REGISTO
    '

    Protected Sub btnGravarOpoes_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnGravarOpoes.Click
        '
        'Número de Linhas por página
        '
        If txtLinhasPagina.Text <> "" Then
            ' Saves this user's grid options for the current filter: lines per page, pager
            ' position, pager type and grid choice. Each is its own UPDATE on
            ' OpcoesFiltrosLinhasValores keyed by txtFiltro and the session's NumeroEmpregado.
            ' Nothing is saved when lines per page is empty, and an UPDATE changes nothing if that
            ' user and filter have no row yet. Val turns non-numeric input into 0.
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.LinhasPagina = " & Val(txtLinhasPagina.Text) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Context.Session.Item("NumeroEmpregado"))
            ' Only the page size is applied to the grid directly here; the other three settings
            ' are written to the table before CarregaGrelha reloads the data.
            grdDados.PageSize = Val(txtLinhasPagina.Text)
            '
            'Posição da Paginação
            '
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.PaginacaoPosicao = " & Val(cboPaginacaoPosicao.SelectedValue) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Context.Session.Item("NumeroEmpregado"))
            '
            'Tipo de Paginação
            '
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.PaginacaoTipo = " & Val(cboPaginacaoTipo.SelectedValue) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Context.Session.Item("NumeroEmpregado"))
            '
            'Grelha
            '
            LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.Grelha = " & Val(cboGrelha.SelectedValue) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Context.Session.Item("NumeroEmpregado"))
            '
            CarregaGrelha()
        End If
    End Sub
    ''' <summary>
    ''' strImprimir starts empty and is then defaulted, so the page opened is
    ''' ~/Condominios/relatorios/rptMovimentos.aspx.
    ''' </summary>
    Protected Sub btnImprimir_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnImprimir.Click
        Dim strImprimir As String

        strImprimir = ""

        If strImprimir = "" Then strImprimir = "rptMovimentos.aspx"

        AbrePagina("~/Condominios/relatorios/" & strImprimir)

    End Sub
    ''' <summary>
    ''' Fills the material combo with every material except CodigoTipo 9, sorted by description,
    ''' with the code as the value. A failure is reported in lblMsg without changing its colour.
    ''' </summary>
    Private Sub CarregaComboDescricao()

        Try
            'Declaração da instrução a Executar.
            Dim str As String = "SELECT CodigoMaterial, Descricao FROM MeiosMateriais  Where MeiosMateriais.CodigoTipo <> 9 Order By MeiosMateriais.Descricao"

            cboCodigoMaterialDescricao.DataValueField = "CodigoMaterial"
            cboCodigoMaterialDescricao.DataTextField = "Descricao"
            cboCodigoMaterialDescricao.DataSource = LigacaoFastOLEDB.FastExecReader(str)
            cboCodigoMaterialDescricao.DataBind()
        Catch ex As System.Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try

    End Sub
    ''' <summary>
    ''' Fills the employee combo. The inner query builds DescNome as STR(number) + ' - ' + Nome,
    ''' with STR padding the number to 10 characters, so employee 42 shows as "        42 - "
    ''' followed by the name. Wrapping it in the derived table P lets txtIndex name any of its three
    ''' columns in ORDER BY, including DescNome. txtIndex is appended as is, so callers pass a
    ''' column name.
    ''' </summary>
    Private Sub CarregaComboPessoal(ByVal txtIndex As String, ByVal lngNumeroEmpregado As Long)
        Dim str As String
        Dim strFiltro As String

        strFiltro = "NumeroEmpregado>0"
        str = " Select NumeroEmpregado, Nome, DescNome From (SELECT NumeroEmpregado, Nome, str(NumeroEmpregado) + ' - ' + Nome As DescNome FROM Pessoal Where " & strFiltro & ") As P"

        cboNumeroEmpregado.DataValueField = "Numeroempregado"
        cboNumeroEmpregado.DataTextField = "DescNome"
        cboNumeroEmpregado.DataSource = LigacaoFastOLEDB.FastExecReader(str & " Order By " & txtIndex)
        cboNumeroEmpregado.DataBind()

        ' With permissoes.Pessoal True the logged-in user's own number is selected regardless of
        ' the argument; otherwise the given number is selected when it is not 0. The value must be
        ' in the list or the control throws.
        If permissoes.Pessoal = True Then
            cboNumeroEmpregado.SelectedValue = login.NumeroEmpregado
        Else
            If lngNumeroEmpregado <> 0 Then
                cboNumeroEmpregado.SelectedValue = lngNumeroEmpregado
            End If
        End If

    End Sub
    ''' <summary>
    ''' Opens the edit panel for a new movement with both the receipt and expense fields shown; the
    ''' employee combo is loaded but hidden. btnMovimentosNovoRegisto_Click then decides the kind by
    ''' which amount was filled.
    ''' </summary>
    Protected Sub lnkInserir_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles lnkInserir.Click

        CarregaComboDescricao()
        '
        'Pessoa
        '
        CarregaComboPessoal("NumeroEmpregado", 0)
        '
        'Pessoa
        '
        RotuloCondomino.Visible = False
        cboNumeroEmpregado.Visible = False

        pnlEdit.Visible = True
        RotuloReceita.Visible = True
        txtReceita.Visible = True
        RotuloDespesa.Visible = True
        txtDespesa.Visible = True

    End Sub
    Protected Sub lnkCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkMovimentosCancelar.Click

        pnlEdit.Visible = False

    End Sub
    ''' <summary>
    ''' Inserts a new movement as a header row plus one line, and requires a date. With a receipt
    ''' amount and a material, an entry is written (MeiosMateriaisEntradas and its line). Otherwise,
    ''' with an expense amount, an exit is written (MeiosMateriaisSaidas and its line), and the
    ''' material is then optional. When both amounts are filled and a material is chosen, the
    ''' receipt wins. The grid reloads only if the last insert affected rows.
    ''' </summary>
    Protected Sub btnMovimentosNovoRegisto_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnMovimentosNovoRegisto.Click
        'EntradasLinhas
        Dim intEntradasLinhas As Long
        Dim strCodigoMaterial As String
        Dim dblPreco As Double
        'Entrada/Saida
        Dim TipoSaida As Integer = 0
        Dim UnidadeMovimentacao As Integer = 0
        Dim Entrada As Long
        Dim Saida As Long

        '
        'Movimentos
        Dim strSel As String
        Dim lngResults As Long

        Dim strArmazem As String
        Dim dtData As Date
        Dim intCodigoTipo As Integer
        Dim lngNumeroEmpregado As Long

        'Permitir inserir apenas se estiver informada a data e um código material do abastecimento ou a descrição do material quando for despesa.
        If txtData.Text <> "" Then
            strArmazem = cboArmazensContas.SelectedValue.Replace("'", "''")
            'Ler o campo da data.
            dtData = txtData.Text
            If txtReceita.Text <> "" And cboCodigoMaterialDescricao.SelectedValue <> "" Then
                '
                'Obter o número da Entrada na tabela Principal.
                '
                Entrada = ProximoNumero("Entrada", "MeiosMateriaisEntradas", 1, "", 0, 1)
                strCodigoMaterial = cboCodigoMaterialDescricao.SelectedValue.Replace("'", "''")
                '
                'Ler o campo do Tipo de material para validar se deve ou não inserir Nº motorista.
                '
                intCodigoTipo = Val(LigacaoFastOLEDB.FastExecScalar("Select MeiosMateriais.CodigoTipo From MeiosMateriais Where MeiosMateriais.codigoMaterial='" & strCodigoMaterial & "'") & "")
                ' Only materials of CodigoTipo 6 to 8 inclusive carry an employee number; for the
                ' rest lngNumeroEmpregado stays 0.
                If intCodigoTipo >= 6 And intCodigoTipo <= 8 Then
                    If cboNumeroEmpregado.SelectedValue <> "" Then
                        lngNumeroEmpregado = CLng(cboNumeroEmpregado.SelectedValue)
                    End If
                End If

                ' TipoSaida (0) is reused as TipoEntrada, and a missing employee is written as 0
                ' here, whereas the exit header below writes Null.
                strSel = "Insert Into MeiosMateriaisEntradas(Entrada, Armazem, TipoEntrada, Data, NumeroEmpregado) Values(" & Entrada & ", '" & strArmazem & "', " & TipoSaida & ", '" & Format(dtData, "yyyy-MM-dd") & "', " & lngNumeroEmpregado & ")"
                '
                'Executar a Query.
                '
                lngResults = LigacaoFastOLEDB.FastExecNonQuery(strSel)
                '
                'EntradasLinhas
                '
                intEntradasLinhas = ProximoNumero("Contador", "MeiosMateriaisEntradasLinhas", 1, "Entrada=" & Entrada & " And Armazem='" & strArmazem & "'", 0, 1)
                ' The comma is turned into a point because Val reads only a point as decimal
                ' separator: "12,50" becomes "12.50" and then 12.5. Str also formats with a point,
                ' adding a leading space for positive numbers, which SQL accepts.
                dblPreco = Val(txtReceita.Text.Replace(",", "."))
                strSel = "Insert Into MeiosMateriaisEntradasLinhas(Entrada, Armazem, Contador, CodigoMaterial, Data, Preco) " & _
                "Values(" & Entrada & ", '" & strArmazem & "', " & intEntradasLinhas & ", '" & strCodigoMaterial & "', '" & Format(dtData, "yyyy-MM-dd") & "', " & Str(dblPreco).Replace(",", ".") & ")"
                '
                'Executar a Query.
                '
                lngResults = LigacaoFastOLEDB.FastExecNonQuery(strSel)

            ElseIf txtDespesa.Text <> "" Then
                '
                'Obter o número da saída na tabela Principal.
                '
                Saida = ProximoNumero("Saida", "MeiosMateriaisSaidas", 1, "", 0, 1)
                ' Reached when there is no receipt amount or no material; the material may be
                ' empty here, in which case CodigoTipo resolves to 0 and an empty code is written.
                strCodigoMaterial = cboCodigoMaterialDescricao.SelectedValue.Replace("'", "''")
                '
                'Ler o campo do Tipo de material para validar se deve ou não inserir Nº motorista.
                '
                intCodigoTipo = Val(LigacaoFastOLEDB.FastExecScalar("Select MeiosMateriais.CodigoTipo From MeiosMateriais Where MeiosMateriais.codigoMaterial='" & strCodigoMaterial & "'") & "")
                If intCodigoTipo >= 6 And intCodigoTipo <= 8 Then
                    If cboNumeroEmpregado.SelectedValue <> "" Then
                        lngNumeroEmpregado = CLng(cboNumeroEmpregado.SelectedValue)
                    End If
                End If
                ' Without an employee the exit header stores Null rather than 0.
                strSel = "Insert Into MeiosMateriaisSaidas(Saida, Armazem, TipoSaida, Data, NumeroEmpregado) Values(" & Saida & ", '" & strArmazem & "', " & TipoSaida & ", '" & Format(dtData, "yyyy-MM-dd") & "', " & IIf(lngNumeroEmpregado > 0, lngNumeroEmpregado, "Null") & ")"
                '
                'Executar a Query.
                '
                lngResults = LigacaoFastOLEDB.FastExecNonQuery(strSel)
                '
                'Inserir Linha da despesa deste movimento.
                '
                dblPreco = Val(txtDespesa.Text.Replace(",", "."))
                ' Exit lines have no counter: UnidadeMovimentacao is fixed at 0, which
                ' btnMovimentosAlterarRegisto_Click relies on to find the line again.
                strSel = "Insert Into MeiosMateriaisSaidasLinhas(Saida, Armazem, UnidadeMovimentacao, CodigoMaterial, Data, Preco)" & _
                " Values(" & Saida & ", '" & strArmazem & "', " & UnidadeMovimentacao & ", '" & strCodigoMaterial & "', '" & Format(dtData, "yyyy-MM-dd") & "', " & Str(dblPreco).Replace(",", ".") & ")"

                lngResults = LigacaoFastOLEDB.FastExecNonQuery(strSel)

            End If
            '
            'Carregar a grelha se tiver resultados de insert.
            '
            If lngResults > 0 Then CarregaGrelha()

        End If

    End Sub
    ''' <summary>
    ''' Saves changes to the movement loaded by CarregaEdicao, which put its keys in hidden labels:
    ''' lblMovimento (entry or exit number), lblEntradasLinhasContador and lblCodigoMaterial. The
    ''' branch follows the same amount rules as the insert. Apart from the exit header, which is
    ''' matched by Saida alone, the WHERE clauses use the warehouse currently selected in the combo.
    ''' That warehouse must therefore match the record's for any row to be updated.
    ''' </summary>
    Protected Sub btnMovimentosAlterarRegisto_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnMovimentosAlterarRegisto.Click
        'EntradasLinhas
        Dim dblpreco As Double
        'Entrada/Saida
        Dim TipoSaida As Integer = 0
        Dim UnidadeMovimentacao As Integer = 0
        Dim Entrada As Long
        Dim EntradasLinhasContador As Long
        Dim Saida As Long
        '
        'Movimentos
        Dim strSel As String
        Dim lngResults As Long

        Dim strArmazem As String
        Dim strCodigoMaterial As String
        Dim strCodigoMaterialAnterior As String
        Dim dtData As Date
        Dim intCodigoTipo As Integer
        Dim lngNumeroEmpregado As Long

        If lblMovimento.Text <> "" And txtData.Text <> "" Then
            strArmazem = cboArmazensContas.SelectedValue.Replace("'", "''")
            'Ler o campo da data.
            dtData = txtData.Text

            If txtReceita.Text <> "" And cboCodigoMaterialDescricao.SelectedValue <> "" Then
                'Movimentos
                Entrada = lblMovimento.Text
                strCodigoMaterialAnterior = lblCodigoMaterial.Text.Replace("'", "''")
                strCodigoMaterial = cboCodigoMaterialDescricao.SelectedValue.Replace("'", "''")
                '
                'Ler o campo do Tipo de material para validar se deve ou não inserir Nº motorista.
                '
                intCodigoTipo = Val(LigacaoFastOLEDB.FastExecScalar("Select MeiosMateriais.CodigoTipo From MeiosMateriais Where MeiosMateriais.codigoMaterial='" & strCodigoMaterial & "'") & "")
                If intCodigoTipo >= 6 And intCodigoTipo <= 8 Then
                    If cboNumeroEmpregado.SelectedValue <> "" Then
                        lngNumeroEmpregado = CLng(cboNumeroEmpregado.SelectedValue)
                    End If
                End If
                ' The entry header is matched by Entrada and Armazem; its employee becomes 0 when
                ' none applies.
                strSel = "Update MeiosMateriaisEntradas Set TipoEntrada=" & TipoSaida & ", Data='" & Format(dtData, "yyyy-MM-dd") & "', NumeroEmpregado=" & lngNumeroEmpregado
                strSel = strSel & " Where MeiosMateriaisEntradas.Entrada=" & Entrada & " And MeiosMateriaisEntradas.Armazem='" & strArmazem & "'"
                '
                'Executar a Query.
                '
                lngResults = LigacaoFastOLEDB.FastExecNonQuery(strSel)
                '
                'EntradasLinhas
                '
                dblpreco = Val(txtReceita.Text.Replace(",", "."))
                ' The line counter copied from the selected row identifies the single entry line
                ' to change.
                EntradasLinhasContador = lblEntradasLinhasContador.Text
                strSel = "Update MeiosMateriaisEntradasLinhas Set CodigoMaterial='" & strCodigoMaterial & "', Data='" & Format(dtData, "yyyy-MM-dd") & "', Preco=" & Str(dblpreco).Replace(",", ".")
                strSel = strSel & " Where Entrada=" & Entrada & " And Armazem='" & strArmazem & "' And Contador=" & EntradasLinhasContador
                '
                'Executar a Query.
                '
                lngResults = LigacaoFastOLEDB.FastExecNonQuery(strSel)

            ElseIf txtDespesa.Text <> "" Then
                '
                'Ler os registos das chaves numa variável.
                '
                'Movimentos
                Saida = lblMovimento.Text
                strCodigoMaterialAnterior = lblCodigoMaterial.Text.Replace("'", "''")
                strCodigoMaterial = cboCodigoMaterialDescricao.SelectedValue.Replace("'", "''")
                '
                'Ler o campo do Tipo de material para validar se deve ou não inserir Nº motorista.
                '
                intCodigoTipo = Val(LigacaoFastOLEDB.FastExecScalar("Select MeiosMateriais.CodigoTipo From MeiosMateriais Where MeiosMateriais.codigoMaterial='" & strCodigoMaterial & "'") & "")
                If intCodigoTipo >= 6 And intCodigoTipo <= 8 Then
                    If cboNumeroEmpregado.SelectedValue <> "" Then
                        lngNumeroEmpregado = CLng(cboNumeroEmpregado.SelectedValue)
                    End If
                End If

                strSel = "Update MeiosMateriaisSaidas Set Data='" & Format(dtData, "yyyy-MM-dd") & "'" & ", NumeroEmpregado=" & IIf(lngNumeroEmpregado > 0, lngNumeroEmpregado, "Null")
                strSel = strSel & " Where MeiosMateriaisSaidas.Saida=" & Saida
                '
                'Executar a Query.
                '
                lngResults = LigacaoFastOLEDB.FastExecNonQuery(strSel)
                '
                'Actualizar a linha da despesa deste movimento.
                '
                dblpreco = Val(txtDespesa.Text.Replace(",", "."))
                ' Exit lines have no counter, so the line is found by Saida, Armazem,
                ' UnidadeMovimentacao 0 and the material code it had before editing
                ' (lblCodigoMaterial); only then is CodigoMaterial replaced by the new choice.
                strSel = "Update MeiosMateriaisSaidasLinhas Set CodigoMaterial='" & strCodigoMaterial & "', Data='" & Format(dtData, "yyyy-MM-dd") & "', Preco=" & Str(dblpreco).Replace(",", ".")
                strSel = strSel & " Where MeiosMateriaisSaidasLinhas.Saida=" & Saida & " And MeiosMateriaisSaidasLinhas.Armazem='" & strArmazem & "'"
                strSel = strSel & " And MeiosMateriaisSaidasLinhas.CodigoMaterial='" & strCodigoMaterialAnterior & "' And MeiosMateriaisSaidasLinhas.UnidadeMovimentacao=" & UnidadeMovimentacao
                '
                'Executar a Query.
                '
                lngResults = LigacaoFastOLEDB.FastExecNonQuery(strSel)
            End If
            '
            'Carregar a grelha se tiver resultados de update.
            '
            If lngResults > 0 Then CarregaGrelha()

        End If
    End Sub
    ''' <summary>
    ''' Loads the selected row into the edit panel. Rows whose date cell is empty are ignored
    ''' without a message. The type cell (1 receipt, 2 expense) decides which amount field is shown.
    ''' </summary>
    Protected Sub grdDados_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDados.SelectedIndexChanged

        If grdDados.SelectedRow.Cells(indexData).Text.Replace("&nbsp;", "") = "" Then Exit Sub

        If permissoes.Alterar Then
            If grdDados.SelectedIndex > -1 Then
                CarregaEdicao(grdDados.SelectedRow.Cells(indexTipo).Text.Replace("&nbsp;", ""), True, False, False)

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

    End Sub
    ''' <summary>
    ''' Prepares one of two panels. With blnAlterarDePara it fills the field and value combos of the
    ''' bulk change panel and copies the current filter condition into lblAccao, which
    ''' lnkConfirmarAlterarDePara_Click later appends to its UPDATE. Otherwise it refills the edit
    ''' panel's combos. When Editar is set, it also copies the selected grid row into the form and
    ''' into the hidden key labels used by btnMovimentosAlterarRegisto_Click.
    ''' </summary>
    Private Sub CarregaEdicao(ByVal intTipo As Integer, ByVal Editar As Boolean, ByVal refrescar As Boolean, ByVal blnAlterarDePara As Boolean)
        'Variáveis auxiliares.
        Dim strMsg As String = ""
        Dim dtData As Date

        If blnAlterarDePara = True Then
            CarregaCombosCampos()
            '
            'Objectivo: Carregar as combos com valores distintos da tabela dinâmica.
            '
            CarregaCombosAlterarDe(cboCampoAlterarDePara.SelectedValue)
            '
            'Objectivo: Alterar o registo no filtro.
            '
            lblAccao.Text = lblSqlFiltro.Text

            If strMsg <> "" Then
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = strMsg
                lblMsg.Visible = True
                CancelarEdicao(False)
                Exit Sub
            End If
            'Visibilidade dos botões do painel de Alterar De Para
            pnlEditAlterarDePara.Visible = True
            lnkConfirmarAlterarDePara.Visible = True
            lnkSairAlterarDePara.Visible = True
            lnkMovimentosCancelar.Visible = True
            ' Text boxes appear only where CarregaCombosAlterarDe did not switch to combos.
            txtAlterarDe.Visible = Not cboAlterarDe.Visible
            TxtAlterarPara.Visible = Not cboAlterarPara.Visible
        Else
            CarregaComboDescricao()
            '
            'Pessoal
            '
            CarregaComboPessoal("NumeroEmpregado", 0)

            RotuloCondomino.Visible = False
            cboNumeroEmpregado.Visible = False

            pnlEdit.Visible = True

            If Editar Then
                ' A type other than 1 or 2 leaves both amount fields as they were.
                If intTipo = 1 Then
                    RotuloReceita.Visible = True
                    txtReceita.Visible = True
                    RotuloDespesa.Visible = False
                    txtDespesa.Visible = False
                ElseIf intTipo = 2 Then
                    RotuloReceita.Visible = False
                    txtReceita.Visible = False
                    RotuloDespesa.Visible = True
                    txtDespesa.Visible = True
                End If
                '
                'Movimentos
                '
                If grdDados.SelectedRow.Cells(indexMovimento).Text.Replace("&nbsp;", "") <> "" Then
                    lblMovimento.Text = grdDados.SelectedRow.Cells(indexMovimento).Text
                    lblEntradasLinhasContador.Text = grdDados.SelectedRow.Cells(indexContador).Text
                    lblCodigoMaterial.Text = grdDados.SelectedRow.Cells(indexCodigoMaterial).Text
                End If

                If grdDados.SelectedRow.Cells(indexData).Text.Replace("&nbsp;", "") <> "" Then
                    dtData = CDate(grdDados.SelectedRow.Cells(indexData).Text.Replace("&nbsp;", ""))
                    ' Written as dd-MM-yyyy; the save handlers convert it back to a Date
                    ' implicitly.
                    txtData.Text = Format(dtData, "dd-MM-yyyy")
                End If

                ' The row's material code must be present in the combo, which excludes CodigoTipo
                ' 9, or setting SelectedValue throws.
                cboCodigoMaterialDescricao.SelectedValue = grdDados.SelectedRow.Cells(indexCodigoMaterial).Text.Replace("&nbsp;", "") & ""
                ActualizacboNumeroEmpregado(Val(grdDados.SelectedRow.Cells(indexNumeroEmpregado).Text.Replace("&nbsp;", "")))

                ' Group separators of the current culture are removed so the save handlers can
                ' parse the amount: with "." grouping and "," decimals, "1.234,50" becomes
                ' "1234,50", then "1234.50" and 1234.5 there.
                txtReceita.Text = grdDados.SelectedRow.Cells(indexReceita).Text.Replace("&nbsp;", "").Replace(Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator, "") & ""
                txtDespesa.Text = grdDados.SelectedRow.Cells(indexDespesa).Text.Replace("&nbsp;", "").Replace(Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator, "") & ""
            End If

        End If

    End Sub
    ''' <summary>
    ''' Fills the field combo of the bulk change panel. It first makes sure OpcoesCampos holds a
    ''' CodigoMaterial row for this option, inserting it when missing, and then lists only that
    ''' field plus a blank entry. The display text comes from the column Descricao suffixed with the
    ''' user's language, falling back to Descricao when that column is Null.
    ''' </summary>
    Private Sub CarregaCombosCampos()
        'Declaração da instrução a Executar.
        '
        'Objectivo: Carregar a combo do(s) Filtros existentes e que pode(m) ser utilizado(s).
        '
        Dim str As String
        Dim strCampoDescricao As String
        Dim strWhere As String = ""
        '
        ' Verificar se o campo Código Material existe na tabela OpcoesCampos para depois ler as descrições.
        '
        If LerCampoTabela("OpcoesCampos", "Opcao", "Opcao=" & intEsta_Opcao & " And Campo='CodigoMaterial'", "") = "" Then
            LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCampos(Opcao, Campo, Descricao, Tipo, Ocultar) " & _
            " values(" & intEsta_Opcao & ", 'CodigoMaterial', 'Código Material', 0, 0)")
        End If

        strWhere = strWhere & "OpcoesCampos.Campo Like 'CodigoMaterial'"

        '-------------------------------------------------------------------------
        'NOVO: Carrega o campo descrição de acordo com o idioma do utilizador.
        '-------------------------------------------------------------------------
        Dim Idioma As String

        ' The language is taken from the user's most recent logUtilizadores row (highest
        ' Contador). An Idioma value X selects column DescricaoX; an empty value makes both CASE
        ' branches read Descricao.
        Idioma = "" & LigacaoFastOLEDB.FastExecScalar("SELECT Idioma From logUtilizadores Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & Context.Session.Item("NumeroEmpregado") & ")")

        strCampoDescricao = "Case When OpcoesCampos.Descricao" & Idioma & " Is Null Then OpcoesCampos.Descricao Else OpcoesCampos.Descricao" & Idioma & " End"

        ' The TOP 1 Null row gives the combo a blank first entry; UNION removes duplicates, and
        ' ordering by Campo places the Null row first on SQL Server.
        str = "SELECT TOP 1 Null AS Campo, '' AS Descricao FROM OpcoesCampos UNION SELECT OpcoesCampos.Campo, " & strCampoDescricao & " As Descricao"
        str = str & " FROM OpcoesCampos"

        str = str & " Where OpcoesCampos.Opcao = " & intEsta_Opcao & IIf(strWhere <> "", " And (" & strWhere & ")", "")
        str = str & " Order By Campo"

        cboCampoAlterarDePara.DataValueField = "Campo"
        cboCampoAlterarDePara.DataTextField = "Descricao"
        cboCampoAlterarDePara.DataSource = LigacaoFastOLEDB.FastExecReader(str)
        cboCampoAlterarDePara.DataBind()

    End Sub
    ''' <summary>
    ''' Binds the "from" and "to" combos for the chosen field. Only CodigoMaterial has a query; for
    ''' any other field strSel stays empty and the combos, text boxes and captions keep their
    ''' previous state. Both lists come from the same query: a blank Null entry unioned with every
    ''' material as "code - description", ordered by that text so the blank entry comes first.
    ''' </summary>
    Private Sub CarregaCombosAlterarDe(ByVal strCampo As String)
        Dim strSel As String = ""
        '
        'Objectico: Colocar as combos a visiveis que tem dados. Cada combo tem o seu próprio campo key e descrição.
        '
        Select Case strCampo
            Case "CodigoMaterial"
                strSel = "SELECT TOP 1 Null AS Codigo, '' AS Descricao FROM MeiosMateriais UNION SELECT CodigoMaterial As Codigo, CodigoMaterial + ' - ' + Descricao AS Descricao FROM MeiosMateriais"

        End Select
        '
        'Activar a combo se tiver SQL.
        '
        If strSel <> "" Then
            cboAlterarDe.DataValueField = "Codigo"
            cboAlterarDe.DataTextField = "Descricao"
            cboAlterarPara.DataValueField = "Codigo"
            cboAlterarPara.DataTextField = "Descricao"

            cboAlterarDe.DataSource = LigacaoFastOLEDB.FastExecReader(strSel & " Order By Descricao")
            cboAlterarDe.DataBind()

            cboAlterarPara.DataSource = LigacaoFastOLEDB.FastExecReader(strSel & " Order By Descricao")
            cboAlterarPara.DataBind()

            cboAlterarDe.Visible = True
            cboAlterarPara.Visible = True
            txtAlterarDe.Visible = False
            TxtAlterarPara.Visible = False

            ' Captions use the display text of the selected field, so cboCampoAlterarDePara must
            ' have a selection when this runs.
            RotuloAlterarDe.Text = "Alterar todos os registos seleccionados, de " & cboCampoAlterarDePara.SelectedItem.Text
            RotuloAlterarPara.Text = "para, " & cboCampoAlterarDePara.SelectedItem.Text
            TxtAlterarPara.Visible = False
        End If

    End Sub


End Class
