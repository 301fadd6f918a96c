Imports LordaVex

' The library's rules with branches of their own, and the refusal of a page to a user without rights.
Public Class LordaVexTests
    ''' <summary>
    ''' strSomaHoras pads its result with non-breaking spaces to six characters: "2:05" gets two,
    ''' "-0:00" and "26:30" get one, and "100:00" none.
    ''' </summary>
    Shared ReadOnly NBSP As String = ChrW(160)

    ''' <summary>
    ''' Text dates are read day first. The "'" delimiter gives year-month-day with seconds, and the
    ''' "&amp;nbsp;" of an empty grid cell gives "".
    ''' </summary>
    <Theory>
    <InlineData("01-05-2013", "#", "#2013-05-01#")>
    <InlineData("1/5/2013 14:30", "'", "'2013-05-01 14:30:00'")>
    <InlineData("2013-05-01", "#", "#2013-05-01#")>
    <InlineData("&nbsp;", "#", "")>
    Sub FormataStrData_TextoPortugues(texto As String, delimitador As String, esperado As String)
        Assert.Equal(esperado, FuncoesWeb.FormataStrData(texto, delimitador))
    End Sub

    <Fact>
    Sub FormataStrData_Data()
        Assert.Equal("#2013-05-01 08:05:00#", FuncoesWeb.FormataStrData(New Date(2013, 5, 1, 8, 5, 0), "#"))
    End Sub

    <Fact>
    Sub strSomaHoras_MinutosEDuracoes()
        ' The text is in minutes: 125 is 2:05. -0.4 keeps its sign as -0:00, and 6000 is 100:00.
        Assert.Equal(NBSP & NBSP & "2:05", FuncoesWeb.strSomaHoras("125"))
        Assert.Equal(NBSP & "-0:00", FuncoesWeb.strSomaHoras("-0.4"))
        Assert.Equal("100:00", FuncoesWeb.strSomaHoras("6000"))
        ' A Date is a duration from 30/12/1899, so 31/12/1899 02:30 is one day and 2:30, which is
        ' 26:30.
        Assert.Equal(NBSP & "26:30", FuncoesWeb.strSomaHoras(New Date(1899, 12, 31, 2, 30, 0)))
    End Sub

    <Fact>
    Sub StrTran_InicioEOcorrencias()
        Assert.Equal("a'b'c'", FuncoesWeb.StrTran("a#b#c#", "#", "'"))
        ' A start of 2 with a count of 1 replaces one occurrence only, the second "#". Nothing
        ' gives "".
        Assert.Equal("a#b'c#", FuncoesWeb.StrTran("a#b#c#", "#", "'", 2, 1))
        Assert.Equal("", FuncoesWeb.StrTran(Nothing, "#", "'", 0, 0))
    End Sub

    <Theory>
    <InlineData("8", "08:00")>
    <InlineData("830", "08:30")>
    <InlineData("8h30", "08:30")>
    <InlineData("24:00", "")>
    <InlineData("8:30:00", "")>
    <InlineData("oito", "")>
    Sub validaHorasMinutos_Formas(texto As String, esperado As String)
        ' Bare hours, hhmm digits and the "h" form become hh:mm. 24:00, a seconds part and words
        ' give "".
        Assert.Equal(esperado, FuncoesWeb.validaHorasMinutos(texto))
    End Sub

    <Fact>
    Sub NomeCompleto_ComESemCodigo()
        Assert.Equal("12 - Ana", FuncoesWeb.NomeCompleto(12, "Ana"))
        ' A code of 0 drops the "code - " prefix.
        Assert.Equal("Ana", FuncoesWeb.NomeCompleto(0, "Ana"))
    End Sub

    <Fact>
    Sub Permissoes_SemDireitoAPaginaRecusa()
        ' Admin loses the administrator flag, so page rights come only from PermissoesUtilizador.
        ' Each new Browser starts a fresh session, so the grant for option 62 is read again.
        Db.Reset()
        Db.Exec("Update Utilizadores Set Administrador=0 Where Login='admin'")
        Dim b As New Browser()
        b.Get("PontoPessoalHorario.aspx")
        Assert.Equal(403, b.Status)
        Assert.Equal("Acesso negado", b.Html)
        Db.Exec("Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao) Values (1, 62)")
        b = New Browser()
        b.Get("PontoPessoalHorario.aspx")
        Assert.Equal(200, b.Status)
        Assert.DoesNotContain("Acesso negado", b.Html)
    End Sub
End Class
