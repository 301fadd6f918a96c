Namespace LordaVex

    ''' <summary>Captions in the user's language; the application speaks Portuguese.</summary>
    Public Module Traducao

        ''' <summary>Name of a Weekday() value, 1 = Sunday.</summary>
        Public Function TraduzDiadeSemana(ByVal intDiaSemana As Integer) As String
            If intDiaSemana < 1 Or intDiaSemana > 7 Then Return ""
            Return Split("Domingo Segunda Terça Quarta Quinta Sexta Sábado")(intDiaSemana - 1)
        End Function

        ''' <summary>The caption in the user's language: the Portuguese text itself, there being no other.</summary>
        Public Function MensagemStr(ByVal strTexto As String) As String
            Return strTexto
        End Function

    End Module

End Namespace
