' Builds and runs one SQL query that lists, day by day, the scheduled, worked and hour-bank
' figures for a single employee in a category, and binds the result to grdDadosPessoalDetalhe. The
' filter comes from page labels. Optional columns are switched on by the category's rows in
' OpcoesCamposCategoria. Several SQL strings are nested: per-day schedule rows are wrapped in a
' per-day aggregate, which absence, external-service and hour-bank subqueries feed through
' correlated lookups. Column formats depend on the largest UnidadeTempo in the category: 2 gives
' counts divided by MinutosTurno, and any other value gives hours:minutes text. Two class fields
' receive column positions, and errors or empty results are reported through lblMsg.
Imports System.Data
Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports Microsoft.VisualBasic
Imports System.Drawing

Partial Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' The five flags arrive ByVal and are only ever switched on by the OpcoesCamposCategoria loop
    ''' below, never off. A caller passing True gets the column even when the category does not
    ''' configure it, but then its header text stays empty.
    ''' </summary>
    Private Sub CarregaGrelhaPessoalDetalhe(ByVal cpoBancoHorasAcumulado As Boolean, ByVal cpoHorasTeoricas As Boolean, ByVal cpoHorasHorario As Boolean, ByVal cpoHorasNormaisEfectuadas As Boolean, ByVal cpoHorasTotaisEfectuadas As Boolean)

        Dim tabelaOpcoes As New Data.DataTable
        Dim dataInicio As Date, dataFim As Date
        Dim intLinha As Integer, intTipoDiaSemanaTotalDia As Integer
        Dim cn As New LigacaoOLEDB

        Dim tabelaPessoal As New System.Data.DataTable
        Dim colunasOptativas As String = ""
        Dim cabecalhoTurnos(6, 2) As String
        Dim CpoBancoHorasAcumuladoTexto As String = ""
        Dim CpoHorasTeoricasTexto As String = ""

        Dim CpoHorasHorasHorario As String = ""
        Dim CpoHorasHorasNormaisEfectuadas As String = ""
        Dim CpoHorasHorasTotaisEfectuadas As String = ""
        Dim strSelect As String
        Dim sqlAusenciasHoras As String = ""
        Dim sqlAusenciasServicoExterno As String = ""
        Dim sqlBHHorasGozadas As String = ""
        Dim sqlHorasHorario As String = ""
        Dim sqlHorasTurnoDia As String = ""
        Dim sqlHorasTurnoMes As String = ""

        ' Without a category there is nothing to filter on, so the grid and lblMsg are left as
        ' they were.
        If lblCategoria.Text = "" Then Exit Sub

        ' The label text is converted to Date implicitly. With no start date both variables keep
        ' their default value, the inner queries below then drop their date bounds, and the outer
        ' filter formats both bounds as that default.
        If lblDataInicio.Text <> "" Then
            dataInicio = lblDataInicio.Text
            dataFim = lblDataFim.Text
        End If

        ' Sets the class field that selects which option set of OpcoesCamposCategoria belongs to
        ' this grid. The same value is used in the query on the next statements.
        intEsta_Opcao = 110

        Dim StringComparar, strDelimitador As String
        StringComparar = "sqloledb"
        ' The connection string decides the date literal delimiter. Only SelWhere uses it; the
        ' inner queries below always write dates between single quotes.
        If InStr(LerWebConfig("ConnStr"), StringComparar) <> 0 Then
            ' Dados são SQL Server
            strDelimitador = "'"
        Else
            ' Dados são Access
            strDelimitador = "#"
        End If

        ' Outer filter on the aggregated day rows. Quotes in the category are doubled so the
        ' literal stays closed. Val turns a non-numeric employee label into 0. Both date bounds
        ' are inclusive.
        Dim SelWhere As String = "Categoria='" & Replace(lblCategoria.Text, "'", "''") & "' And NumeroEmpregado=" & Val(lblNumeroEmpregado.Text) & " And Data >= " & strDelimitador & Format(dataInicio, "yyyy-MM-dd") & strDelimitador & " And Data <= " & strDelimitador & Format(dataFim, "yyyy-MM-dd") & strDelimitador

        ' Only fields not hidden (Ocultar=0) are returned, in NumOrdem then Campo order. Each
        ' field's Descricao becomes the header of the matching grid column.
        strSelect = "Select Campo, Descricao From OpcoesCamposCategoria Where Opcao=" & intEsta_Opcao & " And Categoria='" & Replace(lblCategoria.Text, "'", "''") & "' And Ocultar=0 Order By OpcoesCamposCategoria.NumOrdem, OpcoesCamposCategoria.Campo"
        tabelaOpcoes = LigacaoFastOLEDB.FastExecReader(strSelect)

        ' Each recognised Campo value sets its flag and keeps its Descricao as the column alias.
        ' Unknown Campo values are ignored. A repeated Campo leaves the last Descricao.
        For intLinha = 0 To tabelaOpcoes.Rows.Count - 1
            If tabelaOpcoes.Rows(intLinha)("Campo") = "BancoHorasAcumulado" Then
                cpoBancoHorasAcumulado = True
                CpoBancoHorasAcumuladoTexto = tabelaOpcoes.Rows(intLinha)("Descricao")
            ElseIf tabelaOpcoes.Rows(intLinha)("Campo") = "HorasTeoricas" Then
                cpoHorasTeoricas = True
                CpoHorasTeoricasTexto = tabelaOpcoes.Rows(intLinha)("Descricao")
            ElseIf tabelaOpcoes.Rows(intLinha)("Campo") = "HorasHorario" Then
                cpoHorasHorario = True
                CpoHorasHorasHorario = tabelaOpcoes.Rows(intLinha)("Descricao")
            ElseIf tabelaOpcoes.Rows(intLinha)("Campo") = "HorasNormaisEfectuadas" Then
                cpoHorasNormaisEfectuadas = True
                CpoHorasHorasNormaisEfectuadas = tabelaOpcoes.Rows(intLinha)("Descricao")
            ElseIf tabelaOpcoes.Rows(intLinha)("Campo") = "HorasTotaisEfectuadas" Then
                cpoHorasTotaisEfectuadas = True
                CpoHorasHorasTotaisEfectuadas = tabelaOpcoes.Rows(intLinha)("Descricao")
            End If
        Next

        Try

            ' The panel and grid are shown before the query runs, so they stay visible even when
            ' the Catch below reports an error.
            pnlPessoal.Visible = True
            grdDadosPessoal.Visible = True

            ' StrTran is given space-padded column names to prefix with
            ' qryHorasNormaisMinutosTotalDia. That is the alias the outer query gives the
            ' aggregated derived table.
            SelWhere = StrTran(SelWhere, " CentroCusto ", " qryHorasNormaisMinutosTotalDia.CentroCusto ", 0, 0)
            SelWhere = StrTran(SelWhere, " Categoria ", " qryHorasNormaisMinutosTotalDia.Categoria ", 0, 0)
            SelWhere = StrTran(SelWhere, " NumeroEmpregado ", " qryHorasNormaisMinutosTotalDia.NumeroEmpregado ", 0, 0)

            If lblDataInicio.Text <> "" Then
                dataInicio = lblDataInicio.Text
                dataFim = lblDataFim.Text
            End If

            'Controlo_Extras
            sqlHorasTurnoMes = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, Case When HorasEmpregado.TipoHora=6 And Month(HorasEmpregado.Data)=1 then 0 else Cast(DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Int) * EspecialidadesEscaloes.PercentagemBH End As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.CodigoFalta, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes FROM JustificacaoExtras RIGHT JOIN (EspecialidadesEscaloes RIGHT JOIN HorasEmpregado ON EspecialidadesEscaloes.Escalao = HorasEmpregado.CodigoExtra) ON JustificacaoExtras.JustificacaoExtra = HorasEmpregado.JustificacaoExtra WHERE HorasEmpregado.NumeroEmpregado>=1 AND (HorasEmpregado.TipoHora=6 Or (((HorasEmpregado.TipoHora) In (2,3)) AND (Not (HorasEmpregado.JustificacaoExtra) Is Null) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) "
            ' Hour-bank credit rows are TipoHora 6, or types 2 and 3 whose scale's Compensacao
            ' matches the JustificacaoExtras row with Filtro=-1 and whose justification Valor is 0
            ' or absent. Minutes are the time part counted from the 1899-12-30 base, multiplied by
            ' PercentagemBH; for example 02:30 with 1.5 gives 225. Type 6 rows dated in January
            ' count 0. The optional date bounds are spliced into the middle of the WHERE, inside
            ' the branch for justified types 2 and 3.
            sqlHorasTurnoMes = sqlHorasTurnoMes & IIf(dataInicio <> #12:00:00 AM#, " And HorasEmpregado.Data>='" & Format(dataInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(dataFim, "yyyy-MM-dd") & "'", "") & " AND ( (Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) = 0)) OR (((HorasEmpregado.NumeroEmpregado)>=1) AND ((HorasEmpregado.TipoHora) In (2,3)) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " & " AND ((Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) =0 ) AND ((EspecialidadesEscaloes.ControloExtras)=1)))"

            'BANCO HORAS: Horas Gozadas
            sqlBHHorasGozadas = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.Horas, DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoFalta, HorasEmpregado.CodigoExtra, Faltas.Compensacao, HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta WHERE (((HorasEmpregado.NumeroEmpregado)>=1) AND HorasEmpregado.TipoHora=1 And Faltas.Compensacao = (Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1) )"
            ' Hour-bank debit rows are absences (TipoHora 1) whose Faltas.Compensacao matches the
            ' Filtro=-1 justification. Their minutes are not scaled, and date bounds are appended
            ' only when a start date exists.
            sqlBHHorasGozadas = sqlBHHorasGozadas & IIf(dataInicio <> #12:00:00 AM#, " And HorasEmpregado.Data>='" & Format(dataInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(dataFim, "yyyy-MM-dd") & "'", "")

            'Horas Previstas e Efectuadas - HorasEmpregado
            sqlHorasHorario = "SELECT Pessoal.CentroCusto, Pessoal.Categoria, HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.UnidadeTempo, " & _
                            " (Select Count(HorariosPeriodos.Horario) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.HorarioDiaTrabalho, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As NumeroHorarios, " & _
                            " HorasEmpregado.Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As MinutosEfectuados, HorasEmpregado.HorasNormais, abs(DateDiff(minute ,'1899-12-30',HorasNormais)) As MinutosEfectuadosNormais, " & _
                            " (Select sum(abs(DateDiff(minute ,'1899-12-30',MinimoHoras))) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.Horario, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As MinutosPrevistos, " & _
                            " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.HorasTurno)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosTurno, (Select abs(DateDiff(minute ,'1899-12-30',Horarios.ToleranciaDia)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosToleranciaDia, Case When HorasEmpregado.Validado Is Null Then 0 Else HorasEmpregado.Validado End As Validado, (Select Case When HorasEmpregado.UnidadeTempo='2' Then HorasEmpregadoMesPrevisto.TurnosMes Else HorasEmpregadoMesPrevisto.HorasMes End From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As HorasTurnosMes, " & _
                            "Isnull((Select Top 1 HorariosPeriodos.Horario From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana=-1 And HorariosPeriodos.Horario=DiasProcEmpregado.Horario),0) As HorarioEmFeriado, " & _
                            " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaPrimeiraSemana, " & _
                            " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaUltimaSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaUltimaSemana " & _
                            " FROM Pessoal INNER JOIN (HorasEmpregado INNER JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And DiasProcEmpregado.Inicio  = HorasEmpregado.Data) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado WHERE" & _
                            "(HorasEmpregado.NumeroEmpregado >= 1 And HorasEmpregado.TipoHora = 0 And Not HorasEmpregado.UnidadeTempo Is Null)"
            ' Each TipoHora 0 row with a UnidadeTempo, joined to the same day in
            ' DiasProcEmpregado, yields one schedule row. NumeroHorarios counts weekday periods
            ' among HorarioDiaTrabalho, Horario2 and Horario3. MinutosPrevistos sums period
            ' minimums among Horario, Horario2 and Horario3. HorasTurnosMes reads TurnosMes when
            ' UnidadeTempo is '2', otherwise HorasMes.
            sqlHorasHorario = sqlHorasHorario & IIf(dataInicio <> #12:00:00 AM#, " And HorasEmpregado.Data>='" & Format(dataInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(dataFim, "yyyy-MM-dd") & "'", "")


            'Horas Gozadas Ausência
            sqlAusenciasServicoExterno = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta, Faltas.Abreviatura " & _
            " FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta " & _
            "WHERE HorasEmpregado.TipoHora=1 And Faltas.TipoFalta<>3 And Faltas.ServicoExterno <> 0 And HorasEmpregado.NumeroEmpregado>=1"

            'Horas Gozadas
            sqlAusenciasHoras = "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta " & _
            "FROM HorasEmpregado WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado>=1"

            'SELECT GERAL
            sqlHorasTurnoDia = "SELECT qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia, Max(qryHorasNormaisMinutos.MinutosTurno) As MinutosTurno, " & _
             "  Cast(Sum( Case When qryHorasNormaisMinutos.Horas Is Null Then 0 Else qryHorasNormaisMinutos.MinutosPrevistos End) As Int) As MinutosPrevistos, " & _
             "Cast(Sum( Case When (qryHorasNormaisMinutos.Horas Is Null) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuados End) As Int) As MinutosEfectuados, " & _
             " Cast(Sum( Case When (qryHorasNormaisMinutos.HorasNormais Is Null Or (Not qryHorasNormaisMinutos.Horas Is Null And dbo.Ferias(qryHorasNormaisMinutos.NumeroEmpregado,qryHorasNormaisMinutos.Data)=qryHorasNormaisMinutos.NumeroEmpregado)) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuadosNormais End) As Int) As MinutosEfectuadosNormais, " & _
             " Max(qryHorasNormaisMinutos.HorasTurnosMes) As HorasTurnosMes, " & _
             "(Select Sum(qryHorasEmpregadoFaltasServicoExterno.Minutos) From (" & sqlAusenciasServicoExterno & ") As qryHorasEmpregadoFaltasServicoExterno " & _
             "Where qryHorasEmpregadoFaltasServicoExterno.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltasServicoExterno.Data=qryHorasNormaisMinutos.Data) As MinutosServicoExterno, " & _
             "(Select sum(abs(DateDiff(minute ,'1899-12-30',Horas))) From HorasEmpregado Where HorasEmpregado.TipoHora=1 And qryHorasNormaisMinutos.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutos.Data = HorasEmpregado.Data And HorasEmpregado.CodigoFalta In (Select Faltas.CodigoFalta From Faltas Where TipoFalta In(3,14))) As MinutosBaixaFerias, " & _
             "(Select IsNull(Sum(qryControloExtrasSub.Minutos),0) From (" & sqlHorasTurnoMes & ") As qryControloExtrasSub Where qryControloExtrasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosExtras, " & _
             "(Select IsNull(Sum(qryControloExtrasGozadasSub.Minutos),0) From (" & sqlBHHorasGozadas & ") As qryControloExtrasGozadasSub Where qryControloExtrasGozadasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasGozadasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasGozadasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasGozadasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosFaltas, " & _
             "(Select Sum(qryHorasEmpregadoFaltas.Minutos) From (" & sqlAusenciasHoras & ") As qryHorasEmpregadoFaltas Where qryHorasEmpregadoFaltas.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltas.Data=qryHorasNormaisMinutos.Data) As TotalMinutosFalta, " & _
             "Isnull((Select Max(Isnull(HorasEmpregado.Validado,0)) From HorasEmpregado Where HorasEmpregado.TipoHora In(1,2,3) And HorasEmpregado.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And HorasEmpregado.Data=qryHorasNormaisMinutos.Data),-1) As Validado, " & _
             "Max(qryHorasNormaisMinutos.HorarioEmFeriado) As HorarioEmFeriado, " & _
             " Max(qryHorasNormaisMinutos.FolgaPrimeiraSemana) As FolgaPrimeiraSemana, Max(qryHorasNormaisMinutos.FolgaUltimaSemana) As FolgaUltimaSemana " & _
             "FROM (" & sqlHorasHorario & ") As qryHorasNormaisMinutos Group By qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia"
            ' Data is always the first grid column. Configured columns are appended after it, and
            ' the extra detail columns in colunasOptativas come after those.
            Dim strSelect1 As String = "Select qryHorasNormaisMinutosTotalDia.Data"


            ' The largest UnidadeTempo is taken over the whole category for the date range, not
            ' just this employee, so every row uses one layout. Appending "" before Val makes a
            ' missing result read as 0, which selects the hours:minutes layout.
            intTipoDiaSemanaTotalDia = Val(LigacaoFastOLEDB.FastExecScalar("Select Max(qryHorasNormaisMinutosTotalDia.UnidadeTempo) From (" & sqlHorasTurnoDia & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.Categoria='" & Replace(lblCategoria.Text, "'", "''") & "'") & "")

            ' The accumulated bank uses earlier months of the same year only, up to and including
            ' the row's date. The two integer minute totals are divided by MinutosTurno with
            ' integer division: 960 credit minus 480 debit over a 480-minute turn gives 1, and 700
            ' over 480 also gives 1. A MinutosTurno of 0 makes the server raise a divide error,
            ' which the Catch below reports.
            If cpoBancoHorasAcumulado Then
                strSelect1 = strSelect1 & ", (((Cast(qryHorasNormaisMinutosTotalDia.BHMinutosExtras As Int))-(Cast(qryHorasNormaisMinutosTotalDia.BHMinutosFaltas As Int)))/(qryHorasNormaisMinutosTotalDia.MinutosTurno)) As [" & CpoBancoHorasAcumuladoTexto & "]"
            End If

            If cpoHorasTeoricas Then
            End If

            If cpoHorasHorario Then
                ' Shift layout: the count of scheduled periods minus absence minutes (TipoFalta 3
                ' or 14) converted to turns. For example, 2 periods with 480 absence minutes and a
                ' 480-minute turn gives 1.
                If intTipoDiaSemanaTotalDia = 2 Then
                    strSelect1 = strSelect1 & ", (qryHorasNormaisMinutosTotalDia.NumeroHorarios-(Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno End)) As [" & CpoHorasHorasHorario & "]"
                    ' Hours:minutes text: whole hours, left-padded by one non-breaking space and
                    ' cut to the last 4 characters, then ':' and the two-digit remainder. For
                    ' example, 125 minutes gives a space-padded 2:05, and 600 minutes gives 10:00.
                    colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosPrevistos/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosPrevistos%60 As Char)),2)) As [Horas Horario]"
                    ' Stores the position of the schedule column in the class field, shifted by
                    ' one when the bank column comes before it.
                    IndexPessoalDetalheTurnosHorario = CInt(IIf(cpoBancoHorasAcumulado, 3, 2))
                Else
                    ' Hours layout shows scheduled minutes minus absence minutes as hours:minutes.
                    ' For example, 480 scheduled and 120 absent gives 6:00. A null difference
                    ' shows as 0:00.
                    strSelect1 = strSelect1 & ", (Right('" & ChrW(160) & "' + RTrim(Cast(IsNull((qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull((qryHorasNormaisMinutosTotalDia.MinutosPrevistos-Case When qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias Is Null Then 0 Else qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias End),0)%60 As Char)),2)) As [" & CpoHorasHorasHorario & "]"

                End If
                ' The raw absence minutes are listed beside the schedule column in both layouts.
                colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias%60 As Char)),2)) As [Ausência]"
            End If

            If cpoHorasNormaisEfectuadas Then
                ' In shift layout, normal worked minutes plus the day tolerance plus external
                ' service are divided by the turn length. For example, 420+30+30 over 480 gives 1,
                ' and the integer division drops any remainder.
                If intTipoDiaSemanaTotalDia = 2 Then
                    strSelect1 = strSelect1 & ", ((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno) As [" & CpoHorasHorasNormaisEfectuadas & "]"
                    colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)%60 As Char)),2)) As [H. Nor. Efetuadas]"
                Else
                    ' Hours layout adds normal worked minutes and external service minutes,
                    ' without tolerance. For example, 420 plus 60 shows as 8:00.
                    strSelect1 = strSelect1 & ", (Right('" & ChrW(160) & "' + RTrim(Cast((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/60 As Char)),4) + ':' + Right('0' + RTrim(Cast((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))%60 As Char)),2)) As [" & CpoHorasHorasNormaisEfectuadas & "]"
                End If
                ' The total worked minutes and the day tolerance are added as detail columns
                ' whenever normal hours are shown.
                colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosEfectuados/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosEfectuados%60 As Char)),2)) As [H. Tot. Efectuadas]"
                colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia%60 As Char)),2)) As [Tolerância dia]"
                ' The external-service detail column is added here only when totals are not
                ' configured.
                If Not cpoHorasTotaisEfectuadas Then
                    colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno%60 As Char)),2)) As [Serviço Externo]"
                End If
            End If

            If cpoHorasTotaisEfectuadas Then
                ' Shift layout for totals adds total worked minutes, tolerance and external
                ' service, then divides by the turn length. For example, 510+0+30 over 480 gives
                ' 1.
                If intTipoDiaSemanaTotalDia = 2 Then
                    strSelect1 = strSelect1 & ", ((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno) As [" & CpoHorasHorasTotaisEfectuadas & "]"
                    If Not cpoHorasNormaisEfectuadas Then colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)%60 As Char)),2)) As [H. Nor. Efetuadas]"
                    colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosEfectuados/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosEfectuados%60 As Char)),2)) As [H. Tot. Efectuadas]"
                    ' Stores the position of the registered-turns column, shifted by one when the
                    ' bank column precedes it. It is set only in shift layout.
                    IndexPessoalDetalheTurnosRegistados = CInt(IIf(cpoBancoHorasAcumulado, 4, 3))
                Else
                    ' Hours layout for totals is total worked plus external service minutes, shown
                    ' as hours:minutes.
                    strSelect1 = strSelect1 & ", (Right('" & ChrW(160) & "' + RTrim(Cast((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))/60 As Char)),4) + ':' + Right('0' + RTrim(Cast((IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno,0))%60 As Char)),2)) As [" & CpoHorasHorasTotaisEfectuadas & "]"
                End If

                ' Tolerance and external-service detail columns are added here only when the
                ' normal-hours block above did not run.
                If Not cpoHorasNormaisEfectuadas Then
                    colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia%60 As Char)),2)) As [Tolerância dia]"
                    colunasOptativas = colunasOptativas & ", (Right('" & ChrW(160) & "' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(qryHorasNormaisMinutosTotalDia.MinutosServicoExterno%60 As Char)),2)) As [Serviço Externo]"
                End If
            End If


            ' The detail columns go after every configured column, so the configured ones keep the
            ' first positions counted by the index fields above.
            strSelect1 = strSelect1 & colunasOptativas

            ' The aggregated day query is filtered by SelWhere on category, employee and date
            ' range, and sorted by date for display.
            strSelect1 = strSelect1 & " From (" & sqlHorasTurnoDia & ") As qryHorasNormaisMinutosTotalDia" & _
                                          IIf(SelWhere <> "", " Where ", "") & _
                                          SelWhere & " Order By qryHorasNormaisMinutosTotalDia.Data"

            ' The assembled text replaces the adapter's select command, and Fill loads the result
            ' into a fresh table whose columns follow the aliases built above.
            cn.DataAdapter.SelectCommand.CommandText = strSelect1
            cn.DataAdapter.Fill(tabelaPessoal)

            ' Columns depend on the aliases, so the grid is bound to whatever set of columns this
            ' call produced.
            grdDadosPessoalDetalhe.DataSource = tabelaPessoal
            grdDadosPessoalDetalhe.DataBind()

            ' The empty-result notice is shown only when no other message is already on lblMsg, so
            ' an earlier message is not overwritten.
            If grdDadosPessoalDetalhe.Rows.Count = 0 And lblMsg.Text = "" Then
                lblMsg.ForeColor = Color.Blue
                lblMsg.Text = "Não existem registos para o filtro indicado"
                lblMsg.Visible = True
            End If
        Catch err As Exception
            ' Any failure while building or running the query shows its message in red. The grid
            ' keeps whatever it was bound to before.
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & err.Message
            lblMsg.Visible = True
        End Try


    End Sub

End Class
