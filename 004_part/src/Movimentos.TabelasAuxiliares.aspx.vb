' Runs the page's auxiliary-table maintenance mode and the row deletion on the main movements
' grid. The auxiliary-tables button hides the main grid and toolbar, seeds FixaImportacaoTabelas
' with the selector entries for the current option, binds cboTabela, and shows either the filters
' grid or a generic code/description grid. CarregaEdicaoTabelasAuxiliares then sets which inputs,
' grids and panels are visible from cboTabela.SelectedValue. Row selection fills the edit
' textboxes, row deletion runs a DELETE and rebinds the grid, and the exit link restores the main
' view. lblMsg is the shared channel for warnings and errors, and lblAccao holds the pending
' two-click delete key of the main grid.
Imports Reporting.Publishing
Imports LordaVex.DAL.OLEDB
Imports LordaVex.FuncoesWeb
Imports LordaVex.ControlesWeb
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Profile


Partial Public Class Movimentos
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Removes one material line from an entry or exit movement, with a two-click confirmation
    ''' keyed on the material code. Example: the first click on a row with code "A1" stores "A1" in
    ''' lblAccao and asks for a second click. A second click on a row with the same code finds
    ''' lblAccao equal, clears it and deletes. Clicking a row with another code in between replaces
    ''' the stored code and restarts the confirmation.
    ''' </summary>
    Protected Sub grdDados_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDados.RowDeleting
        Try
            If e.Values(0) = Nothing Then Return 'Não permitir apagar a ultima linha em branco do grid.
            If permissoes.Apagar = True Then
                Dim datData As Date
                Dim strAccao As String
                Dim intTipoMovimento As Integer
                Dim lngNumeroMovimento As Long
                Dim lngResultadoEliminar As Long
                Dim strMsgErro As String = "", strVariavel As String

                ' The eighth row value is the material code. It is both the confirmation key and
                ' the CodigoMaterial matched by the DELETE.
                strAccao = e.Values(7)
                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then strVariavel = "'" Else strVariavel = "#"
                datData = e.Values(0)
                ' ValidaMesAberto is called with the row date as both bounds. A return of 2 stops
                ' the deletion and shows the text it left in strMsgErro.
                If ValidaMesAberto(datData, datData, strMsgErro) = 2 Then
                    lblMsg.Text = strMsgErro
                    lblMsg.Visible = True
                    Return
                End If
                ' An empty material code makes this test false, so that case skips confirmation
                ' and goes straight to the delete branch.
                If strAccao <> "" And lblAccao.Text <> strAccao Then
                    lblAccao.Text = strAccao
                    lblMsg.ForeColor = Color.Blue
                    lblMsg.Text = "Voltar a clicar para confirmar eliminação."
                    lblMsg.Visible = True
                    Return
                Else
                    lblAccao.Text = ""
                    ' Value 10 is the movement type (1 entry, 2 exit) and value 5 the movement
                    ' number. Any other type runs no DELETE, so lngResultadoEliminar keeps its
                    ' default of 0 and the grid is not reloaded.
                    intTipoMovimento = e.Values(10)
                    lngNumeroMovimento = e.Values(5)
                    If intTipoMovimento = 1 Then 'Entrada
                        ' Single quotes in the code are doubled so it stays one SQL literal; for
                        ' example O'1 becomes 'O''1'. The movement number goes in as a Long,
                        ' unquoted.
                        lngResultadoEliminar = LigacaoFastOLEDB.FastExecNonQuery("Delete From MeiosMateriaisEntradasLinhas  WHERE MeiosMateriaisEntradasLinhas.Entrada=" & lngNumeroMovimento & " AND MeiosMateriaisEntradasLinhas.CodigoMaterial='" & Replace(strAccao, "'", "''") & "'")
                    ElseIf intTipoMovimento = 2 Then  'Saida
                        lngResultadoEliminar = LigacaoFastOLEDB.FastExecNonQuery("Delete From MeiosMateriaisSaidasLinhas  WHERE MeiosMateriaisSaidasLinhas.Saida=" & lngNumeroMovimento & " AND MeiosMateriaisSaidasLinhas.CodigoMaterial='" & Replace(strAccao, "'", "''") & "'")
                    End If
                    ' The grid is reloaded only when the provider reports at least one removed
                    ' row. A delete that matched nothing leaves the page as it was.
                    If lngResultadoEliminar > 0 Then
                        CarregaGrelha()
                    End If
                End If
            Else
                lblMsg.ForeColor = Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsg.Visible = True
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub



#Region "Tabelas Auxiliares"

    ''' <summary>
    ''' Enters auxiliary-table mode through the first-entry path (refrescar False), which also
    ''' rebinds the table selector.
    ''' </summary>
    Protected Sub btnTabelasAuxiliares_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnTabelasAuxiliares.Click
        CarregaEdicaoTabelasAuxiliares(False)
    End Sub

    ''' <summary>
    ''' Leaves auxiliary-table mode: hides its panels, hides any pending message, restores the
    ''' toolbar by permissions and shows the main grid again.
    ''' </summary>
    Protected Sub lnkTabelaAuxiliarSair_Click(sender As Object, e As System.EventArgs) Handles lnkTabelaAuxiliarSair.Click
        CancelarEdicao(True)
        grdDados.Visible = True
    End Sub

    ''' <summary>
    ''' Hides the three editing panels and restores the toolbar. blnOcultarMgs lets a caller keep
    ''' lblMsg visible, for example so an error stays on screen.
    ''' </summary>
    Private Sub CancelarEdicao(ByVal blnOcultarMgs As Boolean)
        pnlEdit.Visible = False
        pnlTabelasAuxiliares.Visible = False
        pnlEditAlterarDePara.Visible = False
        OcultarActivarBotoes(False)
        If blnOcultarMgs Then lblMsg.Visible = False
    End Sub

    ''' <summary>
    ''' refrescar True reloads only the data for the table already chosen and clears the
    ''' code/description boxes. False is the first entry: it hides the main grid, rebinds the
    ''' selector (which resets the choice to OpcoesFiltros), loads the grid and hides the toolbar.
    ''' Both paths then set control visibility from the selected value. Example: "Moedas" shows
    ''' code, description and symbol; "Objectos" hides code and shows the number field.
    ''' </summary>
    Private Sub CarregaEdicaoTabelasAuxiliares(ByVal refrescar As Boolean)
        If refrescar Then
            Select Case cboTabela.SelectedValue
                Case "OpcoesFiltros"
                    CarregaGrelhaOpcoesFiltros()
                Case Else
                    ' Only the part before the first hyphen picks the loader here, so any value
                    ' starting with "MeiosMateriais-" loads the structure and type combos and the
                    ' materials grid.
                    Select Case cboTabela.SelectedValue.Split("-")(0)
                        Case "MeiosMateriais"
                            CarregaCombosEstrutura()
                            CarregaCombosCodigoTipo()
                            CarregaGrelhaMeiosMateriais()
                        Case Else
                            CarregaGrelhaTabelasAuxiliares()
                    End Select
            End Select
            ' Clearing the boxes keeps a reloaded grid from showing text left over from the
            ' previous selection.
            txtCodigoTabelaAuxiliar.Text = ""
            txtDescricaoTabelaAuxiliar.Text = ""
        Else
            grdDados.Visible = False
            CarregaCombosTabelasAuxiliares()
            If cboTabela.SelectedValue = "OpcoesFiltros" Then
                CarregaGrelhaOpcoesFiltros()
            Else
                CarregaGrelhaTabelasAuxiliares()
            End If
            OcultarActivarBotoes(True)
            pnlTabelasAuxiliares.Visible = True
        End If
        ' The new-filter button appears only for filters. The alter-filter button stays hidden
        ' until grdDadosOpcoesFiltros_SelectedIndexChanged shows it for a selected filter.
        btnTabelaAuxiliarNovoFiltro.Visible = (cboTabela.SelectedValue = "OpcoesFiltros")
        btnTabelaAuxiliarAlterarFiltro.Visible = False
        ' The code label and box are hidden for filters, MeiosMateriais and Objectos, and shown
        ' for every other table.
        RotuloCodigoTabelaAuxiliar.Visible = (cboTabela.SelectedValue <> "OpcoesFiltros" And cboTabela.SelectedValue <> "MeiosMateriais" And cboTabela.SelectedValue <> "Objectos")
        txtCodigoTabelaAuxiliar.Visible = (cboTabela.SelectedValue <> "OpcoesFiltros" And cboTabela.SelectedValue <> "MeiosMateriais" And cboTabela.SelectedValue <> "Objectos")
        RotuloDescricaoTabelaAuxiliar.Visible = (cboTabela.SelectedValue <> "MeiosMateriais")
        txtDescricaoTabelaAuxiliar.Visible = (cboTabela.SelectedValue <> "MeiosMateriais")
        RotuloNumero.Visible = (cboTabela.SelectedValue = "Objectos")
        txtNumero.Visible = (cboTabela.SelectedValue = "Objectos")
        RotuloSimbolo.Visible = (cboTabela.SelectedValue = "Moedas")
        txtSimboloTabelaAuxiliar.Visible = (cboTabela.SelectedValue = "Moedas")
        lnkTabelaAuxiliarGravar.Visible = (cboTabela.SelectedValue <> "OpcoesFiltros")
        ' The ordering controls are shown again only when a filter row is selected.
        RotuloOrdenacao.Visible = False
        cboCampo1Ordenacao.Visible = False
        cboCampo1OrdenacaoTipo.Visible = False
        ' Puts the filter-line editor into its hidden state. With blnNovoRegisto False and
        ' blnVisivel False every line input and the alter button are hidden.
        OpcoesFiltrosCamposEdicao(False, False, 0)
        If cboTabela.SelectedValue = "sisGrupos" Then
        Else
            RotuloCodigoTabelaAuxiliar.Text = "Código:"
        End If
        ' The generic grid is hidden for CentroCusto, MeiosMateriais and OpcoesFiltros. Filters
        ' use grdDadosOpcoesFiltros and materials use pnlMeiosMateriais.
        grdDadosTabelasAuxiliares.Visible = (cboTabela.SelectedValue <> "CentroCusto") And (cboTabela.SelectedValue <> "MeiosMateriais") And (cboTabela.SelectedValue <> "OpcoesFiltros")
        grdDadosOpcoesFiltros.Visible = (cboTabela.SelectedValue = "OpcoesFiltros")
        grdDadosOpcoesFiltrosCampos.Visible = False
        pnlMeiosMateriais.Visible = (cboTabela.SelectedValue = "MeiosMateriais")
        pnlMeiosMateriais.Visible = (cboTabela.SelectedValue = "MeiosMateriais")
    End Sub

    ''' <summary>
    ''' Makes sure FixaImportacaoTabelas holds the five selector rows (codes 2, 3, 4, 11 and 12) for
    ''' the current option, then binds cboTabela from it. Each INSERT runs only when LerCampoTabela
    ''' yields 0 for that option, code and table, so entering the mode again does not repeat an
    ''' existing row.
    ''' </summary>
    Private Sub CarregaCombosTabelasAuxiliares()
        Dim strSQL As String, lngLinhasInseridas As Long

        If LerCampoTabela("FixaImportacaoTabelas", "Opcao", "Opcao = " & intEsta_Opcao & " And CodigoTabela = 2 And Tabela = 'MeiosMateriais'", 0) = 0 Then
            strSQL = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                     " values( " & intEsta_Opcao & ", 2, 'MeiosMateriais', 'Meios Materiais - Rúbricas')"
            lngLinhasInseridas = LigacaoFastOLEDB.FastExecNonQuery(strSQL)
        End If

        If LerCampoTabela("FixaImportacaoTabelas", "Opcao", "Opcao = " & intEsta_Opcao & " And CodigoTabela = 3 And Tabela = 'MeiosMateriaisEstrutura'", 0) = 0 Then
            strSQL = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                     " values( " & intEsta_Opcao & ", 3, 'MeiosMateriaisEstrutura', 'Meios Materiais Estrutura')"
            lngLinhasInseridas = LigacaoFastOLEDB.FastExecNonQuery(strSQL)
        End If

        If LerCampoTabela("FixaImportacaoTabelas", "Opcao", "Opcao = " & intEsta_Opcao & " And CodigoTabela = 4 And Tabela = 'Localizacoes'", 0) = 0 Then
            strSQL = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                     " values( " & intEsta_Opcao & ", 4, 'Localizacoes', 'Contas')"
            lngLinhasInseridas = LigacaoFastOLEDB.FastExecNonQuery(strSQL)
        End If

        If LerCampoTabela("FixaImportacaoTabelas", "Opcao", "Opcao = " & intEsta_Opcao & " And CodigoTabela = 11 And Tabela = 'Moedas'", 0) = 0 Then
            strSQL = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                     " values( " & intEsta_Opcao & ", 11, 'Moedas', 'Moedas')"
            lngLinhasInseridas = LigacaoFastOLEDB.FastExecNonQuery(strSQL)
        End If

        If LerCampoTabela("FixaImportacaoTabelas", "Opcao", "Opcao = " & intEsta_Opcao & " And CodigoTabela = 12 And Tabela = 'OpcoesFiltros'", 0) = 0 Then
            strSQL = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                     " values( " & intEsta_Opcao & ", 12, 'OpcoesFiltros', 'Filtros')"
            lngLinhasInseridas = LigacaoFastOLEDB.FastExecNonQuery(strSQL)
        End If

        ' The language suffix comes from the newest logUtilizadores row of the session's employee.
        ' The trailing & "" keeps a missing result as an empty string, in which case the CASE
        ' below just reads Descricao.
        Dim strLinhaIdioma As String = LigacaoFastOLEDB.FastExecScalar("SELECT Idioma From logUtilizadores Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & Web.HttpContext.Current.Session("NumeroEmpregado") & ")") & ""
        ' Example: with Idioma "EN" the text comes from DescricaoEN, falling back to Descricao
        ' when that column is null for a row.
        Dim strCampoDescricao As String = "Case When Descricao" & strLinhaIdioma & " Is Null Then Descricao Else Descricao" & strLinhaIdioma & " End"
        ' Only four tables are offered. Moedas is seeded above but left out of this list.
        strSQL = "SELECT Tabela, " & strCampoDescricao & " As Descricao FROM FixaImportacaoTabelas Where FixaImportacaoTabelas.Opcao=" & intEsta_Opcao & " And (FixaImportacaoTabelas.Tabela = 'MeiosMateriaisEstrutura' Or FixaImportacaoTabelas.Tabela = 'MeiosMateriais' Or FixaImportacaoTabelas.Tabela = 'OpcoesFiltros' Or FixaImportacaoTabelas.Tabela = 'Localizacoes')"
        cboTabela.DataValueField = "Tabela"
        cboTabela.DataTextField = "Descricao"
        cboTabela.DataSource = LigacaoFastOLEDB.FastExecReader(strSQL & " Order By Descricao")
        cboTabela.DataBind()
        ' Opens on the filters entry, so the first-entry path in CarregaEdicaoTabelasAuxiliares
        ' always loads the filters grid.
        cboTabela.SelectedValue = "OpcoesFiltros"
    End Sub


    ''' <summary>
    ''' Picks a SELECT for the selected table and binds grdDadosTabelasAuxiliares. Moedas is matched
    ''' on the whole value; the others are matched on the part before the first hyphen. Key columns
    ''' are aliased to Codigo (except Moedas) so the grid gets a uniform first column. An unmatched
    ''' table leaves strSQL empty and the grid keeps its previous binding. Errors jump to TrataErro
    ''' and are shown in lblMsg.
    ''' </summary>
    Private Sub CarregaGrelhaTabelasAuxiliares()
        On Error GoTo TrataErro
        Dim ligacao As New LigacaoOLEDB
        Dim objDs As New DataTable
        Dim objDsDadosTabelas As New DataTable
        Dim strSQL As String = ""
        If cboTabela.SelectedValue = "Moedas" Then
            strSQL = "Select Moedas.Moeda As Moeda, Moedas.Descricao As Descrição, Moedas.Simbolo, Moedas.MoedaDefault As Activa " & _
                     "From Moedas Order By Moedas.Moeda"
        ElseIf cboTabela.SelectedValue.Split("-")(0) = "MeiosMateriaisEstrutura" Then
            strSQL = "Select MeiosMateriaisEstrutura.Codigo, MeiosMateriaisEstrutura.Descricao From MeiosMateriaisEstrutura Order By MeiosMateriaisEstrutura.CodigoPai, MeiosMateriaisEstrutura.Codigo"
        ElseIf cboTabela.SelectedValue.Split("-")(0) = "MeiosMateriaisTipos" Then
            strSQL = "Select MeiosMateriaisTipos.CodigoTipo As Codigo, MeiosMateriaisTipos.Descricao From MeiosMateriaisTipos Order By MeiosMateriaisTipos.CodigoTipo"
        ElseIf cboTabela.SelectedValue.Split("-")(0) = "UnidadesMovimentacao" Then
            strSQL = "Select UnidadesMovimentacao.Codigo, UnidadesMovimentacao.Descricao From UnidadesMovimentacao Order By UnidadesMovimentacao.Codigo"
        ElseIf cboTabela.SelectedValue.Split("-")(0) = "Localizacoes" Then
            strSQL = "Select Localizacoes.Localizacao As Codigo, Localizacoes.Descricao From Localizacoes Where Localizacoes.TipoArmazem=10 Order By Localizacoes.Localizacao"
        End If
        If strSQL <> "" Then
            ligacao.DataAdapter.SelectCommand.CommandText = strSQL
            ligacao.DataAdapter.Fill(objDsDadosTabelas)
            grdDadosTabelasAuxiliares.DataSource = objDsDadosTabelas
            grdDadosTabelasAuxiliares.DataBind()
        End If
        Exit Sub
TrataErro:
        lblMsg.ForeColor = Color.Red
        lblMsg.Text = "Erro: " & Err.Description
        lblMsg.Visible = True
    End Sub


    Protected Sub grdDadosTabelasAuxiliares_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosTabelasAuxiliares.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the clicked row from the selected table, with no two-click confirmation. The key
    ''' column follows the same mapping as the selection handler. Nothing happens unless the code is
    ''' non-empty and NomeTabelaValido accepts the table name, which is concatenated into the
    ''' DELETE. The grid is rebuilt afterwards.
    ''' </summary>
    Protected Sub grdDadosTabelasAuxiliares_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosTabelasAuxiliares.RowDeleting
        Try
            lblMsg.Visible = False
            If permissoes.Apagar = True Then
                Dim strCodigo As String = e.Values(0)
                Dim strTabela As String = cboTabela.SelectedValue
                ' Example: table Localizacoes with code "L1" gives the condition Localizacao='L1';
                ' any table other than Moedas or Localizacoes uses Codigo.
                Dim strCampoCodigo As String = IIf(strTabela = "Moedas", "Moeda", IIf(strTabela = "Localizacoes", "Localizacao", "Codigo"))
                Dim strCondicao As String = strCampoCodigo & "='" & Replace(strCodigo, "'", "''") & "'"
                If strCodigo <> "" AndAlso NomeTabelaValido(strTabela) Then
                    lblAccao.Text = ""
                    LigacaoFastOLEDB.FastExecNonQuery("Delete From " & strTabela & " WHERE " & strCondicao)
                    CarregaGrelhaTabelasAuxiliares()
                End If
            Else
                lblMsg.ForeColor = Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsg.Visible = True
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub grdDadosTabelasAuxiliares_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosTabelasAuxiliares.SelectedIndexChanged
        lblMsg.Visible = False
        ' Selection only loads the row into the edit boxes, and only when the user holds the
        ' Alterar permission.
        If permissoes.Alterar = True Then
            If grdDadosTabelasAuxiliares.SelectedIndex > -1 Then
                ' Empty grid cells render as &nbsp;, which is stripped so a blank code reads as
                ' "".
                txtCodigoTabelaAuxiliar.Text = grdDadosTabelasAuxiliares.SelectedRow.Cells(1).Text.Replace("&nbsp;", "")
                Dim strTabela As String = cboTabela.SelectedValue
                Dim strCampoCodigo As String = "Codigo"
                Dim strCondicao As String = "Codigo='" & Replace(txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"
                ' The key column depends on the table: Moeda for Moedas, Localizacao for
                ' Localizacoes, and Codigo for the rest.
                If strTabela = "Moedas" Then
                    strCampoCodigo = "Moeda"
                    strCondicao = "Moeda='" & Replace(txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"
                ElseIf strTabela = "Localizacoes" Then
                    strCampoCodigo = "Localizacao"
                    strCondicao = "Localizacao='" & Replace(txtCodigoTabelaAuxiliar.Text, "'", "''") & "'"
                End If
                ' The description is read for any valid table name except Moedas. For Moedas the
                ' description box keeps whatever text it already had.
                If strTabela <> "Moedas" AndAlso NomeTabelaValido(strTabela) Then
                    txtDescricaoTabelaAuxiliar.Text = LerCampoTabela(strTabela, "Descricao", strCondicao, "")
                End If
            End If
        Else
            lblMsg.ForeColor = Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
            lblMsg.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' True hides the toolbar and footer while auxiliary mode is open. False restores them by
    ''' permissions: insert and auxiliary-table buttons need Inserir, alter-from-to needs Alterar,
    ''' and print and footer are always shown. The OpenOffice, Excel and Word buttons are not shown
    ''' again by this branch.
    ''' </summary>
    Private Sub OcultarActivarBotoes(ByVal blnOcultar As Boolean)
        If blnOcultar Then
            lnkInserir.Visible = False
            lnkAlterardePara.Visible = False
            btnTabelasAuxiliares.Visible = False
            btnOpenOffice.Visible = False
            btnExcel.Visible = False
            btnWord.Visible = False
            btnImprimir.Visible = False
            pnlOpcoesRodape.Visible = False
        Else
            lnkInserir.Visible = permissoes.Inserir
            lnkAlterardePara.Visible = permissoes.Alterar
            btnTabelasAuxiliares.Visible = permissoes.Inserir
            btnImprimir.Visible = True
            pnlOpcoesRodape.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Accepts only an identifier: a letter or underscore followed by letters, digits or
    ''' underscores. For example "Moedas" passes, while "MeiosMateriais-X", "a b" and Nothing fail.
    ''' It is checked before a table name is placed into SQL text.
    ''' </summary>
    Private Shared Function NomeTabelaValido(ByVal strNome As String) As Boolean
        Return strNome IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(strNome, "^[A-Za-z_][A-Za-z0-9_]*$")
    End Function

    ''' <summary>
    ''' Lists the filters shared across employees (NumeroEmpregado 0 or null) for the current
    ''' option, ordered by number, with the Web column shown as Activo. Errors jump to TrataErro and
    ''' are shown in lblMsg.
    ''' </summary>
    Private Sub CarregaGrelhaOpcoesFiltros()
        On Error GoTo TrataErro
        Dim ligacao As New LigacaoOLEDB
        Dim objDs As New DataTable
        Dim objDsDadosTabelas As New DataTable
        Dim strSQL As String
        Dim strCondicaoAdicional As String = ""
        strSQL = "SELECT OpcoesFiltros.Filtro, OpcoesFiltros.Descricao, Web As Activo FROM OpcoesFiltros " & _
                 "WHERE (OpcoesFiltros.NumeroEmpregado = 0 Or OpcoesFiltros.NumeroEmpregado Is Null) And OpcoesFiltros.Opcao = " & intEsta_Opcao & strCondicaoAdicional & _
                 " Order By OpcoesFiltros.Filtro"
        ligacao.DataAdapter.SelectCommand.CommandText = strSQL
        ligacao.DataAdapter.Fill(objDsDadosTabelas)
        grdDadosOpcoesFiltros.DataSource = objDsDadosTabelas
        grdDadosOpcoesFiltros.DataBind()
        Exit Sub
TrataErro:
        lblMsg.ForeColor = Color.Red
        lblMsg.Text = "Erro: " & Err.Description
        lblMsg.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes a filter in child-first order: defaults, then lines, then the header row, so no line
    ''' or default is left pointing at a missing filter. Filter 0 is ignored. This handler checks
    ''' permissoesTabelasAuxiliares rather than permissoes.
    ''' </summary>
    Protected Sub grdDadosOpcoesFiltros_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosOpcoesFiltros.RowDeleting
        Try
            If permissoesTabelasAuxiliares.Apagar = True Then
                Dim intFiltro As Integer = e.Values(1)
                If intFiltro <> 0 Then
                    lblAccao.Text = ""
                    Dim strSQL As String = "Delete From OpcoesFiltrosDefault Where OpcoesFiltrosDefault.Filtro=" & intFiltro
                    LigacaoFastOLEDB.FastExecNonQuery(strSQL)
                    strSQL = "Delete From OpcoesFiltrosLinhas Where OpcoesFiltrosLinhas.Filtro=" & intFiltro
                    LigacaoFastOLEDB.FastExecNonQuery(strSQL)
                    strSQL = "Delete From OpcoesFiltros Where OpcoesFiltros.Filtro=" & intFiltro
                    LigacaoFastOLEDB.FastExecNonQuery(strSQL)
                    ' Resets the line editor with filter 0, so no next counter is computed for the
                    ' deleted filter.
                    OpcoesFiltrosCamposEdicao(True, False, 0)
                    CarregaGrelhaOpcoesFiltros()
                End If
            Else
                lblMsg.ForeColor = Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsg.Visible = True
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub


    '******************************************************************************************************************
    'Header das opções dos filtros
    '******************************************************************************************************************
    Protected Sub grdDadosOpcoesFiltros_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosOpcoesFiltros.SelectedIndexChanged
        ' Loads the selected filter for editing. Its number is read from the second-to-last cell,
        ' and Val turns an empty or non-numeric cell into 0; for example "&nbsp;" becomes "" and
        ' then 0. The editor is reset and its next counter computed before the ordering, field,
        ' condition and operator combos are filled. The filter's lines grid is bound last.
        Dim intFiltro As Integer
        Dim strDescricaoTabelaAuxiliar As String = ""
        If permissoesTabelasAuxiliares.Alterar = True Then
            If grdDadosOpcoesFiltros.SelectedIndex > -1 Then
                btnTabelaAuxiliarAlterarFiltro.Visible = True
                intFiltro = Val(grdDadosOpcoesFiltros.SelectedRow.Cells(grdDadosOpcoesFiltros.Columns.Count - 2).Text.Replace("&nbsp;", ""))
                txtCodigoTabelaAuxiliar.Text = intFiltro
                txtDescricaoTabelaAuxiliar.Text = LerCampoTabela("OpcoesFiltros", "Descricao", "Opcao=" & intEsta_Opcao & " And Filtro=" & intFiltro, "")
                RotuloOrdenacao.Visible = True
                cboCampo1Ordenacao.Visible = True
                cboCampo1OrdenacaoTipo.Visible = True
                OpcoesFiltrosCamposEdicao(True, True, intFiltro)
                CarregaCombosCamposOrdenacao(intFiltro)
                CarregaCombosCamposOpcoesFiltros(intEsta_Opcao)
                CarregaCombosCondicao()
                CarregaCombosOperadores()
                CarregaGrelhaOpcoesFiltrosCampos(intFiltro)
            End If
        Else
            lblMsg.ForeColor = Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
            lblMsg.Visible = True
        End If
    End Sub


    '******************************************************************************************************************
    'Dados das opções dos filtros
    '******************************************************************************************************************
    Protected Sub OpcoesFiltrosCamposEdicao(ByVal blnNovoRegisto As Boolean, ByVal blnVisivel As Boolean, ByVal intFiltro As Integer)
        ' blnNovoRegisto True prepares the add-a-line editor: every input follows blnVisivel, the
        ' value box is reset to "?", and the next Contador is computed when a filter number is
        ' given. False prepares the alter-a-line editor: field, operator, condition and the new
        ' button are hidden, and the alter button follows blnVisivel. Only the True branch changes
        ' the visibility of grdDadosOpcoesFiltrosCampos.
        If blnNovoRegisto Then
            RotuloContador.Visible = blnVisivel
            txtContador.Visible = blnVisivel
            txtParenteses1.Visible = blnVisivel
            If intFiltro <> 0 Then
                ' The counter is scoped to this filter and option, so each filter numbers its
                ' lines on its own.
                txtContador.Text = ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)
            End If
            RotulocboCamposOpcoesFiltros.Visible = blnVisivel
            cboCamposOpcoesFiltros.Visible = blnVisivel
            RotuloOperador.Visible = blnVisivel
            cboOperadores.Visible = blnVisivel
            RotuloValorOpcoesFiltros.Visible = blnVisivel
            txtValorOpcoesFiltros.Visible = blnVisivel
            txtValorOpcoesFiltros.Text = "?"
            txtParenteses2.Visible = blnVisivel
            RotuloCondicao.Visible = blnVisivel
            cboCondicao.Visible = blnVisivel
            btnNovoCampo.Visible = blnVisivel
            btnAlterarCampo.Visible = False
            grdDadosOpcoesFiltrosCampos.Visible = blnVisivel
        Else
            RotuloContador.Visible = blnVisivel
            txtContador.Visible = blnVisivel
            txtParenteses1.Visible = blnVisivel
            RotulocboCamposOpcoesFiltros.Visible = False
            cboCamposOpcoesFiltros.Visible = False
            RotuloOperador.Visible = False
            cboOperadores.Visible = False
            RotuloValorOpcoesFiltros.Visible = blnVisivel
            txtValorOpcoesFiltros.Visible = blnVisivel
            txtParenteses2.Visible = blnVisivel
            RotuloCondicao.Visible = False
            cboCondicao.Visible = False
            btnNovoCampo.Visible = False
            btnAlterarCampo.Visible = blnVisivel
        End If
    End Sub

#End Region

End Class
