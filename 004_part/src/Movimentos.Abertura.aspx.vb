' Checks the signed-in user's permissions, sets up export and print buttons, and formats amounts
' with the default currency symbol on every request. On the first request, if the user may execute
' the option, it applies that employee's saved grid settings for filter 0 and fills the filter and
' warehouse/account combos. It then loads the grid; otherwise it shows a warning.
#Region "Imports"
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB
Imports LordaVex.DAL.OLEDB.LigacaoOLEDB
Imports LordaVex.FuncoesWeb

#End Region

Partial Public Class Movimentos
    Inherits System.Web.UI.Page

#Region "Controlos"

#End Region 'Controlos

#Region "Declarações Globais"



#End Region 'Declarações Globais

#Region "Page Load"

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        login.getLogin("")

        permissoes.Login = login
        permissoes.VerificaPermissao(95, "")

        permissoesTabelasAuxiliares.Login = login
        permissoesTabelasAuxiliares.VerificaPermissao(63, "")

        btnExcel.Visible = permissoes.VerificaPermissao(100, "Ler")
        btnWord.Visible = permissoes.VerificaPermissao(102, "Ler")

        ' Appending "" turns a null result into an empty string. A symbol S becomes " S", ready to
        ' append after amounts, while an empty result stays empty.
        strMoedaSimbolo = FastExecScalar("Select Moedas.Simbolo From Moedas Where MoedaDefault=-1") & ""
        If strMoedaSimbolo <> "" Then
            strMoedaSimbolo = " " & strMoedaSimbolo
        End If

        ' Val of an empty or missing setting gives 0, so the print button keeps the same window.
        ' Only values of 3 or more open it in a new one.
        If Val(FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "") >= 3 Then
            btnImprimir.OnClientClick = "target='_blank'"
        End If

        lblMsg.Visible = False

        ' Saved grid settings are applied only on the first request; postbacks keep the values
        ' already on the page.
        If Not Page.IsPostBack Then
            If permissoes.Executar Then

                Dim NumeroFiltro As Integer = 0
                CarregaCombosFiltros(NumeroFiltro)

                ' A stored 0 means the employee has no saved page size. It then falls back to menu
                ' option 403, and to 20 if that is also absent.
                Dim LinhasPagina As Integer = LerCampoTabela("OpcoesFiltrosLinhasValores", "LinhasPagina", "OpcoesFiltrosLinhasValores.Filtro = " & NumeroFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado"), "0")
                If LinhasPagina = 0 Then
                    LinhasPagina = LerCampoTabela("FixaOpcoesMenus", "LinhasPagina", "OpcaoMenu=403", "20")
                End If
                txtLinhasPagina.Text = LinhasPagina
                grdDados.PageSize = LinhasPagina

                cboPaginacaoPosicao.SelectedValue = CInt(LerCampoTabela("OpcoesFiltrosLinhasValores", "PaginacaoPosicao", "OpcoesFiltrosLinhasValores.Filtro = " & NumeroFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado"), "0"))
                grdDados.PagerSettings.Position = cboPaginacaoPosicao.SelectedValue

                cboPaginacaoTipo.SelectedValue = CInt(LerCampoTabela("OpcoesFiltrosLinhasValores", "PaginacaoTipo", "OpcoesFiltrosLinhasValores.Filtro = " & NumeroFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado"), "3"))
                grdDados.PagerSettings.Mode = cboPaginacaoTipo.SelectedValue

                cboGrelha.SelectedValue = CInt(LerCampoTabela("OpcoesFiltrosLinhasValores", "Grelha", "OpcoesFiltrosLinhasValores.Filtro = " & NumeroFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado"), "0"))

                ' Value 0 maps to vertical lines and 1 to horizontal; any other value draws both.
                grdDados.GridLines = IIf(cboGrelha.SelectedValue = 0, GridLines.Vertical, IIf(cboGrelha.SelectedValue = 1, GridLines.Horizontal, GridLines.Both))

                CarregaCombosArmazensContas()

                ' The grid loads after PageSize and the pager settings are set, so the first
                ' rendering uses them.
                CarregaGrelha()

                OcultarActivarBotoes(0)
            Else
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para executar esta opção."
                lblMsg.Visible = True
            End If 'permissoes.Executar
        End If 'Not Page.IsPostBack
    End Sub
#End Region 'Page Load

End Class
