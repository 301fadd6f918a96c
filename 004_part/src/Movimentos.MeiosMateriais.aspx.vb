Imports System.Web.UI.WebControls
Imports LordaVex
Imports LordaVex.FuncoesWeb

Partial Public Class Movimentos
    Inherits System.Web.UI.Page


    Private m_URLProcessados As Long

    'Grelha Dados
    Protected Sub grdDadosMeiosMateriais_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosMeiosMateriais.RowDeleting
        ' Deleting needs the delete right in permissoes. Selecting and saving below check
        ' permissoesTabelasAuxiliares.Alterar instead, so the two can differ for one user.
        If permissoes.Apagar Then
            ' Value 1 of the deleted row is the material code, which keys every statement below.
            ' An empty code does nothing and shows no message.
            If e.Values(1) <> vbNullString Then

                Dim nomecampo As String
                nomecampo = e.Values(1)

                Dim retorno As Long
                Dim strSQL As String
                ' A material is deleted only when no line in MeiosMateriaisSaidasLinhas refers to
                ' its code. Single quotes are doubled, so a code like O'Neil becomes 'O''Neil'.
                strSQL = "Select MeiosMateriaisSaidasLinhas.Saida From MeiosMateriaisSaidasLinhas Where MeiosMateriaisSaidasLinhas.CodigoMaterial='" & _
                    nomecampo.Replace("'", "''") & "'"
                ' Appending "" turns a missing scalar result into an empty string, so "no
                ' referencing line" compares equal to "".
                If DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar(strSQL) & "" = "" Then
                    strSQL = "Delete From MeiosMateriais Where MeiosMateriais.CodigoMaterial='" & nomecampo.Replace("'", "''") & "'"
                    retorno = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

                    ' The grid is reloaded only when at least one row was actually removed. A
                    ' return of 0 leaves the grid as it was, with no message.
                    If retorno > 0 Then
                        CarregaGrelhaMeiosMateriais()
                    End If

                Else
                    ' Blue marks warnings and red marks caught errors; the same lblMsg is used
                    ' throughout the page.
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "Aviso: Não pode eliminar dados já associadas a movimentos."
                    lblMsg.Visible = True
                End If
            End If
        Else
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
            lblMsg.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected grid row into the edit controls, so btnAlterarMaterial_Click can then
    ''' save a changed description for that code.
    ''' </summary>
    Protected Sub grdDadosMeiosMateriais_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosMeiosMateriais.SelectedIndexChanged
        If permissoesTabelasAuxiliares.Alterar Then
            If grdDadosMeiosMateriais.SelectedIndex > -1 Then
                Dim NumeroArmazem As String
                Dim CodigoMaterial As String

                ' GridView renders empty cells as "&nbsp;", which is stripped so blank cells
                ' compare equal to "". Cell 5 holds the warehouse and cell 2 the material code.
                NumeroArmazem = grdDadosMeiosMateriais.SelectedRow.Cells(5).Text.Replace("&nbsp;", "")
                CodigoMaterial = grdDadosMeiosMateriais.SelectedRow.Cells(2).Text.Replace("&nbsp;", "")
                ' Nothing is loaded unless the row has a warehouse. The code and its details load
                ' only when a code is also present.
                If NumeroArmazem <> "" Then
                    cboEstrutura.SelectedValue = NumeroArmazem
                    If CodigoMaterial <> "" Then

                        txtCodigoMaterial.Text = CodigoMaterial

                        ' Description and type are read again from MeiosMateriais by code, rather
                        ' than taken from the grid cells.
                        txtDescricaoMaterial.Text = LerCampoTabela("MeiosMateriais", "Descricao", "CodigoMaterial='" & CodigoMaterial.Replace("'", "''") & "'", "")
                        cboCodigoTipo.SelectedValue = LerCampoTabela("MeiosMateriais", "CodigoTipo", "CodigoMaterial='" & CodigoMaterial.Replace("'", "''") & "'", 0)

                    End If

                End If
            End If

        Else
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
            lblMsg.Visible = True
        End If
    End Sub

    Protected Sub btnNovoMaterial_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNovoMaterial.Click
        Dim strSQL As String
        Dim retorno As Long

        ' Before adding a material, this makes sure TaxasIva has a row with rate 0 ('Isento'). The
        ' lookup passes -1 as its last argument, and any result other than 0 causes the insert.
        If LerCampoTabela("TaxasIva", "TaxaIva", "TaxaIva=0", -1) <> 0 Then
            strSQL = "Insert Into TaxasIva(TaxaIva, Descricao) Values(0, 'Isento')"
            retorno = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)
        End If


        Dim codigoTipo As Long
        ' All four conditions are checked with And, not AndAlso, so TryParse always runs. The type
        ' must parse as a whole number in invariant culture, e.g. "3" gives 3, while "" or "3.5"
        ' block the insert.
        If cboEstrutura.SelectedValue <> "" And txtCodigoMaterial.Text <> "" And txtDescricaoMaterial.Text <> "" And _
            Long.TryParse(cboCodigoTipo.SelectedValue, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, codigoTipo) Then

            strSQL = "Insert Into MeiosMateriais(CodigoEstrutura, CodigoMaterial, Descricao, CodigoTipo)"
            ' Text values are quoted with single quotes doubled. The numeric type is written with
            ' invariant culture, so no group separators end up in the SQL.
            strSQL = strSQL & " Values('" & cboEstrutura.SelectedValue.Replace("'", "''") & "', '" & txtCodigoMaterial.Text.Replace("'", "''") & "', '" & txtDescricaoMaterial.Text.Replace("'", "''") & "', " & codigoTipo.ToString(Globalization.CultureInfo.InvariantCulture) & ")"

            retorno = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)
            If retorno > 0 Then
                CarregaGrelhaMeiosMateriais()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills a per-row DropDownList in a grid template. The early return when items already exist
    ''' stops repeated Load events from adding the list twice.
    ''' </summary>
    Protected Sub dropCodigoTipo_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As New DataTable
        Try

            Dim controlo As DropDownList
            Dim rowPai As GridViewRow

            controlo = sender

            If controlo.Items.Count <> 0 Then Return

            rowPai = sender.parent.parent

            ' A single Null/blank row is joined by UNION to every type, and the result is ordered
            ' by code. The blank row comes from TOP 1 over the same table, so an empty
            ' MeiosMateriaisTipos gives an empty list rather than a lone blank entry.
            Dim strSQL = "Select * From ( " & _
                        "SELECT TOP 1 Null AS CodigoTipo, '' AS Descricao " & _
                        "FROM MeiosMateriaisTipos " & _
                        "UNION " & _
                        "SELECT MeiosMateriaisTipos.CodigoTipo, MeiosMateriaisTipos.Descricao " & _
                        "FROM MeiosMateriaisTipos " & _
                        ") As CodigosTipos " & _
                        "Order By CodigoTipo"

            dt = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

            Dim i As Integer

            For i = 0 To dt.Rows.Count - 1

                ' The null-code row becomes a blank item with value -1. Choosing it later makes
                ' dropCodigoTipo_SelectedIndexChanged store CodigoTipo = -1.
                If IsDBNull(dt.Rows(i)("CodigoTipo")) Then
                    controlo.Items.Add(New ListItem("", -1))
                Else
                    ' Str puts a leading space before non-negative numbers, so code 3 with
                    ' description "Ferramenta" shows as " 3-Ferramenta" with value 3.
                    controlo.Items.Add(New ListItem(Str(dt.Rows(i)("CodigoTipo")) & "-" & dt.Rows(i)("Descricao"), dt.Rows(i)("CodigoTipo")))
                End If
            Next

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    Protected Sub dropCodigoTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As New DataTable
        Try
            Dim rowPai As GridViewRow
            ' The dropdown sits in a cell inside the grid row, so parent.parent reaches the
            ' GridViewRow. Cell 2 of that row holds the material code.
            rowPai = sender.parent.parent

            Dim codigo As String
            codigo = rowPai.Cells(2).Text

            Dim teste As Integer
            ' The selected value is converted to Integer, so the blank item stores -1. The grid is
            ' not reloaded after this update.
            teste = CType(rowPai.Cells(0).FindControl("dropCodigoTipo"), DropDownList).SelectedValue

            Dim strSQL As String
            strSQL = "Update MeiosMateriais Set MeiosMateriais.CodigoTipo=" & teste & " Where MeiosMateriais.CodigoMaterial='" & _
                  codigo & "'"

            Dim retorno As Long
            retorno = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    Protected Sub btnAlterarMaterial_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAlterarMaterial.Click
        ' A warehouse must be selected, but only the description is written. Only rows with the
        ' typed material code are changed.
        If cboEstrutura.SelectedValue <> "" And txtCodigoMaterial.Text <> "" And txtDescricaoMaterial.Text <> "" Then

            Dim strSQL As String
            Dim retorno As Long

            strSQL = "Update MeiosMateriais Set MeiosMateriais.Descricao='" & txtDescricaoMaterial.Text.Replace("'", "''") & "'"
            strSQL = strSQL & " Where MeiosMateriais.CodigoMaterial='" & txtCodigoMaterial.Text.Replace("'", "''") & "'"
            retorno = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)
            If retorno > 0 Then
                CarregaGrelhaMeiosMateriais()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lazy fill as dropCodigoTipo_Load, over UnidadesMovimentacao.
    ''' </summary>
    Protected Sub dropUnidades_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As New DataTable
        Try

            Dim controlo As DropDownList
            Dim rowPai As GridViewRow

            controlo = sender

            If controlo.Items.Count <> 0 Then Return

            rowPai = sender.parent.parent

            Dim strSQL = "Select * From ( " & _
                        "SELECT TOP 1 Null AS Codigo, '' AS Descricao " & _
                        "FROM UnidadesMovimentacao " & _
                        "UNION " & _
                        "SELECT UnidadesMovimentacao.Codigo, UnidadesMovimentacao.Descricao " & _
                        "FROM UnidadesMovimentacao " & _
                        ") As Unidades " & _
                        "Order By Codigo"

            dt = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

            Dim i As Integer

            For i = 0 To dt.Rows.Count - 1

                ' The blank entry is recognised by its empty description, not by a null code, and
                ' gets value 0. Any unit whose description is empty also maps to 0.
                If dt.Rows(i)("Descricao") = "" Then
                    controlo.Items.Add(New ListItem("", 0))
                Else
                    controlo.Items.Add(New ListItem(Str(dt.Rows(i)("Codigo")) & "-" & dt.Rows(i)("Descricao"), dt.Rows(i)("Codigo")))
                End If
            Next

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    Protected Sub dropUnidades_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As New DataTable
        Try
            Dim rowPai As GridViewRow
            rowPai = sender.parent.parent

            Dim codigo As String
            codigo = rowPai.Cells(2).Text

            Dim teste As Integer
            ' The blank item stores Unidades = 0. As with the type dropdown, the grid is not
            ' reloaded afterwards.
            teste = CType(rowPai.Cells(0).FindControl("dropUnidades"), DropDownList).SelectedValue

            Dim strSQL As String
            strSQL = "Update MeiosMateriais Set MeiosMateriais.Unidades=" & teste & " Where MeiosMateriais.CodigoMaterial='" & _
                  codigo & "'"

            Dim retorno As Long
            retorno = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    'Tabelas Auxiliares


    Protected Sub lnkTabelaAuxiliarMateriaisSair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkTabelaAuxiliarMateriaisSair.Click
        ' Leaves auxiliary-table editing and shows the main grid grdDados again.
        CancelarEdicao(True)
        grdDados.Visible = True
    End Sub

    Protected Sub cboTabela_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTabela.TextChanged
        ' A new table choice reloads the auxiliary editing area for that table.
        CarregaEdicaoTabelasAuxiliares(True)
    End Sub

    Private Sub CarregaCombosArmazensContas()
        Dim retorno As Long
        Dim strSQL As String

        ' Account locations are those whose TipoArmazem is 10. TabelaAuxiliarGravar writes the
        ' same 10 when saving a Localizacoes row, so those rows appear here. The insert's result
        ' is stored but not checked.
        strSQL = "Insert Into LocalizacoesArmazensTipos(TipoArmazem, Descricao) Values(10, 'Contas Bancárias')"

        retorno = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)

        strSQL = "SELECT Localizacao, Descricao FROM Localizacoes Where Localizacoes.TipoArmazem=10"
        cboArmazensContas.DataValueField = "Localizacao"
        cboArmazensContas.DataTextField = "Descricao"
        ' The ordered query result is bound directly, with Localizacao as the value and Descricao
        ' as the text.
        cboArmazensContas.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL & " Order By Localizacoes.Localizacao")
        cboArmazensContas.DataBind()
    End Sub

    Protected Sub lnkTabelaAuxiliarGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkTabelaAuxiliarGravar.Click
        ' True makes TabelaAuxiliarGravar treat the save as a new record; for OpcoesFiltros this
        ' allocates a new filter number.
        TabelaAuxiliarGravar(True)
    End Sub

    Protected Sub cboArmazensContas_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboArmazensContas.TextChanged
        ' Each account change reloads the main grid through CarregaGrelha.
        CarregaGrelha()
    End Sub
End Class
