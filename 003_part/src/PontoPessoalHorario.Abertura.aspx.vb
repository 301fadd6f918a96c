' Code-behind for a page that lists per-employee schedule and absence records in a grid and can
' open one record for editing. On the first load it checks login and permissions, then it reads
' any edit request from the query string, checks that the record's month is open, loads the filter
' combos and applies the user's saved grid layout. After that it fills the grid, and in edit mode
' it also fills the employee, schedule and absence combos. The login must be assigned to
' permissoes before any permission check runs.
Imports System.Drawing.Color
Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB

Partial Public Class PontoPessoalHorario
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim datRefe As Date
        Dim blnEdita As Boolean
        Dim intFiltro As Integer
        Dim intLinhasPagina As Integer
        Dim strMsg As String = ""

        login.getLogin("")
        ' permissoes needs the login assigned here before any VerificaPermissao call below.
        permissoes.Login = login

        'Verificar permissões
        permissoes.VerificaPermissao(62, "")

        ' Each export button is shown only when its own permission grants read access.
        btnExcel.Visible = permissoes.VerificaPermissao(100, "Ler")
        btnOpenOffice.Visible = permissoes.VerificaPermissao(101, "Ler")
        btnWord.Visible = permissoes.VerificaPermissao(102, "Ler")

        ' Versao3_5 is set True when VersaoBase is 3.5 or higher; a value of 3.4 gives False.
        Versao3_5 = (CDbl(LerCampoTabela("sisConfiguracaoGeral", "VersaoBase", "Codigo=1", 0)) >= 3.5)

        ' Appending "" turns a null result into an empty string, and Val of that is 0, so the
        ' print button opens a new window only when ImprimirLogo is 3 or more.
        If (Val(LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "") >= 3) Then
            btnImprimir.OnClientClick = "target='_blank'"
        End If


        ' The message label starts hidden on every request and is shown only by the branches
        ' below.
        lblMsg.Visible = False

        If Not Page.IsPostBack Then
            If permissoes.Executar Then
                intFiltro = 0
                If permissoes.Alterar Then
                    If Request("acc") = "e" Then
                        'Edição de valor
                        blnEdita = True
                        'Carrega valores
                        txtDataVigor.Text = Request("DataHoraEdicao")
                        ' The same date is passed as both range limits. A result of 2 cancels edit
                        ' mode and shows the returned message instead of the edit panel.
                        If ValidaMesAberto(FormataStrData(txtDataVigor.Text, "#"), FormataStrData(txtDataVigor.Text, "#"), strMsg) = 2 Then
                            lblMsg.Text = strMsg
                            lblMsg.Visible = True
                            blnEdita = False
                        Else
                            pnlEdit.Visible = True
                            cboNumeroEmpregado.SelectedValue = Request("EmpregadoEdicao")
                            ' The employee and index controls are locked so the edited record's
                            ' key cannot change.
                            cboNumeroEmpregado.Enabled = False
                            btnIndex.Visible = False
                            cboNome.SelectedValue = Request("EmpregadoEdicao")
                            cboHorario.SelectedValue = Request("HorarioEdicao")
                            cboFalta.SelectedValue = Request("FaltaEdicao")

                            intFiltro = Request("Filtro")
                            ' Keeps the original key as employee;date;schedule;absence, in that
                            ' order.
                            lblAccao.Text = Request("EmpregadoEdicao") & ";" & Request("DataHoraEdicao") & ";" & Request("HorarioEdicao") & ";" & Request("FaltaEdicao")
                        End If

                    End If

                End If


                ' Val of a missing or empty parameter is 0, so without an employee the filter
                ' always resets to 0.
                If Val(Request("EmpregadoEdicao")) = 0 Then 'Se empregado carrega valores e não está em filtro de valores pode ajudar na velocidade de carregamento
                    intFiltro = 0
                    CarregaCombosFiltros(intFiltro)
                Else
                    CarregaCombosFiltros(intFiltro)
                End If

                ' This is the saved row count for this user and filter. If it is 0, the default
                ' for the menu option is used, which falls back to 20.
                intLinhasPagina = LerCampoTabela("OpcoesFiltrosLinhasValores", "LinhasPagina", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "0") 'Cada utilizador pode escolher o aspecto de visualização da grelha
                If intLinhasPagina = 0 Then
                    intLinhasPagina = LerCampoTabela("FixaOpcoesMenus", "LinhasPagina", "OpcaoMenu=" & intEsta_OpcaoMenu, "20")
                End If
                txtLinhasPagina.Text = intLinhasPagina
                grdDados.PageSize = intLinhasPagina

                cboPaginacaoPosicao.SelectedValue = CInt(LerCampoTabela("OpcoesFiltrosLinhasValores", "PaginacaoPosicao", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "0"))
                grdDados.PagerSettings.Position = cboPaginacaoPosicao.SelectedValue

                cboPaginacaoTipo.SelectedValue = CInt(LerCampoTabela("OpcoesFiltrosLinhasValores", "PaginacaoTipo", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "3"))
                grdDados.PagerSettings.Mode = cboPaginacaoTipo.SelectedValue

                cboGrelha.SelectedValue = CInt(LerCampoTabela("OpcoesFiltrosLinhasValores", "Grelha", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "0"))

                ' 0 gives vertical lines, 1 gives horizontal lines, and any other value (for
                ' example 2) gives both.
                grdDados.GridLines = IIf(cboGrelha.SelectedValue = 0, GridLines.Vertical, IIf(cboGrelha.SelectedValue = 1, GridLines.Horizontal, GridLines.Both))

                ChkAusencias.Checked = True
                If blnEdita Then
                    ' A reference date is used only while edit mode is still valid, meaning the
                    ' month check did not return 2.
                    datRefe = FormataStrData(Request("DataHoraEdicao"), "#")
                Else
                    datRefe = Nothing
                End If
                CarregaGrelha(0, datRefe, False, False)

                If blnEdita Then
                    ' The edit combos are loaded after the grid, for the employee that was locked
                    ' above.
                    CarregaCombosPessoal(lblIndex.Text, Val(cboNumeroEmpregado.SelectedValue))
                    CarregaComboHorario()
                    CarregaComboFalta(0)
                End If
            Else
                ' Without Executar permission, only this notice is shown and no data is loaded.
                lblMsg.ForeColor = Blue
                lblMsg.Text = "Aviso: Não tem permissão para executar esta opção."
                lblMsg.Visible = True
            End If
        End If

    End Sub

End Class
