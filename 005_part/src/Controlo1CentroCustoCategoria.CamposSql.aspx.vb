Imports LordaVex
Imports LordaVex.DAL.OLEDB
Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Builds the SELECT column lists for the daily punch cross-reference. The detail list is
    ''' returned, the export and totals lists come back through the ByRef arguments, and
    ''' strFiltroRelogio is rewritten in place. strSqlFiltro is ByVal, so the column renames below
    ''' only affect the lookup queries built here. The detail and totals lists receive matching
    ''' columns at every step, so they keep the same count and order.
    ''' </summary>
    Public Function lercamposSql(ByVal strSqlFiltro As String, ByRef StrCamposExportacao As String, ByRef StrCamposTotais As String, ByVal PermissoesPorCC As Boolean, ByVal lngNumeroEmpregado As Long, ByRef strFiltroRelogio As String) As String
        On Error GoTo Erro_Renamed
        Dim rsAux As New DataTable
        Dim i As Integer
        Dim StrSqlCampos As String
        Dim StrSqlExtras1 As String
        Dim StrSqlFaltas As String
        Dim StrFiltroCriterios As String
        Dim StrWhereExtras As String
        Dim StrTipoCampoData As String
        ' Bounds are inclusive, giving indices 0 to 6 by 0 to 2. Only rows 1 to 6 and columns 0
        ' and 1 are filled below.
        Dim LocalFiltro(6, 2) As String
        Dim StrWhereload_data As String


        StrWhereExtras = ""
        StrWhereload_data = ""
        StrSqlCampos = " qryPontoRefCruzada.NumeroEmpregado As [Núm], qryPontoRefCruzada.Nome, Data As Dia, Data"
        StrCamposExportacao = " qryPontoRefCruzada.NumeroEmpregado As [Núm], Nome, dbo.DiaSemana(datePart(dw, Data)) As Dia, Data"
        ' The totals row has Null in the leading columns so that each of its columns lines up with
        ' the detail row's column in the same position.
        StrCamposTotais = " Null As [Núm], Null As Nome, Null As Dia, Null As Data"

        ' Adds one column per punch slot, from 1 to maxPontosDia. If maxPontosDia is below 1, no
        ' punch columns are added and the 'Totais' label never appears.
        For i = 1 To maxPontosDia
            StrSqlCampos = StrSqlCampos & ", [" & i & "]"
            ' The export alias alternates between entry and exit for each pair of slots. Slot 1
            ' gives Entrada1 (Int(0.5)+1), slot 2 gives Saída1 (Int(1)+0), and slot 3 gives
            ' Entrada2. Only the first five characters of each value are kept.
            StrCamposExportacao = StrCamposExportacao & ", substring(Cast([" & i & "] As Char),1,5) As " & "[" & IIf(i Mod 2 = 0, "Saída", "Entrada") & Int(i / 2) + IIf(i Mod 2 = 0, 0, 1) & "]"
            ' The 'Totais' label goes in the last punch column, which sits just before the summed
            ' Total and Saldo.
            StrCamposTotais = StrCamposTotais & ", " & IIf(i = maxPontosDia, "'Totais'", "Null") & " As [" & i & "]"
        Next
        ' A null Horas shows as '00:00', so the column is never empty.
        StrSqlCampos = StrSqlCampos & ", Case When Horas Is Null Then '00:00' Else Format(qryPontoRefCruzada.Horas, 'HH:mm') End AS Total"
        StrCamposExportacao = StrCamposExportacao & ", Case When Horas Is Null Then '00:00' Else right('0' + ltrim(str(Datepart(Hour, qryPontoRefCruzada.Horas))),2) + ':' + right('0' + ltrim(str(Datepart(Minute, qryPontoRefCruzada.Horas))),2) End AS Total"
        StrSqlCampos = StrSqlCampos & ", Case When Saldo Is Null Then '00:00' Else Case When qryPontoRefCruzada.Sinal=-1 Then '-' Else '' End + Format(qryPontoRefCruzada.Saldo, 'HH:mm') End AS Saldo"
        ' A positive balance gets two non-breaking spaces in front and a negative one gets a
        ' non-breaking space and '-'. Both prefixes are the same width, so exported balances line
        ' up.
        StrCamposExportacao = StrCamposExportacao & ", Case When Saldo Is Null Then '00:00' Else Case When Sinal=-1 Then '" & ChrW(160) & "-' Else '" & ChrW(160) & ChrW(160) & "' End + right('0' + ltrim(str(Datepart(Hour, qryPontoRefCruzada.Saldo))),2) + ':' + right('0' + ltrim(str(Datepart(Minute, qryPontoRefCruzada.Saldo))),2) End AS Saldo"
        ' Minutes are summed and split into hours and minutes. For example, 1250 minutes gives 20
        ' and 50, which shows as "20:50". For Saldo, each day's minutes are multiplied by Sinal
        ' before summing, the sign is taken from the total, and Abs is used for the digits. A
        ' total of -95 gives a non-breaking space, "-1", then ":35".
        StrCamposTotais = StrCamposTotais & ", right('" & ChrW(160) & "' + ltrim(str(Sum(qryTotaisRefCruzada.MinutosDia)/60)),4) + ':' + right('0' + ltrim(str(Sum(qryTotaisRefCruzada.MinutosDia)%60)),2) AS Total, right('" & ChrW(160) & "' + Case When Sum(Cast(qryTotaisRefCruzada.MinutosSaldoDia As Real)*qryTotaisRefCruzada.Sinal) < 0 Then '-' Else '' End + ltrim(str(Abs(Cast(Sum(Cast(qryTotaisRefCruzada.MinutosSaldoDia As Real)*qryTotaisRefCruzada.Sinal) As Int))/60)),4) + ':' + right('0' + ltrim(str(Abs(Cast(Sum(Cast(qryTotaisRefCruzada.MinutosSaldoDia As Real)*qryTotaisRefCruzada.Sinal) As Int))%60)),2) AS Saldo"

        ' The filter rewrite and the extra and absence columns are added only when no single
        ' employee is selected. Otherwise StrWhereload_data stays empty.
        If lngNumeroEmpregado = 0 Then
            ' Qualified names are rewritten to the HorasEmpregado or Pessoal columns used by the
            ' lookup queries below. Each pattern is passed padded with a space on both sides, so
            ' only names written between spaces are targeted.
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " Ponto.NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " Pessoal.NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " Ponto.Data ", " HorasEmpregado.Data ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " Data ", " HorasEmpregado.Data ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " CentroCusto ", " Pessoal.CentroCusto ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " Categoria ", " Pessoal.Categoria ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " qryPontoRefCruzada.NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " qryPontoRefCruzada.NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " qryPontoRefCruzada.Data ", " HorasEmpregado.Data ", 0, 0)
            strSqlFiltro = FuncoesWeb.StrTran(strSqlFiltro, " Data ", " HorasEmpregado.Data ", 0, 0)

            ' Date literals are wrapped in a quote when the connection string names sqloledb, and
            ' in '#' otherwise.
            If InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                StrTipoCampoData = "'"
            Else
                StrTipoCampoData = "#"
            End If

            'Obtem filtros
            If strFiltroRelogio <> "" Then
                LocalFiltro(1, 0) = txtFiltroValor1.Text
                LocalFiltro(1, 1) = txtFiltroData1.Text
                LocalFiltro(2, 0) = txtFiltroValor2.Text
                LocalFiltro(2, 1) = txtFiltroData2.Text
                LocalFiltro(3, 0) = txtFiltroValor3.Text
                LocalFiltro(3, 1) = txtFiltroData3.Text
                LocalFiltro(4, 0) = txtFiltroValor4.Text
                LocalFiltro(4, 1) = txtFiltroData4.Text
                LocalFiltro(5, 0) = txtFiltroValor5.Text
                LocalFiltro(5, 1) = txtFiltroData5.Text
                LocalFiltro(6, 0) = txtFiltroValor6.Text
                LocalFiltro(6, 1) = txtFiltroData6.Text
                StrFiltroCriterios = FuncoesWeb.lerFiltro(txtFiltro.Text, LocalFiltro)
                ' The result must have at least four fields. A shorter result or an unparseable
                ' date raises an error that jumps to Erro_Renamed.
                If StrFiltroCriterios.Split(";")(2) <> "" Then
                    ' This produces, for example, Ponto.Data >= 'yyyy-MM-dd' under sqloledb. The
                    ' range is used later to narrow the employee subquery built from
                    ' strFiltroRelogio.
                    StrWhereload_data = "Ponto.Data >= " & StrTipoCampoData & Format(CDate(StrFiltroCriterios.Split(";")(2)), "yyyy-MM-dd") & StrTipoCampoData
                Else
                    StrWhereload_data = ""
                End If
                If StrFiltroCriterios.Split(";")(3) <> "" Then
                    StrWhereload_data = StrWhereload_data & IIf(StrWhereload_data = "", "", " And ") & " Ponto.Data <= " & StrTipoCampoData & Format(CDate(StrFiltroCriterios.Split(";")(3)), "yyyy-MM-dd") & StrTipoCampoData
                End If
            Else
                ' Without a clock filter, the same fields 2 and 3 bound the date range on
                ' qryPontoRefCruzadaExtras.DataE. That range is reused for the totals subqueries
                ' of both extras and absences.
                StrFiltroCriterios = FuncoesWeb.lerfiltroSeleccionado(txtFiltro.Text, txtFiltroValor1.Text, txtFiltroData1.Text, txtFiltroValor2.Text, txtFiltroData2.Text, txtFiltroValor3.Text, txtFiltroData3.Text, txtFiltroValor4.Text, txtFiltroData4.Text, txtFiltroValor5.Text, txtFiltroData5.Text, txtFiltroValor6.Text, txtFiltroData6.Text, "")
                StrWhereExtras = StrFiltroCriterios.Split(";")(0)
                If StrFiltroCriterios.Split(";")(2) <> "" Then
                    StrWhereExtras = "qryPontoRefCruzadaExtras.DataE >= " & StrTipoCampoData & Format(CDate(StrFiltroCriterios.Split(";")(2)), "yyyy-MM-dd") & StrTipoCampoData
                Else
                    StrWhereExtras = ""
                End If

                If StrFiltroCriterios.Split(";")(3) <> "" Then
                    StrWhereExtras = StrWhereExtras & IIf(StrWhereExtras = "", "", " And ") & " qryPontoRefCruzadaExtras.DataE <= " & StrTipoCampoData & Format(CDate(StrFiltroCriterios.Split(";")(3)), "yyyy-MM-dd") & StrTipoCampoData
                End If


            End If

            ' The query that lists extra-hour abbreviations takes one of three shapes. A clock
            ' filter joins Ponto so its conditions can apply. A filter containing "Nome" or
            ' "Pessoal." anywhere, even inside a value, joins Pessoal. Otherwise only
            ' HorasEmpregado is used.
            If strFiltroRelogio <> "" Then
                StrSqlExtras1 = "Select EspecialidadesEscaloes.Abreviatura FROM (HorasEmpregado INNER JOIN EspecialidadesEscaloes ON HorasEmpregado.CodigoExtra = EspecialidadesEscaloes.Escalao) INNER JOIN Ponto ON (HorasEmpregado.Data = Ponto.Data) AND (HorasEmpregado.NumeroEmpregado = Ponto.NumeroEmpregado) Where HorasEmpregado.TipoHora In (2,3) And Not EspecialidadesEscaloes.Abreviatura Is Null " & _
                                IIf(strSqlFiltro <> "", " And ", "") & strSqlFiltro & _
                                IIf(strFiltroRelogio <> "", " And ", "") & strFiltroRelogio & _
                                " Group By EspecialidadesEscaloes.Abreviatura"
            ElseIf InStr(strSqlFiltro, "Nome") <> 0 Or InStr(strSqlFiltro, "Pessoal.") <> 0 Then
                StrSqlExtras1 = "Select EspecialidadesEscaloes.Abreviatura FROM (HorasEmpregado INNER JOIN EspecialidadesEscaloes ON HorasEmpregado.CodigoExtra = EspecialidadesEscaloes.Escalao) INNER JOIN Pessoal ON HorasEmpregado.NumeroEmpregado = Pessoal.NumeroEmpregado Where HorasEmpregado.TipoHora In (2,3) And Not EspecialidadesEscaloes.Abreviatura Is Null" & _
                                IIf(strSqlFiltro <> "", " And ", "") & strSqlFiltro & _
                                " Group By EspecialidadesEscaloes.Abreviatura"
            Else
                StrSqlExtras1 = "Select EspecialidadesEscaloes.Abreviatura From HorasEmpregado INNER JOIN EspecialidadesEscaloes ON HorasEmpregado.CodigoExtra = EspecialidadesEscaloes.Escalao Where EspecialidadesEscaloes.Escalao=HorasEmpregado.CodigoExtra And HorasEmpregado.TipoHora In (2,3) And Not EspecialidadesEscaloes.Abreviatura Is Null" & _
                                IIf(strSqlFiltro <> "", " And ", "") & strSqlFiltro & _
                                " Group By EspecialidadesEscaloes.Abreviatura"
            End If


            ' Each distinct abbreviation becomes a column E_<abbreviation>. Stored minutes are
            ' shown as hh:mm, so 135 gives "02:15" when the column holds integers. Null shows as
            ' five spaces, the same width as hh:mm.
            rsAux = LigacaoFastOLEDB.FastExecReader(StrSqlExtras1)
            For i = 0 To rsAux.Rows.Count - 1
                StrSqlCampos = StrSqlCampos & ", Case When qryPontoRefCruzadaExtras.[E_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                " Is Null Then '     ' Else " & _
                "Right('0' + RTrim(Cast(" & "qryPontoRefCruzadaExtras.[" & "E_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                "/60" & " As Char)),2) + ':' + Right('0' + RTrim(Cast(" & "qryPontoRefCruzadaExtras.[" & "E_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                "%60" & " As Char)),2) End" & _
                " As [" & "E_" & rsAux.Rows(i).Item("Abreviatura") & "]"

                ' The export column carries the same value but is aliased by the bare
                ' abbreviation, without the E_ prefix.
                StrCamposExportacao = StrCamposExportacao & ", Case When qryPontoRefCruzadaExtras.[E_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                " Is Null Then '     ' Else " & _
                "Right('0' + RTrim(Cast(" & "qryPontoRefCruzadaExtras.[" & "E_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                "/60" & " As Char)),2) + ':' + Right('0' + RTrim(Cast(" & "qryPontoRefCruzadaExtras.[" & "E_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                "%60" & " As Char)),2) End" & _
                " As [" & rsAux.Rows(i).Item("Abreviatura") & "]"

                ' Each totals cell is a correlated subquery that sums the employee's extras,
                ' limited by the DataE range when one is set. Hours are padded to four characters
                ' with a non-breaking space.
                StrCamposTotais = StrCamposTotais & ", (Select Right('" & ChrW(160) & "' + RTrim(Cast(Sum(qryPontoRefCruzadaExtras.[E_" & rsAux.Rows(i).Item("Abreviatura") & "])/60" & " As Char)),4) + ':' + Right('0' + RTrim(Cast(Sum(" & "qryPontoRefCruzadaExtras.[" & "E_" & rsAux.Rows(i).Item("Abreviatura") & "])%60" & " As Char)),2) From qryPontoRefCruzadaExtras Where (qryTotaisRefCruzada.NumeroEmpregado = qryPontoRefCruzadaExtras.NumeroEmpregadoE) " & IIf(StrWhereExtras = "", "", " And ") & StrWhereExtras & ") " & _
                                   " As [" & "E_" & rsAux.Rows(i).Item("Abreviatura") & "]"
            Next
            ' The same DataTable variable is reused for the absence lookup that follows.
            rsAux.Clear()

            ' Absences follow the same three join shapes as extras, but read TipoHora 1 and
            ' Faltas.Abreviatura instead.
            If strFiltroRelogio <> "" Then
                StrSqlFaltas = "Select Faltas.Abreviatura FROM (HorasEmpregado INNER JOIN Faltas ON HorasEmpregado.CodigoFalta = Faltas.CodigoFalta) INNER JOIN Ponto ON (HorasEmpregado.Data = Ponto.Data) AND (HorasEmpregado.NumeroEmpregado = Ponto.NumeroEmpregado) Where HorasEmpregado.TipoHora In (1) And Not Faltas.Abreviatura Is Null" & _
                               IIf(strSqlFiltro <> "", " And ", "") & strSqlFiltro & _
                               IIf(strFiltroRelogio <> "", " And ", "") & strFiltroRelogio & _
                               " Group By Faltas.Abreviatura"
            ElseIf InStr(strSqlFiltro, "Nome") <> 0 Or InStr(strSqlFiltro, "Pessoal.") <> 0 Then
                StrSqlFaltas = "Select Faltas.Abreviatura FROM (HorasEmpregado INNER JOIN Faltas ON HorasEmpregado.CodigoFalta = Faltas.CodigoFalta) INNER JOIN Pessoal ON HorasEmpregado.NumeroEmpregado = Pessoal.NumeroEmpregado Where HorasEmpregado.TipoHora In (1) And Not Faltas.Abreviatura Is Null" & _
                                IIf(strSqlFiltro <> "", " And ", "") & strSqlFiltro & _
                                " Group By Faltas.Abreviatura"
            Else
                StrSqlFaltas = "Select Faltas.Abreviatura FROM HorasEmpregado INNER JOIN Faltas ON HorasEmpregado.CodigoFalta = Faltas.CodigoFalta Where HorasEmpregado.TipoHora In (1) And Not Faltas.Abreviatura Is Null" & _
                                IIf(strSqlFiltro <> "", " And ", "") & strSqlFiltro & _
                                " Group By Faltas.Abreviatura"
            End If

            rsAux = LigacaoFastOLEDB.FastExecReader(StrSqlFaltas)
            For i = 0 To rsAux.Rows.Count - 1
                ' Each absence abbreviation becomes a column F_<abbreviation>, formatted in the
                ' same way as the extras columns.
                StrSqlCampos = StrSqlCampos & ", Case When qryPontoRefCruzadaFaltas.[F_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                " Is Null Then '     ' Else " & _
                "Right('0' + RTrim(Cast(" & "qryPontoRefCruzadaFaltas.[" & "F_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                "/60" & " As Char)),2) + ':' + Right('0' + RTrim(Cast(" & "qryPontoRefCruzadaFaltas.[" & "F_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                "%60" & " As Char)),2) End" & _
                " As [" & "F_" & rsAux.Rows(i).Item("Abreviatura") & "]"

                StrCamposExportacao = StrCamposExportacao & ", Case When qryPontoRefCruzadaFaltas.[F_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                " Is Null Then '     ' Else " & _
                "Right('0' + RTrim(Cast(" & "qryPontoRefCruzadaFaltas.[" & "F_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                "/60" & " As Char)),2) + ':' + Right('0' + RTrim(Cast(" & "qryPontoRefCruzadaFaltas.[" & "F_" & rsAux.Rows(i).Item("Abreviatura") & "]" & _
                "%60" & " As Char)),2) End" & _
                " As [" & rsAux.Rows(i).Item("Abreviatura") & "]"

                ' The extras date range is reused by renaming DataE to DataF, so absence totals
                ' cover the same days as extras totals.
                StrCamposTotais = StrCamposTotais & ", (Select Right('" & ChrW(160) & "' + RTrim(Cast(Sum(qryPontoRefCruzadaFaltas.[F_" & rsAux.Rows(i).Item("Abreviatura") & "])/60" & " As Char)),4) + ':' + Right('0' + RTrim(Cast(Sum(" & "qryPontoRefCruzadaFaltas.[" & "F_" & rsAux.Rows(i).Item("Abreviatura") & "])%60" & " As Char)),2) From qryPontoRefCruzadaFaltas Where (qryTotaisRefCruzada.NumeroEmpregado = qryPontoRefCruzadaFaltas.NumeroEmpregadoF) " & IIf(StrWhereExtras = "", "", " And ") & Replace(StrWhereExtras, "qryPontoRefCruzadaExtras.DataE", "qryPontoRefCruzadaFaltas.DataF") & ") " & _
                                   " As [" & "F_" & rsAux.Rows(i).Item("Abreviatura") & "]"
            Next
            rsAux.Clear()

        End If

        ' The trailing columns mark detail rows with Tipo 0 and the totals row with Tipo 1, and
        ' the totals row takes GetDate() as its date. The empty Acumulado BH column is added only
        ' when no single employee is selected, and it is added to both lists.
        If lngNumeroEmpregado = 0 Then
            StrSqlCampos = StrSqlCampos & ", '' As [Acumulado BH], DiasProcEmpregado.DiadeSemana, qryPontoRefCruzada.NumeroEmpregado As NumeroEmpregado2, qryPontoRefCruzada.Data As Data2, 0 As Tipo"
            StrCamposTotais = StrCamposTotais & ", Null As [Acumulado BH], Null As DiadeSemana, qryTotaisRefCruzada.NumeroEmpregado As NumeroEmpregado2, GetDate() As Data2, 1 As Tipo"
        Else
            StrSqlCampos = StrSqlCampos & ", DiasProcEmpregado.DiadeSemana, qryPontoRefCruzada.NumeroEmpregado As NumeroEmpregado2, qryPontoRefCruzada.Data As Data2, 0 As Tipo"
            StrCamposTotais = StrCamposTotais & ", Null As DiadeSemana, qryTotaisRefCruzada.NumeroEmpregado As NumeroEmpregado2, GetDate() As Data2, 1 As Tipo"
        End If

        ' This must run after the lookup queries, which used the raw clock conditions. The caller
        ' receives an IN subquery that selects employees from Ponto matching those conditions and,
        ' when set, the Ponto.Data range.
        If strFiltroRelogio <> "" Then strFiltroRelogio = " qryPontoRefCruzada.NumeroEmpregado IN (Select Ponto.NumeroEmpregado From Ponto Where " & strFiltroRelogio & IIf(StrWhereload_data = "", "", " And ") & StrWhereload_data & " Group By NumeroEmpregado)"
        ' The export and totals lists are returned through the ByRef arguments. Only the detail
        ' list is the return value.
        lercamposSql = StrSqlCampos

        Exit Function
' On any error, the message is shown in red in lblMsg. The function then returns whatever part of
' the detail list was built, and the ByRef lists are left equally partial.
Erro_Renamed:
        lblMsg.ForeColor = Drawing.Color.Red
        lblMsg.Text = "Erro: lerCamposSql() " & Err.Description
        lblMsg.Visible = True
        lercamposSql = StrSqlCampos
    End Function
End Class
