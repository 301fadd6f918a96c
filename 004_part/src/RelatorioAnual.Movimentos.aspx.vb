Imports System.Drawing
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex.FuncoesWeb

Partial Public Class RelatorioAnual
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the edit and delete buttons on each report row, and the add and save buttons of the
    ''' form. All of them write directly to the entry tables (MeiosMateriaisEntradas and its Linhas)
    ''' or the exit tables (MeiosMateriaisSaidas and its Linhas). Row buttons find their GridViewRow
    ''' as the sender's grandparent and read its cells by position: cell 1 must be non-empty, 5 is 0
    ''' for entry or 1 for exit, 6 the movement type, 7 the material code and 8 the date. Editing
    ''' sets lblTipo and lblTipoMovimento and passes the first matching line to CarregaEdicao;
    ''' saving later reads those same labels. Add, delete and save reload the grid through
    ''' CarregaGrelha only when their statement reports affected rows.
    ''' </summary>
    Protected Sub btnEditarMovimento_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' Late-bound: the image button sits in a cell, which sits in the row.
        Dim rowGrid As GridViewRow = sender.parent.parent
        Dim dtDados As New DataTable
        Dim sSQL As String
        Dim lEntrada As Long
        Dim dtData As Date
        Dim nNumeroEmpregado As Long
        ' Rows with an empty cell 1 are ignored without any message.
        If rowGrid.Cells(1).Text.Replace("&nbsp;", "") <> "" Then
            If permissoes.Alterar Then
                lblTipo.Text = rowGrid.Cells(5).Text.Replace("&nbsp;", "")
                ' The movement type is forced to 11 before the query, so the lookup reads only
                ' type-11 headers.
                lblTipoMovimento.Text = "11"
                Dim sCodigoMaterial As String = rowGrid.Cells(7).Text.Replace("&nbsp;", "")
                ' The date text is converted to Date using the current culture.
                dtData = rowGrid.Cells(8).Text.Replace("&nbsp;", "")
                Dim sDespesa As String = rowGrid.Cells(3).Text.Replace("&nbsp;", "")
                Dim sPreco As String = rowGrid.Cells(4).Text.Replace("&nbsp;", "")
                ' The database is queried only when the row shows a receipt or an expense amount.
                If sPreco <> "" Or sDespesa <> "" Then
                    sSQL = "Select MeiosMateriaisEntradas.Entrada, MeiosMateriaisEntradas.Data, MeiosMateriaisEntradas.NumeroEmpregado, MeiosMateriaisEntradasLinhas.Preco"
                    sSQL &= " FROM MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas "
                    sSQL &= " ON MeiosMateriaisEntradasLinhas.Armazem=MeiosMateriaisEntradas.Armazem And"
                    sSQL &= " MeiosMateriaisEntradasLinhas.Entrada=MeiosMateriaisEntradas.Entrada"
                    sSQL &= " Where MeiosMateriaisEntradas.TipoEntrada=" & lblTipoMovimento.Text & " And MeiosMateriaisEntradasLinhas.CodigoMaterial='" & sCodigoMaterial.Replace("'", "''") & "'"
                    ' The row's first movement: its date is the rubric's first in the report's year. Exit rows (lblTipo 1) read the exits.
                    sSQL &= " And MeiosMateriaisEntradasLinhas.Data>=? Order By MeiosMateriaisEntradasLinhas.Data, MeiosMateriaisEntradas.Entrada"
                    ' Replacing "Entrada" with "Saida" rewrites every occurrence, so
                    ' MeiosMateriaisEntradasLinhas becomes MeiosMateriaisSaidasLinhas, TipoEntrada
                    ' becomes TipoSaida and the column Entrada becomes Saida. The "?" is bound to
                    ' dtData.
                    dtDados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(IIf(Val(lblTipo.Text) = 1, sSQL.Replace("Entrada", "Saida"), sSQL), dtData)
                    If dtDados.Rows.Count > 0 Then
                        ' The first row, with the earliest date and then the lowest movement
                        ' number, supplies the movement, employee, date and price.
                        lEntrada = dtDados.Rows(0)(0)
                        If Not IsDBNull(dtDados.Rows(0)("NumeroEmpregado")) Then
                            nNumeroEmpregado = dtDados.Rows(0)("NumeroEmpregado")
                        End If
                        dtData = dtDados.Rows(0)("Data")
                        ' The price found replaces whichever amount the row showed, and the other
                        ' amount stays as it was shown, possibly empty.
                        If sPreco <> "" Then sPreco = dtDados.Rows(0)("Preco") Else sDespesa = dtDados.Rows(0)("Preco")
                    End If
                End If
                ' The date passed on may be the found line's date rather than the date shown in
                ' the row.
                CarregaEdicao(sCodigoMaterial, dtData, sDespesa, sPreco, "Relatorio")
            Else
                lblMsg.ForeColor = Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
                lblMsg.Visible = True
            End If
        End If
    End Sub

    Protected Sub btnEliminarMovimento_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim dtData As Date
        Dim nNaturezaMovimento As Integer
        Dim nTipoMovimento As Integer
        Dim lRet As Long
        Dim lEntrada As Long
        Dim lSaida As Long
        Dim sCodigoMaterial As String
        Dim strLimp As String = "'"
        Dim sSQL As String = ""
        Dim TipoExec As Integer
        Dim sErro As String
        Dim rowGrid As GridViewRow = sender.parent.parent

        Try
            If rowGrid.Cells(1).Text.Replace("&nbsp;", "") <> "" Then
                If permissoes.Apagar Then
                    ' An empty type cell fails conversion to Integer, and the Catch reports it.
                    nNaturezaMovimento = rowGrid.Cells(6).Text.Replace("&nbsp;", "")
                    nTipoMovimento = rowGrid.Cells(5).Text.Replace("&nbsp;", "")
                    sCodigoMaterial = rowGrid.Cells(7).Text.Replace("&nbsp;", "")
                    If InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                        strLimp = "'"
                    Else
                        strLimp = "#"
                    End If
                    dtData = rowGrid.Cells(8).Text.Replace("&nbsp;", "")
                    ' The same date is passed as both bounds. A return of 2 stops the delete and
                    ' shows the message ValidaMesAberto filled in.
                    TipoExec = ValidaMesAberto(dtData, dtData, sErro)
                    If TipoExec = 2 Then
                        lblMsg.Text = sErro
                        lblMsg.Visible = True
                        Exit Try
                    End If
                    ' Two-click confirmation: the first click on material X stores X in lblAccao
                    ' and asks again; a second click on X clears it and deletes. Clicking a
                    ' different material restarts the cycle, and an empty code skips the
                    ' confirmation.
                    If sCodigoMaterial <> "" And lblAccao.Text <> sCodigoMaterial Then
                        lblAccao.Text = sCodigoMaterial
                        lblMsg.ForeColor = Color.Blue
                        lblMsg.Text = "Voltar a clicar para confirmar eliminação."
                        lblMsg.Visible = True
                        Exit Try
                    Else
                        lblAccao.Text = ""
                    End If

                    ' Finds a header of the given type on that date that has a line for this
                    ' material and date; when several match, only one is taken.
                    If nTipoMovimento = 0 Then
                        sSQL = "Select Top 1 MeiosMateriaisEntradas.Entrada From MeiosMateriaisEntradas " &
                        " WHERE MeiosMateriaisEntradas.TipoEntrada=" & nNaturezaMovimento &
                        " AND MeiosMateriaisEntradas.Data='" & Format(dtData, "yyyy-MM-dd") & "'" &
                        " And MeiosMateriaisEntradas.Entrada In (Select MeiosMateriaisEntradasLinhas.Entrada From MeiosMateriaisEntradasLinhas Where MeiosMateriaisEntradasLinhas.CodigoMaterial='" & sCodigoMaterial.Replace("'", "''") & "' And MeiosMateriaisEntradasLinhas.Data='" & Format(dtData, "yyyy-MM-dd") & "')"
                        lEntrada = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar(sSQL)
                    Else
                        sSQL = "Select Top 1 MeiosMateriaisSaidas.Saida From MeiosMateriaisSaidas " &
                        " WHERE MeiosMateriaisSaidas.TipoSaida=" & nNaturezaMovimento &
                        " AND MeiosMateriaisSaidas.Data='" & Format(dtData, "yyyy-MM-dd") & "'" &
                        " And MeiosMateriaisSaidas.Saida In (Select MeiosMateriaisSaidasLinhas.Saida From MeiosMateriaisSaidasLinhas Where MeiosMateriaisSaidasLinhas.CodigoMaterial='" & sCodigoMaterial.Replace("'", "''") & "' And MeiosMateriaisSaidasLinhas.Data='" & Format(dtData, "yyyy-MM-dd") & "')"
                        lSaida = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar(sSQL)
                    End If

                    ' Only this material's lines in that header are deleted; the header row stays.
                    ' A type other than 0 or 1 deletes nothing, leaves lRet at 0 and skips the
                    ' reload.
                    If nTipoMovimento = 0 Then
                        sSQL = "Delete From MeiosMateriaisEntradasLinhas " &
                        " WHERE MeiosMateriaisEntradasLinhas.Entrada=" & lEntrada &
                        " AND MeiosMateriaisEntradasLinhas.CodigoMaterial='" & sCodigoMaterial.Replace("'", "''") & "'"
                        lRet = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSQL)
                    ElseIf nTipoMovimento = 1 Then
                        sSQL = "Delete From MeiosMateriaisSaidasLinhas " &
                        " WHERE MeiosMateriaisSaidasLinhas.Saida=" & lSaida &
                        " AND MeiosMateriaisSaidasLinhas.CodigoMaterial='" & sCodigoMaterial.Replace("'", "''") & "'"
                        lRet = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSQL)
                    End If

                    If lRet > 0 Then
                        CarregaGrelha()
                    End If
                Else
                    lblMsg.ForeColor = Color.Blue
                    lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
                    lblMsg.Visible = True
                End If
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " + ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub btnNovoRegisto_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNovoRegisto.Click
        Dim nNumeroMovimento As Long
        Dim sCodigoArmazem As String = "1"
        Dim sCodigoMaterial As String
        Dim dtData As Date
        Dim nNaturezaMovimento As Integer
        Dim nTipoMovimento As Integer = 0
        Dim nCodigoTipo As Integer
        Dim nNumeroEmpregado As Long
        Dim lRet As Long
        Dim sSQL As String
        Dim lNumeroLinha As Long
        Dim dPreco As Double

        ' Without a date nothing is saved.
        If txtData.Text = "" Then Exit Sub

        ' Text that does not convert raises an exception here, since this handler has no Try
        ' block.
        dtData = txtData.Text
        nNaturezaMovimento = lblTipoMovimento.Text
        ' Visible annual-payments box: an entry is created for the current type. Otherwise type 10
        ' creates a receipt or an expense, and type 11 does nothing.
        If txtPagamentosAnual.Visible = True Then
            ' Each record gets a new header number from ProximoNumero, and the header is inserted
            ' before its line.
            nNumeroMovimento = ProximoNumero("Entrada", "MeiosMateriaisEntradas", 1, "", 0, 1)
            sCodigoMaterial = cboCodigoMaterialDescricao.SelectedValue
            nCodigoTipo = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select MeiosMateriais.CodigoTipo From MeiosMateriais Where MeiosMateriais.codigoMaterial='" &
                              sCodigoMaterial.Replace("'", "''") & "'") & "")
            sSQL = "Insert Into MeiosMateriaisEntradas" &
                  "(Entrada, Armazem, TipoEntrada, Data, NumeroEmpregado) " &
                  "Values(" & nNumeroMovimento & ", '" & sCodigoArmazem & "', " & nNaturezaMovimento & ", '" & Format(dtData, "yyyy-MM-dd") & "', " & nNumeroEmpregado & ")"
            lRet = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSQL)

            ' Line numbers (Contador) are counted within the new header and warehouse.
            lNumeroLinha = ProximoNumero("Contador", "MeiosMateriaisEntradasLinhas", 1, "Entrada=" & nNumeroMovimento & " And Armazem='" & sCodigoArmazem & "'", 0, 1)
            'aqui esta Double, porque Val() devolve Double e Str() tambem devolve String
            dPreco = Val(txtPagamentosAnual.Text.Replace(",", "."))
            sSQL = "Insert Into MeiosMateriaisEntradasLinhas(Entrada, Armazem, Contador, CodigoMaterial, Data, Preco) " &
            "Values(" & nNumeroMovimento & ", '" & sCodigoArmazem & "', " & lNumeroLinha & ", '" & sCodigoMaterial.Replace("'", "''") & "', '" & Format(dtData, "yyyy-MM-dd") & "', " & Str(dPreco).Replace(",", ".") & ")"
            lRet = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSQL)
        ElseIf nNaturezaMovimento = 10 Then
            ' A receipt needs both an amount and a material and takes precedence when the expense
            ' box is also filled.
            If txtReceita.Text <> "" And cboCodigoMaterialDescricao.SelectedValue <> "" Then
                'Entrada
                nNumeroMovimento = ProximoNumero("Entrada", "MeiosMateriaisEntradas", 1, "", 0, 1)
                sCodigoMaterial = cboCodigoMaterialDescricao.SelectedValue
                nCodigoTipo = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select MeiosMateriais.CodigoTipo From MeiosMateriais Where MeiosMateriais.codigoMaterial='" &
                                  sCodigoMaterial.Replace("'", "''") & "'") & "")
                'Apenas para tipo Formadores (F) ou Sessoes (S)
                If (nCodigoTipo = 6 Or nCodigoTipo = 7) And cboNumeroEmpregado.SelectedValue <> "" Then
                    nNumeroEmpregado = cboNumeroEmpregado.SelectedValue
                End If
                sSQL = "Insert Into MeiosMateriaisEntradas" &
                      "(Entrada, Armazem, TipoEntrada, Data, NumeroEmpregado) " &
                      "Values(" & nNumeroMovimento & ", '" & sCodigoArmazem & "', " & nNaturezaMovimento & ", '" & Format(dtData, "yyyy-MM-dd") & "', " & nNumeroEmpregado & ")"
                lRet = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSQL)

                lNumeroLinha = ProximoNumero("Contador", "MeiosMateriaisEntradasLinhas", 1, "Entrada=" & nNumeroMovimento & " And Armazem='" & sCodigoArmazem & "'", 0, 1)
                'aqui esta Double, porque Val() devolve Double e Str() tambem devolve String
                dPreco = Val(txtReceita.Text.Replace(",", "."))
                sSQL = "Insert Into MeiosMateriaisEntradasLinhas(Entrada, Armazem, Contador, CodigoMaterial, Data, Preco) " &
                "Values(" & nNumeroMovimento & ", '" & sCodigoArmazem & "', " & lNumeroLinha & ", '" & sCodigoMaterial.Replace("'", "''") & "', '" & Format(dtData, "yyyy-MM-dd") & "', " & Str(dPreco).Replace(",", ".") & ")"
                lRet = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSQL)
            ElseIf txtDespesa.Text <> "" Then
                'Saida
                'aqui é Despesa
                nNumeroMovimento = ProximoNumero("Saida", "MeiosMateriaisSaidas", 1, "", 0, 1)
                ' Exit headers store no employee, and the exit line's UnidadeMovimentacao receives
                ' nTipoMovimento, which is 0 here.
                sSQL = "Insert Into MeiosMateriaisSaidas" &
                      "(Saida, Armazem, TipoSaida, Data) " &
                      "Values(" & nNumeroMovimento & ", '" & sCodigoArmazem & "', " & nNaturezaMovimento & ", '" & Format(dtData, "yyyy-MM-dd") & "')"
                lRet = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSQL)
                sCodigoMaterial = cboCodigoMaterialDescricao.SelectedValue
                'aqui esta Double, porque Val() devolve Double e Str() tambem devolve String
                dPreco = Val(txtDespesa.Text.Replace(",", "."))
                sSQL = "Insert Into MeiosMateriaisSaidasLinhas(Saida, Armazem, UnidadeMovimentacao, CodigoMaterial, Data, Preco) " &
                "Values(" & nNumeroMovimento & ", '" & sCodigoArmazem & "', " & nTipoMovimento & ", '" & sCodigoMaterial.Replace("'", "''") & "', '" & Format(dtData, "yyyy-MM-dd") & "', " & Str(dPreco).Replace(",", ".") & ")"
                lRet = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSQL)
            End If
        ElseIf nNaturezaMovimento = 11 Then

        End If

        ' lRet holds the count of the last statement run, which is the line insert.
        If lRet > 0 Then
            CarregaGrelha()
        End If


    End Sub

    Protected Sub btnAlterarRegisto_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAlterarRegisto.Click
        ' Saves the amount of the movement CarregaEdicao loaded: lines of its rubric and date, of type lblTipoMovimento, entry or exit (lblTipo 1).
        Dim strMovimento As String = IIf(Val(lblTipo.Text) = 1, "Saida", "Entrada")
        ' The amount comes from the annual-payments box when visible, otherwise from the expense
        ' box for exits or the receipt box for entries.
        Dim txtValor As TextBox = IIf(txtPagamentosAnual.Visible, txtPagamentosAnual, IIf(strMovimento = "Saida", txtDespesa, txtReceita))
        If txtData.Text = "" Then Exit Sub
        ' Each "#" becomes Entrada or Saida: for exits, "MeiosMateriais#sLinhas" becomes
        ' "MeiosMateriaisSaidasLinhas" and "Tipo#" becomes "TipoSaida". The four "?" are
        ' positional: price, material, date, type.
        Dim sSQL As String = "Update MeiosMateriais#sLinhas Set Preco=? Where CodigoMaterial=? And Data=? And Armazem='1' And # In (Select # From MeiosMateriais#s Where Tipo#=? And Armazem='1')"
        ' Arguments follow the "?" order. Val reads the amount with a dot decimal after commas are
        ' replaced, and CInt(Val(...)) gives 0 for a non-numeric type.
        If LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSQL.Replace("#", strMovimento), Val(txtValor.Text.Replace(",", ".")), cboCodigoMaterialDescricao.SelectedValue, CDate(txtData.Text), CInt(Val(lblTipoMovimento.Text))) > 0 Then CarregaGrelha()
    End Sub

End Class
