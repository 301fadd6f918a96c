Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports VB = Microsoft.VisualBasic
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports System.Web.Mail
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Web.SessionState
Imports System.Web.HttpServerUtility
Imports LordaVex
Imports LordaVex.Web
Imports System.Data.SqlClient

Partial Public Class PontoPessoalHorario
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills grdDados with a monthly grid, one row per employee, month and row type and one column
    ''' per day, and hands the same SQL to the report module. The rows come from either a SQL Server
    ''' PIVOT union or an Access TRANSFORM query. blnInserir forces an empty result. A non-zero
    ''' lngNumeroEmpregado limits rows to that employee and the month of dtDataHora. blnPesquisar,
    ''' together with a non-empty filter, also records a search event and runs ShellCronos before
    ''' the grid is loaded.
    ''' </summary>
    Private Sub CarregaGrelha(ByVal lngNumeroEmpregado As Long, ByVal dtDataHora As Date, ByVal blnInserir As Boolean, ByVal blnPesquisar As Boolean)
        Dim blnMinUnidades As Boolean

        'definir a ligação às bases de dados
        Dim objConn As New LordaVex.DAL.OLEDB.LigacaoOLEDB
        ' Receives the rows of the final query, filled at the end by objConn's DataAdapter and
        ' bound to grdDados.
        Dim datModulos As New DataTable
        Dim datTemp As New DataTable

        Dim sqlComando As String
        Dim sqlComando1 As String
        Dim sqlComandoExporta As String = ""
        Dim sqlComandoHeader As String = ""
        Dim sqlComandoCabecalho As String = ""
        Dim sqlComandoUniao As String
        Dim sqlComandoListagem As String
        Dim strTemp As String
        Dim ColNum As Integer

        Dim datEventos As DataTable
        Dim intTipoEvento As Integer
        Dim strResult As String = ""

        Dim strFiltro1 As String = ""
        Dim strFiltro2 As String = ""
        Dim lngNumeroEmpregadoInicial As Long
        Dim lngNumeroEmpregadoFinal As Long

        Dim strCharSeparador As String

        ' Indexes 1 to 6 in the first dimension are used, one per filter slot from the page. Index
        ' 0 of the second dimension holds the value text and index 1 holds the date text.
        Dim strFiltro0(,) As String
        strFiltro0 = New String(6, 2) {}

        ' Any failure below, including bad conversions of filter text and SQL errors, jumps to the
        ' Catch, which shows the message in lblMsg instead of the grid.
        Try
            'verificar se estão activos um ou vários turnos por dia
            blnMinUnidades = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Horarios.UnidadeTempo From Horarios Where Horarios.UnidadeTempo='1'") & "") = 1

            ' The user gets cost-centre scope only if they have at least one PessoalCentrosCusto
            ' row and lack permissoes.Pessoal. VB's And does not short-circuit, so the lookup
            ' always runs.
            PermissoesPorCC = LordaVex.FuncoesWeb.LerCampoTabela("PessoalCentrosCusto", "CentroCusto", "NumeroEmpregado=" & login.NumeroEmpregado, "") <> "" And Not permissoes.Pessoal

            ' The branches are checked in priority order, and only the first match sets the WHERE
            ' body. An insert run gets a condition that is never true. An explicit employee gets a
            ' year and month match on Inicio. Personal permission is restricted to the logged-in
            ' user. Cost-centre users get their centres. Everyone else gets no restriction.
            If blnInserir Then

                ' Because 1<>1 matches nothing, the grid binds an empty table, and the "no
                ' records" message is skipped later because blnInserir is True.
                sqlComando = " 1<>1" 'então está a gerar a faltas dados e não carrega a grelha

            ElseIf lngNumeroEmpregado <> 0 Then

                sqlComando = " DiasProcEmpregado.NumeroEmpregado=" & lngNumeroEmpregado & " And Year(DiasProcEmpregado.Inicio) = " & Year(dtDataHora) & " And Month(DiasProcEmpregado.Inicio) = " & Month(dtDataHora)

            ElseIf permissoes.Pessoal Then

                sqlComando = " DiasProcEmpregado.NumeroEmpregado=" & login.NumeroEmpregado

            ElseIf PermissoesPorCC Then

                ' The subquery lists the centres mapped to the logged-in user. When
                ' permissoes.NotPessoal is False, the user's own row is added with Or, and the
                ' outer parentheses keep that Or from leaking into the "And" filters appended
                ' later.
                sqlComando = " (Pessoal.CentroCusto In (Select PessoalCentrosCusto.CentroCusto From PessoalCentrosCusto Where PessoalCentrosCusto.NumeroEmpregado =" & login.NumeroEmpregado & ")" & IIf(permissoes.NotPessoal, "", " Or Pessoal.NumeroEmpregado = " & login.NumeroEmpregado) & ")"
                ' Kept on the page so the search-event step can derive a first and last cost
                ' centre when the user filter gives none.
                Me.strFiltroCentroCusto = sqlComando
            Else
                sqlComando = " 1=1"

            End If

            ' A connection string containing "sqloledb" selects SQL Server syntax: Case, '+'
            ' concatenation, PIVOT and quote-delimited dates. Any other string gets Access syntax:
            ' iif, Dlookup, TRANSFORM and '#'-delimited dates.
            If InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") Then
                strCharSeparador = "'"
                ' Builds the "code-description" cost-centre label by concatenating
                ' Pessoal.CentroCusto, a '-', and the Descricao looked up in the CentroCusto
                ' table.
                strTemp = " Case When Pessoal.CentroCusto Is Null Then Pessoal.CentroCusto Else Pessoal.CentroCusto End + Case When Pessoal.CentroCusto Is Null Then Case When Pessoal.CentroCusto Is Null Then '' Else '-' + (Select Descricao From CentroCusto Where CentroCusto= Pessoal.CentroCusto ) End Else '-' + (Select Descricao From CentroCusto Where CentroCusto= Pessoal.CentroCusto ) End As CentroCusto,"

                ' Outer select over the pivoted alias P. Its first columns repeat the row
                ' identity, and the day columns and Total follow.
                sqlComando1 = "SELECT p.NumeroEmpregado As [Núm], P.Nome, P.CentroCusto As [Centro Custo], P.Ano, P.Mes As [Mês], P.Tipo,"

                ' The Unidade column is added only when some schedule has UnidadeTempo '1'. The
                ' same flag also gates the matching inner column, so the two stay in step.
                If blnMinUnidades Then sqlComando1 = sqlComando1 & " P.Unidade,"

                For ColNum = 1 To 31
                    ' For each day column, unit '2' (labelled 'Turnos') or a null cell is passed
                    ' through as text. Otherwise minutes become H:MM. For example, 125 minutes
                    ' gives 125/60 = 2, then Right('0'+'2',4) = "02", and 125%60 = 5 gives "05",
                    ' so the cell shows "02:05".
                    sqlComando1 = sqlComando1 & " Case When P.UnidadeTempo='2' Or P.[" & ColNum & "] Is Null Then Cast(P.[" & ColNum & "] As Char) Else (Right('0' + RTrim(Cast(IsNull(P.[" & ColNum & "],0)/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(P.[" & ColNum & "],0)%60 As Char)),2)) End As [" & ColNum & "],"
                Next

                ' Total sums all 31 day columns, treating missing days as 0, and formats the sum
                ' like a day cell. This is followed by the inner 'Horário' (planned) select, which
                ' is left open so the filter and PIVOT can be appended.
                sqlComando1 = sqlComando1 & " (Case When P.UnidadeTempo='2' Then Cast(IsNull(P.[1],0) + IsNull(P.[2],0) + IsNull(P.[3],0) + IsNull(P.[4],0) + IsNull(P.[5],0) + IsNull(P.[6],0) + IsNull(P.[7],0) + IsNull(P.[8],0) + IsNull(P.[9],0) + IsNull(P.[10],0) + IsNull(P.[11],0) + IsNull(P.[12],0) + IsNull(P.[13],0) + IsNull(P.[14],0) + IsNull(P.[15],0) + IsNull(P.[16],0) + IsNull(P.[17],0) + IsNull(P.[18],0) + IsNull(P.[19],0) + IsNull(P.[20],0) + IsNull(P.[21],0) + IsNull(P.[22],0) + IsNull(P.[23],0) + IsNull(P.[24],0) + IsNull(P.[25],0) + IsNull(P.[26],0) + IsNull(P.[27],0) + IsNull(P.[28],0) + IsNull(P.[29],0) + IsNull(P.[30],0) + IsNull(P.[31],0) As Char) Else  (Right('0' + RTrim(Cast((IsNull(P.[1],0) + IsNull(P.[2],0) + IsNull(P.[3],0) + IsNull(P.[4],0) + IsNull(P.[5],0) + IsNull(P.[6],0) + IsNull(P.[7],0) + IsNull(P.[8],0) + IsNull(P.[9],0) + IsNull(P.[10],0) + IsNull(P.[11],0) + IsNull(P.[12],0) + IsNull(P.[13],0) + IsNull(P.[14],0) + IsNull(P.[15],0) + IsNull(P.[16],0) + IsNull(P.[17],0) + IsNull(P.[18],0) + IsNull(P.[19],0) + IsNull(P.[20],0) + IsNull(P.[21],0) + IsNull(P.[22],0) + IsNull(P.[23],0) + IsNull(P.[24],0) + IsNull(P.[25],0) + IsNull(P.[26],0) + IsNull(P.[27],0) + IsNull(P.[28],0) + IsNull(P.[29],0) + IsNull(P.[30],0) + IsNull(P.[31],0))/60 As Char)),4) + ':' +  Right('0' + RTrim(Cast((IsNull(P.[1],0) + IsNull(P.[2],0) + IsNull(P.[3],0) + IsNull(P.[4],0) + IsNull(P.[5],0) + IsNull(P.[6],0) + IsNull(P.[7],0) + IsNull(P.[8],0) + IsNull(P.[9],0) + IsNull(P.[10],0) + IsNull(P.[11],0) + IsNull(P.[12],0) + IsNull(P.[13],0) + IsNull(P.[14],0) + IsNull(P.[15],0) + IsNull(P.[16],0) + IsNull(P.[17],0) + IsNull(P.[18],0) + IsNull(P.[19],0) + IsNull(P.[20],0) + IsNull(P.[21],0) + IsNull(P.[22],0) + IsNull(P.[23],0) + IsNull(P.[24],0) + IsNull(P.[25],0) + IsNull(P.[26],0) + IsNull(P.[27],0) + IsNull(P.[28],0) + IsNull(P.[29],0) + IsNull(P.[30],0) + IsNull(P.[31],0))%60 As Char)),2)) End) As Total FROM (SELECT DiasProcEmpregado.NumeroEmpregado, Pessoal.Nome," & strTemp & " Year(DiasProcEmpregado.Inicio) As Ano, Month(DiasProcEmpregado.Inicio) As Mes, 'Horário' As Tipo,"

                If blnMinUnidades Then sqlComando1 = sqlComando1 & " Case When qryHorasNormaisMinutos.UnidadeTempo='2' Then 'Turnos' Else 'Horas' End As Unidade,"

                ' The planned value per day is NumeroHorarios for shift units and MinutosPrevistos
                ' otherwise. Dia (day of month) is the pivot key. The WHERE body from the
                ' permission branches ends the text, still inside the open subquery.
                sqlComando1 = sqlComando1 & " Case When qryHorasNormaisMinutos.UnidadeTempo='2' Then qryHorasNormaisMinutos.NumeroHorarios Else qryHorasNormaisMinutos.MinutosPrevistos End As HorarioHoras, Day(DiasProcEmpregado.Inicio) As Dia, qryHorasNormaisMinutos.UnidadeTempo FROM Pessoal INNER JOIN (qryHorasEmpregadoFaltasPrevistas RIGHT JOIN (qryHorasNormaisMinutos INNER JOIN DiasProcEmpregado ON qryHorasNormaisMinutos.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado And qryHorasNormaisMinutos.Data = DiasProcEmpregado.Inicio) ON (qryHorasEmpregadoFaltasPrevistas.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado) AND (qryHorasEmpregadoFaltasPrevistas.Data = DiasProcEmpregado.Inicio)) ON Pessoal.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado Where " & sqlComando

                ' The second half of the union has the same outer shape as sqlComando1, so the
                ' column lists align for UNION. The only difference is the Tipo literal 'Ponto',
                ' which marks actual rather than planned rows.
                sqlComandoExporta = "SELECT p.NumeroEmpregado As [Núm], P.Nome, P.CentroCusto As [Centro Custo], P.Ano, P.Mes As [Mês], P.Tipo,"

                If blnMinUnidades Then sqlComandoExporta = sqlComandoExporta & " P.Unidade,"

                For ColNum = 1 To 31
                    sqlComandoExporta = sqlComandoExporta & " Case When P.UnidadeTempo='2' Or P.[" & ColNum & "] Is Null Then Cast(P.[" & ColNum & "] As Char) Else (Right('0' + RTrim(Cast(IsNull(P.[" & ColNum & "],0)/60 As Char)),4) + ':' + Right('0' + RTrim(Cast(IsNull(P.[" & ColNum & "],0)%60 As Char)),2)) End As [" & ColNum & "],"
                Next

                sqlComandoExporta = sqlComandoExporta & " (Case When P.UnidadeTempo='2' Then Cast(IsNull(P.[1],0) + IsNull(P.[2],0) + IsNull(P.[3],0) + IsNull(P.[4],0) + IsNull(P.[5],0) + IsNull(P.[6],0) + IsNull(P.[7],0) + IsNull(P.[8],0) + IsNull(P.[9],0) + IsNull(P.[10],0) + IsNull(P.[11],0) + IsNull(P.[12],0) + IsNull(P.[13],0) + IsNull(P.[14],0) + IsNull(P.[15],0) + IsNull(P.[16],0) + IsNull(P.[17],0) + IsNull(P.[18],0) + IsNull(P.[19],0) + IsNull(P.[20],0) + IsNull(P.[21],0) + IsNull(P.[22],0) + IsNull(P.[23],0) + IsNull(P.[24],0) + IsNull(P.[25],0) + IsNull(P.[26],0) + IsNull(P.[27],0) + IsNull(P.[28],0) + IsNull(P.[29],0) + IsNull(P.[30],0) + IsNull(P.[31],0) As Char) Else  (Right('0' + RTrim(Cast((IsNull(P.[1],0) + IsNull(P.[2],0) + IsNull(P.[3],0) + IsNull(P.[4],0) + IsNull(P.[5],0) + IsNull(P.[6],0) + IsNull(P.[7],0) + IsNull(P.[8],0) + IsNull(P.[9],0) + IsNull(P.[10],0) + IsNull(P.[11],0) + IsNull(P.[12],0) + IsNull(P.[13],0) + IsNull(P.[14],0) + IsNull(P.[15],0) + IsNull(P.[16],0) + IsNull(P.[17],0) + IsNull(P.[18],0) + IsNull(P.[19],0) + IsNull(P.[20],0) + IsNull(P.[21],0) + IsNull(P.[22],0) + IsNull(P.[23],0) + IsNull(P.[24],0) + IsNull(P.[25],0) + IsNull(P.[26],0) + IsNull(P.[27],0) + IsNull(P.[28],0) + IsNull(P.[29],0) + IsNull(P.[30],0) + IsNull(P.[31],0))/60 As Char)),4) + ':' +  Right('0' + RTrim(Cast((IsNull(P.[1],0) + IsNull(P.[2],0) + IsNull(P.[3],0) + IsNull(P.[4],0) + IsNull(P.[5],0) + IsNull(P.[6],0) + IsNull(P.[7],0) + IsNull(P.[8],0) + IsNull(P.[9],0) + IsNull(P.[10],0) + IsNull(P.[11],0) + IsNull(P.[12],0) + IsNull(P.[13],0) + IsNull(P.[14],0) + IsNull(P.[15],0) + IsNull(P.[16],0) + IsNull(P.[17],0) + IsNull(P.[18],0) + IsNull(P.[19],0) + IsNull(P.[20],0) + IsNull(P.[21],0) + IsNull(P.[22],0) + IsNull(P.[23],0) + IsNull(P.[24],0) + IsNull(P.[25],0) + IsNull(P.[26],0) + IsNull(P.[27],0) + IsNull(P.[28],0) + IsNull(P.[29],0) + IsNull(P.[30],0) + IsNull(P.[31],0))%60 As Char)),2)) End) As Total FROM (SELECT DiasProcEmpregado.NumeroEmpregado, Pessoal.Nome," & strTemp & " Year(DiasProcEmpregado.Inicio) As Ano, Month(DiasProcEmpregado.Inicio) As Mes, 'Ponto' As Tipo,"

                If blnMinUnidades Then sqlComandoExporta = sqlComandoExporta & " Case When qryHorasNormaisMinutos.UnidadeTempo='2' Then 'Turnos' Else 'Horas' End As Unidade,"

                ' For shift units, the actual value is done minutes plus the day's tolerance,
                ' divided by minutes per shift. That is MinutosTurno when nothing is planned, else
                ' MinutosPrevistos/NumeroHorarios. For example, 450 plus 30 with 960 planned over
                ' 2 schedules gives 480/480 = 1. Rows whose RIGHT JOIN left UnidadeTempo null are
                ' excluded.
                sqlComandoExporta = sqlComandoExporta & " (Case When qryHorasNormaisMinutos.UnidadeTempo='2' Then str(Case When qryHorasNormaisMinutos.MinutosPrevistos=0 Then (qryHorasNormaisMinutos.MinutosEfectuados+IsNull(qryHorasNormaisMinutos.MinutosToleranciaDia,0))/qryHorasNormaisMinutos.MinutosTurno Else (qryHorasNormaisMinutos.MinutosEfectuados+IsNull(qryHorasNormaisMinutos.MinutosToleranciaDia,0))/(qryHorasNormaisMinutos.MinutosPrevistos/qryHorasNormaisMinutos.NumeroHorarios) End) Else (Case When qryHorasNormaisMinutos.MinutosEfectuados Is Null Then '' Else qryHorasNormaisMinutos.MinutosEfectuados End) End) As HorarioHoras, Day(DiasProcEmpregado.Inicio) As Dia, qryHorasNormaisMinutos.UnidadeTempo FROM Pessoal INNER JOIN (qryHorasNormaisMinutos RIGHT JOIN (Horarios INNER JOIN DiasProcEmpregado ON Horarios.Horario = DiasProcEmpregado.HorarioDiaTrabalho) ON (qryHorasNormaisMinutos.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado) AND (qryHorasNormaisMinutos.Data = DiasProcEmpregado.Inicio)) ON Pessoal.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado Where not qryHorasNormaisMinutos.UnidadeTempo Is Null And " & sqlComando

            Else
                ' Access date literals use '#'. The same character is later searched for when
                ' reading the date bounds back out of the filter text.
                strCharSeparador = "#"
                strTemp = " iif(Pessoal.CentroCusto Is Null, Pessoal.CentroCusto, Pessoal.CentroCusto) & iif(Pessoal.CentroCusto Is Null, iif(Pessoal.CentroCusto Is Null, '', '-' & Dlookup(""Descricao"", ""CentroCusto"", ""CentroCusto='"" & Pessoal.CentroCusto & ""'"")), '-' & Dlookup(""Descricao"", ""CentroCusto"", ""CentroCusto='"" & Pessoal.CentroCusto & ""'"")) As [Centro Custo],"

                ' Access crosstab, in which each day cell is the minimum of
                ' "schedule|abbreviation|absence code" for that employee and day. Only this query
                ' reaches the grid on Access, since no export query is built on this branch.
                sqlComando1 = "TRANSFORM Min(DiasProcEmpregado.HorarioDiaTrabalho & '|' & Horarios.Abreviatura & '|' & qryHorasEmpregadoFaltasPrevistas.CodigoFalta) As HorarioHoras SELECT DiasProcEmpregado.NumeroEmpregado As [Núm], Dlookup(""Nome"", ""Pessoal"", ""NumeroEmpregado="" & DiasProcEmpregado.NumeroEmpregado) As Nome, Pessoal.CentroCusto & iif(Not Pessoal.CentroCusto Is Null, '-' & Dlookup(""Descricao"", ""CentroCusto"", ""CentroCusto='"" & Pessoal.CentroCusto & ""'"")) As [Centro Custo], Year(DiasProcEmpregado.Inicio) As Ano, Month(DiasProcEmpregado.Inicio) As [Mês] FROM Pessoal INNER JOIN (qryHorasEmpregadoFaltasPrevistas RIGHT JOIN (Horarios INNER JOIN DiasProcEmpregado ON Horarios.Horario = DiasProcEmpregado.HorarioDiaTrabalho) ON (qryHorasEmpregadoFaltasPrevistas.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado) AND (qryHorasEmpregadoFaltasPrevistas.Data = DiasProcEmpregado.Inicio)) ON Pessoal.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado Where " & sqlComando

                ' Header variant of the crosstab that shows the absence abbreviation from Faltas
                ' when an absence exists and the schedule abbreviation otherwise.
                sqlComandoHeader = "TRANSFORM Min(iif(qryHorasEmpregadoFaltasPrevistas.CodigoFalta Is Null, Horarios.Abreviatura, Dlookup(""Abreviatura"", ""Faltas"", ""CodigoFalta="" & qryHorasEmpregadoFaltasPrevistas.CodigoFalta))) As HorarioHoras SELECT DiasProcEmpregado.NumeroEmpregado As [Núm], Dlookup(""Nome"", ""Pessoal"", ""NumeroEmpregado="" & DiasProcEmpregado.NumeroEmpregado) As Nome, Pessoal.CentroCusto & iif(Not Pessoal.CentroCusto Is Null, '-' & Dlookup(""Descricao"", ""CentroCusto"", ""CentroCusto='"" & Pessoal.CentroCusto & ""'"")) As [Centro Custo], Year(DiasProcEmpregado.Inicio) As Ano, Month(DiasProcEmpregado.Inicio) As [Mês] FROM Pessoal INNER JOIN (qryHorasEmpregadoFaltasPrevistas RIGHT JOIN (Horarios INNER JOIN DiasProcEmpregado ON Horarios.Horario = DiasProcEmpregado.HorarioDiaTrabalho) ON (qryHorasEmpregadoFaltasPrevistas.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado) AND (qryHorasEmpregadoFaltasPrevistas.Data = DiasProcEmpregado.Inicio)) ON Pessoal.NumeroEmpregado = DiasProcEmpregado.NumeroEmpregado Where " & sqlComando

            End If

            ' User filters apply only to the list-wide view. A run for one specific employee keeps
            ' whatever strSqlFiltro the page already holds.
            If lngNumeroEmpregado = 0 Then

                strSqlFiltro = ""
                If txtFiltro.Text <> "" Then

                    strFiltro0(1, 0) = txtFiltroValor1.Text
                    strFiltro0(1, 1) = txtFiltroData1.Text
                    strFiltro0(2, 0) = txtFiltroValor2.Text
                    strFiltro0(2, 1) = txtFiltroData2.Text
                    strFiltro0(3, 0) = txtFiltroValor3.Text
                    strFiltro0(3, 1) = txtFiltroData3.Text
                    strFiltro0(4, 0) = txtFiltroValor4.Text
                    strFiltro0(4, 1) = txtFiltroData4.Text
                    strFiltro0(5, 0) = txtFiltroValor5.Text
                    strFiltro0(5, 1) = txtFiltroData5.Text
                    strFiltro0(6, 0) = txtFiltroValor6.Text
                    strFiltro0(6, 1) = txtFiltroData6.Text

                    ' CInt throws on non-numeric filter text, which ends in the Catch. An empty
                    ' result from CriaFiltro2 leaves the queries unfiltered.
                    strSqlFiltro = LordaVex.FuncoesWeb.CriaFiltro2(CInt(txtFiltro.Text), strFiltro0, "", "")

                    If strSqlFiltro <> "" Then
                        If InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") Then
                            ' CriaFiltro2 delimits dates with '#', which SQL Server does not
                            ' accept, so they are switched to quotes on that provider.
                            strSqlFiltro = LordaVex.FuncoesWeb.StrTran(strSqlFiltro, "#", "'", 0, 0)
                        End If
                    End If
                End If
            End If

            If strSqlFiltro <> "" Then

                ' The leading space in the search text makes only bare column names get the table
                ' prefix. An already qualified "X.NumeroEmpregado" is preceded by a dot and is not
                ' matched.
                strSqlFiltro = LordaVex.FuncoesWeb.StrTran(strSqlFiltro, " NumeroEmpregado", " DiasProcEmpregado.NumeroEmpregado", 0, 0)
                strSqlFiltro = LordaVex.FuncoesWeb.StrTran(strSqlFiltro, " CentroCusto", " Pessoal.CentroCusto", 0, 0)

                ' The filter is appended before the PIVOT or GROUP BY suffix is added, so it lands
                ' inside the still-open inner WHERE. The filter's Data column is renamed to Inicio
                ' to match DiasProcEmpregado.
                sqlComando1 = sqlComando1 & " And " & LordaVex.FuncoesWeb.StrTran(strSqlFiltro, "Data", "Inicio", 0, 0)
                sqlComandoExporta = sqlComandoExporta & " And " & LordaVex.FuncoesWeb.StrTran(strSqlFiltro, "Data", "Inicio", 0, 0)
                sqlComandoHeader = sqlComandoHeader & " And " & LordaVex.FuncoesWeb.StrTran(strSqlFiltro, "Data", "Inicio", 0, 0)

            End If

            'configurar a grelha
            If InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") Then
                ' Closes the inner select as H and pivots Dia into columns [1] to [31]. Min picks
                ' the single value per employee, month and day, and days absent from the month
                ' come out null.
                sqlComando1 = sqlComando1 & ") As H PIVOT ( Min(HorarioHoras) FOR Dia In ([1],[2],[3],[4],[5],[6],[7],[8],[9],[10],[11],[12],[13],[14],[15],[16],[17],[18],[19],[20],[21],[22],[23],[24],[25],[26],[27],[28],[29],[30],[31]) ) AS p"
                sqlComandoExporta = sqlComandoExporta & ") As H PIVOT ( Min(HorarioHoras) FOR Dia In ([1],[2],[3],[4],[5],[6],[7],[8],[9],[10],[11],[12],[13],[14],[15],[16],[17],[18],[19],[20],[21],[22],[23],[24],[25],[26],[27],[28],[29],[30],[31]) ) AS p"
                sqlComandoHeader = sqlComandoHeader & ") As H PIVOT ( Min(HorarioHoras) FOR Dia In ([1],[2],[3],[4],[5],[6],[7],[8],[9],[10],[11],[12],[13],[14],[15],[16],[17],[18],[19],[20],[21],[22],[23],[24],[25],[26],[27],[28],[29],[30],[31]) ) AS p"
            Else
                ' Access pivots directly on the day number. The export query is not suffixed here,
                ' because it is only used on the SQL Server branch.
                sqlComando1 = sqlComando1 & " GROUP BY DiasProcEmpregado.NumeroEmpregado, Pessoal.CentroCusto, Year(DiasProcEmpregado.Inicio), Month(DiasProcEmpregado.Inicio) PIVOT Day(DiasProcEmpregado.Inicio);"
                sqlComandoHeader = sqlComandoHeader & " GROUP BY DiasProcEmpregado.NumeroEmpregado, Pessoal.CentroCusto, Year(DiasProcEmpregado.Inicio), Month(DiasProcEmpregado.Inicio) PIVOT Day(DiasProcEmpregado.Inicio);"
            End If


            'definir a data com o filtro
            If InStr(strSqlFiltro, ">= (" & strCharSeparador) <> 0 Then
                ' Mid skips the 4 characters of ">= (", so strFiltroData starts at the opening
                ' date delimiter.
                strFiltroData = Mid(strSqlFiltro, InStr(strSqlFiltro, ">= (" & strCharSeparador) + 4)

                ' Takes the text between the opening delimiter and the delimiter followed by ")".
                ' For example, in "'abc') And …" the closing pair is at 5, so Mid(…,2,3) yields
                ' "abc", which is then converted to a date.
                dtDataIniFiltro = Mid(strFiltroData, 2, InStr(strFiltroData, strCharSeparador & ")") - 2)
            End If

            If InStr(strSqlFiltro, "<= (" & strCharSeparador) <> 0 Then
                strFiltroData = Mid(strSqlFiltro, InStr(strSqlFiltro, "<= (" & strCharSeparador) + 4)

                ' Same extraction for the upper bound. When the filter has no upper bound, the
                ' current moment is used instead.
                dtDataFimFiltro = Mid(strFiltroData, 2, InStr(strFiltroData, strCharSeparador & ")") - 2)

            Else
                dtDataFimFiltro = Now()
            End If


            ' Event bookkeeping happens only for a list-wide search that actually has a filter.
            If blnPesquisar And lngNumeroEmpregado = 0 And strSqlFiltro <> "" Then
                'se tem filtro e pesquisar verifica se é pesquisa voluntária ou se é por mudança de página
                datEventos = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader("Select DataFim From sisEventos Where DataFim = " & strCharSeparador & Format(dtDataFimFiltro, "yyyy-MM-dd") & strCharSeparador)

                ' A new event is recorded only when no matching event exists and both date bounds
                ' hold real values rather than DateTime.MinValue.
                If datEventos.Rows.Count = 0 And dtDataIniFiltro <> System.DateTime.MinValue And dtDataFimFiltro <> System.DateTime.MinValue Then 'se for voluntária apaga registos anteriores para inserir um novo evento

                    strSqlFiltro = ""
                    If txtFiltro.Text <> "" Then


                        strFiltro0(1, 0) = txtFiltroValor1.Text
                        strFiltro0(1, 1) = txtFiltroData1.Text
                        strFiltro0(2, 0) = txtFiltroValor2.Text
                        strFiltro0(2, 1) = txtFiltroData2.Text
                        strFiltro0(3, 0) = txtFiltroValor3.Text
                        strFiltro0(3, 1) = txtFiltroData3.Text
                        strFiltro0(4, 0) = txtFiltroValor4.Text
                        strFiltro0(4, 1) = txtFiltroData4.Text
                        strFiltro0(5, 0) = txtFiltroValor5.Text
                        strFiltro0(5, 1) = txtFiltroData5.Text
                        strFiltro0(6, 0) = txtFiltroValor6.Text
                        strFiltro0(6, 1) = txtFiltroData6.Text

                        ' lerFiltro returns fields separated by ';'. The code reads indexes 0 to 5
                        ' below, so fewer than six fields throws and ends in the Catch. Val turns
                        ' non-numeric filter text into 0 instead of throwing.
                        strSqlFiltro = FuncoesWeb.lerFiltro(CInt(Val(txtFiltro.Text)), strFiltro0)
                    End If

                    ' Fields 0 and 1 are the employee range. They are converted implicitly to
                    ' Long, so an empty field throws.
                    lngNumeroEmpregadoInicial = strSqlFiltro.Split(";")(0)
                    lngNumeroEmpregadoFinal = strSqlFiltro.Split(";")(1)

                    ' Fields 2 to 5 override the dates and give the cost-centre range, and each
                    ' one is applied only when non-empty.
                    If strSqlFiltro.Split(";")(2) <> "" Then dtDataIniFiltro = strSqlFiltro.Split(";")(2)
                    If strSqlFiltro.Split(";")(3) <> "" Then dtDataFimFiltro = strSqlFiltro.Split(";")(3)
                    If strSqlFiltro.Split(";")(4) <> "" Then strFiltro1 = strSqlFiltro.Split(";")(4)
                    If strSqlFiltro.Split(";")(5) <> "" Then strFiltro2 = strSqlFiltro.Split(";")(5)

                    If strFiltroCentroCusto <> "" And strFiltro1 = "" Then
                        ' Ordering by CentroCusto makes the first row the lowest centre and the
                        ' last row the highest. These bound the range recorded in the event when
                        ' the user's filter gives none.
                        datTemp = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader("Select CentroCusto From Pessoal Where " & strFiltroCentroCusto & " Order By CentroCusto")
                        If datTemp.Rows.Count <> 0 Then
                            strFiltro1 = datTemp.Rows(0).Item(0)
                            strFiltro2 = datTemp.Rows(datTemp.Rows.Count - 1).Item(0)
                        End If
                    End If

                    ' No event is recorded unless the filter gives a starting employee number
                    ' above 0.
                    If lngNumeroEmpregadoInicial > 0 Then

                        Call LordaVex.FuncoesWeb.InserirNovoEvento(33, 15, login.NumeroEmpregado, Now(), strFiltro1, strFiltro2, lngNumeroEmpregadoInicial, lngNumeroEmpregadoFinal, dtDataIniFiltro, dtDataFimFiltro, "", "", False, "")

                    End If

                End If

                ' Reads every sisEventos row, and only the first row's TipoEvento is passed to
                ' ShellCronos. An empty table skips the call.
                datEventos = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader("Select sisEventos.Contador, sisEventos.TipoEvento From sisEventos")
                If datEventos.Rows.Count <> 0 Then
                    intTipoEvento = datEventos.Rows(0).Item("TipoEvento")
                    Call LordaVex.FuncoesWeb.ShellCronos(33, "", intTipoEvento, "", strResult)
                End If

                datEventos.Clear()

            End If

            ' On SQL Server the planned and actual pivots are joined with UNION, which also drops
            ' duplicate rows. On Access only the crosstab in sqlComando1 is used.
            sqlComandoUniao = sqlComando1 & If(InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") <> 0, " Union " & sqlComandoExporta, "")

            sqlComandoListagem = sqlComandoUniao
            ' The export report receives the same union text as the listing.
            sqlComandoHeader = sqlComandoUniao


            objConn.DataAdapter.SelectCommand.CommandText = sqlComandoUniao
            ' The grid columns follow the query's column list, so turning on the Unidade column
            ' shifts the day columns one place right.
            objConn.DataAdapter.Fill(datModulos)

            NumColunas = 33
            grdDados.DataSource = datModulos
            grdDados.DataBind()

            ' Shows an informational message for an empty result, except on insert runs, whose
            ' empty grid is expected.
            If datModulos.Rows.Count = 0 And blnInserir = False Then

                lblMsg.ForeColor = System.Drawing.Color.Blue
                lblMsg.Text = "Não existem registos para o filtro indicado"
                lblMsg.Visible = True

            End If

            'aqui está o relatório listar registos
            LordaVex.Relatorios.DefinirSQL(sqlComandoListagem)
            ' The report module keeps the listing SQL and title set here for later report
            ' generation.
            LordaVex.Relatorios.DefinirTitulo("Trabalho Previsto Versus Efectuado")

            'aqui está o relatório expert
            LordaVex.Relatorios.DefinirSQLExportacaoHeader(sqlComandoCabecalho)
            ' The export report receives the combined query assigned just above, not the
            ' Access-only header crosstab.
            LordaVex.Relatorios.DefinirSQLExportacao(sqlComandoHeader)

        Catch ex As Exception
            ' Errors are shown in red with the exception text. The grid keeps its previous binding
            ' because DataBind was not reached or already ran.
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

End Class
