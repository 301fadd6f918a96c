Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data


Imports LordaVex
Imports LordaVex.FuncoesWeb
Imports LordaVex.Painel
Imports LordaVex.DAL.OLEDB
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB
Imports LordaVex.Dicionario

Partial Class Movimentos
    Inherits System.Web.UI.Page

#Region "Declarações de Variaveis"


#End Region

#Region "Opções Dos Filtros"
#Region "Eventos da grdDadosOpcoesFiltros"


    ''' <summary>
    ''' Header and data rows hide the same last two cells, so the header stays aligned with the
    ''' data. The last cell's text sets the check box. An error shows in lblMsg and leaves the
    ''' remaining cells of that row visible.
    ''' </summary>
    Protected Sub grdDadosOpcoesFiltros_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosOpcoesFiltros.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.Header Then     'Se for Header Row
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then     'Se for Data Row
                ' Only the exact text "True" checks the box. Any other text, including the
                ' "&nbsp;" an empty cell renders, leaves it unchecked.
                Dim ActivoPesquisa As Boolean = IIf(e.Row.Cells(e.Row.Cells.Count - 1).Text = "True", True, False)
                ' The check box is looked up in the third-from-last cell. If it is not there,
                ' Checked is read on Nothing, and the catch below reports it.
                CType(e.Row.Cells(e.Row.Cells.Count - 3).FindControl("chkFiltroActivo"), CheckBox).Checked = ActivoPesquisa

                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub


    ''' <summary>
    ''' Saves a filter's active flag as soon as its check box is clicked, then reloads the grid so
    ''' every box shows the stored state.
    ''' </summary>
    Protected Sub chkFiltroActivo_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        If permissoesTabelasAuxiliares.Alterar Then
            Dim Activo As Boolean = False
            ' sender is the check box. Its parent is the table cell and the cell's parent is the
            ' grid row, so the check box must sit directly in a template cell.
            Dim row As GridViewRow = sender.parent.parent
            ' The text of cell 3 is converted to Integer implicitly. This handler has no Try, so
            ' text that is not a number raises to the caller.
            Dim intFiltro As Integer = row.Cells(3).Text
            Activo = sender.FindControl("chkFiltroActivo").Checked

            ' Checked is stored as -1 and unchecked as 0. The update is keyed only by Filtro, so
            ' it applies to every row with that filter number.
            FastExecNonQuery("UPDATE OpcoesFiltros SET OpcoesFiltros.Web=" & IIf(Activo = True, -1, 0) & " WHERE OpcoesFiltros.Filtro =" & intFiltro)

            CarregaGrelhaOpcoesFiltros()
        Else
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
            lblMsg.Visible = True
        End If

    End Sub

#End Region

#Region "Eventos da grdDadosOpcoesFiltrosCampos"

    ''' <summary>
    ''' Binds the grid with one header row for intFiltro followed by its lines. The header row is
    ''' built only from a filter with no employee (NumeroEmpregado 0 or Null).
    ''' </summary>
    Private Sub CarregaGrelhaOpcoesFiltrosCampos(ByVal intFiltro As Integer)
        On Error GoTo ErrHandler
        Dim objLigacao As LigacaoOLEDB = New LigacaoOLEDB()
        Dim dt As DataTable = New DataTable()
        Dim dtDados As DataTable = New DataTable()
        Dim strSQL As String

        ' Called before the query runs, so anything it changes in these tables is already in place
        ' when the grid reads them.
        FuncoesWeb.actualizarOrdemFiltrosOpcoesCampos(intEsta_Opcao, intFiltro, 0, 0)

        ' The two halves of the Union must match column by column. The header fills the line-only
        ' columns with Null, '' or 0, and the lines put Null in Filtro and Descricao. So only the
        ' header row carries a Filtro value, and Tipo is 0 for the header and 1 for lines. Tipo
        ' sorts the header ahead of its lines whenever the rows tie on NumeroEmpregado2, Filtro2
        ' sorting after it.
        strSQL = "SELECT * FROM ( " _
        & "SELECT OpcoesFiltros.Filtro, " _
        & "OpcoesFiltros.Descricao, " _
        & "'' As Contador, " _
        & "Null As Parenteses1, " _
        & "Null As Campo, " _
        & "'' As Condicao, " _
        & "Null As Valor, " _
        & "Null As Parenteses2, " _
        & "'' As Conjuncao, " _
        & "0 As Tipo, " _
        & "OpcoesFiltros.Filtro As Filtro2, " _
        & "OpcoesFiltros.Opcao As Opcao2, " _
        & "Null As Campo2, " _
        & "0 As Contador2, " _
        & "OpcoesFiltros.NumeroEmpregado As NumeroEmpregado2 " _
        & "FROM OpcoesFiltros WHERE (OpcoesFiltros.NumeroEmpregado = 0 Or OpcoesFiltros.NumeroEmpregado Is Null) " _
        & "And OpcoesFiltros.Opcao = " & intEsta_Opcao & " " _
        & "And OpcoesFiltros.Filtro=" & intFiltro & " " _
        & "UNION SELECT Null As Filtro, " _
        & "Null As Descricao, " _
        & "OpcoesFiltrosLinhas.Contador, " _
        & "OpcoesFiltrosLinhas.Parenteses1, " _
        & "OpcoesFiltrosLinhas.Campo, " _
        & "OpcoesFiltrosLinhas.Condicao, " _
        & "OpcoesFiltrosLinhas.Valor, " _
        & "OpcoesFiltrosLinhas.Parenteses2, " _
        & "OpcoesFiltrosLinhas.Conjuncao, " _
        & "1 As Tipo, " _
        & "OpcoesFiltrosLinhas.Filtro As Filtro2, " _
        & "OpcoesFiltrosLinhas.Opcao As Opcao2, " _
        & "OpcoesFiltrosLinhas.Campo As Campo2, " _
        & "OpcoesFiltrosLinhas.Contador As Contador2, " _
        & "Null As NumeroEmpregado2 " _
        & "FROM OpcoesFiltrosLinhas INNER JOIN OpcoesFiltros ON OpcoesFiltrosLinhas.Filtro = OpcoesFiltros.Filtro " _
        & "WHERE OpcoesFiltrosLinhas.Opcao = " & intEsta_Opcao & " " _
        & "And OpcoesFiltrosLinhas.Filtro=" & intFiltro & ") " _
        & "AS OpcFiltros " _
        & "Order By NumeroEmpregado2 DESC , Filtro2, Tipo, Opcao2, Contador2, Campo2"

        objLigacao.DataAdapter.SelectCommand.CommandText = strSQL
        ' Fill appends the query's rows to dtDados, which is then the grid's only data source.
        objLigacao.DataAdapter.Fill(dtDados)

        grdDadosOpcoesFiltrosCampos.DataSource = dtDados
        grdDadosOpcoesFiltrosCampos.DataBind()

        ' Exit Sub keeps the normal path out of ErrHandler. On an error the grid keeps its
        ' previous binding and Err.Description is shown instead.
        Exit Sub
ErrHandler:
        lblMsg.ForeColor = Drawing.Color.Red
        lblMsg.Text = "Erro: " & Err.Description
        lblMsg.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes one filter line, using the values the grid passes by position. A Filtro value that
    ''' Val reads as 0 skips the delete silently, with no message.
    ''' </summary>
    Protected Sub grdDadosOpcoesFiltrosCampos_RowDeleting(ByVal sender As Object, ByVal e As GridViewDeleteEventArgs) Handles grdDadosOpcoesFiltrosCampos.RowDeleting
        Try
            If permissoesTabelasAuxiliares.Apagar Then
                Dim intFiltro As Integer = Val(e.Values(6))
                Dim strCampo As String = e.Values(8)
                Dim intLinha As Integer = CInt(e.Values(9))

                If intFiltro <> 0 Then
                    ' lblAccao holds the Contador of the row picked for editing, set in the
                    ' SelectedIndexChanged handler. It is cleared here.
                    lblAccao.Text = ""

                    ' The line is identified by Filtro, Campo and Contador, without Opcao. Quotes
                    ' in Campo are doubled so it stays a single SQL string literal.
                    Dim strSQL As String = "Delete From OpcoesFiltrosLinhas" _
                    & " WHERE OpcoesFiltrosLinhas.Filtro=" & intFiltro _
                    & " And OpcoesFiltrosLinhas.Campo='" & Replace(strCampo, "'", "''") & "'" _
                    & " And OpcoesFiltrosLinhas.Contador=" & intLinha

                    FastExecNonQuery(strSQL)

                    ' After the delete, txtContador is refreshed from ProximoNumero over Contador
                    ' for this filter and option.
                    txtContador.Text = FuncoesWeb.ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)

                    CarregaGrelhaOpcoesFiltrosCampos(intFiltro)
                End If
            Else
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
    ''' Loads the chosen line into the edit boxes. Cells 10, 12 and 13 are read by fixed position,
    ''' so reordering the grid's columns changes which values are used.
    ''' </summary>
    Protected Sub grdDadosOpcoesFiltrosCampos_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdDadosOpcoesFiltrosCampos.SelectedIndexChanged
        If permissoesTabelasAuxiliares.Alterar Then
            If grdDadosOpcoesFiltrosCampos.SelectedIndex > -1 Then
                ' Empty cells render as "&nbsp;", which is removed first. Val then turns blank
                ' text into 0.
                Dim intFiltro As Integer = Val(grdDadosOpcoesFiltrosCampos.SelectedRow.Cells(10).Text.Replace("&nbsp;", ""))
                ' The quotes are doubled here once, so the WHERE strings below must not double
                ' them again.
                Dim strCampo As String = Replace(grdDadosOpcoesFiltrosCampos.SelectedRow.Cells(12).Text.Replace("&nbsp;", ""), "'", "''")
                Dim intContador As Integer = Val(grdDadosOpcoesFiltrosCampos.SelectedRow.Cells(13).Text.Replace("&nbsp;", ""))

                lblAccao.Text = intContador
                txtContador.Text = intContador

                ' Each of the three reads repeats the same key of Opcao, Filtro, Campo and
                ' Contador. A missing line gives an empty box.
                txtParenteses1.Text = LordaVex.FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhas", "Parenteses1", "Opcao=" & intEsta_Opcao & " And Filtro=" & intFiltro & " And Campo='" & strCampo & "' And Contador=" & intContador, "")
                txtValorOpcoesFiltros.Text = LordaVex.FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhas", "Valor", "Opcao=" & intEsta_Opcao & " And Filtro=" & intFiltro & " And Campo='" & strCampo & "' And Contador=" & intContador, "")
                txtParenteses2.Text = LordaVex.FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhas", "Parenteses2", "Opcao=" & intEsta_Opcao & " And Filtro=" & intFiltro & " And Campo='" & strCampo & "' And Contador=" & intContador, "")
                OpcoesFiltrosCamposEdicao(False, True, 0)
            End If
        Else
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
            lblMsg.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Hides the last eight cells on header and data rows. Data rows first get their three
    ''' drop-downs set from the hidden cell texts.
    ''' </summary>
    Protected Sub grdDadosOpcoesFiltrosCampos_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosOpcoesFiltrosCampos.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.Header Then     'Se for Header Row
                e.Row.Cells(e.Row.Cells.Count - 8).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 7).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 6).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 5).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 4).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If


            ' Pager, header and empty-data rows fall through these empty branches, so only data
            ' rows go on.
            If e.Row.RowType = DataControlRowType.Pager Then     'Se for Pager
            ElseIf e.Row.RowType = DataControlRowType.Header Then     'Se for Header Row
            ElseIf e.Row.RowType = DataControlRowType.EmptyDataRow Then     'Se a origem de dados estiver vazia
            ElseIf e.Row.RowType = DataControlRowType.DataRow Then     'Se for Data Row
                Dim strConteudo As String

                ' When the eighth-from-last cell is 0 or blank, the three drop-downs are hidden
                ' rather than filled.
                If Val(e.Row.Cells(e.Row.Cells.Count - 8).Text.Replace("&nbsp;", "") & "") = 0 Then
                    'Coloca vazios os tabelas de seleção de campos pois não há

                    Dim dropOpcoesCampos As DropDownList = e.Row.Cells(2).FindControl("dropOpcoesCampos")
                    dropOpcoesCampos.Visible = False

                    Dim dropOperacao As DropDownList = e.Row.Cells(3).FindControl("DropOperacao")
                    dropOperacao.Visible = False

                    Dim dropConjuncao As DropDownList = e.Row.Cells(5).FindControl("DropConjuncao")
                    dropConjuncao.Visible = False

                Else
                    'Seleciona o que estava seleccionado na tabela 

                    strConteudo = e.Row.Cells(e.Row.Cells.Count - 5).Text.Replace("&nbsp;", "") & ""
                    ' This relies on the list's Load handler having filled its items before
                    ' RowDataBound. A value missing from the list raises, and the catch then skips
                    ' the hiding of this row's cells.
                    If strConteudo <> "" Then
                        CType(e.Row.Cells(2).FindControl("dropOpcoesCampos"), DropDownList).SelectedValue = strConteudo
                    End If

                    strConteudo = e.Row.Cells(e.Row.Cells.Count - 2).Text.Replace("&nbsp;", "") & ""
                    If strConteudo <> "" Then
                        CType(e.Row.Cells(3).FindControl("DropOperacao"), DropDownList).SelectedValue = strConteudo
                    End If

                    strConteudo = e.Row.Cells(e.Row.Cells.Count - 1).Text.Replace("&nbsp;", "") & ""
                    If strConteudo <> "" Then
                        CType(e.Row.Cells(5).FindControl("DropConjuncao"), DropDownList).SelectedValue = strConteudo
                    End If

                End If

                e.Row.Cells(e.Row.Cells.Count - 8).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 7).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 6).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 5).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 4).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False

            End If
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Fills the field list once. A non-zero item count counts as True under late binding, so a
    ''' list already filled, for example from view state, is left alone.
    ''' </summary>
    Protected Sub dropOpcoesCampos_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As DataTable = New DataTable()
        Try
            If CType(sender, DropDownList).Items.Count Then
                Exit Sub
            End If

            Dim row As GridViewRow = sender.parent.parent
            ' The language is taken from the current session employee's logUtilizadores row with
            ' the highest Contador.
            Dim strIdioma As String = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("SELECT Idioma From logUtilizadores Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado") & ")") & ""
            Dim strSQLCase As String
            ' The language is added to the column name, so with a value of EN the text comes from
            ' DescricaoEN, and from Descricao where that is null.
            strSQLCase = "Case When OpcoesCampos.Descricao" & strIdioma & " Is Null Then OpcoesCampos.Descricao Else OpcoesCampos.Descricao" & strIdioma & " End"

            Dim strSQL As String = "SELECT OpcoesCampos.Campo, " & strSQLCase & " As Descricao"
            strSQL = strSQL & " FROM OpcoesCampos"
            strSQL = strSQL & " Where OpcoesCampos.Opcao = " & intEsta_Opcao
            strSQL = strSQL & " Order By Campo"
            dt = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

            Dim i As Integer
            For i = 0 To dt.Rows.Count - 1 Step 1
                ' Every blank description becomes a blank item with value 0.
                If (dt.Rows(i)("Descricao") = "") Then
                    CType(sender, DropDownList).Items.Add(New ListItem("", CInt(0)))
                Else
                    CType(sender, DropDownList).Items.Add(New ListItem(CStr(dt.Rows(i)("Descricao")), CStr(dt.Rows(i)("Campo"))))
                End If
            Next
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub


    ''' <summary>
    ''' Renames the line's field in OpcoesFiltrosLinhas and in OpcoesFiltrosLinhasValores. Both
    ''' tables match lines by Campo, so they are renamed together.
    ''' </summary>
    Protected Sub dropOpcoesCampos_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim dt As DataTable = New DataTable()
        Dim strCampoOriginal As String = ""
        Dim strNewCampo As String = ""

        Try
            If permissoesTabelasAuxiliares.Alterar Then
                Dim intOpcao As Integer = intEsta_Opcao
                Dim row As GridViewRow = sender.parent.parent
                Dim intFiltro As Integer = Val(row.Cells(10).Text)
                Dim intLinha As Integer = Val(row.Cells(13).Text)
                ' The old field name is the raw text of cell 12. Unlike the select handler,
                ' "&nbsp;" is not removed here.
                Dim strCampoNome As String = Replace(row.Cells(12).Text, "'", "''")
                ' FindControl called from a cell searches the whole row, because the row is the
                ' naming container. So cell 0 works, although RowDataBound finds this list in cell
                ' 2.
                Dim strNewCampoNome As String = Replace(CType(row.Cells(0).FindControl("DropOpcoesCampos"), DropDownList).SelectedValue, "'", "''")

                Dim strSQL As String = "Update OpcoesFiltrosLinhas Set OpcoesFiltrosLinhas.Campo='" & strNewCampoNome & "'" _
                & " Where OpcoesFiltrosLinhas.Filtro=" & intFiltro _
                & " And OpcoesFiltrosLinhas.Opcao=" & intOpcao _
                & " And OpcoesFiltrosLinhas.Campo='" & strCampoNome & "'" _
                & " And OpcoesFiltrosLinhas.Contador=" & intLinha

                Dim rowsAffected As Long = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

                ' This update has no Opcao condition and no employee condition. It renames the
                ' saved values of every employee for this line.
                strSQL = "Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.Campo='" & strNewCampoNome & "'" _
                & " Where OpcoesFiltrosLinhasValores.Filtro=" & intFiltro _
                & " And OpcoesFiltrosLinhasValores.Campo='" & strCampoNome & "'" _
                & " And OpcoesFiltrosLinhasValores.Contador=" & intLinha
                rowsAffected = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

                CarregaGrelhaOpcoesFiltrosCampos(intFiltro)
            Else
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
                lblMsg.Visible = True
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Fills the operator list once from FixaFiltrosOperadores, ordered by Codigo. Blank
    ''' descriptions become items with value -1.
    ''' </summary>
    Protected Sub dropOperacao_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As DataTable = New DataTable()
        Dim intIndex As Integer

        Try
            If CType(sender, DropDownList).Items.Count Then
                Exit Sub
            End If

            Dim row As GridViewRow = sender.parent.parent

            Dim strSQL As String = "SELECT FixaFiltrosOperadores.Codigo, FixaFiltrosOperadores.Descricao FROM FixaFiltrosOperadores Order By Codigo"
            dt = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

            For intIndex = 0 To dt.Rows.Count - 1 Step 1
                If (dt.Rows(intIndex)("Descricao") = "") Then
                    CType(sender, DropDownList).Items.Add(New ListItem("", CInt(-1)))
                Else
                    CType(sender, DropDownList).Items.Add(New ListItem(CStr(dt.Rows(intIndex)("Descricao")), CStr(dt.Rows(intIndex)("Codigo"))))
                End If
            Next
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Stores the operator picked in the row's list as that line's Condicao.
    ''' </summary>
    Protected Sub dropOperacao_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If permissoesTabelasAuxiliares.Alterar Then
                Dim intLinha As Integer
                Dim row As GridViewRow = sender.parent.parent
                Dim intFiltro As Integer = Val(row.Cells(10).Text)
                Dim strCampoNome As String = Replace(row.Cells(12).Text, "'", "''")
                intLinha = Val(row.Cells(13).Text)

                ' The selected value is converted to Integer implicitly, so the blank item stores
                ' -1.
                Dim intNewOperador As Integer = CType(row.Cells(1).FindControl("dropOperacao"), DropDownList).SelectedValue

                Dim strSQL As String = "Update OpcoesFiltrosLinhas" _
                & " Set OpcoesFiltrosLinhas.Condicao=" & intNewOperador _
                & " Where OpcoesFiltrosLinhas.Filtro=" & intFiltro _
                & " And OpcoesFiltrosLinhas.Campo='" & strCampoNome & "'" _
                & " And OpcoesFiltrosLinhas.Contador=" & intLinha _
                & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao

                Dim rowsAffected As Long = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

                ' After the change, txtContador is refreshed from ProximoNumero, and the grid is
                ' reloaded with the new Condicao.
                txtContador.Text = FuncoesWeb.ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)
                CarregaGrelhaOpcoesFiltrosCampos(intFiltro)
            Else
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
                lblMsg.Visible = True
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Fills the conjunction list once. Blank descriptions become items with value -1.
    ''' </summary>
    Protected Sub dropConjuncao_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As DataTable = New DataTable()
        Dim intIndex As Integer

        Try
            If CType(sender, DropDownList).Items.Count Then
                Exit Sub
            End If

            Dim row As GridViewRow = sender.parent.parent

            ' The first Select gives one Null/blank row for each row of FixaFiltrosCondicoes, and
            ' Union collapses these into one. The blank choice therefore needs at least one row in
            ' that table.
            Dim strSQL As String = "Select Null As Codigo, '' As Descricao From FixaFiltrosCondicoes Union SELECT FixaFiltrosCondicoes.Codigo, FixaFiltrosCondicoes.Descricao FROM FixaFiltrosCondicoes Order By Codigo"
            dt = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

            For intIndex = 0 To dt.Rows.Count - 1 Step 1
                If (dt.Rows(intIndex)("Descricao") = "") Then
                    CType(sender, DropDownList).Items.Add(New ListItem("", CInt(-1)))
                Else
                    CType(sender, DropDownList).Items.Add(New ListItem(CStr(dt.Rows(intIndex)("Descricao")), CStr(dt.Rows(intIndex)("Codigo"))))
                End If
            Next
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub


#End Region
#End Region
End Class
