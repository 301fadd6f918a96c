Imports LordaVex.FuncoesWeb

Partial Public Class PontoPessoalHorario
    Inherits System.Web.UI.Page

    '''<summary>
    '''Controlo Label5.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo Label1.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltro.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltro As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo LabelValor1.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents LabelValor1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor1.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroValor1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo txtFiltroData1.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroData1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo LabelValor2.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents LabelValor2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor2.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroValor2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo txtFiltroData2.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroData2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo LabelValor3.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents LabelValor3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor3.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroValor3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo txtFiltroData3.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroData3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo Pesquisar3.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents Pesquisar3 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo LabelValor4.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents LabelValor4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor4.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroValor4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo txtFiltroData4.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroData4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo Pesquisar4.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents Pesquisar4 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo LabelValor5.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents LabelValor5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor5.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroValor5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo txtFiltroData5.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroData5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo Pesquisar5.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents Pesquisar5 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo LabelValor6.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents LabelValor6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor6.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroValor6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo txtFiltroData6.
    '''</summary>
    '''<remarks>
    '''Campo Auto-gerado.
    '''Para modificar, mova a declaração do campo do ficheiro de Conceção para o ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFiltroData6 As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents txtCodigoTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotuloDescricao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDescricaoTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotuloCpo3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtcpo3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotuloCpo4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtcpo4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnCor As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents RotuloCpo5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtcpo5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RotuloCpo6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtcpo6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lnkGravar2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancelar2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents grdDadosCores As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents grdDadosTabelasAuxiliares As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlTabelasAuxiliares As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblIndex As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents RotuloGrelha As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboGrelha As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RotuloLinhasPagina As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtLinhasPagina As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboPaginacaoPosicao As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cboPaginacaoTipo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnGravarOpoes As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlOpcoesRodape As Global.System.Web.UI.WebControls.Panel

#Region "Declarações Globais. "
    ''' <summary>
    ''' ASP.NET creates a new page object for each request, so no value kept in these fields
    ''' survives a postback. Anything needed across requests must be stored elsewhere, such as view
    ''' state or session.
    ''' </summary>
    Public intEsta_Opcao As Integer = 15
    Public intEsta_OpcaoMenu As Integer = 408
    ''' <summary>
    ''' These eight Long fields start at 0 on each request until assigned.
    ''' </summary>
    Public intCor0 As Long
    Public intCor1 As Long
    Public intCor2 As Long
    Public intCor3 As Long
    Public intCor4 As Long
    Public intCor5 As Long
    Public intCor6 As Long
    Public intCor7 As Long
    Public Const MAX_FERIADOS As Integer = 50
    ''' <summary>
    ''' Visual Basic array bounds are upper limits, so this is 51 rows (0 to 50) by 2 columns (0 to
    ''' 1), 102 cells in all. Every cell is Nothing until filled. Raising MAX_FERIADOS grows every
    ''' holiday array declared from it.
    ''' </summary>
    Public Feriados(MAX_FERIADOS, 1) As Object
    ''' <summary>
    ''' This has the same 51 by 2 shape as Feriados, so one index pair can address both arrays. Keep
    ''' both declared from MAX_FERIADOS so their sizes stay equal.
    ''' </summary>
    Public FeriadosDescricao(MAX_FERIADOS, 1) As String
    ''' <summary>
    ''' This count starts at 0 on every request. It is independent of the array size, so code
    ''' reading Feriados must bound itself by both this count and MAX_FERIADOS.
    ''' </summary>
    Public intTotFeriados As Integer
    Public strSqlFiltro As String
    ''' <summary>
    ''' This field starts as an empty string, while strSqlFiltro and strFiltroData start as Nothing.
    ''' Calling a string method on either of those two before it is assigned throws
    ''' NullReferenceException, although joining them with &amp; treats Nothing as empty.
    ''' </summary>
    Public strFiltroCentroCusto As String = ""
    ''' <summary>
    ''' This starts False on each request until assigned.
    ''' </summary>
    Public PermissoesPorCC As Boolean
    ''' <summary>
    ''' Until assigned, both dates hold Date.MinValue, not Nothing, so a check for an unset date
    ''' must compare against that value.
    ''' </summary>
    Public dtDataIniFiltro As Date
    Public dtDataFimFiltro As Date
    Public strFiltroData As String
    ''' <summary>
    ''' This object is built on every request, even on one that never exports.
    ''' </summary>
    Public Exportacao As New LordaVex.FuncoesWeb.StringWriter
    ''' <summary>
    ''' This field is declared with Dim, so it is private to this class, unlike the Public fields
    ''' around it. It starts False.
    ''' </summary>
    Dim Versao3_5 As Boolean
#End Region

#Region "Variaveis de Instancia"
    Private login As New LordaVex.Classes.login
    Private permissoes As New LordaVex.Classes.Permissoes
    ''' <summary>
    ''' These four are private and hold zero on every request until code in this class sets them.
    ''' </summary>
    Dim maxPontosDia As Integer
    Dim NumeroDiasMes As Integer
    Dim PrimeiroDiaMes As Integer
    Dim NumColunas As Integer
    ''' <summary>
    ''' These are fixed positions, not names looked up at run time, so they go stale silently if the
    ''' leading columns are reordered. If that happens, change them together with NumColunasID.
    ''' </summary>
    Public Const IndexNumeroEmpregado As Integer = 1
    Public Const IndexAno As Integer = 4
    Public Const IndexMes As Integer = 5
    Public Const IndexTipo As Integer = 6
    ''' <summary>
    ''' These constants cover seven leading positions, 0 to 6, and IndexTipo at 6 is the last one
    ''' that fits. Positions 0, 2 and 3 have no named constant here.
    ''' </summary>
    Public Const NumColunasID As Integer = 7
#End Region

    ''' <summary>
    ''' The field initializers above run inside this constructor, before its empty body. So every
    ''' request builds a new login, Permissoes and StringWriter, and resets intEsta_Opcao to 15 and
    ''' intEsta_OpcaoMenu to 408.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
