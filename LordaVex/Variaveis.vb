Imports LordaVex.DAL.OLEDB

Namespace LordaVex

    ''' <summary>Values a screen leaves for the print page (the user's session) and general settings.</summary>
    Public Module Variaveis

        Public Sub DefinirintFiltro(ByVal intFiltro As Integer)
            ValorSessao("intFiltro") = intFiltro
        End Sub

        Public Function LerintFiltro() As Integer
            Return Val(ValorSessao("intFiltro"))
        End Function

        Public Function LerOcultarExtrasFaltasWeb() As Boolean
            Return Val(FastExecScalar("Select OcultarExtrasFaltasWeb From sisConfiguracaoGeral Where Codigo = 1") & "") <> 0
        End Function

        ''' <summary>Start of processing, origin of the hour-bank balances (Date.MinValue when not set).</summary>
        Public Function LerDataInicioProcessamento() As Date
            Dim valor As Object = FastExecScalar("Select DataInicioProcessamento From sisConfiguracaoGeral Where Codigo = 1")
            Return If(IsDate(valor), CDate(valor), Date.MinValue)
        End Function

    End Module

End Namespace
