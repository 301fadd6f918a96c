' Drives the auxiliary-table and saved-filter screens of the annual report page. imputFiltro reads
' the lines of a saved filter and turns each line whose Valor is "?" into a labelled prompt, using
' up to six numbered slots. The other handlers let a user browse, edit and delete auxiliary tables
' and the filter definitions themselves. Opening the editor hides pnlDados and the main buttons,
' fills cboTabela, then loads either the filters grid or the auxiliary grid according to its
' value; leaving the editor restores them. Access is gated by the permissoes and
' permissoesTabelasAuxiliares objects.
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports LordaVex

Partial Public Class RelatorioAnual
    Inherits System.Web.UI.Page

#Region "Filtro"
    ''' <summary>
    ''' Builds the run-time prompt area for saved filter Filtro. Row i of Tabela is filter line i.
    ''' Only lines whose Valor is exactly "?" get a prompt, and positions 1 to 6 map to the numbered
    ''' label and text box sets. An empty result only shows a message and turns no prompt on.
    ''' </summary>
    Public Function imputFiltro(ByVal Filtro As Integer, ByVal intEsta_Opcao As Integer) As String
        Dim sSql As String
        Dim sWhere As String
        Dim Tabela As New DataTable
        Dim CampoFiltro As String
        Dim CampoDescricao As String
        Dim CampoValor As String
        Dim i As Integer
        'ler linhas do filtro
        i = 1
        ' The SQL text comes from FuncoesWeb.CriaSqlFiltro, and its result must contain every
        ' column read below: Valor, Descricao, DescricaoOperador, ValorFiltro, Tipo, Campo,
        ' LookupSql and Contador.
        sSql = FuncoesWeb.CriaSqlFiltro(Filtro)
        Tabela = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(sSql)
        sWhere = ""
        If Tabela.Rows.Count = 0 Then
            lblMsg.Text = "O filtro não tem nenhuma linha."
            lblMsg.Visible = True
        Else
            'activar
            Call InicializarFiltro(1)
            Call InicializarFiltro(2)
            Call InicializarFiltro(3)
            Call InicializarFiltro(4)
            Call InicializarFiltro(5)
            Call InicializarFiltro(6)
            ' All six slots have gone through InicializarFiltro before any row is placed, and the
            ' loop below only ever sets controls visible. i is 1-based while Rows is 0-based,
            ' hence every Rows(i - 1); i also picks the slot.
            i = 1
            Do While i <= Tabela.Rows.Count
                ' A null Valor skips the row, just as any Valor other than "?" does.
                If Not IsDBNull(Tabela.Rows(i - 1)("Valor")) Then
                    If CStr(Tabela.Rows(i - 1)("Valor")) = "?" Then
                        If IsDBNull(Tabela.Rows(i - 1)("Descricao")) Then
                            CampoFiltro = ""
                        Else
                            CampoFiltro = CStr(Tabela.Rows(i - 1)("Descricao"))
                        End If
                        If IsDBNull(Tabela.Rows(i - 1)("DescricaoOperador")) Then
                            CampoDescricao = ""
                        Else
                            ' The operator text is passed through StrTran with "Semelhante" and an
                            ' empty string before it becomes part of the label.
                            CampoDescricao = StrTran(CStr(Tabela.Rows(i - 1)("DescricaoOperador")), "Semelhante", "", 0, 0)
                        End If
                        If IsDBNull(Tabela.Rows(i - 1)("ValorFiltro")) Then
                            CampoValor = ""
                        Else
                            CampoValor = "" & CStr(Tabela.Rows(i - 1)("ValorFiltro"))
                        End If
                        ' Each slot's label is field, operator and a colon; for example, Descricao
                        ' "Data" with operator "Maior" gives "Data Maior:".
                        If i = 1 Then
                            ' A row with Tipo 2 whose Campo does not end in ")" fills the
                            ' txtFiltroData box; any other row fills txtFiltroValor. The other box
                            ' of the pair is cleared so only one carries a value. And evaluates
                            ' both sides, so Campo is read even when Tipo is not 2.
                            If Val(Tabela.Rows(i - 1)("Tipo")) = 2 And Right(Tabela.Rows(i - 1)("Campo"), 1) <> ")" Then
                                txtFiltroData1.Visible = True
                                txtFiltroData1.Text = CampoValor
                                txtFiltroValor1.Text = ""
                            Else
                                txtFiltroValor1.Visible = True
                                txtFiltroValor1.Text = CampoValor
                                txtFiltroData1.Text = ""
                            End If
                            LabelValor1.Visible = True
                            LabelValor1.Text = CampoFiltro & " " & CampoDescricao & ":"
                            ' Focus goes to value box 1 even when slot 1 shows its txtFiltroData
                            ' box instead.
                            txtFiltroValor1.Focus()
                        ElseIf i = 2 Then
                            If Val(Tabela.Rows(i - 1)("Tipo")) = 2 And Right(Tabela.Rows(i - 1)("Campo"), 1) <> ")" Then
                                txtFiltroData2.Visible = True
                                txtFiltroData2.Text = CampoValor
                                txtFiltroValor2.Text = ""
                            Else
                                txtFiltroValor2.Visible = True
                                txtFiltroValor2.Text = CampoValor
                                txtFiltroData2.Text = ""
                            End If
                            LabelValor2.Visible = True
                            LabelValor2.Text = CampoFiltro & " " & CampoDescricao & ":"
                        ElseIf i = 3 Then
                            If Val(Tabela.Rows(i - 1)("Tipo")) = 2 And Right(Tabela.Rows(i - 1)("Campo"), 1) <> ")" Then
                                txtFiltroData3.Visible = True
                                txtFiltroData3.Text = CampoValor
                                txtFiltroValor3.Text = ""
                            Else
                                txtFiltroValor3.Visible = True
                                txtFiltroValor3.Text = CampoValor
                                txtFiltroData3.Text = ""
                            End If
                            LabelValor3.Visible = True
                            LabelValor3.Text = CampoFiltro & " " & CampoDescricao & ":"
                        ElseIf i = 4 Then
                            If Val(Tabela.Rows(i - 1)("Tipo")) = 2 And Right(Tabela.Rows(i - 1)("Campo"), 1) <> ")" Then
                                txtFiltroData4.Visible = True
                                txtFiltroData4.Text = CampoValor
                                txtFiltroValor4.Text = ""
                            Else
                                txtFiltroValor4.Visible = True
                                txtFiltroValor4.Text = CampoValor
                                txtFiltroData4.Text = ""
                            End If
                            LabelValor4.Visible = True
                            LabelValor4.Text = CampoFiltro & " " & CampoDescricao & ":"
                        ElseIf i = 5 Then
                            If Val(Tabela.Rows(i - 1)("Tipo")) = 2 And Right(Tabela.Rows(i - 1)("Campo"), 1) <> ")" Then
                                txtFiltroData5.Visible = True
                                txtFiltroData5.Text = CampoValor
                                txtFiltroValor5.Text = ""
                            Else
                                txtFiltroValor5.Visible = True
                                txtFiltroValor5.Text = CampoValor
                                txtFiltroData5.Text = ""
                            End If
                            LabelValor5.Visible = True
                            LabelValor5.Text = CampoFiltro & " " & CampoDescricao & ":"
                        ElseIf i = 6 Then
                            If Val(Tabela.Rows(i - 1)("Tipo")) = 2 And Right(Tabela.Rows(i - 1)("Campo"), 1) <> ")" Then
                                txtFiltroData6.Visible = True
                                txtFiltroData6.Text = CampoValor
                                txtFiltroValor6.Text = ""
                            Else
                                txtFiltroValor6.Visible = True
                                txtFiltroValor6.Text = CampoValor
                                txtFiltroData6.Text = ""
                            End If
                            LabelValor6.Visible = True
                            LabelValor6.Text = CampoFiltro & " " & CampoDescricao & ":"
                        End If
                        ' A "?" line with a LookupSql also gets a combo from
                        ' CarregaComboCampoPesquisa, which receives the slot number, the current
                        ' value and the line's Contador. This runs for rows past the sixth as
                        ' well, which have no prompt slot.
                        If Not IsDBNull(Tabela.Rows(i - 1)("LookupSql")) Then
                            Call CarregaComboCampoPesquisa(i, CStr(Tabela.Rows(i - 1)("LookupSql")), Filtro, CampoValor, CInt(Tabela.Rows(i - 1)("Contador")))
                        End If
                    End If
                End If
                i = i + 1
            Loop
            ' After the loop i equals Rows.Count + 1, so the choice follows the total row count,
            ' not the count of "?" rows. Up to 3 rows shows Pesquisar3, 4 rows Pesquisar4, 5 rows
            ' Pesquisar5, and 6 or more Pesquisar6.
            If i <= 4 Then
                Pesquisar3.Visible = True
            ElseIf i = 5 Then
                Pesquisar4.Visible = True
            ElseIf i = 6 Then
                Pesquisar5.Visible = True
            Else
                Pesquisar6.Visible = True
            End If
        End If
        imputFiltro = sWhere
    End Function
#End Region

    ''' <summary>
    ''' Pagina starts empty, so rptRelatorioAnual.aspx in the relatorios folder is always the page
    ''' passed to FuncoesWeb.AbrePagina.
    ''' </summary>
    Protected Sub btnImprimir_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnImprimir.Click
        Dim Pagina As String = ""
        If Pagina = "" Then Pagina = "rptRelatorioAnual.aspx"
        FuncoesWeb.AbrePagina("~/Condominios/relatorios/" & Pagina)
    End Sub

#Region "Tabelas Auxiliares"
    ''' <summary>
    ''' Opens the editor in first-load mode (refrescar False), which also rebuilds cboTabela.
    ''' </summary>
    Protected Sub btnTabelasAuxiliares_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnTabelasAuxiliares.Click
        Call CarregaEdicaoTabelasAuxiliares(False)
    End Sub
    ''' <summary>
    ''' Leaves the editor by hiding its panels and clearing the message, then shows the data panel
    ''' that opening the editor hid.
    ''' </summary>
    Protected Sub lnkTabelaAuxiliarSair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkTabelaAuxiliarSair.Click
        Call CancelarEdicao(True)
        pnlDados.Visible = True
    End Sub
    ''' <summary>
    ''' blnOcultarMgs lets a caller keep lblMsg on screen when the panels close, for example so an
    ''' error text survives.
    ''' </summary>
    Private Sub CancelarEdicao(ByVal blnOcultarMgs As Boolean)
        pnlEdit.Visible = False
        pnlTabelasAuxiliares.Visible = False
        Call OcultarActivarBotoes(False)
        If blnOcultarMgs Then lblMsg.Visible = False
    End Sub
    ''' <summary>
    ''' With refrescar True, only the grid for the current cboTabela value is reloaded and the code
    ''' and description boxes are cleared. With False, pnlDados is hidden, cboTabela is rebuilt
    ''' (which resets it to OpcoesFiltros), the matching grid is loaded, the main buttons are hidden
    ''' and the editor panel is shown. Both modes then apply the visibility rules below from
    ''' cboTabela's value and put the line editor in edit mode with its inputs hidden.
    ''' </summary>
    Private Sub CarregaEdicaoTabelasAuxiliares(ByVal refrescar As Boolean)
        If refrescar Then
            If cboTabela.SelectedValue = "OpcoesFiltros" Then
                Call CarregaGrelhaOpcoesFiltros()
            Else
                CarregaGrelhaTabelasAuxiliares()
            End If
            txtTabelaAuxiliarCodigo.Text = ""
            txtDescricaoTabelaAuxiliar.Text = ""
        Else
            pnlDados.Visible = False
            CarregaCombosTabelasAuxiliares()
            If cboTabela.SelectedValue = "OpcoesFiltros" Then
                CarregaGrelhaOpcoesFiltros()
            Else
                CarregaGrelhaTabelasAuxiliares()
            End If
            OcultarActivarBotoes(True)
            pnlTabelasAuxiliares.Visible = True
        End If
        'Filtros
        btnTabelaAuxiliarNovoFiltro.Visible = cboTabela.SelectedValue = "OpcoesFiltros"
        btnTabelaAuxiliarAlterarFiltro.Visible = False
        ' Objectos uses txtNumero instead of the code box. OpcoesFiltros shows neither, although
        ' the filter grid's selection handler still writes the filter number into the hidden code
        ' box.
        RotuloCodigoTabelaAuxiliar.Visible = cboTabela.SelectedValue <> "OpcoesFiltros" And cboTabela.SelectedValue <> "Objectos"
        txtTabelaAuxiliarCodigo.Visible = cboTabela.SelectedValue <> "OpcoesFiltros" And cboTabela.SelectedValue <> "Objectos"
        RotuloNumero.Visible = cboTabela.SelectedValue = "Objectos"
        txtNumero.Visible = cboTabela.SelectedValue = "Objectos"
        ' For filters, Gravar stays hidden and btnTabelaAuxiliarNovoFiltro is offered instead.
        lnkTabelaAuxiliarGravar.Visible = cboTabela.SelectedValue <> "OpcoesFiltros"
        RotuloOrdenacao.Visible = False : cboCampo1Ordenacao.Visible = False
        ' CentroCusto and OpcoesFiltros both hide the generic grid; only OpcoesFiltros shows the
        ' filters grid.
        grdDadosTabelasAuxiliares.Visible = cboTabela.SelectedValue <> "CentroCusto" And cboTabela.SelectedValue <> "OpcoesFiltros"
        grdDadosOpcoesFiltros.Visible = cboTabela.SelectedValue = "OpcoesFiltros"
        grdDadosOpcoesFiltrosCampos.Visible = False
        ' In edit mode with filter 0, the field, operator and condition combos and the new-line
        ' button are hidden, and ProximoNumero is not called.
        Call OpcoesFiltrosCamposEdicao(False, False, 0)

        'Tabelas auxiliares
        If cboTabela.SelectedValue = "sisGrupos" Then
        Else
            RotuloCodigoTabelaAuxiliar.Text = "Código:"
        End If
    End Sub
    ''' <summary>
    ''' Inserts the FixaImportacaoTabelas rows for Moedas (code 11) and OpcoesFiltros (code 12) for
    ''' this option when the lookup on Opcao returns 0. It then binds cboTabela to that table in the
    ''' user's language and selects OpcoesFiltros.
    ''' </summary>
    Private Sub CarregaCombosTabelasAuxiliares()
        Dim sSql As String
        Dim sSqlCommun As String
        Dim sCampoIdioma As String
        Dim intReg As Long
        If LerCampoTabela("FixaImportacaoTabelas", "Opcao", "Opcao = " & intEsta_Opcao & " And CodigoTabela = 11 And Tabela = 'Moedas'", 0) = 0 Then
            sSqlCommun = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) "
            sSqlCommun = sSqlCommun & " values( " & intEsta_Opcao
            sSqlCommun = sSqlCommun & ", 11, 'Moedas', 'Moedas')"
            intReg = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSqlCommun)
        End If
        If LerCampoTabela("FixaImportacaoTabelas", "Opcao", "Opcao = " & intEsta_Opcao & " And CodigoTabela = 12 And Tabela = 'OpcoesFiltros'", 0) = 0 Then
            sSqlCommun = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) "
            sSqlCommun = sSqlCommun & " values( " & intEsta_Opcao
            sSqlCommun = sSqlCommun & ", 12, 'OpcoesFiltros', 'Filtros')"
            intReg = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSqlCommun)
        End If
        ' The language is the Idioma of the newest logUtilizadores row (highest Contador) for the
        ' session's NumeroEmpregado; a null result becomes "" through the & "".
        sSqlCommun = CStr(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("SELECT Idioma From logUtilizadores Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado") & ")") & "")
        ' The language code is appended to the column name: Idioma "EN" reads DescricaoEN and
        ' falls back to Descricao where that column is null. An empty Idioma gives Descricao in
        ' both branches.
        sCampoIdioma = "Case When Descricao" & sSqlCommun & " Is Null Then Descricao Else Descricao" & sSqlCommun & " End"
        ' Only these four tables are offered, so the Moedas row inserted above is not listed.
        sSql = "SELECT Tabela, " & sCampoIdioma & " As Descricao FROM FixaImportacaoTabelas Where FixaImportacaoTabelas.Opcao=" & intEsta_Opcao & " And (FixaImportacaoTabelas.Tabela = 'CentroCusto' or FixaImportacaoTabelas.Tabela = 'VencimentosHora' Or FixaImportacaoTabelas.Tabela = 'Categorias' Or FixaImportacaoTabelas.Tabela = 'OpcoesFiltros')"

        cboTabela.DataValueField = "Tabela"
        cboTabela.DataTextField = "Descricao"
        ' Rows are sorted by the translated Descricao alias, so the order follows the user's
        ' language.
        cboTabela.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(sSql & " Order By Descricao")
        cboTabela.DataBind()
        ' The combo always lands on OpcoesFiltros, so a first open shows the filters grid. The
        ' code 12 insert above puts that row in the list for this option.
        cboTabela.SelectedValue = "OpcoesFiltros"
    End Sub
    ''' <summary>
    ''' Binds grdDadosTabelasAuxiliares only when cboTabela is Moedas; for any other table sSql
    ''' stays empty and the grid keeps what it had. Any error jumps to Erro_Renamed, which does
    ''' nothing, so a failure leaves the grid as it was and shows no message.
    ''' </summary>
    Private Sub CarregaGrelhaTabelasAuxiliares()

        'Definições
        On Error GoTo Erro_Renamed
        Dim objLigacao As New DAL.OLEDB.LigacaoOLEDB 'Define variável para aceder a dados
        Dim objTabela As New DataTable 'Define variável para criar uma Tabela de trabalho
        Dim objTabelaFonte As New DataTable 'Define variável para criar uma tabela com dados da tabela fonte
        Dim sSql As String

        sSql = ""
        If cboTabela.SelectedValue = "Moedas" Then sSql = "Select Moedas.Moeda As Moeda, Moedas.Descricao As Descrição, Moedas.Simbolo, Moedas.MoedaDefault As Activa From Moedas Order By Moedas.Moeda"
        If sSql <> "" Then
            objLigacao.DataAdapter.SelectCommand.CommandText = sSql
            objLigacao.DataAdapter.Fill(objTabelaFonte)

            grdDadosTabelasAuxiliares.DataSource = objTabelaFonte
            grdDadosTabelasAuxiliares.DataBind()
        End If
        '*******************************************************
        Exit Sub

Erro_Renamed:

        '*******************************************************
    End Sub
    ''' <summary>
    ''' e.Values(0), the first bound value of the deleted row, is used as the CentroCusto key.
    ''' Single quotes are doubled, so A'B becomes 'A''B'. An empty code deletes nothing, and the
    ''' table name is bracket-quoted by NomeTabela.
    ''' </summary>
    Protected Sub grdDadosTabelasAuxiliares_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosTabelasAuxiliares.RowDeleting
        Try
            lblMsg.Visible = False
            If permissoes.Apagar = True Then
                Dim strOldCodigoTabelaAuxiliar As String = CStr(e.Values(0))
                Dim strTabela As String = cboTabela.SelectedValue
                Dim strCampo As String = "CentroCusto"
                Dim sWhere As String = "CentroCusto" & "='" & Replace(strOldCodigoTabelaAuxiliar, "'", "''") & "'"
                If strOldCodigoTabelaAuxiliar <> "" Then
                    lblAccao.Text = ""
                    DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Delete From " & NomeTabela(strTabela) & " WHERE " & sWhere)
                    Call CarregaGrelhaTabelasAuxiliares()
                End If
            Else
                lblMsg.ForeColor = Drawing.Color.Blue : lblMsg.Text = "Aviso: Não tem permissão para eliminar dados." : lblMsg.Visible = True
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red : lblMsg.Text = "Erro: " & ex.Message : lblMsg.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Puts the selected row's second cell in the code box. For tables other than Moedas, it then
    ''' reads Descricao with CentroCusto as the key column.
    ''' </summary>
    Protected Sub grdDadosTabelasAuxiliares_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosTabelasAuxiliares.SelectedIndexChanged
        lblMsg.Visible = False
        If permissoes.Alterar = True Then
            If grdDadosTabelasAuxiliares.SelectedIndex > -1 Then
                ' GridView renders an empty cell as "&nbsp;", so that text is stripped to get an
                ' empty code.
                txtTabelaAuxiliarCodigo.Text = grdDadosTabelasAuxiliares.SelectedRow.Cells(1).Text.Replace("&nbsp;", "")
                Dim strTabela As String = cboTabela.SelectedValue
                Dim strCampo As String = "CentroCusto"
                Dim sWhere As String = "CentroCusto" & "='" & Replace(txtTabelaAuxiliarCodigo.Text, "'", "''") & "'"
                If strTabela = "Moedas" Then

                End If
                If strTabela <> "Moedas" Then txtDescricaoTabelaAuxiliar.Text = LerCampoTabela(NomeTabela(strTabela), "Descricao", sWhere, "") 'Le o campo "Descricao" a tabela "strTabela", em que o "sWhere"
            End If
        Else
            lblMsg.ForeColor = Drawing.Color.Blue : lblMsg.Text = "Aviso: Não tem permissão para alterar dados." : lblMsg.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Quotes a table name for SQL: "Centro]X" becomes "[Centro]]X]", so a closing bracket inside
    ''' the name cannot end the identifier.
    ''' </summary>
    Private Shared Function NomeTabela(ByVal strTabela As String) As String
        Return "[" & strTabela.Replace("]", "]]") & "]"
    End Function
    ''' <summary>
    ''' True hides lnkInserir, btnTabelasAuxiliares and btnImprimir while the editor is open. False
    ''' always shows print again, and shows the other two only when permissoes.Inserir is set.
    ''' </summary>
    Private Sub OcultarActivarBotoes(ByVal blnOcultar As Boolean)
        If blnOcultar Then
            lnkInserir.Visible = False
            btnTabelasAuxiliares.Visible = False
            btnImprimir.Visible = False
        Else
            lnkInserir.Visible = permissoes.Inserir
            btnTabelasAuxiliares.Visible = permissoes.Inserir
            btnImprimir.Visible = True
        End If
    End Sub

