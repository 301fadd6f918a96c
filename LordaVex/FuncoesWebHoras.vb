Imports System.Linq
Imports LordaVex.DAL.OLEDB

Namespace LordaVex

    ''' <summary>Hours, schedules, holidays, closed months and the requests to the processing program. Durations are kept
    ''' as dates on the 1899-12-30 base (08:30 = 1899-12-30 08:30).</summary>
    Partial Public Module FuncoesWeb

        Private ReadOnly HRS_BASE As Date = #12/30/1899#

        ''' <summary>Hour-bank balance of the employee up to dtData, as [-]H:mm: balances entered (HorasEmpregado TipoHora 6, by
        ''' Sinal) plus the overtime (TipoHora 2, 3) of grades that compensate to the bank justification (JustificacaoExtras
        ''' Filtro -1) with an unpaid justification, times PercentagemBH, minus the absences (TipoHora 1) whose codes are in
        ''' strCodigosFaltaCompensacao ("(3,7)"); counted from dtInicioProcessamento, restarting every intPeriodicidade months.</summary>
        Public Function SaldoAcumuladoBH(ByVal lngNumeroEmpregado As Long, ByVal dtInicioProcessamento As Date, ByVal dtData As Date, ByVal strCodigosFaltaCompensacao As String, ByVal intPeriodicidade As Integer) As String
            Dim dtInicio As Date = dtInicioProcessamento
            Do While intPeriodicidade > 0 AndAlso dtInicio.AddMonths(intPeriodicidade) <= dtData
                dtInicio = dtInicio.AddMonths(intPeriodicidade)
            Loop
            Dim strBanco As String = FastExecScalar("Select Min(JustificacaoExtra) From JustificacaoExtras Where Filtro = -1") & ""
            Dim strCodigos As String = "," & (strCodigosFaltaCompensacao & "").Replace("(", "").Replace(")", "").Replace(" ", "") & ","
            Dim dblMinutos As Double
            For Each linha As DataRow In FastExecReader("Select HorasEmpregado.TipoHora, HorasEmpregado.Horas, HorasEmpregado.Sinal, HorasEmpregado.CodigoFalta, EspecialidadesEscaloes.Compensacao, EspecialidadesEscaloes.PercentagemBH, JustificacaoExtras.Valor " &
                    "From (HorasEmpregado Left Join EspecialidadesEscaloes On EspecialidadesEscaloes.Escalao = HorasEmpregado.CodigoExtra) Left Join JustificacaoExtras On JustificacaoExtras.JustificacaoExtra = HorasEmpregado.JustificacaoExtra " &
                    "Where HorasEmpregado.NumeroEmpregado = ? And HorasEmpregado.Data >= ? And HorasEmpregado.Data <= ? And HorasEmpregado.TipoHora In (1, 2, 3, 6)", lngNumeroEmpregado, dtInicio, dtData).Rows
                Dim dblHoras As Double = HrsMinutos(linha("Horas"))
                Select Case CInt(linha("TipoHora"))
                    Case 6 : dblMinutos += If(Val(linha("Sinal") & "") < 0, -dblHoras, dblHoras)
                    Case 1 : If InStr(strCodigos, "," & linha("CodigoFalta") & ",") > 0 Then dblMinutos -= dblHoras
                    Case Else
                        If strBanco <> "" AndAlso linha("Compensacao") & "" = strBanco AndAlso Val(linha("Valor") & "") = 0 AndAlso Not IsDBNull(linha("PercentagemBH")) Then dblMinutos += dblHoras * CDbl(linha("PercentagemBH"))
                End Select
            Next
            Dim lngMinutos As Long = CLng(Math.Round(Math.Abs(dblMinutos)))
            Return If(dblMinutos < 0 AndAlso lngMinutos > 0, "-", "") & (lngMinutos \ 60) & ":" & (lngMinutos Mod 60).ToString("00")
        End Function

        ''' <summary>The hour-bank balance of the whole period dtInicioProcessamento to dtData (no restarts).</summary>
        Public Function SaldoAcumuladoBHTotal(ByVal lngNumeroEmpregado As Long, ByVal dtInicioProcessamento As Date, ByVal dtData As Date, ByVal strCodigosFaltaCompensacao As String) As String
            Return SaldoAcumuladoBH(lngNumeroEmpregado, dtInicioProcessamento, dtData, strCodigosFaltaCompensacao, 0)
        End Function

        ''' <summary>dblAcumulado plus the balance of account (Armazem) strCodigo from dtInicio up to this row: the receipts
        ''' of movement type intTipo before dtData and, on dtData, up to receipt number dblEntradas, less its expenses likewise
        ''' up to expense number dblSaidas (rows in date, type and number order).</summary>
        Public Function SaldoAcumuladoPreco(ByVal strCodigo As String, ByVal dblEntradas As Double, ByVal dblSaidas As Double, ByVal dtInicio As Date, ByVal dtData As Date, ByVal intTipo As Integer, ByVal dblAcumulado As Double) As Double
            For Each strMovimento As String In {"Entrada", "Saida"}
                Dim strSql As String = "Select Sum(L.Preco) From MeiosMateriais#sLinhas L Inner Join MeiosMateriais#s M On L.# = M.# And L.Armazem = M.Armazem " &
                    "Where M.Tipo# = ? And M.Armazem = ? And M.Data >= ? And (M.Data < ? Or (M.Data < ? And M.# <= ?))"
                Dim objTotal As Object = FastExecScalar(strSql.Replace("#", strMovimento), intTipo, strCodigo, dtInicio, dtData.Date, dtData.Date.AddDays(1), If(strMovimento = "Entrada", dblEntradas, dblSaidas))
                Dim dblTotal As Double = If(objTotal Is Nothing OrElse IsDBNull(objTotal), 0, CDbl(objTotal))
                dblAcumulado += If(strMovimento = "Entrada", dblTotal, -dblTotal)
            Next
            Return dblAcumulado
        End Function

        ''' <summary>The working time of the employee's schedule on dtData (see HrsDia) as a time (#12:00:00 AM# when none), with
        ''' dtInicio/dtFim set to its start and end.</summary>
        Public Function CalcHorasTrabalho2(ByVal lngNumeroEmpregado As Long, ByVal dtData As Date, ByRef dtInicio As Date, ByRef dtFim As Date) As Date
            Return Date.MinValue.AddMinutes(HrsDia(lngNumeroEmpregado, dtData, Weekday(dtData), dtInicio, dtFim, 0))
        End Function

        ''' <summary>The schedule of the employee on dtData for weekday intDiaSemana: start, end and working time (as a time) of
        ''' its working periods, whether it has any, and the schedule's number.</summary>
        Public Sub lerHorarioIniFimHoras(ByVal lngNumeroEmpregado As Long, ByVal dtData As Date, ByRef dtEntrada As Date, ByRef dtFim As Date, ByRef dtHorasTrabalho As Date, ByRef blnConfirmacao As Boolean, ByVal intDiaSemana As Integer, ByVal intX As Integer, ByRef lngHorario As Long)
            Dim dblMinutos As Double = HrsDia(lngNumeroEmpregado, dtData, intDiaSemana, dtEntrada, dtFim, lngHorario)
            dtHorasTrabalho = Date.MinValue.AddMinutes(dblMinutos)
            blnConfirmacao = dblMinutos > 0
        End Sub

        ''' <summary>The schedules the employee has between the dates ("" for no employee, "0" when none), e.g. "3,5" for an In (...) list.</summary>
        Public Function lerHorariosEmpregado(ByVal lngNumeroEmpregado As Long, ByVal dtInicio As Date, ByVal dtFim As Date) As String
            If lngNumeroEmpregado = 0 Then Return ""
            Dim horarios As New List(Of String)
            For Each linha As DataRow In FastExecReader("Select Horario, Turno, DataVigor From HorarioEmpregado Where NumeroEmpregado = ? And DataVigor <= ? Order By DataVigor Desc", lngNumeroEmpregado, If(dtFim = Date.MinValue, #12/31/9999#, dtFim)).Rows
                If Val(linha("Turno") & "") > 0 Then
                    For Each turno As DataRow In FastExecReader("Select Horario From TurnoData Where Turno = ?", linha("Turno")).Rows : horarios.Add(turno(0) & "") : Next
                ElseIf Val(linha("Horario") & "") > 0 Then
                    horarios.Add(linha("Horario") & "")
                End If
                If CDate(linha("DataVigor")) <= dtInicio Then Exit For
            Next
            If horarios.Count = 0 Then Return "0"
            Return String.Join(",", horarios.Distinct())
        End Function

        ''' <summary>Gives the employee schedule lngHorario on the day dtData only: the schedule in force before goes on from the
        ''' next day unless that day has its own.</summary>
        Public Sub InserirHorarioEmpregado(ByVal lngNumeroEmpregado As Long, ByVal dtData As Date, ByVal lngHorario As Long, ByVal intTipo As Integer, ByVal blnSubstituir As Boolean)
            Dim anterior As DataTable = FastExecReader("Select Horario, Turno, DataVigor From HorarioEmpregado Where NumeroEmpregado = ? And DataVigor <= ? Order By DataVigor Desc", lngNumeroEmpregado, dtData.Date.AddDays(1))
            If anterior.Rows.Count > 0 AndAlso CDate(anterior.Rows(0)("DataVigor")) <= dtData.Date Then
                FastExecNonQuery("Insert Into HorarioEmpregado (NumeroEmpregado, DataVigor, Horario, Turno) Values (?, ?, ?, ?)", lngNumeroEmpregado, dtData.Date.AddDays(1), anterior.Rows(0)("Horario"), anterior.Rows(0)("Turno"))
            End If
            FastExecNonQuery("Delete From HorarioEmpregado Where NumeroEmpregado = ? And DataVigor = ?", lngNumeroEmpregado, dtData.Date)
            FastExecNonQuery("Insert Into HorarioEmpregado (NumeroEmpregado, DataVigor, Horario) Values (?, ?, ?)", lngNumeroEmpregado, dtData.Date, lngHorario)
        End Sub

        ''' <summary>Colour column strCampo (CorTexto, CorFundo) of schedule decHorario; 0 when it has none.</summary>
        Public Function lerCorHorario(ByVal decHorario As Decimal, ByVal strCampo As String) As Long
            Return CLng(Val(FastExecScalar("Select " & strCampo & " From Horarios Where Horario = ?", decHorario) & ""))
        End Function

        ''' <summary>Puts the holidays (table Feriados) from dtInicio to dtFim in Feriados(i, 0) date / (i, 1) description, as many as
        ''' the matrix holds, and returns how many.</summary>
        Public Function LerFeriados(ByVal Feriados(,) As Object, ByVal dtInicio As Date, ByVal dtFim As Date) As Integer
            Dim tabela As DataTable = FastExecReader("Select Data, Descricao From Feriados Where Data >= ? And Data <= ? Order By Data", dtInicio.Date, dtFim)
            Dim intTotal As Integer = Math.Min(tabela.Rows.Count, UBound(Feriados, 1) + 1)
            For i As Integer = 0 To intTotal - 1
                Feriados(i, 0) = tabela.Rows(i)("Data")
                Feriados(i, 1) = tabela.Rows(i)("Descricao") & ""
            Next
            Return intTotal
        End Function

        ''' <summary>True when dtData is one of the first intTotFeriados holidays LerFeriados put in Feriados.</summary>
        Public Function DiaFeriado(ByVal dtData As Date, ByVal strDiasSemana As String, ByVal Feriados(,) As Object, ByVal intTotFeriados As Integer) As Boolean
            For i As Integer = 0 To Math.Min(intTotFeriados, UBound(Feriados, 1) + 1) - 1
                If CDate(Feriados(i, 0)).Date = dtData.Date Then Return True
            Next
            Return False
        End Function

        ''' <summary>Punch columns of the daily sheets: sisConfiguracaoGeral.MaxPontosDia, else the most punches an employee has
        ''' on a day; at most 20, made even (in/out pairs).</summary>
        Public Function LermaxPontosDia() As Integer
            Dim intMaximo As Integer = Val(FastExecScalar("Select MaxPontosDia From sisConfiguracaoGeral Where Codigo = 1") & "")
            If intMaximo <= 0 Then intMaximo = Val(FastExecScalar("Select Max(N) From (Select Count(*) As N From Ponto Group By NumeroEmpregado, Data) As P") & "")
            intMaximo = Math.Min(intMaximo, 20)
            Return intMaximo + intMaximo Mod 2
        End Function

        ''' <summary>2 when a period of MesesAberturaFecho covering dtInicio..dtFim is closed (Situacao 2), with the message in
        ''' strMensagem; otherwise the highest Situacao found (0 when none).</summary>
        Public Function ValidaMesAberto(ByVal dtInicio As Date, ByVal dtFim As Date, ByRef strMensagem As String) As Integer
            Dim intSituacao As Integer = Val(FastExecScalar("Select Max(Situacao) From MesesAberturaFecho Where (DataInicio <= ? And DataFim >= ?) Or (DataInicio Is Null And Ano * 100 + Mes Between ? And ?)",
                dtFim, dtInicio.Date, Year(dtInicio) * 100 + Month(dtInicio), Year(dtFim) * 100 + Month(dtFim)) & "")
            If intSituacao = 2 Then strMensagem = "Não pode alterar dados em meses fechados."
            Return intSituacao
        End Function

        ''' <summary>True for an absence code the processing program sets by itself (the lateness codes of Atrasos), which may not
        ''' be set or changed by hand.</summary>
        Public Function FaltaAutomatica(ByVal intCodigoFalta As Integer, ByVal blnX As Boolean) As Boolean
            Return Val(FastExecScalar("Select Count(*) From Atrasos Where CodigoFalta = ? Or AposCodigoFalta = ?", intCodigoFalta, intCodigoFalta) & "") > 0
        End Function

        ''' <summary>The note (ObjectosImagens.Memo) of object lngJustificacaoExtra on dtData, of any type; see NotaObjectosImagens_Memo.</summary>
        Public Function NotaJustificacaoExtra(ByVal lngJustificacaoExtra As Long, ByVal dtData As Date) As String
            Return NotaObjectosImagens_Memo(lngJustificacaoExtra, dtData, 0)
        End Function

        ''' <summary>"37:30" (a sign is left to the caller) as 1899-12-30 plus those hours: 1899-12-31 13:30.</summary>
        Public Function ConverteHorasData(ByVal strHoras As String) As Date
            Dim partes As String() = (strHoras & "").Replace("-", "").Trim().Split(":"c)
            Return HRS_BASE.AddHours(Val(partes(0))).AddMinutes(If(partes.Length > 1, Val(partes(1)), 0))
        End Function

        ''' <summary>Queues for the processing program (sisEventos) event intTipoEvento of option intOpcao for the employees and dates
        ''' given, and with blnExecutar starts the program. False, with the reason in strMensagem, when one of that type is
        ''' still waiting or it cannot be written.</summary>
        Public Function InserirNovoEvento(ByVal intOpcao As Integer, ByVal intTipoEvento As Integer, ByVal lngRegistadoPor As Long, ByVal dtDataHora As Date, ByVal strFiltro1 As String, ByVal strFiltro2 As String,
                                          ByVal lngEmpregadoInicial As Long, ByVal lngEmpregadoFinal As Long, ByVal dtDataInicio As Date, ByVal dtDataFim As Date, ByVal strParam1 As String, ByVal strParam2 As String,
                                          ByVal blnExecutar As Boolean, ByRef strMensagem As String) As Boolean
            If Val(FastExecScalar("Select Count(*) From sisEventos Where TipoEvento = ?", intTipoEvento) & "") > 0 Then
                strMensagem = "Está a ser executado um processamento. Aguarde um pouco sff..."
                Return False
            End If
            If FastExecNonQuery("Insert Into sisEventos (Opcao, TipoEvento, RegistadoPor, DataHora, Filtro1, Filtro2, EmpregadoInicial, EmpregadoFinal, DataInicio, DataFim, Parametro1, Parametro2) Values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                    intOpcao, intTipoEvento, lngRegistadoPor, dtDataHora, strFiltro1, strFiltro2, lngEmpregadoInicial, lngEmpregadoFinal,
                    If(dtDataInicio = Date.MinValue, Nothing, CObj(dtDataInicio)), If(dtDataFim = Date.MinValue, Nothing, CObj(dtDataFim)), strParam1, strParam2) <= 0 Then
                strMensagem = "Não foi possível registar o processamento."
                Return False
            End If
            If blnExecutar Then ShellCronos(intOpcao, "", intTipoEvento, "", strMensagem)
            Return True
        End Function

        ''' <summary>Runs the processing program (web.config ProcessadorEventos: its command line, given the option, the event type
        ''' and strParametros), waiting for it up to two minutes; its output goes to strResultado. Nothing when unset.</summary>
        Public Sub ShellCronos(ByVal intOpcao As Integer, ByVal strParametros As String, ByVal intTipoEvento As Integer, ByVal strFicheiro As String, ByRef strResultado As String)
            Dim strComando As String = Trim(LerWebConfig("ProcessadorEventos"))
            strResultado = ""
            If strComando = "" Then Return
            Dim intEspaco As Integer = InStr(strComando & " ", " ")
            Dim info As New Diagnostics.ProcessStartInfo(Left(strComando, intEspaco - 1), Trim(Mid(strComando, intEspaco) & " " & intOpcao & " " & intTipoEvento & " " & strParametros)) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            Try
                Using processo As Diagnostics.Process = Diagnostics.Process.Start(info)
                    Dim saida = processo.StandardOutput.ReadToEndAsync(), erros = processo.StandardError.ReadToEndAsync()
                    If processo.WaitForExit(120000) Then strResultado = saida.Result & erros.Result
                End Using
            Catch ex As Exception
                strResultado = ex.Message
            End Try
        End Sub

        ' Minutes of a duration kept on the 1899-12-30 base (0 when NULL).
        Private Function HrsMinutos(ByVal valor As Object) As Double
            If valor Is Nothing OrElse IsDBNull(valor) Then Return 0
            Return (CDate(valor) - HRS_BASE).TotalMinutes
        End Function

        ' The working periods (HorariosPeriodos TipoPeriodo 1) for weekday intDiaSemana (1 Sunday; -1 holiday) of the schedule the
        ' employee has on dtData (HorarioEmpregado in force, or its Turno's TurnoData): start of the first (DiaInicio days on),
        ' end of the last, and the minutes of their MinimoHoras; lngHorario is the schedule.
        Private Function HrsDia(ByVal lngNumeroEmpregado As Long, ByVal dtData As Date, ByVal intDiaSemana As Integer, ByRef dtInicio As Date, ByRef dtFim As Date, ByRef lngHorario As Long) As Double
            Dim vigor As DataTable = FastExecReader("Select Horario, Turno From HorarioEmpregado Where NumeroEmpregado = ? And DataVigor <= ? Order By DataVigor Desc", lngNumeroEmpregado, dtData.Date)
            If vigor.Rows.Count = 0 Then Return 0
            lngHorario = Val(vigor.Rows(0)("Horario") & "")
            If Val(vigor.Rows(0)("Turno") & "") > 0 Then lngHorario = Val(FastExecScalar("Select Horario From TurnoData Where Turno = ? And DataInicio <= ? Order By DataInicio Desc", vigor.Rows(0)("Turno"), dtData.Date) & "")
            Dim periodos As DataTable = FastExecReader("Select HoraInicio, DiaInicio, HoraFim, DiaFim, MinimoHoras From HorariosPeriodos Where Horario = ? And DiaDeSemana = ? And TipoPeriodo = 1 Order By DiaInicio, HoraInicio", lngHorario, intDiaSemana)
            Dim dblMinutos As Double
            For i As Integer = 0 To periodos.Rows.Count - 1
                Dim periodo As DataRow = periodos.Rows(i)
                If i = 0 Then dtInicio = dtData.Date.AddDays(Val(periodo("DiaInicio") & "")).Add(CDate(periodo("HoraInicio")).TimeOfDay)
                dtFim = dtData.Date.AddDays(Val(periodo("DiaFim") & "")).Add(CDate(periodo("HoraFim")).TimeOfDay)
                dblMinutos += HrsMinutos(periodo("MinimoHoras"))
            Next
            Return dblMinutos
        End Function

    End Module

End Namespace
