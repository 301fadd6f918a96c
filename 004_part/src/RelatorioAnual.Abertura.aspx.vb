' Prepares the annual report page on every request: checks the user's report and auxiliary-table
' permissions, reads the default currency symbol and print setting, and only on the first request
' by a user with execute permission fills the filter combos and grid.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB
Imports LordaVex.FuncoesWeb

Partial Public Class RelatorioAnual
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Login.getLogin("")
        permissoes.Login = Login
        permissoes.VerificaPermissao(DAL.TabelaPermissoes.MenuRelatorioAnual, "")
        permissoesTabelasAuxiliares.Login = Login
        permissoesTabelasAuxiliares.VerificaPermissao(DAL.TabelaPermissoes.Menu_TabelasAuxiliaresRelatorios, "")

        ' Appending "" turns a null scalar into an empty string; a non-empty symbol gets a leading
        ' space, so "€" becomes " €".
        strMoedaSimbolo = FastExecScalar("Select Moedas.Simbolo From Moedas Where MoedaDefault=-1") & ""
        If strMoedaSimbolo <> "" Then
            strMoedaSimbolo = " " & strMoedaSimbolo
        End If

        ' Val gives 0 for an empty or non-numeric setting, so only a level of 3 or more sets the
        ' print button's client click to target a new window.
        If Val(FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "") >= 3 Then
            btnImprimir.OnClientClick = "target='_blank'"
        End If

        If Not Page.IsPostBack AndAlso permissoes.Executar Then
            Dim intFiltros As Int32 = 0
            CarregaCombosFiltros(intFiltros)

            Dim LinhasPagina As Integer = CInt(LerCampoTabela("OpcoesFiltrosLinhasValores", "LinhasPagina", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltros & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "0"))

            ' A per-user value of 0 (also the default when no row is read) falls back to menu
            ' option 403's value, and then to 20.
            If LinhasPagina = 0 Then
                'PARA CASO NAO EXISTA LINHAS DE FILTROS POR CAUSA DA NOVA CONSTRAINT
                LinhasPagina = CInt(LerCampoTabela("FixaOpcoesMenus", "LinhasPagina", "OpcaoMenu=403", "20"))
            End If

            CarregaGrelha()
            OcultarActivarBotoes(False)
        End If

    End Sub

End Class
