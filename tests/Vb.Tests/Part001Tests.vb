Imports System.Net
Imports System.Text.RegularExpressions

Public Class Part001Tests

    ''' <summary>Opens a report as a signed-in user after a screen stored its SQL and title.</summary>
    Friend Shared Function AbrirRelatorio(pagina As String, sql As String, titulo As String) As Browser
        Dim b As New Browser()
        ' abrir-relatorio.aspx stores the SQL and title in the session, as a screen would, before
        ' opening the page, and a status other than 200 fails at once.
        b.Get("abrir-relatorio.aspx?pagina=" & WebUtility.UrlEncode(pagina) & "&sql=" & WebUtility.UrlEncode(sql) & "&titulo=" & WebUtility.UrlEncode(titulo))
        Assert.Equal(200, b.Status)
        Return b
    End Function

    ''' <summary>The markup of the first grid cell whose text is exactly texto (its style and font colour).</summary>
    Friend Shared Function Celula(b As Browser, texto As String) As String
        For Each m As Match In Regex.Matches(b.Html, "<td([^>]*)>(.*?)</td>", RegexOptions.Singleline)
            ' Tags are stripped and entities decoded, and non-breaking spaces become spaces before
            ' trimming. The match is on the whole text, and "" means no cell matched.
            If WebUtility.HtmlDecode(Regex.Replace(m.Groups(2).Value, "<[^>]+>", "")).Replace(ChrW(160), " ").Trim() = texto Then Return m.Value
        Next
        Return ""
    End Function

    ''' <summary>The header of sheet n (none: the single one) and the print script.</summary>
    Friend Shared Sub Cabecalho(b As Browser, titulo As String, Optional fecha As Boolean = True, Optional n As String = "")
        Assert.Equal("Empresa Demo", b.Text("lblNomeEmpresa" & n))
        Assert.Equal(titulo, b.Text("lblTitulo" & n))
        ' With fecha the page also closes itself 250 ms after printing.
        Assert.Contains(If(fecha, "window.print(); window.setTimeout('close()',250)", "window.print()"), b.Html)
    End Sub

    <Fact>
    Public Sub RptObras_mostra_empresa_titulo_linhas_e_imprime()
        Db.Reset()
        ' The company label comes from sisConfiguracaoGeral, not from the request.
        Db.Exec("UPDATE sisConfiguracaoGeral SET NomeEmpresa = 'Obras do Norte, Lda' WHERE Codigo = 1")
        Dim b = AbrirRelatorio("relatorios/rptObras.aspx", "Select Pessoal.NumeroEmpregado, Pessoal.Nome From Pessoal", "Lista de obras")
        Assert.Equal("Obras do Norte, Lda", b.Text("lblNomeEmpresa"))
        Assert.Equal("Lista de obras", b.Text("lblTitulo"))
        Assert.Contains(New List(Of String) From {"1", "Administrador"}, b.Rows("grdDados"))
        Assert.Contains("window.print()", b.Html)
    End Sub

    ''' <summary>
    ''' Prefix shared by every report SQL: employee number and name as the first two grid columns.
    ''' </summary>
    Const Empregado As String = "Select Pessoal.NumeroEmpregado As [Núm], Pessoal.Nome, "

    <Fact>
    Sub ControloExtrasAnual_MesesExtrasFaltasESinais()
        Db.Reset()
        ' 5..16 are months 1..12, 17 one more extra, 18..31 absences (one negative), then the balance, Total and Média.
        Dim meses = String.Join(", ", Enumerable.Range(5, 27).Select(Function(c) If(c <= 16, "60 As [" & (c - 4) & "]", If(c = 20, "-30", If(c <= 17, "60", "120")) & " As C" & c)))
        Dim b = AbrirRelatorio("relatorios/rptControloExtrasAnual.aspx", Empregado & "-1 As SinalA, -1 As Sinal, 90 As Absentismo, " & meses &
                               ", 0 As C32, 12 As Valor, 45 As Saldo, 0 As Total, 0 As [Média] From Pessoal Where Pessoal.NumeroEmpregado=1", "Controlo Anual")
        Cabecalho(b, "Controlo Anual")
        Dim r = b.Rows("grdDados")
        ' Total, Média and the value column (no OpcoesCampos row: hidden) are left out.
        Assert.Equal(34, r(0).Count)
        Assert.Equal({"Janeiro", "Dezembro", "Saldo"}, {r(0)(5), r(0)(16), r(0)(33)})
        ' Minutes become h:mm: Absentismo's 90 shows as -1:30, a month's 60 as 1:00, an absence's
        ' 120 as 2:00 and -30 as -0:30. The Saldo of 45 shows as -0:45.
        Assert.Equal({"-1:30", "1:00", "2:00", "-0:30", "-0:45"}, {r(1)(4), r(1)(5), r(1)(18), r(1)(20), r(1)(33)})
        Assert.Contains("color:Red", Celula(b, "-1:30"))
        Assert.Contains("color:Green", Celula(b, "1:00"))
        Assert.Contains("color:IndianRed", Celula(b, "2:00"))
        Assert.Contains("color:Red", Celula(b, "-0:30"))
        Assert.Contains("color:Red", Celula(b, "-0:45"))
    End Sub

    <Fact>
    Sub ControloFaltasMensal_MesesEHorasSalvoUnidades()
        Db.Reset()
        ' Only the bytes matter: they go into CabecalhosRodapes and must come back unchanged from
        ' Imagens/Logo.jpg.
        Dim logo = New Byte() {&HFF, &HD8, &HFF, &HE0, 1, 2, 3}
        Db.Exec("Update sisConfiguracaoGeral Set ImprimirLogo=1 Where Codigo=1")
        Db.Exec("Insert Into CabecalhosRodapes (Codigo, ObjectoStream) Values (2, @p0)", logo)
        Dim linha = Empregado & "'a' As A, 'b' As B, '2024' As Ano, {0} As Mes, {1} As Faltas, {2} As Atrasos, '{3}' As Unidade From Pessoal Where Pessoal.NumeroEmpregado=1"
        ' Two rows differ in month and Unidade. Mes 3 with Ano 2024 becomes "Março 2024".
        Dim b = AbrirRelatorio("relatorios/rptControloFaltasMensal.aspx", String.Format(linha, 3, 90, 30, 0) & " Union All " & String.Format(linha, 4, 2, 1, 1) & " Order By Mes", "Faltas Mensal")
        ' ImprimirLogo 1: the logo alone, extracted from CabecalhosRodapes.
        Assert.Null(b.Text("lblNomeEmpresa"))
        Assert.Contains("id=""ImgCabecalho""", b.Html)
        Assert.Equal("Faltas Mensal", b.Text("lblTitulo"))
        Dim r = b.Rows("grdDados")
        Assert.Equal({"Núm", "Nome", "A", "B", "Mês", "Faltas", "Atrasos"}, r(0))
        ' Unidade 0 shows Faltas and Atrasos in minutes as hours: 90 → 1:30 and 30 → 0:30.
        Assert.Equal({"1", "Administrador", "a", "b", "Março 2024", "1:30", "0:30"}, r(1))
        ' Unidade 1 shows the numbers as they are, 2 and 1.
        Assert.Equal({"1", "Administrador", "a", "b", "Abril 2024", "2", "1"}, r(2))
        b.Get("Imagens/Logo.jpg")
        Assert.Equal(logo, b.Body)
    End Sub

    <Fact>
    Sub Extras_DiaDatasHorasValorENota()
        Db.Reset()
        ' Valor shown; cost centre, workshop and justification hidden (no row), so the columns shift left.
        Db.Exec("Insert Into OpcoesCampos (Opcao, Campo, Ocultar) Values (3, 'Valor', 0)")
        Db.Exec("Insert Into Moedas (Moeda, Descricao, Simbolo, MoedaDefault) Values ('EUR', 'Euro', '€', -1)")
        Db.Exec("Insert Into ObjectosImagens (IdObjecto, Contador, Data, Memo) Values (2, 1, '2024-03-01 18:00', 'Reunião de obra')")
        ' Notas carries an IdObjecto (2), and the grid shows that object's Memo. Cpo, H1 and H2
        ' are not shown.
        Dim linha = Empregado & "'d' As Dia, {0} As Data, {1} As [Início], {2} As Fim, {3} As Horas, {4} As Valor, 'x' As Extra, 'y' As Y, {5} As Notas, {5} As Cpo, 0 As H1, 0 As H2 From Pessoal Where Pessoal.NumeroEmpregado=1"
        Dim b = AbrirRelatorio("relatorios/rptExtras.aspx", String.Format(linha, "'2024-03-01'", "'2024-03-01 18:00'", "'2024-03-01 20:30'", "'1899-12-30 02:30'", 12.5, 2) & " Union All " &
                               String.Format(linha, "Null", "Null", "'Total'", "Null", 25, "Null"), "Extras")
        Cabecalho(b, "Extras")
        Dim r = b.Rows("grdDados")
        Assert.Equal({"Núm", "Nome", "Dia", "Data", "Início", "Fim", "Horas", "Valor", "Extra", "Y", "Notas"}, r(0))
        ' 1 March 2024 is a Friday, so Dia shows "Sexta" in place of 'd'. Dates become dd-mm-yyyy,
        ' Horas becomes 02:30, and 12.5 takes the default currency symbol as "12,50 €".
        Assert.Equal({"1", "Administrador", "Sexta", "01-03-2024", "01-03-2024 18:00", "01-03-2024 20:30", "02:30", "12,50 €", "x", "y", "Reunião de obra"}, r(1))
        ' The total row formats only its value.
        Assert.Equal({"1", "Administrador", "d", "", "", "Total", "", "25,00 €", "x", "y", ""}, r(2))
    End Sub

    <Fact>
    Sub Faltas_DiaDatasHorasENotaRegistada()
        Db.Reset()
        Db.Exec("Insert Into ObjectosImagens (IdObjecto, Contador, TipoImagem, Data, Memo) Values (7, 1, 42, '2024-03-04 09:00', 'Consulta médica')")
        ' Nota 7 is resolved to the Memo of ObjectosImagens IdObjecto 7. 4 March 2024 is a Monday,
        ' "Segunda".
        Dim b = AbrirRelatorio("relatorios/rptFaltas.aspx", Empregado & "'CC' As CentroCusto, 'G' As Grupo, 'x' As Dia, '2024-03-04' As Data, '2024-03-04 09:00' As [Início], " &
                               "'2024-03-04 13:00' As Fim, '1899-12-30 04:00' As Horas, 'FE' As Falta, 7 As Nota, 0 As H1, 0 As H2, 0 As H3 From Pessoal Where Pessoal.NumeroEmpregado=1", "Faltas")
        Cabecalho(b, "Faltas")
        Dim r = b.Rows("grdDados")
        Assert.Equal({"Núm", "Nome", "CentroCusto", "Grupo", "Dia", "Data", "Início", "Fim", "Horas", "Falta", "Nota"}, r(0))
        Assert.Equal({"1", "Administrador", "CC", "G", "Segunda", "04-03-2024", "04-03-2024 09:00", "04-03-2024 13:00", "04:00", "FE", "Consulta médica"}, r(1))
    End Sub

    <Fact>
    Sub PontoObras_ColunasAuxiliaresOcultasEIndicesDeslocados()
        Db.Reset()
        ' Emissor shown; workshop, phase, quantity and values hidden (no row), so the helper columns move left.
        Db.Exec("Insert Into OpcoesCampos (Opcao, Campo, Ocultar) Values (21, 'Emissor', 0)")
        ' Fourteen helper columns, A1 to A14, all absent from the grid.
        Dim auxiliares = String.Join(", ", Enumerable.Range(1, 14).Select(Function(c) "'aux' As A" & c))
        Dim b = AbrirRelatorio("relatorios/rptPontoObras.aspx", Empregado & "'E1' As Emissor, 'OT5' As [Ordem Trabalho], '2024-03-04' As Data, '08:00' As [Início], '12:00' As Fim, '04:00' As Horas, " &
                               auxiliares & " From Pessoal Where Pessoal.NumeroEmpregado=1", "Ponto Obras")
        Cabecalho(b, "Ponto Obras")
        Dim r = b.Rows("grdDados")
        Assert.Equal({"Núm", "Nome", "Emissor", "Ordem Trabalho", "Data", "Início", "Fim", "Horas"}, r(0))
        ' Unlike the extras and absences reports, the date and times show as the text selected,
        ' with no reformatting.
        Assert.Equal({"1", "Administrador", "E1", "OT5", "2024-03-04", "08:00", "12:00", "04:00"}, r(1))
    End Sub

    <Fact>
    Sub Condominios_ImprimemOQueOsEcrasGuardaram()
        Db.Reset()
        ' Both pages share one check: header, title, and the first data row after the header row.
        For Each p In {"rptMovimentos.aspx|Movimentos Receitas / Despesas", "rptRelatorioAnual.aspx|Documentos"}
            Dim titulo = p.Split("|"c)(1)
            Dim b = AbrirRelatorio("Condominios/relatorios/" & p.Split("|"c)(0), "Select Pessoal.Nome As Descricao, 150.5 As Receita From Pessoal", titulo)
            Cabecalho(b, titulo)
            ' 150.5 shows with a decimal comma and no fixed decimals.
            Assert.Equal({"Administrador", "150,5"}, b.Rows("grdDados")(1))
        Next
    End Sub

End Class
