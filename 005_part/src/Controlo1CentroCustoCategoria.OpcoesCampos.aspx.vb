Imports System.Diagnostics.Debug
Imports System.Data.OleDb

Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports LordaVex
Imports LordaVex.Classes

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Formats each row of the staff grid. Captions, colours and flag buttons are set from cells
    ''' that are then hidden. Hidden cells are not rendered, but their Text can still be read, which
    ''' is why cells 13 to 16 can drive formatting.
    ''' </summary>
    Protected Sub grdDadosPessoal_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosPessoal.RowDataBound
        Dim booValidado As Boolean
        Dim intColunasIni As Integer
        Dim lngCor As Long
        Dim strCor As String

        Try


            ' Analisar Linhas Pager
            ' --------------------------------------------
            If Not e.Row.RowType = DataControlRowType.Pager Then
                ' Header, data and footer rows alike swap the default column names Campo1 to
                ' Campo6 for the configured captions. An empty caption leaves the name unchanged,
                ' and the column is hidden further down.
                If e.Row.Cells(2).Text = "Campo1" And Not txtCampo1 = "" Then e.Row.Cells(2).Text = txtCampo1
                If e.Row.Cells(3).Text = "Campo2" And Not txtCampo2 = "" Then e.Row.Cells(3).Text = txtCampo2
                If e.Row.Cells(4).Text = "Campo3" And Not txtCampo3 = "" Then e.Row.Cells(4).Text = txtCampo3
                If e.Row.Cells(5).Text = "Campo4" And Not txtCampo4 = "" Then e.Row.Cells(5).Text = txtCampo4
                If e.Row.Cells(6).Text = "Campo5" And Not txtCampo5 = "" Then e.Row.Cells(6).Text = txtCampo5
                If e.Row.Cells(7).Text = "Campo6" And Not txtCampo6 = "" Then e.Row.Cells(7).Text = txtCampo6

            End If

            ' Analisar Linhas DataRow
            ' --------------------------------------------
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Cell 13 holds "-1" for a validated row, following the Access convention that
                ' True is -1. Any other text counts as not validated.
                booValidado = IIf(e.Row.Cells(13).Text = "-1", True, False)
                DirectCast(e.Row.Cells(8).FindControl("chkValidado"), CheckBox).Checked = booValidado

                ' The colour comes from cell 14, and validation then shifts it. For example, cell
                ' 14 "0" with cell 13 "-1" gives lngCor30 first and then lngCor32. A non-zero cell
                ' 14 with validation gives lngCor33. Non-numeric text counts as 0 under Val.
                If Val(e.Row.Cells(14).Text) = 0 Then
                    lngCor = lngCor30
                Else
                    lngCor = lngCor31
                End If


                If booValidado Then lngCor = IIf(lngCor = lngCor30, lngCor32, lngCor33)


                For intColunasIni = 1 To 7
                    ' GridView renders empty cells as &nbsp;, so only cells with real content are
                    ' wrapped in an anchor and font tag. Empty cells stay as they are.
                    If Not e.Row.Cells(intColunasIni).Text.Replace("&nbsp;", "") = "" Then
                        strCor = "<a style='text-decoration: none'>"
                        e.Row.Cells(intColunasIni).Text = strCor + "<font color='" + FuncoesWeb.ConverterCorStr(lngCor) + "'>" + e.Row.Cells(intColunasIni).Text + "</font></a>"
                    End If
                Next

                ' Cell 15 equal to 1 marks btnMenos with a blue "F", and any other value blanks
                ' it. A cell is not a naming container, so FindControl from cell 3 finds the
                ' button anywhere in the row.
                If Val(e.Row.Cells(15).Text.Replace("&nbsp;", "")) = 1 Then
                    DirectCast(e.Row.Cells(3).FindControl("btnMenos"), Button).ForeColor = Color.Blue
                    DirectCast(e.Row.Cells(3).FindControl("btnMenos"), Button).Text = "F"

                Else

                    DirectCast(e.Row.Cells(3).FindControl("btnMenos"), Button).ForeColor = Color.Black
                    DirectCast(e.Row.Cells(3).FindControl("btnMenos"), Button).Text = ""
                End If

                If Val(e.Row.Cells(16).Text.Replace("&nbsp;", "")) = 1 Then
                    DirectCast(e.Row.Cells(3).FindControl("btnMais"), Button).ForeColor = Color.Blue
                    DirectCast(e.Row.Cells(3).FindControl("btnMais"), Button).Text = "F"

                Else

                    DirectCast(e.Row.Cells(3).FindControl("btnMais"), Button).ForeColor = Color.Black
                    DirectCast(e.Row.Cells(3).FindControl("btnMais"), Button).Text = ""
                End If


            End If

            ' Header and data rows hide the same cells so the columns stay aligned. Columns
            ' without a caption are hidden, as are the data-only cells 9 to 16.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then

                If txtCampo1 = "" Then e.Row.Cells(2).Visible = False
                If txtCampo2 = "" Then e.Row.Cells(3).Visible = False
                If txtCampo3 = "" Then e.Row.Cells(4).Visible = False
                If txtCampo4 = "" Then e.Row.Cells(5).Visible = False
                If txtCampo5 = "" Then e.Row.Cells(6).Visible = False
                If txtCampo6 = "" Then e.Row.Cells(7).Visible = False


                e.Row.Cells(9).Visible = False
                e.Row.Cells(10).Visible = False
                e.Row.Cells(11).Visible = False
                e.Row.Cells(12).Visible = False


                e.Row.Cells(13).Visible = False
                e.Row.Cells(14).Visible = False
                e.Row.Cells(15).Visible = False
                e.Row.Cells(16).Visible = False

            End If


        Catch ex As Exception
            ' Any failure while binding is shown in lblMsg, and the rest of that row's formatting
            ' is skipped.
            Me.lblMsg.ForeColor = Drawing.Color.Red
            Me.lblMsg.Text = "Erro: " & ex.Message
            Me.lblMsg.Visible = True
        End Try
    End Sub


    ''' <summary>
    ''' Opens the detail panels for the selected employee, and the chosen view decides which grids
    ''' load.
    ''' </summary>
    Protected Sub grdDadosPessoal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosPessoal.SelectedIndexChanged

        Dim lngNumEmp As Long
        Dim strSQL As String = ""
        Dim strSQL_Gerado As String = ""

        strSQL = lblSqlFiltro.Text

        ' The cost-centre and category filters are joined with " And " only when the category part
        ' is non-empty. For example, "A" and "" give "A", while "A" and "B" give "A And B".
        strSQL_Gerado = lblSqlFiltroCentroCusto.Text & IIf(Not lblSqlFiltroCategoria.Text = "", " And ", "") & lblSqlFiltroCategoria.Text

        ' Cell 12 holds the employee number. An empty or non-numeric cell gives 0, which skips the
        ' employee-specific part below.
        lngNumEmp = Val(grdDadosPessoal.SelectedRow.Cells(12).Text.Replace("&nbsp;", ""))

        If lngNumEmp > 0 Then
            ' Both filters gain the employee condition. For example, an empty lblSqlFiltro and
            ' employee 15 make strSQL " NumeroEmpregado = 15". strSQL_Gerado also repeats
            ' lblSqlFiltro when that label is not empty.
            strSQL_Gerado = strSQL_Gerado & " And " & strSQL & IIf(strSQL = "", "", " And ") & " NumeroEmpregado = " & lngNumEmp
            strSQL = strSQL & IIf(strSQL = "", "", " And ") & " NumeroEmpregado = " & lngNumEmp
            Me.lblNumeroEmpregado.Text = lngNumEmp

            ' Guardar
            Me.lnkProcessar.Visible = permissoesPonto.VerificaPermissao(53, "Alterar") And (Not lblNumeroEmpregado.Text = "")

            ' The employee-only filter is stored in a label so that later postbacks can reuse it.
            lblSqlFiltroRegisto.Text = strSQL

            lblTipoRegisto.Text = 2

            ' Preencher Grelha de Edição Pessoal

            CarregaGrelhaPessoal(strSQL_Gerado, False)
        End If


        ' Views 5, 6 and 7 use the absences/extras-with-punches grid, and all other views use the
        ' plain absences/extras grid. View 7 also loads the punch grid below, as do views 2 and 4.
        If Me.cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
            lnkFaltasExtrasSair.Visible = True
            lnkEmpregadoDetalhe.Visible = True
            pnlFaltasExtrasPonto.Visible = True

            CarregaGrelhaFaltasExtrasPonto()
        Else

            lnkFaltasExtrasSair.Visible = True
            pnlFaltasExtras.Visible = True

            CarregaGrelhaFaltasExtras()

        End If


        If cboVisualizacao.SelectedValue = "2" Or cboVisualizacao.SelectedValue = "4" Or cboVisualizacao.SelectedValue = "7" Then

            pnlPonto.Visible = True
            CarregaGrelhaPonto()
        End If

    End Sub

    Protected Sub btnOpcoesCampos_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOpcoesCampos.Click
        Call CarregaEdicaoOpcoesCampos()
    End Sub


    ''' <summary>
    ''' Clears the column text box before binding the generic field list, and then shows the shared
    ''' options panel.
    ''' </summary>
    Private Sub CarregaEdicaoOpcoesCampos()

        Me.TxtCampoColunaOpcoesCampos.Text = ""

        CarregaGrelhaOpcoesCampos()

        pnlOpcoesCampos.Visible = True

    End Sub

    ''' <summary>
    ''' Lists the Horas/Turnos field options for the current intEsta_Opcao, translated to the user's
    ''' language.
    ''' </summary>
    Private Sub CarregaGrelhaOpcoesCampos()
        Dim objConnSel As New DAL.OLEDB.LigacaoOLEDB
        Dim dtListaAcessos As DataTable
        Dim dtListaCampos As DataTable
        Dim strSQLSel As String
        Dim strIdioma As String
        Dim strSqlDescricao As String

        dtListaAcessos = New DataTable
        dtListaCampos = New DataTable

        ' Insere os campos não existentes
        If FuncoesWeb.LerCampoTabela("OpcoesCampos", "Opcao", "Opcao=" & intEsta_Opcao & " And Campo='Horas'", "") = "" Then
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCampos(Opcao, Campo, Descricao, Tipo, Ocultar) " &
                                                            " values(" & intEsta_Opcao & ", 'Horas', 'Horas', 0, 0)")
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCampos(Opcao, Campo, Descricao, Tipo, Ocultar) " &
                                                            " values(" & intEsta_Opcao & ", 'Turnos', 'Turnos', 0, 0)")

        End If

        ' Se existir mais que uma linguagem no sistema então descodificar a opção correcta de idioma.
        strIdioma = DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("SELECT Idioma From logUtilizadores Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado") & ")") & ""
        ' The language suffix comes from the user's latest logUtilizadores row, and the & "" turns
        ' a Null result into an empty string. For example, suffix "X" gives "Case When DescricaoX
        ' Is Null Then Descricao Else DescricaoX End". An empty suffix reduces to plain Descricao.
        strSqlDescricao = "Case When Descricao" & strIdioma & " Is Null Then Descricao Else Descricao" & strIdioma & " End"

        ' The constant Categoria and InserirDescontoBH columns give this query the same shape as
        ' the category queries, so the same grid binds to all of them. The empty Categoria is what
        ' makes chkOcultar_Clicked update OpcoesCampos.
        strSQLSel = "Select OpcoesCampos.Campo, " & strSqlDescricao & " As Descricao, OpcoesCampos.Ocultar, '' As Categoria, Null As InserirDescontoBH"
        strSQLSel = strSQLSel & " From OpcoesCampos"
        ' Like '%Horas' and '%Turnos' match any field name ending in those words.
        strSQLSel = strSQLSel & " Where OpcoesCampos.Opcao = " & intEsta_Opcao & " And (OpcoesCampos.Campo Like '%Horas' Or OpcoesCampos.Campo Like '%Turnos') "
        strSQLSel = strSQLSel & " Order By OpcoesCampos.NumOrdem, OpcoesCampos.Campo"

        objConnSel.DataAdapter.SelectCommand.CommandText = strSQLSel
        objConnSel.DataAdapter.Fill(dtListaCampos)
        grdDadosOpcoesCampos.DataSource = dtListaCampos
        grdDadosOpcoesCampos.DataBind()


    End Sub

    ''' <summary>
    ''' The employee label is cleared first, because this view edits the category's columns rather
    ''' than one employee's.
    ''' </summary>
    Protected Sub btnOpcoesCamposPessoal_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOpcoesCamposPessoal.Click
        Me.lblNumeroEmpregado.Text = ""
        Call CarregaEdicaoOpcoesCamposPessoal(lblCategoria.Text)
    End Sub


    Private Sub CarregaEdicaoOpcoesCamposPessoal(ByVal strCategoria As String)

        Me.TxtCampoColunaOpcoesCampos.Text = ""

        CarregaGrelhaOpcoesCamposPessoal(strCategoria)

        pnlOpcoesCampos.Visible = True

    End Sub

    ''' <summary>
    ''' Lists the per-category staff column options and seeds the defaults the first time.
    ''' </summary>
    Private Sub CarregaGrelhaOpcoesCamposPessoal(ByVal strCategoria As String)
        Dim objConnSel As New DAL.OLEDB.LigacaoOLEDB
        Dim dtListaAcessos As DataTable
        Dim dtListaCampos As DataTable
        Dim strSQLSel As String

        dtListaAcessos = New DataTable
        dtListaCampos = New DataTable

        ' This overwrites the class field intEsta_Opcao, so any later code in the same request
        ' sees 110. ViewState keeps the value for chkOcultar_Clicked on the next postback.
        intEsta_Opcao = 110
        ViewState("OpcaoCamposCategoria") = intEsta_Opcao

        ' Apostrophes are doubled once here, and the escaped value is used in every query below.
        strCategoria = Replace(strCategoria, "'", "''")

        ' Insere os campos não existentes
        If FuncoesWeb.LerCampoTabela("OpcoesCamposCategoria", "Opcao", "Opcao=" & intEsta_Opcao & " And Campo='BancoHorasAcumulado' And Categoria='" & strCategoria & "'", "") = "" Then
            ' The five default columns are inserted only when BancoHorasAcumulado is missing for
            ' this category. The check, like every later query, uses the same escaped category.
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar) " &
                                                                " values(" & intEsta_Opcao & ", 'BancoHorasAcumulado', 'BH Acumulado', '" & strCategoria & "', 0)")
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar) " &
                                                                " values(" & intEsta_Opcao & ", 'HorasTeoricas', 'Turnos Teóricos',  '" & strCategoria & "', 0)")
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar) " &
                                                              " values(" & intEsta_Opcao & ", 'HorasHorario', 'Turnos Realizados',  '" & strCategoria & "', 0)")
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar) " &
                                                               " values(" & intEsta_Opcao & ", 'HorasNormaisEfectuadas', 'Horas Normais Efectuadas',  '" & strCategoria & "', 0)")
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar) " &
                                                              " values(" & intEsta_Opcao & ", 'HorasTotaisEfectuadas', 'Horas Totais efectuadas',  '" & strCategoria & "', 0)")

        End If

        ' Carregar Pessoal
        strSQLSel = "Select OpcoesCamposCategoria.Campo, OpcoesCamposCategoria.Descricao, OpcoesCamposCategoria.Ocultar, '" & strCategoria & "' As Categoria, OpcoesCamposCategoria.InserirDescontoBH"
        strSQLSel = strSQLSel & " From OpcoesCamposCategoria"
        ' The category is also selected as a constant column. A non-empty category therefore makes
        ' chkOcultar_Clicked update OpcoesCamposCategoria, while an empty one sends it to
        ' OpcoesCampos.
        strSQLSel = strSQLSel & " Where OpcoesCamposCategoria.Opcao = " & intEsta_Opcao & " And Categoria='" & strCategoria & "'"
        strSQLSel = strSQLSel & " Order By OpcoesCamposCategoria.NumOrdem, OpcoesCamposCategoria.Campo"

        objConnSel.DataAdapter.SelectCommand.CommandText = strSQLSel
        objConnSel.DataAdapter.Fill(dtListaCampos)
        grdDadosOpcoesCampos.DataSource = dtListaCampos
        grdDadosOpcoesCampos.DataBind()


    End Sub

    Protected Sub btnOpcoesCamposFaltasExtras_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOpcoesCamposFaltasExtras.Click
        Call CarregaEdicaoOpcoesCamposFaltasExtras(lblCategoria.Text)
    End Sub

    Private Sub CarregaEdicaoOpcoesCamposFaltasExtras(ByVal strCategoria As String)

        Me.TxtCampoColunaOpcoesCampos.Text = ""

        CarregaGrelhaOpcoesCamposFaltasExtras(strCategoria)
        pnlOpcoesCampos.Visible = True

    End Sub

    ''' <summary>
    ''' Lists the absence/extras column options for the category. No defaults are seeded here.
    ''' </summary>
    Private Sub CarregaGrelhaOpcoesCamposFaltasExtras(ByVal strCategoria As String)
        Dim objConnSel As New DAL.OLEDB.LigacaoOLEDB

        Dim dtListaAcessos As DataTable
        Dim dtListaCampos As DataTable

        Dim strSQLSel As String

        Dim intEsta_Opcao As Integer

        dtListaAcessos = New DataTable
        dtListaCampos = New DataTable

        ' This local variable shadows the class field. Views 1 and 2 give 111, views 3 and 4 give
        ' 112, and any other view gives 113. For example, view "4" gives 112, and that value is
        ' stored in ViewState.
        intEsta_Opcao = 110 + IIf(cboVisualizacao.SelectedValue = "1" Or cboVisualizacao.SelectedValue = "2", 1, IIf(cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4", 2, 3))
        ViewState("OpcaoCamposCategoria") = intEsta_Opcao

        strCategoria = Replace(strCategoria, "'", "''")

        ' Carregar Pessoal

        strSQLSel = "Select OpcoesCamposCategoria.Campo, OpcoesCamposCategoria.Descricao, OpcoesCamposCategoria.Ocultar, '" & strCategoria & "' As Categoria, Null As InserirDescontoBH"
        ' InserirDescontoBH is returned as Null so the grid columns match the staff query.
        strSQLSel = strSQLSel & " From OpcoesCamposCategoria"
        strSQLSel = strSQLSel & " Where OpcoesCamposCategoria.Opcao = " & intEsta_Opcao & " And Categoria='" & strCategoria & "'"
        strSQLSel = strSQLSel & " Order By OpcoesCamposCategoria.NumOrdem, OpcoesCamposCategoria.Campo"

        objConnSel.DataAdapter.SelectCommand.CommandText = strSQLSel
        objConnSel.DataAdapter.Fill(dtListaCampos)
        grdDadosOpcoesCampos.DataSource = dtListaCampos
        grdDadosOpcoesCampos.DataBind()

    End Sub

    ''' <summary>
    ''' Saves the Ocultar flag for the field whose checkbox was clicked. The calls are late-bound on
    ''' sender, so the checkbox must sit directly in a cell of a GridViewRow.
    ''' </summary>
    Protected Sub chkOcultar_Clicked(ByVal sender As Object, ByVal e As EventArgs)

        Dim booValor As Boolean
        Dim intOpcao As Integer
        Dim strCampo As String

        booValor = sender.FindControl("chkOcultar").Checked
        Dim objControlGrid As GridViewRow = sender.parent.parent
        ' Cell 5 holds the field name and cell 7 the Categoria value selected by the loading
        ' query.
        strCampo = objControlGrid.Cells(5).Text

        ' An empty category means the row came from CarregaGrelhaOpcoesCampos. The flag is then
        ' stored as -1 or 0, the Access Boolean form, in OpcoesCampos under option 110.
        If objControlGrid.Cells(7).Text.Replace("&nbsp;", "") = "" Then


            intOpcao = 110
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("UPDATE OpcoesCampos SET Ocultar=" & IIf(booValor, -1, 0) & " WHERE OpcoesCampos.Opcao =" & intOpcao & " And OpcoesCampos.Campo='" & Replace(strCampo, "'", "''") & "'")
        ElseIf objControlGrid.Cells(7).Text.Replace("&nbsp;", "") <> "" Then

            ' Category rows use the option saved in ViewState by the last grid load, and the
            ' category comes from lblCategoria rather than from the row. If ViewState is missing,
            ' CInt gives option 0.
            intOpcao = CInt(ViewState("OpcaoCamposCategoria"))
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("UPDATE OpcoesCamposCategoria SET Ocultar=" & IIf(booValor, -1, 0) & " WHERE OpcoesCamposCategoria.Opcao =" & intOpcao & " And OpcoesCamposCategoria.Categoria='" & Replace(lblCategoria.Text, "'", "''") & "'" & " And OpcoesCamposCategoria.Campo='" & Replace(strCampo, "'", "''") & "'")

        End If

    End Sub

End Class
