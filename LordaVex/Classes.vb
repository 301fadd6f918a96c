Imports LordaVex.DAL.OLEDB

Namespace LordaVex.Classes

    ''' <summary>The signed-in user.</summary>
    Public Class login

        Public Property NumeroEmpregado As Long

        ''' <summary>The employee of the session; else the login the web server authenticated (without any
        ''' "DOMAIN\"), matched in Utilizadores and kept in the session.</summary>
        Public Sub getLogin(ByVal strUtilizador As String)
            Dim contexto As HttpContext = HttpContext.Current
            If contexto.Session("NumeroEmpregado") Is Nothing Then
                If strUtilizador = "" Then strUtilizador = contexto.Request.ServerVariables("LOGON_USER") & ""
                strUtilizador = Mid(strUtilizador, InStrRev(strUtilizador, "\") + 1)
                Dim valor As Object = FastExecScalar("Select NumeroEmpregado From Utilizadores Where Login = ?", strUtilizador)
                If valor IsNot Nothing Then contexto.Session("NumeroEmpregado") = CLng(valor)
            End If
            NumeroEmpregado = Val(contexto.Session("NumeroEmpregado") & "")
        End Sub

    End Class

    ''' <summary>The rights of Login on a menu option (table PermissoesUtilizador; administrators have all).</summary>
    Public Class Permissoes

        Public Property Login As login
        Public Property Executar As Boolean
        Public Property Inserir As Boolean
        Public Property Alterar As Boolean
        Public Property Apagar As Boolean
        Public Property Pessoal As Boolean
        Public Property NotPessoal As Boolean
        Public Property utilizadorAdministrador As Boolean
        Public Property strValor As String = ""

        ''' <summary>With strAccao "": loads the rights on intOpcao, and refuses the page (403) when the user may
        ''' not run it and it is the page's own option (the first one checked in the request; a later one only leaves its
        ''' functions off). With an action ("Ler", "Inserir", "Alterar", "Apagar"): -1 when allowed, else 0.</summary>
        Public Function VerificaPermissao(ByVal intOpcao As Integer, ByVal strAccao As String) As Integer
            Dim blnAdministrador As Boolean = Val(FastExecScalar("Select Administrador From Utilizadores Where NumeroEmpregado = ?", Login.NumeroEmpregado) & "") <> 0
            Dim tabela As DataTable = FastExecReader("Select Executar, Inserir, Alterar, Apagar, Pessoal, NotPessoal, Valor From PermissoesUtilizador Where NumeroEmpregado = ? And Opcao = ?", Login.NumeroEmpregado, intOpcao)
            Dim Tem = Function(strColuna As String) blnAdministrador OrElse (tabela.Rows.Count > 0 AndAlso Val(tabela.Rows(0)(strColuna) & "") <> 0)
            If strAccao <> "" Then
                Select Case strAccao
                    Case "Inserir", "Alterar", "Apagar" : Return If(Tem(strAccao), -1, 0)
                    Case Else : Return If(Tem("Executar"), -1, 0)
                End Select
            End If
            utilizadorAdministrador = blnAdministrador
            Executar = Tem("Executar")
            Inserir = Tem("Inserir")
            Alterar = Tem("Alterar")
            Apagar = Tem("Apagar")
            Pessoal = Not blnAdministrador AndAlso Tem("Pessoal")
            NotPessoal = Not blnAdministrador AndAlso Tem("NotPessoal")
            strValor = If(blnAdministrador OrElse tabela.Rows.Count = 0, "", tabela.Rows(0)("Valor") & "")
            Dim blnPagina As Boolean = HttpContext.Current.Items("OpcaoPagina") Is Nothing
            HttpContext.Current.Items("OpcaoPagina") = intOpcao
            If Not Executar AndAlso blnPagina Then
                Dim resposta As HttpResponse = HttpContext.Current.Response
                resposta.Clear()
                resposta.StatusCode = 403
                resposta.Write("Acesso negado")
                resposta.End()
            End If
            Return -1
        End Function

    End Class

End Namespace
