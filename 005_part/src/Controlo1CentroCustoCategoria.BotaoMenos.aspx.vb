' Toggles the first-week day off ("folga") for the employee in the clicked grid row and moves that
' employee's monthly planned hours or turns by one in the opposite direction. The change is saved
' in HorasEmpregadoMesPrevisto, then shown in the row's label and in the button text. Before any
' change, the handler checks that the category has a nonzero HorasTurnosSemana and that
' diasUteisPrimeiraSemana does not return 6 or 0. A large nested query finds the category's
' highest UnidadeTempo, which decides whether TurnosMes or HorasMes is written. Any exception is
' shown in red in lblMsg.
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports LordaVex
Imports LordaVex.DAL.OLEDB
Imports ClsPrincipal
Imports LordaVex.DAL

Partial Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' sender is used late-bound: its Parent.Parent must be the GridViewRow and it must expose a
    ''' Text property. The handler reads the employee number from cell 12 and the current weekly
    ''' value from lblCampo2 in cell 3.
    ''' </summary>
    Protected Sub btnMenos_Click(sender As Object, e As EventArgs)
        Dim ComandoSqlControloExtras As String = ""
        Dim ComandoSqlControloFaltas As String = ""
        Dim ComandoSqlControloServicoExterno As String = ""
        Dim ComandoSqlControloBaixa As String = ""

        Dim ComandoSqlSelect As String = ""

        Dim SqlComandoControlo1CentroCusto As String
        Dim SqlComandoControlo1CentroCustoTotaisDia As String


        Dim NumeroEmpregado As Long
        Dim Folga As Integer

        Dim Ano As Integer
        Dim Mes As Integer

        Dim DataFim As Date

        Dim DataInicio1 As Date
        Dim DataFim1 As Date

        Dim HorasTurnosSemana As Double

        Dim TabControloSemana As String

        Dim FolgaPrimeiraSemana As Integer

        Dim strSql As String

        Dim TipoHorasControlo As Integer

        Dim intDiaUtil As Integer

        Try

            ' Appending "" turns a Nothing result into an empty string, so Val gives 0. A missing
            ' category, a null value or a zero value therefore all end the handler silently,
            ' before anything is read or written.
            If Val(FastExecScalar("Select HorasTurnosSemana From Categorias Where Categoria='" & lblCategoria.Text.Replace("'", "''") & "'") & "") = 0 Then Exit Sub

            ' The label text is converted implicitly to a Date. Empty or unparsable text throws,
            ' and the Catch block reports it.
            DataFim = lblDataFim.Text

            ' The start date label is the argument, and the result gates the change. The messages
            ' below show that 6 means a complete first week and 0 a first week with no working
            ' days. Any other result lets the toggle go ahead.
            intDiaUtil = diasUteisPrimeiraSemana(CDate(lblDataInicio.Text))

            If intDiaUtil = 6 Then
                lblMsg.ForeColor = Color.Blue
                lblMsg.Text = "Primeira semana completa. Não pode alterar."
                lblMsg.Visible = True
                Exit Sub
            ElseIf intDiaUtil = 0 Then
                lblMsg.ForeColor = Color.Blue
                lblMsg.Text = "Primeira semana s/ dias úteis. Não pode alterar."
                lblMsg.Visible = True
                Exit Sub
            End If


            Dim rowLinha0 As GridViewRow

            ' This relies on the button sitting directly in a cell (its parent), which sits in the
            ' row (the grandparent). A different control nesting would return the wrong object
            ' here.
            rowLinha0 = sender.parent.parent

            ' Empty grid cells render as "&nbsp;", so it is stripped before the conversion to
            ' Long. A cell with no number left throws, and the Catch below reports it.
            NumeroEmpregado = rowLinha0.Cells(12).Text.Replace("&nbsp;", "")

            ' Year and month come from the end of the displayed period, so that month's
            ' HorasEmpregadoMesPrevisto row is the one read and written.
            Ano = Year(DataFim)
            Mes = Month(DataFim)

            'ultima semana verificar se primeiro  a folga da primeira semana

            strSql = "Select HorasEmpregadoMesPrevisto.FolgaUltimaSemana From HorasEmpregadoMesPrevisto " _
                & "Where HorasEmpregadoMesPrevisto.NumeroEmpregado=" & NumeroEmpregado _
                & " And Ano=" & IIf(Mes = 1, Ano - 1, Ano) _
                & " And Mes=" & IIf(Mes = 1, 12, Mes - 1)

            ' The query reads FolgaUltimaSemana from the previous month, wrapping January back to
            ' December of the prior year. For example, Mes=1 queries Mes=12 of Ano-1, and Mes=5
            ' queries Mes=4 of Ano. A missing row or a null value gives 0.
            FolgaPrimeiraSemana = Val(FastExecScalar(strSql) & "")

            strSql = "Select HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=" _
                         & NumeroEmpregado _
                         & " And Ano=" & Ano _
                         & " And Mes=" & Mes

            ' This is the current month's first-week flag and the value toggled below; a missing
            ' row or a null value counts as 0. The Else branch further down treats any nonzero
            ' value as "folga set".
            Folga = Val(FastExecScalar(strSql) & "")

            ' When the start label is empty, both dates keep the Date default of midnight. The IIf
            ' tests in the queries compare against #12:00:00 AM#, so in that case they drop the
            ' date range filter entirely.
            If Not lblDataInicio.Text = "" Then
                DataInicio1 = lblDataInicio.Text
                DataFim1 = lblDataFim.Text
            End If

            ' Selects the extra-hour rows counted toward the bank, with minutes equal to the
            ' minutes in Horas times PercentagemBH; rows with TipoHora 6 dated in January count as
            ' 0. The filter has three OR alternatives: TipoHora 6, the justified 2/3 branch, and
            ' the ControloExtras branch. The date range applies only to the second, so the other
            ' two pass with any date. The string is used only as a derived table inside the
            ' grouped query.
            ComandoSqlControloExtras = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, " _
                & "Case When HorasEmpregado.TipoHora=6 And Month(HorasEmpregado.Data)=1 then 0 else Cast(DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Int) * EspecialidadesEscaloes.PercentagemBH End As Minutos, " _
                & "HorasEmpregado.TipoHora, HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.CodigoFalta, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " _
                & "FROM JustificacaoExtras RIGHT JOIN (EspecialidadesEscaloes RIGHT JOIN HorasEmpregado ON EspecialidadesEscaloes.Escalao = HorasEmpregado.CodigoExtra) ON JustificacaoExtras.JustificacaoExtra = HorasEmpregado.JustificacaoExtra " _
                & "WHERE HorasEmpregado.NumeroEmpregado>=1 " _
                & "AND (HorasEmpregado.TipoHora=6 Or (((HorasEmpregado.TipoHora) In (2,3)) AND (Not (HorasEmpregado.JustificacaoExtra) Is Null) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " _
                & IIf(DataInicio1 <> #12:00:00 AM#, " And HorasEmpregado.Data>='" & Format(DataInicio1, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(DataFim1, "yyyy-MM-dd") & "'", "") _
                & " AND ( (Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) = 0)) OR (((HorasEmpregado.NumeroEmpregado)>=1) AND ((HorasEmpregado.TipoHora) In (2,3)) " _
                & "AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " _
                & " AND ((Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) =0 ) AND ((EspecialidadesEscaloes.ControloExtras)=1)))"

            ' Selects absences (TipoHora 1) whose Faltas.Compensacao matches the JustificacaoExtra
            ' row marked Filtro=-1, with minutes taken from Horas. It has no date filter of its
            ' own; the correlating subquery in the grouped query limits it by employee and date.
            ComandoSqlControloFaltas = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.Horas, " _
                 & "DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoFalta, HorasEmpregado.CodigoExtra, Faltas.Compensacao, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " _
                 & "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta " _
                    & "WHERE (((HorasEmpregado.NumeroEmpregado)>=1) AND HorasEmpregado.TipoHora=1 And Faltas.Compensacao = " _
                    & "(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1) )"

            ' Builds one row per TipoHora 0 entry that has a UnidadeTempo, joined to
            ' DiasProcEmpregado where Inicio equals the entry's Data. Correlated subselects add
            ' the period count, planned minutes, turn and tolerance minutes, the month plan value
            ' and a holiday schedule marker. The two folga flags use IsNull(Max(...),0), so they
            ' default to 0 when no plan row exists.
            ComandoSqlSelect = "SELECT Pessoal.CentroCusto, Pessoal.Categoria, HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.UnidadeTempo,  " _
                & "(Select Count(HorariosPeriodos.Horario) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.HorarioDiaTrabalho, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As NumeroHorarios,  " _
                & "HorasEmpregado.Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As MinutosEfectuados, HorasEmpregado.HorasNormais, abs(DateDiff(minute ,'1899-12-30',HorasNormais)) As MinutosEfectuadosNormais,  " _
                & "(Select sum(abs(DateDiff(minute ,'1899-12-30',MinimoHoras))) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.Horario, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As MinutosPrevistos,  " _
                & "(Select abs(DateDiff(minute ,'1899-12-30',Horarios.HorasTurno)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosTurno, " _
                & "(Select abs(DateDiff(minute ,'1899-12-30',Horarios.ToleranciaDia)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosToleranciaDia, " _
                & "Case When HorasEmpregado.Validado Is Null Then 0 Else HorasEmpregado.Validado End As Validado, " _
                & "(Select Case When HorasEmpregado.UnidadeTempo='2' Then HorasEmpregadoMesPrevisto.TurnosMes Else HorasEmpregadoMesPrevisto.HorasMes End From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As HorasTurnosMes, " _
                & "Isnull((Select Top 1 HorariosPeriodos.Horario From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana=-1 And HorariosPeriodos.Horario=DiasProcEmpregado.Horario),0) As HorarioEmFeriado,  " _
                & "(Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaPrimeiraSemana,  " _
                & "(Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaUltimaSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaUltimaSemana  " _
                & "FROM Pessoal INNER JOIN (HorasEmpregado INNER JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And DiasProcEmpregado.Inicio  = HorasEmpregado.Data) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado " _
                & "WHERE(HorasEmpregado.NumeroEmpregado >= 1 And HorasEmpregado.TipoHora = 0 And Not HorasEmpregado.UnidadeTempo Is Null)" _
                & IIf(DataInicio1 <> #12:00:00 AM#, " And HorasEmpregado.Data>='" & Format(DataInicio1, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(DataFim1, "yyyy-MM-dd") & "'", "")

            ' Lists absences whose Faltas row has ServicoExterno set and TipoFalta other than 3,
            ' with minutes from Horas. It is summed per employee and day in the grouped query.
            ComandoSqlControloServicoExterno = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta, Faltas.Abreviatura  FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta WHERE HorasEmpregado.TipoHora=1 And Faltas.TipoFalta<>3 And Faltas.ServicoExterno <> 0 And HorasEmpregado.NumeroEmpregado>=1"

            ' Lists every absence entry with its minutes and has no code filter. The grouped query
            ' sums it into TotalMinutosFalta for each employee and day.
            ComandoSqlControloBaixa = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta FROM HorasEmpregado WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado>=1"

            ' Groups the base rows per cost centre, category, employee, day, UnidadeTempo, period
            ' count and tolerance, and sums minutes only where Horas is present. The bank totals
            ' count only earlier months of the same year. For example, a day in March sums January
            ' and February rows and none from March. Validado is -1 when the day has no TipoHora
            ' 1, 2 or 3 entry.
            SqlComandoControlo1CentroCusto = "SELECT qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia, Max(qryHorasNormaisMinutos.MinutosTurno) As MinutosTurno,   " _
                & "Cast(Sum( Case When qryHorasNormaisMinutos.Horas Is Null Then 0 Else qryHorasNormaisMinutos.MinutosPrevistos End) As Int) As MinutosPrevistos, " _
                & "Cast(Sum( Case When (qryHorasNormaisMinutos.Horas Is Null) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuados End) As Int) As MinutosEfectuados,  " _
                & "Cast(Sum( Case When (qryHorasNormaisMinutos.HorasNormais Is Null Or (Not qryHorasNormaisMinutos.Horas Is Null And dbo.Ferias(qryHorasNormaisMinutos.NumeroEmpregado,qryHorasNormaisMinutos.Data)=qryHorasNormaisMinutos.NumeroEmpregado)) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuadosNormais End) As Int) As MinutosEfectuadosNormais,  " _
                & "Max(qryHorasNormaisMinutos.HorasTurnosMes) As HorasTurnosMes, (Select Sum(qryHorasEmpregadoFaltasServicoExterno.Minutos) From (" & ComandoSqlControloServicoExterno & ") As qryHorasEmpregadoFaltasServicoExterno " _
                & "Where qryHorasEmpregadoFaltasServicoExterno.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltasServicoExterno.Data=qryHorasNormaisMinutos.Data) As MinutosServicoExterno, " _
                & "(Select sum(abs(DateDiff(minute ,'1899-12-30',Horas))) From HorasEmpregado Where HorasEmpregado.TipoHora=1 And qryHorasNormaisMinutos.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutos.Data = HorasEmpregado.Data And HorasEmpregado.CodigoFalta In (Select Faltas.CodigoFalta From Faltas Where TipoFalta In(3,14))) As MinutosBaixaFerias, " _
                & "(Select IsNull(Sum(qryControloExtrasSub.Minutos),0) From (" & ComandoSqlControloExtras & ") As qryControloExtrasSub Where qryControloExtrasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosExtras, " _
                & "(Select IsNull(Sum(qryControloExtrasGozadasSub.Minutos),0) From (" & ComandoSqlControloFaltas & ") As qryControloExtrasGozadasSub Where qryControloExtrasGozadasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasGozadasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasGozadasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasGozadasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosFaltas, " _
                & "(Select Sum(qryHorasEmpregadoFaltas.Minutos) From (" & ComandoSqlControloBaixa & ") As qryHorasEmpregadoFaltas Where qryHorasEmpregadoFaltas.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltas.Data=qryHorasNormaisMinutos.Data) As TotalMinutosFalta, " _
                & "Isnull((Select Max(Isnull(HorasEmpregado.Validado,0)) From HorasEmpregado Where HorasEmpregado.TipoHora In(1,2,3) And HorasEmpregado.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And HorasEmpregado.Data=qryHorasNormaisMinutos.Data),-1) As Validado, Max(qryHorasNormaisMinutos.HorarioEmFeriado) As HorarioEmFeriado,  " _
                & "Max(qryHorasNormaisMinutos.FolgaPrimeiraSemana) As FolgaPrimeiraSemana, Max(qryHorasNormaisMinutos.FolgaUltimaSemana) As FolgaUltimaSemana " _
                & "FROM (" & ComandoSqlSelect & ") As qryHorasNormaisMinutos " _
                & "Group By qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, " _
                & "qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia"

            ' This is the only place the grouped query runs in this handler: the whole query is
            ' wrapped to get the highest UnidadeTempo among the rows of the label's category.
            SqlComandoControlo1CentroCustoTotaisDia = "Select Max(qryHorasNormaisMinutosTotalDia.UnidadeTempo) From (" & SqlComandoControlo1CentroCusto & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.Categoria='" & lblCategoria.Text.Replace("'", "''") & "'"
            TipoHorasControlo = Val(FastExecScalar(SqlComandoControlo1CentroCustoTotaisDia))
            ' A result of 2 makes the write target TurnosMes, and any other value targets
            ' HorasMes. The chosen column name is spliced directly into the UPDATE or INSERT
            ' below.
            If TipoHorasControlo = 2 Then
                TabControloSemana = "HorasEmpregadoMesPrevisto.TurnosMes"
            Else
                TabControloSemana = "HorasEmpregadoMesPrevisto.HorasMes"

            End If

            ' Val gives 0 for empty or non-numeric label text, and the check below then skips the
            ' whole save.
            HorasTurnosSemana = Val(DirectCast(rowLinha0.Cells(3).FindControl("lblCampo2"), Label).Text)

            ' Example: a shown value of 5 with Folga 0 saves 4 with Folga 1, and the next click,
            ' reading 4 and Folga 1, saves 5 with Folga 0. A shown value of 1 with Folga 0 drops
            ' to 0, after which this test blocks further clicks.
            If HorasTurnosSemana > 0 Then
                If Folga = 0 Then

                    HorasTurnosSemana -= 1
                    Folga = 1
                Else
                    HorasTurnosSemana += 1
                    Folga = 0
                End If

                ' The query returns the employee number only when the month row exists. A positive
                ' result picks the UPDATE branch, and a missing row picks the INSERT branch.
                strSql = "Select HorasEmpregadoMesPrevisto.NumeroEmpregado From HorasEmpregadoMesPrevisto  " _
                & "WHERE HorasEmpregadoMesPrevisto.NumeroEmpregado = " & NumeroEmpregado & " " _
                        & "And HorasEmpregadoMesPrevisto.Ano = " & Ano & " " _
                        & "And HorasEmpregadoMesPrevisto.Mes = " & Mes


                If Val(FastExecScalar(strSql) & "") > 0 Then


                    ' Only the selected column and FolgaPrimeiraSemana change, along with
                    ' RegistadoPor (login.NumeroEmpregado) and RegistadoEm
                    ' (DataInglesaString(Now)). The other plan columns keep their values.
                    strSql = "UPDATE HorasEmpregadoMesPrevisto SET " & TabControloSemana & "=" & HorasTurnosSemana & ", FolgaPrimeiraSemana=" & Folga & ", " _
                            & "HorasEmpregadoMesPrevisto.RegistadoPor=" & login.NumeroEmpregado & ", HorasEmpregadoMesPrevisto.RegistadoEm='" & DataInglesaString(Now) & "' " _
                            & "WHERE HorasEmpregadoMesPrevisto.NumeroEmpregado = " & NumeroEmpregado & " " _
                            & "And HorasEmpregadoMesPrevisto.Ano = " & Ano & " " _
                            & "And HorasEmpregadoMesPrevisto.Mes = " & Mes
                Else
                    ' The new month row sets only the selected column, the flag and the audit
                    ' fields. Any other columns are left for the database to fill.
                    strSql = "Insert Into HorasEmpregadoMesPrevisto(NumeroEmpregado, Ano, Mes, " & TabControloSemana & ", " _
                                & "FolgaPrimeiraSemana, RegistadoPor, RegistadoEm) Values(" _
                                & NumeroEmpregado & "," _
                                & Ano & "," _
                                & Mes & ", " _
                                & HorasTurnosSemana & ", " _
                                & Folga & ", " & login.NumeroEmpregado & ", '" & DataInglesaString(Now) & "')"
                End If
                ' The write runs before the screen is updated. If it throws, the Catch block
                ' reports the error and the label and button keep their old state.
                FastExecNonQuery(strSql)

                ' The label shows the new value, so the next click on this row reads it back as
                ' its starting point.
                DirectCast(rowLinha0.Cells(3).FindControl("lblCampo2"), Label).Text = HorasTurnosSemana

                ' The button caption alternates between "" and "F" on each successful save. It
                ' follows the click count, not the stored Folga value.
                If sender.text = "" Then
                    sender.text = "F"
                Else
                    sender.text = ""
                End If

            End If
        Catch ex As Exception
            ' The early Exit Sub checks never reach this block. Everything else that fails here,
            ' including text-to-Long or text-to-Date conversions, ends in this single red message.
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " + ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

End Class
