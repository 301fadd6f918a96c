' Computes each employee's expected shifts or hours for the month given by the page's date labels
' and stores the figure in HorasEmpregadoMesPrevisto. It then compares theoretical with realized
' shifts and writes adjustment rows into HorasEmpregado. calcularTurnosTeoricos builds one monthly
' figure from the category's monthly or weekly setting, and links each employee's first-week day
' off to the last-week value stored for the previous month. CompararTurnosTeoricos_Realizados runs
' only for shift units: it first deletes the rows it generated for the period, then inserts one
' row per unit of difference. Both take the same employee query, which must return
' NumeroEmpregado1 and the other columns each method reads.
Imports LordaVex.FuncoesWeb
Imports LordaVex.Classes

Imports System.Web.UI.WebControls
Imports System.Data
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB



Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Builds one expected figure for the whole period, then for each employee subtracts holidays
    ''' and first- and last-week days off, upserts the current month row and deletes any later month
    ''' rows.
    ''' </summary>
    Protected Sub calcularTurnosTeoricos(ByVal strSqlPessoal As String, ByVal intUnidadeTempo As Integer)
        Dim diasSemana(10) As Integer
        Dim intDiaSemana As Integer
        Dim dtpessoal As DataTable = New DataTable
        Dim dtDataInicio, dtDataFim As DateTime
        Dim intDiasUteisFeriado As Integer
        Dim resSemanas(10, 10)
        Dim i As Integer
        ' Prefixing "" before Val turns a null or missing category value into 0.
        Dim HorasTurnosMes_Cat As Double = Val("" & FastExecScalar("Select HorasTurnosMes From Categorias Where Categoria='" & Replace(lblCategoria.Text, "'", "''") & "'"))
        Dim HorasTurnosSemana_Cat As Double = Val("" & FastExecScalar("Select HorasTurnosSemana From Categorias Where Categoria='" & Replace(lblCategoria.Text, "'", "''") & "'"))

        ' When the category has neither a monthly nor a weekly value, nothing is written for any
        ' employee.
        If HorasTurnosMes_Cat > 0 Or HorasTurnosSemana_Cat > 0 Then
            'Obter datas mes
            If lblDataInicio.Text <> "" Then
                ' If lblDataInicio is empty, both dates keep the DateTime default, and the year
                ' and month below come from that value.
                dtDataInicio = lblDataInicio.Text
                dtDataFim = lblDataFim.Text
            End If

            Dim horasPrevistas As Double
            Dim strCampo As String
            ' Unit 2 stores a shift count. Any other unit stores hours in HorasMes.
            If intUnidadeTempo = 2 Then
                strCampo = "HorasEmpregadoMesPrevisto.TurnosMes"
            Else
                strCampo = "HorasEmpregadoMesPrevisto.HorasMes"
            End If
            Dim intAno As Integer = Year(dtDataFim)
            Dim intMes As Integer = Month(dtDataFim)
            Dim strsqlAux As String


            ' Feriados mes
            intDiasUteisFeriado = LerFeriados(resSemanas, dtDataInicio, dtDataFim)
            ' A monthly category value is used as it is. Otherwise the figure is built from the
            ' week structure of the period.
            If HorasTurnosMes_Cat > 0 Then
                horasPrevistas = HorasTurnosMes_Cat
            Else
                Dim dtDia As DateTime = dtDataInicio
                Dim intDiasUteis As Integer = 0
                Dim i2 As Integer = 0
                Dim j As Integer = 0
                ' Splits the period into Monday-to-Saturday blocks that end on each Sunday.
                ' diasSemana(j) keeps the day count of each block, and i2 counts blocks with all
                ' six days.
                While dtDia <= dtDataFim
                    If j < 7 And Not Weekday(dtDia) = vbSunday Then
                        intDiasUteis += 1
                    Else
                        If Weekday(dtDia) = vbSunday Then
                            diasSemana(j) = intDiasUteis

                            j += 1
                            ' Only a six-day block counts as a full week, so a partial first week
                            ' never adds to i2.
                            If intDiasUteis = 6 Then
                                i2 = i2 + 1
                            End If
                            intDiasUteis = 0
                        End If
                    End If
                    dtDia = DateAdd(DateInterval.Day, 1, dtDia)
                End While

                ' A period that ends on a Sunday leaves intDiasUteis at 0. Otherwise the days
                ' after the last Sunday become the final block.
                If diasSemana(j) = 0 Then
                    diasSemana(j) = intDiasUteis
                End If



                ' Example: a 30-day month starting on a Wednesday, with weekly value 5, gives
                ' blocks 4,6,6,6,4. That yields 5*3=15, plus 4 for the first block and Min(4,5)
                ' for the last, so 23.
                horasPrevistas = HorasTurnosSemana_Cat * i2
                intDiaSemana = diasSemana(0)
                If diasSemana(0) < 6 Then
                    horasPrevistas = horasPrevistas + diasSemana(0)
                End If
                ' A last block of six days is not counted in i2, so it is added here, capped at
                ' the weekly value.
                If diasSemana(j) <= 6 Then
                    horasPrevistas += IIf(diasSemana(j) < HorasTurnosSemana_Cat, diasSemana(j), HorasTurnosSemana_Cat)
                End If
            End If

            dtpessoal = FastExecReader(strSqlPessoal)

            ' Each row must supply NumeroEmpregado1 and HorarioEmFeriado.
            For i = 0 To dtpessoal.Rows.Count - 1
                ' The previous month of January is December of the year before.
                strsqlAux = "Select HorasEmpregadoMesPrevisto.NumeroEmpregado From HorasEmpregadoMesPrevisto " & _
                            "Where HorasEmpregadoMesPrevisto.NumeroEmpregado=" & dtpessoal.Rows(i)("NumeroEmpregado1") & _
                            " And Ano=" & IIf(intMes = 1, intAno - 1, intAno) & _
                            " And Mes=" & IIf(intMes = 1, 12, intMes - 1)
                Dim FeriaisTrabUltSemanaMesAnterior As Integer
                Dim FeriaisTrabPrimSemanaMesAnterior As Integer
                Dim FeriaisTrabUltSemanaMes As Integer = 0
                ' A row counts as existing only when its NumeroEmpregado is above 0.
                If Val("" & FastExecScalar(strsqlAux)) > 0 Then
                    strsqlAux = "Select HorasEmpregadoMesPrevisto.FolgaUltimaSemana From HorasEmpregadoMesPrevisto " & _
                            "Where HorasEmpregadoMesPrevisto.NumeroEmpregado=" & dtpessoal.Rows(i)("NumeroEmpregado1") & _
                            " And Ano=" & IIf(intMes = 1, intAno - 1, intAno) & _
                            " And Mes=" & IIf(intMes = 1, 12, intMes - 1)
                    FeriaisTrabUltSemanaMesAnterior = Val("" & FastExecScalar(strsqlAux))
                    ' With a previous month row, the first week gets a day off (1) only when it
                    ' has working days and the previous month gave none in its last week.
                    If intDiaSemana > 0 And FeriaisTrabUltSemanaMesAnterior = 0 Then
                        FeriaisTrabPrimSemanaMesAnterior = 1
                    Else
                        FeriaisTrabPrimSemanaMesAnterior = 0
                    End If
                Else
                    ' Without a previous month row, the FolgaPrimeiraSemana already stored for
                    ' this month is reused, or 0 if there is none.
                    strsqlAux = "Select HorasEmpregadoMesPrevisto.FolgaPrimeiraSemana From HorasEmpregadoMesPrevisto " & _
                            "Where HorasEmpregadoMesPrevisto.NumeroEmpregado=" & dtpessoal.Rows(i)("NumeroEmpregado1") & _
                            " And Ano=" & intAno & _
                            " And Mes=" & intMes
                    FeriaisTrabPrimSemanaMesAnterior = Val("" & FastExecScalar(strsqlAux))

                End If
                ' The current month's own FolgaUltimaSemana is subtracted too. It stays 0 when
                ' this month has no row yet.
                strsqlAux = "Select HorasEmpregadoMesPrevisto.NumeroEmpregado From HorasEmpregadoMesPrevisto " & _
                            "Where HorasEmpregadoMesPrevisto.NumeroEmpregado=" & dtpessoal.Rows(i)("NumeroEmpregado1") & _
                            " And Ano=" & intAno & _
                            " And Mes=" & intMes
                If Val("" & FastExecScalar(strsqlAux)) > 0 Then
                    strsqlAux = "Select HorasEmpregadoMesPrevisto.FolgaUltimaSemana From HorasEmpregadoMesPrevisto " & _
                            "Where HorasEmpregadoMesPrevisto.NumeroEmpregado=" & dtpessoal.Rows(i)("NumeroEmpregado1") & _
                            " And Ano=" & intAno & _
                            " And Mes=" & intMes
                    FeriaisTrabUltSemanaMes = Val("" & FastExecScalar(strsqlAux))


                End If
                Dim FeriasTutno As Double
                ' Employees whose HorarioEmFeriado is 0 lose the holiday working days that
                ' LerFeriados returns for the period.
                If dtpessoal.Rows(i)("HorarioEmFeriado") = 0 Then
                    FeriasTutno = horasPrevistas - intDiasUteisFeriado
                Else
                    FeriasTutno = horasPrevistas
                End If

                ' Example: 23 expected, 1 holiday, first-week day off 1, last-week 0 gives a
                ' stored 21.
                If Val("" & FastExecScalar("Select NumeroEmpregado From HorasEmpregadoMesPrevisto Where NumeroEmpregado=" & dtpessoal.Rows(i)("NumeroEmpregado1") & " And HorasEmpregadoMesPrevisto.Ano=" & intAno & " And HorasEmpregadoMesPrevisto.Mes=" & intMes)) = 0 Then
                    ' The insert sets FolgaPrimeiraSemana but not FolgaUltimaSemana.
                    strsqlAux = "Insert Into HorasEmpregadoMesPrevisto(NumeroEmpregado, Ano, Mes, " & strCampo & ", " & _
                        "FolgaPrimeiraSemana, RegistadoPor, RegistadoEm)" & _
                        " Values(" & dtpessoal.Rows(i)("NumeroEmpregado1") & "," & intAno & "," & intMes & ", " & FeriasTutno - FeriaisTrabPrimSemanaMesAnterior - FeriaisTrabUltSemanaMes & ", " & FeriaisTrabPrimSemanaMesAnterior & ", " & login.NumeroEmpregado & ", '" & DataInglesaString(Now) & "')"
                Else
                    strsqlAux = "Update HorasEmpregadoMesPrevisto Set " & strCampo & "=" & (FeriasTutno - FeriaisTrabPrimSemanaMesAnterior - FeriaisTrabUltSemanaMes) & ", FolgaPrimeiraSemana=" & FeriaisTrabPrimSemanaMesAnterior & ", RegistadoPor=" & login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now) & "'" & _
                                " Where NumeroEmpregado=" & dtpessoal.Rows(i)("NumeroEmpregado1") & " And HorasEmpregadoMesPrevisto.Ano=" & intAno & " And HorasEmpregadoMesPrevisto.Mes=" & intMes
                End If

                ' The previous-month lookup above means a later month's stored value depended on
                ' this month's row.
                FastExecNonQuery(strsqlAux)
                ' Removes this employee's rows of the months after this one.
                FastExecNonQuery("Delete From HorasEmpregadoMesPrevisto  WHERE HorasEmpregadoMesPrevisto.NumeroEmpregado = " & dtpessoal.Rows(i)("NumeroEmpregado1") & " And (HorasEmpregadoMesPrevisto.Ano > " & intAno & " Or (HorasEmpregadoMesPrevisto.Ano = " & intAno & " And HorasEmpregadoMesPrevisto.Mes > " & intMes & "))")
            Next

        End If
    End Sub

    ''' <summary>
    ''' Clears the adjustment rows it generated before for the period. Then, per employee, it
    ''' inserts one HorasEmpregado row per unit of difference between Campo2 and Campo5.
    ''' </summary>
    Protected Sub CompararTurnosTeoricos_Realizados(ByVal strSqlPessoal As String, ByVal intUnidadeTempo As Integer)
        Dim dtpessoal As DataTable = New DataTable
        Dim strSqlRealizados As String = ""
        Dim minutosJustificaDia As Integer

        Dim dtHoraTurno As DateTime
        Dim dtDataInicio As DateTime
        Dim dtDataFim As DateTime
        Dim dtInicio As DateTime
        Dim existeTurno As Boolean
        Dim i As Integer
        Dim minutos As Integer
        Dim codigoDescontoBH As Integer

        Dim num As Integer
        Dim intTipoHora As Integer

        Dim vData As String

        ' Only the shift unit (2) is compared.
        If intUnidadeTempo <> 2 Then
            Exit Sub
        End If

        ' Any runtime error jumps to Erro and leaves the method silently, so rows deleted before
        ' the error stay deleted.
        On Error GoTo Erro
        Dim SqlStr As String
        If InStr(LerWebConfig("ConnStr"), "sqloledb") = 0 Then
            vData = "#"
        Else
            vData = "'"
        End If
        If lblDataInicio.Text <> "" Then
            dtDataInicio = lblDataInicio.Text
            dtDataFim = lblDataFim.Text
        End If
        ' Generated rows are anchored on the period end. A Sunday end moves back to the Saturday.
        dtInicio = dtDataFim
        If Weekday(dtInicio) = vbSunday Then
            dtInicio = DateAdd(DateInterval.Day, -1, dtInicio)
        End If
        ' The scalar returns the first non-null CodigoBancoHoras. It is used as CodigoExtra for
        ' deficit rows and as the filter for deleting them.
        minutosJustificaDia = Val("" & FastExecScalar("Select EspecialidadesEscaloes.CodigoBancoHoras From EspecialidadesEscaloes Where Not EspecialidadesEscaloes.CodigoBancoHoras Is Null"))

        dtpessoal = FastExecReader(strSqlPessoal)
        For i = 0 To dtpessoal.Rows.Count - 1
            ' Builds a comma list such as "12, 15, 40" for the IN clauses.
            strSqlRealizados = strSqlRealizados & IIf(strSqlRealizados = "", "", ", ") & dtpessoal.Rows(i)("NumeroEmpregado1")
        Next

        If strSqlRealizados <> "" Then
            ' Validado=2 with a null CodigoFalta is what the excess rows below are inserted with.
            ' The upper bound of dtInicio plus 23 hours covers the second offsets they use.
            SqlStr = "Delete From HorasEmpregado" & _
                 " Where HorasEmpregado.TipoHora=1 And HorasEmpregado.Validado=2 And HorasEmpregado.CodigoFalta Is Null" & _
                  " And HorasEmpregado.NumeroEmpregado In (" & strSqlRealizados & ") And DataInicio>='" & DataInglesaString(dtDataInicio) & _
                  "' And DataInicio<='" & DataInglesaString(DateAdd(DateInterval.Hour, 23, dtInicio)) & "'"
            FastExecNonQuery(SqlStr)

            ' Deficit rows are identified by the banco-horas code, so an empty list or a 0 code
            ' deletes nothing of them.
            SqlStr = "Delete From HorasEmpregado" & _
                 " Where HorasEmpregado.TipoHora=2 And (HorasEmpregado.Validado Is Null or HorasEmpregado.Validado=2) And HorasEmpregado.CodigoExtra=" & minutosJustificaDia & _
                  " And HorasEmpregado.NumeroEmpregado In (" & strSqlRealizados & ") And DataInicio>='" & DataInglesaString(dtDataInicio) & _
                  "' And DataInicio<='" & DataInglesaString(DateAdd(DateInterval.Hour, 23, dtInicio)) & "'"
            FastExecNonQuery(SqlStr)
        End If
        If dtpessoal.Rows.Count > 0 Then
            ' Campo1 of the first row alone decides whether any employee gets rows.
            existeTurno = Not IsDBNull(dtpessoal.Rows(0)("Campo1"))
        End If
        ' Nothing is generated for a period whose anchor day is still in the future.
        If existeTurno And dtInicio <= Now Then
            codigoDescontoBH = Val("" & FastExecScalar("Select OpcoesCamposCategoria.InserirDescontoBH From OpcoesCamposCategoria Where OpcoesCamposCategoria.Campo='BancoHorasAcumulado' And OpcoesCamposCategoria.Categoria='" & Replace(lblCategoria.Text, "'", "''") & "'"))
            For i = 0 To dtpessoal.Rows.Count - 1
                If Not IsDBNull(dtpessoal.Rows(i)("Campo2")) And Not IsDBNull(dtpessoal.Rows(i)("Campo5")) Then
                    If Not IsDBNull(dtpessoal.Rows(i)("MinutosTurno")) Then
                        ' MinutosTurno is turned into a time. For example, 450 becomes "7:30",
                        ' which is stored below as "07:30" in the Horas column.
                        dtHoraTurno = dtpessoal.Rows(i)("MinutosTurno") \ 60 & ":" & dtpessoal.Rows(i)("MinutosTurno") Mod 60
                        vData = Format(dtHoraTurno, "HH:mm")
                        ' For SQL Server OLE DB the time is prefixed with the base date 1899-12-30
                        ' so it parses as a datetime.
                        If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                            vData = "1899-12-30 " & vData
                        End If
                        ' Campo2 above Campo5 produces TipoHora 1 rows. Campo2 below Campo5
                        ' produces TipoHora 2 rows. Equal values produce none.
                        If dtpessoal.Rows(i)("Campo2") > dtpessoal.Rows(i)("Campo5") Then 'Deve haver algo a mais
                            ' Any nonzero InserirDescontoBH enables insertion.
                            If codigoDescontoBH Then  'inserir desconto
                                intTipoHora = 1
                                minutos = CInt(dtpessoal.Rows(i)("Campo2") - dtpessoal.Rows(i)("Campo5"))
                                ' Each unit gets its own DataInicio, dtInicio plus num+1 seconds,
                                ' so the existence check skips only units already present.
                                ' Example: a difference of 2 gives rows at +1s and +2s.
                                For num = 0 To minutos - 1
                                    SqlStr = "Select HorasEmpregado.NumeroEmpregado From HorasEmpregado" & _
                                             " Where HorasEmpregado.TipoHora=" & intTipoHora & " And " & _
                                             "NumeroEmpregado=" & dtpessoal.Rows(i)("NumeroEmpregado1") & _
                                             " And DataInicio='" & DataInglesaString(DateAdd(DateInterval.Second, num + 1, dtInicio)) & "'"
                                    If Val("" & FastExecScalar(SqlStr)) = 0 Then
                                        SqlStr = "Insert Into HorasEmpregado(TipoHora, NumeroEmpregado, Data, DataInicio, DataFim, Horas, Validado)" & _
                                            " Values(" & intTipoHora & ", " & dtpessoal.Rows(i)("NumeroEmpregado1") & _
                                            ", '" & Mid(DataInglesaString(dtInicio), 1, 10) & "'" & _
                                                ", '" & DataInglesaString(DateAdd(DateInterval.Second, num + 1, dtInicio)) & "'" & _
                                                ", '" & DataInglesaString(dtInicio) & "'" & _
                                            ", '" & vData & "', 2)"
                                        FastExecNonQuery(SqlStr)
                                    End If
                                Next num

                            End If
                        ElseIf dtpessoal.Rows(i)("Campo2") < dtpessoal.Rows(i)("Campo5") Then 'Deve haver algo a menos
                            If codigoDescontoBH Then  'inserir desconto
                                intTipoHora = 2
                                minutos = CInt(dtpessoal.Rows(i)("Campo5") - dtpessoal.Rows(i)("Campo2"))
                                ' Deficit rows start at offset 0 seconds, not 1.
                                For num = 0 To minutos - 1
                                    SqlStr = "Select HorasEmpregado.NumeroEmpregado From HorasEmpregado" & _
                                             " Where HorasEmpregado.TipoHora=" & intTipoHora & " And " & _
                                             "NumeroEmpregado=" & dtpessoal.Rows(i)("NumeroEmpregado1") & _
                                             " And DataInicio='" & DataInglesaString(DateAdd(DateInterval.Second, num, dtInicio)) & "'"

                                    ' No deficit row is inserted when no banco-horas code was
                                    ' found.
                                    If Val("" & FastExecScalar(SqlStr)) = 0 And minutosJustificaDia > 0 Then
                                        SqlStr = "Insert Into HorasEmpregado(TipoHora, NumeroEmpregado, Data, DataInicio, DataFim, Horas, CodigoExtra, Validado)" & _
                                            " Values(" & intTipoHora & ", " & dtpessoal.Rows(i)("NumeroEmpregado1") & _
                                            ", '" & Mid(DataInglesaString(dtInicio), 1, 10) & "'" & _
                                                ", '" & DataInglesaString(DateAdd(DateInterval.Second, num, dtInicio)) & "'" & _
                                                ", '" & DataInglesaString(dtInicio) & "'" & _
                                            ", '" & vData & "'" & _
                                            ", " & minutosJustificaDia & ", 2)"
                                        FastExecNonQuery(SqlStr)
                                    End If
                                Next num

                            End If
                        End If
                    End If
                End If

            Next
        End If
        Exit Sub
Erro:
    End Sub

    ''' <summary>
    ''' Counts days from dtDataInicio up to, but not including, the next Sunday. Example: a
    ''' Wednesday gives 4 and a Sunday gives 0.
    ''' </summary>
    Public Function diasUteisPrimeiraSemana(ByVal dtDataInicio As DateTime) As Integer
        Dim dtAux As DateTime = dtDataInicio
        Dim intDiasUteis As Integer = 0

        While Not Weekday(dtAux) = vbSunday
            intDiasUteis += 1
            dtAux = DateAdd(DateInterval.Day, 1, dtAux)
        End While
        Return intDiasUteis
    End Function

    ''' <summary>
    ''' Counts days backwards from dtDataFim down to, but not including, the previous Sunday.
    ''' Example: a Tuesday gives 2 and a Sunday gives 0.
    ''' </summary>
    Public Function diasUteisUltimaSemana(ByVal dtDataFim As DateTime) As Integer
        Dim dtAux As DateTime = dtDataFim
        Dim intDiasUteis As Integer = 0

        While Not Weekday(dtAux) = vbSunday
            intDiasUteis += 1
            dtAux = DateAdd(DateInterval.Day, -1, dtAux)
        End While
        Return intDiasUteis
    End Function

End Class
