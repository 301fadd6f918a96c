Imports LordaVex

' Hours rules, called directly: hour bank, schedules, closed months, holidays, punch columns, account balance, events.
Public Class LibraryHorasTests

    ''' <summary>
    ''' Every test starts from Db.Reset with employee 7 added, so the hour rows below all belong to
    ''' that employee.
    ''' </summary>
    Public Sub New()
        Db.Reset()
        Db.Exec("INSERT INTO Pessoal (NumeroEmpregado, Nome) VALUES (7, 'Sete')")
    End Sub

    ' Balance entered 10:00; overtime 2:00 on the bank at 150% and 2:00 paid; absences 3:30 compensated (code 9) and 1:00 not.
    Private Sub BancoDeHoras()
        Db.Exec("INSERT INTO JustificacaoExtras (JustificacaoExtra, Descricao, Filtro, Valor) VALUES (2, 'Banco', -1, 0), (3, 'Pago', 0, 1);
            INSERT INTO EspecialidadesEscaloes (Escalao, Descricao, Compensacao, PercentagemBH) VALUES (1, 'E1', 2, 1.5);
            INSERT INTO HorasEmpregado (TipoHora, NumeroEmpregado, DataInicio, Data, Horas, Sinal, CodigoFalta, CodigoExtra, JustificacaoExtra) VALUES
              (6, 7, '2013-01-05', '2013-01-05', '1899-12-30 10:00', 1, NULL, NULL, NULL),
              (2, 7, '2013-03-01 18:00', '2013-03-01', '1899-12-30 02:00', NULL, NULL, 1, 2), (3, 7, '2013-03-02 18:00', '2013-03-02', '1899-12-30 02:00', NULL, NULL, 1, 3),
              (1, 7, '2013-04-01 08:00', '2013-04-01', '1899-12-30 03:30', NULL, 9, NULL, NULL), (1, 7, '2013-04-02 08:00', '2013-04-02', '1899-12-30 01:00', NULL, 5, NULL, NULL)")
    End Sub

    <Fact>
    Public Sub TheHourBankAddsBankOvertimeToTheBalanceLessCompensatedAbsences()
        BancoDeHoras()
        ' 10:00 + 2:00 × 1.5 (bank overtime at PercentagemBH) = 13:00, less the 3:30 absence with
        ' code 9 = 9:30. The paid overtime and the code 5 absence are left out, code 5 not being
        ' in "(9,15)".
        Assert.Equal("9:30", FuncoesWeb.SaldoAcumuladoBH(7, #1/1/2013#, #5/1/2013#, "(9,15)", 0))
    End Sub

    <Fact>
    Public Sub TheHourBankRestartsEveryPeriod()
        BancoDeHoras()
        ' With 3 the count restarts each period. Only the April code 9 absence falls in the period
        ' that holds the end date, so the balance entered and the March overtime drop out and
        ' -3:30 remains.
        Assert.Equal("-3:30", FuncoesWeb.SaldoAcumuladoBH(7, #1/1/2013#, #5/1/2013#, "(9)", 3))
    End Sub

    <Fact>
    Public Sub AClosedPeriodOrMonthGives2()
        Db.Exec("INSERT INTO MesesAberturaFecho (Ano, Mes, Situacao, DataInicio, DataFim) VALUES (2013, 4, 2, '2013-04-01', '2013-04-30'), (2013, 5, 1, '2013-05-01', '2013-05-31'), (2012, 12, 2, NULL, NULL)")
        Dim strMensagem As String = ""
        ' May has Situacao 1, so the result is 1 and the message is left empty.
        Assert.Equal(1, FuncoesWeb.ValidaMesAberto(#5/15/2013#, #5/15/2013#, strMensagem))
        Assert.Equal("", strMensagem)
        ' The dates may come as "#yyyy-mm-dd#" text. The range from 30 March to 2 May crosses
        ' April, which has Situacao 2, so the result is 2 with the closed-months message.
        Assert.Equal(2, FuncoesWeb.ValidaMesAberto("#2013-03-30#", "#2013-05-02#", strMensagem))
        Assert.Equal("Não pode alterar dados em meses fechados.", strMensagem)
        ' December 2012 has no DataInicio or DataFim, yet its Situacao 2 still marks a date inside
        ' that month as closed.
        Assert.Equal(2, FuncoesWeb.ValidaMesAberto(#12/15/2012#, #12/15/2012#, strMensagem))
    End Sub

    <Fact>
    Public Sub TheDaysScheduleGivesItsWorkingTimeStartAndEnd()
        Db.Exec("INSERT INTO HorarioEmpregado (NumeroEmpregado, DataVigor, Horario) VALUES (7, '2013-01-01', 5);
            INSERT INTO HorariosPeriodos (Horario, DiaDeSemana, TipoPeriodo, HoraInicio, DiaInicio, HoraFim, DiaFim, MinimoHoras) VALUES
              (5, 4, 1, '1899-12-30 08:00', 0, '1899-12-30 12:00', 0, '1899-12-30 04:00'), (5, 4, 1, '1899-12-30 13:00', 0, '1899-12-30 17:00', 0, '1899-12-30 04:00')")
        Dim dtInicio, dtFim As Date
        ' 1 May 2013 is a Wednesday, Weekday 4 with Sunday = 1. Its two periods of 4:00 add to
        ' 8:00. The start comes from the first period and the end from the last.
        Assert.Equal(#8:00:00 AM#, FuncoesWeb.CalcHorasTrabalho2(7, #5/1/2013#, dtInicio, dtFim))
        Assert.Equal(#5/1/2013 8:00:00 AM#, dtInicio)
        Assert.Equal(#5/1/2013 5:00:00 PM#, dtFim)
        ' 2 May is a Thursday (5), which has no periods, so the working time is 0:00.
        Assert.Equal(#12:00:00 AM#, FuncoesWeb.CalcHorasTrabalho2(7, #5/2/2013#, dtInicio, dtFim))
    End Sub

    <Fact>
    Public Sub AScheduleIsGivenForThatDayOnly()
        Db.Exec("INSERT INTO HorarioEmpregado (NumeroEmpregado, DataVigor, Horario) VALUES (7, '2013-01-01', 5)")
        FuncoesWeb.InserirHorarioEmpregado(7, #5/8/2013#, 6, 0, False)
        ' Schedule 6 covers 8 May only: a row dated 9 May restores schedule 5, which was in force
        ' before.
        Assert.Equal("2013-01-01=5,2013-05-08=6,2013-05-09=5", Db.Scalar("SELECT string_agg(to_char(DataVigor, 'YYYY-MM-DD') || '=' || Horario, ',' ORDER BY DataVigor) FROM HorarioEmpregado WHERE NumeroEmpregado = 7"))
    End Sub

    <Fact>
    Public Sub HolidaysFillTheMatrixAsFarAsItHolds()
        Db.Exec("INSERT INTO Feriados (Data, Descricao) VALUES ('2013-05-01', 'Dia do Trabalhador'), ('2013-06-10', 'Dia de Portugal')")
        Dim feriados(0, 1) As Object
        ' The matrix holds one holiday row, so of the two holidays in the year only 1 May is read
        ' and the total is 1.
        Dim intTotal As Integer = FuncoesWeb.LerFeriados(feriados, #1/1/2013#, #12/31/2013#)
        Assert.Equal(1, intTotal)
        Assert.True(FuncoesWeb.DiaFeriado(#5/1/2013#, "*", feriados, intTotal))
        Assert.False(FuncoesWeb.DiaFeriado(#6/10/2013#, "*", feriados, intTotal))
    End Sub

    <Fact>
    Public Sub PunchColumnsAreTheMostPunchesOfADayMadeEvenUpTo20()
        Db.Exec("INSERT INTO Ponto (NumeroEmpregado, Data, DataHora) VALUES (7, '2013-05-02', '2013-05-02 08:00'), (7, '2013-05-02', '2013-05-02 12:00'), (7, '2013-05-02', '2013-05-02 13:00')")
        ' The most punches on one day is 3, made even to 4. A MaxPontosDia of 30 is then capped at
        ' 20.
        Assert.Equal(4, FuncoesWeb.LermaxPontosDia())
        Db.Exec("UPDATE sisConfiguracaoGeral SET MaxPontosDia = 30")
        Assert.Equal(20, FuncoesWeb.LermaxPontosDia())
    End Sub

    <Fact>
    Public Sub TheAccountBalanceTakesTheDaysMovementsUpToTheRow()
        Db.Exec("INSERT INTO MeiosMateriaisEntradas (Entrada, Armazem, TipoEntrada, Data) VALUES (1, '1', 0, '2013-01-10'), (2, '1', 0, '2013-01-10');
            INSERT INTO MeiosMateriaisEntradasLinhas (Entrada, Armazem, Contador, Preco) VALUES (1, '1', 1, 100), (2, '1', 1, 50);
            INSERT INTO MeiosMateriaisSaidas (Saida, Armazem, TipoSaida, Data) VALUES (1, '1', 0, '2013-01-10'), (2, '1', 0, '2013-01-05');
            INSERT INTO MeiosMateriaisSaidasLinhas (Saida, Armazem, Preco) VALUES (1, '1', 30), (2, '1', 10)")
        ' 90 is entry 1's 100 less the 10 of the exit on 5 January. 110 also adds entry 2's 50 and
        ' takes off the 30 of the exit on 10 January.
        Assert.Equal(90.0, FuncoesWeb.SaldoAcumuladoPreco("1", 1, 0, #1/1/2013#, #1/10/2013#, 0, 0))
        Assert.Equal(110.0, FuncoesWeb.SaldoAcumuladoPreco("1", 2, 1, #1/1/2013#, #1/10/2013#, 0, 0))
    End Sub

    <Fact>
    Public Sub AnEventWaitsAndASecondOfItsTypeIsRefused()
        Dim strMensagem As String = ""
        Assert.True(FuncoesWeb.InserirNovoEvento(33, 15, 1, Now, "A", "B", 7, 7, #5/1/2013#, #5/31/2013#, "", "", False, strMensagem))
        ' A second event of the same option 33 and type 15 is refused, and only the first one's
        ' employees and dates are in sisEventos.
        Assert.False(FuncoesWeb.InserirNovoEvento(33, 15, 1, Now, "", "", 7, 7, Nothing, #5/31/2013#, "", "", False, strMensagem))
        Assert.Equal("33|15|7|7|2013-05-01|2013-05-31", Db.Scalar("SELECT Opcao || '|' || TipoEvento || '|' || EmpregadoInicial || '|' || EmpregadoFinal || '|' || to_char(DataInicio, 'YYYY-MM-DD') || '|' || to_char(DataFim, 'YYYY-MM-DD') FROM sisEventos"))
    End Sub

    <Fact>
    Public Sub TypedHoursBecomeADurationOnTheBaseDate()
        ' 37.5 hours after the base date 30/12/1899 00:00 is 31/12/1899 13:30.
        Assert.Equal(#12/31/1899 1:30:00 PM#, FuncoesWeb.ConverteHorasData("37:30"))
    End Sub

End Class