#End Region

#Region "OpcoesFiltros"
    ''' <summary>
    ''' Lists this option's filters not tied to an employee (NumeroEmpregado 0 or null), ordered by
    ''' filter number, with Web returned as Activo for the checkbox set in RowDataBound. sconFiltro
    ''' is appended to the WHERE but is empty here. A failure jumps to the empty Erro_Renamed and
    ''' leaves the grid unchanged.
    ''' </summary>
    Private Sub CarregaGrelhaOpcoesFiltros()
        'Definições
        On Error GoTo Erro_Renamed
        Dim objLigacao As New DAL.OLEDB.LigacaoOLEDB 'Define variável para aceder a dados
        Dim objTabela As New DataTable 'Define variável para criar uma Tabela de trabalho
        Dim objTabelaFonte As New DataTable 'Define variável para criar uma tabela com dados da tabela fonte
        Dim sSql As String

        Dim sconFiltro As String = ""
        sSql = "SELECT OpcoesFiltros.Filtro, OpcoesFiltros.Descricao, Web As Activo FROM " _
        & "OpcoesFiltros WHERE (OpcoesFiltros.NumeroEmpregado = 0 Or OpcoesFiltros.NumeroEmpregado Is Null) And " _
        & "OpcoesFiltros.Opcao = " & intEsta_Opcao & sconFiltro & " Order By OpcoesFiltros.Filtro"

        objLigacao.DataAdapter.SelectCommand.CommandText = sSql
        objLigacao.DataAdapter.Fill(objTabelaFonte)

        grdDadosOpcoesFiltros.DataSource = objTabelaFonte
        grdDadosOpcoesFiltros.DataBind()
        '*******************************************************
        Exit Sub

