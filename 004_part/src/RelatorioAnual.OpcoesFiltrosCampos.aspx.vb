Imports LordaVex.Constantes_Funcoes
Imports System.Data
Imports System.Web.UI.WebControls

Partial Public Class RelatorioAnual
    Inherits System.Web.UI.Page

#Region "Grelhas"

#Region "Filtro"

    ''' <summary>
    ''' Rebuilds the filter-lines grid for one filter of the current option (intEsta_Opcao). Any
    ''' error jumps to the label at the end, which shows Err.Description in lblMsg. The edit
    ''' handlers call this after each change, so the grid always shows what was just written.
    ''' </summary>
    Private Sub CarregaGrelhaOpcoesFiltrosCampos(ByVal intFiltro As Integer)
        On Error GoTo ErroCarregagrdOpcoesFiltrosCampos

        Dim strSQL As String
        Dim objLigacao As New LordaVex.DAL.OLEDB.LigacaoOLEDB
        Dim dtDados As New DataTable
        Dim dtCampos As New DataTable

        'Actualiza a ordem, para que esteja sempre sequencial
        LordaVex.FuncoesWeb.actualizarOrdemFiltrosOpcoesCampos(intEsta_Opcao, intFiltro, 0, 0)

        ' The UNION yields one row for the filter itself (Tipo 0, line columns Null or empty) and
        ' one row per line in OpcoesFiltrosLinhas (Tipo 1). The first branch keeps only filters
        ' whose NumeroEmpregado is 0 or Null; the second branch has no such test. Where
        ' NumeroEmpregado2 ties, Tipo puts the filter row before its lines, and Contador2 then
        ' orders the lines.
        strSQL = "SELECT * " _
            & "FROM ( " _
            & "SELECT OpcoesFiltros.Filtro, OpcoesFiltros.Descricao, '' As Contador, Null As Parenteses1, Null As Campo, '' As Condicao, Null As Valor, Null As Parenteses2, '' As Conjuncao, 0 As Tipo, OpcoesFiltros.Filtro As Filtro2, OpcoesFiltros.Opcao As Opcao2, Null As Campo2, 0 As Contador2, OpcoesFiltros.NumeroEmpregado As NumeroEmpregado2 " _
            & "FROM OpcoesFiltros " _
            & "WHERE (OpcoesFiltros.NumeroEmpregado = 0 " _
            & "Or OpcoesFiltros.NumeroEmpregado Is Null) " _
            & "And OpcoesFiltros.Opcao = " & intEsta_Opcao _
            & " And OpcoesFiltros.Filtro=" & intFiltro _
            & " UNION " _
            & "SELECT Null As Filtro, Null As Descricao, OpcoesFiltrosLinhas.Contador, OpcoesFiltrosLinhas.Parenteses1, OpcoesFiltrosLinhas.Campo, OpcoesFiltrosLinhas.Condicao, OpcoesFiltrosLinhas.Valor, OpcoesFiltrosLinhas.Parenteses2, OpcoesFiltrosLinhas.Conjuncao, 1 As Tipo, OpcoesFiltrosLinhas.Filtro As Filtro2, OpcoesFiltrosLinhas.Opcao As Opcao2, OpcoesFiltrosLinhas.Campo As Campo2, OpcoesFiltrosLinhas.Contador As Contador2, Null As NumeroEmpregado2 " _
            & "FROM OpcoesFiltrosLinhas INNER JOIN OpcoesFiltros ON OpcoesFiltrosLinhas.Filtro = OpcoesFiltros.Filtro " _
            & "WHERE OpcoesFiltrosLinhas.Opcao = " & intEsta_Opcao _
            & " And OpcoesFiltrosLinhas.Filtro=" & intFiltro _
            & ") AS OpcFiltros Order By NumeroEmpregado2 DESC , Filtro2, Tipo, Opcao2, Contador2, Campo2"

        ' The statement goes into the connection's adapter and Fill loads every row into dtDados
        ' before binding, so no reader stays open while the grid renders.
        objLigacao.DataAdapter.SelectCommand.CommandText = strSQL
        objLigacao.DataAdapter.Fill(dtDados)

        grdDadosOpcoesFiltrosCampos.DataSource = dtDados
        grdDadosOpcoesFiltrosCampos.DataBind()

        ' Keeps the success path from falling through into the error block below.
        Exit Sub
ErroCarregagrdOpcoesFiltrosCampos:
        lblMsg.ForeColor = System.Drawing.Color.Red
        lblMsg.Text = "Erro: " & Err.Description
        lblMsg.Visible = True
    End Sub

    Protected Sub grdDadosOpcoesFiltrosCampos_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosOpcoesFiltrosCampos.RowDeleting
        Dim intFiltro As Integer
        Dim intContador As Integer
        Dim strCampo As String
        Dim strSQL As String

        Try
            ' Without delete permission, only a blue warning is shown and nothing is removed.
            If permissoesTabelasAuxiliares.Apagar Then

                ' The key is taken from e.Values by position: 6 for the filter, 8 for the field
                ' and 9 for the counter. The order of the bound columns must stay in step with
                ' these indexes.
                intFiltro = Val(e.Values(6))
                strCampo = e.Values(8)
                intContador = e.Values(9)

                ' A zero filter means the row gives no usable key, so the delete is skipped.
                ' lblAccao is cleared because it holds the counter of the row chosen for editing,
                ' and that row may be the one being removed.
                If intFiltro <> 0 Then
                    lblAccao.Text = ""

                    ' Rows are matched on Filtro, Campo and Contador only. Opcao is not part of
                    ' this key.
                    strSQL = "Delete From OpcoesFiltrosLinhas WHERE OpcoesFiltrosLinhas.Filtro=" & intFiltro _
                        & " And OpcoesFiltrosLinhas.Campo='" & Replace(strCampo, "'", "''") _
                        & "' And OpcoesFiltrosLinhas.Contador=" & intContador

                    LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

                    ' After the delete, the next free counter for this filter and option is
                    ' recomputed. A following insert takes that number.
                    txtContador.Text = LordaVex.FuncoesWeb.ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)

                    CarregaGrelhaOpcoesFiltrosCampos(intFiltro)
                End If
            Else
                lblMsg.ForeColor = System.Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsg.Visible = True
            End If
        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub grdDadosOpcoesFiltrosCampos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosOpcoesFiltrosCampos.SelectedIndexChanged
        Dim intFiltro As Integer
        Dim intContador As Integer
        Dim strCampo As String

        If permissoesTabelasAuxiliares.Alterar Then

            ' SelectedIndex is -1 when no row is selected; the SelectedRow reads below need a row.
            If grdDadosOpcoesFiltrosCampos.SelectedIndex > -1 Then
                ' The three keys are read from cells at fixed offsets from
                ' IndexFiltrosCamposgrdFiltro. "&nbsp;" is stripped first, because that is how the
                ' GridView renders an empty cell.
                intFiltro = Val(grdDadosOpcoesFiltrosCampos.SelectedRow.Cells(IndexFiltrosCamposgrdFiltro).Text.Replace("&nbsp;", ""))
                strCampo = grdDadosOpcoesFiltrosCampos.SelectedRow.Cells(IndexFiltrosCamposgrdFiltro + 2).Text.Replace("&nbsp;", "")
                intContador = Val(grdDadosOpcoesFiltrosCampos.SelectedRow.Cells(IndexFiltrosCamposgrdFiltro + 3).Text.Replace("&nbsp;", ""))

                ' The counter is stored twice. lblAccao keeps the row's original counter as the
                ' Where key for btnAlterarCampo. txtContador is the position the user may change.
                ' If they differ on save, the line is moved. For example, select counter 3, type
                ' 1, save: the update targets Contador 3 and the reorder is then asked to move it
                ' from 3 to 1.
                lblAccao.Text = intContador
                txtContador.Text = intContador

                ' The three editable values are each read with the same Opcao, Filtro, Campo and
                ' Contador condition, so they come from the selected line.
                txtParenteses1.Text = LordaVex.FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhas", "Parenteses1", "Opcao=" & intEsta_Opcao & " And Filtro=" & intFiltro & " And Campo='" & Replace(strCampo, "'", "''") & "' And Contador=" & intContador, "")
                txtValorOpcoesFiltros.Text = LordaVex.FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhas", "Valor", "Opcao=" & intEsta_Opcao & " And Filtro=" & intFiltro & " And Campo='" & Replace(strCampo, "'", "''") & "' And Contador=" & intContador, "")
                txtParenteses2.Text = LordaVex.FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhas", "Parenteses2", "Opcao=" & intEsta_Opcao & " And Filtro=" & intFiltro & " And Campo='" & Replace(strCampo, "'", "''") & "' And Contador=" & intContador, "")

                ' Switches the edit buttons into the state for changing an existing line, with
                ' filter 0.
                OpcoesFiltrosCamposEdicao(False, True, 0)
            End If
        Else
            lblMsg.ForeColor = System.Drawing.Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
            lblMsg.Visible = True
        End If
    End Sub

    Protected Sub grdDadosOpcoesFiltrosCampos_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosOpcoesFiltrosCampos.RowDataBound
        Dim strAux As String

        Try
            ' The header hides the same eight trailing cells as the data rows below, so the header
            ' stays aligned with the visible columns.
            If e.Row.RowType = DataControlRowType.Header Then
                e.Row.Cells(e.Row.Cells.Count - 8).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 7).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 6).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 5).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 4).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then

                ' Val of an empty cell is 0, so an empty cell counts the same as a zero. Such rows
                ' get all three dropdowns hidden instead of preselected.
                If Val(e.Row.Cells(e.Row.Cells.Count - 8).Text.Replace("&nbsp;", "") & "") = 0 Then

                    CType(e.Row.Cells(2).FindControl("dropOpcoesCampos"), DropDownList).Visible = False
                    CType(e.Row.Cells(3).FindControl("DropOperacao"), DropDownList).Visible = False
                    CType(e.Row.Cells(5).FindControl("DropConjuncao"), DropDownList).Visible = False

                Else
                    ' Each dropdown is preselected from a trailing hidden cell, but only when that
                    ' cell is not empty. Setting SelectedValue to a value the list lacks raises an
                    ' error, and the Catch below reports it.
                    strAux = e.Row.Cells(e.Row.Cells.Count - 5).Text.Replace("&nbsp;", "") & ""
                    If strAux <> "" Then
                        CType(e.Row.Cells(2).FindControl("dropOpcoesCampos"), DropDownList).SelectedValue = strAux
                    End If

                    strAux = e.Row.Cells(e.Row.Cells.Count - 2).Text.Replace("&nbsp;", "") & ""
                    If strAux <> "" Then
                        CType(e.Row.Cells(3).FindControl("DropOperacao"), DropDownList).SelectedValue = strAux
                    End If

                    strAux = e.Row.Cells(e.Row.Cells.Count - 1).Text.Replace("&nbsp;", "") & ""
                    If strAux <> "" Then
                        CType(e.Row.Cells(5).FindControl("DropConjuncao"), DropDownList).SelectedValue = strAux
                    End If
                End If

                ' The eight trailing cells carry the row's key and codes. They stay in the row for
                ' the handlers to read, but are hidden from view.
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
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Fills the field dropdown of one grid row with the fields of the current option.
    ''' </summary>
    Protected Sub dropOpcoesCampos_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intCont As Integer
        Dim dtDadosCampos As New DataTable
        Dim objLinha As GridViewRow
        Dim strSQL As String
        Dim strCampoDescricao As String
        Dim strIdioma As String

        Try

            ' Load runs again for the same control on later requests. Filling only an empty list
            ' keeps items from being added twice and keeps the selection RowDataBound made.
            If CType(sender, DropDownList).Items.Count = 0 Then

                objLinha = sender.parent.parent

                ' The language comes from the latest logUtilizadores entry for the session's
                ' employee. Its Idioma value is appended to the Descricao column name.
                strIdioma = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("" _
                    & "SELECT Idioma From logUtilizadores " _
                    & "Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado") & ")") & ""

                ' The Case falls back to the plain column. For example, an Idioma of X reads
                ' DescricaoX, or Descricao where DescricaoX is Null.
                strCampoDescricao = "Case When OpcoesCampos.Descricao" & strIdioma _
                    & " Is Null Then OpcoesCampos.Descricao Else OpcoesCampos.Descricao" & strIdioma & " End"

                strSQL = "SELECT OpcoesCampos.Campo, " & strCampoDescricao & " As Descricao"
                strSQL = strSQL & " FROM OpcoesCampos"
                ' Unlike the filter-field combo, this list has no leading blank row and does not
                ' exclude fields ending in Notas.
                strSQL = strSQL & " Where OpcoesCampos.Opcao = " & intEsta_Opcao
                strSQL = strSQL & " Order By Campo"

                dtDadosCampos = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

                For intCont = 0 To dtDadosCampos.Rows.Count - 1
                    ' Entries with an empty description are added with text "" and value 0, not
                    ' with their field name.
                    If dtDadosCampos.Rows(intCont).Item("Descricao") = "" Then
                        CType(sender, DropDownList).Items.Add(New ListItem("", 0))
                    Else
                        CType(sender, DropDownList).Items.Add(New ListItem(dtDadosCampos.Rows(intCont).Item("Descricao"), dtDadosCampos.Rows(intCont).Item("Campo")))
                    End If
                Next

            End If
        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub dropOpcoesCampos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strSQL As String

        Dim intFiltro As Integer
        Dim intContador As Integer
        Dim strCampo As String
        Dim strAux As String
        Dim objLinha As GridViewRow
        Dim intOpcao As Integer
        Dim lngResultado As Long

        Dim strParenteses1 As String = ""
        Dim strParenteses2 As String = ""

        Dim dtDados As New DataTable

        Try
            ' Returns before anything is read from the row when the user may not change data.
            If Not permissoesTabelasAuxiliares.Alterar Then
                lblMsg.ForeColor = System.Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
                lblMsg.Visible = True
                Exit Sub
            End If

            intOpcao = intEsta_Opcao

            ' The dropdown sits in a cell, and the cell sits in the GridViewRow, so two Parent
            ' steps reach the row that holds the hidden key cells.
            objLinha = sender.parent.parent
            intFiltro = Val(objLinha.Cells(IndexFiltrosCamposgrdFiltro).Text)
            intContador = Val(objLinha.Cells(13).Text)
            ' The old field name must be read from the row before any update, because it is part
            ' of the Where clause. The new name comes from the dropdown.
            strCampo = objLinha.Cells(12).Text
            strAux = CType(objLinha.Cells(0).FindControl("DropOpcoesCampos"), DropDownList).SelectedValue


            ' The rename is written to OpcoesFiltrosLinhas and then to OpcoesFiltrosLinhasValores
            ' with the same filter, old field and counter, so both tables keep the same Campo for
            ' the line. The second update has no Opcao condition.
            strSQL = "Update OpcoesFiltrosLinhas Set OpcoesFiltrosLinhas.Campo='" & Replace(strAux, "'", "''") _
                & "' Where OpcoesFiltrosLinhas.Filtro=" & intFiltro _
                & " And OpcoesFiltrosLinhas.Opcao=" & intOpcao _
                & " And OpcoesFiltrosLinhas.Campo='" & Replace(strCampo, "'", "''") _
                & "' And OpcoesFiltrosLinhas.Contador=" & intContador

            lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

            strSQL = "Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.Campo='" & Replace(strAux, "'", "''") _
                & "' Where OpcoesFiltrosLinhasValores.Filtro=" & intFiltro _
                & " And OpcoesFiltrosLinhasValores.Campo='" & Replace(strCampo, "'", "''") _
                & "' And OpcoesFiltrosLinhasValores.Contador=" & intContador

            lngResultado = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

            ' Rebinding after both updates makes the hidden cells carry the new field name, which
            ' the next change on this row uses as its key.
            CarregaGrelhaOpcoesFiltrosCampos(intFiltro)

        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub dropOperacao_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intCont As Integer
        Dim dtDados As New DataTable
        Dim objLinha As GridViewRow
        Dim strSQL As String

        Try
            If CType(sender, DropDownList).Items.Count = 0 Then
                objLinha = sender.parent.parent

                ' This list has no blank row. Operator codes come straight from
                ' FixaFiltrosOperadores, the same table that feeds cboOperadores.
                strSQL = "SELECT FixaFiltrosOperadores.Codigo, FixaFiltrosOperadores.Descricao" _
                & " FROM FixaFiltrosOperadores" _
                & " Order By Codigo"

                dtDados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

                For intCont = 0 To dtDados.Rows.Count - 1
                    If dtDados.Rows(intCont).Item("Descricao") = "" Then
                        ' An operator with an empty description gets value -1.
                        CType(sender, DropDownList).Items.Add(New ListItem("", -1))
                    Else
                        CType(sender, DropDownList).Items.Add(New ListItem(dtDados.Rows(intCont).Item("Descricao"), dtDados.Rows(intCont).Item("Codigo")))
                    End If
                Next

            End If
        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub dropOperacao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objLinha As GridViewRow

        Dim strSQL As String
        Dim intFiltro As Integer
        Dim intContador As Integer
        Dim intOperacao As Integer
        Dim strCampo As String

        Try

            If permissoesTabelasAuxiliares.Alterar Then
                objLinha = sender.parent.parent

                intFiltro = Val(objLinha.Cells(IndexFiltrosCamposgrdFiltro).Text)
                strCampo = objLinha.Cells(12).Text
                intContador = Val(objLinha.Cells(13).Text)
                ' The operator code is stored in the Condicao column. btnNovoCampo also writes
                ' cboOperadores into Condicao. CType fails if SelectedValue is not numeric, and
                ' the Catch reports that.
                intOperacao = CType(objLinha.Cells(1).FindControl("dropOperacao"), DropDownList).SelectedValue

                strSQL = "Update OpcoesFiltrosLinhas Set OpcoesFiltrosLinhas.Condicao=" & intOperacao _
                    & " Where OpcoesFiltrosLinhas.Filtro=" & intFiltro _
                    & " And OpcoesFiltrosLinhas.Campo='" & Replace(strCampo, "'", "''") _
                    & "' And OpcoesFiltrosLinhas.Contador=" & intContador _
                    & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao

                LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

                ' Recomputes the next free counter for this filter and option, so a following
                ' insert appends at the end.
                txtContador.Text = LordaVex.FuncoesWeb.ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)
                CarregaGrelhaOpcoesFiltrosCampos(intFiltro)

            Else
                lblMsg.ForeColor = System.Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
                lblMsg.Visible = True
                Exit Sub
            End If
        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub dropConjuncao_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intCont As Integer
        Dim dtDados As New DataTable
        Dim objLinha As GridViewRow
        Dim strSQL As String

        Try
            If CType(sender, DropDownList).Items.Count = 0 Then
                objLinha = sender.parent.parent

                ' UNION drops duplicate rows, so the Null/'' pair selected once per
                ' FixaFiltrosCondicoes row collapses into a single blank entry.
                strSQL = "Select Null As Codigo, '' As Descricao From FixaFiltrosCondicoes" _
                & " Union" _
                & " SELECT FixaFiltrosCondicoes.Codigo, FixaFiltrosCondicoes.Descricao" _
                & " FROM FixaFiltrosCondicoes" _
                & " Order By Codigo"

                dtDados = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

                For intCont = 0 To dtDados.Rows.Count - 1
                    If dtDados.Rows(intCont).Item("Descricao") = "" Then
                        ' The blank entry gets value -1. The conjunction handler writes Null only
                        ' for an empty value and otherwise writes Val of the value.
                        CType(sender, DropDownList).Items.Add(New ListItem("", -1))
                    Else
                        CType(sender, DropDownList).Items.Add(New ListItem(dtDados.Rows(intCont).Item("Descricao"), dtDados.Rows(intCont).Item("Codigo")))
                    End If
                Next
            End If
        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

#End Region

#End Region

End Class
