' Holds the page's fields, which are created with each new instance of the page and so do not
' carry over between requests: an export writer, six text fields, a login object, four separate
' Permissoes objects and a filter array.
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports LordaVex.FuncoesWeb
Imports LordaVex.FuncoesWebControlos
Imports LordaVex.UserInterFace
Imports LordaVex.Classes

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    Public Sub New()
    End Sub

#Region "DeclaraVAriaveisSTRCompilado"


    ''' <summary>
    ''' Fully qualified so this stays the LordaVex.FuncoesWeb writer and not System.IO.StringWriter,
    ''' even if System.IO is imported later.
    ''' </summary>
    Dim Exportacao As LordaVex.FuncoesWeb.StringWriter = New LordaVex.FuncoesWeb.StringWriter()

    ''' <summary>
    ''' Only txtCampo1 is public, and the others are private. All six start as empty strings rather
    ''' than Nothing.
    ''' </summary>
    Public txtCampo1 As String = ""
    Dim txtCampo2 As String = ""
    Dim txtCampo3 As String = ""
    Dim txtCampo4 As String = ""
    Dim txtCampo5 As String = ""
    Dim txtCampo6 As String = ""

#End Region



#Region "DeclaraVariaveisClasses"

    Dim login As New LordaVex.Classes.login
    Dim permissoesPonto As New LordaVex.Classes.Permissoes
    Dim permissoesTabAuxiliares As New LordaVex.Classes.Permissoes
    Dim permissoesFaltas As New LordaVex.Classes.Permissoes
    Dim permissoesExtras As New LordaVex.Classes.Permissoes

#End Region

    ''' <summary>
    ''' New String(6) sets the upper bound, so the array has seven elements, indexed 0 through 6,
    ''' and each is Nothing until assigned.
    ''' </summary>
    Dim FiltroValores() As String = New String(6) {}

End Class
