' Declares per-page state for this report page: a fixed menu option number, login and permission
' objects, and a codes string.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page
    'OBJETOS DE CONTROLE DE ACESSO
    Protected intEsta_OpcaoMenu As Integer = 401
    ''' <summary>
    ''' Field initializers create fresh login and permission objects for each page instance.
    ''' </summary>
    Dim login As New LordaVex.Classes.login
    Dim permissoes As New LordaVex.Classes.Permissoes
    Dim strCodigosFaltaCompensacao As String = ""

End Class
