Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB
Imports LordaVex.FuncoesWeb
Partial Public Class Movimentos
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Binds cboCodigoTabelaImportacao to the FixaImportacaoTabelas rows of the current
    ''' intEsta_Opcao, with CodigoTabela as the value and Descricao as the text, sorted by
    ''' Descricao. An empty strCodigoTabela only binds the list. Any other code also loads the field
    ''' combo through CarregaCombosCamposImportacao for that code. The field combo is loaded even
    ''' when the code could not be selected in the list.
    ''' </summary>
    Private Sub CarregaCombosTabelasImportacao(ByVal strCodigoTabela As String)
        Dim strSql As String

        ' The ORDER BY clause is left off here and added when the query is run.
        strSql = "SELECT FixaImportacaoTabelas.CodigoTabela As Tabela, FixaImportacaoTabelas.Descricao " & _
                    "FROM FixaImportacaoTabelas" & _
                    " Where FixaImportacaoTabelas.Opcao=" & intEsta_Opcao

        cboCodigoTabelaImportacao.DataValueField = "Tabela"
        cboCodigoTabelaImportacao.DataTextField = "Descricao"
        cboCodigoTabelaImportacao.DataSource = FastExecReader(strSql & " Order By FixaImportacaoTabelas.Descricao")
        cboCodigoTabelaImportacao.DataBind()

        If strCodigoTabela <> "" Then
            ' SelectedValue is non-empty only when the bind produced at least one item. With an
            ' empty list, or with the code "0", the combo keeps its default item, and the code is
            ' still passed on below.
            If cboCodigoTabelaImportacao.SelectedValue <> "" And strCodigoTabela <> "0" Then cboCodigoTabelaImportacao.SelectedValue = strCodigoTabela

            CarregaCombosCamposImportacao(strCodigoTabela)
        End If

    End Sub

    ''' <summary>
    ''' Saves the ImportacaoTabelas header row for the entry chosen in cboFicheiroImportacao. It
    ''' inserts a new row when none exists yet and otherwise updates the separator, description,
    ''' order and condition. It then reloads the file combo and the grid. Nothing happens when no
    ''' entry is chosen or when the code part is not positive.
    ''' </summary>
    Protected Sub lnkTabelaImportacaoGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkTabelaImportacaoGravar.Click
        Dim intFicheiro As Integer
        Dim intNumeroFicheiro As Integer
        Dim strRegistoNumero As String
        Dim strSeparador As String
        Dim strSql As String

        strRegistoNumero = ""

        intFicheiro = 0

        If cboFicheiroImportacao.SelectedValue <> "" Then
            ' The combo value must have the form "table-file". For example, "12-3" gives
            ' intNumeroFicheiro = 12, which is used as CodigoTabela in every query, and
            ' intFicheiro = 3, which is used as NumeroFicheiro. Both parts are converted
            ' implicitly to Integer.
            intNumeroFicheiro = cboFicheiroImportacao.SelectedValue.ToString.Split("-"c)(0)
            intFicheiro = cboFicheiroImportacao.SelectedValue.ToString.Split("-"c)(1)
        End If

        If intNumeroFicheiro > 0 Then
            ' The "&nbsp;" marker is stripped so that a box holding only that marker counts as
            ' blank. A blank separator falls back to ";".
            strSeparador = txtSeparadorColunas.Text.Replace("&nbsp;", "")

            If strSeparador = "" Then strSeparador = ";"

            ' File number 0 from the combo means the real record number must be found. With no
            ' grid row selected, it is taken from the row of this option and table whose Sql
            ' column is null. Otherwise it is taken from the selected grid row.
            If intFicheiro = 0 Then
                If grdDadosImportacaoTabelas.SelectedIndex = -1 Then
                    'SORTE QUE SÓ EXISTE UM.....
                    strSql = "Select ImportacaoTabelas.NumeroFicheiro From ImportacaoTabelas Where ImportacaoTabelas.Sql Is Null And ImportacaoTabelas.Opcao=" & intEsta_Opcao & _
                                " And ImportacaoTabelas.CodigoTabela=" & intNumeroFicheiro

                    ' Appending "" turns a missing scalar into an empty string, and an empty
                    ' string leads to the insert branch.
                    strRegistoNumero = FastExecScalar(strSql) & ""


                ElseIf grdDadosImportacaoTabelas.Rows.Count > 0 Then
                    ' The tenth cell of the selected grid row is read as the record number, so
                    ' this code depends on the grid's column layout.
                    strRegistoNumero = grdDadosImportacaoTabelas.SelectedRow.Cells(9).Text

                End If
            End If

            ' An insert happens only while the file number is still 0 and no existing record was
            ' found; every other case updates. The optional columns are appended in the same order
            ' to the column list and to the values list, so the two lists stay aligned. Reordering
            ' one list without the other would shift values into the wrong columns.
            If intFicheiro = 0 And strRegistoNumero = "" Then
                strSql = "Insert Into ImportacaoTabelas(Opcao, CodigoTabela, NumeroFicheiro, Separador"

                If txtFicheiroImportacao.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", DescricaoFicheiro"

                If txtOrdemFicheiro.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Ordem"

                If txtImportacaoCondicao.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Condicao"

                strSql = strSql & ")" & " Values(" & intEsta_Opcao & "," & intNumeroFicheiro & ", " & intFicheiro & ", '" & strSeparador.Replace("'", "''") & "'"

                ' The description is cut to 30 characters and the condition to MAX_FERIADOS
                ' characters. Single quotes are doubled for the SQL literal.
                If txtFicheiroImportacao.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", '" & Mid(txtFicheiroImportacao.Text, 1, 30).Replace("'", "''") & "'"

                If txtOrdemFicheiro.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", " & Val(txtOrdemFicheiro.Text)

                If txtImportacaoCondicao.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", '" & Mid(txtImportacaoCondicao.Text, 1, MAX_FERIADOS).Replace("'", "''") & "'"

                strSql = strSql & ")"

                ' Checks for a row with the same option, table and file number, here 0. A repeated
                ' click therefore does not insert a second identical row.
                If FastExecScalar("Select ImportacaoTabelas.NumeroFicheiro From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & _
                        " And ImportacaoTabelas.CodigoTabela=" & intNumeroFicheiro & _
                        " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiro) & "" = "" Then
                    FastExecNonQuery(strSql)
                End If
            Else
                ' The record number found as text is converted implicitly to Integer, so it must
                ' be numeric.
                If intFicheiro = 0 Then intFicheiro = strRegistoNumero

                ' Only the separator is always written. Description, condition and order change
                ' only when their boxes are filled, so a blank box keeps the stored value.
                strSql = "Update ImportacaoTabelas Set Separador='" & strSeparador.Replace("'", "''") & "'"

                If txtFicheiroImportacao.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", DescricaoFicheiro='" & Mid(txtFicheiroImportacao.Text, 1, 30).Replace("'", "''") & "'"

                If txtImportacaoCondicao.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Condicao='" & Mid(txtImportacaoCondicao.Text, 1, MAX_FERIADOS).Replace("'", "''") & "'"

                If txtOrdemFicheiro.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Ordem=" & Val(txtOrdemFicheiro.Text)

                strSql = strSql & " Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & _
                                    " And ImportacaoTabelas.CodigoTabela=" & intNumeroFicheiro & _
                                    " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiro

                FastExecNonQuery(strSql)

            End If

            ' Both reloads use the file number as resolved above. After an insert this is still 0.
            CarregaCombosFicheiroImportacao(cboFicheiroImportacao.SelectedValue)

            CarregaGrelhaImportacaoTabelas("Tipo In(0,1)", intNumeroFicheiro, intFicheiro)

        End If
    End Sub

    ''' <summary>
    ''' Does the same header save as lnkTabelaImportacaoGravar_Click, but without the Condicao
    ''' column. It then adds or updates the field chosen in cboCodigoCampoImportacao as an
    ''' ImportacaoCampos row of the same option, table and file. Finally it refreshes the grid only;
    ''' the file combo is not reloaded.
    ''' </summary>
    Protected Sub lnkTabelaImportacaoSubGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkTabelaImportacaoSubGravar.Click
        Dim intFicheiro As Integer
        Dim intNumeroFicheiro As Integer
        Dim strRegistoNumero As String
        Dim strSeparador As String
        Dim strCampoAlfa As String
        Dim strSql As String
        Dim strOrdem As String
        Dim intOrdem As Integer

        strRegistoNumero = ""

        intFicheiro = 0

        If cboFicheiroImportacao.SelectedValue <> "" Then
            intNumeroFicheiro = cboFicheiroImportacao.SelectedValue.ToString.Split("-"c)(0)
            intFicheiro = cboFicheiroImportacao.SelectedValue.ToString.Split("-"c)(1)
        End If

        If intNumeroFicheiro > 0 Then
            strSeparador = txtSeparadorColunas.Text.Replace("&nbsp;", "")

            If strSeparador = "" Then strSeparador = ";"

            If intFicheiro = 0 Then
                If grdDadosImportacaoTabelas.SelectedIndex = -1 Then
                    'SORTE QUE SÓ EXISTE UM.....
                    strSql = "Select ImportacaoTabelas.NumeroFicheiro From ImportacaoTabelas Where ImportacaoTabelas.Sql Is Null And ImportacaoTabelas.Opcao=" & intEsta_Opcao & _
                                " And ImportacaoTabelas.CodigoTabela=" & intNumeroFicheiro

                    strRegistoNumero = FastExecScalar(strSql) & ""

                ElseIf grdDadosImportacaoTabelas.Rows.Count > 0 Then
                    strRegistoNumero = grdDadosImportacaoTabelas.SelectedRow.Cells(9).Text

                End If
            End If

            If intFicheiro = 0 And strRegistoNumero = "" Then
                strSql = "Insert Into ImportacaoTabelas(Opcao, CodigoTabela, NumeroFicheiro, Separador"

                If txtFicheiroImportacao.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", DescricaoFicheiro"

                If txtOrdemFicheiro.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Ordem"

                strSql = strSql & ")" & " Values(" & intEsta_Opcao & "," & intNumeroFicheiro & ", " & intFicheiro & ", '" & strSeparador.Replace("'", "''") & "'"

                If txtFicheiroImportacao.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", '" & Mid(txtFicheiroImportacao.Text, 1, 30).Replace("'", "''") & "'"

                If txtOrdemFicheiro.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", " & Val(txtOrdemFicheiro.Text)

                strSql = strSql & ")"

                If FastExecScalar("Select ImportacaoTabelas.NumeroFicheiro From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & _
                        " And ImportacaoTabelas.CodigoTabela=" & intNumeroFicheiro & _
                        " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiro) & "" = "" Then
                    FastExecNonQuery(strSql)
                End If


                ' The field part of the insert path. A new field gets its Ordem from
                ' ProximoNumero, filtered to this option, table and file.
                If cboCodigoCampoImportacao.SelectedValue <> "" Then

                    strSql = "Select ImportacaoCampos.Ordem From ImportacaoCampos Where ImportacaoCampos.Opcao=" & intEsta_Opcao & _
                        " And ImportacaoCampos.CodigoTabela=" & intNumeroFicheiro & _
                        " And ImportacaoCampos.NumeroFicheiro=" & intFicheiro

                    strOrdem = FastExecScalar(strSql) & ""

                    intOrdem = ProximoNumero("Ordem", "ImportacaoCampos", 1, "Opcao=" & intEsta_Opcao & " And CodigoTabela=" & intNumeroFicheiro & " And NumeroFicheiro=" & intFicheiro, 0L, 1L)

                    strSql = "Insert Into ImportacaoCampos(Opcao, CodigoTabela, NumeroFicheiro, Ordem, Campo"

                    strCampoAlfa = cboCodigoCampoImportacao.SelectedValue

                    If txtColunaNumero.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Dados"

                    If txtValorFixo.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Valor"

                    strSql = strSql & ")" & " Values(" & intEsta_Opcao & "," & intNumeroFicheiro & ", " & intFicheiro & ", " & intOrdem & ", '" & strCampoAlfa.Replace("'", "''") & "'"

                    If txtColunaNumero.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", '" & txtColunaNumero.Text.Replace("&nbsp;", "").Replace("'", "''") & "'"

                    If txtValorFixo.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", '" & txtValorFixo.Text.Replace("&nbsp;", "").Replace("'", "''") & "'"

                    strSql = strSql & ")"

                    ' If this field is already mapped for the file, only its Ordem is replaced.
                    ' Its Dados and Valor stay as they were.
                    If FastExecScalar("Select ImportacaoCampos.NumeroFicheiro From ImportacaoCampos Where ImportacaoCampos.Opcao=" & intEsta_Opcao & _
                            " And ImportacaoCampos.CodigoTabela=" & intNumeroFicheiro & _
                            " And ImportacaoCampos.NumeroFicheiro=" & intFicheiro & _
                            " And ImportacaoCampos.Campo='" & strCampoAlfa.Replace("'", "''") & "'") & "" = "" Then
                        FastExecNonQuery(strSql)
                    Else
                        FastExecNonQuery("Update ImportacaoCampos Set ImportacaoCampos.Ordem=" & intOrdem & _
                         " Where ImportacaoCampos.Opcao=" & intEsta_Opcao & _
                            " And ImportacaoCampos.CodigoTabela=" & intNumeroFicheiro & _
                            " And ImportacaoCampos.NumeroFicheiro=" & intFicheiro & _
                            " And ImportacaoCampos.Campo='" & strCampoAlfa.Replace("'", "''") & "'")

                    End If
                End If

            Else
                ' In the update path the header is updated with the same rules as in the other
                ' handler: blank boxes leave their columns untouched, and Condicao is not written
                ' here.
                If intFicheiro = 0 Then intFicheiro = strRegistoNumero

                strSql = "Update ImportacaoTabelas Set Separador='" & strSeparador.Replace("'", "''") & "'"

                If txtFicheiroImportacao.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", DescricaoFicheiro='" & Mid(txtFicheiroImportacao.Text, 1, 30).Replace("'", "''") & "'"

                If txtOrdemFicheiro.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Ordem=" & Val(txtOrdemFicheiro.Text)

                strSql = strSql & " Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & _
                                    " And ImportacaoTabelas.CodigoTabela=" & intNumeroFicheiro & _
                                    " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiro

                FastExecNonQuery(strSql)

                ' Looks up the current Ordem of the chosen field. An empty result means the field
                ' is not mapped yet and gets inserted. Otherwise the field is updated, but only
                ' when an order was typed in txtOrdenacaoCampo.
                If cboCodigoCampoImportacao.SelectedValue <> "" Then

                    strSql = "Select ImportacaoCampos.Ordem From ImportacaoCampos Where ImportacaoCampos.Opcao=" & intEsta_Opcao & _
                        " And ImportacaoCampos.CodigoTabela=" & intNumeroFicheiro & _
                        " And ImportacaoCampos.NumeroFicheiro=" & intFicheiro & _
                        " And ImportacaoCampos.Campo='" & cboCodigoCampoImportacao.SelectedValue.Replace("'", "''") & "'"

                    strOrdem = FastExecScalar(strSql) & ""

                    If strOrdem = "" Then
                        intOrdem = ProximoNumero("Ordem", "ImportacaoCampos", 1, "Opcao=" & intEsta_Opcao & _
                            " And CodigoTabela=" & intNumeroFicheiro & _
                            " And NumeroFicheiro=" & intFicheiro, 0L, 1L)

                        ' The optional Dados and Valor columns follow the same rule as the header
                        ' insert: column names and values are appended in matching order.
                        strSql = "Insert Into ImportacaoCampos(Opcao, CodigoTabela, NumeroFicheiro, Ordem, Campo"

                        If txtColunaNumero.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Dados"

                        If txtValorFixo.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", Valor"

                        strSql = strSql & ")" & " Values(" & intEsta_Opcao & "," & intNumeroFicheiro & ", " & intFicheiro & ", " & intOrdem & ", '" & cboCodigoCampoImportacao.SelectedValue.Replace("'", "''") & "'"

                        If txtColunaNumero.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", '" & txtColunaNumero.Text.Replace("&nbsp;", "").Replace("'", "''") & "'"

                        If txtValorFixo.Text.Replace("&nbsp;", "") <> "" Then strSql = strSql & ", '" & txtValorFixo.Text.Replace("&nbsp;", "").Replace("'", "''") & "'"

                        strSql = strSql & ")"
                        FastExecNonQuery(strSql)
                    Else
                        If txtOrdenacaoCampo.Text.Replace("&nbsp;", "") <> "" Then
                            ' Val reads the leading number of the text. For example, "2x" gives 2,
                            ' and text without a leading number gives 0.
                            intOrdem = Val(txtOrdenacaoCampo.Text.Replace("&nbsp;", ""))

                            strSql = "Select ImportacaoCampos.Ordem From ImportacaoCampos Where ImportacaoCampos.Opcao=" & intEsta_Opcao & _
                                " And ImportacaoCampos.CodigoTabela=" & intNumeroFicheiro & _
                                " And ImportacaoCampos.NumeroFicheiro=" & intFicheiro & _
                                " And ImportacaoCampos.Ordem=" & intOrdem

                            ' Finds any row of this file that already holds the requested Ordem.
                            ' The field's own row counts too.
                            strOrdem = FastExecScalar(strSql) & ""

                            ' If the requested order is taken, the next number is used instead.
                            ' For example, asking for 2 when some row has Ordem 2 gives strOrdem =
                            ' "2", Val = 2, and the order is replaced. If no row holds it,
                            ' strOrdem is "" and Val gives 0. A requested 0 therefore also
                            ' triggers the replacement.
                            If intOrdem = Val(strOrdem) Then
                                intOrdem = ProximoNumero("Ordem", "ImportacaoCampos", 1, "Opcao=" & intEsta_Opcao & _
                            " And CodigoTabela=" & intNumeroFicheiro & _
                            " And NumeroFicheiro=" & intFicheiro, 0L, 1L)
                            End If

                            strSql = "Update ImportacaoCampos Set ImportacaoCampos.Ordem=" & intOrdem

                            ' Unlike the inserts, blank Dados or Valor boxes here write Null,
                            ' which clears any earlier value.
                            If txtColunaNumero.Text.Replace("&nbsp;", "") <> "" Then
                                strSql = strSql & ", ImportacaoCampos.Dados='" & txtColunaNumero.Text.Replace("&nbsp;", "").Replace("'", "''") & "'"
                            Else
                                strSql = strSql & ", ImportacaoCampos.Dados=Null"
                            End If

                            If txtValorFixo.Text.Replace("&nbsp;", "") <> "" Then
                                strSql = strSql & ", ImportacaoCampos.Valor='" & txtValorFixo.Text.Replace("&nbsp;", "").Replace("'", "''") & "'"
                            Else
                                strSql = strSql & ", ImportacaoCampos.Valor=Null"
                            End If

                            ' The field row is matched on option, table, field and file number, so
                            ' only this one mapping changes.
                            strSql = strSql & " Where ImportacaoCampos.Opcao=" & intEsta_Opcao & _
                                        " And ImportacaoCampos.CodigoTabela=" & intNumeroFicheiro & _
                                        " And ImportacaoCampos.Campo='" & cboCodigoCampoImportacao.SelectedValue.Replace("'", "''") & _
                                        "' And ImportacaoCampos.NumeroFicheiro=" & intFicheiro

                            FastExecNonQuery(strSql)

                        End If
                    End If

                End If
            End If

            ' Refreshes the grid for the resolved table and file. The file combo is not reloaded
            ' here.
            CarregaGrelhaImportacaoTabelas("Tipo In(0,1)", intNumeroFicheiro, intFicheiro)

        End If
    End Sub

End Class
