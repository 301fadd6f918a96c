' Declares the server state of a web page: the controls it binds from markup, colour values,
' visibility flags, and several runs of fixed integer positions whose names group them as centre
' and category totals, personal rows, absences and extras, schedules and schedule periods. ASP.NET
' builds a new instance of the page for each request, so the instance fields here start at their
' defaults on every request, including postbacks, and lose their values when it ends. The
' constants are shared by all instances, and the compiler copies their values into the code that
' reads them. Changing one therefore means recompiling every user of it.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each WithEvents field is set by the page framework to the markup control whose ID matches
    ''' the field name. WithEvents lets Handles clauses attach event handlers to that control. If a
    ''' field is renamed but the markup ID is not, the field stays Nothing and its handlers never
    ''' fire.
    ''' </summary>
    Protected WithEvents TituloPontoIndividual As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RotuloFiltro As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LabelValor1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboCampo1 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo1 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo1 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LabelValor2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboCampo2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo2 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo2 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LabelValor3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboCampo3 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo3 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo3 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Pesquisar3 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LabelValor4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboCampo4 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo4 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo4 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Pesquisar4 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LabelValor5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboCampo5 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo5 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo5 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Pesquisar5 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LabelValor6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboCampo6 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo6 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo6 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Pesquisar6 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkProcessar As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnPontoPessoal As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkTrabalhoPrevistoEfectuado As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkHorarios As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkTabelasAuxiliares As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblPeriodicidadeCompensacao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMsg3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RotuloTituloOpcoesCampos As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TxtCampoColunaOpcoesCampos As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lnkOpcoesCamposGravar As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkOpcoesCamposSair As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents grdDadosOpcoesCampos As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlOpcoesCampos As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RotuloTabela As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboTabela As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RotuloCodigoTabelaAuxiliar As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtCodigoTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotuloDescricaoTabelaAuxiliar As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDescricaoTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotuloTurnosMes As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtTurnosMesTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' These Long fields start at 0 on every request, because each request gets a fresh page
    ''' instance. Code that reads a colour must run after the code that assigns it within the same
    ''' request.
    ''' </summary>
    Public lngCor0 As Long
    Public lngCor1 As Long
    Public lngCor2 As Long
    Public lngCor3 As Long
    Public lngCor4 As Long
    Public lngCor5 As Long
    Public lngCor6 As Long
    Public lngCor7 As Long

    'Tabela Auxiliar
    Public lngCor30 As Long
    ''' <summary>
    ''' This run continues the numbering at 30 rather than 8, so it does not sit next to the 0 to 7
    ''' run.
    ''' </summary>
    Public lngCor31 As Long
    Public lngCor32 As Long
    Public lngCor33 As Long
    Public lngCor34 As Long
    Public lngCor35 As Long

    Public strCamposPonto As String
    Public intEsta_Opcao As Int32 ' página que será utilizada para armazenar as opções do utilizador relativamente a opções 

    ''' <summary>
    ''' The Ocultar flags default to False on each request, so everything they govern counts as
    ''' shown until code in that request sets a flag to True.
    ''' </summary>
    Public blnOcultarHoras As Boolean
    Public blnOcultarTurnos As Boolean
    Public blnOcultarNumeroTurnosPrevistos As Boolean
    Public blnOcultarHorasNormaisEfectuadas As Boolean
    Public blnOcultarHorasTotaisEfectuadas As Boolean
    Public blnOcultarConfirmacaoFalta As Boolean
    Public blnOcultarCodigoExtra As Boolean
    Public blnOcultarJustificacaoExtra As Boolean


    'Constante entre as chamadas da página
    Public Const IndexDescCentroCusto As Integer = 1
    Public Const IndexDescCategoria As Integer = 2
    Public Const IndexNome As Integer = 3
    Public Const IndexHorasTeoricas As Integer = 4
    Public Const IndexHorasPrevistas As Integer = 5
    Public Const IndexHorasEfectuadas As Integer = 6
    Public Const IndexTurnosTeoricos As Integer = 7
    Public Const IndexTurnosPrevistos As Integer = 8
    Public Const IndexTurnosEfectuados As Integer = 9
    Public Const IndexValidado As Integer = 10
    Public Const IndexTipo As Integer = 11
    Public Const IndexCentroCusto As Integer = 12
    Public Const IndexCategoria As Integer = 13
    Public Const IndexNumeroEmpregado As Integer = 14
    Public Const IndexcpoValidado As Integer = 15

    ''' <summary>
    ''' The six Campo positions are consecutive, so field n sits at IndexPessoalCampo1 + n - 1. For
    ''' example, field 4 gives 2 + 3 = 5, which equals IndexPessoalCampo4.
    ''' </summary>
    Public Const IndexPessoalCampo1 As Integer = 2
    Public Const IndexPessoalCampo2 As Integer = 3
    Public Const IndexPessoalCampo3 As Integer = 4
    Public Const IndexPessoalCampo4 As Integer = 5
    Public Const IndexPessoalCampo5 As Integer = 6
    Public Const IndexPessoalCampo6 As Integer = 7
    ''' <summary>
    ''' The run continues without gaps from 8 to 16 after the last Campo position (7). Inserting a
    ''' new column here means shifting every later constant by one.
    ''' </summary>
    Public Const IndexPessoalValidado As Integer = 8
    Public Const indexPessoalTipo As Integer = 9
    Public Const indexPessoalCentroCusto As Integer = 10
    Public Const indexPessoalCategoria As Integer = 11
    Public Const IndexPessoalNumeroEmpregado As Integer = 12
    Public Const IndexPessoalcpoValidado As Integer = 13
    Public Const IndexPessoalTotalMinutosFalta As Integer = 14
    Public Const IndexPessoalFolgaPrimeiraSemana As Integer = 15
    Public Const IndexPessoalFolgaUltimaSemana As Integer = 16

    ''' <summary>
    ''' Unlike its neighbours, this is an ordinary instance field, not a constant. It is 0 on each
    ''' request until code assigns it, so it must be set before it is used as a position.
    ''' </summary>
    Public IndexPessoalDetalheTurnosHorario As Integer
    Public IndexPessoalDetalheTurnosRegistados As Integer


    'Constante entre as chamadas da página
    Public Const Index2HorasTeoricas As Integer = 2
    ''' <summary>
    ''' From HorasTeoricas through Tipo, each Index2 value is exactly 2 lower than its counterpart
    ''' in the first run. For example, IndexHorasTeoricas is 4 and Index2HorasTeoricas is 2, and
    ''' IndexTipo is 11 while Index2Tipo is 9. From CentroCusto onward the two runs no longer keep
    ''' that offset.
    ''' </summary>
    Public Const Index2HorasPrevistas As Integer = 3
    Public Const Index2HorasEfectuadas As Integer = 4
    Public Const Index2TurnosTeoricos As Integer = 5
    Public Const Index2TurnosPrevistos As Integer = 6
    Public Const Index2TurnosEfectuados As Integer = 7
    Public Const Index2Validado As Integer = 8
    Public Const Index2Tipo As Integer = 9
    Public Const Index2CentroCusto As Integer = 10
    Public Const Index2Categoria As Integer = 10
    Public Const Index2NumeroEmpregado As Integer = 10
    Public Const Index2cpoValidado As Integer = 11
    Public Const Index2cpoTotalMinutosFalta As Integer = 12


    ''' <summary>
    ''' Positions 1 to 23 are consecutive, with one name per position.
    ''' </summary>
    Public Const IndexFaltasExtrasNumeroEmpregado As Integer = 1
    Public Const IndexFaltasExtrasNome As Integer = 2
    Public Const IndexFaltasExtrasDia As Integer = 3
    Public Const IndexFaltasExtrasData As Integer = 4
    Public Const IndexFaltasExtrasIniFalta As Integer = 5
    Public Const IndexFaltasExtrasFimFalta As Integer = 6
    Public Const IndexFaltasExtrasHorasFalta As Integer = 7
    Public Const IndexFaltasExtrasFalta As Integer = 8
    Public Const IndexFaltasExtrasConfirmacao As Integer = 9
    Public Const IndexFaltasExtrasIniExtra As Integer = 10
    Public Const IndexFaltasExtrasFimExtra As Integer = 11
    Public Const IndexFaltasExtrasHorasExtra As Integer = 12
    Public Const IndexFaltasExtrasExtra As Integer = 13
    Public Const IndexFaltasExtrasJustificacao As Integer = 14
    Public Const IndexFaltasExtrasValidado As Integer = 15
    Public Const IndexFaltasExtrasNotas As Integer = 16
    Public Const IndexFaltasExtrasCodigoFalta As Integer = 17
    Public Const IndexFaltasExtrasConfirmacaoFalta As Integer = 18
    Public Const IndexFaltasExtrasCodigoExtra As Integer = 19
    Public Const IndexFaltasExtrasCodigoJustificacao As Integer = 20
    Public Const IndexFaltasExtrasTipoHora As Integer = 21
    Public Const IndexFaltasExtrasDataInicio As Integer = 22
    Public Const IndexFaltasExtrascpoValidado As Integer = 23


    ''' <summary>
    ''' These values have gaps (0, 2, then 10 to 15). From CodigoFalta to DataInicio, each one is 7
    ''' lower than the same name in the run above: 17 becomes 10 and 22 becomes 15. NumeroEmpregado
    ''' and Data differ by 1 and 2 instead, so no single offset converts between the two runs.
    ''' </summary>
    Public Const IndexFaltasExtrasgrdNumeroEmpregado As Integer = 0
    Public Const IndexFaltasExtrasgrdData As Integer = 2
    Public Const IndexFaltasExtrasgrdCodigoFalta As Integer = 10
    Public Const IndexFaltasExtrasgrdConfirmacaoFalta As Integer = 11
    Public Const IndexFaltasExtrasgrdCodigoExtra As Integer = 12
    Public Const IndexFaltasExtrasgrdCodigoJustificacao As Integer = 13
    Public Const IndexFaltasExtrasgrdTipoHora As Integer = 14
    Public Const IndexFaltasExtrasgrdDataInicio As Integer = 15

    ' dados para inserir nas faltas ou extras
    Public Const IndexFaltasExtrasPontoData As Integer = 1
    ''' <summary>
    ''' This run numbers 1 to 13 with no gaps.
    ''' </summary>
    Public Const IndexFaltasExtrasPontoHorarioPrevisto As Integer = 2
    Public Const IndexFaltasExtrasPontoNumeroTurnosPrevistos As Integer = 3
    Public Const IndexFaltasExtrasPontoHorarioRealizado As Integer = 4
    Public Const IndexFaltasExtrasPontoHorasNormaisEfectuadas As Integer = 5
    Public Const IndexFaltasExtrasPontoHorasTotaisEfectuadas As Integer = 6
    Public Const IndexFaltasExtrasPontoFalta As Integer = 7
    Public Const IndexFaltasExtrasPontoConfirmacao As Integer = 8
    Public Const IndexFaltasExtrasPontoExtra As Integer = 9
    Public Const IndexFaltasExtrasPontoJustificacao As Integer = 10
    Public Const IndexFaltasExtrasPontoValidado As Integer = 11
    Public Const IndexFaltasExtrasPontoNotas As Integer = 12
    Public Const IndexFaltasExtrasPontoPdf As Integer = 13
    ''' <summary>
    ''' The e_ positions reuse numbers already taken in the run above. For example, 6 is both
    ''' PontoHorasTotaisEfectuadas and Pontoe_NumeroEmpregado, so a value from one run cannot stand
    ''' for a name in the other. The sequence also skips 13 and 14 before e_Data at 15.
    ''' </summary>
    Public Const IndexFaltasExtrasPontoe_NumeroEmpregado As Integer = 6
    Public Const IndexFaltasExtrasPontoe_CodigoFalta As Integer = 7
    Public Const IndexFaltasExtrasPontoe_ConfirmacaoFalta As Integer = 8
    Public Const IndexFaltasExtrasPontoe_CodigoExtra As Integer = 9
    Public Const IndexFaltasExtrasPontoe_CodigoJustificacao As Integer = 10
    Public Const IndexFaltasExtrasPontoe_TipoHora As Integer = 11
    Public Const IndexFaltasExtrasPontoe_DataInicio As Integer = 12
    Public Const IndexFaltasExtrasPontoe_Data As Integer = 15

    'dados na grelha
    Public Const IndexFaltasExtrasPontogrdNumeroEmpregado As Integer = 14
    Public Const IndexFaltasExtrasPontogrdCodigoFalta As Integer = 15
    Public Const IndexFaltasExtrasPontogrdConfirmacaoFalta As Integer = 16
    Public Const IndexFaltasExtrasPontogrdCodigoExtra As Integer = 17
    Public Const IndexFaltasExtrasPontogrdCodigoJustificacao As Integer = 18
    Public Const IndexFaltasExtrasPontogrdTipoHora As Integer = 19
    Public Const IndexFaltasExtrasPontogrdDataInicio As Integer = 20
    Public Const IndexFaltasExtrasPontogrdValidado As Integer = 21
    Public Const IndexFaltasExtraspontogrdHorasFalta As Integer = 22
    Public Const IndexFaltasExtrasPontogrdData As Integer = 23
    Public Const indexFaltasExtrasPontogrdIdObjecto As Integer = 24


    'Constante entre as chamadas da página
    Public Const IndexPontoNumeroEmpregado As Integer = 1
    Public Const IndexPontoNome As Integer = 2

    'Tabela Auxiliar
    'Constante entre as chamadas da página
    Public Const IndexHorariosDescHorario As Integer = 1
    Public Const IndexHorariosTipo As Integer = 2
    Public Const IndexHorariosIntervaloActualizarHorario As Integer = 3
    Public Const IndexHorariosPontoActualizarHorario As Integer = 4
    Public Const IndexHorariosHoraInicioDia As Integer = 5
    Public Const IndexHorariosHoraFimDia As Integer = 6
    Public Const IndexHorariosInicioFimDiaAutomatico As Integer = 7
    Public Const IndexHorariosToleranciaDia As Integer = 8
    Public Const IndexHorariosHorasSemanais As Integer = 9
    Public Const IndexHorariosUnidadeTempo As Integer = 10
    Public Const IndexHorariosHorasTurno As Integer = 11
    Public Const IndexHorariosAbreviatura As Integer = 12
    Public Const IndexHorariosCor As Integer = 13
    Public Const IndexHorariosCodigoHorario As Integer = 14
    Public Const IndexHorariosCodigoUnidadeTempo As Integer = 15

    'Constante entre as chamadas da página
    Public Const IndexHorariosPeriodosDiaDeSemana As Integer = 1
    Public Const IndexHorariosPeriodosTipoPeriodo As Integer = 2
    Public Const IndexHorariosPeriodosHoraInicio As Integer = 3
    Public Const IndexHorariosPeriodosDiaProcInicio As Integer = 4
    Public Const IndexHorariosPeriodosToleranciaInicio As Integer = 5
    Public Const IndexHorariosPeriodosHoraFim As Integer = 6
    Public Const IndexHorariosPeriodosDiaProcFim As Integer = 7
    Public Const IndexHorariosPeriodosToleranciaFim As Integer = 8
    Public Const IndexHorariosPeriodosMinHoras As Integer = 9
    Public Const IndexHorariosPeriodosMaxHoras As Integer = 10
    Public Const IndexHorariosPeriodosCodigoDiaDeSemana As Integer = 11
    Public Const IndexHorariosPeriodosCodigoTipoPeriodo As Integer = 12
    Public Const IndexHorariosPeriodosCodigoHorario As Integer = 13

    ''' <summary>
    ''' This and the following private fields are reset on every request: numbers to 0 and the
    ''' Boolean to False. Any value they need must be computed again during that request.
    ''' </summary>
    Private maxPontosDia As Integer

    Private NumColunas As Integer
    Private UltimaColunaExtras As Integer
    Private UltimaColunaFaltas As Integer
    ''' <summary>
    ''' Starts as False on each request.
    ''' </summary>
    Private RefrescarGrelha As Boolean

    ''' <summary>
    ''' The initializer runs each time a page instance is built, so every request starts with four
    ''' underscores here. Because this is a field and not a constant, code can replace the value for
    ''' the rest of that request.
    ''' </summary>
    Private strHoraVazia As String = "____"
    ''' <summary>
    ''' Holds DateTime.MinValue until assigned in the current request.
    ''' </summary>
    Private dtDataInicioProcessamento As DateTime ' guardar o dia actual para posicionar logo na página
    ''' <summary>
    ''' Starts as Nothing on each request until code assigns it.
    ''' </summary>
    Private strCodigosFaltaCompensacao As String
End Class
