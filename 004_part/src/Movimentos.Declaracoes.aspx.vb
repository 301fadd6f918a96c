' Declares the Movimentos page's instance fields, which are created anew with each page object and
' shared by its other members.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex.Utils.Utils
Imports System.Web
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Web.Mail


Partial Public Class Movimentos
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each array spans indexes 0 to 50 by 0 to 1, giving 51 two-column rows.
    ''' </summary>
    Dim Feriados(50, 1) As Object, FeriadosDescricao(50, 1) As String

    Dim intEsta_Opcao As Integer = 38

    Dim Exportacao As New LordaVex.FuncoesWeb.StringWriter
    Dim login As New LordaVex.Classes.login
    Dim permissoes As New LordaVex.Classes.Permissoes
    ''' <summary>
    ''' Separate Permissoes instance, kept apart from permissoes.
    ''' </summary>
    Dim permissoesTabelasAuxiliares As New LordaVex.Classes.Permissoes

    'FiltroCampos
    Dim FiltroValores(6) As String

    Dim admin As Boolean

    ''' <summary>
    ''' Starts empty rather than Nothing until assigned.
    ''' </summary>
    Dim strMoedaSimbolo As String = ""

    Public Sub New()
    End Sub

End Class
