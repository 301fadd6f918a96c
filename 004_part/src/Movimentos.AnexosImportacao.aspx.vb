Imports System
Imports System.IO '=> para a função "Directory.SetCurrentDirectory" 
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls
Imports LordaVex.FuncoesWeb
Imports LordaVex.Enumerados
Imports LordaVex.DAL.OLEDB


Partial Public Class Movimentos

    Inherits System.Web.UI.Page



    ''' <summary>
    ''' Handles the view button inside a grid row: the button's parent is the cell and the cell's
    ''' parent is the GridViewRow, so sender.parent.parent reaches the row. The row's keys are read
    ''' by column position (1 date, 12 image type, 13 object id). Each has the "&amp;nbsp;" that an
    ''' empty GridView cell renders stripped first, and the keys are then handed to
    ''' LerFicheiroObjectosImagens.
    ''' </summary>
    Protected Sub btnVerPdf_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim G_DataFicheiro As Date
        Dim intTipoImagem As Integer
        Dim lngIdObjecto, lngCodigo As Long
        Dim objRow As GridViewRow = CType(sender.parent.parent, GridViewRow)

        ' An empty date cell leaves G_DataFicheiro at the Date default instead of failing;
        ' non-empty text must parse under the current culture, or CDate throws.
        If objRow.Cells(1).Text.Replace("&nbsp;", "") <> "" Then G_DataFicheiro = CDate(objRow.Cells(1).Text.Replace("&nbsp;", "")) Else G_DataFicheiro = Nothing

        ' Val yields 0 for empty or non-numeric text, so a blank type cell becomes 0, which the
        ' call below treats like every value other than 1.
        intTipoImagem = Val(objRow.Cells(12).Text.Replace("&nbsp;", ""))
        lngCodigo = Val(objRow.Cells(7).Text.Replace("&nbsp;", ""))
        ' The object id is 0 when the row has no object yet; IIf evaluates both branches, but Val
        ' of empty text is 0 too, so either way the result matches.
        lngIdObjecto = IIf(objRow.Cells(13).Text.Replace("&nbsp;", "") <> "", Val(objRow.Cells(13).Text.Replace("&nbsp;", "")), 0)

        ' Type 1 selects OBJ_ENTRADAS; any other type, 0 included, selects OBJ_SAIDAS.
        LerFicheiroObjectosImagens(IIf(intTipoImagem = 1, OBJ_ENTRADAS, OBJ_SAIDAS), lngIdObjecto, G_DataFicheiro)
    End Sub

    ''' <summary>
    ''' Opens the attach panel for the clicked row and parks that row's keys in lblAccao, because
    ''' the upload itself happens on a later postback in lnkAnexarPdfGravar_Click, which has no
    ''' access to the row.
    ''' </summary>
    Protected Sub btnAnexarPdf_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        '============================================
        '== Mostrar Panel para anexar ficheiro Pdf ==
        '============================================
        Dim G_DataFicheiro As Date
        Dim intTipoImagem As Integer    '=> 1:Entradas, 2=Saidas
        Dim lngCodigo, lngIdObjecto As Long
        Dim objRow As GridViewRow = CType(sender.parent.parent, GridViewRow)

        objRow = CType(sender.parent.parent, GridViewRow)
        intTipoImagem = Val(objRow.Cells(12).Text.Replace("&nbsp;", ""))
        lngCodigo = Val(objRow.Cells(7).Text.Replace("&nbsp;", "")) ' =>  EntradaSaida ou EncomendasNumero
        If objRow.Cells(1).Text.Replace("&nbsp;", "") <> "" Then G_DataFicheiro = CDate(objRow.Cells(1).Text.Replace("&nbsp;", "")) Else G_DataFicheiro = Nothing

        lngIdObjecto = IIf(objRow.Cells(13).Text.Replace("&nbsp;", "") <> "", Val(objRow.Cells(13).Text.Replace("&nbsp;", "")), 0)

        pnlAnexarPdf.Visible = True
        FileUploadPdf.Visible = True
        ' Packs the keys as "type;code;objectId;date"; lnkAnexarPdfGravar_Click splits on ";" and
        ' reads them back by these same positions 0 to 3, so the order must not change. For
        ' example type 1, code 250 and no object yet give "1;250;0;" followed by the date text,
        ' which is later re-parsed with CDate under the same culture.
        lblAccao.Text = intTipoImagem & ";" & lngCodigo & ";" & lngIdObjecto & ";" & G_DataFicheiro
    End Sub

    ''' <summary>
    ''' First step of a two-step delete: with delete permission it only stores the row's keys and
    ''' shows a confirmation; the actual removal waits for lnkConfirmarEliminacao_Click.
    ''' </summary>
    Protected Sub btnEliminarPdf_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim G_DataFicheiro As Date
        Dim intTipoImagem As Integer    '=> 1:Entradas, 2=Saidas
        Dim lngCodigo, lngIdObjecto As Long

        If permissoes.Apagar Then
            '=> Elimina texto dos campos do pedido desta linha
            If Not lnkConfirmarEliminacao.Visible Then
                Dim objRow As GridViewRow = CType(sender.parent.parent, GridViewRow)
                intTipoImagem = Val(objRow.Cells(12).Text.Replace("&nbsp;", ""))
                If objRow.Cells(1).Text.Replace("&nbsp;", "") <> "" Then G_DataFicheiro = CDate(objRow.Cells(1).Text.Replace("&nbsp;", "")) Else G_DataFicheiro = Nothing '=> Tem espaço no fim, a não converter para data  
                lngIdObjecto = IIf(objRow.Cells(13).Text.Replace("&nbsp;", "") <> "", Val(objRow.Cells(13).Text.Replace("&nbsp;", "")), 0)
                ' Seven-field layout read by position: field 2 is the date and field 5 the object
                ' id (both used by EliminarPdf), and field 6 the object type constant (read by
                ' lnkConfirmarEliminacao_Click); fields 1, 3 and 4 are empty. This differs from
                ' the four-field layout btnAnexarPdf_Click writes into the same label.
                lblAccao.Text = lngCodigo & ";" & "" & ";" & G_DataFicheiro & ";" & "" & ";" & "" & ";" & lngIdObjecto & ";" & IIf(intTipoImagem = 1, OBJ_ENTRADAS, OBJ_SAIDAS)
                ' This exact text is the state flag: lnkConfirmarEliminacao_Click compares
                ' lblMsg.Text against it to recognise a pending document delete, so any change to
                ' the wording must be made in both places.
                lblMsg.Text = "Confirma eliminar documento?"
                lblMsg.ForeColor = Drawing.Color.Red
                lblMsg.Visible = True

                lnkConfirmarEliminacao.Visible = True
                lnkCancelarEliminacao.Visible = True
            End If 'If lnkConfirmarEliminacao.Visible = False Then
        Else
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
            lblMsg.Visible = True
        End If 'If permissoes.Apagar = True Then
    End Sub

    ''' <summary>
    ''' Completes a pending delete. If lblMsg holds the document confirmation text, field 6 of
    ''' lblAccao is the type and EliminarPdf does the work. Otherwise a non-empty lblAccao is
    ''' treated as a SQL condition over HorasEmpregado joined with Pessoal, and each matching row
    ''' with TipoHora 1 is deleted individually. Every path then clears lblAccao, hides both links
    ''' and reloads the grid.
    ''' </summary>
    Protected Sub lnkConfirmarEliminacao_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkConfirmarEliminacao.Click
        Dim dtbHorasEmpregados As New DataTable
        Dim intContador, intTipoDocumento As Integer
        Dim lngRegistosAfectados As Long
        Dim strDelim, strSql As String

        If lblMsg.Text = "Confirma eliminar documento?" Then
            '=> Obtem Id do documento a eliminar
            intTipoDocumento = Val(lblAccao.Text.Split(";")(6))

            EliminarPdf(intTipoDocumento)
        ElseIf lblAccao.Text <> "" Then
            ' The delimiter for date literals follows the provider named in the connection string:
            ' a quote when it contains "sqloledb", the # form otherwise.
            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then strDelim = "'" Else strDelim = "#"
            '==> Verificar horas
            strSql = "Select HorasEmpregado.TipoHora, HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.CodigoFalta, " & _
                       "Pessoal.CentroCusto, Pessoal.Oficina, Pessoal.Categoria From HorasEmpregado INNER JOIN Pessoal On HorasEmpregado.NumeroEmpregado=Pessoal.NumeroEmpregado " & _
                       "Where TipoHora=1 And " & lblAccao.Text.Replace(".Pessoal", "").Replace(".HorasEmpregado", "")
            ' The query above appends lblAccao after TipoHora=1 with every ".Pessoal" and
            ' ".HorasEmpregado" substring removed; it selects the key columns needed to rebuild
            ' one delete per row below.
            dtbHorasEmpregados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql)

            ' Each delete matches TipoHora, NumeroEmpregado and DataInicio, the last written as
            ' yyyy-MM-dd HH:mm:ss between the delimiters chosen above, so precision finer than a
            ' second is not part of the match.
            For intContador = 0 To dtbHorasEmpregados.Rows.Count - 1
                strSql = "Delete From HorasEmpregado Where HorasEmpregado.TipoHora=" & dtbHorasEmpregados.Rows(intContador).Item("TipoHora") & " And HorasEmpregado.NumeroEmpregado=" & dtbHorasEmpregados.Rows(intContador).Item("NumeroEmpregado") & _
                 " And HorasEmpregado.DataInicio=" & strDelim & Format(dtbHorasEmpregados.Rows(intContador).Item("DataInicio"), "yyyy-MM-dd HH:mm:ss") & strDelim
                lngRegistosAfectados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)
            Next intContador
            dtbHorasEmpregados.Clear()
        End If 'If lblMsg.Text = "Confirma eliminar documento?" Then

        ' Runs on every branch, including an empty lblAccao, so no stale keys or confirm links
        ' survive into the next request.
        lblAccao.Text = ""
        lnkConfirmarEliminacao.Visible = False
        lnkCancelarEliminacao.Visible = False
        CarregaGrelha()
    End Sub

    ''' <summary>
    ''' Clears the stored document rather than deleting its row: Imagem is set to Null on the
    ''' ObjectosImagens row matching the object id (field 5 of lblAccao), the type passed in and the
    ''' date (field 2), so the object and its dated entry remain. Permission is checked again here
    ''' as well as in btnEliminarPdf_Click.
    ''' </summary>
    Protected Sub EliminarPdf(ByVal intTipoImagem As Integer)
        '========================================
        '== Eliminar ficheiro Pdf associado    ==
        '========================================
        Dim G_DataFicheiro As Date
        Dim strDelim, strSql As String
        Dim lngRegistosAfectados, lngIdObjecto As Long

        If permissoes.Apagar Then
            ' Both fields go through implicit conversion; a non-numeric id or an unparsable date
            ' throws, and neither this method nor its caller catches it.
            lngIdObjecto = lblAccao.Text.Split(";")(5)
            G_DataFicheiro = lblAccao.Text.Split(";")(2)
            '================================================================
            '== Elimina ficheiro na sql associado a objecto Categoria  X  ==
            '================================================================
            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then strDelim = "'" Else strDelim = "#"
            ' The date literal is produced by FormataStrData with the same provider-dependent
            ' delimiter used in lnkConfirmarEliminacao_Click.
            strSql = "UPDATE ObjectosImagens SET ObjectosImagens.Imagem=Null " & _
                     "WHERE IdObjecto=" & lngIdObjecto & " And TipoImagem=" & intTipoImagem & " And Data=" & FormataStrData(G_DataFicheiro, strDelim)
            lngRegistosAfectados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)
        Else
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
            lblMsg.Visible = True
        End If 'If permissoes.Apagar = True Then
    End Sub

    ''' <summary>
    ''' Abandons the pending delete; lblMsg is left as it was, and since the confirm link is hidden
    ''' the next delete click starts a fresh confirmation.
    ''' </summary>
    Protected Sub lnkCancelarEliminacao_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancelarEliminacao.Click
        lnkConfirmarEliminacao.Visible = False
        lnkCancelarEliminacao.Visible = False
        lblAccao.Text = ""
    End Sub

    ''' <summary>
    ''' Second step of attaching a document. It reads the four keys btnAnexarPdf_Click stored in
    ''' lblAccao and creates the owning object first when the row had none. It then saves the posted
    ''' file to the server's temp folder, passes that path to UploadObjectosImagens and deletes the
    ''' temp copy. Any exception is shown in lblMsg and skips the closing steps, so the panel stays
    ''' open for another attempt.
    ''' </summary>
    Protected Sub lnkAnexarPdfGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAnexarPdfGravar.Click
        Dim dtbAnexo As New DataTable
        Dim G_DataFicheiro As Date
        Dim intTipoEvento As Integer
        Dim lngIdObjecto, lngCodigoOrigem, lngNumero As Long
        Dim strFicheiro, strPath, strRaizPdf, strCaminhoCompletoPdf As String

        Try
            ' The session's NumeroEmpregado takes precedence; login.NumeroEmpregado is only the
            ' fallback. The number is passed to CriaObjecto below.
            If Not IsNothing(HttpContext.Current.Session("NumeroEmpregado")) Then lngNumero = HttpContext.Current.Session("NumeroEmpregado") Else lngNumero = login.NumeroEmpregado

            intTipoEvento = Val(lblAccao.Text.Split(";")(0)) '=> 1:Entradas, 2=Saidas
            lngCodigoOrigem = Val(lblAccao.Text.Split(";")(1)) '=> EntradaSaida
            ' Field 2 is the object id and field 3 the date; an empty field here throws on
            ' conversion and lands in the Catch below.
            lngIdObjecto = lblAccao.Text.Split(";")(2)
            G_DataFicheiro = CDate(lblAccao.Text.Split(";")(3))

            '==> Cria objecto caso não tenha imagem associada (substitui imagem já associada se existir)
            If lngIdObjecto = 0 And FileUploadPdf.FileName <> "" Then
                ' Only types 1 and 2 create an object; any other type leaves the id at 0, so the
                ' save block below is skipped and only the panel closes.
                If intTipoEvento = 1 Then
                    lngIdObjecto = CriaObjecto(OBJ_ENTRADAS, "Entrada nº " & lngCodigoOrigem, "MeiosMateriaisEntradas", "Entrada=" & lngCodigoOrigem, "Criar Objecto para entrada nº " & lngCodigoOrigem, lngNumero, True)
                ElseIf intTipoEvento = 2 Then
                    lngIdObjecto = CriaObjecto(OBJ_SAIDAS, "Saída nº " & lngCodigoOrigem, "MeiosMateriaisSaidas", "Saida=" & lngCodigoOrigem, "Criar Objecto para saída nº " & lngCodigoOrigem, lngNumero, True)
                End If
            End If

            ' Proceeds only with a positive id, so a CriaObjecto result of 0 or less saves
            ' nothing.
            If lngIdObjecto > 0 And FileUploadPdf.FileName <> "" Then
                '=> Grava o ficheiro Pdf anexado para o servidor Cronos
                strFicheiro = FileUploadPdf.PostedFile.FileName
                strRaizPdf = verPath(strFicheiro)
                If strRaizPdf <> "" Then strFicheiro = strFicheiro.Replace(strRaizPdf & "\", "")
                ' GetTempPath returns a path ending in a directory separator, so plain
                ' concatenation with the file name gives a valid path.
                strPath = System.IO.Path.GetTempPath()
                FileUploadPdf.SaveAs(strPath & strFicheiro)
                strCaminhoCompletoPdf = strPath & strFicheiro
                ' A failed upload only sets a message; the temp file is still deleted, the panel
                ' closed and the grid reloaded.
                If Not UploadObjectosImagens(IIf(intTipoEvento = 1, OBJ_ENTRADAS, OBJ_SAIDAS), lngIdObjecto, G_DataFicheiro, strCaminhoCompletoPdf, "") Then
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "não foi possível anexar documento. Verifique permissões do utilizador 'Cronos' no servidor da base de dados"
                    lblMsg.Visible = True
                End If 'If UploadObjectosImagens(...) = False Then
                '=> Apaga o Pdf inserido no servidor IIS, depois de gravado na base de dados
                ApagarFicheiros(strPath, strFicheiro)
            End If 'If lngIdObjecto > 0 And FileUploadPdf.FileName <> "" Then

            ' Reached with or without a file, so clicking save with no file chosen just closes the
            ' panel.
            pnlAnexarPdf.Visible = False
            CarregaGrelha()

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub lnkAnexarPdfSair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAnexarPdfSair.Click
        pnlAnexarPdf.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the bulk "change from/to" panel; with blnAlterarDePara True, CarregaEdicao ignores the
    ''' type and the other two flags.
    ''' </summary>
    Protected Sub lnkAlterardePara_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles lnkAlterardePara.Click
        CarregaEdicao(0, True, True, True)
    End Sub

    ''' <summary>
    ''' Applies the bulk change to the rows of the current filter. The filter's WHERE text comes
    ''' from lblSqlFiltro. The chosen field must equal the "from" value (or be Null when the blank
    ''' entry is selected) and is set to the "to" value (or Null). For example field CodigoMaterial,
    ''' from A1 to B2, produces UPDATE MeiosMateriaisSaidasLinhas SET CodigoMaterial = 'B2' Where
    ''' &lt;filter&gt; And CodigoMaterial = 'A1'. The statement is executed, recorded with
    ''' RegistaAccao, and the grid reloaded.
    ''' </summary>
    Protected Sub lnkConfirmarAlterarDePara_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkConfirmarAlterarDePara.Click
        Dim intCodigoTipo As Integer
        Dim lngRegistosAfectados As Long
        Dim strAccao As String = ""
        Dim strCondicao, strStringAlterar, strWhere As String
        Dim strUser As String = ""

        Try
            '=> Determina qual código de material/serviço está seleccionado para "A Converter"  (pode ser diferente do registo corrente)
            If cboAlterarDe.SelectedValue <> "" Then intCodigoTipo = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select MeiosMateriais.CodigoTipo From MeiosMateriais Where MeiosMateriais.codigoMaterial='" & cboAlterarDe.SelectedValue.Replace("'", "''") & "'") & "")

            '==> Lista de condições com where 
            lblAccao.Text = lblSqlFiltro.Text

            strCondicao = "" : strStringAlterar = ""
            ' The combos are visible only after CarregaCombosAlterarDe recognised the field; with
            ' the text boxes shown instead, strCondicao stays empty and nothing is updated.
            If cboAlterarDe.Visible = True Then
                ' Apostrophes in the chosen codes are doubled so they stay inside the SQL string
                ' literal.
                If cboAlterarDe.SelectedValue = "" Then strCondicao = " And " & cboCampoAlterarDePara.SelectedValue & " Is Null " Else strCondicao = " And " & cboCampoAlterarDePara.SelectedValue & " = '" & cboAlterarDe.SelectedValue.Replace("'", "''") & "'"
                If cboAlterarPara.SelectedValue = "" Then strStringAlterar = cboCampoAlterarDePara.SelectedValue & " = Null " Else strStringAlterar = " " & cboCampoAlterarDePara.SelectedValue & " = '" & cboAlterarPara.SelectedValue.Replace("'", "''") & "'"
            End If 'If cboAlterarDe.Visible = True Then

            If strCondicao <> "" Then
                strWhere = lblAccao.Text
                ' The UPDATE is built only when the "from" material's CodigoTipo is 0.
                If intCodigoTipo = 0 Then strAccao = "UPDATE MeiosMateriaisSaidasLinhas SET " & strStringAlterar & " Where " & strWhere & strCondicao

                '=> Alterar registos
                lngRegistosAfectados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strAccao)
                '==========================
                '== Registar Log (acção) ==
                '==========================       
                RegistaAccao(strAccao)
            End If 'If strCondicao <> "" Then

            ' Reloads even when no condition was built.
            CarregaGrelha()

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub cboCampoAlterarDePara_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCampoAlterarDePara.SelectedIndexChanged
        CarregaCombosAlterarDe(cboCampoAlterarDePara.SelectedValue)
    End Sub

    Protected Sub lnkSairAlterarDePara_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSairAlterarDePara.Click
        CancelarEdicao(False)
    End Sub

    ''' <summary>
    ''' Prepares the import panel. On first use it creates MeiosMateriaisConversaoCodigos, keyed by
    ''' Tipo and CodigoExterno, with foreign keys to MeiosMateriais and Pessoal that cascade updates
    ''' and deletes. The table must exist before the two ALTER TABLE statements can add those
    ''' constraints, hence the order. It then reads the active collection date, disables the other
    ''' buttons and fills the file combo.
    ''' </summary>
    Protected Sub btnImportacaoDados_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnImportacaoDados.Click
        Dim G_DataUltimaRecolha As Date
        Dim lngRegistosAfectados As Long
        Dim strDataUltimaRecolha As String
        Dim strSqlCommand As String

        ' Existence is detected through TemCampo on the Tipo column; the DDL uses SQL Server
        ' syntax ([dbo], NONCLUSTERED, WITH options).
        If TemCampo("MeiosMateriaisConversaoCodigos", "Tipo") = False Then
            strSqlCommand = "CREATE TABLE [dbo].[MeiosMateriaisConversaoCodigos]( " & _
                                "[Tipo] [smallint] Not Null, " & _
                                "[CodigoExterno] [nvarchar](30) Not Null, " & _
                                "[CodigoMaterial] [nvarchar](20) Null, " & _
                                "[NumeroEmpregado] Int Null, " & _
                            "CONSTRAINT [MeiosMateriaisConversaoCodigos_PK] PRIMARY KEY NONCLUSTERED ( " & _
                                "[Tipo], " & _
                                "[CodigoExterno] Asc " & _
                            ") WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] " & _
                            ") ON [PRIMARY];"
            lngRegistosAfectados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSqlCommand)

            strSqlCommand = "ALTER TABLE [dbo].MeiosMateriaisConversaoCodigos WITH CHECK ADD  CONSTRAINT [MMConversaoCodigosCodigoMaterial_FK01] FOREIGN KEY(CodigoMaterial) " & _
                            "REFERENCES [dbo].MeiosMateriais (CodigoMaterial) " & _
                            "ON UPDATE CASCADE " & _
                            "ON DELETE CASCADE;"
            lngRegistosAfectados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSqlCommand)

            strSqlCommand = "ALTER TABLE [dbo].MeiosMateriaisConversaoCodigos  WITH CHECK ADD  CONSTRAINT [MMConversaoCodigosNumeroEmpregado_FK02] FOREIGN KEY(NumeroEmpregado) " & _
                            "REFERENCES [dbo].Pessoal (NumeroEmpregado) " & _
                            "ON UPDATE CASCADE " & _
                            "ON DELETE CASCADE;"
            lngRegistosAfectados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSqlCommand)
        End If 'If TemCampo("MeiosMateriaisConversaoCodigos", "Tipo") = False Then

        ' 'Chr(9)' is compared as literal text stored in Separador, not as a tab character. When
        ' no active row exists, the fallback is the current time.
        strDataUltimaRecolha = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoRelogios.DataUltimaRecolha From sisConfiguracaoRelogios Where sisConfiguracaoRelogios.Separador='Chr(9)' And sisConfiguracaoRelogios.Activo<>0") & ""
        If strDataUltimaRecolha <> "" Then G_DataUltimaRecolha = CDate(strDataUltimaRecolha) Else G_DataUltimaRecolha = Now
        ' The buttons disabled here are re-enabled by OcultarActivarBotoes(False) in both the
        ' confirm and cancel handlers.
        OcultarActivarBotoes(True)
        pnlImportacaoDados.Visible = True
        CarregaCombosFicheiroImportacao()
    End Sub

    ''' <summary>
    ''' Imports the uploaded file into the table and file definition chosen in
    ''' cboFicheiroImportacao. The file is saved to the temp folder, passed to ImportarDadosExternos
    ''' and deleted. On Error GoTo L0 sends any runtime error to the handler at the end, which shows
    ''' the message and removes the temp file if it was already written.
    ''' </summary>
    Protected Sub lnkConfirmarImportacaoFicheiro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkConfirmarImportacaoFicheiro.Click
        On Error GoTo L0
        Dim intTabela, intFicheiro As Integer
        Dim strRaizDocumento, strPath As String
        Dim strFicheiro As String = ""
        Dim strCaminhoCompletoDocumento As String

        If FileUploadFicheiroDados.FileName <> "" Then
            '=> Grava o ficheiro anexado para o servidor Cronos
            strFicheiro = FileUploadFicheiroDados.PostedFile.FileName
            strRaizDocumento = verPath(strFicheiro)
            If strRaizDocumento <> "" Then strFicheiro = strFicheiro.Replace(strRaizDocumento & "\", "")
            strPath = System.IO.Path.GetTempPath()
            FileUploadFicheiroDados.SaveAs(strPath & strFicheiro)
            strCaminhoCompletoDocumento = strPath & strFicheiro
            '=> Separador deve passar a ser obtido atraves de tabela
            intTabela = cboFicheiroImportacao.SelectedValue.ToString.Split("-")(0)
            intFicheiro = cboFicheiroImportacao.SelectedValue.ToString.Split("-")(1)
            ' The column separator is passed as a fixed ";", whatever Separador the file
            ' definition stores.
            LordaVex.ImportarDadosExtermos.ImportarDadosExternos(strCaminhoCompletoDocumento, intEsta_Opcao, intTabela, intFicheiro, ";", False)
            '==> Apaga o ficheiro no servidor IIS, depois de gravado na base de dados
            ApagarFicheiros(strPath, strFicheiro)
        End If 'If FileUploadFicheiroDados.FileName <> "" Then

        OcultarActivarBotoes(False)
        pnlImportacaoDados.Visible = False
        ' The panel closes either way, but the grid reloads only when a file was imported.
        If strFicheiro <> "" Then CarregaGrelha()
        Exit Sub
L0:
        lblMsg.ForeColor = Drawing.Color.Red
        lblMsg.Text = "Erro: " & Err.Description
        lblMsg.Visible = True
        ' VB compares a Nothing string as equal to "", so if the error came before strPath was set
        ' the file cleanup is skipped.
        If strFicheiro <> "" AndAlso strPath <> "" AndAlso File.Exists(strPath & strFicheiro) Then ApagarFicheiros(strPath, strFicheiro)
    End Sub

    Protected Sub lnkCancelarImportacaoFicheiro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancelarImportacaoFicheiro.Click
        OcultarActivarBotoes(False)
        pnlImportacaoDados.Visible = False
    End Sub

    ''' <summary>
    ''' Defines a new import file for the chosen table (table 1 when none is chosen). The file
    ''' number is the next one within this option and table, the order defaults to 1, the
    ''' description is cut to 30 characters, and an empty separator is stored as Null. A first field
    ''' mapping, order 1 to NumeroEmpregado, is added automatically. The combos and the import grid
    ''' are then reloaded to show the new file.
    ''' </summary>
    Protected Sub btnFicheiroImportacaoNovoRegisto_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnFicheiroImportacaoNovoRegisto.Click
        Dim intFicheiro, intOrdem, intTabela As Integer
        Dim lngRegistosAfectados As Long
        Dim strSep As String = "", strSql As String

        If txtFicheiroImportacao.Text <> "" Then
            '=> Cria registo em ImportacaoTabelas
            intTabela = 1
            If cboCodigoTabelaImportacao.SelectedValue <> "" Then intTabela = cboCodigoTabelaImportacao.SelectedValue
            intFicheiro = ProximoNumero("NumeroFicheiro", "ImportacaoTabelas", 1, "Opcao=" & intEsta_Opcao & " And CodigoTabela=" & intTabela, 0, 1)
            intOrdem = Val(txtOrdemFicheiro.Text)
            If intOrdem = 0 Then intOrdem = 1
            ' Emptiness is judged on the text with "&nbsp;" removed, while the value written is
            ' the raw text box content with apostrophes doubled.
            strSep = txtSeparadorColunas.Text.Replace("&nbsp;", "")
            strSql = "Insert Into ImportacaoTabelas(Opcao, CodigoTabela, NumeroFicheiro, DescricaoFicheiro, Ordem, Separador) " & _
                     "Values(" & intEsta_Opcao & ", " & intTabela & ", " & intFicheiro & ", '" & Mid(txtFicheiroImportacao.Text, 1, 30).Replace("'", "''") & "', " & intOrdem & ", " & IIf(strSep = "", "Null", "'" & txtSeparadorColunas.Text.Replace("'", "''") & "'") & ")"
            lngRegistosAfectados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            '=> Cria registo em ImportacaoCampos (automaticamente  Ordem=1   Campo='NumeroEmpregado')
            strSql = "Insert Into ImportacaoCampos(Opcao, CodigoTabela, NumeroFicheiro, Ordem, Campo) Values(" & intEsta_Opcao & ", " & intTabela & ", " & _
                      intFicheiro & ", 1, 'NumeroEmpregado')"
            lngRegistosAfectados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)
            '=> Carrega Combos
            CarregaCombosFicheiroImportacao(cboFicheiroImportacao.SelectedValue)
            CarregaCombosCamposImportacao(intTabela)
            '=> Carrega Grelha importação
            CarregaGrelhaImportacaoTabelas("Tipo In(0,1)", intTabela, intFicheiro)
        End If 'If txtFicheiroImportacao.Text <> "" 

    End Sub

    ''' <summary>
    ''' Fills the import-file combo. Rows without a description first get their file number as
    ''' description, so none is hidden by the Not Null filter. Each item's value is "table-file",
    ''' read back by splitting on "-", and its text joins the fixed table description with the file
    ''' description. Items follow Ordem, then table code.
    ''' </summary>
    Private Sub CarregaCombosFicheiroImportacao(Optional ByVal strTabelaFicheiro As String = "")
        '=> Se DescricaoFicheiro está vazio, usa o NumeroFicheiro
        LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Update ImportacaoTabelas Set ImportacaoTabelas.DescricaoFicheiro=ImportacaoTabelas.NumeroFicheiro Where ImportacaoTabelas.DescricaoFicheiro IS Null")
        Dim strSql As String = "SELECT Str(ImportacaoTabelas.CodigoTabela) + '-' + Str(ImportacaoTabelas.NumeroFicheiro) As TabelaFicheiro, FixaImportacaoTabelas.Descricao + ' - ' + IsNull(ImportacaoTabelas.DescricaoFicheiro,'') As DescFicheiro " & _
                               "FROM ImportacaoTabelas Inner join FixaImportacaoTabelas On FixaImportacaoTabelas.Opcao=ImportacaoTabelas.Opcao And FixaImportacaoTabelas.CodigoTabela=ImportacaoTabelas.CodigoTabela " & _
                               "Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And Not ImportacaoTabelas.DescricaoFicheiro IS Null"
        cboFicheiroImportacao.DataValueField = "TabelaFicheiro" : cboFicheiroImportacao.DataTextField = "DescFicheiro"
        cboFicheiroImportacao.DataSource = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql & " Order By ImportacaoTabelas.Ordem, ImportacaoTabelas.CodigoTabela")
        cboFicheiroImportacao.DataBind()
        ' The requested value must exist among the bound items, otherwise the list control throws
        ' when SelectedValue is set.
        If strTabelaFicheiro <> "" Then cboFicheiroImportacao.SelectedValue = strTabelaFicheiro
    End Sub

End Class
