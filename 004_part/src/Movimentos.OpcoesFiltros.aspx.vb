Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports LordaVex.DAL.OLEDB
Imports LordaVex.FuncoesWeb

Partial Public Class Movimentos
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState



    ''' <summary>
    ''' Saves a changed conjunction for one filter line straight from the grid row. The row's key
    ''' columns are read from cells whose position must match the grid layout.
    ''' </summary>
    Protected Sub dropConjuncao_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim intFiltro As Integer
        Dim strCampo As String
        Dim intContador As Integer
        Dim strConjuncao As String
        Dim strtSql As String

        Try

            If permissoesTabelasAuxiliares.Alterar = True Then

                Dim grdDV As GridViewRow = sender.parent().parent()

                ' Cells 10, 12 and 13 hold Filtro, Campo and Contador. Val turns a blank or
                ' "&nbsp;" cell into 0, which matches no real filter.
                intFiltro = Val(grdDV.Cells(10).Text)
                strCampo = grdDV.Cells(12).Text
                intContador = Val(grdDV.Cells(13).Text)
                ' An empty choice is stored as Null. Any other value is inserted unquoted, so
                ' conjunction codes are expected to be numeric.
                strConjuncao = CType(grdDV.Cells(1).FindControl("dropConjuncao"), DropDownList).SelectedValue

                'Actualização dos dados.
                strtSql = "Update OpcoesFiltrosLinhas Set OpcoesFiltrosLinhas.Conjuncao=" & IIf(strConjuncao = "", "Null", strConjuncao) & " Where OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Campo='" & strCampo.Replace("'", "''") & "' And OpcoesFiltrosLinhas.Contador=" & intContador & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao
                LigacaoFastOLEDB.FastExecNonQuery(strtSql)

                '---- Actualiza o valor de "Contador". ----
                txtContador.Text = LordaVex.FuncoesWeb.ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)

                '---- Actualiza a informação na grelha. ----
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


    Protected Sub btnTabelaAuxiliarNovoFiltro_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnTabelaAuxiliarNovoFiltro.Click

        '---- Grava definição de novo registo. ----
        TabelaAuxiliarGravar(True)

        '---- Activa o separador de edição. ----
        OpcoesFiltrosCamposEdicao(True, False, 0)

        '---- Quando está na tabela de "OpcoesFiltros" carrega a grelha de "OpcoesFiltros". ----
        If cboTabela.SelectedValue = "OpcoesFiltros" Then
            CarregaGrelhaOpcoesFiltros()
        End If

    End Sub


    Protected Sub btnTabelaAuxiliarAlterarFiltro_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnTabelaAuxiliarAlterarFiltro.Click

        '---- Grava definição do registo. ----
        TabelaAuxiliarGravar(False)

        '---- Quando está na tabela de "OpcoesFiltros" carrega a grelha de "OpcoesFiltros". ----
        If cboTabela.SelectedValue = "OpcoesFiltros" Then
            CarregaGrelhaOpcoesFiltros()
        End If

    End Sub


    ''' <summary>
    ''' Saves whichever auxiliary table cboTabela names. It picks a code value, builds a lookup
    ''' clause fitting that table's key column, updates the row if the lookup finds one, and
    ''' otherwise inserts, except for FixaSubsidios. Errors at any step are shown in red.
    ''' </summary>
    Protected Sub TabelaAuxiliarGravar(ByVal blnNovoRegisto As Boolean)

        Dim dtTabela As New DataTable
        Dim strSQL As String
        Dim strTabela As String
        Dim strCampoCodigo As String
        Dim strCampoCodigoValor As String
        Dim strCampoLocalizacao As String
        Dim intNumero As Integer
        Dim intFiltro As Integer

        Try

            strSQL = ""
            strCampoCodigo = ""
            strCampoCodigoValor = ""
            strCampoLocalizacao = ""

            '----------------------------------------------------------------------------------------
            '---- Identifica o valor do campo que é o código da tabela seleccionada na combo.   ----
            '----------------------------------------------------------------------------------------
            strTabela = cboTabela.SelectedValue
            If strTabela = "Objectos" Then

                ' Objectos takes its code from txtNumero rather than from the general code box.
                strCampoCodigoValor = txtNumero.Text

            ElseIf strTabela = "FixaSubsidios" Then

            ElseIf strTabela = "JustificacaoExtras" Then

                ' JustificacaoExtras asks ProximoNumero with -1 and a filter on negative codes,
                ' rather than using a typed code.
                intNumero = ProximoNumero("JustificacaoExtra", "JustificacaoExtras", -1, "JustificacaoExtras.JustificacaoExtra < 0", 0, 1)
                strCampoCodigoValor = intNumero

            ElseIf strTabela = "OpcoesFiltros" Then
                ' A new filter gets the next Filtro number, and intFiltro keeps that number for
                ' the insert below. An edit reuses the typed code and leaves intFiltro at 0.
                If blnNovoRegisto = True Then

                    intFiltro = ProximoNumero("Filtro", "OpcoesFiltros", 1, "", 0, 1)
                    strCampoCodigoValor = intFiltro

                Else

                    strCampoCodigoValor = txtCodigoTabelaAuxiliar.Text

                End If

            Else

                strCampoCodigoValor = txtCodigoTabelaAuxiliar.Text

            End If


            ' Both a code and a description are needed to save. FixaSubsidios never sets a code,
            ' so it always goes to the else branch.
            If strCampoCodigoValor <> "" And txtDescricaoTabelaAuxiliar.Text <> "" Then

                If strTabela = "OpcoesFiltros" Then

                    strCampoCodigo = "Filtro"
                    ' "Filtro<>0" stops text that Val reads as 0, e.g. "abc", from matching a row.
                    ' Such input falls through to the insert path.
                    strCampoLocalizacao = "Filtro<>0 and Filtro=" & Val(strCampoCodigoValor)

                ElseIf strTabela = "FixaEstadoCivil" Then
                    strCampoCodigo = "CodigoEstadoCivil"
                    ' Numeric keys go through Val, so "12x" looks up 12. CodigosPostais and
                    ' Localizacoes keys are compared as quoted text instead.
                    strCampoLocalizacao = "CodigoEstadoCivil=" & Val(strCampoCodigoValor)

                ElseIf strTabela = "CodigosPostais" Then
                    strCampoCodigo = "Codigo"
                    strCampoLocalizacao = "Codigo='" & strCampoCodigoValor.Replace("'", "''") & "'"

                ElseIf strTabela = "Localizacoes" Then

                    strCampoCodigo = "Localizacao"
                    strCampoLocalizacao = "Localizacao='" & strCampoCodigoValor.Replace("'", "''") & "'"

                Else
                    strCampoCodigo = "Codigo"
                    strCampoLocalizacao = "Codigo=" & Val(strCampoCodigoValor)
                End If

                '----------------------------------------------------------------------------------------------------------------------
                '---- Verifica se já existe registo na tabela auxiliar para a combinação da tabela e valor indicados.          ----
                '---- Se esta rotina for usada na tabela de lookups da gestão de armazéns os registos são indexados globalmente ----
                '---- sem considerar a armazém para o qual foi identificado o novo lookup.                                      ----
                '----------------------------------------------------------------------------------------------------------------------
                Dim strValorCampoCodigoOriginal As String = LigacaoFastOLEDB.FastExecScalar("Select " & strCampoCodigo & " From " & strTabela & " Where " & strCampoLocalizacao)

                If lblAccao.Text = "" Then
                    ' btnAlterarCampo_Click reads lblAccao with Val, and Val(";") is 0.
                    lblAccao.Text = ";"
                End If

                ' In Visual Basic, a String compared with Nothing counts as empty. So an empty or
                ' missing lookup result both take the insert path.
                If strValorCampoCodigoOriginal <> Nothing Then

                    strSQL = "Update " & strTabela & " Set Descricao = '" & txtDescricaoTabelaAuxiliar.Text.Replace("'", "''") & "'"
                    If strTabela = "Objectos" Then
                        strSQL = strSQL & ", Numero=" & Val(txtNumero.Text)
                    ElseIf strTabela = "Localizacoes" Then
                        strSQL = strSQL & ", TipoArmazem=" & "10"
                    ElseIf strTabela = "FixaSubsidios" Then

                    ElseIf strTabela = "OpcoesFiltros" Then
                        ' Ordering is stored as the field name plus " Desc" when the direction
                        ' combo is 1, e.g. "Data Desc". CarregaCombosCamposOrdenacao splits it
                        ' back into the two combos.
                        strSQL = strSQL & ", Ordenacao='" & cboCampo1Ordenacao.SelectedValue & IIf(cboCampo1OrdenacaoTipo.SelectedValue = 1, " Desc", "") & "'"
                    End If

                    ' Only Localizacoes and CodigosPostais get a quoted key; all other tables use
                    ' the raw value.
                    strSQL = strSQL & " Where " & strCampoCodigo & " = " & IIf(strTabela = "Localizacoes" Or strTabela = "CodigosPostais", "'" & strValorCampoCodigoOriginal.Replace("'", "''") & "'", strValorCampoCodigoOriginal)

                    '------------------------//----------------------------------
                ElseIf strTabela <> "FixaSubsidios" Then

                    If strTabela = "Objectos" Then
                        strCampoCodigoValor = ProximoNumero("IdObjecto", "Objectos", 1, "", 0, 1)
                    End If

                    '----------------------------------------------
                    '---- Actualiza a informação da tabela auxiliar.
                    strSQL = "Insert Into " & strTabela & "(" & strCampoCodigo & ", Descricao"
                    If strTabela = "Objectos" Then
                        strSQL = strSQL & ", TipoObjecto, Numero"
                    End If
                    If strTabela = "JustificacaoExtras" Then
                        strSQL = strSQL & ", TipoHora"
                    End If
                    If strTabela = "OpcoesFiltros" Then
                        strSQL = strSQL & ", Opcao, Web, Ordenacao"
                    End If
                    If strTabela = "Localizacoes" Then
                        strSQL = strSQL & ", TipoArmazem"
                    End If
                    strSQL = strSQL & ")"
                    If strTabela = "OpcoesFiltros" Then
                        ' A new filter row stores the allocated number, the description, the
                        ' current option, Web = 1 and the ordering text built the same way as in
                        ' the Update.
                        strSQL = strSQL & " Values(" & intFiltro & ", '" & txtDescricaoTabelaAuxiliar.Text.Replace("'", "''") & "', " & intEsta_Opcao & ", 1, '" & cboCampo1Ordenacao.SelectedValue & IIf(cboCampo1OrdenacaoTipo.SelectedValue = 1, " Desc", "") & "'"
                    Else
                        strSQL = strSQL & " Values('" & txtCodigoTabelaAuxiliar.Text.Replace("'", "''") & "', '" & txtDescricaoTabelaAuxiliar.Text.Replace("'", "''") & "'"
                    End If

                    If strTabela = "Localizacoes" Then
                        ' Gives the row the TipoArmazem 10 value that CarregaCombosArmazensContas
                        ' filters on.
                        strSQL = strSQL & ", 10"
                    End If

                    strSQL = strSQL & ")"

                End If

                LigacaoFastOLEDB.FastExecNonQuery(strSQL)

            Else

                ' A missing description is the only case that gets a message. A missing code alone
                ' fails silently.
                If txtDescricaoTabelaAuxiliar.Text = "" Then
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "É necessário indicar uma descrição."
                    lblMsg.Visible = True
                End If

            End If

            ' The grid reloads after every path except FixaSubsidios, including the warning path.
            If strTabela = "FixaSubsidios" Then

            Else
                CarregaGrelhaTabelasAuxiliares()
            End If

        Catch ex As Exception

            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True

        End Try

    End Sub


    Private Sub CarregaCombosCamposOpcoesFiltros(ByVal intOpcao As Integer)
        Dim strCamposTabela As String
        Dim strSQL As String

        Dim idiomaDefault As String = ""
        '----------------------------------------------------------------------------------------------------
        '---- Identifica o último Idioma em que algum dos utilizadores trabalhou nas páginas Web.      ----
        '---- Este idioma é assumido como aquele que será utilizado para inicializar os conteúdos das ----
        '---- tabelas de campos e respectivas descriçoes.
        '----------------------------------------------------------------------------------------------------
        Dim strIdioma As String = LigacaoFastOLEDB.FastExecScalar("SELECT Idioma From logUtilizadores Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado") & ")") & idiomaDefault
        ' When the language column is Null for a field, the plain Descricao is shown instead.
        strCamposTabela = "Case When OpcoesCampos.Descricao" & strIdioma & " Is Null Then OpcoesCampos.Descricao Else OpcoesCampos.Descricao" & strIdioma & " End"

        strSQL = "SELECT TOP 1 Null AS Campo, '' AS Descricao FROM OpcoesCampos " & _
                 "UNION SELECT OpcoesCampos.Campo, " & strCamposTabela & " As Descricao"
        strSQL = strSQL & " FROM OpcoesCampos"
        ' Fields whose name ends in "Notas" are left out. The TOP 1 blank row gives the combo an
        ' empty first choice, provided OpcoesCampos has any row.
        strSQL = strSQL & " Where OpcoesCampos.Opcao = " & intOpcao & " And Not (OpcoesCampos.Campo Like '%Notas')"
        strSQL = strSQL & " Order By Campo"
        cboCamposOpcoesFiltros.DataValueField = "Campo"
        cboCamposOpcoesFiltros.DataTextField = "Descricao"
        cboCamposOpcoesFiltros.DataSource = LigacaoFastOLEDB.FastExecReader(strSQL)
        cboCamposOpcoesFiltros.DataBind()

    End Sub


    Private Sub CarregaCombosCamposOrdenacao(ByVal intFiltro As Integer)
        Dim strSQL As String
        Dim strOrdenacao As String
        Dim intOrdenacaoTipo As Integer
        Dim strCampos As String = ""

        '---- Verifica se está definida a coluna "Número Empregado" na tabela de colunas base por opção. ----        
        If LerCampoTabela("OpcoesCampos", "Opcao", "Opcao=" & intEsta_Opcao & " And Campo='NumeroEmpregado'", "") = "" Then
            Dim lngResultado As Long = LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCampos(Opcao, Campo, Descricao, Tipo) " & _
                                                                         " values(" & intEsta_Opcao & ", 'NumeroEmpregado', 'Condómino', 1)")
        End If

        ' Only fields whose names end in Data, Descricao, CodigoMaterial or NumeroEmpregado can be
        ' used for ordering. Because strCampos is never empty here, the IIf below always adds the
        ' clause.
        strCampos = strCampos & "(OpcoesCampos.Campo Like '%Data' Or OpcoesCampos.Campo Like '%Descricao' Or OpcoesCampos.Campo Like '%CodigoMaterial' Or OpcoesCampos.Campo Like '%NumeroEmpregado')"

        '---- Lê o idioma utilizado pelo utilizador. ----
        Dim strCamposTabela As String
        Dim idiomaDefault As String = ""
        '----------------------------------------------------------------------------------------------------
        '---- Identifica o último Idioma em que algum dos utilizadores trabalhou nas páginas Web.      ----
        '---- Este idioma é assumido como aquele que será utilizado para inicializar os conteúdos das ----
        '---- tabelas de campos e respectivas descriçoes.
        '----------------------------------------------------------------------------------------------------
        Dim strIdioma As String = LigacaoFastOLEDB.FastExecScalar("SELECT Idioma From logUtilizadores Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado") & ")") & idiomaDefault
        strCamposTabela = "Case When OpcoesCampos.Descricao" & strIdioma & " Is Null Then OpcoesCampos.Descricao Else OpcoesCampos.Descricao" & strIdioma & " End"

        strSQL = "SELECT TOP 1 Null AS Campo, '' AS Descricao FROM OpcoesCampos " & _
                 "UNION SELECT OpcoesCampos.Campo, " & strCamposTabela & " As Descricao"
        strSQL = strSQL & " FROM OpcoesCampos"
        ' Fields are listed for intEsta_Opcao. The intFiltro parameter is used only to read the
        ' saved ordering.
        strSQL = strSQL & " Where OpcoesCampos.Opcao = " & intEsta_Opcao & IIf(strCampos <> "", " And (" & strCampos & ")", "")
        strSQL = strSQL & " Order By Campo"
        cboCampo1Ordenacao.DataValueField = "Campo"
        cboCampo1Ordenacao.DataTextField = "Descricao"
        cboCampo1Ordenacao.DataSource = LigacaoFastOLEDB.FastExecReader(strSQL)
        cboCampo1Ordenacao.DataBind()

        '---- Identifica o tipo de ordenação na tabela da definição do filtro. ----
        strOrdenacao = LigacaoFastOLEDB.FastExecScalar("Select OpcoesFiltros.Ordenacao from OpcoesFiltros Where OpcoesFiltros.Filtro=" & intFiltro) & ""
        ' "Data Desc" gives field Data and type 1, and "Data" gives field Data and type 0. This
        ' mirrors how TabelaAuxiliarGravar writes Ordenacao.
        If InStr(strOrdenacao, " Desc") > 0 Then
            intOrdenacaoTipo = 1
        Else
            intOrdenacaoTipo = 0
        End If

        cboCampo1Ordenacao.SelectedValue = strOrdenacao.Replace(" Desc", "")
        cboCampo1OrdenacaoTipo.SelectedValue = intOrdenacaoTipo

    End Sub


    Private Sub CarregaCombosOperadores()
        Dim strSQL As String

        ' Operator codes with a blank first choice. btnNovoCampo_Click requires a non-blank choice
        ' here.
        strSQL = "SELECT TOP 1 Null AS Codigo, '' AS Descricao FROM FixaFiltrosOperadores " & _
                 "UNION SELECT FixaFiltrosOperadores.Codigo, FixaFiltrosOperadores.Descricao FROM FixaFiltrosOperadores Order By Codigo"
        cboOperadores.DataValueField = "Codigo"
        cboOperadores.DataTextField = "Descricao"
        cboOperadores.DataSource = LigacaoFastOLEDB.FastExecReader(strSQL)
        cboOperadores.DataBind()

    End Sub


    Private Sub CarregaCombosCondicao()
        Dim strSQL As String

        ' Condition codes with a blank first choice. A blank choice is saved as Null.
        strSQL = "SELECT TOP 1 Null AS Codigo, '' AS Descricao FROM FixaFiltrosCondicoes " & _
                 "UNION SELECT FixaFiltrosCondicoes.Codigo, FixaFiltrosCondicoes.Descricao FROM FixaFiltrosCondicoes Order By Codigo"
        cboCondicao.DataValueField = "Codigo"
        cboCondicao.DataTextField = "Descricao"
        cboCondicao.DataSource = LigacaoFastOLEDB.FastExecReader(strSQL)
        cboCondicao.DataBind()

    End Sub


    Protected Sub btnNovoCampo_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnNovoCampo.Click
        Dim intAntigoNumero As Integer
        Dim intNovoNumero As Integer
        Dim strSQL As String
        Dim intFiltro As Integer = 0

        ' The filter number comes from the auxiliary code box. A blank box leaves 0, which stops
        ' the insert below.
        If txtCodigoTabelaAuxiliar.Text.Replace("&nbsp;", "") <> "" Then
            intFiltro = Val(txtCodigoTabelaAuxiliar.Text.Replace("&nbsp;", ""))
        End If

        ' A new line needs a saved filter, a field, an operator and a value. Parentheses and
        ' condition are optional and are stored as Null when blank.
        If (intFiltro > 0) And (cboCamposOpcoesFiltros.SelectedValue <> "") And (cboOperadores.SelectedValue <> "") And (txtValorOpcoesFiltros.Text.Replace("&nbsp;", "") <> "") Then

            ' The new line takes the number ProximoNumero gives for Contador among this filter's
            ' lines under the current option.
            intNovoNumero = ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)

            ' The operator combo fills the Condicao column, and the condition combo fills the
            ' Conjuncao column that dropConjuncao also edits. Field and operator values are
            ' inserted as they come from the combos.
            strSQL = "Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Parenteses1, Campo, Condicao, Valor, Parenteses2, Conjuncao)" & _
                     "Values(" & intFiltro & ", " & intNovoNumero & ", " & intEsta_Opcao & ", " & IIf(txtParenteses1.Text.Replace("&nbsp;", "") <> "", "'" & txtParenteses1.Text.Replace("&nbsp;", "").Replace("'", "''") & "'", "Null") & _
                     ", '" & cboCamposOpcoesFiltros.SelectedValue & "', " & cboOperadores.SelectedValue & ", " & "'" & txtValorOpcoesFiltros.Text.Replace("&nbsp;", "").Replace("'", "''") & "', " & _
                     IIf(txtParenteses2.Text.Replace("&nbsp;", "") <> "", "'" & txtParenteses2.Text.Replace("&nbsp;", "").Replace("'", "''") & "'", "Null") & ", " & IIf(cboCondicao.SelectedValue <> "", cboCondicao.SelectedValue, "Null") & ")"

            LigacaoFastOLEDB.FastExecNonQuery(strSQL)


            ' txtContador holds the position the user wants. For example, if the new line gets 5
            ' and the box says 2, the reorder runs with (5, 2). An empty box gives 0.
            If txtContador.Text.Replace("&nbsp;", "") <> "" Then
                intAntigoNumero = Val(txtContador.Text.Replace("&nbsp;", ""))
            End If
            If intNovoNumero <> intAntigoNumero Then

                actualizarOrdemFiltrosOpcoesCampos(intEsta_Opcao, intFiltro, intNovoNumero, intAntigoNumero)

            Else

                ' When the requested position equals the new number, the reorder still runs, with
                ' 0 and 0.
                actualizarOrdemFiltrosOpcoesCampos(intEsta_Opcao, intFiltro, 0, 0)

            End If


            ' Suggests the position right after the line just added.
            txtContador.Text = intNovoNumero + 1

            CarregaGrelhaOpcoesFiltrosCampos(intFiltro)

        End If

    End Sub


    Protected Sub btnAlterarCampo_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnAlterarCampo.Click
        Dim intAntigoNumero As Integer
        Dim intNovoNumero As Integer
        Dim strSQL As String
        Dim strCampo As String
        Dim intFiltro As Integer = 0

        If txtCodigoTabelaAuxiliar.Text.Replace("&nbsp;", "") <> "" Then
            intFiltro = Val(txtCodigoTabelaAuxiliar.Text.Replace("&nbsp;", ""))
        End If

        ' Editing needs a saved filter, a value and a selected grid line.
        If intFiltro > 0 And txtValorOpcoesFiltros.Text.Replace("&nbsp;", "") <> "" And Not grdDadosOpcoesFiltrosCampos.SelectedRow Is Nothing Then

            ' The line being edited is identified by the counter held in lblAccao, not by the grid
            ' row. Val gives 0 for an empty or ";" label.
            intNovoNumero = Val(lblAccao.Text)
            If txtContador.Text.Replace("&nbsp;", "") <> "" Then
                intAntigoNumero = Val(txtContador.Text.Replace("&nbsp;", ""))
            End If

            ' Cell 12 of the selected row holds the field name, the same cell
            ' dropConjuncao_SelectedIndexChanged reads.
            strCampo = grdDadosOpcoesFiltrosCampos.SelectedRow.Cells(12).Text.Replace("&nbsp;", "")


            ' Only the parentheses and the value are updated. The field, operator and condition of
            ' an existing line are kept.
            strSQL = "Update OpcoesFiltrosLinhas Set OpcoesFiltrosLinhas.Parenteses1=" & IIf(txtParenteses1.Text.Replace("&nbsp;", "") <> "", "'" & txtParenteses1.Text.Replace("&nbsp;", "").Replace("'", "''") & "'", "Null") & _
                     ", OpcoesFiltrosLinhas.Valor='" & txtValorOpcoesFiltros.Text.Replace("&nbsp;", "").Replace("'", "''") & "'" & ", OpcoesFiltrosLinhas.Parenteses2=" & IIf(txtParenteses2.Text.Replace("&nbsp;", "") <> "", "'" & txtParenteses2.Text.Replace("&nbsp;", "").Replace("'", "''") & "'", "Null") & _
                     " Where OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Campo='" & strCampo.Replace("'", "''") & "' And OpcoesFiltrosLinhas.Contador=" & intNovoNumero & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao
            LigacaoFastOLEDB.FastExecNonQuery(strSQL)

            If intNovoNumero <> intAntigoNumero Then
                ' If txtContador now asks for a different position, the lines are reordered from
                ' the edited counter to that position.
                actualizarOrdemFiltrosOpcoesCampos(intEsta_Opcao, intFiltro, intNovoNumero, intAntigoNumero)
            End If

            ' After the edit, txtContador is reset to the next free counter, and the editing area
            ' is reopened for the same filter.
            txtContador.Text = ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)

            CarregaGrelhaOpcoesFiltrosCampos(intFiltro)

            OpcoesFiltrosCamposEdicao(True, True, intFiltro)

        End If

    End Sub


    Protected Sub Pesquisar3_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles Pesquisar3.Click

        ' All four search buttons run the same Pesquisar.
        Pesquisar()

    End Sub
    Protected Sub Pesquisar4_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles Pesquisar4.Click

        Pesquisar()

    End Sub

    Protected Sub Pesquisar5_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles Pesquisar5.Click

        Pesquisar()

    End Sub
    Protected Sub Pesquisar6_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles Pesquisar6.Click

        Pesquisar()

    End Sub


End Class
