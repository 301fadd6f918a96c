Imports System.Data
Imports System.Data.OleDb
Imports LordaVex.FuncoesWeb

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' txtFiltro is a DropDownList whose Text (the selected value) must convert with CInt. Each
    ''' Valor/Data text-box pair fills one row of the array passed to lerFiltro.
    ''' </summary>
    Protected WithEvents txtFiltro As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtFiltroValor1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroData1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroValor2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroData2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroValor3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroData3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroValor4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroData4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroValor5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroData5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroValor6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltroData6 As System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Builds only the cost-centre level of the statistics, with an extra totalMinutosFalta column,
    ''' and binds it to grdDadosCentrosCusto. The subqueries match those of CarregaGrelhaCentroCusto
    ''' but each has its own variable, so none is overwritten before it is embedded. strSqlFiltro
    ''' must be empty or begin with a space, because it follows "Where" directly.
    ''' </summary>
    Private Sub CarregaGrelhaCentrosCusto(ByVal strSqlFiltro As String, ByVal dblPesquisar As Boolean)

        Dim objLeitura As OleDbDataReader
        Dim objConn As New LordaVex.DAL.OLEDB.LigacaoOLEDB
        Dim dttDados As New DataTable
        ' VB bounds are inclusive, giving a 7 by 3 array. Rows 1 to 6 hold the value and date
        ' texts.
        Dim strFiltro(6, 2) As String
        ' Both dates default to Date.MinValue, which each IIf below reads as "no date range".
        Dim dtmInicio, dtmFim As Date
        ' "%" stays the pattern for dbo.HorarioTeoricoCentroCusto unless filter field 6 supplies a
        ' prefix.
        Dim strSqlFiltroEx As String = "%"
        Dim strSqlFiltroEsc As String = ""
        Dim strSqlFiltroFalta As String = ""
        Dim strSqlPessoal As String = ""
        Dim strSqlEstatistica As String = ""
        Dim strSqlFalta As String = ""
        Dim strSqlFaltasServicoExterno As String = ""
        Dim strLikeOperator, strFiltroTmp As String

        Try
            If txtFiltro.Text <> "" Then
                strFiltro(1, 0) = txtFiltroValor1.Text
                strFiltro(1, 1) = txtFiltroData1.Text
                strFiltro(2, 0) = txtFiltroValor2.Text
                strFiltro(2, 1) = txtFiltroData2.Text
                strFiltro(3, 0) = txtFiltroValor3.Text
                strFiltro(3, 1) = txtFiltroData3.Text
                strFiltro(4, 0) = txtFiltroValor4.Text
                strFiltro(4, 1) = txtFiltroData4.Text
                strFiltro(5, 0) = txtFiltroValor5.Text
                strFiltro(5, 1) = txtFiltroData5.Text
                strFiltro(6, 0) = txtFiltroValor6.Text
                strFiltro(6, 1) = txtFiltroData6.Text
                ' Field 2 of the result becomes the start date, field 3 the end date and field 6
                ' the prefix. Fewer than seven fields throws, and the Catch reports it.
                strFiltroTmp = lerFiltro(CInt(txtFiltro.Text), strFiltro)
                If strFiltroTmp <> "" Then
                    If strFiltroTmp.Split(";")(2) <> "" Then
                        lblDataInicio.Text = strFiltroTmp.Split(";")(2)
                    Else
                        ' CStr(Date.MinValue) converts back to MinValue through CDate below, which
                        ' means "no date range".
                        lblDataInicio.Text = CStr(Date.MinValue)
                    End If
                    If strFiltroTmp.Split(";")(3) <> "" Then
                        lblDataFim.Text = strFiltroTmp.Split(";")(3)
                    Else
                        lblDataFim.Text = CStr(Date.MinValue)
                    End If
                    If strFiltroTmp.Split(";")(6) <> "" Then strSqlFiltroEx = strFiltroTmp.Split(";")(6) & "%"
                End If
            End If
            ' A non-empty lblDataInicio requires lblDataFim to parse too, or the Catch reports the
            ' error.
            If lblDataInicio.Text <> "" Then
                dtmInicio = CDate(lblDataInicio.Text)
                dtmFim = CDate(lblDataFim.Text)
            End If

            ' Minutes are DateDiff from the 1899-12-30 base times PercentagemBH, so 02:30 at 1.5
            ' gives 225. TipoHora 6 rows in January count 0. The date clause falls inside the
            ' parenthesised TipoHora 2/3 alternative only, leaving TipoHora 6 rows and the
            ' ControloExtras=1 alternative unbounded here.
            strSqlFiltroEsc = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, Case When HorasEmpregado.TipoHora=6 And Month(HorasEmpregado.Data)=1 then 0 else Cast(DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Int) * EspecialidadesEscaloes.PercentagemBH End As Minutos, " & _
                "HorasEmpregado.TipoHora, HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.CodigoFalta, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " & _
                "FROM JustificacaoExtras RIGHT JOIN (EspecialidadesEscaloes RIGHT JOIN HorasEmpregado ON EspecialidadesEscaloes.Escalao = HorasEmpregado.CodigoExtra) ON JustificacaoExtras.JustificacaoExtra = HorasEmpregado.JustificacaoExtra " & _
                 "WHERE HorasEmpregado.NumeroEmpregado>=1 AND (HorasEmpregado.TipoHora=6 Or (((HorasEmpregado.TipoHora) In (2,3)) AND (Not (HorasEmpregado.JustificacaoExtra) Is Null) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " & IIf(dtmInicio <> Date.MinValue, " And HorasEmpregado.Data>='" & Format(dtmInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(dtmFim, "yyyy-MM-dd") & "'", "") & _
                " AND ( (Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) = 0)) OR (((HorasEmpregado.NumeroEmpregado)>=1) AND ((HorasEmpregado.TipoHora) In (2,3)) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " & _
                " AND ((Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) =0 ) AND ((EspecialidadesEscaloes.ControloExtras)=1)))"

            ' These are absences matched to the Filtro=-1 justification. That subquery must return
            ' at most one row.
            strSqlFiltroFalta = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.Horas, DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoFalta, HorasEmpregado.CodigoExtra, Faltas.Compensacao, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " & _
                "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta WHERE (((HorasEmpregado.NumeroEmpregado)>=1) AND HorasEmpregado.TipoHora=1 And Faltas.Compensacao = (Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1) )"
            ' No clause is added when dtmInicio is MinValue.
            strSqlFiltroFalta &= IIf(dtmInicio <> Date.MinValue, " And HorasEmpregado.Data>='" & Format(dtmInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(dtmFim, "yyyy-MM-dd") & "'", "")

            ' One row per employee and processed day of TipoHora 0. Days missing from
            ' DiasProcEmpregado or Pessoal drop out through the inner joins. The scalar subqueries
            ' on Horarios and HorasEmpregadoMesPrevisto must return at most one row each.
            strSqlPessoal = "SELECT Pessoal.CentroCusto, Pessoal.Categoria, HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.UnidadeTempo, " & _
                " (Select Count(HorariosPeriodos.Horario) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.HorarioDiaTrabalho, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As NumeroHorarios, " & _
                " HorasEmpregado.Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As MinutosEfectuados, HorasEmpregado.HorasNormais, abs(DateDiff(minute ,'1899-12-30',HorasNormais)) As MinutosEfectuadosNormais, " & _
                " (Select sum(abs(DateDiff(minute ,'1899-12-30',MinimoHoras))) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.Horario, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As MinutosPrevistos, " & _
                " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.HorasTurno)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosTurno," & _
                " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.ToleranciaDia)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosToleranciaDia," & _
                " Case When HorasEmpregado.Validado Is Null Then 0 Else HorasEmpregado.Validado End As Validado," & _
                " (Select Case When HorasEmpregado.UnidadeTempo='2' Then HorasEmpregadoMesPrevisto.TurnosMes Else HorasEmpregadoMesPrevisto.HorasMes End From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As HorasTurnosMes," & _
                " Isnull((Select Top 1 HorariosPeriodos.Horario From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana=-1 And HorariosPeriodos.Horario=DiasProcEmpregado.Horario),0) As HorarioEmFeriado, " & _
                " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaPrimeiraSemana, " & _
                " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaUltimaSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaUltimaSemana " & _
                " FROM Pessoal INNER JOIN (HorasEmpregado INNER JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And DiasProcEmpregado.Inicio  = HorasEmpregado.Data) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado" & _
                " WHERE(HorasEmpregado.NumeroEmpregado >= 1 And HorasEmpregado.TipoHora = 0 And Not HorasEmpregado.UnidadeTempo Is Null)" & _
                IIf(dtmInicio <> Date.MinValue, " And HorasEmpregado.Data>='" & Format(dtmInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(dtmFim, "yyyy-MM-dd") & "'", "")

            ' This query has no date clause: the daily query correlates it by employee and day.
            strSqlFalta = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta, Faltas.Abreviatura " & _
                " FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta" & _
                " WHERE HorasEmpregado.TipoHora=1 And Faltas.TipoFalta<>3 And Faltas.ServicoExterno <> 0 And HorasEmpregado.NumeroEmpregado>=1"

            ' Covers all TipoHora 1 rows, which feed TotalMinutosFalta per employee and day.
            strSqlFaltasServicoExterno = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta" & _
                " FROM HorasEmpregado WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado>=1"

            ' Aggregates per employee and day. The BH columns take the same employee's earlier
            ' months of the same year, so a day in month 4 sums months 1 to 3 and days in January
            ' get 0. Validado is -1 when the day has no TipoHora 1 to 3 rows.
            strSqlEstatistica = "SELECT qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia, Max(qryHorasNormaisMinutos.MinutosTurno) As MinutosTurno,  " & _
                " Cast(Sum( Case When qryHorasNormaisMinutos.Horas Is Null Then 0 Else qryHorasNormaisMinutos.MinutosPrevistos End) As Int) As MinutosPrevistos," & _
                " Cast(Sum( Case When (qryHorasNormaisMinutos.Horas Is Null) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuados End) As Int) As MinutosEfectuados, " & _
                " Cast(Sum( Case When (qryHorasNormaisMinutos.HorasNormais Is Null Or (Not qryHorasNormaisMinutos.Horas Is Null And dbo.Ferias(qryHorasNormaisMinutos.NumeroEmpregado,qryHorasNormaisMinutos.Data)=qryHorasNormaisMinutos.NumeroEmpregado)) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuadosNormais End) As Int) As MinutosEfectuadosNormais, " & _
                " Max(qryHorasNormaisMinutos.HorasTurnosMes) As HorasTurnosMes," & _
                " (Select Sum(qryHorasEmpregadoFaltasServicoExterno.Minutos) From (" & strSqlFalta & ") As qryHorasEmpregadoFaltasServicoExterno Where qryHorasEmpregadoFaltasServicoExterno.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltasServicoExterno.Data=qryHorasNormaisMinutos.Data) As MinutosServicoExterno," & _
                " (Select sum(abs(DateDiff(minute ,'1899-12-30',Horas))) From HorasEmpregado Where HorasEmpregado.TipoHora=1 And qryHorasNormaisMinutos.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutos.Data = HorasEmpregado.Data And HorasEmpregado.CodigoFalta In (Select Faltas.CodigoFalta From Faltas Where TipoFalta In(3,14))) As MinutosBaixaFerias," & _
                " (Select IsNull(Sum(qryControloExtrasSub.Minutos),0) From (" & strSqlFiltroEsc & ") As qryControloExtrasSub Where qryControloExtrasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosExtras," & _
                " (Select IsNull(Sum(qryControloExtrasGozadasSub.Minutos),0) From (" & strSqlFiltroFalta & ") As qryControloExtrasGozadasSub Where qryControloExtrasGozadasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasGozadasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasGozadasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasGozadasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosFaltas," & _
                " (Select Sum(qryHorasEmpregadoFaltas.Minutos) From (" & strSqlFaltasServicoExterno & ") As qryHorasEmpregadoFaltas " & _
                "Where qryHorasEmpregadoFaltas.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltas.Data=qryHorasNormaisMinutos.Data) As TotalMinutosFalta," & _
                " Isnull((Select Max(Isnull(HorasEmpregado.Validado,0)) From HorasEmpregado Where HorasEmpregado.TipoHora In(1,2,3) And HorasEmpregado.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And HorasEmpregado.Data=qryHorasNormaisMinutos.Data),-1) As Validado, Max(qryHorasNormaisMinutos.HorarioEmFeriado) As HorarioEmFeriado, " & _
                " Max(qryHorasNormaisMinutos.FolgaPrimeiraSemana) As FolgaPrimeiraSemana, Max(qryHorasNormaisMinutos.FolgaUltimaSemana) As FolgaUltimaSemana" & _
                " FROM (" & strSqlPessoal & ") As qryHorasNormaisMinutos" & _
                " Group By qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia"

            ' InStr returns a position, and <> False compares it with 0. Any match therefore
            ' chooses the single quote.
            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> False Then
                strLikeOperator = "'"
            Else
                strLikeOperator = "#"
            End If

            ' " CentroCusto = '01'" becomes " qryHorasNormaisMinutosTotalDia.CentroCusto = '01'",
            ' while names without a space on both sides stay unchanged.
            strSqlFiltro = StrTran(strSqlFiltro, " CentroCusto ", " qryHorasNormaisMinutosTotalDia.CentroCusto ", 0, 0)
            strSqlFiltro = StrTran(strSqlFiltro, " Categoria ", " qryHorasNormaisMinutosTotalDia.Categoria ", 0, 0)
            strSqlFiltro = StrTran(strSqlFiltro, " NumeroEmpregado ", " qryHorasNormaisMinutosTotalDia.NumeroEmpregado ", 0, 0)

            ' Formats minutes as H:MM: 605 gives a non-breaking space, "10", ":" and "05". Here
            ' TurnosEfectuados adds a day only when MinutosTurno is positive, for example
            ' (470+15+0)/480=1. Other days give Null, which Sum skips. totalMinutosFalta sums all
            ' absence minutes of the centre. Quotes in the prefix are doubled inline before it is
            ' embedded.
            Dim strSql As String = "Select IsNull(qryHorasNormaisMinutosTotalDia.CentroCusto,'') + ' - ' + CentroCusto.Descricao As CentroCusto, Null As Categoria, Null As Empregado," & _
                " " & IIf(dtmInicio <> Date.MinValue, "dbo.HorarioTeoricoCentroCusto(qryHorasNormaisMinutosTotalDia.CentroCusto, '" & Replace(strSqlFiltroEx, "'", "''") & "', '" & Format(dtmInicio, "yyyy-MM-dd") & "', '" & Format(dtmFim, "yyyy-MM-dd") & "')", "Null") & " As HorasTeoricas," & _
                " (Right('" & ChrW(160) & "' + RTrim(Cast(" & _
                "IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)/60" & _
                " As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)%60" & _
                " As Char)),2)) As HorasPrevistas," & _
                " ((Right('" & ChrW(160) & "' + RTrim(Cast(" & _
                "IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)/60" & _
                " As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosEfectuados+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0)),0)%60" & _
                " As Char)),2)) ) As HorasEfectuadas," & _
                " " & IIf(dtmInicio <> Date.MinValue, "dbo.HorarioTeoricoCentroCusto(qryHorasNormaisMinutosTotalDia.CentroCusto, '" & Replace(strSqlFiltroEx, "'", "''") & "', '" & Format(dtmInicio, "yyyy-MM-dd") & "', '" & Format(dtmFim, "yyyy-MM-dd") & "')", "Null") & " As TurnosTeoricos," & _
                " (Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosTurno>0 Then qryHorasNormaisMinutosTotalDia.NumeroHorarios-(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End) Else Null End) ) As TurnosPrevistos," & _
                " (Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosTurno>0 Then (IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno End)) As TurnosEfectuados," & _
                " Max(qryHorasNormaisMinutosTotalDia.Validado) As Validado," & _
                " 0 As Tipo, qryHorasNormaisMinutosTotalDia.CentroCusto As CentroCusto1, Null As Categoria1, Null As NumeroEmpregado1," & _
                " Sum(qryHorasNormaisMinutosTotalDia.totalMinutosFalta) As totalMinutosFalta" & _
                " From CentroCusto INNER JOIN (" & strSqlEstatistica & ") As qryHorasNormaisMinutosTotalDia ON CentroCusto.CentroCusto = qryHorasNormaisMinutosTotalDia.CentroCusto" & _
                    IIf(strSqlFiltro <> "", " Where", "") & strSqlFiltro & _
                " Group By qryHorasNormaisMinutosTotalDia.CentroCusto, CentroCusto.Descricao"

            objConn.DataAdapter.SelectCommand.CommandText = strSql

            ' Fill adds to the new, empty table, and the grid is bound only after the query
            ' succeeds.
            objConn.DataAdapter.Fill(dttDados)
            grdDadosCentrosCusto.DataSource = dttDados
            grdDadosCentrosCusto.DataBind()

            ' When rows are found, lblMsg is left exactly as it was.
            If grdDadosCentrosCusto.Rows.Count = 0 And lblMsg.Text = "" Then
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Não existem registos para o filtro indicado"
                lblMsg.Visible = True
            End If

        Catch ex As Exception
            ' Every exception, from parsing to SQL, is shown as an error text, and the grid is not
            ' rebound.
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

End Class
