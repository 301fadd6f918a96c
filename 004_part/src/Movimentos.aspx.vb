' Declares the server controls and shared values of a page that lists movements in a grid and lets
' the user filter it. The controls fall into groups: six repeated filter slots, a builder for
' filter conditions with its own grids, a main data grid, and grid options for paging. Long lists
' of integer constants name positions, and the page marks itself as needing session state, which
' gives its request read and write access to the session. No procedures appear here, so the flow
' between controls is set wherever their events are handled.
Imports System
Imports System.Web
Imports System.Web.Configuration
Imports System.Web.Caching
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO






Imports ClassFicheirosConfiguracao

Imports ClassImportacao

Imports Microsoft.VisualBasic
Imports LordaVex
Imports LordaVex.FuncoesWeb


Partial Public Class Movimentos
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Every control is declared WithEvents, so a procedure can attach to its events with a Handles
    ''' clause; renaming a field without renaming the matching control ID in the markup leaves that
    ''' field unbound.
    ''' </summary>
    Protected WithEvents TituloMovimentos As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RotuloFiltro As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Although its name suggests a text box, this filter selector is a drop-down list.
    ''' </summary>
    Protected WithEvents txtFiltro As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LabelValor1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each filter slot from 1 to 6 repeats the same set: a label, a value text box, a field
    ''' drop-down, a search button, a hide-search button and a date text box, so a change to one
    ''' slot usually has to be copied to all six.
    ''' </summary>
    Protected WithEvents txtFiltroValor1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cboCampo1 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo1 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo1 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtFiltroData1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabelValor2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFiltroValor2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cboCampo2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo2 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo2 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtFiltroData2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabelValor3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFiltroValor3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cboCampo3 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo3 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo3 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtFiltroData3 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Only slots 3 to 6 have this extra Pesquisar button; slots 1 and 2 have none.
    ''' </summary>
    Protected WithEvents Pesquisar3 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LabelValor4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFiltroValor4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cboCampo4 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo4 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo4 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtFiltroData4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Pesquisar4 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LabelValor5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFiltroValor5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cboCampo5 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo5 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo5 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtFiltroData5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Pesquisar5 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LabelValor6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFiltroValor6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cboCampo6 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo6 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo6 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtFiltroData6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Pesquisar6 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cboArmazensContas As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkInserir As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkAlterardePara As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnImportacaoDados As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlMeiosMateriais As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' The controls from here to btnAlterarCampo form a condition row: an opening parenthesis box,
    ''' then field, operator and value, a closing parenthesis box and a joining condition, with
    ''' buttons to add or change a row in the grid below.
    ''' </summary>
    Protected WithEvents grdDadosOpcoesFiltros As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents RotuloContador As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtContador As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtParenteses1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotulocboCamposOpcoesFiltros As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboCamposOpcoesFiltros As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RotuloOperador As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboOperadores As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RotuloValorOpcoesFiltros As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtValorOpcoesFiltros As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtParenteses2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotuloCondicao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboCondicao As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnNovoCampo As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnAlterarCampo As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents grdDadosOpcoesFiltrosCampos As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlTabelasAuxiliares As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' The options after this grid cover the chosen grid, lines per page, paging position and
    ''' paging type, plus a button to save them.
    ''' </summary>
    Protected WithEvents grdDados As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents RotuloGrelha As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboGrelha As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RotuloLinhasPagina As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtLinhasPagina As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboPaginacaoPosicao As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboPaginacaoTipo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnGravarOpoes As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlOpcoesRodape As Global.System.Web.UI.WebControls.Panel


    ''' <summary>
    ''' VB applies the single As Long clause to the whole list, so all eight values are Long despite
    ''' the int prefix.
    ''' </summary>
    Public intCor0, intCor1, intCor2, intCor3, intCor4, intCor5, intCor6, intCor7 As Long

    'Coleção de feriados
    Public Const MAX_FERIADOS As Integer = 50
    ''' <summary>
    ''' A new page object is built for each request, so this count starts at zero every time unless
    ''' it is set again during that request.
    ''' </summary>
    Public intTotFeriados As Integer

    'MANTER EM SINCRONIA COM AS TABELAS AUXILIARES!!!!
    Public Const OBJ_SAIDAS As Integer = 36
    Public Const OBJ_ENTRADAS As Integer = 37

    '---------------------Objetos Globais---------------------------------
    Dim maxPontosDia As Integer

    '----------------------------------------------------------------------

    Public Const indexData As Integer = 1
    ''' <summary>
    ''' indexDespesa to indexCodigoMaterial run from 3 to 9 with no gaps, and 2, 10 and 11 have no
    ''' name; if these mark column positions, inserting a column shifts every constant after it.
    ''' </summary>
    Public Const indexDespesa As Integer = 3
    Public Const indexReceita As Integer = 4
    Public Const indexSaldo As Integer = 5
    Public Const indexPdf As Integer = 6
    Public Const indexMovimento As Integer = 7
    Public Const indexContador As Integer = 8
    Public Const indexCodigoMaterial As Integer = 9


    Public Const indexTipo As Integer = 12
    Public Const indexIdObjecto As Integer = 13
    Public Const indexNumeroEmpregado As Integer = 14

    ''' <summary>
    ''' The Cpo series numbers the same ideas differently: movement is 7 above but 5 here, counter 8
    ''' against 6, material code 9 against 7 and type 12 against 10, each 2 lower, while date is 1
    ''' against 0. The two series are not interchangeable.
    ''' </summary>
    Public Const indexCpoData As Integer = 0
    Public Const indexCpoMovimento As Integer = 5
    Public Const indexCpoContador As Integer = 6
    Public Const indexCpoCodigoMaterial As Integer = 7
    Public Const indexCpoTipo As Integer = 10

    ''' <summary>
    ''' Each grd value is 4 above its plain value: filter 6 becomes 10, field 8 becomes 12 and
    ''' counter 9 becomes 13. IndexFiltrosFiltro, at 3, has no grd match.
    ''' </summary>
    Public Const IndexFiltrosFiltro As Integer = 3
    Public Const IndexFiltrosCamposFiltro As Integer = 6
    Public Const IndexFiltrosCamposCampo As Integer = 8
    Public Const IndexFiltrosCamposContador As Integer = 9

    Public Const IndexFiltrosCamposgrdFiltro As Integer = 10
    Public Const IndexFiltrosCamposgrdCampo As Integer = 12
    Public Const IndexFiltrosCamposgrdContador As Integer = 13

    ''' <summary>
    ''' The plain import positions run from 2 to 11 with no gaps.
    ''' </summary>
    Public Const IndexImportacaoSeparador As Integer = 2
    Public Const IndexImportacaoCondicao As Integer = 3
    Public Const IndexImportacaoOrdemCampo As Integer = 4
    Public Const IndexImportacaoCampo As Integer = 5
    Public Const IndexImportacaoColuna As Integer = 6
    Public Const IndexImportacaoValorFixo As Integer = 7
    Public Const IndexImportacaoCodigoTabela As Integer = 8
    Public Const IndexImportacaoNumeroFicheiro As Integer = 9
    Public Const IndexImportacaoNomeCampo As Integer = 10

    Public Const IndexImportacaoTipo As Integer = 11

    ''' <summary>
    ''' Table code, file number and type are one lower in the grd series (8 to 7, 9 to 8, 11 to 10),
    ''' but the field goes from 5 to 9, so no single offset maps one series onto the other.
    ''' </summary>
    Public Const IndexImportacaogrdCodigoTabela As Integer = 7
    Public Const IndexImportacaogrdNumeroFicheiro As Integer = 8
    Public Const IndexImportacaogrdCampo As Integer = 9
    Public Const IndexImportacaogrdTipo As Integer = 10

    ''' <summary>
    ''' The grd configuration positions below are one lower than these, with type going from 1 to 0
    ''' and external code from 2 to 1.
    ''' </summary>
    Public Const IndexImportacaoConfiguracaoTipo As Integer = 1
    Public Const IndexImportacaoConfiguracaoCodigoExterno As Integer = 2
    Public Const IndexImportacaoConfiguracaoCodigoMaterial As Integer = 3
    Public Const IndexImportacaoConfiguracaoNumeroEmpregado As Integer = 4

    Public Const IndexImportacaoConfiguracaoCpCodigoMaterial As Integer = 5
    Public Const IndexImportacaoConfiguracaoCpNumeroEmpregado As Integer = 6

    Public Const IndexImportacaoConfiguracaogrdTipo As Integer = 0
    Public Const IndexImportacaoConfiguracaogrdCodigoExterno As Integer = 1


    ''' <summary>
    ''' The material positions skip 3, and the drop-down for the type code (4) comes before the type
    ''' code field itself (6).
    ''' </summary>
    Public Const IndexMeiosMateriaisCodigoMaterial As Integer = 2
    Public Const IndexMeiosMateriaiscboCodigoTipo As Integer = 4
    Public Const IndexMeiosMateriaisCodigoEstrutura As Integer = 5
    Public Const IndexMeiosMateriaisCodigoTipo As Integer = 6
    Public Const IndexMeiosMateriaisUnidades As Integer = 7

    ''' <summary>
    ''' The twelve category codes run from 0 to 11 with no gaps, so the highest, ENTIDADES, is one
    ''' less than the count; a new category added at the end would take 12.
    ''' </summary>
    Public Const SOBRESSELENTES As Integer = 0
    Public Const CONSUMIVEIS As Integer = 1
    Public Const FERRAMENTAS As Integer = 2
    Public Const MATERIASPRIMAS As Integer = 3
    Public Const PRODUTOS As Integer = 4
    Public Const EQUIPAMENTOS As Integer = 5
    Public Const QUOTAS As Integer = 6
    Public Const QUOTASDIVIDA As Integer = 7
    Public Const ENTREGAS As Integer = 8
    Public Const PAGAMENTOS As Integer = 9
    Public Const SALDOS As Integer = 10
    Public Const ENTIDADES As Integer = 11


    ''' <summary>
    ''' Like the other fields, this flag goes back to False on every request because each request
    ''' builds a new page object, so any value that must last across postbacks has to be kept
    ''' elsewhere.
    ''' </summary>
    Private blnTeclaEnter As Boolean

End Class
