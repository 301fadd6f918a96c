' Declares the state behind an ASP.NET page that implements IRequiresSessionState, so each request
' gets read-write session access. It holds the protected WithEvents control fields, public working
' fields for colours, holidays, filter values and export output, private login and permission
' objects, and many integer constants that name column positions. The constructor is empty, so all
' setup comes from field initializers, which run each time a page instance is built. Option Strict
' Off allows late binding and implicit narrowing conversions, which the Object-typed Feriados
' matrix relies on.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.Mail
Imports LordaVex.FuncoesWeb
Imports LordaVex.FuncoesDatas
Imports RVReportAgent3_5.Funcoes
Imports System.Data.OleDb
Imports System.Web.Hosting
Imports LordaVex.Classes

Partial Public Class RelatorioAnual
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' ASP.NET fills each of these fields with the markup control whose ID matches the field name.
    ''' WithEvents lets handler methods attach to their events through Handles clauses.
    ''' </summary>
    Protected WithEvents RotuloFiltro As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFiltro As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LabelValor1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFiltroValor1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cboCampo1 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo1 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOcultarPesquisarCampo1 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtFiltroData1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabelValor2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFiltroValor2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cboCampo2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPesquisarCampo2 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents RotuloInserir As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnNovoRegisto As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents RotuloAlterar As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnAlterarRegisto As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkCancelar As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents RotuloTabela As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboTabela As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RotuloCodigoTabelaAuxiliar As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtTabelaAuxiliarCodigo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotuloNumero As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNumero As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotuloDescricao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDescricaoTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lnkTabelaAuxiliarGravar As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents btnTabelaAuxiliarNovoFiltro As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnTabelaAuxiliarAlterarFiltro As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkTabelaAuxiliarSair As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents RotuloOrdenacao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboCampo1Ordenacao As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents grdDadosTabelasAuxiliares As Global.System.Web.UI.WebControls.GridView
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
    Protected WithEvents lblTituloRelatorio As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAnoRelatorio As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTituloPrevisao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAnoPrevisao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDadosRelatorio As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents grdDadosContaPrazo As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlDados As Global.System.Web.UI.WebControls.Panel

    ''' <summary>
    ''' The eight Long colour fields start at 0 and are set by no initializer.
    ''' </summary>
    Public intCor0 As Long
    Public intCor1 As Long
    Public intCor2 As Long
    Public intCor3 As Long
    Public intCor4 As Long
    Public intCor5 As Long
    Public intCor6 As Long
    Public intCor7 As Long

    ''' <summary>
    ''' In VB a declared bound is an upper index, so (MAX_FERIADOS, 1) gives indexes 0..50 by 0..1.
    ''' That is 51 rows of 2 cells, or 102 elements per matrix.
    ''' </summary>
    Public Const MAX_FERIADOS As Integer = 50
    Public Feriados(MAX_FERIADOS, 1) As Object ' Esta matriz destina-se a calcular a data de vencimento a partir da data de emissao
    Public FeriadosDescricao(MAX_FERIADOS, 1) As String ' Descricao de feriados - feriados moveis
    ''' <summary>
    ''' Starts at 0.
    ''' </summary>
    Public intTotFeriados As Integer
    ''' <summary>
    ''' The bound 6 gives seven slots, indexes 0 to 6, each starting as Nothing.
    ''' </summary>
    Public FiltroValores(6) As String
    ''' <summary>
    ''' strSqlFiltro and strFiltroData start as Nothing, not as an empty string.
    ''' </summary>
    Public strSqlFiltro As String
    ''' <summary>
    ''' Unassigned Date fields hold Date.MinValue.
    ''' </summary>
    Public dtDataIniFiltro As Date
    Public dtDataFimFiltro As Date
    Public strFiltroData As String

    ''' <summary>
    ''' This is a field with an initializer, not a Const, so each page instance starts at 120 and
    ''' may change it.
    ''' </summary>
    Public intEsta_Opcao As Integer = 120
    ''' <summary>
    ''' OBJ_ATA, OBJ_CONVOCATORIA and OBJ_RELATORIO are the distinct values 4, 5 and 6.
    ''' </summary>
    Public Const OBJ_ATA As Integer = 4
    Public Const OBJ_CONVOCATORIA As Integer = 5

    Public Const OBJ_RELATORIO As Integer = 6
    ''' <summary>
    ''' A new writer is created for every page instance. Because ASP.NET builds a page object per
    ''' request, output never carries over between requests.
    ''' </summary>
    Public Exportacao As New LordaVex.FuncoesWeb.StringWriter

    ''' <summary>
    ''' Dim at class level makes these fields Private. permissoes and permissoesTabelasAuxiliares
    ''' are two separate Permissoes instances.
    ''' </summary>
    Dim login As New LordaVex.Classes.login
    Dim permissoes As New Permissoes
    Dim permissoesTabelasAuxiliares As New Permissoes
    Dim maxPontosDia As Integer
    Public strMoedaSimbolo As String = ""

    ''' <summary>
    ''' Relatorio positions run 3 through 8 without gaps. The Previsao set below shares 3, 4 and 5
    ''' but has no TipoMovimento, so its CodigoMaterial and Data are one lower (6 and 7 instead of 7
    ''' and 8).
    ''' </summary>
    Public Const indexRelatorioDespesa As Integer = 3
    Public Const indexRelatorioReceita As Integer = 4
    Public Const indexRelatorioTipo As Integer = 5
    Public Const indexRelatorioTipoMovimento As Integer = 6
    Public Const indexRelatorioCodigoMaterial As Integer = 7
    Public Const indexRelatorioData As Integer = 8

    ''' <summary>
    ''' Only positions 0 and 2 are named; position 1 has no constant.
    ''' </summary>
    Public Const indexContaPrazoTipo As Integer = 0
    Public Const indexContaPrazoReceita As Integer = 2

    Public Const indexPrevisaoDespesa As Integer = 3
    Public Const indexPrevisaoReceita As Integer = 4
    Public Const indexPrevisaoTipo As Integer = 5
    Public Const indexPrevisaoCodigoMaterial As Integer = 6
    Public Const indexPrevisaoData As Integer = 7

    ''' <summary>
    ''' Each grd variant is one less than its plain Previsao counterpart. For example, Tipo is 5 and
    ''' grdTipo is 4, and Data is 7 and grdData is 6.
    ''' </summary>
    Public Const indexPrevisaogrdTipo As Integer = 4
    Public Const indexPrevisaogrdCodigoMaterial As Integer = 5
    Public Const indexPrevisaogrdData As Integer = 6

    Public Const indexPagamentosTipo As Integer = 0
    Public Const indexPagamentosAnual As Integer = 2
    Public Const indexPagamentosPrestacao As Integer = 3
    Public Const indexPagamentosCodigoMaterial As Integer = 4
    Public Const indexPagamentosData As Integer = 5

    ''' <summary>
    ''' The same one-lower offset holds for Pagamentos: CodigoMaterial 4 becomes grdCodigoMaterial
    ''' 3, and Data 5 becomes grdData 4.
    ''' </summary>
    Public Const indexPagamentosgrdCodigoMaterial As Integer = 3
    Public Const indexPagamentosgrdData As Integer = 4
    ''' <summary>
    ''' Cpo positions are 0, 4, 6 and 9. The EditCpo set below keeps Data at 0 and Tipo at 9 but
    ''' moves Movimento to 5 and CodigoMaterial to 7.
    ''' </summary>
    Public Const indexCpoData As Integer = 0
    Public Const indexCpoMovimento As Integer = 4
    Public Const indexCpoCodigoMaterial As Integer = 6
    Public Const indexCpoTipo As Integer = 9
    ''' <summary>
    ''' Edit positions cover 1, 3 to 9, 12 and 13. Positions 0, 2, 10 and 11 have no name.
    ''' </summary>
    Public Const indexEditData As Integer = 1
    Public Const indexEditDespesa As Integer = 3
    Public Const indexEditReceita As Integer = 4
    Public Const indexEditSaldo As Integer = 5
    Public Const indexEditPdf As Integer = 6
    Public Const indexEditMovimento As Integer = 7
    Public Const indexEditContador As Integer = 8
    Public Const indexEditCodigoMaterial As Integer = 9
    Public Const indexEditIdObjecto As Integer = 12

    Public Const indexEditNumeroEmpregado As Integer = 13

    ''' <summary>
    ''' Contador has a position only in the EditCpo set, at 6, between Movimento 5 and
    ''' CodigoMaterial 7.
    ''' </summary>
    Public Const indexEditCpoData As Integer = 0
    Public Const indexEditCpoMovimento As Integer = 5
    Public Const indexEditCpoContador As Integer = 6
    Public Const indexEditCpoCodigoMaterial As Integer = 7
    Public Const indexEditCpoTipo As Integer = 9
    ''' <summary>
    ''' The grd variants sit four above the plain ones: CamposCampo 8 becomes grdCampo 12, and
    ''' CamposContador 9 becomes grdContador 13.
    ''' </summary>
    Public Const IndexFiltrosFiltro As Integer = 3
    Public Const IndexFiltrosCamposFiltro As Integer = 6
    Public Const IndexFiltrosCamposCampo As Integer = 8
    Public Const IndexFiltrosCamposContador As Integer = 9
    Public Const IndexFiltrosCamposgrdCampo As Integer = 12
    Public Const IndexFiltrosCamposgrdContador As Integer = 13

    ''' <summary>
    ''' Private and unassigned, so it starts as False for every page instance.
    ''' </summary>
    Private blnTeclaEnter As Boolean

    ''' <summary>
    ''' Field initializers run when New is called, before its empty body. That is how intEsta_Opcao
    ''' becomes 120 and how Exportacao, login and both Permissoes objects are created.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
