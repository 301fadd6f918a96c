Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex

Partial Public Class RelatorioAnual
    Inherits System.Web.UI.Page


    '-------------------------------------INICIO---------------------------------------------------
    '-                               CÓDIGO GERADO PELO ASSISTENTE DE FORMULÁRIOS                   -
    '----------------------------------------------------------------------------------------------


    '----------------------------------------------------------------------------------------------
    '-                               CÓDIGO GERADO PELO ASSISTENTE DE FORMULÁRIOS                   -
    '--------------------------------------FIM-----------------------------------------------------


    Protected Sub dropConjuncao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If permissoesTabelasAuxiliares.Alterar Then
                'Esta function é executada sempre que o utilizador seleciona uma conjuncao na grelha "OpcoesFiltrosLinhas"
                'Esta function altera a conjuncao na linha correspondente 
                Dim intLinhaContador, intFiltro As Integer
                Dim strCampo, strConjuncao, strSQL As String
                '************************************************************************
                'Obtem dados para alterar na linha seleccionada
                Dim objLinha As GridViewRow = (sender.parent).parent
                intFiltro = Val(objLinha.Cells(IndexFiltrosCamposgrdFiltro).Text)
                strCampo = objLinha.Cells(12).Text
                intLinhaContador = Val(objLinha.Cells(13).Text)
                strConjuncao = CType((objLinha.Cells(1).FindControl("dropConjuncao")), DropDownList).SelectedValue
                '************************************************************************
                'Cria instrução SQL para alterar linha seleccionada
                strSQL = "Update OpcoesFiltrosLinhas Set OpcoesFiltrosLinhas.Conjuncao=" & IIf(strConjuncao = "", "Null", Val(strConjuncao)) & " " & _
                            "Where OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And " & _
                                   "OpcoesFiltrosLinhas.Campo='" & strCampo.Replace("'", "''") & "' And " & _
                                   "OpcoesFiltrosLinhas.Contador=" & intLinhaContador & " And " & _
                                   "OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao & ""
                DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)
                '*********************************************************************
                'Obtem próximo numero de linha de filtro (contador), 
                'Este número é usado para actualizar a "OpcoesFiltrosLinhas.Contador"  - (Próximo numero de linha de filtro)
                'caso se venha a inserir uma linha de filtro
                txtContador.Text = FuncoesWeb.ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)
                '*********************************************************************************
                'Actualiza linhas das opções de filtros de campos no filtro seleccinado
                CarregaGrelhaOpcoesFiltrosCampos(intFiltro)
            Else
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar dados."
                lblMsg.Visible = True
            End If
        Catch ex As Exception
            'ERRO
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub


    Protected Sub btnTabelaAuxiliarNovoFiltro_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnTabelaAuxiliarNovoFiltro.Click
        'Inserir um novo filtro
        '********************************************************
        '*****************************************************************
        'Novo Filtro de opções (Tabela OpcoesFiltros)
        TabelaAuxiliarGravar(True)
        OpcoesFiltrosCamposEdicao(True, False, 0)

        If cboTabela.SelectedValue = "OpcoesFiltros" Then
            CarregaGrelhaOpcoesFiltros()
        End If
    End Sub

    Protected Sub btnTabelaAuxiliarAlterarFiltro_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnTabelaAuxiliarAlterarFiltro.Click
        'Alterar um filtro
        '***********************************************************
        'Guarda dados de tabela auxiliar
        TabelaAuxiliarGravar(False)
        'Actualiza grelha de relatórios e grava dados do formulario
        If cboTabela.SelectedValue = "OpcoesFiltros" Then
            CarregaGrelhaOpcoesFiltros()
        End If
    End Sub


    Protected Sub TabelaAuxiliarGravar(ByVal blnNovoRegisto As Boolean)
        'Função para criar novos registos
        'blnNovoRegisto - passa para a função , Valor boleano para novo registo

        Dim strSQL, strCampoChave, strCodigo, strSQLVerifica1, strSQLVerifica2, strTabela As String
        Dim intNumero As Integer
        Dim datatableNumFil = New DataTable()

        strSQL = ""
        strCodigo = ""
        strCampoChave = ""
        strSQLVerifica2 = ""
        Try
            strTabela = cboTabela.SelectedValue

            If strTabela = "Objectos" Then
                strCodigo = txtNumero.Text
            ElseIf strTabela = "FixaSubsidios" Then
            ElseIf strTabela = "JustificacaoExtras" Then
                intNumero = FuncoesWeb.ProximoNumero("JustificacaoExtra", "JustificacaoExtras", -1, "JustificacaoExtras.JustificacaoExtra < 0", 0, 1)
                strCodigo = intNumero
            ElseIf strTabela = "OpcoesFiltros" Then
                If blnNovoRegisto Then
                    intNumero = FuncoesWeb.ProximoNumero("Filtro", "OpcoesFiltros", 1, "", 0, 1)
                    strCodigo = intNumero
                Else
                    strCodigo = txtTabelaAuxiliarCodigo.Text
                End If
            Else
                strCodigo = txtTabelaAuxiliarCodigo.Text
            End If

            If strCodigo <> "" And txtDescricaoTabelaAuxiliar.Text <> "" Then
                If strTabela = "OpcoesFiltros" Then
                    strCampoChave = "Filtro"
                    strSQLVerifica2 = "Filtro<>0 and Filtro=" & Val(strCodigo) & ""
                ElseIf strTabela = "FixaEstadoCivil" Then
                    strCampoChave = "CodigoEstadoCivil"
                    strSQLVerifica2 = "CodigoEstadoCivil=" & Val(strCodigo) & ""
                ElseIf strTabela = "CodigosPostais" Then
                    strCampoChave = "Codigo"
                    strSQLVerifica2 = "Codigo='" & strCodigo.Replace("'", "''") & "'"
                Else
                    strCampoChave = "Codigo"
                    strSQLVerifica2 = "Codigo=" & Val(strCodigo) & ""
                End If

                'Verifica se já existe o registo
                strSQLVerifica1 = "Select " & strCampoChave & " From [" & strTabela.Replace("]", "]]") & "] Where " & strSQLVerifica2 & ""
                Dim strChave As String = CType(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar(strSQLVerifica1), String)
                If lblAccao.Text = "" Then lblAccao.Text = ";"

                If strChave <> Nothing Then
                    'Actualiza o registo
                    strSQL = "Update [" & strTabela.Replace("]", "]]") & "] Set Descricao = '" & txtDescricaoTabelaAuxiliar.Text.Replace("'", "''") & "'"
                    If strTabela = "Objectos" Then
                        strSQL = strSQL & ", Numero=" & Val(txtNumero.Text)
                    ElseIf strTabela = "FixaSubsidios" Then

                    ElseIf strTabela = "OpcoesFiltros" Then
                        strSQL = strSQL & ", Ordenacao='" & cboCampo1Ordenacao.SelectedValue.Replace("'", "''") & "'"
                    End If
                    strSQL = strSQL & " Where " & strCampoChave & " = " & IIf(strTabela = "CodigosPostais", "'" & strChave.Replace("'", "''") & "'", strChave) & ""
                Else
                    If strTabela <> "FixaSubsidios" Then
                        'Nao existe. . . então insere um novo registo
                        If strTabela = "Objectos" Then
                            'Proximo Codigo do Objecto
                            strCodigo = FuncoesWeb.ProximoNumero("IdObjecto", "Objectos", 1, "", 0, 1)
                        End If

                        strSQL = "Insert Into [" & strTabela.Replace("]", "]]") & "](" & strCampoChave & ", Descricao"
                        If strTabela = "Objectos" Then
                            strSQL = strSQL & ", TipoObjecto, Numero"
                        End If
                        If strTabela = "JustificacaoExtras" Then
                            strSQL = strSQL & ", TipoHora"
                        End If
                        If strTabela = "OpcoesFiltros" Then
                            strSQL = strSQL & ", Opcao, Web, Ordenacao"
                        End If
                        strSQL = strSQL & ")"
                        If strTabela = "OpcoesFiltros" Then
                            strSQL = strSQL & " Values(" & intNumero & ", '" & txtDescricaoTabelaAuxiliar.Text.Replace("'", "''") & "', " & intEsta_Opcao & ", 1, '" & cboCampo1Ordenacao.SelectedValue.Replace("'", "''") & "'"
                        Else
                            strSQL = strSQL & " Values('" & txtTabelaAuxiliarCodigo.Text.Replace("'", "''") & "', '" & txtDescricaoTabelaAuxiliar.Text.Replace("'", "''") & "'"
                        End If
                        strSQL = strSQL & ")"
                    End If
                End If
                DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)
            ElseIf txtDescricaoTabelaAuxiliar.Text = "" Then
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "É necessário indicar uma descrição."
                lblMsg.Visible = True
            End If

            If strTabela = "FixaSubsidios" Then
            Else
                CarregaGrelhaTabelasAuxiliares()
            End If
        Catch ex As Exception
            'ERRO
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Private Sub CarregaCombosCamposOpcoesFiltros(ByVal intOpcao As Integer)
        'Combos Contém os campos da opção
        Dim strCampoDescricao, strSQL, strLingua, strDescricao As String
        '**************************************************

        '**************************************************

        'Idioma 
        strLingua = ""
        strDescricao = CType(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("SELECT Idioma From logUtilizadores Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado") & ")") & "", String)

        strCampoDescricao = "Case When OpcoesCampos.Descricao" & strDescricao & " Is Null Then OpcoesCampos.Descricao Else OpcoesCampos.Descricao" & strDescricao & " End"
        strSQL = "SELECT TOP 1 Null AS Campo, '' AS Descricao FROM OpcoesCampos " & _
                 "UNION SELECT OpcoesCampos.Campo, " & strCampoDescricao & " As Descricao"

        strSQL = strSQL & " FROM OpcoesCampos"
        strSQL = strSQL & " Where OpcoesCampos.Opcao = " & intOpcao & " And Not (OpcoesCampos.Campo Like '%Notas')"
        strSQL = strSQL & " Order By Campo"

        cboCamposOpcoesFiltros.DataValueField = "Campo"
        cboCamposOpcoesFiltros.DataTextField = "Descricao"
        cboCamposOpcoesFiltros.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)
        cboCamposOpcoesFiltros.DataBind()
    End Sub

    Private Sub CarregaCombosCamposOrdenacao()
        'Combos Contém os campos de ordenação
        Dim strCampoDescricao, strSQL, strWhere, strDescricao, strSQLOrdenacao As String
        '**************************************************
        'Idioma 
        strWhere = ""
        strWhere = strWhere & "OpcoesCampos.Campo Like '%NumeroEmpregado' Or OpcoesCampos.Campo Like '%Nome'"
        strDescricao = CType(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("SELECT Idioma From logUtilizadores Where Contador = (SELECT Max(Contador) As Num FROM logUtilizadores WHERE logUtilizadores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado") & ")") & "", String)
        '**************************************************
        strCampoDescricao = "Case When OpcoesCampos.Descricao" & strDescricao & " Is Null Then OpcoesCampos.Descricao Else OpcoesCampos.Descricao" & strDescricao & " End"
        strSQL = "SELECT TOP 1 Null AS Campo, '' AS Descricao FROM OpcoesCampos " & _
                 "UNION SELECT OpcoesCampos.Campo, " & strCampoDescricao & " As Descricao"

        strSQL = strSQL & " FROM OpcoesCampos"
        strSQL = strSQL & " Where OpcoesCampos.Opcao = " & intEsta_Opcao & IIf(strWhere <> "", " And (" & strWhere & ")", "")
        strSQL = strSQL & " Order By Campo"

        cboCampo1Ordenacao.DataValueField = "Campo"
        cboCampo1Ordenacao.DataTextField = "Descricao"
        cboCampo1Ordenacao.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)
        cboCampo1Ordenacao.DataBind()

        'Carrega conteúdos para os filtros
        '**************************************************
        strSQLOrdenacao = CType(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select OpcoesFiltros.Ordenacao from OpcoesFiltros Where OpcoesFiltros.Filtro=" & Val(txtTabelaAuxiliarCodigo.Text)) & "", String)
        cboCampo1Ordenacao.SelectedValue = strSQLOrdenacao
        '**************************************************
    End Sub


    Private Sub CarregaCombosOperadores()
        'Obtem as opções: >=, <=, <...='
        Dim strSQL As String
        '************************************
        strSQL = "SELECT TOP 1 Null AS Codigo, '' AS Descricao FROM FixaFiltrosOperadores " & _
                 "UNION SELECT FixaFiltrosOperadores.Codigo, FixaFiltrosOperadores.Descricao FROM FixaFiltrosOperadores Order By Codigo"
        cboOperadores.DataValueField = "Codigo"
        cboOperadores.DataTextField = "Descricao"
        cboOperadores.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)
        cboOperadores.DataBind()
    End Sub

    Private Sub CarregaCombosCondicao()
        Dim strSQL As String
        '************************************
        strSQL = "SELECT TOP 1 Null AS Codigo, '' AS Descricao FROM FixaFiltrosCondicoes " & _
                 "UNION SELECT FixaFiltrosCondicoes.Codigo, FixaFiltrosCondicoes.Descricao FROM FixaFiltrosCondicoes Order By Codigo"
        cboCondicao.DataValueField = "Codigo"
        cboCondicao.DataTextField = "Descricao"
        cboCondicao.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)
        cboCondicao.DataBind()
    End Sub

    Protected Sub btnNovoCampo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNovoCampo.Click
        'Insere novo registo no filtro
        ' cboTabela.SelectedValue    - Contém a selecção da lista de tabelas auxiliares
        'intEsta_Opcao              - Contém o identificador da opção seleccionada (Valor de uma coluna da tabela Funcionarios)
        '**************************************************************************************************
        Dim intNovoContador, intLinhaContador, intFiltro As Integer
        Dim strSQL As String
        '**************************************************************************************************
        'caso não venha código a erro "Conversionfailed"
        If txtTabelaAuxiliarCodigo.Text.Replace("&nbsp;", "") <> "" Then intFiltro = Val(txtTabelaAuxiliarCodigo.Text.Replace("&nbsp;", ""))
        If intFiltro > 0 And cboCamposOpcoesFiltros.SelectedValue <> "" And _
           cboOperadores.SelectedValue <> "" And txtValorOpcoesFiltros.Text.Replace("&nbsp;", "") <> "" Then
            '*********************************************************************************
            'Obtem próximo numero de linha de filtro (contador), e guarda na coluna "OpcoesFiltrosLinhas.Contador"  - (Próximo numero de linha de filtro)
            intNovoContador = FuncoesWeb.ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)
            '*********************************************************************************
            'Insere nova linha de campo de filtro
            strSQL = "Insert into OpcoesFiltrosLinhas(Filtro, Contador, Opcao, Parenteses1, Campo, Condicao, Valor, Parenteses2, Conjuncao)" & _
                         "Values(" & intFiltro & ", " & intNovoContador & ", " & intEsta_Opcao & ", " & IIf(txtParenteses1.Text.Replace("&nbsp;", "") <> "", "'" & txtParenteses1.Text.Replace("&nbsp;", "").Replace("'", "''") & "'", "Null") & _
                                 ", '" & cboCamposOpcoesFiltros.SelectedValue.Replace("'", "''") & "', " & Val(cboOperadores.SelectedValue) & _
                                 ", '" & txtValorOpcoesFiltros.Text.Replace("&nbsp;", "").Replace("'", "''") & "', " & IIf(txtParenteses2.Text.Replace("&nbsp;", "") <> "", "'" & txtParenteses2.Text.Replace("&nbsp;", "").Replace("'", "''") & "'", "Null") & _
                                 ", " & IIf(cboCondicao.SelectedValue <> "", Val(cboCondicao.SelectedValue), "Null") & ")"
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)
            '*********************************************************************************
            'Obtem o numero de linha de campo de filtro antes da inserção, para caso o valor seja -1 (Novo registo)
            If txtContador.Text.Replace("&nbsp;", "") <> "" Then intLinhaContador = Val(txtContador.Text.Replace("&nbsp;", ""))
            If intNovoContador <> intLinhaContador Then
                'Ordena linhas de filtros
                'intEsta_Opcao   - Variável da Opção
                'intFiltro       - Número do filtro a alterar
                'intNovoContador - Contador que está em cada linha do filtro (é o no coluna "Contador" (OpcoesFiltrosLinhas.Contador))
                FuncoesWeb.actualizarOrdemFiltrosOpcoesCampos(intEsta_Opcao, intFiltro, intNovoContador, intLinhaContador)
            Else
                'Actualiza linhas das linhas dos campos com os operadores
                'intEsta_Opcao   - Variável da Opção
                'intFiltro       - Número do filtro a alterar
                FuncoesWeb.actualizarOrdemFiltrosOpcoesCampos(intEsta_Opcao, intFiltro, 0, 0)
            End If
            '*********************************************************************************
            'Incrementa contador na caixa de texto para a edição de linhas
            txtContador.Text = intNovoContador + 1
            '*****************************************
            'Carrega grelha de campos de filtros
            CarregaGrelhaOpcoesFiltrosCampos(intFiltro)
        End If
    End Sub

    Protected Sub btnAlterarCampo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAlterarCampo.Click
        'Altera linha para o filtro "cboTabela.SelectedValue" - Opção "intEsta_Opcao"
        '**************************************************************************************************
        Dim intFiltro, intNovoContador, intLinhaContador As Integer
        Dim strCampoDB, strSQL As String
        '**************************************************************************************************
        If txtTabelaAuxiliarCodigo.Text.Replace("&nbsp;", "") <> "" Then intFiltro = Val(txtTabelaAuxiliarCodigo.Text.Replace("&nbsp;", ""))
        If intFiltro > 0 And txtValorOpcoesFiltros.Text.Replace("&nbsp;", "") <> "" And Not grdDadosOpcoesFiltrosCampos.SelectedRow Is Nothing Then
            '*********************************************************************************
            'Obtem o número de linha antigo - "Val(lblAccao.Text)"
            'Obtem o próximo número de linha de filtro (contador), e guarda na variável "intNovoContador"  - (Próximo numero de linha de filtro)
            intLinhaContador = Val(lblAccao.Text)
            If txtContador.Text.Replace("&nbsp;", "") <> "" Then intNovoContador = Val(txtContador.Text.Replace("&nbsp;", ""))
            '*********************************************************************************
            'Prepara SQL de alteração de uma linha de filtro
            strCampoDB = grdDadosOpcoesFiltrosCampos.SelectedRow.Cells(12).Text.Replace("&nbsp;", "")
            '*********************************************************************************
            '*********************************************************************************
            'Prepara o SQL para a actualização dos campos de filtro na linha seleccionada
            strSQL = "Update OpcoesFiltrosLinhas Set OpcoesFiltrosLinhas.Parenteses1=" & _
                        IIf(txtParenteses1.Text.Replace("&nbsp;", "") <> "", "'" & txtParenteses1.Text.Replace("&nbsp;", "").Replace("'", "''") & "'", "Null") & _
                        ", OpcoesFiltrosLinhas.Valor='" & txtValorOpcoesFiltros.Text.Replace("&nbsp;", "").Replace("'", "''") & "'" & _
                        ", OpcoesFiltrosLinhas.Parenteses2=" & _
                        IIf(txtParenteses2.Text.Replace("&nbsp;", "") <> "", "'" & txtParenteses2.Text.Replace("&nbsp;", "").Replace("'", "''") & "'", "Null") & _
                        " Where OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Campo='" & strCampoDB.Replace("'", "''") & "' And OpcoesFiltrosLinhas.Contador=" & intLinhaContador & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao & ""
            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSQL)
            '*********************************************************************************
            'Ordena linhas de filtros
            'intEsta_Opcao - Variável da Opção
            'intFiltro     - Número do filtro a alterar
            'intNovoContador - Contador que está em cada linha do filtro
            If intLinhaContador <> intNovoContador Then
                'Ordena linhas de filtros
                'intEsta_Opcao   - Variável da Opção
                'intFiltro       - Número do filtro a alterar
                'intNovoContador - Contador que está em cada linha do filtro (é o no coluna "Contador" (OpcoesFiltrosLinhas.Contador))
                FuncoesWeb.actualizarOrdemFiltrosOpcoesCampos(intEsta_Opcao, intFiltro, intLinhaContador, intNovoContador)
            End If
            '*********************************************************************************
            'Obtem próximo numero de linha de filtro (contador), e actuliza caixa de texto "txtContador" (Próximo numero de linha de filtro)
            txtContador.Text = FuncoesWeb.ProximoNumero("Contador", "OpcoesFiltrosLinhas", 1, "OpcoesFiltrosLinhas.Filtro=" & intFiltro & " And OpcoesFiltrosLinhas.Opcao=" & intEsta_Opcao, 0, 1)
            '*********************************************************************************
            'Actualiza linhas do filtro
            CarregaGrelhaOpcoesFiltrosCampos(intFiltro)
            '*********************************************************************************
            ' Activa botões
            OpcoesFiltrosCamposEdicao(True, True, intFiltro)
        End If
    End Sub


    Protected Sub Pesquisar3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar3.Click
        Pesquisar()
    End Sub
    Protected Sub Pesquisar4_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar4.Click
        Pesquisar()
    End Sub
    Protected Sub Pesquisar5_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar5.Click
        Pesquisar()
    End Sub
    Protected Sub Pesquisar6_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar6.Click
        Pesquisar()
    End Sub

End Class
