' Builds and shows a per-employee grid of time and bank-hours totals for the category in
' lblCategoria. OpcoesCamposCategoria decides which of five optional columns (Campo1 to Campo5)
' appear and supplies their titles. The SQL is layered as nested derived tables: single-purpose
' subqueries on HorasEmpregado feed a per-employee-per-day query (qryHorasNormaisMinutosTotalDia),
' and the final statement groups that query again per employee. The maximum UnidadeTempo in the
' category decides whether the optional columns are computed as counts (when it is 2) or as "h:mm"
' strings. The final SQL is handed to calcularTurnosTeoricos and
' CompararTurnosTeoricos_Realizados, then bound to grdDadosPessoal.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Drawing
Imports System.Web.UI.HtmlControls
Imports LordaVex
Imports LordaVex.DAL.OLEDB

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Fills grdDadosPessoal from a query assembled here; strSqlFiltro becomes the final WHERE
    ''' clause, and dblPesquisar is not read in this method.
    ''' </summary>
    Private Sub CarregaGrelhaPessoal(ByVal strSqlFiltro As String, ByVal dblPesquisar As Boolean)
        ' One flag per optional column; each is set when its Campo name appears among the visible
        ' fields configured for the category.
        Dim dblTemCampo1, dblTemCampo2, dblTemCampo3, dblTemCampo4, dblTemCampo5 As Boolean
        Dim dtbPessoal As New DataTable
        Dim dtbDados As DataTable
        Dim datProcessamentoInicio, datProcessamento As Date
        Dim i As Integer
        Dim intModoControlo As Integer
        Dim objDAL As New LigacaoOLEDB
        dtbDados = New DataTable
        Dim strSqlHorasMinutosNormais As String
        Dim strSqlHorasMinutosNormaisExtras As String
        Dim strSqlHorasMinutosNormaisFaltas As String
        Dim strSqlHorasMinutosNormaisExtrasTotalDia As String
        Dim strSqlHorasEmpregadoFaltasServicoExterno As String
        Dim strSqlHorasEmpregadoFaltas As String
        ' Holds one title per optional column; an empty string stays when that field is not
        ' configured.
        Dim txtTitulosLinha(6, 2) As String
        Dim txtTituloLinha0 As String = ""

        Dim txtTituloLinha2, txtTituloLinha3, txtTituloLinha4 As String
        txtTituloLinha2 = ""
        txtTituloLinha3 = ""
        txtTituloLinha4 = ""
        Dim txtTituloEfectuadasComputadasBH As String = ""
        strSqlHorasMinutosNormaisExtrasTotalDia = ""
        strSqlHorasMinutosNormaisExtras = ""
        strSqlHorasMinutosNormaisFaltas = ""
        strSqlHorasMinutosNormais = ""
        strSqlHorasEmpregadoFaltasServicoExterno = ""
        strSqlHorasEmpregadoFaltas = ""

        'Controlo CentroCusto/Categoria
        If lblCategoria.Text = "" Then
            Exit Sub
        End If

        ' Stored in the class-level field as well as used in the lookup below, so other code
        ' reading intEsta_Opcao sees this option number.
        intEsta_Opcao = 110
        ' The category text has single quotes doubled so it can sit inside a SQL string literal;
        ' Ocultar=0 drops hidden fields, and the ordering only matters if a Campo repeats, since
        ' the later row's Descricao then wins.
        Dim Campos As String = "Select Campo, Descricao From OpcoesCamposCategoria Where Opcao=" & intEsta_Opcao & " And Categoria='" & Replace(lblCategoria.Text, "'", "''") & "' And Ocultar=0 Order By OpcoesCamposCategoria.NumOrdem, OpcoesCamposCategoria.Campo"
        dtbPessoal = LigacaoFastOLEDB.FastExecReader(Campos)
        ' Only five Campo names are recognised; any other configured field is ignored, and its
        ' column is emitted as Null.
        For i = 0 To dtbPessoal.Rows.Count - 1
            If dtbPessoal.Rows(i).Item("Campo") = "BancoHorasAcumulado" Then
                dblTemCampo1 = True
                txtTituloLinha0 = dtbPessoal.Rows(i).Item("Descricao")
            ElseIf dtbPessoal.Rows(i).Item("Campo") = "HorasTeoricas" Then
                dblTemCampo2 = True
                txtTituloLinha2 = dtbPessoal.Rows(i).Item("Descricao")
            ElseIf dtbPessoal.Rows(i).Item("Campo") = "HorasHorario" Then
                dblTemCampo3 = True
                txtTituloLinha3 = dtbPessoal.Rows(i).Item("Descricao")
            ElseIf dtbPessoal.Rows(i).Item("Campo") = "HorasNormaisEfectuadas" Then
                dblTemCampo4 = True
                txtTituloLinha4 = dtbPessoal.Rows(i).Item("Descricao")
            ElseIf dtbPessoal.Rows(i).Item("Campo") = "HorasTotaisEfectuadas" Then
                dblTemCampo5 = True
                txtTituloEfectuadasComputadasBH = dtbPessoal.Rows(i).Item("Descricao")
            End If
        Next

        Try

            ' Shown before the query runs, so the panel stays visible even when an error is
            ' reported in the Catch.
            pnlPessoal.Visible = True
            grdDadosPessoal.Visible = True
            ' The final SELECT reads from the derived table aliased
            ' qryHorasNormaisMinutosTotalDia, so bare column names in the filter are passed to
            ' StrTran together with their alias-qualified form, each padded with spaces.
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " CentroCusto ", " qryHorasNormaisMinutosTotalDia.CentroCusto ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " Categoria ", " qryHorasNormaisMinutosTotalDia.Categoria ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " NumeroEmpregado ", " qryHorasNormaisMinutosTotalDia.NumeroEmpregado ", 0, 0)

            ' Both dates are read only when the start label has text; otherwise datProcessamento
            ' stays Date.MinValue and every date range below is left out. The lower bound comes
            ' from lblDataInicio and the upper from lblDataFim, whatever the variable names say.
            ' If CDate cannot parse either label, the exception reaches the Catch.
            If Not lblDataInicio.Text = "" Then
                datProcessamento = CDate(lblDataInicio.Text)
                datProcessamentoInicio = CDate(lblDataFim.Text)
            End If

            ' Bank-hours credit per record: DateDiff from 1899-12-30 turns the stored time into
            ' minutes, which are then scaled by the escalão's PercentagemBH. For example, 120
            ' minutes at 1.5 gives 180. Rows with TipoHora 6 dated in January count 0. The RIGHT
            ' JOINs keep HorasEmpregado rows that have no matching escalão or justification.
            strSqlHorasMinutosNormaisExtras = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, Case When HorasEmpregado.TipoHora=6 And Month(HorasEmpregado.Data)=1 then 0 else Cast(DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Int) * EspecialidadesEscaloes.PercentagemBH End As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.CodigoFalta, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes FROM JustificacaoExtras RIGHT JOIN (EspecialidadesEscaloes RIGHT JOIN HorasEmpregado ON EspecialidadesEscaloes.Escalao = HorasEmpregado.CodigoExtra) ON JustificacaoExtras.JustificacaoExtra = HorasEmpregado.JustificacaoExtra WHERE HorasEmpregado.NumeroEmpregado>=1 AND (HorasEmpregado.TipoHora=6 Or (((HorasEmpregado.TipoHora) In (2,3)) AND (Not (HorasEmpregado.JustificacaoExtra) Is Null) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) "

            ' Tracing the parentheses, the WHERE reads NumeroEmpregado>=1 AND (TipoHora=6 OR
            ' branch B OR branch C). This date range is appended inside branch B, so it limits
            ' only that alternative.
            strSqlHorasMinutosNormaisExtras &= IIf(datProcessamento <> Date.MinValue, " And HorasEmpregado.Data>='" & Format(datProcessamento, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datProcessamentoInicio, "yyyy-MM-dd") & "'", "")

            ' Closes branch B, which requires a justification value of 0 (a null JustificacaoExtra
            ' counts as 0). It then opens branch C, which has no date range and no non-null
            ' justification check but requires ControloExtras=1.
            strSqlHorasMinutosNormaisExtras &= " AND ( (Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) = 0)" &
                                                ") OR (((HorasEmpregado.NumeroEmpregado)>=1)" &
                                                    " AND ((HorasEmpregado.TipoHora) In (2,3))" &
                                                    " AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " &
                                    " AND ((Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) =0 ) AND ((EspecialidadesEscaloes.ControloExtras)=1)))"

            ' Minutes taken from the bank: TipoHora 1 rows whose Faltas.Compensacao equals the
            ' JustificacaoExtra of the row with Filtro=-1. No date range is applied here; the
            ' correlated subquery that uses it limits by year and month.
            strSqlHorasMinutosNormaisFaltas = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.Horas, DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoFalta, HorasEmpregado.CodigoExtra, Faltas.Compensacao, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta WHERE (((HorasEmpregado.NumeroEmpregado)>=1)" &
                " AND HorasEmpregado.TipoHora=1 And Faltas.Compensacao = (Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1) )"

            ' Minutes of TipoHora 1 records whose Faltas row has ServicoExterno set and TipoFalta
            ' other than 3. abs() keeps the minutes positive.
            strSqlHorasEmpregadoFaltasServicoExterno = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta, Faltas.Abreviatura " &
                " FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta WHERE HorasEmpregado.TipoHora=1 And Faltas.TipoFalta<>3 And Faltas.ServicoExterno <> 0 And HorasEmpregado.NumeroEmpregado>=1"

            ' All TipoHora 1 minutes with no join to Faltas; they are summed per day into
            ' TotalMinutosFalta.
            strSqlHorasEmpregadoFaltas = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta" &
               " FROM HorasEmpregado WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado>=1"

            ' One row per TipoHora 0 record with a UnidadeTempo, joined to the processing day in
            ' DiasProcEmpregado on Data = Inicio. Correlated subqueries add that weekday's
            ' schedule periods (their count and the sum of MinimoHoras as MinutosPrevistos), the
            ' shift and tolerance minutes, the monthly planned value (TurnosMes when UnidadeTempo
            ' is '2', else HorasMes), and the first- and last-week rest values defaulting to 0.
            strSqlHorasMinutosNormais = "SELECT Pessoal.CentroCusto, Pessoal.Categoria, HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.UnidadeTempo, " &
                " (Select Count(HorariosPeriodos.Horario) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.HorarioDiaTrabalho, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As NumeroHorarios, " &
                " HorasEmpregado.Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As MinutosEfectuados, HorasEmpregado.HorasNormais, abs(DateDiff(minute ,'1899-12-30',HorasNormais)) As MinutosEfectuadosNormais, " &
                " (Select sum(abs(DateDiff(minute ,'1899-12-30',MinimoHoras))) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.Horario, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As MinutosPrevistos, " &
                " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.HorasTurno)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosTurno," &
                " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.ToleranciaDia)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosToleranciaDia," &
                " Case When HorasEmpregado.Validado Is Null Then 0 Else HorasEmpregado.Validado End As Validado, (Select Case When HorasEmpregado.UnidadeTempo='2' Then HorasEmpregadoMesPrevisto.TurnosMes Else HorasEmpregadoMesPrevisto.HorasMes End From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As HorasTurnosMes," &
                " Isnull((Select Top 1 HorariosPeriodos.Horario From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana=-1 And HorariosPeriodos.Horario=DiasProcEmpregado.Horario),0) As HorarioEmFeriado, " &
                " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaPrimeiraSemana, " &
                " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaUltimaSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaUltimaSemana " &
                " FROM Pessoal INNER JOIN (HorasEmpregado INNER JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And DiasProcEmpregado.Inicio  = HorasEmpregado.Data) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado" &
                " WHERE(HorasEmpregado.NumeroEmpregado >= 1 And HorasEmpregado.TipoHora = 0 And Not HorasEmpregado.UnidadeTempo Is Null)" &
                IIf(datProcessamento <> Date.MinValue, " And HorasEmpregado.Data>='" & Format(datProcessamento, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datProcessamentoInicio, "yyyy-MM-dd") & "'", "")

            ' Collapses the record-level query to one row per employee and day.
            ' MinutosEfectuadosNormais is 0 for a day with Horas present where dbo.Ferias returns
            ' the employee's own number. BHMinutosExtras and BHMinutosFaltas sum only records from
            ' the same year, in earlier months, dated on or before that day, so a March day sees
            ' January and February movements. Validado becomes -1 when the day has no TipoHora 1,
            ' 2 or 3 record.
            strSqlHorasMinutosNormaisExtrasTotalDia = "SELECT qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia, Max(qryHorasNormaisMinutos.MinutosTurno) As MinutosTurno, " &
                "  Cast(Sum( Case When qryHorasNormaisMinutos.Horas Is Null Then 0 Else qryHorasNormaisMinutos.MinutosPrevistos End) As Int) As MinutosPrevistos, Cast(Sum( Case When (qryHorasNormaisMinutos.Horas Is Null) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuados End) As Int) As MinutosEfectuados, " &
                " Cast(Sum( Case When (qryHorasNormaisMinutos.HorasNormais Is Null Or (Not qryHorasNormaisMinutos.Horas Is Null And dbo.Ferias(qryHorasNormaisMinutos.NumeroEmpregado,qryHorasNormaisMinutos.Data)=qryHorasNormaisMinutos.NumeroEmpregado)) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuadosNormais End) As Int) As MinutosEfectuadosNormais, " &
                " Max(qryHorasNormaisMinutos.HorasTurnosMes) As HorasTurnosMes," &
                " (Select Sum(qryHorasEmpregadoFaltasServicoExterno.Minutos) From (" & strSqlHorasEmpregadoFaltasServicoExterno & ") As qryHorasEmpregadoFaltasServicoExterno Where qryHorasEmpregadoFaltasServicoExterno.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltasServicoExterno.Data=qryHorasNormaisMinutos.Data) As MinutosServicoExterno," &
                " (Select sum(abs(DateDiff(minute ,'1899-12-30',Horas))) From HorasEmpregado Where HorasEmpregado.TipoHora=1 And qryHorasNormaisMinutos.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutos.Data = HorasEmpregado.Data And HorasEmpregado.CodigoFalta In (Select Faltas.CodigoFalta From Faltas Where TipoFalta In(3,14))) As MinutosBaixaFerias," &
                " (Select IsNull(Sum(qryControloExtrasSub.Minutos),0) From (" & strSqlHorasMinutosNormaisExtras & ") As qryControloExtrasSub Where qryControloExtrasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosExtras," &
                " (Select IsNull(Sum(qryControloExtrasGozadasSub.Minutos),0) From (" & strSqlHorasMinutosNormaisFaltas & ") As qryControloExtrasGozadasSub Where qryControloExtrasGozadasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasGozadasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasGozadasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasGozadasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosFaltas," &
                " (Select Sum(qryHorasEmpregadoFaltas.Minutos) From (" & strSqlHorasEmpregadoFaltas & ") As qryHorasEmpregadoFaltas Where qryHorasEmpregadoFaltas.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltas.Data=qryHorasNormaisMinutos.Data) As TotalMinutosFalta," &
                " Isnull((Select Max(Isnull(HorasEmpregado.Validado,0)) From HorasEmpregado Where HorasEmpregado.TipoHora In(1,2,3) And HorasEmpregado.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And HorasEmpregado.Data=qryHorasNormaisMinutos.Data),-1) As Validado," &
                " Max(qryHorasNormaisMinutos.HorarioEmFeriado) As HorarioEmFeriado, " &
                " Max(qryHorasNormaisMinutos.FolgaPrimeiraSemana) As FolgaPrimeiraSemana, Max(qryHorasNormaisMinutos.FolgaUltimaSemana) As FolgaUltimaSemana" &
                " FROM (" & strSqlHorasMinutosNormais & ") As qryHorasNormaisMinutos" &
                " Group By qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia"
            ' Name is built as the numeric code via Str plus " - " plus Nome. The leading
            ' CentroCusto and Categoria are Null here; the real values travel as CentroCusto1 and
            ' Categoria1 further on.
            Dim strSql As String = "Select Null As CentroCusto, Null As Categoria, Str(qryHorasNormaisMinutosTotalDia.NumeroEmpregado) + ' - ' + qryHorasNormaisMinutosTotalDia.Nome AS Empregado,"
            ' The mode is the largest UnidadeTempo among the category's day rows, ignoring
            ' strSqlFiltro. Appending "" and applying Val turns a missing result into 0, which
            ' selects the "h:mm" branches.
            intModoControlo = Val(LigacaoFastOLEDB.FastExecScalar("Select Max(qryHorasNormaisMinutosTotalDia.UnidadeTempo) From (" & strSqlHorasMinutosNormaisExtrasTotalDia & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.Categoria='" & Replace(lblCategoria.Text, "'", "''") & "'") & "")
            If dblTemCampo1 Then
                ' The bank balance in shifts is (extras minutes - taken minutes) / shift minutes,
                ' using T-SQL integer division. For example, (1000 - 100) / 480 gives 1.
                strSql &= " ((Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosExtras As Int))-Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosFaltas As Int)))/Max(qryHorasNormaisMinutosTotalDia.MinutosTurno)) As Campo1,"
                txtCampo1 = txtTituloLinha0
            Else
                strSql &= " Null As Campo1,"
            End If
            If dblTemCampo2 Then
                ' The theoretical value is the monthly planned value minus the bank balance,
                ' floored at 0, then less each day's MinutosBaixaFerias/MinutosTurno. For example,
                ' a planned 22 with a balance of 2 gives 20; two days of 480 out of a 480 shift
                ' subtract 2, giving 18.
                strSql &= " (Case When ((Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosExtras As Int))-Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosFaltas As Int)))/Max(qryHorasNormaisMinutosTotalDia.MinutosTurno)) > IsNull(Max(qryHorasNormaisMinutosTotalDia.HorasTurnosMes),0) Then 0 Else (IsNull(Max(qryHorasNormaisMinutosTotalDia.HorasTurnosMes),0) - ((Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosExtras As Int))-Max(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosFaltas As Int)))/Max(qryHorasNormaisMinutosTotalDia.MinutosTurno))) End) -Sum(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End) As Campo2,"
                txtCampo2 = txtTituloLinha2
            Else
                strSql &= " Null As Campo2,"
            End If
            If dblTemCampo3 Then
                ' In the count mode, each day contributes its number of schedule periods less the
                ' sick or holiday minutes divided by the shift. For example, 1 period with 480 of
                ' 480 minutes absent contributes 0.
                If intModoControlo = 2 Then
                    strSql &= " Sum(qryHorasNormaisMinutosTotalDia.NumeroHorarios-(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End)) As Campo3,"
                Else
                    ' Formats planned minutes less sick or holiday minutes as hours:minutes.
                    ' ChrW(160), a non-breaking space, pads the hours, and Right keeps at most
                    ' four characters; minutes get a leading zero. For example, 2530 becomes 42
                    ' and 10, shown as " 42:10".
                    strSql &= " (Right('" & ChrW(160) & "' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(Sum(qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)%60 As Char)),2)) As Campo3,"

                End If
                txtCampo3 = txtTituloLinha3
            Else
                strSql &= " Null As Campo3,"
            End If
            If dblTemCampo4 Then
                If intModoControlo = 2 Then
                    ' Each day's normal minutes plus tolerance plus external-service minutes are
                    ' divided by that day's shift before summing. For example, 470+10+0 over 480
                    ' counts 1.
                    strSql &= " Sum((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno) As Campo4,"
                Else
                    ' Same hours:minutes layout as Campo3, but built from normal plus
                    ' external-service minutes; tolerance is not added in this mode.
                    strSql &= " (Right('" & ChrW(160) & "' + RTrim(Cast(Sum(IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(Sum(IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))%60 As Char)),2)) As Campo4,"

                End If
                txtCampo4 = txtTituloLinha4
            Else
                strSql &= " Null As Campo4,"
            End If
            If dblTemCampo5 Then
                If intModoControlo = 2 Then
                    ' Like Campo4, but starts from all worked minutes (MinutosEfectuados) instead
                    ' of only the normal ones.
                    strSql &= " Sum((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno) As Campo5,"
                Else
                    strSql &= " (Right('" & ChrW(160) & "' + RTrim(Cast(Sum(IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(Sum(IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))%60 As Char)),2)) As Campo5,"

                End If
                txtCampo5 = txtTituloEfectuadasComputadasBH
            Else
                strSql &= " Null As Campo5,"
            End If
            ' Campo6 is always Null, so the grid keeps a fixed column set whatever is configured.
            strSql &= " Null As Campo6,"

            'Calculo Turnos teóricos

            strSql &= " Max(qryHorasNormaisMinutosTotalDia.Validado) As Validado, 2 As Tipo, qryHorasNormaisMinutosTotalDia.CentroCusto As CentroCusto1, qryHorasNormaisMinutosTotalDia.Categoria As Categoria1, qryHorasNormaisMinutosTotalDia.NumeroEmpregado As NumeroEmpregado1," &
                 " Max(qryHorasNormaisMinutosTotalDia.MinutosTurno) As MinutosTurno, Sum(qryHorasNormaisMinutosTotalDia.totalMinutosFalta) As totalMinutosFalta, Max(qryHorasNormaisMinutosTotalDia.HorarioEmFeriado) As HorarioEmFeriado," &
                 " Max(FolgaPrimeiraSemana) As FolgaPrimeiraSemana, Max(FolgaUltimaSemana) As FolgaUltimaSemana From (" & strSqlHorasMinutosNormaisExtrasTotalDia & ") As qryHorasNormaisMinutosTotalDia" & IIf(strSqlFiltro <> "", " Where " & strSqlFiltro, "") &
                 " Group By qryHorasNormaisMinutosTotalDia.CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria, qryHorasNormaisMinutosTotalDia.NumeroEmpregado, qryHorasNormaisMinutosTotalDia.Nome" &
                 " Order By qryHorasNormaisMinutosTotalDia.CentroCusto, qryHorasNormaisMinutosTotalDia.Categoria, qryHorasNormaisMinutosTotalDia.NumeroEmpregado"
            ' Both helpers receive the finished SQL and mode before the grid is filled from the
            ' same SQL.
            calcularTurnosTeoricos(strSql, intModoControlo)
            CompararTurnosTeoricos_Realizados(strSql, intModoControlo)

            ' The query runs through objDAL's adapter into a fresh DataTable, so rows from an
            ' earlier load are not mixed in.
            objDAL.DataAdapter.SelectCommand.CommandText = strSql
            objDAL.DataAdapter.Fill(dtbDados)
            grdDadosPessoal.DataSource = dtbDados
            grdDadosPessoal.DataBind()
            ' The "no records" notice is set only when lblMsg is empty, so a message already
            ' placed on the label is not overwritten.
            If grdDadosPessoal.Rows.Count = 0 And lblMsg.Text = "" Then
                lblMsg.ForeColor = Color.Blue
                lblMsg.Text = "Não existem registos para o filtro indicado"
                lblMsg.Visible = True
            End If
        Catch ex As Exception
            ' Any failure while building, running or binding the query is shown in red on lblMsg
            ' instead of propagating.
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the show link for the hide link, reveals the detail panel and loads the detail grid.
    ''' </summary>
    Protected Sub lnkEmpregadoDetalhe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkEmpregadoDetalhe.Click
        lnkEmpregadoDetalhe.Visible = False
        lnkEmpregadoDetalheOcultar.Visible = True
        pnlPessoalDetalhe.Visible = True
        CarregaGrelhaPessoalDetalhe(False, False, False, False, False)
    End Sub

End Class
