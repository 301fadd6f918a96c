Imports System.Data
Imports System.Data.OleDb
Imports LordaVex.FuncoesWeb
Imports System.Web.UI

Partial Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

#Region "Funções"


    ''' <summary>
    ''' Builds one nested SQL statement from several query strings, fills grdDadosCategorias with
    ''' one row per cost centre and category, and falls back to CarregaGrelhaPessoal when no such
    ''' row comes back. The innermost query works per hour record, the middle one per employee and
    ''' day, and the outer one per category.
    ''' </summary>
    Private Sub CarregaGrelhaCategorias(ByVal strSqlFiltro As String, ByVal dblPesquisar As Boolean)
        Dim dttDadosCategorias As DataTable
        Dim datDataInicio As Date
        Dim datDataFim As Date
        Dim objLiga As New LordaVex.DAL.OLEDB.LigacaoOLEDB
        dttDadosCategorias = New DataTable
        Dim strSQL, strSQLControloExtras, strSQLControloExtrasGozadas As String
        Dim strSQLEmpregado, strSQLPessoal, strSQLFinal As String
        Dim strSQLFaltasServicoExterno, strSQLFaltas As String
        Dim strDataFaltaInicio, strDataFatlaFim, strDia, strMes, strAno As String
        Dim db(6, 2) As String
        strSQLControloExtrasGozadas = ""
        strSQLControloExtras = ""
        strSQLEmpregado = ""
        strSQLPessoal = ""
        strSQLFaltasServicoExterno = ""
        strSQLFaltas = ""
        Try
            ' The date range is used only when lblDataInicio has text; otherwise both dates keep
            ' the default Date value, every IIf below adds no date condition, and the theoretical
            ' columns become Null. An empty or unreadable lblDataFim then makes CDate throw, and
            ' the Catch reports it.
            If Not lblDataInicio.Text = "" Then
                datDataInicio = CDate(lblDataInicio.Text)
                datDataFim = CDate(lblDataFim.Text)
            End If

            ' The panel is shown before any query runs, so it stays visible even when a later step
            ' fails and only the error message is set.
            pnlCategorias.Visible = True

            ' The incoming filter uses bare column names. Each StrTran call targets a name with a
            ' space on each side and supplies the name prefixed with the outer alias, so the
            ' filter can go after the outer query's Where. A name with no space before or after it
            ' is left as it was.
            strSqlFiltro = StrTran(strSqlFiltro, " CentroCusto ", " qryHorasNormaisMinutosTotalDia.CentroCusto ", 0, 0)
            strSqlFiltro = StrTran(strSqlFiltro, " Categoria ", " qryHorasNormaisMinutosTotalDia.Categoria ", 0, 0)
            strSqlFiltro = StrTran(strSqlFiltro, " NumeroEmpregado ", " qryHorasNormaisMinutosTotalDia.NumeroEmpregado ", 0, 0)

            ' This is the base of the bank-hours extras query, and its WHERE is deliberately left
            ' open. Minutes are the Horas value as minutes from '1899-12-30', times
            ' EspecialidadesEscaloes.PercentagemBH. TipoHora 6 rows dated in January count as 0.
            ' For example, 1899-12-30 02:00 with a percentage of 1.5 gives 120 × 1.5 = 180.
            strSQL = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, Case When HorasEmpregado.TipoHora=6 And Month(HorasEmpregado.Data)=1 then 0 else Cast(DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Int) * EspecialidadesEscaloes.PercentagemBH End As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.CodigoFalta, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes FROM JustificacaoExtras RIGHT JOIN (EspecialidadesEscaloes RIGHT JOIN HorasEmpregado ON EspecialidadesEscaloes.Escalao = HorasEmpregado.CodigoExtra) ON JustificacaoExtras.JustificacaoExtra = HorasEmpregado.JustificacaoExtra WHERE HorasEmpregado.NumeroEmpregado>=1 AND (HorasEmpregado.TipoHora=6 Or (((HorasEmpregado.TipoHora) In (2,3)) AND (Not (HorasEmpregado.JustificacaoExtra) Is Null) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) "

            ' Appends the optional date range and the remaining conditions, closing the WHERE
            ' opened above. A row with no JustificacaoExtra counts as Valor 0 through the Case, so
            ' it can still pass the "= 0" tests.
            strSQLControloExtras = strSQL & _
                                    IIf((datDataInicio <> Nothing), " And HorasEmpregado.Data>='" & Format(datDataInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datDataFim, "yyyy-MM-dd") & "'", "") & _
                                    " AND ( (Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) = 0)) OR (((HorasEmpregado.NumeroEmpregado)>=1) AND ((HorasEmpregado.TipoHora) In (2,3)) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " & _
                                    " AND ((Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) =0 ) AND ((EspecialidadesEscaloes.ControloExtras)=1)))"

            ' Holds absence records (TipoHora 1) whose Faltas.Compensacao equals the
            ' JustificacaoExtra marked with Filtro = -1. It has no date condition, because the
            ' outer subquery limits it by year and month.
            strSQLControloExtrasGozadas = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.Horas, DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoFalta, HorasEmpregado.CodigoExtra, Faltas.Compensacao, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " & _
                                    "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta " & _
                                    "WHERE (((HorasEmpregado.NumeroEmpregado)>=1) AND HorasEmpregado.TipoHora=1 And Faltas.Compensacao = (Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1) )"


            ' Gives one row per normal-hours record (TipoHora 0) joined to DiasProcEmpregado for
            ' the same employee and day. The correlated subqueries count the day's periods and add
            ' up their minimum minutes across the employee's up to three schedules for that
            ' weekday. HorasTurnosMes takes TurnosMes when UnidadeTempo is '2' and HorasMes
            ' otherwise.
            strSQLPessoal = "SELECT Pessoal.CentroCusto, Pessoal.Categoria, HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.UnidadeTempo, " &
                                " (Select Count(HorariosPeriodos.Horario) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.HorarioDiaTrabalho, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As NumeroHorarios, " &
                                " HorasEmpregado.Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As MinutosEfectuados, HorasEmpregado.HorasNormais, abs(DateDiff(minute ,'1899-12-30',HorasNormais)) As MinutosEfectuadosNormais, " &
                                " (Select sum(abs(DateDiff(minute ,'1899-12-30',MinimoHoras))) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.Horario, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As MinutosPrevistos, " &
                                " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.HorasTurno)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosTurno," &
                                " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.ToleranciaDia)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosToleranciaDia," &
                                " Case When HorasEmpregado.Validado Is Null Then 0 Else HorasEmpregado.Validado End As Validado," &
                                " (Select Case When HorasEmpregado.UnidadeTempo='2' Then HorasEmpregadoMesPrevisto.TurnosMes Else HorasEmpregadoMesPrevisto.HorasMes End From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As HorasTurnosMes," &
                                " Isnull((Select Top 1 HorariosPeriodos.Horario From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana=-1 And HorariosPeriodos.Horario=DiasProcEmpregado.Horario),0) As HorarioEmFeriado, " &
                                " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaPrimeiraSemana, " &
                                " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaUltimaSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaUltimaSemana " &
                                " FROM Pessoal INNER JOIN (HorasEmpregado INNER JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And DiasProcEmpregado.Inicio  = HorasEmpregado.Data) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado " &
                                    "WHERE(HorasEmpregado.NumeroEmpregado >= 1 And HorasEmpregado.TipoHora = 0 And Not HorasEmpregado.UnidadeTempo Is Null)" & IIf((datDataInicio <> Nothing), " And HorasEmpregado.Data>='" & Format(datDataInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datDataFim, "yyyy-MM-dd") & "'", "")

            ' The employee query is the personnel query unchanged. It becomes the FROM source of
            ' strSQLFinal below.
            strSQLEmpregado = strSQLPessoal

            ' Covers absences that are not TipoFalta 3 but have ServicoExterno set. These minutes
            ' are later added to worked time, not taken from it.
            strSQLFaltasServicoExterno = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta, Faltas.Abreviatura  " &
                                    "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta " &
                                    "WHERE HorasEmpregado.TipoHora=1 And Faltas.TipoFalta<>3 And Faltas.ServicoExterno <> 0 And HorasEmpregado.NumeroEmpregado>=1"

            ' Covers every absence record of an employee, whatever its code. It feeds
            ' TotalMinutosFalta for the matching day.
            strSQLFaltas = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta " &
                                    "FROM HorasEmpregado " &
                                    "WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado>=1"


            ' Collapses the rows to one per employee and day by grouping. Planned and worked
            ' minutes count only where Horas is not null. Normal minutes are zeroed on days where
            ' dbo.Ferias returns the employee's own number. BHMinutosExtras and BHMinutosFaltas
            ' add up the same year's earlier months only, so a day in March takes January and
            ' February. Validado is the largest Validado among that day's TipoHora 1–3 records, or
            ' -1 when there are none.
            strSQLFinal = "SELECT qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia, Max(qryHorasNormaisMinutos.MinutosTurno) As MinutosTurno,  " &
                          " Cast(Sum( Case When qryHorasNormaisMinutos.Horas Is Null Then 0 Else qryHorasNormaisMinutos.MinutosPrevistos End) As Int) As MinutosPrevistos, Cast(Sum( Case When (qryHorasNormaisMinutos.Horas Is Null) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuados End) As Int) As MinutosEfectuados, " &
                        " Cast(Sum( Case When (qryHorasNormaisMinutos.HorasNormais Is Null Or (Not qryHorasNormaisMinutos.Horas Is Null And dbo.Ferias(qryHorasNormaisMinutos.NumeroEmpregado,qryHorasNormaisMinutos.Data)=qryHorasNormaisMinutos.NumeroEmpregado)) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuadosNormais End) As Int) As MinutosEfectuadosNormais, " &
                         " Max(qryHorasNormaisMinutos.HorasTurnosMes) As HorasTurnosMes," &
                         " (Select Sum(qryHorasEmpregadoFaltasServicoExterno.Minutos) From (" & strSQLFaltasServicoExterno & ") As qryHorasEmpregadoFaltasServicoExterno Where qryHorasEmpregadoFaltasServicoExterno.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltasServicoExterno.Data=qryHorasNormaisMinutos.Data) As MinutosServicoExterno," &
                         " (Select sum(abs(DateDiff(minute ,'1899-12-30',Horas))) From HorasEmpregado Where HorasEmpregado.TipoHora=1 And qryHorasNormaisMinutos.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutos.Data = HorasEmpregado.Data And HorasEmpregado.CodigoFalta In (Select Faltas.CodigoFalta From Faltas Where TipoFalta In(3,14))) As MinutosBaixaFerias," &
                         " (Select IsNull(Sum(qryControloExtrasSub.Minutos),0) From (" & strSQLControloExtras & ") As qryControloExtrasSub Where qryControloExtrasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosExtras," &
                         " (Select IsNull(Sum(qryControloExtrasGozadasSub.Minutos),0) From (" & strSQLControloExtrasGozadas & ") As qryControloExtrasGozadasSub Where qryControloExtrasGozadasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasGozadasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasGozadasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasGozadasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosFaltas," &
                         " (Select Sum(qryHorasEmpregadoFaltas.Minutos) From (" & strSQLFaltas & ") As qryHorasEmpregadoFaltas Where qryHorasEmpregadoFaltas.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltas.Data=qryHorasNormaisMinutos.Data) As TotalMinutosFalta," &
                         " Isnull((Select Max(Isnull(HorasEmpregado.Validado,0)) From HorasEmpregado Where HorasEmpregado.TipoHora In(1,2,3) And HorasEmpregado.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And HorasEmpregado.Data=qryHorasNormaisMinutos.Data),-1) As Validado," &
                         " Max(qryHorasNormaisMinutos.HorarioEmFeriado) As HorarioEmFeriado, " &
                         " Max(qryHorasNormaisMinutos.FolgaPrimeiraSemana) As FolgaPrimeiraSemana, Max(qryHorasNormaisMinutos.FolgaUltimaSemana) As FolgaUltimaSemana " &
                         "FROM (" & strSQLEmpregado & ") As qryHorasNormaisMinutos " &
                         "Group By qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia"


            ' strSQL is reused here: the extras query has already been copied into
            ' strSQLControloExtras, so overwriting it is harmless. Hour columns become
            ' right-aligned "H:MM" text, with one non-breaking space before the hours. For
            ' example, 450 minutes gives 450/60 = 7 and 450%60 = 30, so the text is a space, then
            ' "7:30". Minutes under ten are padded, so 5 becomes "05". Leave and holiday minutes
            ' are taken off the planned time. External service minutes are added to the worked
            ' time.
            strSQL = "Select Null As CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria + ' - ' + Categorias.Descricao As Categoria, Null As Empregado, " & IIf((datDataInicio <> Nothing), "dbo.HorarioTeoricoCategoria(qryHorasNormaisMinutosTotalDia.CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria, '" & Format(datDataInicio, "yyyy-MM-dd") & "', '" & Format(datDataFim, "yyyy-MM-dd") & "')", "Null") & " As HorasTeoricas," &
                        " (Right('" & ChrW(160) & "' + RTrim(Cast(" & "IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)/60" & " As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)%60" & " As Char)),2)) As HorasPrevistas," &
                        " ((Right('" & ChrW(160) & "' + RTrim(Cast(" & "IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)/60" & " As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)%60" & " As Char)),2)) ) As HorasEfectuadas," &
                        " " & IIf((datDataInicio <> Nothing), "dbo.HorarioTeoricoCategoria(qryHorasNormaisMinutosTotalDia.CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria, '" & Format(datDataInicio, "yyyy-MM-dd") & "', '" & Format(datDataFim, "yyyy-MM-dd") & "')", "Null") & " As TurnosTeoricos," &
                        " (Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosTurno>0 Then qryHorasNormaisMinutosTotalDia.NumeroHorarios-(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End) Else Null End ) ) As TurnosPrevistos," &
                        " (Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosTurno>0 Then (IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno End )) As TurnosEfectuados," &
                        " Max(qryHorasNormaisMinutosTotalDia.Validado) As Validado," &
                        " 1 As Tipo, qryHorasNormaisMinutosTotalDia.CentroCusto As CentroCusto1, qryHorasNormaisMinutosTotalDia.Categoria As Categoria1, Null As NumeroEmpregado1," &
                        " Sum(qryHorasNormaisMinutosTotalDia.totalMinutosFalta) As totalMinutosFalta" &
                        " From Categorias INNER JOIN (" & strSQLFinal & ") As qryHorasNormaisMinutosTotalDia ON Categorias.Categoria = qryHorasNormaisMinutosTotalDia.Categoria" &
                        IIf(Not strSqlFiltro = "", " Where", "") & strSqlFiltro & " Group By qryHorasNormaisMinutosTotalDia.CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria, Categorias.Descricao"

            ' The SQL Server arithmetic below is integer division on int sums. For example,
            ' TurnosEfectuados for a day with 470 worked, 15 tolerance and 480 per shift is
            ' (470+15+0)/480 = 1. Days with no shift length give Null, which Sum skips. The
            ' literal Tipo 1 and the CentroCusto1/Categoria1 columns carry the raw keys beside the
            ' formatted text.
            objLiga.DataAdapter.SelectCommand.CommandText = strSQL
            ' Fill runs the whole nested statement in one round trip. The database functions and
            ' the subqueries are evaluated on the server.
            objLiga.DataAdapter.Fill(dttDadosCategorias)

            ' Binding replaces whatever the grid showed from an earlier call with this result.
            grdDadosCategorias.DataSource = dttDadosCategorias
            grdDadosCategorias.DataBind()

            ' When no category matched the filter, the personnel grid is loaded instead. It gets
            ' the filter already rewritten with the qryHorasNormaisMinutosTotalDia prefix,
            ' together with False.
            If grdDadosCategorias.Rows.Count = 0 Then
                CarregaGrelhaPessoal(strSqlFiltro, False)
            End If

        Catch ex As Exception
            ' Any failure in the block lands here: date conversion, query text, database errors or
            ' binding. It is shown as red text in lblMsg instead of being raised to the page.
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

#End Region

End Class
