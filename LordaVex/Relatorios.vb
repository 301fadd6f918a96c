Namespace LordaVex

    ''' <summary>The SQL and title of the report a screen shows, kept in the user's session for the print page
    ''' and the export buttons of the next requests.</summary>
    Public Module Relatorios

        ''' <summary>
        ''' Each value sits in the session under "LordaVex." followed by strChave, so these keys
        ''' share one prefix. The getter appends "", so a key never set reads as "" rather than
        ''' Nothing. Variaveis stores its own values through this same property. It needs
        ''' HttpContext.Current with session state, so it works only within a web request.
        ''' </summary>
        Friend Property ValorSessao(ByVal strChave As String) As String
            Get
                Return HttpContext.Current.Session("LordaVex." & strChave) & ""
            End Get
            Set(ByVal strValor As String)
                HttpContext.Current.Session("LordaVex." & strChave) = strValor
            End Set
        End Property

        ''' <summary>
        ''' The SQL the report page runs. LerSQL returns it on a later request of the same session,
        ''' and a new call overwrites it, so the last screen opened wins.
        ''' </summary>
        Public Sub DefinirSQL(ByVal strSql As String)
            ValorSessao("SQL") = strSql
        End Sub

        Public Function LerSQL() As String
            Return ValorSessao("SQL")
        End Function

        Public Sub DefinirSQL2(ByVal strSql As String)
            ValorSessao("SQL2") = strSql
        End Sub

        Public Sub DefinirSQL3(ByVal strSql As String)
            ValorSessao("SQL3") = strSql
        End Sub

        Public Sub DefinirSQL4(ByVal strSql As String)
            ValorSessao("SQL4") = strSql
        End Sub

        Public Sub DefinirSqlFiltro(ByVal strFiltro As String)
            ValorSessao("SqlFiltro") = strFiltro
        End Sub

        Public Sub DefinirTitulo(ByVal strTitulo As String)
            ValorSessao("Titulo") = strTitulo
        End Sub

        Public Function LerTitulo() As String
            Return ValorSessao("Titulo")
        End Function

        ''' <summary>
        ''' The export SQL and its header SQL are kept under keys of their own, so the rows exported
        ''' can differ from the rows printed from LerSQL.
        ''' </summary>
        Public Sub DefinirSQLExportacao(ByVal strSql As String)
            ValorSessao("SQLExportacao") = strSql
        End Sub

        Public Function LerSQLExportacao() As String
            Return ValorSessao("SQLExportacao")
        End Function

        Public Sub DefinirSQLExportacaoHeader(ByVal strSql As String)
            ValorSessao("SQLExportacaoHeader") = strSql
        End Sub

        Public Function LerSQLExportacaoHeader() As String
            Return ValorSessao("SQLExportacaoHeader")
        End Function

    End Module

End Namespace
