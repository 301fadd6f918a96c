' Handles the page's import-setup grids and the grids that map external codes to materials and
' employees. Picking a row in the import-tables grid fills the edit panel from that row's cells,
' with extra values read from ImportacaoTabelas and ImportacaoCampos. Deletes and combo changes
' then reload the grid for the same table and file. In the conversion grid, each row's dropdowns
' fill themselves on Load only while empty, and a change is written straight to
' MeiosMateriaisConversaoCodigos, keyed by type and external code. Queries are scoped by
' intEsta_Opcao, and all messages go through lblMsg.
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports LordaVex
Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB

Partial Public Class Movimentos
    Inherits System.Web.UI.Page


    Protected Sub grdDadosImportacaoTabelas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosImportacaoTabelas.SelectedIndexChanged
        If grdDadosImportacaoTabelas.SelectedIndex > -1 Then
            ' The two panel conditions are exact opposites, so once a row is selected one panel is
            ' shown and the other hidden. The main-table panel needs the first row selected in a
            ' grid of at least two rows. With a single row at index 0, the sub panel opens
            ' instead.
            pnlConfigurarTabelaImportacao.Visible = (grdDadosImportacaoTabelas.SelectedIndex = 0) And (grdDadosImportacaoTabelas.Rows.Count >= 2)
            pnlConfigurarTabelaImportacaoSub.Visible = (grdDadosImportacaoTabelas.SelectedIndex >= 1) Or (grdDadosImportacaoTabelas.Rows.Count <= 1)

            Dim strSql As String
            Dim strCampoSeleccionado As String
            Dim strValorFixo As String
            ' Empty grid cells render as "&nbsp;". Once that is stripped, Val gives 0 for a blank
            ' cell.
            Dim intCodigoTabela As Integer = Val(grdDadosImportacaoTabelas.SelectedRow.Cells(8).Text.Replace("&nbsp;", ""))
            Dim intFicheiro As Integer = Val(grdDadosImportacaoTabelas.SelectedRow.Cells(9).Text.Replace("&nbsp;", ""))
            ' The field combo is filled before the field selection below, so the value assigned to
            ' it can be found among its items.
            CarregaCombosCamposImportacao(intCodigoTabela)

            txtSeparadorColunas.Text = grdDadosImportacaoTabelas.SelectedRow.Cells(2).Text.Replace("&nbsp;", "")
            txtOrdenacaoCampo.Text = grdDadosImportacaoTabelas.SelectedRow.Cells(4).Text.Replace("&nbsp;", "")

            ' A blank separator cell falls back to the Separador stored for the same option, table
            ' and file.
            If txtSeparadorColunas.Text = "" Then txtSeparadorColunas.Text = LerCampoTabela("ImportacaoTabelas", "Separador", "Opcao=" & intEsta_Opcao & " And CodigoTabela=" & intCodigoTabela & " And NumeroFicheiro=" & intFicheiro, "")

            ' The raw cell text is kept for the fixed-value query below. The combo is only set
            ' when the cell is not blank, so a blank cell leaves the combo's current selection
            ' alone.
            strCampoSeleccionado = grdDadosImportacaoTabelas.SelectedRow.Cells(10).Text
            If grdDadosImportacaoTabelas.SelectedRow.Cells(10).Text.Replace("&nbsp;", "") <> "" Then
                cboCodigoCampoImportacao.SelectedValue = strCampoSeleccionado
            End If

            txtColunaNumero.Text = grdDadosImportacaoTabelas.SelectedRow.Cells(6).Text.Replace("&nbsp;", "")

            ' The fixed value is keyed by option, table, file and field name. Single quotes in the
            ' field name are doubled so they stay inside the SQL literal.
            strSql = "Select ImportacaoCampos.Valor From ImportacaoCampos Where ImportacaoCampos.Opcao=" & intEsta_Opcao & " And ImportacaoCampos.CodigoTabela=" & intCodigoTabela & " And ImportacaoCampos.NumeroFicheiro=" & intFicheiro & " And ImportacaoCampos.Campo='" & Replace(strCampoSeleccionado, "'", "''") & "'"
            ' Appending "" turns a missing result into an empty string, so the textbox is cleared
            ' when there is no ImportacaoCampos row.
            strValorFixo = LigacaoFastOLEDB.FastExecScalar(strSql) & ""

            txtValorFixo.Text = strValorFixo
        End If
    End Sub

    ''' <summary>
    ''' Removes either a table row or a field row, depending on the type held in e.Values(10).
    ''' Afterwards the file combo and the grid are reloaded for the same table and file.
    ''' </summary>
    Protected Sub grdDadosImportacaoTabelas_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosImportacaoTabelas.RowDeleting
        If permissoes.Apagar Then
            Dim iResultado As Long
            Dim intCodigoTabela As Integer = e.Values(7)
            Dim intFicheiro As Integer = e.Values(8)
            ' Type 0 is a table row, and it may only be deleted when no field rows exist for the
            ' same option, table and file. The scalar returns the first field name found, or
            ' nothing if there are none.
            If e.Values(10) = 0 Then
                Dim strSql As String = "Select ImportacaoCampos.Campo From ImportacaoCampos Where ImportacaoCampos.Opcao=" & intEsta_Opcao & " And ImportacaoCampos.CodigoTabela=" & intCodigoTabela & " And ImportacaoCampos.NumeroFicheiro=" & intFicheiro
                Dim strCampo As String = LigacaoFastOLEDB.FastExecScalar(strSql) & ""
                If strCampo = "" Then
                    strSql = "Delete From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & intCodigoTabela & " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiro
                    iResultado = LigacaoFastOLEDB.FastExecNonQuery(strSql)
                Else
                    lblMsg.ForeColor = Color.Blue
                    lblMsg.Text = "Aviso: Eliminar primeiro os campos associados."
                    lblMsg.Visible = True
                End If
            ElseIf e.Values(10) = 1 Then
                ' Type 1 is a field row, deleted by its field name from e.Values(9) inside the
                ' same table and file.
                Dim strSql As String = "Delete From ImportacaoCampos Where ImportacaoCampos.Opcao=" & intEsta_Opcao & " And ImportacaoCampos.CodigoTabela=" & intCodigoTabela & " And ImportacaoCampos.NumeroFicheiro=" & intFicheiro & " And ImportacaoCampos.Campo='" & Replace(CStr(e.Values(9)), "'", "''") & "'"
                iResultado = LigacaoFastOLEDB.FastExecNonQuery(strSql)
            End If
            ' Reloading the grid with the same table and file keeps the user on the table they
            ' were editing, with types 0 and 1 listed.
            CarregaCombosFicheiroImportacao("")
            CarregaGrelhaImportacaoTabelas("Tipo In(0,1)", intCodigoTabela, intFicheiro)
        Else
            lblMsg.ForeColor = Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
            lblMsg.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Closes the table panel and hides both grids. The file combo is reloaded with its current
    ''' value still selected.
    ''' </summary>
    Protected Sub lnkTabelaImportacaoCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkTabelaImportacaoCancelar.Click
        pnlConfigurarTabelaImportacao.Visible = False
        grdDadosImportacaoTabelas.Visible = False
        grdDadosImportacaoMeiosMateriaisConfiguracao.Visible = False
        CarregaCombosFicheiroImportacao(cboFicheiroImportacao.SelectedValue)
    End Sub

    ''' <summary>
    ''' Same as the table cancel, but for the sub panel.
    ''' </summary>
    Protected Sub lnkTabelaImportacaoSubCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkTabelaImportacaoSubCancelar.Click
        pnlConfigurarTabelaImportacaoSub.Visible = False
        grdDadosImportacaoTabelas.Visible = False
        grdDadosImportacaoMeiosMateriaisConfiguracao.Visible = False
        CarregaCombosFicheiroImportacao(cboFicheiroImportacao.SelectedValue)
    End Sub

    ''' <summary>
    ''' Only acts while one of the panels is open. In that case it always switches to the main-table
    ''' panel for the newly chosen file.
    ''' </summary>
    Protected Sub cboFicheiroImportacao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFicheiroImportacao.SelectedIndexChanged
        Dim intCodigoTabela As Integer
        Dim intFicheiro As Integer

        lblMsg.Text = ""
        If pnlConfigurarTabelaImportacao.Visible Or pnlConfigurarTabelaImportacaoSub.Visible Then
            pnlConfigurarTabelaImportacao.Visible = True
            pnlConfigurarTabelaImportacaoSub.Visible = False
            ' The combo value must have the form "table-file". For example, "12-3" gives table 12
            ' and file 3.
            intCodigoTabela = cboFicheiroImportacao.SelectedValue.ToString().Split("-")(0)
            intFicheiro = cboFicheiroImportacao.SelectedValue.ToString().Split("-")(1)
            ' Description, table code, separator and order come from four separate scalar queries
            ' on the same key. Each query appends "" so a missing row yields blanks.
            txtFicheiroImportacao.Text = LigacaoFastOLEDB.FastExecScalar("Select ImportacaoTabelas.DescricaoFicheiro From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & intCodigoTabela & " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiro) & ""
            cboCodigoTabelaImportacao.SelectedValue = LigacaoFastOLEDB.FastExecScalar("Select ImportacaoTabelas.CodigoTabela From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & intCodigoTabela & " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiro) & ""
            txtSeparadorColunas.Text = LigacaoFastOLEDB.FastExecScalar("Select ImportacaoTabelas.Separador From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & intCodigoTabela & " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiro) & ""
            txtOrdemFicheiro.Text = LigacaoFastOLEDB.FastExecScalar("Select ImportacaoTabelas.Ordem From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & intCodigoTabela & " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiro) & ""
            ' Actualiza grelha
            CarregaGrelhaImportacaoTabelas("Tipo In(0,1)", intCodigoTabela, intFicheiro)
            ' The field combo is loaded after the grid, for the table just chosen.
            CarregaCombosCamposImportacao(intCodigoTabela)
        End If
    End Sub

    ' Materiais
    Protected Sub DropImportacaoMeiosMateriaisTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Load runs on every request, so the Items.Count check means the list is built only while the
    ''' dropdown is empty.
    ''' </summary>
    Protected Sub DropCodigoMaterial_Load(ByVal sender As Object, ByVal e As EventArgs)
        Dim dt As New DataTable
        Dim objGridViewRow As GridViewRow
        Dim strValor As String
        Dim i As Integer
        Dim strSql As String
        Try
            If CType(sender, System.Web.UI.WebControls.DropDownList).Items.Count = 0 Then

                ' The dropdown sits in a cell inside the grid row, so two parent steps reach the
                ' GridViewRow.
                objGridViewRow = CType(sender.parent.parent, System.Web.UI.WebControls.GridViewRow)
                ' Cell 5 holds the material code currently mapped for this row, or blank.
                strValor = objGridViewRow.Cells(5).Text.Replace("&nbsp;", "")

                ' The UNION puts one blank entry ahead of the real materials. Materials of type 9
                ' are left out.
                strSql = "SELECT Top 1 Null As CodigoMaterial, " & "'' As Descricao" & " FROM MeiosMateriais"
                strSql += " Union "
                strSql += "SELECT MeiosMateriais.CodigoMaterial, MeiosMateriais.Descricao FROM MeiosMateriais Where MeiosMateriais.CodigoTipo <> 9 Order By CodigoMaterial"
                dt = LigacaoFastOLEDB.FastExecReader(strSql)

                For i = 0 To dt.Rows.Count - 1
                    ' The blank entry becomes an item with value "0" and no text.
                    If dt.Rows(i)("Descricao") = "" Then
                        CType(sender, System.Web.UI.WebControls.DropDownList).Items.Add(New ListItem("", CStr(0)))
                    Else
                        ' Item text is the code, a hyphen and at most 40 characters of the
                        ' description. The item value is the bare code.
                        CType(sender, System.Web.UI.WebControls.DropDownList).Items.Add(New ListItem(dt.Rows(i)("CodigoMaterial") & "-" & (Left(dt.Rows(i)("Descricao"), 40)), CStr(dt.Rows(i)("CodigoMaterial"))))

                        ' When the row's stored code matches a material, that material is selected
                        ' as soon as its item exists.
                        If (strValor <> "" And strValor = dt.Rows(i)("CodigoMaterial")) Then
                            CType(objGridViewRow.Cells(3).FindControl("dropCodigoMaterial"), DropDownList).SelectedValue = strValor
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
            ' Any failure is shown in lblMsg instead of being rethrown, so the row still renders.
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves the chosen material at once, keyed by the row's type dropdown in cell 1 and the
    ''' external code text in cell 2.
    ''' </summary>
    Protected Sub dropCodigoMaterial_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim intTipo As Integer
        Dim strCodigoExterno As String
        Dim strCodigoMaterial As String
        Dim iResultado As Long
        Dim strSql As String
        Try
            Dim objGridViewRow As GridViewRow
            objGridViewRow = CType(sender.parent.parent, System.Web.UI.WebControls.GridViewRow)

            intTipo = CInt(CType(objGridViewRow.Cells(1).FindControl("DropImportacaoMeiosMateriaisTipo"), DropDownList).SelectedValue)
            strCodigoExterno = objGridViewRow.Cells(2).Text
            ' Only an empty value skips the update. The blank item's value is "0", so choosing it
            ' writes '0' as the material code.
            If CType(objGridViewRow.Cells(3).FindControl("dropCodigoMaterial"), DropDownList).SelectedValue <> "" Then
                strCodigoMaterial = CType(objGridViewRow.Cells(3).FindControl("dropCodigoMaterial"), DropDownList).SelectedValue
                strSql = "UPDATE MeiosMateriaisConversaoCodigos SET MeiosMateriaisConversaoCodigos.CodigoMaterial='" & Replace(strCodigoMaterial, "'", "''") & "' WHERE MeiosMateriaisConversaoCodigos.Tipo=" & intTipo & " And MeiosMateriaisConversaoCodigos.CodigoExterno='" & Replace(strCodigoExterno, "'", "''") & "'"
                iResultado = LigacaoFastOLEDB.FastExecNonQuery(strSql)
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub dropCondomino_Load(ByVal sender As Object, ByVal e As EventArgs)
        Dim dt As New DataTable
        Dim objGridViewRow As GridViewRow
        Dim intCodigoEmpreg As String
        Dim i As Integer
        Dim strSql As String
        Dim strNome As String

        Try
            ' Every load hides the message label, so a message from an earlier step is not shown
            ' again.
            lblMsg.Visible = False

            If CType(sender, System.Web.UI.WebControls.DropDownList).Items.Count = 0 Then

                objGridViewRow = CType(sender.parent.parent, System.Web.UI.WebControls.GridViewRow)
                ' Val makes a blank or non-numeric cell 6 read as 0. The String variable then
                ' holds that number's text.
                intCodigoEmpreg = Val(objGridViewRow.Cells(6).Text)
                ' The first, blank entry comes from the Top 1 Null row. Real entries show the
                ' employee number, " - " and the name, for employees numbered 1 or higher.
                strSql = "SELECT Top 1 Null As NumeroEmpregado, " & "'' As Nome " & "From Pessoal" & " Union " & "SELECT Pessoal.NumeroEmpregado, str(Pessoal.NumeroEmpregado) + ' - ' + Pessoal.Nome As Nome From Pessoal " & " WHERE Pessoal.NumeroEmpregado >= 1 Order By NumeroEmpregado"
                dt = LigacaoFastOLEDB.FastExecReader(strSql)

                For i = 0 To dt.Rows.Count - 1
                    ' A Null name becomes empty text, and a Null number becomes the value 0 on the
                    ' next line.
                    strNome = CStr(IIf(IsDBNull(dt.Rows(i)("Nome")), "", dt.Rows(i)("Nome")))

                    CType(sender, System.Web.UI.WebControls.DropDownList).Items.Add(New ListItem(strNome, IIf(IsDBNull(dt.Rows(i)("NumeroEmpregado")), 0, dt.Rows(i)("NumeroEmpregado"))))
                    If Not IsDBNull(dt.Rows(i)("NumeroEmpregado")) Then
                        ' The String is compared with the numeric column. The matching employee is
                        ' selected as soon as its item has been added.
                        If intCodigoEmpreg = dt.Rows(i)("NumeroEmpregado") Then
                            CType(objGridViewRow.Cells(4).FindControl("dropCondomino"), DropDownList).SelectedValue = intCodigoEmpreg
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves the chosen employee number at once, keyed like the material mapping by type and
    ''' external code.
    ''' </summary>
    Protected Sub dropCondomino_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim intTipo As Integer
        Dim strCodigoExterno As String
        Dim intNumeroEmpregado As Long
        Dim iResultado As Long
        Dim strSql As String
        Try
            Dim objGridViewRow As GridViewRow
            objGridViewRow = CType(sender.parent.parent, System.Web.UI.WebControls.GridViewRow)

            intTipo = CInt(CType(objGridViewRow.Cells(1).FindControl("DropImportacaoMeiosMateriaisTipo"), DropDownList).SelectedValue)
            strCodigoExterno = objGridViewRow.Cells(2).Text
            If CType(objGridViewRow.Cells(6).FindControl("DropCondomino"), DropDownList).SelectedValue <> "" Then
                ' CLng converts the selected value. The blank item's value is 0, so choosing it
                ' stores employee number 0.
                intNumeroEmpregado = CLng(CType(objGridViewRow.Cells(6).FindControl("DropCondomino"), DropDownList).SelectedValue)
                strSql = "UPDATE MeiosMateriaisConversaoCodigos SET MeiosMateriaisConversaoCodigos.NumeroEmpregado=" & intNumeroEmpregado & " WHERE MeiosMateriaisConversaoCodigos.Tipo=" & intTipo & " And MeiosMateriaisConversaoCodigos.CodigoExterno='" & Replace(strCodigoExterno, "'", "''") & "'"
                iResultado = LigacaoFastOLEDB.FastExecNonQuery(strSql)
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Deleting a conversion row uses the auxiliary-tables permission. The row is identified by
    ''' e.Values(0) as type and e.Values(1) as external code.
    ''' </summary>
    Protected Sub grdDadosImportacaoMeiosMateriaisConfiguracao_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosImportacaoMeiosMateriaisConfiguracao.RowDeleting
        If permissoesTabelasAuxiliares.Apagar Then
            Dim iResultado As Long
            Dim intTipo As Integer = e.Values(0)
            Dim intCodigoExterno As String = e.Values(1)
            Dim strSql As String = "Delete From MeiosMateriaisConversaoCodigos Where MeiosMateriaisConversaoCodigos.Tipo=" & intTipo & " And MeiosMateriaisConversaoCodigos.CodigoExterno='" & Replace(intCodigoExterno, "'", "''") & "'"
            iResultado = LigacaoFastOLEDB.FastExecNonQuery(strSql)
            ' Rebinding shows the grid without the deleted row.
            CarregaGrelhaImportacaoMeiosMateriaisConfiguracao()
        Else
            lblMsg.ForeColor = Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para eliminar dados."
            lblMsg.Visible = True
        End If
    End Sub

    ' Meios e Materiais - Estrutura
    Private Sub CarregaCombosEstrutura()
        Dim strSql As String

        ' The text column joins code and description inside SQL, and the ORDER BY is appended when
        ' the query runs.
        strSql = "SELECT Codigo, Codigo + '-' + Descricao As Descricao FROM MeiosMateriaisEstrutura"

        ' Value and text fields are set before DataSource and DataBind so the binding uses them.
        cboEstrutura.DataValueField = "Codigo"
        cboEstrutura.DataTextField = "Descricao"

        cboEstrutura.DataSource = LigacaoFastOLEDB.FastExecReader(strSql & " Order By Codigo")
        cboEstrutura.DataBind()
    End Sub

    ''' <summary>
    ''' Fills the material-type combo with code as value and description as text, ordered by code.
    ''' </summary>
    Private Sub CarregaCombosCodigoTipo()
        Dim strSql As String

        strSql = "SELECT MeiosMateriaisTipos.CodigoTipo, MeiosMateriaisTipos.Descricao FROM MeiosMateriaisTipos"

        cboCodigoTipo.DataValueField = "CodigoTipo"
        cboCodigoTipo.DataTextField = "Descricao"

        cboCodigoTipo.DataSource = LigacaoFastOLEDB.FastExecReader(strSql & " Order By CodigoTipo")
        cboCodigoTipo.DataBind()
    End Sub

    Private Sub CarregaGrelhaMeiosMateriais()
        ' Any error leaves the grid unbound and shows the error message.
        On Error GoTo Erro

        Dim objLigacao As New LigacaoOLEDB
        Dim objData As New DataTable
        Dim objData2 As New DataTable
        Dim strSql As String

        strSql = "SELECT * FROM ("
        ' Each structure yields a heading row with Tipo 0 and empty material fields. Each material
        ' yields a row with Tipo 1. CodigoEstrutura2 carries the structure code in both kinds of
        ' row.
        strSql = strSql & " SELECT MeiosMateriaisEstrutura.Codigo As CodigoEstrutura, MeiosMateriaisEstrutura.Descricao As DescEstrutura, '' As CodigoMaterial, Null As Descricao, Null As CodigoTipo, Null As Unidades, 0 As Tipo, MeiosMateriaisEstrutura.Codigo As CodigoEstrutura2"
        strSql = strSql & " FROM MeiosMateriaisEstrutura"
        strSql = strSql & " UNION SELECT Null As CodigoEstrutura, Null As DescEstrutura, MeiosMateriais.CodigoMaterial, MeiosMateriais.Descricao, MeiosMateriais.CodigoTipo, MeiosMateriais.Unidades, 1 As Tipo, MeiosMateriais.CodigoEstrutura As CodigoEstrutura2"
        strSql = strSql & " FROM MeiosMateriais"
        strSql = strSql & ") AS Materiais"
        ' Sorting by CodigoEstrutura2 and then Tipo puts each structure's heading first, followed
        ' by its materials by type and code. For example, structure A's heading comes before every
        ' material whose CodigoEstrutura is A.
        strSql = strSql & " Order By CodigoEstrutura2, Tipo, CodigoTipo, CodigoMaterial"

        ' The query is run through the adapter's select command and the result is bound as is.
        objLigacao.DataAdapter.SelectCommand.CommandText = strSql
        objLigacao.DataAdapter.Fill(objData2)
        grdDadosMeiosMateriais.DataSource = objData2
        grdDadosMeiosMateriais.DataBind()
        Exit Sub
Erro:
        lblMsg.ForeColor = Color.Red
        lblMsg.Text = "Erro: " & Err.Description
        lblMsg.Visible = True
    End Sub

    ''' <summary>
    ''' Sets each data row's type dropdown from a hidden cell and hides the three trailing columns.
    ''' </summary>
    Protected Sub grdDadosMeiosMateriais_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosMeiosMateriais.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.Header Then

            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                ' The second-to-last cell holds a value only on some rows. When it does, its text
                ' is converted to Integer to select the dropdown, and a non-numeric text ends up
                ' in the catch below.
                If e.Row.Cells(e.Row.Cells.Count - 2).Text.Replace("&nbsp;", "") <> "" Then
                    Dim intValue As Integer = e.Row.Cells(e.Row.Cells.Count - 2).Text
                    CType(e.Row.Cells(0).FindControl("dropCodigoTipo"), DropDownList).SelectedValue = intValue
                Else
                    ' Rows with a blank value get cell 4 disabled.
                    e.Row.Cells(4).Enabled = False ' Tipo de Registo
                End If
            End If

            ' The last three cells are hidden in both header and data rows so that header and body
            ' keep the same column count. They are hidden only after the value above has been
            ' read.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If

        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

End Class
