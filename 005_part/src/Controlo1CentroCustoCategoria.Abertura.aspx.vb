Imports LordaVex
Imports System.Web
Imports System.Web.UI

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Both labels are hidden on every request, postbacks included, so a message only shows
        ' when this request sets it again. The processing notice at the end turns lblMsg back on.
        lblMsg.Visible = False
        lblMsgFaltasExtras.Visible = False

        'Obter a Identificação, Nome e Login do utilizador actual
        '############################################################
        login.getLogin("")
        ' All four permission objects share this one login object, so getLogin must run before any
        ' VerificaPermissao call.
        permissoesPonto.Login = login
        permissoesTabAuxiliares.Login = login
        permissoesFaltas.Login = login
        permissoesExtras.Login = login
        '############################################################

        'Permissões para Páginas de Utilizador
        '############################################################
        intEsta_Opcao = 110  'Opção da Página de Utilizador Deste Programa
        permissoesPonto.VerificaPermissao(52, "")  'Opção da Página de Ponto das Permissões deste Programa
        permissoesTabAuxiliares.VerificaPermissao(63, "")  'Opção da Página de Tabelas Auxiliares das Permissões deste Programa
        permissoesFaltas.VerificaPermissao(54, "")  'Opção da Página de Controlo de Faltas das Permissões deste Programa
        permissoesExtras.VerificaPermissao(55, "")  'Opção da Página de Controlo de Extras das Permissões deste Programa
        '############################################################

        'Configurar Cores Grelha de Créditos
        '############################################################
        InicializarCoresValidacao()
        dtDataInicioProcessamento = Variaveis.LerDataInicioProcessamento
        For Each r As DataRow In LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader("Select CodigoFalta From Faltas Where TipoFalta=?", 4).Rows : strCodigosFaltaCompensacao &= IIf(strCodigosFaltaCompensacao = "", "(", ",") & r(0) : Next
        If strCodigosFaltaCompensacao <> "" Then strCodigosFaltaCompensacao &= ")"
        If FuncoesWeb.TemCampo("FixaTiposHora", "Meses") Then lblPeriodicidadeCompensacao.Text = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select FixaTiposHora.Meses From FixaTiposHora Where FixaTiposHora.TipoHora=?", 6) & "")
        '############################################################

        blnOcultarHoras = FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Horas'", -1)
        ' The last argument is the value used when no row matches. Here -1 converts to True, so a
        ' field with no setting is hidden. Like '%Turnos' matches any field name ending in Turnos.
        blnOcultarTurnos = FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Turnos'", -1)


        '### Botões de Processar
        lnkProcessar.Visible = permissoesPonto.VerificaPermissao(53, "Alterar") And (lblNumeroEmpregado.Text <> "")


        Dim blnFiltroDefault As Boolean
        Dim Hora As Date

        If Not Page.IsPostBack Then


            ' Filter 0 is the default filter. Every setting below is read for this filter and the
            ' employee number held in Session.
            Dim intFiltro As Integer = 0

            'chama para carregar a combo dos filtros. isto é p apresentar a informação do filtro default
            CarregaCombosFiltros(intFiltro)


            'Primeiro obtem o nº de linhas definido para o filtro escolhido
            Dim nLinhas As Integer = FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores", "LinhasPagina", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "0")

            'Se não tiver definido o nº de linhas para o filtro atual (0), então obter o valor para o tipo global dessa opção / menu.
            'Este caso surge quando é definido um novo filtro
            If nLinhas = 0 Then
                ' For example, a new filter reads 0 for itself, then takes menu option 401's
                ' value, or 20 if that is not set either.
                nLinhas = FuncoesWeb.LerCampoTabela("FixaOpcoesMenus", "LinhasPagina", "OpcaoMenu=401", "20")
            End If

            ' The same row count goes to all six grids, so switching views keeps the page size.
            txtLinhasPagina.Text = nLinhas
            grdDadosCentroCusto.PageSize = nLinhas
            grdDadosCentrosCusto.PageSize = nLinhas
            grdDadosCategorias.PageSize = nLinhas
            grdDadosPessoal.PageSize = nLinhas
            grdDadosFaltasExtras.PageSize = nLinhas
            grdDadosFaltasExtrasPonto.PageSize = nLinhas

            cboPaginacaoPosicao.SelectedValue = CInt(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores", "PaginacaoPosicao", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "0"))
            ' Pager position and mode are applied only to grdDadosCentroCusto. The other grids
            ' keep their markup settings.
            grdDadosCentroCusto.PagerSettings.Position = cboPaginacaoPosicao.SelectedValue

            ' A stored value must match an item already in the combo. Setting SelectedValue to a
            ' value not in the list throws.
            cboPaginacaoTipo.SelectedValue = CInt(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores", "PaginacaoTipo", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "2"))

            cboVisualizacao.SelectedValue = CInt(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores", "Visualizacao", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "1"))
            grdDadosCentroCusto.PagerSettings.Mode = cboPaginacaoTipo.SelectedValue

            Dim blnFiltroOmissao As Boolean = CInt(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores", "FiltroDefault", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado"), "0"))
            ChkFiltroporOmissao.Checked = blnFiltroOmissao


            If blnFiltroDefault Then
                Hora = FuncoesWeb.FormataStrData(Request.Item("DataHoraEdicao"), "#")
            End If

            ' Views 3 and 4 use Pesquisar2 and all others use Pesquisar. The search runs only on
            ' first load.
            If cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4" Then
                Pesquisar2()
            Else
                Pesquisar()
            End If

        End If


        ' This runs on every request, so the notice stays while event type 12 or 13 has a nonzero
        ' Contador.
        If CDbl(FuncoesWeb.LerCampoTabela("sisEventos", "Contador", "sisEventos.TipoEvento In(12,13)", 0)) <> 0 Then
            ' Appending "" turns a null result into an empty string, so " Situação: " is added
            ' only when there is text.
            Dim strSituacao As String = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Situacao From sisEventos Where sisEventos.TipoEvento In(12,13)") & ""
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Está a ser executado um processamento para alguns empregados. Aguarde um pouco sff..." & IIf(strSituacao <> "", " Situação: ", "") & strSituacao
            lblMsg.Visible = True
        End If

    End Sub

End Class