Erro_Renamed:

        '*******************************************************
    End Sub


    ''' <summary>
    ''' e.Values(1) is taken as the filter number, and 0 deletes nothing. Defaults and lines go
    ''' before the OpcoesFiltros row, so no child rows stay behind for a removed filter number. The
    ''' line editor is then reset and the grid reloaded.
    ''' </summary>
    Protected Sub grdDadosOpcoesFiltros_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosOpcoesFiltros.RowDeleting
        Try
            If permissoesTabelasAuxiliares.Apagar = True Then
                Dim intIndice As Integer = CInt(e.Values(1))
                If intIndice <> 0 Then
                    lblAccao.Text = ""
                    Dim sSql As String = "Delete From OpcoesFiltrosDefault Where OpcoesFiltrosDefault.Filtro=" & intIndice
                    DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSql)
                    sSql = "Delete From OpcoesFiltrosLinhas Where OpcoesFiltrosLinhas.Filtro=" & intIndice
                    DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSql)
                    sSql = "Delete From OpcoesFiltros Where OpcoesFiltros.Filtro=" & intIndice
                    DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sSql)
                    Call OpcoesFiltrosCamposEdicao(True, False, 0)
                    Call CarregaGrelhaOpcoesFiltros()
                End If
            Else
                lblMsg.ForeColor = Drawing.Color.Blue : lblMsg.Text = "Aviso: Não tem permissão para eliminar dados." : lblMsg.Visible = True
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red : lblMsg.Text = "Erro: " & ex.Message : lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' The filter number is read from the cell at Columns.Count - 2 after stripping "&amp;nbsp;";
    ''' Val turns an empty or non-numeric cell into 0. That number goes into the code box, its
    ''' description is read for this option, and the ordering combo and line editor are shown.
    ''' </summary>
    Protected Sub grdDadosOpcoesFiltros_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosOpcoesFiltros.SelectedIndexChanged
        Dim intGravado As Integer
        Dim sWhere As String = ""
        If permissoesTabelasAuxiliares.Alterar = True Then
            If grdDadosOpcoesFiltros.SelectedIndex > -1 Then
                btnTabelaAuxiliarAlterarFiltro.Visible = True
                intGravado = Val(grdDadosOpcoesFiltros.SelectedRow.Cells(grdDadosOpcoesFiltros.Columns.Count - 2).Text.Replace("&nbsp;", ""))
                txtTabelaAuxiliarCodigo.Text = intGravado
                txtDescricaoTabelaAuxiliar.Text = LerCampoTabela("OpcoesFiltros", "Descricao", "Opcao=" & intEsta_Opcao & " And Filtro=" & intGravado, "") 'Le o campo "Descricao" a tabela "strTabela", em que o "sWhere"
                'Visible
                RotuloOrdenacao.Visible = True : cboCampo1Ordenacao.Visible = True
                'Combos
                Call OpcoesFiltrosCamposEdicao(True, True, intGravado)
                ' The editor was just switched to new-line mode, which also proposed the next
                ' Contador. The combos load next, and the lines grid for intGravado loads last.
                Call CarregaCombosCamposOrdenacao()
                Call CarregaCombosCamposOpcoesFiltros(intEsta_Opcao)
                Call CarregaCombosCondicao()
                Call CarregaCombosOperadores()
                Call CarregaGrelhaOpcoesFiltrosCampos(intGravado) 'Carregar Grelha
            End If
        Else
            lblMsg.ForeColor = Drawing.Color.Blue : lblMsg.Text = "Aviso: Não tem permissão para alterar dados." : lblMsg.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' blnNovoRegisto True shows or hides, per blnVisivel, the full line-entry set and resets the
    ''' value to "?". For a nonzero filter it also proposes the next Contador from ProximoNumero
    ''' over that filter's lines in this option. False is edit mode: the field, operator and
    ''' condition combos and the new button are always hidden, the counter, parentheses and value
    ''' follow blnVisivel, and btnAlterarCampo shows instead.
    ''' </summary>
    Protected Sub OpcoesFiltrosCamposEdicao(ByVal blnNovoRegisto As Boolean, ByVal blnVisivel As Boolean, ByVal intFiltro As Integer)
        If blnNovoRegisto = True Then
            RotuloContador.Visible = blnVisivel : txtContador.Visible = blnVisivel
            txtParenteses1.Visible = blnVisivel
            If Not intFiltro = 0 Then txtContador.Text = ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)
            RotulocboCamposOpcoesFiltros.Visible = blnVisivel : cboCamposOpcoesFiltros.Visible = blnVisivel
            RotuloOperador.Visible = blnVisivel : cboOperadores.Visible = blnVisivel
            ' "?" is the value imputFiltro looks for, so a new line left at "?" becomes a prompt
            ' when the filter is run.
            RotuloValorOpcoesFiltros.Visible = blnVisivel : txtValorOpcoesFiltros.Visible = blnVisivel : txtValorOpcoesFiltros.Text = "?"
            txtParenteses2.Visible = blnVisivel
            RotuloCondicao.Visible = blnVisivel : cboCondicao.Visible = blnVisivel
            btnNovoCampo.Visible = blnVisivel
            btnAlterarCampo.Visible = False
            grdDadosOpcoesFiltrosCampos.Visible = blnVisivel
        Else
            RotuloContador.Visible = blnVisivel : txtContador.Visible = blnVisivel
            txtParenteses1.Visible = blnVisivel
            RotulocboCamposOpcoesFiltros.Visible = False : cboCamposOpcoesFiltros.Visible = False
            RotuloOperador.Visible = False : cboOperadores.Visible = False
            RotuloValorOpcoesFiltros.Visible = blnVisivel : txtValorOpcoesFiltros.Visible = blnVisivel
            txtParenteses2.Visible = blnVisivel
            RotuloCondicao.Visible = False : cboCondicao.Visible = False
            btnNovoCampo.Visible = False
            btnAlterarCampo.Visible = blnVisivel
        End If
    End Sub
    ''' <summary>
    ''' Header and data rows keep their last two cells but hide them. Data rows check the box in the
    ''' third-from-last cell when the last cell's text is exactly "True".
    ''' </summary>
    Protected Sub grdDadosOpcoesFiltros_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosOpcoesFiltros.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.Header Then
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Any other text, including "&nbsp;" from a null, leaves the box unchecked.
                Dim intBloqueado As Boolean = IIf(e.Row.Cells(e.Row.Cells.Count - 1).Text = "True", True, False)
                DirectCast(e.Row.Cells(e.Row.Cells.Count - 3).FindControl("chkFiltroActivo"), System.Web.UI.WebControls.CheckBox).Checked = intBloqueado
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red : lblMsg.Text = "Erro: " & ex.Message : lblMsg.Visible = True
        End Try
    End Sub


    ''' <summary>
    ''' The checkbox's parent is its cell, and the cell's parent is the GridViewRow. Cell 3 of that
    ''' row is read as the filter number to update.
    ''' </summary>
    Protected Sub chkFiltroActivo_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim GridRow As GridViewRow = CType(sender.parent.parent, GridViewRow)
        Dim strOldCodigoFiltro As Integer = CInt(GridRow.Cells(3).Text)
        Dim Web As Boolean = sender.FindControl("chkFiltroActivo").Checked
        ' The checked state is stored as -1 or 0, matching VB's numeric True and False. The grid
        ' is then reloaded so every checkbox shows the stored value.
        DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("UPDATE OpcoesFiltros SET OpcoesFiltros.Web=" & IIf(Web, -1, 0) & " WHERE OpcoesFiltros.Filtro =" & strOldCodigoFiltro)
        Call CarregaGrelhaOpcoesFiltros()

    End Sub



#End Region

End Class
