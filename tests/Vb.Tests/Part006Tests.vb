Imports System.Text.RegularExpressions
Imports Part001Tests

''' <summary>
''' Each test resets the shared database, seeds the rows a report reads, opens the report page
''' through AbrirRelatorio with the SQL it should render, then checks the grid text and the HTML
''' formatting of the cells.
''' </summary>
Public Class Part006Tests

    <Fact>
    Sub HorariosPessoal_DiasPorHorarioFaltasEFimDeSemana()
        ' Resetting first keeps rows inserted by other tests out of the grids asserted below.
        Db.Reset()
        Db.Exec("Insert Into Horarios (Horario, Descricao, Abreviatura, CorTexto, CorFundo) Values (5, 'Manhã', 'M', 16711680, 65535)")
        Db.Exec("Insert Into Faltas (CodigoFalta, Descricao, Abreviatura) Values (7, 'Férias', 'FE')")
        ' This row ties absence 7 to 5 March, which is how day 5 shows FE although its query cell
        ' is Null.
        Db.Exec("Insert Into HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, CodigoFalta) Values (1, 1, '2024-03-05 09:00', '2024-03-05', 7)")
        ' March 2024: day 1 a Friday, 2 and 3 the weekend; day 4 carries absence 7, day 5 has it in HorasEmpregado.
        Dim b = AbrirRelatorio("relatorios/rptHorariosPessoal.aspx", "Select Pessoal.NumeroEmpregado As [Núm], Pessoal.Nome, 'CC' As CentroCusto, 'OF' As Oficina, 2024 As Ano, 3 As [Mês], " &
                      "'5|M|' As [1], '5|M|' As [2], Null As [3], '5|M|7' As [4], Null As [5] From Pessoal Where Pessoal.NumeroEmpregado=1", "Trabalho Previsto Versus Efectuado")
        Cabecalho(b, "Trabalho Previsto Versus Efectuado")
        Dim r = b.Rows("grdDados")
        ' CentroCusto and Oficina are selected but missing from the header, so the page leaves
        ' them out, and month 3 is shown as "mar".
        Assert.Equal({"Núm", "Nome", "Ano", "Mês", "1", "2", "3", "4", "5"}, r(0))
        Assert.Equal({"1", "Administrador", "2024", "mar", "M", "M", "___", "FE", "FE"}, r(1))
        ' Both schedule cells keep the Yellow background, but one M is written in blue and the
        ' other in red, the same red as the weekend ___ cell.
        Assert.Contains("<td style=""background-color:Yellow;""><font color='#0000FF'>M</font>", b.Html)
        Assert.Contains("<td style=""background-color:Yellow;""><font color='#FF0000'>M</font>", b.Html)
        Assert.Contains("<font color='#FF0000'>___</font>", b.Html)
        ' The absence cell is written in black without the Yellow background that the schedule
        ' cells get.
        Assert.Contains("<font color='#000000'>FE</font>", b.Html)
    End Sub

    <Fact>
    Sub TurnoDataGrelha_DiasDoTurnoComLigacoes()
        Db.Reset()
        Db.Exec("Insert Into Horarios (Horario, Descricao, Abreviatura, CorTexto) Values (6, 'Noite', 'N', 255)")
        ' The shift starts before March, so day 1 takes schedule 6 from this row even though its
        ' query cell is Null.
        Db.Exec("Insert Into TurnoData (Turno, DataInicio, DataFim, Horario) Values (3, '2024-02-26', '2024-03-31', 6)")
        Db.Exec("Insert Into Feriados (Data, Descricao) Values ('2024-03-04', 'Feriado')")
        ' Day 1 (Friday) is read from TurnoData, day 2 continues it, day 3 brings its own code and colour; day 4 is a holiday.
        Dim sql = "Select Pessoal.NumeroEmpregado As Turno, 2024 As Ano, 3 As [Mês], 3 As Mes2, 1 As Tipo, 3 As Turno2, '2024-03-31' As DataFim2, " &
                  "Null As [1], Null As [2], 'T|65280' As [3], Null As [4] From Pessoal Where Pessoal.NumeroEmpregado=1"
        Dim b = AbrirRelatorio("relatorios/rptTurnoDataGrelha.aspx", sql, "Turnos")
        Cabecalho(b, "Turnos")
        Dim r = b.Rows("grdDados")
        Assert.Equal({"Turno", "Ano", "Mês", "1", "2", "3", "4"}, r(0))
        ' Day 4 is Null and repeats T from day 3 rather than N, and the holiday does not change
        ' its text.
        Assert.Equal({"1", "2024", "mar", "N", "N", "T", "T"}, r(1))
        ' Each link carries Turno2 (3) as Filtro and its day as dd/MM/yyyy. Day 3 gets the colour
        ' that follows the bar in 'T|65280', and day 4 inherits it.
        Assert.Contains("<a href='TurnoDataGrelha.aspx?acc=e&Filtro=3&DataEdicao=04/03/2024' ><font Color='#00FF00'>T</font></a>", b.Html)
        ' The day 1 link is the only one asserted with text-decoration none.
        Assert.Contains("<a href='TurnoDataGrelha.aspx?acc=e&Filtro=3&DataEdicao=01/03/2024' style='text-decoration: none'><font Color='#FF0000'>N</font></a>", b.Html)
        Assert.Contains("<a href='TurnoDataGrelha.aspx?acc=e&Filtro=3&DataEdicao=02/03/2024' ><font Color='#FF0000'>N</font></a>", b.Html)
        Assert.Contains("<a href='TurnoDataGrelha.aspx?acc=e&Filtro=3&DataEdicao=03/03/2024' ><font Color='#00FF00'>T</font></a>", b.Html)
        ' A shift with no end date still fills the days it starts.
        Db.Exec("Update TurnoData Set DataFim = Null")
        Assert.Equal({"1", "2024", "mar", "N", "N", "T", "T"}, AbrirRelatorio("relatorios/rptTurnoDataGrelha.aspx", sql, "Turnos").Rows("grdDados")(1))
        ' A day link opens the shift's day edit from beside the print page.
        b.Get("relatorios/TurnoDataGrelha.aspx?acc=e&Filtro=3&DataEdicao=04/03/2024")
        ' The edit page opens and shows the ChkDiaIni4 checkbox, the one for the linked fourth
        ' day.
        Assert.Equal(200, b.Status)
        Assert.Contains("ChkDiaIni4", b.Html)
    End Sub

    <Fact>
    Sub PontoEmpPagina_UmaFolhaPorEmpregadoFormatada()
        Db.Reset()
        ' Two punches per day give the grid its two punch columns, headed Entrada and Saída.
        Db.Exec("Update sisConfiguracaoGeral Set MaxPontosDia=2 Where Codigo=1")
        ' Employees 2 to 98 plus the seeded employee 1 give 98 employees, so the page holds one
        ' sheet each, grdDados1 to grdDados98.
        Db.Exec("Insert Into Pessoal (NumeroEmpregado, Nome) Select n, 'Empregado ' || n From generate_series(2, 98) n")
        ' The -2 suffix in the punch '08:30-2' picks this colour, and the cell shows the punch
        ' without the suffix.
        Db.Exec("Insert Into CoresGrelha (Codigo, Descricao, Cor) Values (-2, 'Justificada', 255)")
        ' Saldo is not hidden, so its column appears in the grid.
        Db.Exec("Insert Into OpcoesCampos (Opcao, Campo, Ocultar) Values (1, 'Saldo', 0)")
        ' A compensation absence shows the hour bank; a one-month periodicity caps it by the schedule's maximum.
        Db.Exec("Insert Into Faltas (CodigoFalta, Descricao, TipoFalta) Values (9, 'Compensação', 4)")
        Db.Exec("Insert Into FixaTiposHora (TipoHora, Meses) Values (6, 1)")
        ' Placeholders {0} to {12} fill the per-row values. Sorting on NumeroEmpregado2, Data2 and
        ' Tipo puts employee 1's two days first and then the Estado 2 row, whose last cell holds
        ' the period total.
        Dim linha = "Select {0} As [Núm], Null As Nome, 'CC' As CentroCusto, 'OF' As Oficina, 'H' As Horario, Null As IdObjecto, '' As Dia, {1} As Data, {2} As [1], {3} As [2], " &
                    "{4} As Total, {5} As Saldo, {6} As E_Extra, {7} As F_Falta, 0 As Falha, {8} As BH, Null As Notas, {9} As NumeroEmpregado2, 0 As Feriado, {10} As Data2, {11} As Tipo, {12} As Estado From Pessoal"
        ' Every employee works Monday 4 March; employee 1 also has Saturday 9 (hour bank 05:30 stored) and the period total row.
        Dim sql = String.Format(linha, "Pessoal.NumeroEmpregado", "'2024-03-04'", "'08:30-2'", "'17:00'", "'08:00:00'", "'-01:30:00'", 60, 30, "Null", "Pessoal.NumeroEmpregado", "'2024-03-04'", 1, 0) & " Union All " &
                  String.Format(linha, 1, "'2024-03-09'", "Null", "Null", "Null", "Null", "Null", "Null", "'05:30'", 1, "'2024-03-09'", 0, 0) & " Where Pessoal.NumeroEmpregado=1 Union All " &
                  String.Format(linha, "Null", "Null", "Null", "Null", "Null", "Null", "Null", "Null", "Null", 1, "'2024-03-31'", 1, 2) & " Where Pessoal.NumeroEmpregado=1 Order By NumeroEmpregado2, Data2, Tipo"
        Dim b = AbrirRelatorio("relatorios/rptPontoEmpPagina.aspx", sql, "Ponto Diário")
        Cabecalho(b, "Ponto Diário", False, "1")
        ' The title label of the 98th sheet exists, and no panel for a 99th sheet is written.
        Assert.Equal("Ponto Diário", b.Text("lblTitulo98"))
        Assert.DoesNotContain("pnlNumeroEmpregado99", b.Html)
        Dim r = b.Rows("grdDados1")
        Assert.Equal({"Núm", "Nome", "Dia", "Data", "Entrada", "Saída", "Total", "Saldo", "Extra", "Falta", "BH"}, r(0))
        ' E_Extra 60 shows as 1:00 and F_Falta 30 as 0:30, so minute values are written as hours
        ' and minutes. A Null BH shows 0:00.
        Assert.Equal({"1", "Administrador", "Segunda", "04-03-2024", "08:30", "17:00", "08:00", "-01:30", "1:00", "0:30", "0:00"}, r(1))
        Assert.Equal({"1", "Administrador", "Sábado", "09-03-2024", "", "", "", "", "", "", "05:30"}, r(2))
        ' The total keeps a positive balance when the schedule sets no monthly maximum.
        Assert.Equal("05:30", r(3).Last())
        ' Saturday, the negative balance, the extra time and the absence each get their own colour
        ' style.
        Assert.Contains("color:Red", Celula(b, "Sábado"))
        Assert.Contains("color:Red", Celula(b, "-01:30"))
        Assert.Contains("color:Green", Celula(b, "1:00"))
        Assert.Contains("color:IndianRed", Celula(b, "0:30"))
        ' Each of the 98 sheets formatted once: the justified punch in its colour, the name looked up.
        Assert.Equal(98, Regex.Matches(b.Html, "<font color='#FF0000'>08:30</font>").Count)
        ' Nome is Null in the query, so the name comes from the lookup on Pessoal.
        Assert.Equal("Empregado 2", b.Rows("grdDados2")(1)(1))
        Assert.Equal("Empregado 98", b.Rows("grdDados98")(1)(1))
        ' With the daily bank hidden, the total shows the bank of the year, capped by the transfer limit (5,45 reads 5:45).
        Db.Exec("Insert Into OpcoesCampos (Opcao, Campo, Ocultar) Values (1, 'AcumuladoDiarioBH', -1);
            Insert Into EspecialidadesEscaloes (Escalao, CodigoBancoHoras, LimiteHorasTransferirMesSeguinte) Values (1, 1, 5.45);
            Insert Into HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas) Values (6, 1, '2024-03-09', '2024-03-09', '1899-12-30 05:30')")
        b = AbrirRelatorio("relatorios/rptPontoEmpPagina.aspx", sql, "Ponto Diário")
        ' The stored bank of 5:30 is under the 5,45 limit (5:45), so the total keeps 5:30.
        Assert.Equal("5:30", b.Rows("grdDados1")(3).Last())
        Db.Exec("Update EspecialidadesEscaloes Set LimiteHorasTransferirMesSeguinte=5.25")
        b = AbrirRelatorio("relatorios/rptPontoEmpPagina.aspx", sql, "Ponto Diário")
        ' Lowering the limit to 5,25 caps the same 5:30 bank at 5:25.
        Assert.Equal("5:25", b.Rows("grdDados1")(3).Last())
    End Sub
End Class
