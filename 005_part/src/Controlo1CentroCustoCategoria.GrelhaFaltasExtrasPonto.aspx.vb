Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB

Imports LordaVex.EmpExternaFuncoes
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds and binds grdDadosFaltasExtrasPonto for the category in lblCategoria. It first makes
    ''' sure the column options for the chosen view exist and reads six hide flags from them. It
    ''' then composes nested SQL as text. Helper queries feed a per-employee, per-day total. That
    ''' total is embedded as correlated subqueries in the absence and extra row queries, and for
    ''' view 6 in a qryPontoRefCruzada2 query too. These are united, ordered and bound, and any
    ''' error along the way is written to lblMsg in red.
    ''' </summary>
    Private Sub CarregaGrelhaFaltasExtrasPonto()

        ' Only its DataAdapter is used, to run the final union query near the end of the method.
        Dim objLigacao As LigacaoOLEDB = New LigacaoOLEDB
        ' Filled once by the final union query and then used as the grid's data source.
        Dim tblDados As DataTable = New DataTable
        Dim strSQL As String
        Dim strCategoria As String
        Dim strSqlControloExtras As String
        Dim strSqlControloFaltasGozadas As String
        Dim strSQlFaltas As String
        Dim strSqlServicoExterno As String
        Dim strSqlBaixasFerias As String
        Dim strSqlHorasNormaisMinutos, strSqlHorasNormaisMinutosTotal, strSqlFiltroRegisto As String
        Dim strTiposHora(6, 2) As String
        Dim intVisualizacao, intTipoOperacao As Integer
        ' These stay at the DateTime default unless lblDataInicio has text. That default compares
        ' equal to Nothing, which is how the query builders below decide to leave out the date
        ' range.
        Dim datInicio, datFim As DateTime

        ' strSqlControloExtras and strSqlBaixasFerias are each assigned twice further down. First
        ' they are helper queries embedded in the daily total, and then they are row queries for
        ' the final union.
        strSqlControloExtras = ""
        strSqlControloFaltasGozadas = ""
        strSqlHorasNormaisMinutos = ""
        strSqlHorasNormaisMinutosTotal = ""
        strSqlServicoExterno = ""
        strSqlBaixasFerias = ""

        ' The option-table inserts and reads also run inside this Try. A database failure there
        ' ends in the red lblMsg text, and the grid is not rebound.
        Try
            strCategoria = lblCategoria.Text
            ' Maps the view selector to an option number. "1" or "2" give 111, "3" or "4" give
            ' 112, and any other value, including "5" and "6", gives 113.
            intVisualizacao = 110 + IIf(Me.cboVisualizacao.SelectedValue = "1" Or Me.cboVisualizacao.SelectedValue = "2", 1, IIf(Me.cboVisualizacao.SelectedValue = "3" Or Me.cboVisualizacao.SelectedValue = "4", 2, 3))

            ' Seeds the option rows for views 111 and 112 the first time a category is shown. Only
            ' the ConfirmacaoFalta row is checked, so when it exists the other two are not added
            ' even if they are missing.
            If intVisualizacao = 111 Or intVisualizacao = 112 Then
                If LerCampoTabela("OpcoesCamposCategoria", "Opcao", "Opcao=" & intVisualizacao & " And Campo='ConfirmacaoFalta' And Categoria='" & strCategoria & "'", "") = "" Then
                    ' The three rows start visible (Ocultar 0), and NumOrdem orders them 1 to 3.
                    LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar, NumOrdem)  values(" & intVisualizacao & ", 'ConfirmacaoFalta', 'Confirmação', '" & strCategoria & "', 0, 1)")
                    LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar, NumOrdem)  values(" & intVisualizacao & ", 'CodigoExtra', 'Cód. extra',  '" & strCategoria & "', 0, 2)")
                    LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar, NumOrdem)  values(" & intVisualizacao & ", 'JustificacaoExtra', 'Justificação',  '" & strCategoria & "', 0, 3)")
                End If
            End If
            If intVisualizacao = 113 Then
                ' For view 113 the marker is the HorasNormaisEfectuadas row. When it is missing,
                ' every existing row for this option and category is deleted first, so any partial
                ' set is replaced by the six rows below rather than duplicated.
                If LerCampoTabela("OpcoesCamposCategoria", "Opcao", "Opcao=" & intVisualizacao & " And Campo='HorasNormaisEfectuadas' And Categoria='" & strCategoria & "'", "") = "" Then
                    LigacaoFastOLEDB.FastExecNonQuery("Delete From OpcoesCamposCategoria Where Opcao=" & intVisualizacao & " And Categoria='" & strCategoria & "'")
                    ' NumOrdem 1 to 6 fixes the column order. Ocultar -1 hides
                    ' HorasTotaisEfectuadas, ConfirmacaoFalta and JustificacaoExtra, and the other
                    ' three start visible. HorasNormaisEfectuadas and HorasTotaisEfectuadas are
                    ' seeded with the same description.
                    LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar, NumOrdem)  values(" & intVisualizacao & ", 'NumeroTurnosPrevistos', 'Nº Turnos Previstos',  '" & strCategoria & "', 0, 1)")
                    LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar, NumOrdem)  values(" & intVisualizacao & ", 'HorasNormaisEfectuadas', 'Nº Turnos Realizados',  '" & strCategoria & "', 0, 2)")
                    LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar, NumOrdem)  values(" & intVisualizacao & ", 'HorasTotaisEfectuadas', 'Nº Turnos Realizados',  '" & strCategoria & "', -1, 3)")
                    LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar, NumOrdem)  values(" & intVisualizacao & ", 'ConfirmacaoFalta', 'Confirmação', '" & strCategoria & "', -1, 4)")
                    LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar, NumOrdem)  values(" & intVisualizacao & ", 'CodigoExtra', 'Cód. extra',  '" & strCategoria & "', 0, 5)")
                    LigacaoFastOLEDB.FastExecNonQuery("Insert into OpcoesCamposCategoria(Opcao, Campo, Descricao, Categoria, Ocultar, NumOrdem)  values(" & intVisualizacao & ", 'JustificacaoExtra', 'Justificação',  '" & strCategoria & "', -1, 6)")
                End If
            End If
            ' Each hide flag reads Ocultar for one field of this category and option. The leading
            ' % in the Like pattern matches any Campo that ends with the name, so a longer field
            ' name with the same ending can also supply the value. These flags are assigned here
            ' and are not read again in this method.
            blnOcultarNumeroTurnosPrevistos = LerCampoTabela("OpcoesCamposCategoria", "Ocultar", "OpcoesCamposCategoria.Categoria='" & strCategoria & "' And OpcoesCamposCategoria.Opcao=" & intVisualizacao & " And OpcoesCamposCategoria.Campo Like '%NumeroTurnosPrevistos'", 0)
            blnOcultarHorasNormaisEfectuadas = LerCampoTabela("OpcoesCamposCategoria", "Ocultar", "OpcoesCamposCategoria.Categoria='" & strCategoria & "' And OpcoesCamposCategoria.Opcao=" & intVisualizacao & " And OpcoesCamposCategoria.Campo Like '%HorasNormaisEfectuadas'", 0)
            blnOcultarHorasTotaisEfectuadas = LerCampoTabela("OpcoesCamposCategoria", "Ocultar", "OpcoesCamposCategoria.Categoria='" & strCategoria & "' And OpcoesCamposCategoria.Opcao=" & intVisualizacao & " And OpcoesCamposCategoria.Campo Like '%HorasTotaisEfectuadas'", 0)
            blnOcultarConfirmacaoFalta = LerCampoTabela("OpcoesCamposCategoria", "Ocultar", "OpcoesCamposCategoria.Categoria='" & strCategoria & "' And OpcoesCamposCategoria.Opcao=" & intVisualizacao & " And OpcoesCamposCategoria.Campo Like '%ConfirmacaoFalta'", 0)
            blnOcultarCodigoExtra = LerCampoTabela("OpcoesCamposCategoria", "Ocultar", "OpcoesCamposCategoria.Categoria='" & strCategoria & "' And OpcoesCamposCategoria.Opcao=" & intVisualizacao & " And OpcoesCamposCategoria.Campo Like '%CodigoExtra'", 0)
            blnOcultarJustificacaoExtra = LerCampoTabela("OpcoesCamposCategoria", "Ocultar", "OpcoesCamposCategoria.Categoria='" & strCategoria & "' And OpcoesCamposCategoria.Opcao=" & intVisualizacao & " And OpcoesCamposCategoria.Campo Like '%JustificacaoExtra'", 0)

            ' The employee label is set only when lblNumeroEmpregado has text. Otherwise it keeps
            ' its previous text and visibility.
            If lblNumeroEmpregado.Text <> "" Then
                ' The number is placed unquoted in the SQL, so it has to be numeric text. The name
                ' returned by FastExecScalar is joined after " - ".
                Me.lblEmpregadoEmEdicao.Text = ("Empregado: " & lblNumeroEmpregado.Text) & " - " & LigacaoFastOLEDB.FastExecScalar("Select Nome From Pessoal Where Pessoal.NumeroEmpregado = " & lblNumeroEmpregado.Text)
                Me.lblEmpregadoEmEdicao.Visible = True
            End If

            ' The label text converts implicitly to Integer here. Non-numeric text raises an error
            ' that the Catch shows in lblMsg.
            intTipoOperacao = lblTipoRegisto.Text
            ' This filter is SQL text held in a label. After qualification it is appended to each
            ' of the three row queries below.
            strSqlFiltroRegisto = lblSqlFiltroRegisto.Text

            ' Yields a single space when ConfirmacaoFalta is null. Otherwise it yields the
            ' description of one characteristic-table entry whose Contador equals
            ' ConfirmacaoFalta, taken from groups with TipoObjecto 46.
            Dim strSQLDescricaoConfirmacao As String = "" &
            " Case When HorasEmpregado.ConfirmacaoFalta Is Null Then ' ' Else (SELECT Top 1 CaracteristicasTipoTabelas.Descricao FROM (CaracteristicasGrupos INNER JOIN CaracteristicasTipo ON CaracteristicasGrupos.Codigo = CaracteristicasTipo.Grupo) INNER JOIN CaracteristicasTipoTabelas ON CaracteristicasTipo.CodigoCaracteristica = CaracteristicasTipoTabelas.CodigoCaracteristica Where CaracteristicasGrupos.TipoObjecto = 46 And CaracteristicasTipoTabelas.Contador=HorasEmpregado.ConfirmacaoFalta) End"

            ' Qualifies bare column names in the filter so they resolve against the joined tables
            ' below. Matching needs a space on each side, so " CentroCusto = 5" is rewritten but
            ' "(CentroCusto=5)" or a name at the very start of the text is not.
            If strSqlFiltroRegisto <> "" Then
                strSqlFiltroRegisto = StrTran(strSqlFiltroRegisto, " CentroCusto ", " Pessoal.CentroCusto ", 0, 0)
                strSqlFiltroRegisto = StrTran(strSqlFiltroRegisto, " NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado ", 0, 0)
                ' These HorasEmpregado. prefixes are swapped for qryPontoRefCruzada2. again in the
                ' view-6 query, while the Pessoal.CentroCusto prefix stays.
                strSqlFiltroRegisto = StrTran(strSqlFiltroRegisto, " Data ", " HorasEmpregado.Data ", 0, 0)
            End If

            ' The end date is read only when a start date exists, and both convert implicitly from
            ' label text. A start date without a valid end date raises an error that goes to
            ' lblMsg.
            If lblDataInicio.Text <> "" Then
                datInicio = lblDataInicio.Text
                datFim = lblDataFim.Text
            End If

            ' Hour-bank extras, later summed into BHMinutosExtras. Minutes are the Horas time
            ' measured from 1899-12-30 and scaled by PercentagemBH, so 90 minutes at 2 count 180.
            ' TipoHora 6 rows in January count 0, and with no escalao match Minutos is null. Rows
            ' qualify as TipoHora 6, or as TipoHora 2 or 3 whose escalao Compensacao equals the
            ' Filtro=-1 JustificacaoExtra and whose justification Valor is 0. The middle branch
            ' also needs a justification, and the last needs ControloExtras=1. The date range sits
            ' only inside the middle branch, so the other two accept any date.
            strSqlControloExtras = "" &
            "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, " &
            "Case When HorasEmpregado.TipoHora=6 And Month(HorasEmpregado.Data)=1 then 0 else Cast(DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Int) * EspecialidadesEscaloes.PercentagemBH End As Minutos, " &
            "HorasEmpregado.TipoHora, HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.CodigoFalta, " &
            "HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " &
            "FROM JustificacaoExtras RIGHT JOIN (EspecialidadesEscaloes RIGHT JOIN HorasEmpregado ON EspecialidadesEscaloes.Escalao = HorasEmpregado.CodigoExtra) ON JustificacaoExtras.JustificacaoExtra = HorasEmpregado.JustificacaoExtra WHERE HorasEmpregado.NumeroEmpregado>=1 AND (HorasEmpregado.TipoHora=6 Or (((HorasEmpregado.TipoHora) In (2,3)) AND (Not (HorasEmpregado.JustificacaoExtra) Is Null) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " &
            IIf(datInicio <> Nothing, " And HorasEmpregado.Data>='" & Format(datInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datFim, "yyyy-MM-dd") & "'", "") &
            " AND ( (Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) = 0)) OR " &
            "(((HorasEmpregado.NumeroEmpregado)>=1) AND ((HorasEmpregado.TipoHora) In (2,3)) AND ((EspecialidadesEscaloes.Compensacao)=(Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1)) " &
            " AND ((Case When HorasEmpregado.JustificacaoExtra Is Null Then 0 Else JustificacaoExtras.Valor End ) =0 ) AND ((EspecialidadesEscaloes.ControloExtras)=1)))"

            ' Absences (TipoHora 1) whose Faltas.Compensacao equals the same Filtro=-1
            ' JustificacaoExtra, later summed into BHMinutosFaltas. Unlike the other helpers,
            ' minutes here are not passed through abs. The date range is appended after the
            ' closing parenthesis, so it applies to every row.
            strSqlControloFaltasGozadas = "" &
            "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.Horas, " &
            "DateDiff(minute ,'1899-12-30',HorasEmpregado.Horas) As Minutos, HorasEmpregado.TipoHora, HorasEmpregado.CodigoFalta, HorasEmpregado.CodigoExtra, Faltas.Compensacao, " &
            "HorasEmpregado.UnidadeTempo, HorasEmpregado.Ano, HorasEmpregado.Mes " &
            "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta WHERE (((HorasEmpregado.NumeroEmpregado)>=1) AND HorasEmpregado.TipoHora=1 And Faltas.Compensacao = (Select JustificacaoExtra From JustificacaoExtras Where JustificacaoExtras.Filtro=-1) )" &
            IIf(datInicio <> Nothing, " And HorasEmpregado.Data>='" & Format(datInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datFim, "yyyy-MM-dd") & "'", "") &
            ""

            ' One row per TipoHora 0 record that has a UnidadeTempo, joined to DiasProcEmpregado
            ' on employee and date. NumeroHorarios counts qualifying periods among
            ' HorarioDiaTrabalho, Horario2 and Horario3. MinutosPrevistos sums MinimoHoras over
            ' Horario, Horario2 and Horario3. MinutosTurno and MinutosToleranciaDia come from the
            ' main Horario only. HorarioEmFeriado is a period of that Horario with DiadeSemana -1,
            ' or 0 when there is none.
            strSqlHorasNormaisMinutos = "" &
            "SELECT Pessoal.CentroCusto, Pessoal.Categoria, HorasEmpregado.NumeroEmpregado, Pessoal.Nome, HorasEmpregado.Data, HorasEmpregado.UnidadeTempo, " &
            " (Select Count(HorariosPeriodos.Horario) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.HorarioDiaTrabalho, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As NumeroHorarios, " &
            " HorasEmpregado.Horas, abs(DateDiff(minute ,'1899-12-30',Horas)) As MinutosEfectuados, HorasEmpregado.HorasNormais, abs(DateDiff(minute ,'1899-12-30',HorasNormais)) As MinutosEfectuadosNormais, " &
            " (Select sum(abs(DateDiff(minute ,'1899-12-30',MinimoHoras))) From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.DiadeSemana = DiasProcEmpregado.DiaDeSemana And HorariosPeriodos.Horario In (DiasProcEmpregado.Horario, DiasProcEmpregado.Horario2, DiasProcEmpregado.Horario3)) As MinutosPrevistos, " &
            " (Select abs(DateDiff(minute ,'1899-12-30',Horarios.HorasTurno)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosTurno, " &
            "(Select abs(DateDiff(minute ,'1899-12-30',Horarios.ToleranciaDia)) From Horarios Where Horarios.Horario = DiasProcEmpregado.Horario) As MinutosToleranciaDia, " &
            "Case When HorasEmpregado.Validado Is Null Then 0 Else HorasEmpregado.Validado End As Validado, " &
            "(Select Case When HorasEmpregado.UnidadeTempo='2' Then HorasEmpregadoMesPrevisto.TurnosMes Else HorasEmpregadoMesPrevisto.HorasMes End From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As HorasTurnosMes, " &
            "Isnull((Select Top 1 HorariosPeriodos.Horario From HorariosPeriodos Where HorariosPeriodos.TipoPeriodo=1 And HorariosPeriodos.MinimoHoras > '1899-12-30' And HorariosPeriodos.DiadeSemana=-1 And HorariosPeriodos.Horario=DiasProcEmpregado.Horario),0) As HorarioEmFeriado, " &
            " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaPrimeiraSemana, " &
            " (Select IsNull(Max(HorasEmpregadoMesPrevisto.FolgaUltimaSemana),0) From HorasEmpregadoMesPrevisto Where HorasEmpregadoMesPrevisto.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And HorasEmpregadoMesPrevisto.Ano=HorasEmpregado.Ano And HorasEmpregadoMesPrevisto.Mes=HorasEmpregado.Mes) As FolgaUltimaSemana " &
            " FROM Pessoal INNER JOIN (HorasEmpregado INNER JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And DiasProcEmpregado.Inicio  = HorasEmpregado.Data) ON Pessoal.NumeroEmpregado = HorasEmpregado.NumeroEmpregado WHERE(HorasEmpregado.NumeroEmpregado >= 1 And HorasEmpregado.TipoHora = 0 And Not HorasEmpregado.UnidadeTempo Is Null)" &
            IIf(datInicio <> Nothing, " And HorasEmpregado.Data>='" & Format(datInicio, "yyyy-MM-dd") & "' And HorasEmpregado.Data<='" & Format(datFim, "yyyy-MM-dd") & "'", "")

            ' Minutes of absences whose Faltas row has ServicoExterno set and a TipoFalta other
            ' than 3. This helper has no date range, and the daily total matches it to each day by
            ' employee and date.
            strSqlServicoExterno = "" &
            "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, " &
            "abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta, Faltas.Abreviatura  " &
            "FROM Faltas RIGHT JOIN HorasEmpregado ON Faltas.CodigoFalta = HorasEmpregado.CodigoFalta WHERE HorasEmpregado.TipoHora=1 And Faltas.TipoFalta<>3 And Faltas.ServicoExterno <> 0 And HorasEmpregado.NumeroEmpregado>=1"

            ' Minutes of every TipoHora 1 record, whatever its code, used as TotalMinutosFalta.
            ' Like the previous helper, it is matched by employee and date.
            strSqlBaixasFerias = "" &
            "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, HorasEmpregado.DataInicio, HorasEmpregado.DataFim, HorasEmpregado.Horas AS Horas, " &
            "abs(DateDiff(minute ,'1899-12-30',Horas)) As Minutos, HorasEmpregado.CodigoFalta " &
            "FROM HorasEmpregado WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado>=1"

            ' Groups the normal-hours rows by employee, day and the per-day schedule values, and
            ' attaches the helper sums as correlated subqueries. The helpers are pasted in as
            ' text, so they must be built before this line, and their later reassignments leave
            ' this string unchanged. Hour-bank sums take the same year and earlier months only, so
            ' a row in May adds January to April. MinutosEfectuadosNormais counts 0 when
            ' HorasNormais is null or when dbo.Ferias returns the employee's number. Validado is
            ' -1 when the day has no TipoHora 1 to 3 record.
            strSqlHorasNormaisMinutosTotal = "" &
            "SELECT qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia, " &
            "Max(qryHorasNormaisMinutos.MinutosTurno) As MinutosTurno,  " &
            " Cast(Sum( Case When qryHorasNormaisMinutos.Horas Is Null Then 0 Else qryHorasNormaisMinutos.MinutosPrevistos End) As Int) As MinutosPrevistos, " &
            "Cast(Sum( Case When (qryHorasNormaisMinutos.Horas Is Null) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuados End) As Int) As MinutosEfectuados, " &
            " Cast(Sum( Case When (qryHorasNormaisMinutos.HorasNormais Is Null Or (Not qryHorasNormaisMinutos.Horas Is Null And dbo.Ferias(qryHorasNormaisMinutos.NumeroEmpregado,qryHorasNormaisMinutos.Data)=qryHorasNormaisMinutos.NumeroEmpregado)) Then 0 Else qryHorasNormaisMinutos.MinutosEfectuadosNormais End) As Int) As MinutosEfectuadosNormais, " &
            " Max(qryHorasNormaisMinutos.HorasTurnosMes) As HorasTurnosMes, " &
            "(Select Sum(qryHorasEmpregadoFaltasServicoExterno.Minutos) From (" & strSqlServicoExterno & ") As qryHorasEmpregadoFaltasServicoExterno Where qryHorasEmpregadoFaltasServicoExterno.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltasServicoExterno.Data=qryHorasNormaisMinutos.Data) As MinutosServicoExterno, " &
            "(Select sum(abs(DateDiff(minute ,'1899-12-30',Horas))) From HorasEmpregado Where HorasEmpregado.TipoHora=1 And qryHorasNormaisMinutos.NumeroEmpregado = HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutos.Data = HorasEmpregado.Data And HorasEmpregado.CodigoFalta In (Select Faltas.CodigoFalta From Faltas Where TipoFalta In(3,14))) As MinutosBaixaFerias, " &
            "(Select IsNull(Sum(qryControloExtrasSub.Minutos),0) From (" & strSqlControloExtras & ") As qryControloExtrasSub Where qryControloExtrasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosExtras, " &
            "(Select IsNull(Sum(qryControloExtrasGozadasSub.Minutos),0) From (" & strSqlControloFaltasGozadas & ") As qryControloExtrasGozadasSub Where qryControloExtrasGozadasSub.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And Year(qryControloExtrasGozadasSub.Data)=Year(qryHorasNormaisMinutos.Data) And Month(qryControloExtrasGozadasSub.Data)<Month(qryHorasNormaisMinutos.Data) And qryControloExtrasGozadasSub.Data<=qryHorasNormaisMinutos.Data) As BHMinutosFaltas, " &
            "(Select Sum(qryHorasEmpregadoFaltas.Minutos) From (" & strSqlBaixasFerias & ") As qryHorasEmpregadoFaltas Where qryHorasEmpregadoFaltas.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And qryHorasEmpregadoFaltas.Data=qryHorasNormaisMinutos.Data) As TotalMinutosFalta, " &
            "Isnull((Select Max(Isnull(HorasEmpregado.Validado,0)) From HorasEmpregado Where HorasEmpregado.TipoHora In(1,2,3) And HorasEmpregado.NumeroEmpregado=qryHorasNormaisMinutos.NumeroEmpregado And HorasEmpregado.Data=qryHorasNormaisMinutos.Data),-1) As Validado, " &
            "Max(qryHorasNormaisMinutos.HorarioEmFeriado) As HorarioEmFeriado, " &
            " Max(qryHorasNormaisMinutos.FolgaPrimeiraSemana) As FolgaPrimeiraSemana, Max(qryHorasNormaisMinutos.FolgaUltimaSemana) As FolgaUltimaSemana" &
            " FROM (" & strSqlHorasNormaisMinutos & ") As qryHorasNormaisMinutos Group By qryHorasNormaisMinutos.CentroCusto, qryHorasNormaisMinutos.Categoria, qryHorasNormaisMinutos.NumeroEmpregado, qryHorasNormaisMinutos.Nome, qryHorasNormaisMinutos.Data, qryHorasNormaisMinutos.UnidadeTempo, qryHorasNormaisMinutos.NumeroHorarios, qryHorasNormaisMinutos.MinutosToleranciaDia"

            ' Absence rows for the grid. NumeroTurnosPrevistos starts at 3 when Horario3 is
            ' non-zero, else 2 when Horario2 is non-zero, else 1. It then subtracts
            ' MinutosBaixaFerias over MinutosTurno using integer division, so Horario2 set,
            ' Horario3 zero and 480 minutes on a 480-minute shift give 1. HorasNormaisEfectuadas
            ' adds the day tolerance before dividing, so 420+30 over 480 gives 0. A MinutosTurno
            ' of 0 makes SQL Server raise a divide-by-zero error, which the Catch reports. Extra
            ' columns are Null so the columns line up for the Union.
            strSQLFaltas = "" &
            "SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, isnull(dbo.HorarioIniRefFim(DiasProcEmpregado.Horario2, DiasProcEmpregado.DiaDeSemana, '-'),'') + Case When DiasProcEmpregado.Horario2>0 Then ' * ' Else '' End + IsNull(dbo.HorarioIniRefFim(DiasProcEmpregado.Horario3, DiasProcEmpregado.DiaDeSemana, '-'),'') + Case When DiasProcEmpregado.Horario3>0 Then ' * ' Else '' End + isnull(dbo.HorarioIniRefFim(DiasProcEmpregado.Horario, DiasProcEmpregado.DiaDeSemana, '-'),'')  As HorarioPrevisto, " &
            " (Case When DiasProcEmpregado.Horario3<>0 Then 3 Else Case When DiasProcEmpregado.Horario2<>0 Then 2 Else 1 End End)-IsNull((Select qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno From (" & strSqlHorasNormaisMinutosTotal & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutosTotalDia.Data=HorasEmpregado.Data),0) As NumeroTurnosPrevistos," &
            " (Select Top 1 qryPontoRefCruzada2.[1] + Case when qryPontoRefCruzada2.[2] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[2] End + Case when qryPontoRefCruzada2.[3] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[3] End + Case when qryPontoRefCruzada2.[4] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[4] End +" &
            " Case when qryPontoRefCruzada2.[5] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[5] End + Case when qryPontoRefCruzada2.[6] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[6] End + Case when qryPontoRefCruzada2.[7] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[7] End + Case when qryPontoRefCruzada2.[8] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[8] End As HorarioRealizado From qryPontoRefCruzada2 Where qryPontoRefCruzada2.NumeroEmpregado=DiasProcEmpregado.NumeroEmpregado And qryPontoRefCruzada2.Data=DiasProcEmpregado.Inicio) As HorarioRealizado," &
            " (Select Top 1 (IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno From (" & strSqlHorasNormaisMinutosTotal & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.NumeroEmpregado=DiasProcEmpregado.NumeroEmpregado And qryHorasNormaisMinutosTotalDia.Data=DiasProcEmpregado.Inicio) As HorasNormaisEfectuadas," &
            " (Select Top 1 (IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno From (" & strSqlHorasNormaisMinutosTotal & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.NumeroEmpregado=DiasProcEmpregado.NumeroEmpregado And qryHorasNormaisMinutosTotalDia.Data=DiasProcEmpregado.Inicio) As HorasTotaisEfectuadas," &
            " HorasEmpregado.DataInicio As IniFalta, HorasEmpregado.DataFim As FimFalta, HorasEmpregado.Horas As HorasFalta, HorasEmpregado.CodigoFalta, HorasEmpregado.ConfirmacaoFalta," &
            " Null As IniExtra, Null As FimExtra, Null As HorasExtra, Null As CodigoExtra, Null As JustificacaoExtra, HorasEmpregado.TipoHora, HorasEmpregado.DataInicio," &
            " Pessoal.IdObjecto As Notas, HorasEmpregado.Validado, HorasEmpregado.Data As Data2, Pessoal.IdObjecto" &
            " FROM (HorasEmpregado INNER JOIN Pessoal ON HorasEmpregado.NumeroEmpregado = Pessoal.NumeroEmpregado) INNER JOIN DiasProcEmpregado ON (HorasEmpregado.Data = DiasProcEmpregado.Inicio) AND (HorasEmpregado.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado)" &
            " WHERE HorasEmpregado.NumeroEmpregado>=1 AND HorasEmpregado.TipoHora In (1)" &
            IIf(strSqlFiltroRegisto = "", "", " And ") & strSqlFiltroRegisto

            ' Extra rows (TipoHora 2 and 3), rebuilt as a grid query in place of the hour-bank
            ' helper. The columns match the absence query position by position, with the absence
            ' fields Null, as the Union requires. HorarioPrevisto joins the texts for Horario2,
            ' Horario3 and the main Horario, adding " * " after the first two only when they are
            ' above 0. HorarioRealizado joins qryPontoRefCruzada2 columns [1] to [8] with " - "
            ' and skips null parts after the first.
            strSqlControloExtras = "" &
            " SELECT HorasEmpregado.NumeroEmpregado, HorasEmpregado.Data, " &
            " isnull(dbo.HorarioIniRefFim(DiasProcEmpregado.Horario2, DiasProcEmpregado.DiaDeSemana, '-'),'') + Case When DiasProcEmpregado.Horario2>0 Then ' * ' Else '' End + IsNull(dbo.HorarioIniRefFim(DiasProcEmpregado.Horario3, DiasProcEmpregado.DiaDeSemana, '-'),'') + Case When DiasProcEmpregado.Horario3>0 Then ' * ' Else '' End + isnull(dbo.HorarioIniRefFim(DiasProcEmpregado.Horario, DiasProcEmpregado.DiaDeSemana, '-'),'')  As HorarioPrevisto, " &
            " (Case When DiasProcEmpregado.Horario3<>0 Then 3 Else Case When DiasProcEmpregado.Horario2<>0 Then 2 Else 1 End End)-IsNull((Select qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno From (" & strSqlHorasNormaisMinutosTotal & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.NumeroEmpregado=HorasEmpregado.NumeroEmpregado And qryHorasNormaisMinutosTotalDia.Data=HorasEmpregado.Data),0) As NumeroTurnosPrevistos," &
            " (Select Top 1 qryPontoRefCruzada2.[1] + Case when qryPontoRefCruzada2.[2] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[2] End + Case when qryPontoRefCruzada2.[3] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[3] End + Case when qryPontoRefCruzada2.[4] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[4] End +" &
            " Case when qryPontoRefCruzada2.[5] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[5] End + Case when qryPontoRefCruzada2.[6] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[6] End + Case when qryPontoRefCruzada2.[7] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[7] End + Case when qryPontoRefCruzada2.[8] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[8] End As HorarioRealizado From qryPontoRefCruzada2 Where qryPontoRefCruzada2.NumeroEmpregado=DiasProcEmpregado.NumeroEmpregado And qryPontoRefCruzada2.Data=DiasProcEmpregado.Inicio) As HorarioRealizado," &
            " (Select Top 1 (IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno From (" & strSqlHorasNormaisMinutosTotal & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.NumeroEmpregado=DiasProcEmpregado.NumeroEmpregado And qryHorasNormaisMinutosTotalDia.Data=DiasProcEmpregado.Inicio) As HorasNormaisEfectuadas," &
            " (Select Top 1 (IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno From (" & strSqlHorasNormaisMinutosTotal & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.NumeroEmpregado=DiasProcEmpregado.NumeroEmpregado And qryHorasNormaisMinutosTotalDia.Data=DiasProcEmpregado.Inicio) As HorasTotaisEfectuadas," &
            " Null As IniFalta, Null As FimFalta, Null As HorasFalta, Null As CodigoFalta, Null As ConfirmacaoFalta," &
            " HorasEmpregado.DataInicio As IniExtra, HorasEmpregado.DataFim As FimExtra, HorasEmpregado.Horas As HorasExtra, HorasEmpregado.CodigoExtra, HorasEmpregado.JustificacaoExtra, HorasEmpregado.TipoHora, HorasEmpregado.DataInicio," &
            " Pessoal.IdObjecto As Notas, HorasEmpregado.Validado, HorasEmpregado.Data As Data2, Pessoal.IdObjecto" &
            " FROM (HorasEmpregado INNER JOIN Pessoal ON HorasEmpregado.NumeroEmpregado = Pessoal.NumeroEmpregado) INNER JOIN DiasProcEmpregado ON (HorasEmpregado.Data = DiasProcEmpregado.Inicio) AND (HorasEmpregado.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado)" &
            " WHERE HorasEmpregado.NumeroEmpregado>=1 AND HorasEmpregado.TipoHora In (2,3)" &
            IIf(strSqlFiltroRegisto = "", "", " And ") & strSqlFiltroRegisto

            ' Rows taken straight from qryPontoRefCruzada2 with TipoHora 0 and every absence and
            ' extra field Null. Here the [8] part sits inside the Else of [7], so [8] is appended
            ' only when [7] is present. When a filter exists, days that already have a TipoHora 1
            ' to 3 record passing the filter are excluded. The filter is then reapplied with
            ' HorasEmpregado. replaced by qryPontoRefCruzada2., so its employee and date terms
            ' point at this view.
            strSqlBaixasFerias = "" &
            "SELECT qryPontoRefCruzada2.NumeroEmpregado, qryPontoRefCruzada2.Data, " &
            " isnull(dbo.HorarioIniRefFim(DiasProcEmpregado.Horario2, DiasProcEmpregado.DiaDeSemana, '-'),'') + Case When DiasProcEmpregado.Horario2>0 Then ' * ' Else '' End + IsNull(dbo.HorarioIniRefFim(DiasProcEmpregado.Horario3, DiasProcEmpregado.DiaDeSemana, '-'),'') + Case When DiasProcEmpregado.Horario3>0 Then ' * ' Else '' End + isnull(dbo.HorarioIniRefFim(DiasProcEmpregado.Horario, DiasProcEmpregado.DiaDeSemana, '-'),'')  As HorarioPrevisto, " &
            " (Case When DiasProcEmpregado.Horario3<>0 Then 3 Else Case When DiasProcEmpregado.Horario2<>0 Then 2 Else 1 End End)-IsNull((Select qryHorasNormaisMinutosTotalDia.MinutosBaixaFerias/qryHorasNormaisMinutosTotalDia.MinutosTurno From (" & strSqlHorasNormaisMinutosTotal & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.NumeroEmpregado=qryPontoRefCruzada2.NumeroEmpregado And qryHorasNormaisMinutosTotalDia.Data=qryPontoRefCruzada2.Data),0) As NumeroTurnosPrevistos," &
            " qryPontoRefCruzada2.[1] + Case when qryPontoRefCruzada2.[2] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[2] End + Case when qryPontoRefCruzada2.[3] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[3] End + Case when qryPontoRefCruzada2.[4] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[4] End +" &
            " Case when qryPontoRefCruzada2.[5] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[5] End + Case when qryPontoRefCruzada2.[6] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[6] End + Case when qryPontoRefCruzada2.[7] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[7] + Case when qryPontoRefCruzada2.[8] Is Null Then '' Else ' - ' + qryPontoRefCruzada2.[8] End End As HorarioRealizado," &
            " (Select Top 1 (IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuadosNormais,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno From (" & strSqlHorasNormaisMinutosTotal & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.NumeroEmpregado=DiasProcEmpregado.NumeroEmpregado And qryHorasNormaisMinutosTotalDia.Data=DiasProcEmpregado.Inicio) As HorasNormaisEfectuadas," &
            " (Select Top 1 (IsNull(qryHorasNormaisMinutosTotalDia.MinutosEfectuados,0)+IsNull(qryHorasNormaisMinutosTotalDia.MinutosToleranciaDia,0))/qryHorasNormaisMinutosTotalDia.MinutosTurno From (" & strSqlHorasNormaisMinutosTotal & ") As qryHorasNormaisMinutosTotalDia Where qryHorasNormaisMinutosTotalDia.NumeroEmpregado=DiasProcEmpregado.NumeroEmpregado And qryHorasNormaisMinutosTotalDia.Data=DiasProcEmpregado.Inicio) As HorasTotaisEfectuadas," &
            " Null As IniFalta, Null As FimFalta, Null As HorasFalta, Null As CodigoFalta, Null As ConfirmacaoFalta, Null As IniExtra, Null As FimExtra, Null As HorasExtra, Null As CodigoExtra, Null As JustificacaoExtra, 0 As TipoHora, Null As DataInicio," &
            " Pessoal.IdObjecto As Notas, Null As Validado, qryPontoRefCruzada2.Data As Data2, Pessoal.IdObjecto" &
            " FROM (qryPontoRefCruzada2 INNER JOIN Pessoal ON qryPontoRefCruzada2.NumeroEmpregado = Pessoal.NumeroEmpregado) INNER JOIN DiasProcEmpregado ON (qryPontoRefCruzada2.Data = DiasProcEmpregado.Inicio) AND (qryPontoRefCruzada2.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado)" &
            " WHERE qryPontoRefCruzada2.NumeroEmpregado>=1 AND qryPontoRefCruzada2.Anulado <> -1" &
            IIf(strSqlFiltroRegisto = "", "", " And Not qryPontoRefCruzada2.Data In (Select HorasEmpregado.Data From HorasEmpregado Where HorasEmpregado.TipoHora In(1,2,3) And" & strSqlFiltroRegisto & ")") &
            IIf(strSqlFiltroRegisto = "", "", " And ") & strSqlFiltroRegisto.Replace("HorasEmpregado.", " qryPontoRefCruzada2.")

            ' Union rather than Union All, so identical rows collapse into one. The
            ' qryPontoRefCruzada2 rows are added only when the selector is "6", which maps to
            ' option 113 above.
            strSql = "Select * From (" & strSQLFaltas & " Union" & strSqlControloExtras & IIf(Me.cboVisualizacao.SelectedValue = "6", " Union " & strSqlBaixasFerias, "")
            ' TipoHora orders rows within a day: the view rows (0) come first, then absences (1),
            ' then extras (2 and 3), with DataInicio breaking ties.
            strSql &= ") As FaltasExtras Order By NumeroEmpregado, Data, TipoHora, DataInicio"

            ' The SQL runs only here. Everything above is text until this point, so a syntax error
            ' in any nested piece surfaces from Fill.
            objLigacao.DataAdapter.SelectCommand.CommandText = strSql
            objLigacao.DataAdapter.Fill(tblDados)
            ' DataBind replaces the grid's rows with the union result, including an empty table
            ' when nothing matched.
            Me.grdDadosFaltasExtrasPonto.DataSource = tblDados
            Me.grdDadosFaltasExtrasPonto.DataBind()

            ' An existing lblMsg text is kept, so the empty-result notice never replaces an
            ' earlier message.
            If tblDados.Rows.Count = 0 And lblMsg.Text = "" Then
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Não existem registos para o filtro indicado"
                lblMsg.Visible = True
            End If

        Catch ex As Exception
            ' Shows the exception text in red. The grid keeps whatever it was last bound to.
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub


End Class
