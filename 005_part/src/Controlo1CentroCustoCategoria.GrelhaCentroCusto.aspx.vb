Imports System.Data
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web.UI

Partial Public Class Controlo1CentroCustoCategoria
	Inherits System.Web.UI.Page

	''' <summary>
	''' Builds one SQL statement that returns three row levels (cost centre, category and employee)
	''' over the same per-day statistics, runs it and binds the result to grdDadosCentroCusto. The
	''' date range and the search prefix come from the filter controls through lerFiltro.
	''' strSqlFiltro must be empty or a condition that begins with a space, because it is appended
	''' directly after "Where".
	''' </summary>
	Private Sub CarregaGrelhaCentroCusto(ByVal strSqlFiltro As String, ByVal dblPesquisar As Boolean)
        Dim dtbDados As DataTable
        Dim datainicio as Date
        Dim datafim as Date
		Dim databd As New LordaVex.DAL.OLEDB.LigacaoOLEDB
        Dim strSqlSelect As String
        Dim strSqlCCusto As String
        Dim strSqlEmpregado As String
        Dim strSqlCategoria As String
        Dim strSqlFiltroCentro As String
        Dim strSqlFiltroEmpregado As String
        Dim strSqlFiltroCategoria As String
        Dim strAspas As String
        Dim strRegistos As String
        ' VB array bounds are inclusive, so this array is 7 by 3. Only rows 1 to 6 are filled,
        ' with the value text in column 0 and the date text in column 1.
        Dim filtro(6, 2) As String
        Dim strFiltro As String
        Dim strFiltroLido As String
		Dim strSqlOrder As String
        Dim strSqlFaltas As String

        Dim strIntervaloPesquisa As String
        dtbDados = New DataTable()
        ' This is the default pattern passed to dbo.HorarioTeoricoCentroCusto. When filter field 6
        ' is empty it stays a bare "%".
        strIntervaloPesquisa = "%"
        strSqlFiltroEmpregado = ""
        strSqlEmpregado = ""
        strSqlFiltroCategoria = ""
        strSqlCategoria = ""
        strSqlFiltroCentro = ""
        strSqlCCusto = ""

        Try
            pnlCentroCusto.Visible = True
            ' strAspas gets a single quote when the configured connection string contains
            ' "sqloledb" and "#" otherwise. The comparison is case-sensitive, so "SQLOLEDB" in
            ' upper case does not match.
            If InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb", vbBinaryCompare) Then
                strAspas = "'"
            Else
                strAspas = "#"
            End If

            ' Prefixes bare column names with the alias of the derived table that all three level
            ' queries use. A match needs a space on both sides, so " CentroCusto = '01'" is
            ' rewritten but "CentroCusto='01'" is left unchanged. The rewritten text never
            ' contains " Categoria " or " NumeroEmpregado " with a space on both sides, so the
            ' three calls do not interfere with one another.
            strSqlFiltro = LordaVex.FuncoesWeb.StrTran(strSqlFiltro, " CentroCusto ", " qryHorasNormaisMinutosTotalDia.CentroCusto ", 0, 0)
            strSqlFiltro = LordaVex.FuncoesWeb.StrTran(strSqlFiltro, " Categoria ", " qryHorasNormaisMinutosTotalDia.Categoria ", 0, 0)
            strSqlFiltro = LordaVex.FuncoesWeb.StrTran(strSqlFiltro, " NumeroEmpregado ", " qryHorasNormaisMinutosTotalDia.NumeroEmpregado ", 0, 0)

            ' The dates and the prefix are read only when a filter is selected. Otherwise
            ' lblDataInicio and lblDataFim keep whatever text they already hold.
            If txtFiltro.Text <> "" Then
                filtro(1, 0) = txtFiltroValor1.Text
                filtro(1, 1) = txtFiltroData1.Text
                filtro(2, 0) = txtFiltroValor2.Text
                filtro(2, 1) = txtFiltroData2.Text
                filtro(3, 0) = txtFiltroValor3.Text
                filtro(3, 1) = txtFiltroData3.Text
                filtro(4, 0) = txtFiltroValor4.Text
                filtro(4, 1) = txtFiltroData4.Text
                filtro(5, 0) = txtFiltroValor5.Text
                filtro(5, 1) = txtFiltroData5.Text
                filtro(6, 0) = txtFiltroValor6.Text
                filtro(6, 1) = txtFiltroData6.Text

                strFiltro = LordaVex.FuncoesWeb.lerfiltroSeleccionado(CInt(txtFiltro.Text), txtFiltroValor1.Text, txtFiltroData1.Text, txtFiltroValor2.Text, txtFiltroData2.Text, _
												txtFiltroValor3.Text, txtFiltroData3.Text, txtFiltroValor4.Text, txtFiltroData4.Text, txtFiltroValor5.Text, txtFiltroData5.Text, txtFiltroValor6.Text, txtFiltroData6.Text, "")
                ' lerFiltro returns a ';'-separated string in which field 2 becomes the start
                ' date, field 3 the end date and field 6 the prefix. A result with fewer than
                ' seven fields throws IndexOutOfRangeException, which the Catch below shows in
                ' lblMsg.
                strFiltroLido = LordaVex.FuncoesWeb.lerFiltro(CInt(txtFiltro.Text), filtro)

                If strFiltroLido <> "" Then
                    If strFiltroLido.Split(";"c)(2) <> "" Then
                        lblDataInicio.Text = strFiltroLido.Split(";"c)(2)
                    Else
                        ' An empty date field stores Date.MinValue as text. CDate turns that text
                        ' back into MinValue, and the IIf tests below treat MinValue as "no date
                        ' range".
                        lblDataInicio.Text = System.DateTime.MinValue
                    End If
                    If strFiltroLido.Split(";"c)(3) <> "" Then
                        lblDataFim.Text = strFiltroLido.Split(";"c)(3)
                    Else
                        lblDataFim.Text = System.DateTime.MinValue
                    End If
                    If strFiltroLido.Split(";"c)(6) <> "" Then
                        strIntervaloPesquisa = strFiltroLido.Split(";"c)(6) & "%"
                    End If
                End If
            End If
            ' Once lblDataInicio has text, both labels must parse as dates, or the Catch reports
            ' the error. If it is empty, both variables keep their default value, Date.MinValue,
            ' so no date clause is added.
            If lblDataInicio.Text <> "" Then
                datainicio = CDate (lblDataInicio.Text)
                datafim = CDate(lblDataFim.Text)
            End If
            ' Selects rows of TipoHora 6, or of TipoHora 2 and 3 whose
            ' EspecialidadesEscaloes.Compensacao equals the JustificacaoExtra marked Filtro=-1.
            ' Horas is a time on the 1899-12-30 base, so DateDiff gives elapsed minutes: 02:30
            ' gives 150, which is multiplied by PercentagemBH. TipoHora 6 rows dated in January
            ' count 0. Each Filtro=-1 subquery must return at most one row, or SQL Server raises
            ' an error.
            strSqlSelect = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, " & _
              "Case When HorasEmpregado.TipoHora=6 And Month(HorasEmpregado.Data)=1 then 0 else Cast(DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Int) * EspecialidadesEscaloes.PercentagemBH End As Minutos, HorasEmpregado.TipoHora, " & _
              "HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.CodigoFalta, " & _
              "HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " & _
              "FROM JustificacaoExtras RIGHT JOIN (EspecialidadesEscaloes RIGHT JOIN HorasEmpregado ON EspecialidadesEscaloes.Escalao = HorasEmpregado.CodigoExtra) ON JustificacaoExtras.JustificacaoExtra = HorasEmpregado.JustificacaoExtra " & _
			  "WHERE HorasEmpregado.NumeroEmpregado>=1 AND (HorasEmpregado.TipoHora=6 Or (((HorasEmpregado.TipoHora) In (2,3)) AND (Not (HorasEmpregado.JustificacaoExtra) Is Null) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) "
            ' #12:00:00 AM# equals Date.MinValue, so with no range no date clause is added. By the
            ' parentheses, the date clause lands inside the alternative for TipoHora 2/3 with a
            ' justification. TipoHora 6 rows and the ControloExtras=1 alternative are limited only
            ' by the year and month correlation in the daily query.
            strSqlCCusto = strSqlSelect & IIf(datainicio <> #12:00:00 AM#, " And HorasEmpregado.Data>='" & Format(datainicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datafim, "yyyy-MM-dd") & "'", "") & " AND ( (Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) = 0)) OR (((HorasEmpregado.NumeroEmpregado)>=1) AND ((HorasEmpregado.TipoHora) In (2,3)) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " & " AND ((Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) =0 ) AND ((EspecialidadesEscaloes.ControloExtras)=1)))"
            ' Absence rows (TipoHora 1) whose Faltas.Compensacao matches the same Filtro=-1
            ' justification. Unlike the query above, their minutes are not scaled.
            strSqlSelect = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.Horas, " & _
                           "DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoFalta, " & _
                           "HorasEmpregado.CodigoExtra, Faltas.Compensacao, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " & _
                           "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta " & _
                           "WHERE (((HorasEmpregado.NumeroEmpregado)>=1) AND HorasEmpregado.TipoHora=1 And Faltas.Compensacao = (Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1) )"
            ' strSqlCategoria holds this absence subquery only until the daily query embeds it. It
            ' is then overwritten with the category-level query, so the two steps must stay in
            ' this order.
            strSqlCategoria = strSqlSelect & IIf(datainicio <> #12:00:00 AM#, " And HorasEmpregado.Data>='" & Format(datainicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datafim, "yyyy-MM-dd") & "'", "")

            ' Produces one row per employee and processed day of TipoHora 0 that has a time unit.
            ' The inner join drops a day when DiasProcEmpregado has no row whose Inicio equals
            ' that day. NumeroHorarios counts the type-1 periods with a positive minimum for the
            ' weekday, and MinutosPrevistos sums those minimums. HorasTurnosMes takes TurnosMes
            ' when UnidadeTempo is '2' and HorasMes otherwise. HorarioEmFeriado is the schedule
            ' having a DiadeSemana=-1 period, or 0.
            strSqlSelect = "SELECT Pessoal.CentroCusto, Pessoal.Categoria, HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.UnidadeTempo, " & _
                " (Select Count(HorariosPeriodos.Horario) From HorariosPeriodos " & _
                "Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana " & _
                "And HorariosPeriodos.Horario In (DiasProcEmpregado.HorarioDiaTrabalho, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As NumeroHorarios, " & _
                " HorasEmpregado.Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As MinutosEfectuados, HorasEmpregado.HorasNormais, abs(DateDiff(minute ,'1899-12-30',HorasNormais)) As MinutosEfectuadosNormais, " & _
                " (Select sum(abs(DateDiff(minute ,'1899-12-30',MinimoHoras))) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana " & _
                "And HorariosPeriodos.Horario In (DiasProcEmpregado.Horario, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As MinutosPrevistos, " & _
                " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.HorasTurno)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosTurno, " & _
                "(Select abs(DateDiff(minute ,'1899-12-30',Horarios.ToleranciaDia)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosToleranciaDia, " & _
                "Case When HorasEmpregado.Validado Is Null Then 0 Else HorasEmpregado.Validado End As Validado, " & _
                "(Select Case When HorasEmpregado.UnidadeTempo='2' Then HorasEmpregadoMesPrevisto.TurnosMes Else HorasEmpregadoMesPrevisto.HorasMes End From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As HorasTurnosMes, " & _
                "Isnull((Select Top 1 HorariosPeriodos.Horario From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana=-1 And HorariosPeriodos.Horario=DiasProcEmpregado.Horario),0) As HorarioEmFeriado, " & _
                " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaPrimeiraSemana, " & _
                " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaUltimaSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaUltimaSemana " & _
                " FROM Pessoal INNER JOIN (HorasEmpregado INNER JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And DiasProcEmpregado.Inicio  = HorasEmpregado.Data) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado" & _
                " WHERE(HorasEmpregado.NumeroEmpregado >= 1 And HorasEmpregado.TipoHora = 0 And Not HorasEmpregado.UnidadeTempo Is Null)"
            ' strSqlEmpregado briefly holds this per-day base query. It must be embedded into the
            ' daily query before being replaced by the employee-level query.
            strSqlEmpregado = strSqlSelect & IIf(datainicio <> #12:00:00 AM#, " And HorasEmpregado.Data>='" & Format(datainicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datafim, "yyyy-MM-dd") & "'", "")

			strSqlSelect = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, " & _
                "HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta, Faltas.Abreviatura " & _
                " FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta" & _
                " WHERE HorasEmpregado.TipoHora=1 And Faltas.TipoFalta<>3 And Faltas.ServicoExterno <> 0 And HorasEmpregado.NumeroEmpregado>=1"
            ' strSqlOrder first holds the absences of TipoHora 1 with TipoFalta other than 3 and a
            ' non-zero ServicoExterno. This query has no date clause: the correlation on employee
            ' and day below restricts it.
            strSqlOrder = strSqlSelect & ""

			strSqlSelect = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, " & _
                "HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta" & _
                " FROM HorasEmpregado WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado>=1"
            ' Covers every absence row of TipoHora 1. The daily query sums these minutes per
            ' employee and day as TotalMinutosFalta.
            strSqlFaltas = strSqlSelect & ""
			' Groups the base rows into one row per employee and day. NumeroHorarios and
			' MinutosToleranciaDia are also in the Group By, so differing values split a day.
			' Expected and worked minutes count only rows that have Horas. Normal minutes drop to
			' 0 when dbo.Ferias returns the employee's own number for that day. BHMinutosExtras
			' and BHMinutosFaltas sum earlier months of the same year: a day in month 4 takes
			' months 1 to 3, so days in January always get 0. Validado is -1 when the day has no
			' TipoHora 1 to 3 rows.
			strSqlSelect = "SELECT qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, " & _
				"qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia, Max(qryHorasNormaisMinutos.MinutosTurno) As MinutosTurno,  " & _
				" Cast(Sum( Case When qryHorasNormaisMinutos.Horas Is Null Then 0 Else qryHorasNormaisMinutos.MinutosPrevistos End) As Int) As MinutosPrevistos, Cast(Sum( Case When (qryHorasNormaisMinutos.Horas Is Null) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuados End) As Int) As MinutosEfectuados, " & _
				" Cast(Sum( Case When (qryHorasNormaisMinutos.HorasNormais Is Null Or (Not qryHorasNormaisMinutos.Horas Is Null And dbo.Ferias(qryHorasNormaisMinutos.NumeroEmpregado,qryHorasNormaisMinutos.Data)=qryHorasNormaisMinutos.NumeroEmpregado)) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuadosNormais End) As Int) As MinutosEfectuadosNormais, " & _
				" Max(qryHorasNormaisMinutos.HorasTurnosMes) As HorasTurnosMes, " & _
				"(Select Sum(qryHorasEmpregadoFaltasServicoExterno.Minutos) From (" & strSqlOrder & ") As qryHorasEmpregadoFaltasServicoExterno Where qryHorasEmpregadoFaltasServicoExterno.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltasServicoExterno.Data=qryHorasNormaisMinutos.Data) As MinutosServicoExterno, " & _
				"(Select sum(abs(DateDiff(minute ,'1899-12-30',Horas))) From HorasEmpregado Where HorasEmpregado.TipoHora=1 And qryHorasNormaisMinutos.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutos.Data = HorasEmpregado.Data And HorasEmpregado.CodigoFalta In (Select Faltas.CodigoFalta From Faltas Where TipoFalta In(3,14))) As MinutosBaixaFerias, " & _
				"(Select IsNull(Sum(qryControloExtrasSub.Minutos),0) From (" & strSqlCCusto & ") As qryControloExtrasSub Where qryControloExtrasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado" & _
					" And Year(qryControloExtrasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosExtras, " & _
				"(Select IsNull(Sum(qryControloExtrasGozadasSub.Minutos),0) From (" & strSqlCategoria & ") As qryControloExtrasGozadasSub Where qryControloExtrasGozadasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado" & _
					" And Year(qryControloExtrasGozadasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasGozadasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasGozadasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosFaltas, " & _
				"(Select Sum(qryHorasEmpregadoFaltas.Minutos) From (" & strSqlFaltas & ") As qryHorasEmpregadoFaltas Where qryHorasEmpregadoFaltas.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado" & _
					" And qryHorasEmpregadoFaltas.Data=qryHorasNormaisMinutos.Data) As TotalMinutosFalta, " & _
				"Isnull((Select Max(Isnull(HorasEmpregado.Validado,0)) From HorasEmpregado Where HorasEmpregado.TipoHora In(1,2,3) And HorasEmpregado.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And HorasEmpregado.Data=qryHorasNormaisMinutos.Data),-1) As Validado, " & _
				"Max(qryHorasNormaisMinutos.HorarioEmFeriado) As HorarioEmFeriado, " & _
				" Max(qryHorasNormaisMinutos.FolgaPrimeiraSemana) As FolgaPrimeiraSemana, Max(qryHorasNormaisMinutos.FolgaUltimaSemana) As FolgaUltimaSemana" & _
				" FROM (" & strSqlEmpregado & ") As qryHorasNormaisMinutos" & _
				" Group By qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia"
			' From here on strSqlOrder holds the daily statistics. All three level queries below
			' use it as their derived table.
			strSqlOrder = strSqlSelect & ""

            ' Doubles single quotes so the prefix can sit inside a SQL string literal.
            strIntervaloPesquisa = Replace(strIntervaloPesquisa, "'", "''")
            ' Cost-centre rows, Tipo 0. Minutes are shown as H:MM using integer division: 605
            ' minutes gives 605/60=10 and 605%60=5, so the result is a non-breaking space, then
            ' "10", ":" and "05". Right(...,4) keeps at most four characters of the hour part.
            ' MinutosBaixaFerias is subtracted from the expected minutes, and service-external
            ' minutes are added to the worked minutes. HorasTeoricas and TurnosTeoricos both call
            ' dbo.HorarioTeoricoCentroCusto and are Null without a range. TurnosEfectuados per day
            ' is, for example, (470+15+0)/480=1.
            strSqlCCusto = "Select IsNull(qryHorasNormaisMinutosTotalDia.CentroCusto,'') + ' - ' + CentroCusto.Descricao As CentroCusto, Null As Categoria, Null As Empregado, " & _
                          IIf(datainicio <> #12:00:00 AM#, "dbo.HorarioTeoricoCentroCusto(qryHorasNormaisMinutosTotalDia.CentroCusto, '" & strIntervaloPesquisa & "', '" & Format(datainicio, "yyyy-MM-dd") & "', '" & Format(datafim, "yyyy-MM-dd") & "')", "Null") & " As HorasTeoricas," & _
                          " (Right('" & ChrW(160) & "' + RTrim(Cast(" & _
                          "IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)/60" & _
                          " As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)%60" & _
                          " As Char)),2)) As HorasPrevistas," & _
                          " ((Right('" & ChrW(160) & "' + RTrim(Cast(" & _
                          "IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)/60" & _
                          " As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)%60" & _
                          " As Char)),2)) ) As HorasEfectuadas," & _
                          " " & IIf(datainicio <> #12:00:00 AM#, "dbo.HorarioTeoricoCentroCusto(qryHorasNormaisMinutosTotalDia.CentroCusto, '" & strIntervaloPesquisa & "', '" & Format(datainicio, "yyyy-MM-dd") & "', '" & Format(datafim, "yyyy-MM-dd") & "')", "Null") & " As TurnosTeoricos," & _
                          " Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosTurno>0 Then qryHorasNormaisMinutosTotalDia.NumeroHorarios-(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End) Else Null End) As TurnosPrevistos," & _
                          " (Sum((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno)) As TurnosEfectuados," & _
                        " Max(qryHorasNormaisMinutosTotalDia.Validado) As Validado," & _
                        " 0 As Tipo, qryHorasNormaisMinutosTotalDia.CentroCusto As CentroCusto1, Null As Categoria1, Null As NumeroEmpregado1" & _
                        " From CentroCusto INNER JOIN (" & strSqlOrder & ") As qryHorasNormaisMinutosTotalDia ON CentroCusto.CentroCusto = qryHorasNormaisMinutosTotalDia.CentroCusto" & IIf(strSqlFiltro <> "", " Where", "") & strSqlFiltro & " Group By qryHorasNormaisMinutosTotalDia.CentroCusto, CentroCusto.Descricao"
            ' Category rows, Tipo 1. They are grouped by cost centre as well as category, so a
            ' category present in two centres gives one row under each.
            ' dbo.HorarioTeoricoCategoria receives the centre, the category and the dates, but not
            ' the prefix.
            strSqlCategoria = "Select Null As CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria + ' - ' + Categorias.Descricao As Categoria, Null As Empregado, " & _
                          IIf(datainicio <> #12:00:00 AM#, "dbo.HorarioTeoricoCategoria(qryHorasNormaisMinutosTotalDia.CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria, '" & Format(datainicio, "yyyy-MM-dd") & "', '" & Format(datafim, "yyyy-MM-dd") & "')", "Null") & " As HorasTeoricas," & _
                          " (Right('" & ChrW(160) & "' + RTrim(Cast(" & _
                          "IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)/60" & _
                          " As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)%60" & _
                          " As Char)),2)) As HorasPrevistas," & _
                          " ((Right('" & ChrW(160) & "' + RTrim(Cast(" & _
                          "IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)/60" & _
                          " As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)%60" & _
                          " As Char)),2)) ) As HorasEfectuadas," & _
                          " " & IIf(datainicio <> #12:00:00 AM#, "dbo.HorarioTeoricoCategoria(qryHorasNormaisMinutosTotalDia.CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria, '" & Format(datainicio, "yyyy-MM-dd") & "', '" & Format(datafim, "yyyy-MM-dd") & "')", "Null") & " As TurnosTeoricos," & _
                          " Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosTurno>0 Then qryHorasNormaisMinutosTotalDia.NumeroHorarios-(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End) Else Null End) As TurnosPrevistos," & _
                          " (Sum((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno)) As TurnosEfectuados," & _
                        " Max(qryHorasNormaisMinutosTotalDia.Validado) As Validado," & _
                        " 1 As Tipo, qryHorasNormaisMinutosTotalDia.CentroCusto As CentroCusto1, qryHorasNormaisMinutosTotalDia.Categoria As Categoria1, Null As NumeroEmpregado1" & _
                        " From Categorias INNER JOIN (" & strSqlOrder & ") As qryHorasNormaisMinutosTotalDia ON Categorias.Categoria = qryHorasNormaisMinutosTotalDia.Categoria" & IIf(strSqlFiltro <> "", " Where", "") & strSqlFiltro & " Group By qryHorasNormaisMinutosTotalDia.CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria, Categorias.Descricao"
            ' Employee rows, Tipo 2. SQL Str right-aligns the number in ten characters before " -
            ' " and the name.
            strSqlEmpregado = "Select Null As CentroCusto, Null As Categoria, Str(qryHorasNormaisMinutosTotalDia.NumeroEmpregado) + ' - ' + qryHorasNormaisMinutosTotalDia.Nome AS Empregado,"

			  ' Gives the employee's theoretical figure as the monthly expected value minus the
			  ' balance in turns, floored at 0, minus absences in turns. Example: HorasTurnosMes
			  ' 22, BHMinutosExtras 960, BHMinutosFaltas 0, MinutosTurno 480 gives 960/480=2 and
			  ' 22-2=20. One day with MinutosBaixaFerias 480 then subtracts 1, leaving 19. A
			  ' balance of 25 turns against 22 gives 0 minus the absence turns.
			  strSqlEmpregado = strSqlEmpregado & " (Case When ((Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosExtras As Int))-Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosFaltas As Int)))/Max(qryHorasNormaisMinutosTotalDia.MinutosTurno)) > IsNull(Max(qryHorasNormaisMinutosTotalDia.HorasTurnosMes),0) Then 0 Else (IsNull(Max(qryHorasNormaisMinutosTotalDia.HorasTurnosMes),0) - ((Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosExtras As Int))-Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosFaltas As Int)))/Max(qryHorasNormaisMinutosTotalDia.MinutosTurno))) End) -Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End) As HorasTeoricas,"

			  strSqlEmpregado = strSqlEmpregado & " (Right('" & ChrW(160) & "' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)%60 As Char)),2)) As HorasPrevistas,"
			  strSqlEmpregado = strSqlEmpregado & " ((Right('" & ChrW(160) & "' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)%60 As Char)),2)) ) As HorasEfectuadas,"

			  ' Uses the same expression as HorasTeoricas, so both columns always show equal
			  ' values on employee rows.
			  strSqlEmpregado = strSqlEmpregado & " (Case When ((Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosExtras As Int))-Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosFaltas As Int)))/Max(qryHorasNormaisMinutosTotalDia.MinutosTurno)) > IsNull(Max(qryHorasNormaisMinutosTotalDia.HorasTurnosMes),0) Then 0 Else (IsNull(Max(qryHorasNormaisMinutosTotalDia.HorasTurnosMes),0) - ((Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosExtras As Int))-Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosFaltas As Int)))/Max(qryHorasNormaisMinutosTotalDia.MinutosTurno))) End) -Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End) As TurnosTeoricos,"
			  ' Each day with a positive MinutosTurno adds NumeroHorarios minus its absence turns.
			  ' With integer columns, 1 schedule and 240 of 480 minutes absent gives 1-0=1, while
			  ' 480 absent minutes gives 0. Days without a positive MinutosTurno add Null, which
			  ' Sum ignores.
			  strSqlEmpregado = strSqlEmpregado & " Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosTurno>0 Then qryHorasNormaisMinutosTotalDia.NumeroHorarios-(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End) Else Null End) As TurnosPrevistos,"
			  strSqlEmpregado = strSqlEmpregado & " (Sum((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno)) As TurnosEfectuados,"

			  strSqlEmpregado = strSqlEmpregado & " Max(qryHorasNormaisMinutosTotalDia.Validado) As Validado,"
			  ' CentroCusto1, Categoria1, NumeroEmpregado1 and Tipo are the keys the outer query
			  ' sorts on, so the three levels line up in the grid.
			  strSqlEmpregado = strSqlEmpregado & " 2 As Tipo, qryHorasNormaisMinutosTotalDia.CentroCusto As CentroCusto1, qryHorasNormaisMinutosTotalDia.Categoria As Categoria1, qryHorasNormaisMinutosTotalDia.NumeroEmpregado As NumeroEmpregado1"

			  ' Groups per employee within their cost centre and category. The filter is appended
			  ' right after " Where", so it has to begin with a space.
			  strSqlEmpregado = strSqlEmpregado & " From (" & strSqlOrder & ") As qryHorasNormaisMinutosTotalDia" & IIf(strSqlFiltro <> "", " Where", "") & strSqlFiltro & " Group By qryHorasNormaisMinutosTotalDia.CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria, qryHorasNormaisMinutosTotalDia.NumeroEmpregado, qryHorasNormaisMinutosTotalDia.Nome"
			' Union drops only identical rows, and Tipo keeps the levels apart. Null sorts first
			' in SQL Server, so a centre's row (Categoria1 Null, Tipo 0) comes before its
			' categories. Within a category, the Tipo 1 row comes before its Tipo 2 employees. The
			' order among employees of one category is not fixed.
			strSqlSelect = "Select * From (" & strSqlCCusto & " Union " & strSqlCategoria & " Union " & strSqlEmpregado & ") As CCustoCategorias Order By CentroCusto1, Categoria1, Tipo"
            databd.DataAdapter.SelectCommand.CommandText = strSqlSelect
            ' Fill adds the rows to the new, empty dtbDados. The grid is bound only after the
            ' whole query succeeds.
            databd.DataAdapter.Fill(dtbDados)
            grdDadosCentroCusto.DataSource = dtbDados
            grdDadosCentroCusto.DataBind()

            ' The "no records" notice is shown only when no earlier message is set. Otherwise the
            ' label is hidden and its colour reset to red.
            If grdDadosCentroCusto.Rows.Count = 0 And lblMsg.Text = "" Then
                lblMsg.ForeColor = System.Drawing.Color.Blue
                lblMsg.Text = "Não existem registos para o filtro indicado"
                lblMsg.Visible = True
            Else
                lblMsg.Visible = False
                lblMsg.ForeColor = System.Drawing.Color.Red
            End If

        Catch ex As Exception
            ' Every failure, from date parsing to SQL errors, ends here, and the grid is not
            ' rebound in this call.
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub


End Class
