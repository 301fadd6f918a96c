Imports LordaVex.Classes
Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex.DAL.Types


Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The grid's data is not kept between requests, so after the page index changes the grid is
    ''' reloaded from the database.
    ''' </summary>
    Protected Sub grdDadosFaltasExtrasPonto_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles grdDadosFaltasExtrasPonto.PageIndexChanging
        grdDadosFaltasExtrasPonto.PageIndex = e.NewPageIndex
        CarregaGrelhaFaltasExtrasPonto()
    End Sub
    ''' <summary>
    ''' Formats each absence/extra row by its TipoHora: "0" means no entry, "1" is an absence, and
    ''' other values are extras. It sets up the dropdowns, notes, PDF button and colour for each
    ''' row.
    ''' </summary>
    Protected Sub grdDadosFaltasExtrasPonto_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosFaltasExtrasPonto.RowDataBound
        Try
            Dim tipoImagem As Integer = 42
            Dim memoNotas As String

            Dim tipoOperacao As Integer

            ' An empty or non-numeric lblTipoRegisto makes CInt throw; the message then goes to
            ' lblMsg and the rest of the row formatting is skipped.
            tipoOperacao = CInt(lblTipoRegisto.Text)

            If e.Row.RowType <> DataControlRowType.Pager Then

            End If
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' The date is formatted as an abbreviated weekday followed by dd-MM-yyyy, using
                ' the current culture's day names.
                e.Row.Cells(1).Text = Format(CDate(e.Row.DataItem("Data")), "ddd dd-MM-yyyy")

                ' Rows with TipoHora "0" have no absence or extra, so every editing column is
                ' disabled and the notes and PDF buttons are hidden.
                If e.Row.Cells(IndexFaltasExtrasPontogrdTipoHora).Text = "0" Then
                    e.Row.Cells(7).Enabled = False
                    e.Row.Cells(8).Enabled = False
                    e.Row.Cells(9).Enabled = False
                    e.Row.Cells(10).Enabled = False
                    e.Row.Cells(11).Enabled = False
                    CType(e.Row.Cells(12).FindControl("btnNotas"), ImageButton).Visible = False
                    CType(e.Row.Cells(13).FindControl("btnPdf"), ImageButton).Visible = False
                Else
                    Dim validado As Boolean
                    Dim cor As Long
                    Dim nFaltas, nConfirma, nExtras, nJust As Integer
                    Dim idObjecto As Long
                    Dim i As Integer

                    ' Absence rows disable the extra columns (9 and 10). A missing absence code
                    ' counts as 0, which hides the notes and PDF buttons.
                    If e.Row.Cells(IndexFaltasExtrasPontogrdTipoHora).Text = "1" Then
                        e.Row.Cells(9).Enabled = False
                        e.Row.Cells(10).Enabled = False

                        nFaltas = IIf(e.Row.Cells(IndexFaltasExtrasPontogrdCodigoFalta).Text = "", 0, Val(e.Row.Cells(IndexFaltasExtrasPontogrdCodigoFalta).Text))
                        If nFaltas <> 0 Then
                            nConfirma = IIf(e.Row.Cells(IndexFaltasExtrasPontogrdConfirmacaoFalta).Text = "", 0, Val(e.Row.Cells(IndexFaltasExtrasPontogrdConfirmacaoFalta).Text))

                            If IsNumeric(e.Row.Cells(indexFaltasExtrasPontogrdIdObjecto).Text) Then
                                idObjecto = Val(e.Row.Cells(indexFaltasExtrasPontogrdIdObjecto).Text)
                            Else
                                idObjecto = 0
                            End If

                            ' A non-numeric object id is passed as 0. The start date is formatted
                            ' with "#", and 42 is the image type passed for the notes lookup.
                            memoNotas = NotaObjectosImagens_Memo(idObjecto, FormataStrData(e.Row.Cells(IndexFaltasExtrasPontogrdDataInicio).Text, "#"), tipoImagem)

                            ' The code must exist in the dropdown's items, or setting
                            ' SelectedValue throws and the message is shown in lblMsg.
                            CType(e.Row.Cells(7).FindControl("dropFaltas"), DropDownList).SelectedValue = nFaltas
                            CType(e.Row.Cells(8).FindControl("dropConfirmacao"), DropDownList).SelectedValue = nConfirma

                            ' The notes are HTML-encoded so that their text displays literally
                            ' inside the label.
                            CType(e.Row.Cells(12).FindControl("lblNotas"), Label).Text = HttpUtility.HtmlEncode(memoNotas)
                            e.Row.Cells(12).Visible = True
                            ' The PDF button stays visible only when the notes text ends with a
                            ' non-breaking space, ChrW(160).
                            If Right(memoNotas, 1) <> ChrW(160) Then
                                CType(e.Row.Cells(13).FindControl("btnPdf"), ImageButton).Visible = False
                            End If

                        Else
                            CType(e.Row.Cells(12).FindControl("btnNotas"), ImageButton).Visible = False
                            CType(e.Row.Cells(13).FindControl("btnPdf"), ImageButton).Visible = False
                        End If

                        ' A validated row is coloured lngCor32. An unvalidated absence uses
                        ' lngCor34, and an unvalidated extra below uses lngCor35. Only cells 1 to
                        ' 3 are coloured.
                        validado = IIf(e.Row.Cells(IndexFaltasExtrasPontogrdValidado).Text = "-1", True, False)
                        CType(e.Row.Cells(11).FindControl("chkValidadoFaltasExtras"), CheckBox).Checked = validado

                        If validado Then
                            cor = lngCor32
                        Else
                            cor = lngCor34
                        End If

                        For i = 1 To 3
                            Dim strAuxTexto As String

                            strAuxTexto = "<a style='text-decoration: none'>"
                            e.Row.Cells(i).Text = strAuxTexto & "<font color='" & ConverterCorStr(cor) & "'>" & e.Row.Cells(i).Text & "</font></a>"
                        Next


                    Else 'tipo operacao hora extra
                        ' Any TipoHora other than "0" and "1" is treated as an extra, so the
                        ' absence columns 7 and 8 are disabled.
                        e.Row.Cells(7).Enabled = False
                        e.Row.Cells(8).Enabled = False

                        nExtras = IIf(e.Row.Cells(IndexFaltasExtrasPontogrdCodigoExtra).Text = "", 0, Val(e.Row.Cells(IndexFaltasExtrasPontogrdCodigoExtra).Text))
                        If nExtras <> 0 Then
                            nJust = IIf(e.Row.Cells(IndexFaltasExtrasPontogrdCodigoJustificacao).Text = "", 0, Val(e.Row.Cells(IndexFaltasExtrasPontogrdCodigoJustificacao).Text))

                            If IsNumeric(e.Row.Cells(indexFaltasExtrasPontogrdIdObjecto).Text) Then
                                idObjecto = Val(e.Row.Cells(indexFaltasExtrasPontogrdIdObjecto).Text)
                            Else
                                idObjecto = 0
                            End If

                            memoNotas = NotaObjectosImagens_Memo(idObjecto, FormataStrData(e.Row.Cells(IndexFaltasExtrasPontogrdDataInicio).Text, "#"), tipoImagem)

                            CType(e.Row.Cells(9).FindControl("dropExtras"), DropDownList).SelectedValue = nExtras
                            CType(e.Row.Cells(10).FindControl("dropJustificacao"), DropDownList).SelectedValue = nJust

                            CType(e.Row.Cells(12).FindControl("lblNotas"), Label).Text = HttpUtility.HtmlEncode(memoNotas)
                            e.Row.Cells(12).Visible = True
                            If Right(memoNotas, 1) <> ChrW(160) Then
                                CType(e.Row.Cells(13).FindControl("btnPdf"), ImageButton).Visible = False
                            End If

                        Else
                            CType(e.Row.Cells(12).FindControl("btnNotas"), ImageButton).Visible = False
                            CType(e.Row.Cells(13).FindControl("btnPdf"), ImageButton).Visible = False
                        End If

                        validado = IIf(e.Row.Cells(IndexFaltasExtrasPontogrdValidado).Text = "-1", True, False)
                        CType(e.Row.Cells(11).FindControl("chkValidadoFaltasExtras"), CheckBox).Checked = validado

                        If validado Then
                            cor = lngCor32
                        Else
                            cor = lngCor35
                        End If

                        For i = 1 To 3
                            Dim strAuxTexto As String

                            strAuxTexto = "<a style='text-decoration: none'>"
                            e.Row.Cells(i).Text = strAuxTexto & "<font color='" & ConverterCorStr(cor) & "'>" & e.Row.Cells(i).Text & "</font></a>"
                        Next

                    End If

                End If
            End If
            ' Because of the second test, this applies to every row type except the pager, so
            ' header, data and footer columns line up. The index and code columns are hidden only
            ' after being read above.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType <> DataControlRowType.Pager Then
                e.Row.Cells(3).Visible = Not blnOcultarNumeroTurnosPrevistos
                e.Row.Cells(5).Visible = Not blnOcultarHorasNormaisEfectuadas
                e.Row.Cells(6).Visible = Not blnOcultarHorasTotaisEfectuadas

                e.Row.Cells(8).Visible = Not blnOcultarConfirmacaoFalta
                e.Row.Cells(9).Visible = Not blnOcultarCodigoExtra
                e.Row.Cells(10).Visible = Not blnOcultarJustificacaoExtra

                e.Row.Cells(IndexFaltasExtrasPontogrdNumeroEmpregado).Visible = False
                e.Row.Cells(IndexFaltasExtrasPontogrdCodigoFalta).Visible = False
                e.Row.Cells(IndexFaltasExtrasPontogrdConfirmacaoFalta).Visible = False
                e.Row.Cells(IndexFaltasExtrasPontogrdCodigoExtra).Visible = False
                e.Row.Cells(IndexFaltasExtrasPontogrdCodigoJustificacao).Visible = False

                e.Row.Cells(IndexFaltasExtrasPontogrdTipoHora).Visible = False
                e.Row.Cells(IndexFaltasExtrasPontogrdDataInicio).Visible = False
                e.Row.Cells(IndexFaltasExtrasPontogrdValidado).Visible = False
                e.Row.Cells(IndexFaltasExtraspontogrdHorasFalta).Visible = False
                e.Row.Cells(IndexFaltasExtrasPontogrdData).Visible = False
                e.Row.Cells(indexFaltasExtrasPontogrdIdObjecto).Visible = False

            End If
        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Marks as validated all of the selected employee's absences that have a code (TipoHora 1) and
    ''' extras that have a code (TipoHora 2 or 3) within the date range. It also stamps who
    ''' registered them and when.
    ''' </summary>
    Protected Sub btnValidarFaltasExtras_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnValidarFaltasExtras.Click
        Dim dataInicio, dataFim As Date
        Dim strSql As String
        Dim delimiter As String
        Dim filtro As String

        ' SQL Server takes dates in single quotes; other providers take them between "#"
        ' characters.
        If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then  'Sqlserver
            delimiter = "'"
        Else
            delimiter = "#"
        End If
        ' With no start date in the label, both dates keep the Date default, so the range covers
        ' only that single day.
        If lblDataInicio.Text <> "" Then
            dataInicio = lblDataInicio.Text
            dataFim = lblDataFim.Text
        End If

        ' The employee number goes through Val, so an empty label filters on employee 0 and no
        ' rows are updated.
        filtro = " HorasEmpregado.NumeroEmpregado=" & CLng(Val(lblNumeroEmpregado.Text)) & _
                    " And HorasEmpregado.Data >= " & delimiter & Format(dataInicio, "yyyy-MM-dd") & delimiter & _
                    " And HorasEmpregado.Data <= " & delimiter & Format(dataFim, "yyyy-MM-dd") & delimiter


        If filtro <> "" Then
            strSql = "UPDATE " & _
                            "HorasEmpregado" & _
                        " SET " & _
                            "HorasEmpregado.Validado=-1, " & _
                            "RegistadoPor=" & login.NumeroEmpregado & ", " & _
                            "RegistadoEm='" & DataInglesaString(Now) & "'" & _
                        " WHERE " & _
                            "((HorasEmpregado.TipoHora=1 And Not HorasEmpregado.CodigoFalta Is Null) " & _
                            "Or " & _
                            "(HorasEmpregado.TipoHora In(2,3) And Not HorasEmpregado.CodigoExtra Is Null))" & _
                            " And " & _
                            filtro
            LigacaoFastOLEDB.FastExecNonQuery(strSql)

            CarregaGrelhaFaltasExtrasPonto()
        End If

    End Sub
    ''' <summary>
    ''' Toggles the schedules panels only after an employee is selected, and loads the grid only
    ''' when the panel becomes visible.
    ''' </summary>
    Protected Sub lnkHorarios_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles lnkHorarios.Click
        If Val(lblNumeroEmpregado.Text) > 0 Then
            pnlHorarios.Visible = Not pnlHorarios.Visible
            pnlHorariosPeriodos.Visible = pnlHorarios.Visible

            If pnlHorarios.Visible Then CarregaGrelhaHorarios()
        Else
            lblMsg.Text = "Selecionar primeiro um empregado."
            lblMsg.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Loads the schedules used by the selected employee in the chosen date range. With no text
    ''' filter the range runs from the Date default to Now, and lerHorariosEmpregado supplies the
    ''' schedule numbers for the query.
    ''' </summary>
    Private Sub CarregaGrelhaHorarios()
        Dim objConn As New LigacaoOLEDB
        Dim dt As New DataTable
        Dim dataInicio, dataFim As Date
        Dim strSql, sqlCorHo, filtro, DelimitadorDataBD As String

        Try
            ' Indices 1 to 6 pair each filter value box (column 0) with its date box (column 1)
            ' for lerFiltro.
            Dim txtFiltroValores(6, 2) As String
            Dim arraySqlFiltroRegisto As String

            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then  'Sqlserver
                DelimitadorDataBD = "'"
            Else
                DelimitadorDataBD = "#"
            End If

            arraySqlFiltroRegisto = lblSqlFiltroRegisto.Text
            If arraySqlFiltroRegisto <> "" Then
                ' StrTran prefixes the bare column names with their table names, to match joined
                ' queries.
                arraySqlFiltroRegisto = StrTran(arraySqlFiltroRegisto, " CentroCusto ", " Pessoal.CentroCusto ", 0, 0)
                arraySqlFiltroRegisto = StrTran(arraySqlFiltroRegisto, " NumeroEmpregado ", " HorasEmpregado.NumeroEmpregado ", 0, 0)
                arraySqlFiltroRegisto = StrTran(arraySqlFiltroRegisto, " Data ", " HorasEmpregado.Data ", 0, 0)
            End If

            dataInicio = #12:00:00 AM#
            dataFim = Now

            strSql = ""

            filtro = ""
            If txtFiltro.Text <> "" Then
                txtFiltroValores(1, 0) = txtFiltroValor1.Text : txtFiltroValores(1, 1) = txtFiltroData1.Text
                txtFiltroValores(2, 0) = txtFiltroValor2.Text : txtFiltroValores(2, 1) = txtFiltroData2.Text
                txtFiltroValores(3, 0) = txtFiltroValor3.Text : txtFiltroValores(3, 1) = txtFiltroData3.Text
                txtFiltroValores(4, 0) = txtFiltroValor4.Text : txtFiltroValores(4, 1) = txtFiltroData4.Text
                txtFiltroValores(5, 0) = txtFiltroValor5.Text : txtFiltroValores(5, 1) = txtFiltroData5.Text
                txtFiltroValores(6, 0) = txtFiltroValor6.Text : txtFiltroValores(6, 1) = txtFiltroData6.Text

                filtro = lerFiltro(txtFiltro.Text, txtFiltroValores)
                ' The lerFiltro result is split on ";", and fields 2 and 3 give the start and end
                ' dates; an empty field falls back to midnight of the Date default. A result with
                ' fewer than four fields throws, and the message is shown in lblMsg.
                If filtro.Split(";")(2) <> "" Then dataInicio = filtro.Split(";")(2) Else dataInicio = #12:00:00 AM#
                If filtro.Split(";")(3) <> "" Then dataFim = filtro.Split(";")(3) Else dataFim = #12:00:00 AM#

            End If



            Dim horariosEmpregados As String
            sqlCorHo = ""


            'filtro empregado
            Dim numeroEmpregado As Long
            numeroEmpregado = CLng(Val(lblNumeroEmpregado.Text))

            horariosEmpregados = lerHorariosEmpregado(numeroEmpregado, dataInicio, dataFim)
            ' "0" means the employee has no schedules, so a blue message is shown and the grid
            ' keeps its previous contents.
            If horariosEmpregados = "0" Then
                lblMsg.ForeColor = Color.Blue
                lblMsg.Text = "Nenhum horário encontrado."
                lblMsg.Visible = True
                Exit Sub
            End If


            ' An empty list adds no IN condition, so every schedule from 1 upwards is listed.
            filtro = IIf(horariosEmpregados <> "", " And Horarios.Horario In ( " & horariosEmpregados & ")", "")


            ' The schedule number is joined with its description as "number - description".
            ' Requiring Horario >= 1 leaves out schedule 0.
            strSql = "SELECT " & _
                        "str(Horarios.Horario) + ' - ' + Horarios.Descricao As DescHorario, " & _
                        "(Select FixaTipoHorario.Descricao From FixaTipoHorario Where FixaTipoHorario.TipoHorario=Horarios.TipoHorario) As Tipo, " & _
                        "Horarios.IntervaloActualizarHorario, " & _
                        "Horarios.TipoActualizacaoHorario, " & _
                        "Horarios.HoraInicioDia, " & _
                        "Horarios.HoraFimDia, " & _
                        "Horarios.InicioFimDiaAutomatico, " & _
                        "Horarios.ToleranciaDia, " & _
                        "Horarios.Horario, " & _
                        "Horarios.HorasSemanais, " & _
                        "Horarios.UnidadeTempo, " & _
                        "Horarios.HorasTurno, " & _
                        "Horarios.Abreviatura, " & _
                        "Horarios.CorTexto " & _
                     "FROM " & _
                        "Horarios " & _
                     "Where " & _
                        "Horarios.Horario >= 1" & _
                        filtro
            strSql = strSql & IIf((sqlCorHo <> ""), " And ", "") & sqlCorHo


            strSql = strSql & " ORDER BY Horarios.TipoHorario, Horarios.Horario"

            objConn.DataAdapter.SelectCommand.CommandText = strSql
            objConn.DataAdapter.Fill(dt)

            grdDadosHorarios.DataSource = dt
            grdDadosHorarios.DataBind()

            If grdDadosHorarios.Rows.Count > 0 Then
                ' Hidden cell 14 holds the first row's Horario, which becomes the default periods
                ' filter when that grid is visible.
                If grdDadosHorarios.Rows(0).Cells(14).Text.Replace("&nbsp;", "") <> "" Then
                    lblFiltroHorario.Text = " Horarios.Horario = " & grdDadosHorarios.Rows(0).Cells(14).Text.Replace("&nbsp;", "")
                End If
                If pnlHorariosPeriodos.Visible Then CarregaGrelhaHorariosPeriodos(0, Date.MinValue, False)
            End If


        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Sets each schedule row's time-unit dropdown from hidden cell 15 and formats the time cells
    ''' as HH:mm. The dropdown's SelectedIndexChanged then writes changes back by the key in cell
    ''' 14.
    ''' </summary>
    Protected Sub grdDadosHorarios_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grdDadosHorarios.RowDataBound
        Try
            Dim unidadeTempoHoraNormal As Integer

            If e.Row.RowType <> DataControlRowType.Pager Then

            End If

            If e.Row.RowType = DataControlRowType.DataRow Then

                ' Val makes an empty unit 0. A unit not in the list ('0' or '2') makes
                ' SelectedValue throw, and the message is shown in lblMsg.
                unidadeTempoHoraNormal = CInt(Val(e.Row.Cells(15).Text))
                CType(e.Row.Cells(10).FindControl("dropUnidadeTempo"), DropDownList).SelectedValue = unidadeTempoHoraNormal

                ' The format string starts with a space, so times appear as " 08:30".
                If e.Row.Cells(3).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(3).Text = Format(CDate(e.Row.Cells(3).Text.Replace("&nbsp;", "")), " HH:mm")
                If e.Row.Cells(5).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(5).Text = Format(CDate(e.Row.Cells(5).Text), " HH:mm")
                If e.Row.Cells(6).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(6).Text = Format(CDate(e.Row.Cells(6).Text), " HH:mm")

                If e.Row.Cells(8).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(8).Text = Format(CDate(e.Row.Cells(8).Text), " HH:mm")

                If e.Row.Cells(11).Text.Replace("&nbsp;", "") <> "" Then e.Row.Cells(11).Text = Format(CDate(e.Row.Cells(11).Text), " HH:mm")

            End If
            ' Cells 14 and 15 are hidden in the header and data rows, but still keep the key and
            ' the unit for the server-side reads.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(14).Visible = False
                e.Row.Cells(15).Visible = False
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub
End Class
