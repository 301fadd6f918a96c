' Formats each row of an attendance report grid as it binds, turning raw query columns into
' readable cells. The header row renames numbered punch columns to Entrada/Saída and strips the
' E_, F_ and S_ prefixes from the trailing columns. While doing so it records UltimaColunaExtras
' and UltimaColunaFaltas, which later data rows read to color those columns, so the header must
' bind before the data rows. Header and data rows hide the same columns so the cells stay aligned.
' Data rows look up employee, cost center, workshop and location text through scalar queries, fill
' the weekday and date, color each punch by its justification code, and compute or cap the
' hour-bank balance. Page fields carry the previous employee, schedule, date and balance from row
' to row.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports System.Drawing
Imports System.Web.UI.WebControls
Imports LordaVex

Partial Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Number of the employee on the last data row that reached the identity step; it is 0 until
    ''' then. It is compared at 47 and 191 and used for the period-total queries.
    ''' </summary>
    Private lngNumeroFuncionarioAnterior As Long
    ''' <summary>
    ''' Name, cost center and workshop are cached when an employee's first row is filled, so later
    ''' rows of that employee can reuse them without a query. strHorarioAnterior detects schedule
    ''' changes, and sacAux keeps the last hour-bank text for the total row.
    ''' </summary>
    Private strNomeFuncionarioAnterior, strCentroCusto, strOficina, strHorarioAnterior, sacAux As String
    ''' <summary>
    ''' Date of the latest data row. The punch loops also overwrite it with the date plus the punch
    ''' time.
    ''' </summary>
    Private dtDataLinha As Date

    ''' <summary>
    ''' Formats each grid row as it binds. Page fields such as lngNumeroFuncionarioAnterior,
    ''' strHorarioAnterior, dtDataLinha and sacAux carry values from one row to the next, so the
    ''' result depends on row order.
    ''' </summary>
    Protected Sub grdDados_RowData(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        Dim lngCor As Long
        Dim dateHoraMaxima As Date
        Dim dateInicioIntervalo As Date
        Dim colunaDesfaseD As Integer
        Dim colunaAux As Integer
        Dim intMaisColunasAux As Integer
        Dim intHorario As Long
        Dim lngNumLocal As Long
        Dim intMaxPontosDia As Integer
        Dim strAuxDataMarcacao As String
        Dim strdataHora As String
        Dim strAux As String
        Dim strMaximoBHMes As String
        Dim strda As String
        Dim strLocalizacaoAux As String
        Dim strExec As String = ""
        Dim strAux1 As String
        Dim intJustificacao As Integer
        Dim blnNovoEmpregado As Boolean

        ' The number of punches per day fixes the layout. Punch cells run from index 8 to 8+max-1,
        ' the total is at 8+max and the balance at 8+max+1. The E_/F_/S_ columns start after that.
        intMaxPontosDia = LermaxPontosDia()


        ' Any exception stops the formatting of the current row at that point, and the empty Catch
        ' hides it.
        Try
            ' Val of an empty number cell is 0, so this is True only after a first employee was
            ' seen and the number changes.
            blnNovoEmpregado = (lngNumeroFuncionarioAnterior > 0 And lngNumeroFuncionarioAnterior <> Val(e.Row.Cells(IndexNumeroEmpregado).Text.Replace("&nbsp;", "")))
            If blnNovoEmpregado Then

            End If

            ' Index 8 is the first punch cell. Cells 6 and 7, one and two to its left, receive the
            ' weekday and the date.
            colunaDesfaseD = 8
            If e.Row.RowType = DataControlRowType.Header Then
                colunaDesfaseD = 8
                colunaAux = 1
                For intCol As Integer = 0 To intMaxPontosDia
                    ' With an sqloledb connection string the punch headers are numbers, and odd
                    ' ones become Entrada while even ones become Saída. For example 1→Entrada,
                    ' 2→Saída, 3→Entrada. Otherwise the same test runs two cells further right
                    ' when extras and absences are hidden.
                    If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                        If IsNumeric(e.Row.Cells(colunaDesfaseD + intCol).Text) Then
                            e.Row.Cells(colunaDesfaseD + intCol).Text = IIf(CInt(e.Row.Cells(colunaDesfaseD + intCol).Text) Mod 2 = 1, "Entrada", "Saída")
                        End If
                    Else
                        ' IIf returns Object, so CInt is needed to turn the sum back into a cell
                        ' index.
                        If IsNumeric(e.Row.Cells(CInt(colunaDesfaseD + intCol + IIf(blnOcultarExtrasFaltasWeb, 2, 0))).Text) Then
                            e.Row.Cells(CInt(colunaDesfaseD + intCol + IIf(blnOcultarExtrasFaltasWeb, 2, 0))).Text = IIf(CInt(e.Row.Cells(CInt(colunaDesfaseD + intCol + IIf(blnOcultarExtrasFaltasWeb, 2, 0))).Text) Mod 2 = 1, "Entrada", "Saída")
                        End If
                    End If
                Next intCol
                If blnOcultarExtrasFaltasWeb = False Then
                    ' Trailing headers carry a prefix. E_ may sit at the first or second
                    ' character; F_ and S_ must be at the start. After stripping, the last E_ and
                    ' F_ indices are kept. For example, with E_ at 20–22 and F_ at 23–24, the
                    ' values are 22 and 24, and data rows use them at 334.
                    For intCol As Integer = colunaDesfaseD + intMaxPontosDia + 2 To e.Row.Cells.Count - 1
                        If InStr(e.Row.Cells(intCol).Text, "E_") = 1 Or InStr(e.Row.Cells(intCol).Text, "E_") = 2 Then
                            e.Row.Cells(intCol).Text = Mid(e.Row.Cells(intCol).Text, InStr(e.Row.Cells(intCol).Text, "E_") + 2)
                            UltimaColunaExtras = intCol
                        End If
                        If Left(e.Row.Cells(intCol).Text, 2) = "F_" Then
                            e.Row.Cells(intCol).Text = Mid(e.Row.Cells(intCol).Text, 3)
                            UltimaColunaFaltas = intCol
                        End If
                        If Left(e.Row.Cells(intCol).Text, 2) = "S_" Then
                            e.Row.Cells(intCol).Text = Mid(e.Row.Cells(intCol).Text, 3)
                        End If
                    Next intCol
                End If
                ' For the sqloledb provider the last five cells are hidden, or six when extras and
                ' absences are hidden. The data-row branch at 115 does the same so the header and
                ' body columns match.
                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                    If blnOcultarExtrasFaltasWeb = True Then e.Row.Cells(e.Row.Cells.Count - 6).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 5).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 4).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
                End If
            End If

            ' These visibility rules apply to the header and data rows alike, so a hidden column
            ' disappears together with its header. Footer rows are left untouched.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                colunaAux = 2
                e.Row.Cells(IndexCentroCusto).Visible = (Not blnOcultarCentroCusto)
                e.Row.Cells(IndexOficina).Visible = (Not blnOcultarOficina)
                e.Row.Cells(IndexHorario).Visible = (Not blnOcultarHorario)
                ' The location column is shown when either the location code or its description is
                ' wanted. The text is chosen at 229.
                e.Row.Cells(IndexLocalizacao).Visible = (Not blnOcultarLocalizacao Or Not blnOcultarLocalizacaoDescricao)
                If blnOcultarExtrasFaltasWeb = False And blnOcultarFalhaPicagem = True Then e.Row.Cells(e.Row.Cells.Count - 8).Visible = False
                ' Count-7 is the hour-bank cumulative cell, filled at 131–142 for daily rows and
                ' at 184 for the total row.
                If strCodigosFaltaCompensacao <> "" Or (blnOcultarExtrasFaltasWeb = False) Then
                    If blnOcultarAcumuladoBH Then
                        e.Row.Cells(e.Row.Cells.Count - 7).Visible = False
                    End If
                End If
                If blnOcultarNotas Then
                    e.Row.Cells(e.Row.Cells.Count - 6).Visible = False
                End If
                If blnOcultarSaldo Then
                    e.Row.Cells(colunaDesfaseD + intMaxPontosDia + 1).Visible = False
                End If
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                colunaAux = 3

                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                    If blnOcultarExtrasFaltasWeb = True Then e.Row.Cells(e.Row.Cells.Count - 6).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 5).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 4).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                    e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
                End If
                ' Any "-" in the balance text marks it as negative and colors it red.
                If InStr(e.Row.Cells(colunaDesfaseD + intMaxPontosDia + 1).Text, "-") > 0 Then
                    e.Row.Cells(colunaDesfaseD + intMaxPontosDia + 1).ForeColor = Color.Red
                End If

                ' Hour-bank values are computed only when compensation absence codes are
                ' configured.
                If strCodigosFaltaCompensacao <> "" Then
                    ' A daily row needs both an employee number and a date. The balance is
                    ' accumulated from dtDataInicioProcessamento up to this row's date, using the
                    ' periodicity held in the label.
                    If (e.Row.Cells(IndexNumeroEmpregado).Text.Replace("&nbsp;", "") <> "") And Not IsDBNull(e.Row.DataItem("Data")) Then
                        dtDataLinha = e.Row.DataItem("Data")
                        If Not blnOcultarAcumuladoDiarioBH Then
                            sacAux = SaldoAcumuladoBH(e.Row.DataItem("Núm"), dtDataInicioProcessamento, dtDataLinha, strCodigosFaltaCompensacao, Val(lblPeriodicidadeCompensacao.Text))
                        End If
                        If blnOcultarAcumuladoDiarioBH Then
                            e.Row.Cells(e.Row.Cells.Count - 7).Text = ""
                        Else
                            ' For Tipo 0 the cell already holds a value from the data source, and
                            ' it is only reformatted to HH:mm. sacAux then holds that raw cell
                            ' text instead of the computed balance.
                            If e.Row.DataItem("Tipo") = 0 Then
                                sacAux = e.Row.Cells(e.Row.Cells.Count - 7).Text.Replace("&nbsp;", "")
                                If sacAux <> "" Then
                                    e.Row.Cells(e.Row.Cells.Count - 7).Text = Format(CDate(sacAux), "HH:mm")
                                End If
                            Else
                                e.Row.Cells(e.Row.Cells.Count - 7).Text = sacAux
                                If InStr(e.Row.Cells(e.Row.Cells.Count - 7).Text, "-") > 0 Then
                                    e.Row.Cells(e.Row.Cells.Count - 7).ForeColor = Color.Red
                                End If
                            End If
                        End If
                    Else
                        ' This branch runs for a row with no employee number or no date, treated
                        ' as the period total. It uses lngNumeroFuncionarioAnterior and
                        ' dtDataLinha left by the daily rows above it, so rows must arrive
                        ' ordered by employee and date.
                        colunaAux = 4
                        ' When the daily cumulative value is hidden, the balance is computed once
                        ' on the total row for the last employee and date seen.
                        If blnOcultarAcumuladoDiarioBH Then
                            sacAux = SaldoAcumuladoBHTotal(lngNumeroFuncionarioAnterior, dtDataInicioProcessamento, dtDataLinha, strCodigosFaltaCompensacao)
                            ' The cap comes from the first EspecialidadesEscaloes row with a
                            ' non-null limit. The & "" turns a Nothing result into an empty
                            ' string.
                            strMaximoBHMes = DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Top 1 " + _
                                               "EspecialidadesEscaloes.LimiteHorasTransferirMesSeguinte " + _
                                           "From " + _
                                               "EspecialidadesEscaloes " + _
                                           "Where " + _
                                               "EspecialidadesEscaloes.Escalao>=1 And " + _
                                               "EspecialidadesEscaloes.CodigoBancoHoras>=1 And " + _
                                               "Not LimiteHorasTransferirMesSeguinte Is Null") & ""
                            If strMaximoBHMes <> "" And sacAux <> "" Then
                                If Val(sacAux.Replace(":", ".")) > Val(strMaximoBHMes.Replace(",", ".")) Then
                                    sacAux = strMaximoBHMes.Replace(",", ":")
                                    If InStr(sacAux, ":") = 0 Then sacAux = sacAux + ":00"
                                    If InStr(sacAux, ":") = Len(sacAux) - 1 Then sacAux = sacAux + "0"
                                End If
                            End If
                        End If
                        ' With periodicity "1", a positive balance is also capped by the schedule
                        ' in force on the row date. That schedule is the HorarioEmpregado row with
                        ' the latest DataVigor not after that date, and its MaximoBHMensal is the
                        ' cap. For example, "12:30" against a limit of "10:00" shows "10:00".
                        If lblPeriodicidadeCompensacao.Text = "1" Then
                            If sacAux <> "" And InStr(sacAux, "-") = 0 Then
                                intHorario = Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Top 1 HorarioEmpregado.Horario From HorarioEmpregado Where HorarioEmpregado.NumeroEmpregado=" & lngNumeroFuncionarioAnterior & " And HorarioEmpregado.DataVigor<='" & Format(dtDataLinha, "yyyy-MM-dd") & "' Order By HorarioEmpregado.DataVigor Desc") & "")
                                strExec = "Select Horarios.MaximoBHMensal From Horarios Where Horarios.Horario=" & intHorario
                                strMaximoBHMes = DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar(strExec) & ""
                                If strMaximoBHMes <> "" Then dateHoraMaxima = CDate(strMaximoBHMes)
                                dateInicioIntervalo = CDate(sacAux)
                                If strMaximoBHMes <> "" And dateInicioIntervalo > dateHoraMaxima Then
                                    sacAux = Format(dateHoraMaxima, "HH:mm")
                                End If
                            End If
                        End If
                        ' The total row always writes sacAux. When no branch above reassigned it,
                        ' it keeps the value left by the last daily row.
                        e.Row.Cells(e.Row.Cells.Count - 7).Text = sacAux
                        If InStr(e.Row.Cells(e.Row.Cells.Count - 7).Text, "-") > 0 Then
                            e.Row.Cells(e.Row.Cells.Count - 7).ForeColor = Color.Red
                        End If
                    End If
                End If
                ' A row whose last cell (shifted left by intColunasExtra) reads "2" ends here. It
                ' gets no name lookup, date, weekday or punch coloring.
                If e.Row.Cells(e.Row.Cells.Count - (1 + intColunasExtra)).Text.Replace("&nbsp;", "") = "2" Then Return
                ' This is the first row of a new employee. The name, and optionally the cost
                ' center and workshop, are queried only when the name cell is empty, and the
                ' results are cached in the page fields.
                If lngNumeroFuncionarioAnterior <> Val(e.Row.Cells(IndexNumeroEmpregado).Text.Replace("&nbsp;", "")) Then
                    colunaAux = 5
                    lngNumeroFuncionarioAnterior = Val(e.Row.Cells(IndexNumeroEmpregado).Text.Replace("&nbsp;", ""))
                    'Mostrar nome
                    If e.Row.Cells(IndexNome).Text.Replace("&nbsp;", "") = "" Then
                        strNomeFuncionarioAnterior = DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Pessoal.Nome From Pessoal Where Pessoal.NumeroEmpregado=" & lngNumeroFuncionarioAnterior) & ""
                        e.Row.Cells(IndexNome).Text = strNomeFuncionarioAnterior
                        If blnOcultarCentroCusto = False Then
                            strCentroCusto = DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Pessoal.CentroCusto From Pessoal Where Pessoal.NumeroEmpregado=" & lngNumeroFuncionarioAnterior) & ""
                            ' Quotes are doubled for the SQL literal, and the cell shows "code -
                            ' description".
                            If strCentroCusto <> "" Then strCentroCusto = strCentroCusto + " - " + DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select CentroCusto.Descricao From CentroCusto Where CentroCusto='" + strCentroCusto.Replace("'", "''") + "'") & ""
                            e.Row.Cells(IndexCentroCusto).Text = strCentroCusto
                        End If
                        If blnOcultarOficina = False Then
                            strOficina = DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Pessoal.Oficina From Pessoal Where Pessoal.NumeroEmpregado=" & lngNumeroFuncionarioAnterior) & ""
                            If strOficina <> "" Then strOficina = strOficina + " - " + DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Oficinas.Descricao From Oficinas Where Oficina='" + strOficina.Replace("'", "''") + "'") & ""
                            e.Row.Cells(IndexOficina).Text = strOficina
                        End If
                    End If
                Else
                    ' For the same employee, the cached name and cost center either fill an empty
                    ' cell or are blanked along with the number when repetitions are hidden.
                    If blnOcultarRepeticoes = False Then
                        If e.Row.Cells(IndexNome).Text.Replace("&nbsp;", "") = "" Then
                            e.Row.Cells(IndexNome).Text = strNomeFuncionarioAnterior
                            e.Row.Cells(IndexCentroCusto).Text = strCentroCusto
                        End If
                    Else
                        e.Row.Cells(IndexNumeroEmpregado).Text = ""
                        e.Row.Cells(IndexNome).Text = ""
                        e.Row.Cells(IndexCentroCusto).Text = ""
                    End If
                End If
                If blnOcultarHorario = False Then
                    ' The schedule cell is blanked only when it equals the previous row's schedule
                    ' and repetitions are hidden.
                    If strHorarioAnterior <> e.Row.Cells(IndexHorario).Text.Replace("&nbsp;", "") Then
                        strHorarioAnterior = e.Row.Cells(IndexHorario).Text.Replace("&nbsp;", "")
                    ElseIf blnOcultarRepeticoes = True Then
                        e.Row.Cells(IndexHorario).Text = ""
                    End If
                End If

                ' The cell holds a numeric object id, and a non-numeric value makes CLng throw.
                ' The query returns "location - description", just the location, or just the
                ' description, depending on the two flags.
                If (Not blnOcultarLocalizacao Or Not blnOcultarLocalizacaoDescricao) And e.Row.Cells(IndexLocalizacao).Text.Replace("&nbsp;", "") <> "" Then
                    lngNumLocal = CLng(e.Row.Cells(IndexLocalizacao).Text.Replace("&nbsp;", ""))
                    If blnOcultarLocalizacao = False And blnOcultarLocalizacaoDescricao = False Then
                        strExec = " Select Top 1 Objectos.Localizacao + ' - ' + Objectos.Descricao From Objectos Where Objectos.TipoObjecto=" & OBJ_RELOGIOS & " And Objectos.IdObjecto=" + CStr(lngNumLocal)
                    ElseIf blnOcultarLocalizacao = False Then
                        strExec = " Select Top 1 Objectos.Localizacao From Objectos Where Objectos.TipoObjecto=" & OBJ_RELOGIOS & " And Objectos.IdObjecto=" + CStr(lngNumLocal)
                    ElseIf blnOcultarLocalizacaoDescricao = False Then
                        strExec = " Select Top 1 Objectos.Descricao From Objectos Where Objectos.TipoObjecto=" & OBJ_RELOGIOS & " And Objectos.IdObjecto=" + CStr(lngNumLocal)
                    End If
                    strLocalizacaoAux = DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar(strExec) & ""
                    e.Row.Cells(IndexLocalizacao).Text = strLocalizacaoAux
                End If
                colunaDesfaseD = 8
                ' With a null date, dtDataLinha keeps the value from the previous row.
                If Not IsDBNull(e.Row.DataItem("Data")) Then
                    dtDataLinha = e.Row.DataItem("Data")
                End If
                ' Weekday with vbSunday as the first day gives Sunday=1 through Saturday=7.
                ' Saturdays, Sundays and rows whose Count-4 cell reads "-1" get a red weekday.
                e.Row.Cells(colunaDesfaseD - 2).Text = TraduzDiadeSemana(Weekday(dtDataLinha, vbSunday))
                If blnOcultarExtrasFaltasWeb Then
                    If Weekday(dtDataLinha, vbSunday) = vbSunday Or Weekday(dtDataLinha, vbSunday) = vbSaturday Or e.Row.Cells(e.Row.Cells.Count - 4).Text = "-1" Then e.Row.Cells(colunaDesfaseD - 2).ForeColor = Color.Red
                Else
                    If Weekday(dtDataLinha, vbSunday) = vbSunday Or Weekday(dtDataLinha, vbSunday) = vbSaturday Or e.Row.Cells(e.Row.Cells.Count - 4).Text = "-1" Then e.Row.Cells(colunaDesfaseD - 2).ForeColor = Color.Red
                End If
                ' The date is written as dd-MM-yyyy, for example 05-03-2021 style day-month-year.
                e.Row.Cells(colunaDesfaseD - 1).Text = Format(dtDataLinha, "dd-MM-yyyy")



                If blnOcultarExtrasFaltasWeb Then
                    intMaisColunasAux = 2
                Else
                    intMaisColunasAux = 0
                End If
                ' This test replaces the result of the previous one. intMaisColunasAux is 2 only
                ' with a non-sqloledb connection while extras and absences are hidden.
                If InStr(LerWebConfig("ConnStr"), "sqloledb") = 0 And blnOcultarExtrasFaltasWeb Then
                    intMaisColunasAux = 2
                Else
                    intMaisColunasAux = 0
                End If
                If blnOcultarExtrasFaltasWeb = True Then
                    colunaAux = 6

                    intMaisColunasAux = 0
                    ' Each non-empty punch cell starts with an HH:mm time, and whatever follows
                    ' from character 6 on is a justification code. For example, "08:15-2" shows
                    ' 08:15 in intCor2. An empty or non-numeric code counts as 0, and any code
                    ' other than 0 to -6 uses intCor7.
                    For intCol As Integer = 0 To intMaxPontosDia - 1
                        If e.Row.DataItem(colunaDesfaseD + intCol + intMaisColunasAux) & "" <> "" Then
                            strAux = Left(RTrim(e.Row.Cells(colunaDesfaseD + intCol + intMaisColunasAux).Text), 5)

                            ' The row date is rebuilt from the first IndexDiadeSemana characters
                            ' of Data as text, and the punch time is appended to it.
                            strAuxDataMarcacao = Left(e.Row.DataItem("Data"), IndexDiadeSemana) + " " + strAux
                            dtDataLinha = CDate(strAuxDataMarcacao)
                            strdataHora = Right("0" & Day(dtDataLinha), 2) & "-" & Right("0" & Month(dtDataLinha), 2) & "-" & Year(dtDataLinha) & " " & strAux
                            strAux1 = Mid(e.Row.Cells(colunaDesfaseD + intCol + intMaisColunasAux).Text, 6)
                            If strAux1 = "" Or Not IsNumeric(strAux1) Then intJustificacao = 0 Else intJustificacao = CInt(strAux1)

                            lngCor = IIf(intJustificacao = 0, intCor0, IIf(intJustificacao = -1, intCor1, IIf(intJustificacao = -2, intCor2, IIf(intJustificacao = -3, intCor3, IIf(intJustificacao = -4, intCor4, IIf(intJustificacao = -5, intCor5, IIf(intJustificacao = -6, intCor6, intCor7)))))))
                            strda = ""
                            ' The cell is replaced with an HTML font tag, and ConverterCorStr
                            ' turns the numeric color into the attribute text.
                            e.Row.Cells(colunaDesfaseD + intCol + intMaisColunasAux).Text = strda + "<font color='" + ConverterCorStr(lngCor) + "'>" + strAux + "</font></a>"
                        Else
                            dtDataLinha = CDate(Left(e.Row.DataItem("Data"), IndexDiadeSemana))
                            strAuxDataMarcacao = Right("0" & Day(dtDataLinha), 2) & "-" & Right("0" & Month(dtDataLinha), 2) & "-" & Year(dtDataLinha)
                            strda = ""
                            ' A missing punch shows strHoraVazia in the default color intCor0.
                            e.Row.Cells(colunaDesfaseD + intCol + intMaisColunasAux).Text = strda + "<font color='" + ConverterCorStr(intCor0) + "'>" + strHoraVazia + "</font></a>"
                        End If
                    Next intCol
                End If
                'Tipo 0 alem de outras excepcoes
                If blnOcultarExtrasFaltasWeb = False Then
                    ' Only rows whose Tipo is not 0 get punch coloring and total/balance rewriting
                    ' here. Tipo 0 rows keep their bound text.
                    If e.Row.DataItem("Tipo") <> 0 Then
                        colunaAux = 7
                        intMaisColunasAux = 0
                        For intCol As Integer = 0 To intMaxPontosDia - 1
                            If e.Row.DataItem(colunaDesfaseD + intCol + intMaisColunasAux) & "" <> "" Then
                                strAux = Left(RTrim(e.Row.Cells(colunaDesfaseD + intCol + intMaisColunasAux).Text), 5)

                                strAuxDataMarcacao = Left(e.Row.DataItem("Data"), IndexDiadeSemana) + " " + strAux
                                dtDataLinha = CDate(strAuxDataMarcacao)
                                strdataHora = Right("0" & Day(dtDataLinha), 2) & "-" & Right("0" & Month(dtDataLinha), 2) & "-" & Year(dtDataLinha) & " " & strAux
                                strAux1 = Mid(e.Row.Cells(colunaDesfaseD + intCol + intMaisColunasAux).Text, 6)
                                If strAux1 = "" Or Not IsNumeric(strAux1) Then intJustificacao = 0 Else intJustificacao = CInt(strAux1)

                                lngCor = IIf(intJustificacao = 0, intCor0, IIf(intJustificacao = -1, intCor1, IIf(intJustificacao = -2, intCor2, IIf(intJustificacao = -3, intCor3, IIf(intJustificacao = -4, intCor4, IIf(intJustificacao = -5, intCor5, IIf(intJustificacao = -6, intCor6, intCor7)))))))
                                strda = ""
                                e.Row.Cells(colunaDesfaseD + intCol + intMaisColunasAux).Text = strda + "<font color='" + ConverterCorStr(lngCor) + "'>" + strAux + "</font></a>"
                            Else
                                dtDataLinha = CDate(Left(e.Row.DataItem("Data"), IndexDiadeSemana))
                                strAuxDataMarcacao = Right("0" & Day(dtDataLinha), 2) & "-" & Right("0" & Month(dtDataLinha), 2) & "-" & Year(dtDataLinha)
                                strda = ""
                                e.Row.Cells(colunaDesfaseD + intCol + intMaisColunasAux).Text = strda + "<font color='" + ConverterCorStr(intCor0) + "'>" + strHoraVazia + "</font></a>"
                            End If
                        Next intCol


                        ' With sqloledb, Total is cut to five characters and Saldo to six when
                        ' negative, to keep the sign. For example, "-01:30:00"→"-01:30" and
                        ' "01:30:00"→"01:30".
                        If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                            If Not IsDBNull(e.Row.DataItem("Total")) Then e.Row.Cells(colunaDesfaseD + intMaxPontosDia).Text = Left(e.Row.DataItem("Total"), 5)
                            If Left(e.Row.Cells(colunaDesfaseD + intMaxPontosDia + 1).Text, 1) = "-" Then
                                e.Row.Cells(colunaDesfaseD + intMaxPontosDia + 1).Text = Left(e.Row.DataItem("Saldo"), 6)
                            Else
                                e.Row.Cells(colunaDesfaseD + intMaxPontosDia + 1).Text = Left(e.Row.DataItem("Saldo"), 5)
                            End If



                        Else
                            'Totais
                            e.Row.Cells(colunaDesfaseD + intMaxPontosDia).Text = e.Row.DataItem("Total")
                            ' For other providers, Total and Saldo are written exactly as they
                            ' come from the data item.
                            e.Row.Cells(colunaDesfaseD + intMaxPontosDia + 1).Text = e.Row.DataItem("Saldo")
                        End If
                        ' Trailing columns are colored by the header indices: up to
                        ' UltimaColunaExtras green, up to UltimaColunaFaltas indian red, and the
                        ' rest black. With sqloledb, date-time text longer than six characters and
                        ' containing ":", or a numeric value, is first converted by strSomaHoras.
                        For intCol As Integer = colunaDesfaseD + intMaxPontosDia + 2 To e.Row.Cells.Count - 1
                            If intCol <= UltimaColunaExtras Then
                                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                                    If IsDate(e.Row.Cells(intCol).Text) And Len(e.Row.Cells(intCol).Text) > 6 And InStr(e.Row.Cells(intCol).Text, ":") <> 0 Then e.Row.Cells(intCol).Text = strSomaHoras(CDate(e.Row.Cells(intCol).Text)) Else If IsNumeric(e.Row.Cells(intCol).Text) Then e.Row.Cells(intCol).Text = strSomaHoras(e.Row.Cells(intCol).Text)
                                End If
                                e.Row.Cells(intCol).ForeColor = Color.Green

                            ElseIf intCol <= UltimaColunaFaltas Then
                                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                                    If IsDate(e.Row.Cells(intCol).Text) And Len(e.Row.Cells(intCol).Text) > 6 And InStr(e.Row.Cells(intCol).Text, ":") <> 0 Then e.Row.Cells(intCol).Text = strSomaHoras(CDate(e.Row.Cells(intCol).Text)) Else If IsNumeric(e.Row.Cells(intCol).Text) Then e.Row.Cells(intCol).Text = strSomaHoras(e.Row.Cells(intCol).Text)
                                End If
                                e.Row.Cells(intCol).ForeColor = Color.IndianRed
                            Else
                                e.Row.Cells(intCol).ForeColor = Color.Black
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
