' Lets a user toggle an employee's last-week day off for the month shown, and formats the
' cost-centre grid those toggles live in. The per-row button handler runs a sequence of checks:
' the category must have a non-zero HorasTurnosSemana, the last week must not return 6 or 0 from
' diasUteisUltimaSemana, and the displayed planned value must be positive. It then reads the
' month's HorasEmpregadoMesPrevisto row, moves the planned hours or shifts by one in the opposite
' direction to the day-off flag, and writes the result back. The handler shares lblCategoria,
' lblDataInicio, lblDataFim and lblMsg with the rest of the page, and reads hidden grid cells that
' RowDataBound keeps in the row but hides. Paging rebinds through Pesquisar2.
Imports LordaVex
Imports LordaVex.DAL.OLEDB
Imports System.Data.OleDb
Imports System.Web.UI.WebControls


Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

#Region "Declarações"

#End Region


    ''' <summary>
    ''' Each accepted click flips FolgaUltimaSemana between 0 and 1 and moves the planned value the
    ''' other way by one. For example, a shown value of 22 with flag 0 becomes 21 with flag 1, and a
    ''' second click restores 22 with flag 0. Nothing is written when the displayed value is not
    ''' above zero. Every failure ends in the Catch block, which shows the message in lblMsg.
    ''' </summary>
    Protected Sub btnMais_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim StrSQLValidado As String = ""
            Dim StrSQLFaltasAVerif As String = ""
            Dim StrSQLTotaisPorDia As String = ""
            Dim StrSQLTotaisPorDiaAgrupadoPorComputacio As String = ""
            Dim StrSQLServicoExterno As String = ""
            Dim StrSQLFaltas As String = ""
            Dim strSQLFolgaSemana As String = ""
            Dim strSQLCampoHorasTurnos As String = ""
            Dim intUnidadesTempo As Integer
            Dim intAno As Integer
            Dim intMes As Integer
            Dim dtmData As Date

            Dim dtmDataI As Date
            Dim dtmDataF As Date
            Dim strSQL As String
            Dim dblValor As Double
            Dim intFolga As Integer
            Dim gvRow As GridViewRow
            Dim lngNumero As Long
            Dim intDiaUtil As Integer
            ' Appending "" makes a missing or null result read as 0, so a category with no
            ' HorasTurnosSemana leaves the page without any message.
            If Val(LigacaoFastOLEDB.FastExecScalar("Select HorasTurnosSemana From Categorias Where Categoria='" & lblCategoria.Text.Replace("'", "''") & "'") & "") = 0 Then
                Exit Sub
            End If

            ' The toggle is refused when this returns 6 or 0, and each case gets its own blue
            ' message. Any other value lets the change go ahead.
            intDiaUtil = diasUteisUltimaSemana(CDate(lblDataFim.Text))

            If intDiaUtil = 6 Then

                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Última semana completa. Não pode alterar."
                lblMsg.Visible = True
                Exit Sub
            End If

            If intDiaUtil = 0 Then
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Última semana sem dias úteis. Não pode alterar."
                lblMsg.Visible = True
                Exit Sub
            End If


            ' This is late-bound navigation. It expects the button's parent to be the grid cell
            ' and that cell's parent to be the GridViewRow, so moving the button into another
            ' container breaks the lookup.
            gvRow = sender.parent.parent
            ' Cell 12 is a hidden column that holds the employee number. An empty cell renders as
            ' "&nbsp;", which is stripped here. If the cell is still empty, the conversion throws
            ' and the Catch block shows the error.
            lngNumero = CType(gvRow.Cells(12).Text.Replace("&nbsp;", ""), Long)

            ' The year and month of the end date choose which HorasEmpregadoMesPrevisto row is
            ' read and written.
            dtmData = CType(lblDataFim.Text, Date)

            intAno = Microsoft.VisualBasic.Year(dtmData)
            intMes = Microsoft.VisualBasic.Month(dtmData)

            Dim strSQLProv As String = "Select HorasEmpregadoMesPrevisto.FolgaUltimaSemana From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=" & lngNumero & " And Ano=" & intAno & " And Mes=" & intMes
            ' This is the current last-week flag for the month, and it is 0 when there is no row.
            ' The toggle further down bases its decision on this value, not on the button's text.
            intFolga = Val(LigacaoFastOLEDB.FastExecScalar(strSQLProv) & "")


            ' When the start label is empty, dtmDataI keeps its default value, which equals
            ' Nothing. Every IIf below then adds no date range. IIf evaluates both branches, so
            ' the date strings are formatted in either case.
            If Not lblDataInicio.Text = "" Then

                dtmDataI = CDate(lblDataInicio.Text)
                dtmDataF = CDate(lblDataFim.Text)
            End If

            ' This string deliberately leaves two parentheses open, and the continuation on the
            ' next statement closes them. Its rows are TipoHora 6, plus TipoHora 2 or 3 extras
            ' whose EspecialidadesEscaloes.Compensacao equals the JustificacaoExtra of the
            ' Filtro=-1 row. Minutes are the stored time converted from the 1899-12-30 base and
            ' multiplied by PercentagemBH, and TipoHora 6 rows dated in January count 0.
            Dim StrSQLValidadoBase As String = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, " & _
                                "Case When HorasEmpregado.TipoHora=6 And Month(HorasEmpregado.Data)=1 then 0 else " & _
                                "Cast(DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Int) * EspecialidadesEscaloes.PercentagemBH End As Minutos, " & _
                                "HorasEmpregado.TipoHora, HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.CodigoFalta, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " & _
                                "FROM JustificacaoExtras RIGHT JOIN (EspecialidadesEscaloes RIGHT JOIN HorasEmpregado ON EspecialidadesEscaloes.Escalao = HorasEmpregado.CodigoExtra) ON JustificacaoExtras.JustificacaoExtra = HorasEmpregado.JustificacaoExtra " & _
                                "WHERE HorasEmpregado.NumeroEmpregado>=1 AND (HorasEmpregado.TipoHora=6 " & _
                                "Or (((HorasEmpregado.TipoHora) In (2,3)) AND (Not (HorasEmpregado.JustificacaoExtra) Is Null) AND " & _
                                "((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) "

            ' The date range sits inside the justified-extra branch only. The TipoHora 6 branch
            ' and the second OR branch, which needs ControloExtras=1 and a zero justification
            ' value, are not limited by date. Keep the parentheses balanced with the base string
            ' if you edit either part.
            StrSQLValidado = StrSQLValidadoBase & IIf(dtmDataI <> Nothing, " And HorasEmpregado.Data>='" & Format(dtmDataI, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(dtmDataF, "yyyy-MM-dd") & "'", "") & _
                      " AND ( (Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) = 0)) " & _
                      "OR (((HorasEmpregado.NumeroEmpregado)>=1) AND ((HorasEmpregado.TipoHora) In (2,3)) AND ((EspecialidadesEscaloes.Compensacao)=" & _
                      "(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " & _
                      " AND ((Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) =0 ) AND ((EspecialidadesEscaloes.ControloExtras)=1)))"

            ' These are absences (TipoHora 1) whose Faltas.Compensacao matches the Filtro=-1
            ' justification, with no date filter. Their minutes feed BHMinutosFaltas.
            StrSQLFaltasAVerif = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.Horas, " & _
                  "DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Minutos, " & _
                  "HorasEmpregado.TipoHora, HorasEmpregado.CodigoFalta, HorasEmpregado.CodigoExtra, Faltas.Compensacao, " & _
                  "HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " & _
                  "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta " & _
                  "WHERE (((HorasEmpregado.NumeroEmpregado)>=1) AND HorasEmpregado.TipoHora=1 " & _
                  "And Faltas.Compensacao = (Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1) )"
            StrSQLFaltas = "" & _
                  "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.Horas, " & _
                  "DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Minutos, HorasEmpregado.TipoHora, " & _
                  "HorasEmpregado.CodigoFalta, HorasEmpregado.CodigoExtra, Faltas.Compensacao, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " & _
                  "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta " & _
                  "WHERE (((HorasEmpregado.NumeroEmpregado)>=1) AND HorasEmpregado.TipoHora=1 " & _
                  "And Faltas.Compensacao = (Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1) " & _
                  " ) " & IIf(dtmDataI <> Nothing, " And HorasEmpregado.Data>='" & Format(dtmDataI, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(dtmDataF, "yyyy-MM-dd") & "'", "")

            ' These two correlated subqueries use Max inside IsNull, so an employee-month without
            ' a planned row yields 0 instead of null. The fragment has no trailing comma, so it
            ' must stay the last item before FROM in the select list it is spliced into.
            strSQLFolgaSemana = " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana),0) " & _
            "From HorasEmpregadoMesPrevisto Where " & _
            "HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And " & _
            "HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And " & _
            "HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaPrimeiraSemana,  " & _
            "(Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaUltimaSemana),0) " & _
            "From HorasEmpregadoMesPrevisto Where " & _
            "HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And " & _
            "HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And " & _
            "HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaUltimaSemana "

            ' This gives one row per TipoHora 0 record that has a matching DiasProcEmpregado day
            ' and a non-null UnidadeTempo. For each row it works out the scheduled periods,
            ' expected minutes, shift and tolerance minutes, and the month's planned total. The
            ' planned total uses the same choice as the Visual Basic code further down:
            ' UnidadeTempo '2' takes TurnosMes, and anything else takes HorasMes.
            StrSQLTotaisPorDia = "" & _
                     "SELECT Pessoal.CentroCusto, Pessoal.Categoria, HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.UnidadeTempo, " & _
                     " (Select Count(HorariosPeriodos.Horario) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And " & _
                     "HorariosPeriodos.MinimoHoras > '1899-12-30' And " & _
                     "HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And " & _
                     "HorariosPeriodos.Horario In (DiasProcEmpregado.HorarioDiaTrabalho, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As NumeroHorarios, " & _
                     " HorasEmpregado.Horas, " & _
                     "abs(DateDiff(minute ,'1899-12-30',Horas)) As MinutosEfectuados, HorasEmpregado.HorasNormais, " & _
                     "abs(DateDiff(minute ,'1899-12-30',HorasNormais)) As MinutosEfectuadosNormais, " & _
                     " (Select sum(abs(DateDiff(minute ,'1899-12-30',MinimoHoras))) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And " & _
                     "HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And " & _
                     "HorariosPeriodos.Horario In (DiasProcEmpregado.Horario, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As MinutosPrevistos, " & _
                     " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.HorasTurno)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosTurno, " & _
                     "(Select abs(DateDiff(minute ,'1899-12-30',Horarios.ToleranciaDia)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosToleranciaDia, " & _
                     "Case When HorasEmpregado.Validado Is Null Then 0 Else HorasEmpregado.Validado End As Validado, " & _
                     "(Select Case When HorasEmpregado.UnidadeTempo='2' Then HorasEmpregadoMesPrevisto.TurnosMes Else HorasEmpregadoMesPrevisto.HorasMes End " & _
                     "From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As HorasTurnosMes, " & _
                     "Isnull((Select Top 1 HorariosPeriodos.Horario From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana=-1 And HorariosPeriodos.Horario=DiasProcEmpregado.Horario),0) As HorarioEmFeriado, " &
                     strSQLFolgaSemana & _
                     " FROM Pessoal INNER JOIN (HorasEmpregado INNER JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And DiasProcEmpregado.Inicio  = HorasEmpregado.Data) " & _
                     "ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado WHERE(HorasEmpregado.NumeroEmpregado >= 1 And HorasEmpregado.TipoHora = 0 And Not HorasEmpregado.UnidadeTempo Is Null)" & _
                     IIf(dtmDataI <> Nothing, " And HorasEmpregado.Data>='" & Format(dtmDataI, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(dtmDataF, "yyyy-MM-dd") & "'", "")

            ' These are per-day absence minutes for codes flagged ServicoExterno, excluding
            ' TipoFalta 3. They are summed into MinutosServicoExterno.
            StrSQLServicoExterno = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, " & _
                     "HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, " & _
                     "abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta, Faltas.Abreviatura  " & _
                     "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta " & _
                     "WHERE HorasEmpregado.TipoHora=1 And Faltas.TipoFalta<>3 And Faltas.ServicoExterno <> 0 And HorasEmpregado.NumeroEmpregado>=1"

            ' This is the definition the grouped query embeds for TotalMinutosFalta. It counts
            ' every TipoHora 1 row for the employee and day, with no compensation or date filter.
            StrSQLFaltas = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, " & _
                 "HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, " & _
                 "abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta " & _
                 "FROM HorasEmpregado " & _
                 "WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado>=1"


            ' The per-day query is grouped by employee, day and schedule attributes. Previewed,
            ' worked and normal minutes are summed, but only when Horas or HorasNormais is
            ' present. Normal minutes also count 0 when dbo.Ferias returns the employee's own
            ' number. The two BH subqueries add minutes from earlier months of the same year up to
            ' that day. Validado falls back to -1 when the day has no TipoHora 1, 2 or 3 rows.
            StrSQLTotaisPorDiaAgrupadoPorComputacio = "SELECT qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, " & _
                    "qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia, " & _
                    "Max(qryHorasNormaisMinutos.MinutosTurno) As MinutosTurno, " & _
                      "  Cast(Sum( Case When qryHorasNormaisMinutos.Horas Is Null Then 0 Else qryHorasNormaisMinutos.MinutosPrevistos End) As Int) As MinutosPrevistos, " & _
                      "Cast(Sum( Case When (qryHorasNormaisMinutos.Horas Is Null) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuados End) As Int) As MinutosEfectuados, " & _
                     " Cast(Sum( Case When (qryHorasNormaisMinutos.HorasNormais Is Null Or (Not qryHorasNormaisMinutos.Horas Is Null And dbo.Ferias(qryHorasNormaisMinutos.NumeroEmpregado,qryHorasNormaisMinutos.Data)=qryHorasNormaisMinutos.NumeroEmpregado)) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuadosNormais End) As Int) As MinutosEfectuadosNormais, " & _
                      " Max(qryHorasNormaisMinutos.HorasTurnosMes) As HorasTurnosMes, " & _
                    "(Select Sum(qryHorasEmpregadoFaltasServicoExterno.Minutos) From (" & StrSQLServicoExterno & ") As qryHorasEmpregadoFaltasServicoExterno Where " & _
                    "qryHorasEmpregadoFaltasServicoExterno.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And " & _
                    "qryHorasEmpregadoFaltasServicoExterno.Data=qryHorasNormaisMinutos.Data) As MinutosServicoExterno, " & _
                    "(Select sum(abs(DateDiff(minute ,'1899-12-30',Horas))) From HorasEmpregado Where " & _
                    "HorasEmpregado.TipoHora=1 And " & _
                    "qryHorasNormaisMinutos.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutos.Data = HorasEmpregado.Data And " & _
                    "HorasEmpregado.CodigoFalta In (Select Faltas.CodigoFalta From Faltas Where TipoFalta In(3,14))) As MinutosBaixaFerias, " & _
                    "(Select IsNull(Sum(qryControloExtrasSub.Minutos),0) From (" & StrSQLValidado & ") As qryControloExtrasSub Where " & _
                    "qryControloExtrasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And " & _
                    "Year(qryControloExtrasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasSub.Data)<Month(qryHorasNormaisMinutos.Data) And " & _
                    "qryControloExtrasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosExtras, " & _
                    "(Select IsNull(Sum(qryControloExtrasGozadasSub.Minutos),0) From (" & StrSQLFaltasAVerif & ") As qryControloExtrasGozadasSub Where " & _
                    "qryControloExtrasGozadasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And " & _
                    "Year(qryControloExtrasGozadasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasGozadasSub.Data)<Month(qryHorasNormaisMinutos.Data) And " & _
                    "qryControloExtrasGozadasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosFaltas, " & _
                "(Select Sum(qryHorasEmpregadoFaltas.Minutos) From (" & StrSQLFaltas & ") As qryHorasEmpregadoFaltas Where " & _
                    "qryHorasEmpregadoFaltas.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And " & _
                    "qryHorasEmpregadoFaltas.Data=qryHorasNormaisMinutos.Data) As TotalMinutosFalta, " & _
                    "Isnull((Select Max(Isnull(HorasEmpregado.Validado,0)) From HorasEmpregado Where " & _
                    "HorasEmpregado.TipoHora In(1,2,3) And " & _
                    "HorasEmpregado.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And " & _
                    "HorasEmpregado.Data=qryHorasNormaisMinutos.Data),-1) As Validado, " & _
                     "Max(qryHorasNormaisMinutos.HorarioEmFeriado) As HorarioEmFeriado, " & _
                     " Max(qryHorasNormaisMinutos.FolgaPrimeiraSemana) As FolgaPrimeiraSemana, Max(qryHorasNormaisMinutos.FolgaUltimaSemana) As FolgaUltimaSemana FROM " & _
                    "(" & StrSQLTotaisPorDia & ") As qryHorasNormaisMinutos " & _
                    "Group By qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia"


            ' Of the whole grouped query, only the largest UnidadeTempo among the selected
            ' category's rows is used here. It decides which planned column gets updated.
            intUnidadesTempo = Val(LigacaoFastOLEDB.FastExecScalar("Select Max(qryHorasNormaisMinutosTotalDia.UnidadeTempo) From (" & _
                                                                                                 StrSQLTotaisPorDiaAgrupadoPorComputacio & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.Categoria='" & lblCategoria.Text.Replace("'", "''") & "'"))


            ' This mirrors the SQL choice: a unit of 2 means the month is planned in shifts
            ' (TurnosMes), and any other value means hours (HorasMes).
            If intUnidadesTempo = 2 Then
                strSQLCampoHorasTurnos = "HorasEmpregadoMesPrevisto.TurnosMes"
            Else
                strSQLCampoHorasTurnos = "HorasEmpregadoMesPrevisto.HorasMes"
            End If

            ' The current planned value is read from the label in cell 3, not from the database. A
            ' blank or non-numeric label gives 0, so nothing is changed.
            dblValor = Val(CType(gvRow.Cells(3).FindControl("lblCampo2"), Label).Text)

            If dblValor > 0 Then

                ' Taking the day off removes one unit from the plan, and giving it back adds one.
                ' This keeps value and flag in step on repeated clicks.
                If intFolga = 0 Then
                    dblValor = dblValor - 1
                    intFolga = 1
                Else
                    dblValor = dblValor + 1
                    intFolga = 0

                End If

                ' This checks whether the month's planned row exists. A positive employee number
                ' back means it does, and a missing row reads as 0 through the appended "".
                strSQLProv = "Select HorasEmpregadoMesPrevisto.NumeroEmpregado " & _
                "From HorasEmpregadoMesPrevisto  WHERE HorasEmpregadoMesPrevisto.NumeroEmpregado = " & lngNumero & " And " & _
                "HorasEmpregadoMesPrevisto.Ano = " & intAno & " And HorasEmpregadoMesPrevisto.Mes = " & intMes

                If Val(LigacaoFastOLEDB.FastExecScalar(strSQLProv) & "") > 0 Then


                    ' Only the column chosen by the time unit is overwritten, together with the
                    ' flag and the audit fields. RegistadoPor comes from login.NumeroEmpregado,
                    ' and RegistadoEm is the current time formatted by
                    ' FuncoesWeb.DataInglesaString.
                    strSQL = "UPDATE HorasEmpregadoMesPrevisto SET " & strSQLCampoHorasTurnos & "=" & _
                           dblValor & ", FolgaUltimaSemana=" & intFolga & ", HorasEmpregadoMesPrevisto.RegistadoPor=" & _
                            login.NumeroEmpregado & ", HorasEmpregadoMesPrevisto.RegistadoEm='" & _
                            FuncoesWeb.DataInglesaString(Now()) & "' WHERE HorasEmpregadoMesPrevisto.NumeroEmpregado = " & _
                            lngNumero & " And HorasEmpregadoMesPrevisto.Ano = " & intAno & " And HorasEmpregadoMesPrevisto.Mes = " & intMes

                    ' This removes the employee's planned rows for every later month: any later
                    ' year, or the same year with a higher Mes. For month 11, the year's month 12
                    ' and all following years go. It runs at once, before the update is executed,
                    ' and only on the update path.
                    strSQLProv = "Delete From HorasEmpregadoMesPrevisto  WHERE HorasEmpregadoMesPrevisto.NumeroEmpregado = " & _
                     lngNumero & " And (HorasEmpregadoMesPrevisto.Ano > " & intAno & " Or (HorasEmpregadoMesPrevisto.Ano = " & intAno & " And HorasEmpregadoMesPrevisto.Mes > " & intMes & "))"

                    LigacaoFastOLEDB.FastExecNonQuery(strSQLProv)
                Else


                    ' When there is no row for the month, a new one is inserted with just the
                    ' chosen column, the flag and the audit fields. Later months are not touched
                    ' on this path.
                    strSQL = "Insert Into HorasEmpregadoMesPrevisto(NumeroEmpregado, Ano, Mes, " & _
                    strSQLCampoHorasTurnos & ", FolgaUltimaSemana, RegistadoPor, RegistadoEm) Values(" & _
                    lngNumero & "," & intAno & "," & intMes & ", " & _
                    dblValor & ", " & intFolga & ", " & _
                           login.NumeroEmpregado & ", '" & _
                           FuncoesWeb.DataInglesaString(Now()) & "')"
                End If

                ' This runs whichever statement was built above, either the update or the insert.
                LigacaoFastOLEDB.FastExecNonQuery(strSQL)
                ' The grid cell is updated in place, so the new value shows without querying the
                ' data again.
                CType(gvRow.Cells(3).FindControl("lblCampo2"), Label).Text = dblValor

                ' The button caption flips between empty and "F" on each successful change.
                If sender.text = "" Then
                    sender.text = "F"
                Else
                    sender.text = ""
                End If
            End If


        Catch ex As Exception
            ' Any exception, from converting the row's cells to a failing SQL statement, is shown
            ' in red and not rethrown. Statements that already ran, such as the delete of later
            ' months, stay applied.
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' For each bound row, this sets the validated checkbox, colours cells 1 to 9 and hides
    ''' columns. The same hiding is applied to the header row so the columns stay aligned.
    ''' </summary>
    Protected Sub grdDadosCentroCusto_RowDataBound(sender As Object, e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosCentroCusto.RowDataBound
        Try

            Dim blnValidado As Boolean
            Dim lngCor As Long
            Dim intP As Integer
            Dim strHTML As String

            If e.Row.RowType <> DataControlRowType.Pager Then
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                ' The last cell of the row carries the validation flag. Only the exact text "-1"
                ' counts as validated.
                blnValidado = IIf(e.Row.Cells(e.Row.Cells.Count - 1).Text = "-1", True, False)



                ' The checkbox in cell 10 is display state set from the data on every bind.
                CType(e.Row.Cells(10).FindControl("chkValidado"), CheckBox).Checked = blnValidado

                ' Cells 8 and 9 are compared as text. Equal values choose lngCor30 and different
                ' values choose lngCor31.
                If e.Row.Cells(8).Text = e.Row.Cells(9).Text Then
                    lngCor = lngCor30
                Else
                    lngCor = lngCor31
                End If

                ' Validated rows move to a second colour pair: lngCor30 becomes lngCor32, and
                ' otherwise the colour is lngCor33.
                If blnValidado Then
                    lngCor = IIf(lngCor = lngCor30, lngCor32, lngCor33)
                End If

                ' The existing cell text is wrapped as raw HTML in a link without decoration and a
                ' font tag in the chosen colour. Cell 0 and the cells from 10 on keep their
                ' content unchanged.
                For intP = 1 To 9
                    strHTML = "<a style='text-decoration: none'>"
                    e.Row.Cells(intP).Text = strHTML & "<font color='" & FuncoesWeb.ConverterCorStr(lngCor) &
                                             "'>" &
                                             e.Row.Cells(intP).Text & "</font></a>"

                Next


                ' A zero or blank value in hidden cell 14 disables the checkbox cell for that row.
                ' The non-breaking-space entity is removed first, so an empty cell reads as 0.
                If Val(e.Row.Cells(14).Text.Replace("&nbsp;", "")) = 0 Then
                    e.Row.Cells(10).Enabled = False
                End If

            End If


            ' Cells 4 to 6 and 7 to 9 follow blnOcultarHoras and blnOcultarTurnos. Cells 11 to 15
            ' are always hidden but stay in the row, so their text can still be read, such as cell
            ' 12 in btnMais_Click and cell 14 above.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then

                e.Row.Cells(4).Visible = Not blnOcultarHoras
                e.Row.Cells(5).Visible = Not blnOcultarHoras
                e.Row.Cells(6).Visible = Not blnOcultarHoras

                e.Row.Cells(7).Visible = Not blnOcultarTurnos
                e.Row.Cells(8).Visible = Not blnOcultarTurnos
                e.Row.Cells(9).Visible = Not blnOcultarTurnos

                e.Row.Cells(11).Visible = False
                e.Row.Cells(12).Visible = False
                e.Row.Cells(13).Visible = False
                e.Row.Cells(14).Visible = False
                e.Row.Cells(15).Visible = False
            End If

        Catch ex As Exception
            ' An error during binding only sets lblMsg, and the remaining rows keep binding.
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' The new page index has to be set before Pesquisar2 rebinds the grid. Otherwise the grid
    ''' would show the previous page's data again.
    ''' </summary>
    Protected Sub grdDadosCentroCusto_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDadosCentroCusto.PageIndexChanging
        grdDadosCentroCusto.PageIndex = e.NewPageIndex
        Pesquisar2()
    End Sub

End Class
