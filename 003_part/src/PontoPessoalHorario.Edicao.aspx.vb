Imports LordaVex.ClassesBase
Imports LordaVex.ClassesWeb
Imports LordaVex.FuncoesWeb
Imports LordaVex
Imports LordaVex.DAL.OLEDB
Imports System.Data.SqlClient
Imports System.Data.OleDb.OleDbConnection
Imports System.Data.OleDb
Imports System.Web.Security

Partial Public Class PontoPessoalHorario
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Set by CarregaEdicao2. It is true when Editar is true or cboNumeroEmpregado2 has text. As a
    ''' page field it starts over on each request.
    ''' </summary>
    Dim EdicaoNova As Boolean

    ''' <summary>
    ''' The new page index must be set before the reload so the grid binds the requested page.
    ''' </summary>
    Protected Sub grdDados_PageIndexChanging(ByVal sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDados.PageIndexChanging
        grdDados.PageIndex = e.NewPageIndex
        CarregaGrelha(0, Nothing, False, False)
    End Sub

    ''' <summary>
    ''' Nothing is exported when the export SQL is Nothing or empty, because VB compares an empty
    ''' string equal to Nothing. "/" is removed from the title so it can serve as a file name: "A/B"
    ''' becomes "A/B" → "AB.csv".
    ''' </summary>
    Protected Sub btnOpenOffice_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOpenOffice.Click
        Dim strSql As String = Relatorios.LerSQLExportacao()

        If strSql <> Nothing Then
            Dim strSqlHeader As String = Relatorios.LerSQLExportacaoHeader()
            Exportacao.ExportarParaCsv(strSql, strSqlHeader, Relatorios.LerTitulo.Replace("/", "") + ".csv")
        End If
    End Sub

    ''' <summary>
    ''' The Excel export uses a fixed file name and the windows-1252 encoding.
    ''' </summary>
    Protected Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim strSql As String = Relatorios.LerSQLExportacao()

        If strSql <> Nothing Then
            Exportacao.ExportarParaExcel(strSql, "", "TrabalhoPrevistoVersusEfectuado", "windows-1252", ".xls")
        End If
    End Sub

    Protected Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim strSql As String = Relatorios.LerSQLExportacao()

        If strSql <> Nothing Then
            Exportacao.ExportarParaWord(strSql, "", "TrabalhoPrevistoVersusEfectuado")
        End If
    End Sub

    ''' <summary>
    ''' The employee lists are cleared only when permissoes.Pessoal is false. When it is true, the
    ''' lists stay on the user's own number, set in CarregaCombosPessoal. lblAccao is cleared in
    ''' both cases.
    ''' </summary>
    Private Sub LimpaEdit()
        Try

            If permissoes.Pessoal = False Then

                cboNumeroEmpregado.SelectedValue = ""
                cboNome.SelectedValue = ""
            End If

            lblAccao.Text = ""
        Catch ex As Exception
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds the current filter SQL and takes an end date from it. It logs event 33/15 for the
    ''' selected employee from the date in txtDataVigor to that end date, then closes the edit panel
    ''' and reloads the grid.
    ''' </summary>
    Protected Sub lnkSair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSair.Click

        Dim dtbDados As New DataTable
        Dim strSql As String
        Dim curDatah As String
        ' Rows 1 to 6 are used and row 0 stays empty. Column 0 holds the typed value and column 1
        ' the date for each filter slot.
        Dim strValor(6, 1) As String
        Dim strCharSeparador As String = "#"

        Try

            strSqlFiltro = ""


            If txtFiltro.Text <> "" Then
                strValor(1, 0) = txtFiltroValor1.Text : strValor(1, 1) = txtFiltroData1.Text
                strValor(2, 0) = txtFiltroValor2.Text : strValor(2, 1) = txtFiltroData2.Text
                strValor(3, 0) = txtFiltroValor3.Text : strValor(3, 1) = txtFiltroData3.Text
                strValor(4, 0) = txtFiltroValor4.Text : strValor(4, 1) = txtFiltroData4.Text
                strValor(5, 0) = txtFiltroValor5.Text : strValor(5, 1) = txtFiltroData5.Text
                strValor(6, 0) = txtFiltroValor6.Text : strValor(6, 1) = txtFiltroData6.Text
                strSqlFiltro = funcoesWeb.CriaFiltro2(txtFiltro.Text, strValor, Nothing, strSql)

                If strSqlFiltro <> "" Then
                    ' InStr returns 0 when the text is absent, and 0 compares equal to Nothing.
                    ' The # date delimiters are turned into quotes only for the sqloledb provider.
                    If InStr(LerWebConfig("ConnStr"), "sqloledb") <> Nothing Then
                        strSqlFiltro = funcoesWeb.StrTran(strSqlFiltro, "#", "'", 0, 0)
                        strCharSeparador = "'"
                    End If
                End If

            End If

            ' The end date is the text between "<= (" plus the separator and the closing
            ' separator. For "A <= (#ab#)", InStr gives 3, so Mid from 7 yields "#ab#)". "#)" is
            ' at 4, so Mid(…, 2, 2) returns "ab". Without that pattern, Now is used.
            If InStr(strSqlFiltro, "<= (" & strCharSeparador) <> Nothing Then
                strFiltroData = Mid(strSqlFiltro, InStr(strSqlFiltro, "<= (" & strCharSeparador) + 4)
                dtDataFimFiltro = Mid(strFiltroData, 2, InStr(strFiltroData, strCharSeparador & ")") - 2)
            Else
                dtDataFimFiltro = Now
            End If

            curDatah = FormataStrData(Left(txtDataVigor.Text, 10), "#")


            ' Val of an empty value is 0, so no event is written when no employee is chosen.
            If Val(cboNumeroEmpregado.SelectedValue) > 0 Then
                InserirNovoEvento(33, 15, login.NumeroEmpregado, Now, Nothing, Nothing, cboNumeroEmpregado.SelectedValue, cboNumeroEmpregado.SelectedValue, CDate(curDatah), dtDataFimFiltro, Nothing, Nothing, True, strSql)
            End If

            pnlEdit.Visible = False
            CarregaGrelha(0, Nothing, False, False)

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Fills the second edit panel for the selected grid row: employee, month, the schedule and
    ''' absence lists, and one checkbox per day. Weekends and holidays get colour code 255 and other
    ''' days 0.
    ''' </summary>
    Private Sub CarregaEdicao2(ByVal Editar As Boolean)
        Dim dataini As Date
        Dim datafim As Date
        Dim intDia As Integer

        Dim lngCodigo As Long = 255

        EdicaoNova = (cboNumeroEmpregado2.Text <> "") Or Editar


        If EdicaoNova Then
            ' With no selected row, the panel is hidden and nothing else is loaded.
            If grdDados.SelectedIndex > -1 Then

                CarregaCombosPessoal(lblIndex.Text, Val(cboNumeroEmpregado.SelectedValue))
                CarregaComboHorario()
                CarregaComboFalta(Val(cboFalta2.SelectedValue))

                ' Both lists take the employee number from cell 1, after GridView's "&nbsp;" for
                ' an empty cell is removed.
                cboNumeroEmpregado2.SelectedValue = grdDados.SelectedRow.Cells(1).Text.Replace("&nbsp;", "") & ""
                cboNome2.SelectedValue = grdDados.SelectedRow.Cells(1).Text.Replace("&nbsp;", "") & ""

                ' Cells 4 and 5 joined with "-01" give the first day of that row's month. The
                ' string is converted to Date implicitly.
                dataini = grdDados.SelectedRow.Cells(4).Text & "-" & grdDados.SelectedRow.Cells(5).Text & "-01"

                txtDataVigor.Text = Format(dataini, "dd-MM-yyyy")

                cboNumeroEmpregado2.Enabled = False
                btnIndex2.Visible = False
                cboNome2.Enabled = False


                TxtMes.Text = Format(dataini, "MMM")
                TxtMes.Enabled = False

                ChkHorarios.Visible = False
                ChkAusencias.Visible = False
                btnGravarOpoes2.Visible = False

                ' The four assignments below set every control to visible, so the checkbox states
                ' read here have no lasting effect.
                RotuloHorario2.Visible = ChkHorarios.Checked
                cboHorario2.Visible = ChkHorarios.Checked
                RotuloFalta2.Visible = ChkAusencias.Checked
                cboFalta2.Visible = ChkAusencias.Checked

                RotuloHorario2.Visible = True
                cboHorario2.Visible = True
                RotuloFalta2.Visible = True
                cboFalta2.Visible = True

                ' lblAccao keeps "employee;date" for the record being edited.
                lblAccao.Text = cboNumeroEmpregado2.SelectedValue & ";" & txtDataVigor.Text

                dataini = FormataStrData(Left(txtDataVigor.Text, 10), "#")

                datafim = FuncoesWeb.UltimoDiaMes(dataini)

                ' Holidays are read only while intTotFeriados is 0. LerFeriados fills Feriados and
                ' returns the count used by DiaFeriado.
                If intTotFeriados = 0 Then
                    intTotFeriados = LerFeriados(Feriados, dataini, datafim)
                End If

                Dim curDia As Date = dataini
                Dim Feriado As Boolean

                Do While curDia <= datafim

                    Feriado = DiaFeriado(curDia, "*", Feriados, intTotFeriados)

                    ' With the default first day of week (Sunday), Weekday 1 is Sunday and 7 is
                    ' Saturday.
                    If Feriado Or DatePart(DateInterval.Weekday, curDia) = 1 Or DatePart(DateInterval.Weekday, curDia) = 7 Then
                        lngCodigo = 255
                    Else
                        lngCodigo = 0
                    End If

                    ChkDiaCor(DatePart(DateInterval.Day, curDia), lngCodigo)

                    curDia = DateAdd(DateInterval.Day, 1, curDia)
                Loop

                ' All three late-month boxes are shown first, so a box hidden for a shorter month
                ' does not stay hidden.
                ChkDia29.Visible = True : ChkDia30.Visible = True : ChkDia31.Visible = True
                ' For a 30-day month the loop runs only for 31 and hides ChkDia31. For a 28-day
                ' month it hides 29, 30 and 31.
                For intDia = DatePart(DateInterval.Day, datafim) + 1 To 31
                    If intDia = 29 Then
                        ChkDia29.Visible = False
                    ElseIf intDia = 30 Then
                        ChkDia30.Visible = False
                    ElseIf intDia = 31 Then
                        ChkDia31.Visible = False
                    End If
                Next

                pnlEdit2.Visible = True
            Else
                pnlEdit2.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Insert mode opens the fields with today's date. Edit mode loads the employee from the
    ''' selected row, locks the fields and records "employee;date" in lblAccao.
    ''' </summary>
    Private Sub CarregaEdit(ByVal blnInserir As Boolean)

        Try

            If blnInserir Then
                txtDataVigor.Text = Format(Now, "dd-MM-yyyy")

                cboNumeroEmpregado.Enabled = True
                btnIndex.Visible = True
                cboNome.Enabled = True
                txtDataVigor.Enabled = True

            Else

                cboNumeroEmpregado.SelectedValue = grdDados.SelectedRow.Cells(1).Text.Replace("&nbsp;", "") & ""
                cboNome.SelectedValue = grdDados.SelectedRow.Cells(1).Text.Replace("&nbsp;", "") & ""

                cboNumeroEmpregado.Enabled = False
                btnIndex.Visible = False
                cboNome.Enabled = False
                txtDataVigor.Enabled = False

                lblAccao.Text = cboNumeroEmpregado.SelectedValue & ";" & txtDataVigor.Text
            End If

        Catch ex As Exception
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Each list gets a blank first entry from a TOP 1 row of Pessoal joined by UNION. That entry
    ''' appears only when Pessoal has at least one row. The SQL Server form uses Null and + for
    ''' concatenation, and the other form uses '' and &amp;.
    ''' </summary>
    Private Sub CarregaCombosPessoal(ByVal txtIndex As String, ByVal lngNumeroEmpregado As Long)
        Dim strCriterio As String
        Dim strSql As String

        ' permissoes.Pessoal limits the lists to the logged-in user's own number and preselects it
        ' below.
        If permissoes.Pessoal Then
            strCriterio = "NumeroEmpregado=" & login.NumeroEmpregado
        Else
            strCriterio = "NumeroEmpregado>0"
        End If

        If InStr(LerWebConfig("ConnStr"), "sqloledb") <> Nothing Then
            strSql = " Select NumeroEmpregado, Nome, DescNome From (SELECT TOP 1 Null AS NumeroEmpregado, '' AS Nome, '' AS DescNome FROM Pessoal " & _
                        "UNION " & _
                        "SELECT NumeroEmpregado, Nome, str(NumeroEmpregado) + ' - ' + Nome As DescNome FROM Pessoal Where " & strCriterio & ") As P"
        Else
            strSql = " Select NumeroEmpregado, Nome, DescNome From (SELECT TOP 1 '' AS NumeroEmpregado, '' AS Nome, '' AS DescNome FROM Pessoal " & _
                        "UNION " & _
                        "SELECT NumeroEmpregado, Nome, str(NumeroEmpregado) & ' - ' & Nome As DescNome FROM Pessoal Where " & strCriterio & ") As P"
        End If

        cboNumeroEmpregado.DataValueField = "Numeroempregado"
        cboNumeroEmpregado.DataTextField = "DescNome"
        cboNome.DataValueField = "Numeroempregado"
        cboNome.DataTextField = "DescNome"

        cboNumeroEmpregado.DataSource = LigacaoFastOLEDB.FastExecReader(strSql)
        cboNumeroEmpregado.DataBind()

        ' The blank entry has Nome '', so it sorts first under Order By Nome.
        cboNome.DataSource = LigacaoFastOLEDB.FastExecReader(strSql & " Order By Nome")
        cboNome.DataBind()

        If permissoes.Pessoal Then
            cboNumeroEmpregado.SelectedValue = login.NumeroEmpregado
            cboNome.SelectedValue = login.NumeroEmpregado
        End If

        cboNumeroEmpregado2.DataValueField = "Numeroempregado"
        cboNumeroEmpregado2.DataTextField = "DescNome"
        cboNome2.DataValueField = "Numeroempregado"
        cboNome2.DataTextField = "DescNome"

        ' txtIndex is used directly as the column name that orders the second pair of lists.
        cboNumeroEmpregado2.DataSource = LigacaoFastOLEDB.FastExecReader(strSql & " Order By " & txtIndex)
        cboNumeroEmpregado2.DataBind()

        cboNome2.DataSource = LigacaoFastOLEDB.FastExecReader(strSql & " Order By " & txtIndex)
        cboNome2.DataBind()


        If permissoes.Pessoal Then
            cboNumeroEmpregado2.SelectedValue = login.NumeroEmpregado
            cboNome2.SelectedValue = login.NumeroEmpregado
        End If
    End Sub

    ''' <summary>
    ''' Schedules with Horario &gt;= 1 follow a blank entry. Each label starts with a space, so the
    ''' blank '' label sorts first under Order By DescHorario.
    ''' </summary>
    Private Sub CarregaComboHorario()
        Dim strSql As String

        If InStr(LerWebConfig("ConnStr"), "sqloledb") <> Nothing Then
            strSql = "SELECT TOP 1 Null AS CodigoHorario, '' AS DescHorario FROM Horarios UNION SELECT Horario As CodigoHorario, (' ' + Abreviatura + ' - ' + Descricao) As DescHorario FROM Horarios Where Horarios.Horario>=1"
        Else
            strSql = "SELECT TOP 1 '' AS CodigoHorario, '' AS DescHorario FROM Horarios UNION SELECT Horario As CodigoHorario, (' ' + Abreviatura + ' - ' + Descricao) As DescHorario FROM Horarios Where Horarios.Horario>=1"
        End If

        strSql &= " Order By DescHorario"

        cboHorario.DataValueField = "CodigoHorario"
        cboHorario.DataTextField = "DescHorario"

        cboHorario.DataSource = LigacaoFastOLEDB.FastExecReader(strSql)
        cboHorario.DataBind()

        cboHorario2.DataValueField = "CodigoHorario"
        cboHorario2.DataTextField = "DescHorario"
        cboHorario2.DataSource = LigacaoFastOLEDB.FastExecReader(strSql)
        cboHorario2.DataBind()

    End Sub

    ''' <summary>
    ''' Lists only absences with Prevista &lt;&gt; 0, labelled as abbreviation, code, a non-breaking
    ''' space (ChrW 160) and description. The blank entry comes from a TOP 1 row of Horarios.
    ''' </summary>
    Private Sub CarregaComboFalta(ByVal intCodigo As Integer)
        Dim strSql As String

        If InStr(LerWebConfig("ConnStr"), "sqloledb") <> Nothing Then
            strSql = "SELECT TOP 1 Null AS CodigoFalta, '' AS DescFalta FROM Horarios UNION SELECT CodigoFalta, (Abreviatura + ' - ' + str(CodigoFalta) + '" & ChrW(160) & "' + Descricao) As DescFalta  FROM Faltas Where Faltas.Prevista <> 0"
        Else
            strSql = "SELECT TOP 1 '' AS CodigoFalta, '' AS DescFalta FROM Horarios UNION SELECT CodigoFalta, (Abreviatura + ' - ' + str(CodigoFalta) + '" & ChrW(160) & "' + Descricao) As DescFalta  FROM Faltas Where Faltas.Prevista <> 0"
        End If

        strSql &= " Order By DescFalta"

        cboFalta.DataValueField = "CodigoFalta"
        cboFalta.DataTextField = "DescFalta"

        cboFalta.DataSource = LigacaoFastOLEDB.FastExecReader(strSql)
        cboFalta.DataBind()

        cboFalta2.DataValueField = "CodigoFalta"
        cboFalta2.DataTextField = "DescFalta"
        cboFalta2.DataSource = LigacaoFastOLEDB.FastExecReader(strSql)
        cboFalta2.DataBind()


        ' cboFalta2 is preselected only for a positive code. The value 0 leaves the default
        ' selection.
        If intCodigo > 0 Then
            cboFalta2.SelectedValue = intCodigo
        End If
    End Sub

    ''' <summary>
    ''' Replaces the schedule for the employee on the txtDataVigor date. It deletes that day's
    ''' TipoHora=1 rows with Validado=2, inserts the new schedule and logs event 33. Errors are only
    ''' logged through RegistaErro.
    ''' </summary>
    Protected Sub cboHorario_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHorario.TextChanged
        Dim datahora As Date
        Dim horario As Integer
        Dim curDatahchr As String
        Dim strSql As String
        Dim strSqlGrava As String
        Dim strValor(6) As String

        Try

            datahora = FormataStrData(Left(txtDataVigor.Text, 10), "#")
            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> Nothing Then
                curDatahchr = "'"
            Else
                curDatahchr = "#"
            End If

            ' The date literal is delimited with ' for sqloledb and with # otherwise, matching
            ' curDatahchr above.
            strSql = "Delete From HorasEmpregado Where TipoHora=1 And Validado=2 And NumeroEmpregado = " & CLng(Val(cboNumeroEmpregado.SelectedValue)) & " And Data = " & FormataStrData(Format(datahora, "dd-MM-yyyy"), curDatahchr)

            FastExecNonQuery(strSql)

            horario = Val(cboHorario.SelectedValue)

            InserirHorarioEmpregado(cboNumeroEmpregado.SelectedValue, datahora, horario, 0, False)

            Dim Codigo As Integer

            ' The event code is 13 when the session application is "Obras" and 12 otherwise.
            If Session("Aplicacao") = "Obras" Then
                Codigo = 13
            Else
                Codigo = 12
            End If

            InserirNovoEvento(33, Codigo, login.NumeroEmpregado, Now, Nothing, Nothing, cboNumeroEmpregado.SelectedValue, cboNumeroEmpregado.SelectedValue, Nothing, datahora, Nothing, Nothing, True, strSqlGrava)

            ' The absence list is cleared because the day now holds a schedule.
            cboFalta.Text = ""
            CarregaGrelha(0, datahora, False, False)


        Catch ex As Exception
            RegistaErro(0, "cboHorario_TextChanged ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the day's provisional rows (Validado=2 or no CodigoFalta), matched on DataInicio.
    ''' Choosing the blank absence (value 0) only clears and adds nothing.
    ''' </summary>
    Protected Sub cboFalta_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFalta.TextChanged
        Dim strSql As String
        Dim curDatahchr As String
        Dim curDatah As String
        Dim curFalta As Integer
        Dim strHora As String
        Dim strValor(6) As String

        Try

            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> Nothing Then
                curDatahchr = "'"
            Else
                curDatahchr = "#"
            End If

            Dim dtDataVigor As Date = FormataStrData(Left(txtDataVigor.Text, 10), "#")
            curDatah = FormataStrData(Format(dtDataVigor, "dd-MM-yyyy"), curDatahchr)
            curFalta = Val(cboFalta.SelectedValue)

            Dim lngNumeroEmpregado As Long = CLng(Val(cboNumeroEmpregado.SelectedValue))

            strSql = "Delete From HorasEmpregado Where TipoHora=1 And (Validado=2 Or CodigoFalta Is Null) And NumeroEmpregado = " & lngNumeroEmpregado & " And DataInicio = " & curDatah

            FastExecNonQuery(strSql)

            If curFalta > 0 Then

                ' The absence is stored with a fixed 8:00 in Horas. For SQL Server, the 1899-12-30
                ' date part is added so the time is a full datetime literal.
                strHora = "8:00:00 AM"
                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> Nothing Then
                    strHora = "1899-12-30 " & strHora
                End If

                ' For employee 5 and absence 3 on Access, this gives "VALUES (5, 1, #d#, #d#, #d#,
                ' #8:00:00 AM#, 3, …, 2)", with d being the formatted day.
                strSql = "INSERT INTO HorasEmpregado (NumeroEmpregado, TipoHora, Data, DataInicio, DataFim, Horas, CodigoFalta, RegistadoPor, RegistadoEm, Validado) " & _
                          " VALUES (" & _
                          lngNumeroEmpregado & ", 1, " & curDatah & ", " & curDatah & ", " & curDatah & ", " & _
                          curDatahchr & strHora & curDatahchr & ", " & curFalta & ", " & login.NumeroEmpregado & _
                          ", '" & DataInglesaString(Now) & "', 2)"

                FastExecNonQuery(strSql)

                ' The schedule list is cleared because the day now holds an absence.
                cboHorario.Text = ""

            End If

            CarregaGrelha(0, FormataStrData(Left(txtDataVigor.Text, 10), "#"), False, False)
        Catch ex As Exception
            RegistaErro(0, "cboFalta_TextChanged ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both lists are bound with the same value field and SQL, so any number chosen in one also
    ''' exists in the other.
    ''' </summary>
    Protected Sub cboNumeroEmpregado_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNumeroEmpregado.SelectedIndexChanged
        cboNome.SelectedValue = cboNumeroEmpregado.SelectedValue
    End Sub

    Protected Sub cboNome_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboNome.SelectedIndexChanged
        cboNumeroEmpregado.SelectedValue = cboNome.SelectedValue
    End Sub

    ''' <summary>
    ''' On the header, the day-column count is the cell count minus 7, and the first day shown is
    ''' read from cell 7. A header with 38 cells gives 31 days.
    ''' </summary>
    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound

        Dim data As Date
        Dim intDia As Integer

        Try

            If e.Row.RowType = DataControlRowType.Header Then

                NumeroDiasMes = e.Row.Cells.Count - 7
                PrimeiroDiaMes = Val(e.Row.Cells(7).Text)

            End If

            If e.Row.RowType = DataControlRowType.Pager Then
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then

                ' Rows whose cell 6 reads "Ponto" have every cell from index 8 onward drawn in
                ' blue.
                If e.Row.Cells(6).Text = "Ponto" Then
                    For intDia = 8 To e.Row.Cells.Count - 1
                        e.Row.Cells(intDia).ForeColor = System.Drawing.Color.Blue
                    Next
                End If

                ' Cell 5 holds the month number. It is replaced by the abbreviated month name
                ' after the date is built from cells 4 and 5.
                data = e.Row.Cells(4).Text & "-" & e.Row.Cells(5).Text & "-01"
                e.Row.Cells(5).Text = Format(data, "MMM")
                ' A last cell of "00:00" or "0" is blanked so empty totals do not show.
                If e.Row.Cells(e.Row.Cells.Count - 1).Text.Replace("&nbsp;", "") = "00:00" Or RTrim(e.Row.Cells(e.Row.Cells.Count - 1).Text.Replace("&nbsp;", "")) = "0" Then
                    e.Row.Cells(e.Row.Cells.Count - 1).Text = ""
                End If
            End If

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Lists the Web filters of this option that are shared (no employee) or belong to the user.
    ''' Nulls sort lowest, so DESC puts the user's own filters first. intFiltro is ByRef, so the
    ''' caller receives the filter finally chosen.
    ''' </summary>
    Private Sub CarregaCombosFiltros(ByRef intFiltro As Integer)

        Dim strSql As String

        Try

            strSql = "SELECT Filtro, Descricao FROM OpcoesFiltros " & _
                                 " WHERE Web <> 0 And Opcao=" & intEsta_Opcao & " And (NumeroEmpregado Is Null Or NumeroEmpregado=" & login.NumeroEmpregado & ")" & _
                                 " Order By OpcoesFiltros.NumeroEmpregado DESC, FiltroDefault, OpcoesFiltros.Filtro"

            txtFiltro.DataValueField = "Filtro"
            txtFiltro.DataTextField = "Descricao"

            txtFiltro.DataSource = LigacaoFastOLEDB.FastExecReader(strSql)
            txtFiltro.DataBind()

            If intFiltro = 0 Then
                ' With no filter requested, the first listed entry is taken, which is the value
                ' DropDownList.Text returns after binding.
                intFiltro = Val(txtFiltro.Text)
            End If

            intFiltro = FiltroFefault(intFiltro, intEsta_Opcao)

            txtFiltro.SelectedValue = intFiltro
            ' imputFiltro then builds the value fields for the chosen filter's "?" rows.
            imputFiltro(intFiltro, intEsta_Opcao)

        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' A new filter rebuilds the value fields with option 0 and reloads the grid from page 0.
    ''' </summary>
    Protected Sub txtFiltro_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltro.SelectedIndexChanged
        imputFiltro(txtFiltro.Text, 0)
        CarregaGrelha(0, Nothing, False, False)
    End Sub

    ''' <summary>
    ''' The four search buttons do the same reload with the last argument True. imputFiltro shows
    ''' only one of them, depending on how many value fields the filter has.
    ''' </summary>
    Protected Sub Pesquisar3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar3.Click
        CarregaGrelha(0, Nothing, False, True)
    End Sub


    Protected Sub Pesquisar4_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar4.Click
        CarregaGrelha(0, Nothing, False, True)
    End Sub

    Protected Sub Pesquisar5_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar5.Click
        CarregaGrelha(0, Nothing, False, True)
    End Sub

    ''' <summary>
    ''' Same reload as the other search buttons. This one is shown when the filter has the most
    ''' value fields.
    ''' </summary>
    Protected Sub Pesquisar6_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar6.Click
        CarregaGrelha(0, Nothing, False, True)
    End Sub
End Class
