Option Strict Off
Option Explicit On

Imports LordaVex.DAL.OLEDB
Imports LordaVex.FuncoesWeb
Imports System
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the record filter for the selected cost-centre row and opens the absences/extras
    ''' panel. The three locals below start empty or zero, so the first branch runs and the row's
    ''' type in cell 11 decides which condition is appended to the base filter from lblSqlFiltro.
    ''' </summary>
    Protected Sub grdDadosCentroCusto_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdDadosCentroCusto.SelectedIndexChanged
        Dim intTipoRegisto As Integer
        Dim lngIdEmpregado As Long
        Dim strProjectoCentroCusto As String
        Dim strCategoriaProfissional As String
        Dim strSqlFiltro As String = ""
        Dim strSqlFiltroCC As String = ""

        strProjectoCentroCusto = ""
        strCategoriaProfissional = ""

        strSqlFiltro = lblSqlFiltro.Text

        If strProjectoCentroCusto = "" And strCategoriaProfissional = "" And lngIdEmpregado = 0 Then
            ' Cell text is stripped of "&nbsp;" before Val, so an empty cell gives 0 and the row
            ' is treated as a cost-centre row.
            intTipoRegisto = Val(grdDadosCentroCusto.SelectedRow.Cells(11).Text.Replace("&nbsp;", ""))
            If intTipoRegisto = 0 Then
                ' Type 0 adds a cost-centre equality. The IIf puts " And " in front only when
                ' something is already in the filter. Single quotes are doubled so the value stays
                ' one SQL literal. With an empty base filter and cell 12 "CC1", the result is "
                ' CentroCusto = 'CC1'".
                strSqlFiltro &= IIf(strSqlFiltro = "", "", " And ") & " CentroCusto = '" & grdDadosCentroCusto.SelectedRow.Cells(12).Text.Replace("&nbsp;", "").Replace("'", "''") & "'"
            ElseIf intTipoRegisto = 1 And Not grdDadosCentroCusto.SelectedRow.Cells(13).Text.Replace("&nbsp;", "") = "" Then
                ' Type 1 adds a category condition only when cell 13 has text; an empty category
                ' leaves the filter unchanged.
                strSqlFiltro &= IIf(strSqlFiltro = "", "", " And ") & " Categoria = '" & grdDadosCentroCusto.SelectedRow.Cells(13).Text.Replace("&nbsp;", "").Replace("'", "''") & "'"
            ElseIf intTipoRegisto = 2 Then
                ' Type 2 builds two filters from the same base. strSqlFiltroCC uses "<=" bounds on
                ' cost centre, category and employee number, and is used only to reload the
                ' cost-centre grid. strSqlFiltro gets an employee-number equality and is stored as
                ' the record filter.
                strSqlFiltroCC = strSqlFiltro

                If Not grdDadosCentroCusto.SelectedRow.Cells(12).Text.Replace("&nbsp;", "") = "" Then
                    strSqlFiltroCC &= IIf(strSqlFiltroCC = "", "", " And ") & " CentroCusto <= '" & grdDadosCentroCusto.SelectedRow.Cells(12).Text.Replace("&nbsp;", "").Replace("'", "''") & "'"
                End If
                If Not grdDadosCentroCusto.SelectedRow.Cells(13).Text.Replace("&nbsp;", "") = "" Then
                    strSqlFiltroCC &= IIf(strSqlFiltroCC = "", "", " And ") & " Categoria <= '" & grdDadosCentroCusto.SelectedRow.Cells(13).Text.Replace("&nbsp;", "").Replace("'", "''") & "'"
                End If
                ' Val turns a non-numeric or empty cell 14 into 0, so both filters then compare
                ' NumeroEmpregado with 0.
                strSqlFiltroCC &= IIf(strSqlFiltroCC = "", "", " And ") & " NumeroEmpregado <= " & Val(grdDadosCentroCusto.SelectedRow.Cells(14).Text.Replace("&nbsp;", ""))
                strSqlFiltro &= IIf(strSqlFiltro = "", "", " And ") & " NumeroEmpregado = " & Val(grdDadosCentroCusto.SelectedRow.Cells(14).Text.Replace("&nbsp;", ""))
                ' The selected employee number kept here is what lnkProcessar's visibility,
                ' lnkHorarios_Click and btnValidarFaltasExtras_Click read later. For types 0 and 1
                ' it is not touched and keeps its previous value.
                lblNumeroEmpregado.Text = grdDadosCentroCusto.SelectedRow.Cells(14).Text.Replace("&nbsp;", "")
            End If
        ElseIf Not strProjectoCentroCusto = "" Then
            strSqlFiltro &= IIf(strSqlFiltro = "", "", " And ") & " CentroCusto = '" & strProjectoCentroCusto.Replace("'", "''") & "'"
        End If

        ' The record filter is kept in a label so that later loads on other postbacks can read it;
        ' CarregaGrelhaHorarios qualifies its column names.
        lblSqlFiltroRegisto.Text = strSqlFiltro

        ' The type is stored as text; grdDadosFaltasExtrasPonto_RowDataBound reads it back with
        ' CInt, so it must stay numeric.
        lblTipoRegisto.Text = intTipoRegisto

        If intTipoRegisto = 2 Then
            ' Only employee rows (type 2) reload the cost-centre grid, narrowed by the "<=" filter
            ' built above.
            CarregaGrelhaCentroCusto(strSqlFiltroCC, False)
        End If

        lnkFaltasExtrasSair.Visible = True
        ' Processing is offered only when permission 53 allows "Alterar" and an employee number is
        ' set.
        lnkProcessar.Visible = (permissoesPonto.VerificaPermissao(53, "Alterar") And (Not lblNumeroEmpregado.Text = ""))
        pnlFaltasExtras.Visible = True
        CarregaGrelhaFaltasExtras()

        ' The time-clock panel opens for type 2 rows when the view is "2", and for views "4" or
        ' "7" whatever the row type.
        If (intTipoRegisto = 2 And cboVisualizacao.SelectedValue = "2") Or cboVisualizacao.SelectedValue = "4" Or cboVisualizacao.SelectedValue = "7" Then
            pnlPonto.Visible = True
            CarregaGrelhaPonto()
        End If
    End Sub

    Protected Sub DropTipoActualizacaoHorario_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub chkInicioFimDiaAutomatico_Clicked(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Fills the time-unit dropdown of a schedules grid row from FixaUnidadesTempo, restricted to
    ''' units '0' and '2'. Descriptions are cut to 40 characters. The value is built as "" &amp;
    ''' field, so a null unit becomes an empty string.
    ''' </summary>
    Protected Sub dropUnidadeTempo_Load(ByVal sender As Object, ByVal e As EventArgs)

        Dim Row As GridViewRow
        Dim DropMinimoHoras As DropDownList
        Dim dt As New DataTable
        Dim strSql As String
        Dim I As Integer

        Try
            lblMsg.Visible = False
            ' With Option Strict Off, sender is converted implicitly; a sender that is not a
            ' DropDownList throws, and the message is shown in lblMsg.
            DropMinimoHoras = sender

            ' The list is filled only while it is empty, so a repeated Load on the same control
            ' does not add the units twice.
            If DropMinimoHoras.Items.Count = 0 Then
                Row = sender.parent.parent
                strSql = "SELECT UnidadeTempo, Descricao FROM FixaUnidadesTempo Where UnidadeTempo In ('0','2')"
                dt = LigacaoFastOLEDB.FastExecReader(strSql)
                For I = 0 To dt.Rows.Count - 1
                    DropMinimoHoras.Items.Add(New ListItem(Left(dt.Rows(I).Item("Descricao"), 40), "" & dt.Rows(I).Item("UnidadeTempo")))
                Next
            End If

        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves a new time unit for a schedule as soon as the dropdown changes. The row is reached as
    ''' sender.parent.parent, which is dropdown, then cell, then GridViewRow.
    ''' </summary>
    Protected Sub dropUnidadeTempo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim Row As GridViewRow
        Dim intMinimoHoras As Integer
        Dim lngHorario As Integer

        Dim strSql As String

        Row = sender.parent.parent
        ' Cell 14 holds the Horario key, which grdDadosHorarios_RowDataBound hides but keeps on
        ' the server. Its text is converted implicitly to Integer.
        lngHorario = Row.Cells(14).Text

        ' An empty selected value skips the update, so nothing is written.
        If Not DirectCast(Row.Cells(10).FindControl("dropUnidadeTempo"), DropDownList).SelectedValue = "" Then
            intMinimoHoras = DirectCast(Row.Cells(10).FindControl("dropUnidadeTempo"), DropDownList).SelectedValue

            strSql = "UPDATE Horarios SET Horarios.UnidadeTempo=" & intMinimoHoras & " WHERE Horarios.Horario = " & lngHorario
            LigacaoFastOLEDB.FastExecNonQuery(strSql)
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected schedule into the edit text boxes. It also records the schedule in
    ''' lblFiltroHorario before the periods grid is refreshed.
    ''' </summary>
    Protected Sub grdDadosHorarios_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdDadosHorarios.SelectedIndexChanged
        Dim dt As New DataTable
        Dim strSql As String
        Dim intHorario As Integer

        If grdDadosHorarios.SelectedIndex > -1 Then
            ' The schedule number comes from visible cell 1; an empty cell gives 0, which matches
            ' no row, so the text boxes keep their old contents.
            intHorario = Val(grdDadosHorarios.SelectedRow.Cells(1).Text.Replace("&nbsp;", ""))
            lblFiltroHorario.Text = " Horarios.Horario = " & intHorario

            strSql = "SELECT Horarios.Horario, Horarios.Descricao, Horarios.IntervaloActualizarHorario, Horarios.TipoActualizacaoHorario, Horarios.HoraInicioDia, Horarios.HoraFimDia, " & _
                "Horarios.InicioFimDiaAutomatico, Horarios.ToleranciaDia, Horarios.HorasSemanais, Horarios.UnidadeTempo, Horarios.HorasTurno, Horarios.Abreviatura, Horarios.CorTexto " & _
                "FROM Horarios Where Horarios.Horario = " & intHorario
            dt = LigacaoFastOLEDB.FastExecReader(strSql)

            If dt.Rows.Count > 0 Then
                txtHorariosHorario.Text = intHorario
                ' Unlike the other fields, a null description is not cleared, so the previous text
                ' stays in the box.
                If Not IsDBNull(dt.Rows.Item(0).Item("Descricao")) Then txtHorariosHorarioDesc.Text = dt.Rows.Item(0).Item("Descricao")
                ' Time fields are shown as HH:mm, and a null clears the box.
                ' lnkGravarHorarios_Click reads these boxes back in the same format.
                If Not IsDBNull(dt.Rows.Item(0).Item("IntervaloActualizarHorario")) Then txtHorariosActualizarHorario.Text = Format(dt.Rows.Item(0).Item("IntervaloActualizarHorario"), "HH:mm") Else txtHorariosActualizarHorario.Text = ""
                If Not IsDBNull(dt.Rows.Item(0).Item("HoraInicioDia")) Then txtHorariosInicioDia.Text = Format(dt.Rows.Item(0).Item("HoraInicioDia"), "HH:mm") Else txtHorariosInicioDia.Text = ""
                If Not IsDBNull(dt.Rows.Item(0).Item("HoraFimDia")) Then txtHorariosFimDia.Text = Format(dt.Rows.Item(0).Item("HoraFimDia"), "HH:mm") Else txtHorariosFimDia.Text = ""
                If Not IsDBNull(dt.Rows.Item(0).Item("ToleranciaDia")) Then txtHorariosToleranciaDia.Text = Format(dt.Rows.Item(0).Item("ToleranciaDia"), "HH:mm") Else txtHorariosToleranciaDia.Text = ""
                ' HorasSemanais is shown unformatted, because it is saved back as plain quoted
                ' text.
                If Not IsDBNull(dt.Rows.Item(0).Item("HorasSemanais")) Then txtHorariosHorasSemana.Text = dt.Rows.Item(0).Item("HorasSemanais") Else txtHorariosHorasSemana.Text = ""
                If Not IsDBNull(dt.Rows.Item(0).Item("HorasTurno")) Then txtHorariosHorasTurno.Text = Format(dt.Rows.Item(0).Item("HorasTurno"), "HH:mm") Else txtHorariosHorasTurno.Text = ""
                If Not IsDBNull(dt.Rows.Item(0).Item("Abreviatura")) Then txtHorariosAbreviatura.Text = dt.Rows.Item(0).Item("Abreviatura") Else txtHorariosAbreviatura.Text = ""
                If Not IsDBNull(dt.Rows.Item(0).Item("CorTexto")) Then txtHorariosCorTexto.Text = dt.Rows.Item(0).Item("CorTexto") Else txtHorariosCorTexto.Text = ""
            End If
            dt.Clear()

            ' The periods grid is reloaded after lblFiltroHorario has been set for the selected
            ' schedule.
            CarregaGrelhaHorariosPeriodos(0, Date.MinValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Saves the edited schedule. It only updates an existing row and never inserts one.
    ''' </summary>
    Protected Sub lnkGravarHorarios_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkGravarHorarios.Click
        Dim dt As New DataTable
        Dim intContador As Integer
        Dim strData As String
        Dim strSql As String = ""

        Try
            lblMsg2.Text = ""

            ' FastExecScalar returns the Horario if it exists; appending "" makes a null result ""
            ' and Val gives 0. So a missing row, or schedule 0, leaves strSql empty and no
            ' statement runs.
            intContador = Val(LigacaoFastOLEDB.FastExecScalar("Select Horario From Horarios Where Horario=" & Val(txtHorariosHorario.Text)) & "")
            If intContador > 0 Then
                strSql = "Update Horarios Set Descricao = '" & txtHorariosHorarioDesc.Text.Replace("'", "''") & "'"
                If Not txtHorariosActualizarHorario.Text = "" Then
                    ' For a connection string containing "sqloledb", the time is prefixed with
                    ' "1899-12-30 " to give a full datetime; otherwise only the time is sent. Dots
                    ' become colons, so "08.30" is sent as '1899-12-30 08:30' to SQL Server and
                    ' '08:30' to other providers.
                    strData = IIf(Not InStr(LerWebConfig("ConnStr"), "sqloledb") = 0, "1899-12-30 ", "") & txtHorariosActualizarHorario.Text.Replace(".", ":").Replace("'", "''")
                    strSql &= ", IntervaloActualizarHorario='" & strData & "'"
                Else
                    strSql &= ", IntervaloActualizarHorario=Null"
                End If
                If Not txtHorariosInicioDia.Text = "" Then
                    strData = IIf(Not InStr(LerWebConfig("ConnStr"), "sqloledb") = 0, "1899-12-30 ", "") & txtHorariosInicioDia.Text.Replace(".", ":").Replace("'", "''")
                    strSql &= ", HoraInicioDia='" & strData & "'"
                Else
                    strSql &= ", HoraInicioDia=Null"
                End If
                If Not txtHorariosFimDia.Text = "" Then
                    strData = IIf(Not InStr(LerWebConfig("ConnStr"), "sqloledb") = 0, "1899-12-30 ", "") & txtHorariosFimDia.Text.Replace(".", ":").Replace("'", "''")
                    strSql &= ", HoraFimDia='" & strData & "'"
                Else
                    strSql &= ", HoraFimDia=Null"
                End If
                If Not txtHorariosToleranciaDia.Text = "" Then
                    strData = IIf(Not InStr(LerWebConfig("ConnStr"), "sqloledb") = 0, "1899-12-30 ", "") & txtHorariosToleranciaDia.Text.Replace(".", ":").Replace("'", "''")
                    strSql &= ", ToleranciaDia='" & strData & "'"
                Else
                    strSql &= ", ToleranciaDia=Null"
                End If
                If Not txtHorariosHorasSemana.Text = "" Then
                    ' Weekly hours are written as quoted text with no numeric conversion.
                    strSql &= ", HorasSemanais='" & txtHorariosHorasSemana.Text.Replace("'", "''") & "'"
                Else
                    strSql &= ", HorasSemanais=Null"
                End If
                If Not txtHorariosHorasTurno.Text = "" Then
                    strData = IIf(Not InStr(LerWebConfig("ConnStr"), "sqloledb") = 0, "1899-12-30 ", "") & txtHorariosHorasTurno.Text.Replace(".", ":").Replace("'", "''")
                    strSql &= ", HorasTurno='" & strData & "'"
                Else
                    strSql &= ", HorasTurno=Null"
                End If
                If Not txtHorariosAbreviatura.Text = "" Then
                    strSql &= ", Abreviatura='" & txtHorariosAbreviatura.Text.Replace("'", "''") & "'"
                Else
                    strSql &= ", Abreviatura=Null"
                End If
                If Not txtHorariosCorTexto.Text = "" Then
                    ' The text colour is written unquoted through Val, so non-numeric input such
                    ' as "abc" stores 0.
                    strSql &= ", CorTexto=" & Val(txtHorariosCorTexto.Text)
                Else
                    strSql &= ", CorTexto=Null"
                End If

                strSql &= " Where Horario = " & Val(txtHorariosHorario.Text)

            End If

            If Not strSql = "" Then
                LigacaoFastOLEDB.FastExecNonQuery(strSql)
            End If

            ' The grid is reloaded whether or not an update ran, so it shows the current data.
            CarregaGrelhaHorarios()

        Catch ex As Exception
            lblMsg2.ForeColor = Drawing.Color.Red
            lblMsg2.Text = "Erro: " & ex.Message
            lblMsg2.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the schedules panel and keeps the periods panel in the same visible state.
    ''' </summary>
    Protected Sub lnkCancelarHorarios_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkCancelarHorarios.Click
        lblMsg2.Text = ""
        pnlHorarios.Visible = Not pnlHorarios.Visible
        pnlHorariosPeriodos.Visible = pnlHorarios.Visible

    End Sub

    ''' <summary>
    ''' Selecting a cost centre stores its condition alone in lblSqlFiltroCentroCusto, which
    ''' grdDadosCategorias_SelectedIndexChanged appends later. The combined filter becomes the
    ''' record filter.
    ''' </summary>
    Protected Sub grdDadosCentrosCusto_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdDadosCentrosCusto.SelectedIndexChanged
        Dim strSqlFiltro As String = ""

        strSqlFiltro = lblSqlFiltro.Text
        strSqlFiltro &= IIf(strSqlFiltro = "", "", " And ") & " CentroCusto = '" & grdDadosCentrosCusto.SelectedRow.Cells(10).Text.Replace("&nbsp;", "").Replace("'", "''") & "'"

        lblSqlFiltroCentroCusto.Text = " CentroCusto = '" & grdDadosCentrosCusto.SelectedRow.Cells(10).Text.Replace("&nbsp;", "").Replace("'", "''") & "'"
        lblSqlFiltroRegisto.Text = strSqlFiltro

        ' All employee-level panels are hidden, and the employee number is cleared. This makes
        ' lnkHorarios_Click ask for an employee until one is chosen again.
        pnlPessoal.Visible = False
        pnlPessoalDetalhe.Visible = False
        pnlFaltasExtras.Visible = False
        pnlFaltasExtrasPonto.Visible = False
        pnlPonto.Visible = False
        lblEmpregadoEmEdicao.Visible = False
        lnkFaltasExtrasSair.Visible = False
        lblNumeroEmpregado.Text = ""
        lnkEmpregadoDetalhe.Visible = False
        lnkEmpregadoDetalheOcultar.Visible = False

        CarregaGrelhaCategorias(strSqlFiltro, False)
    End Sub

    ''' <summary>
    ''' Colours the categories grid rows. Hidden cell 11 holds the validated flag ("-1" means
    ''' validated), and cell 12 chooses between lngCor30 and lngCor31.
    ''' </summary>
    Protected Sub grdDadosCategorias_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosCategorias.RowDataBound

        Dim blnValidado As Boolean
        Dim intContador As Integer
        Dim lngCor As Long
        Dim strCorTxt As String

        Try

            If Not e.Row.RowType = DataControlRowType.Pager Then
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                blnValidado = IIf(e.Row.Cells(11).Text = "-1", True, False)
                CType(e.Row.Cells(8).FindControl("chkValidado"), CheckBox).Checked = blnValidado
                If Val(e.Row.Cells(12).Text) = 0 Then
                    lngCor = lngCor30
                Else
                    lngCor = lngCor31
                End If
                ' A validated row moves to a second pair of colours: cell 12 zero gives lngCor32,
                ' and non-zero gives lngCor33.
                If blnValidado Then lngCor = IIf(lngCor = lngCor30, lngCor32, lngCor33)
                ' Cells 1 to 7 have their text wrapped in a font tag of the chosen colour.
                For intContador = 1 To 7
                    strCorTxt = "<a style='text-decoration: none'>"
                    e.Row.Cells(intContador).Text = strCorTxt & "<font color='" & ConverterCorStr(lngCor) & "'>" & e.Row.Cells(intContador).Text & "</font></a>"
                Next intContador

                ' The validated checkbox is display-only, so its cell is disabled.
                e.Row.Cells(8).Enabled = False
            End If

            ' Header and data rows get the same visibility, so the columns stay aligned. Cells 9
            ' to 12 are hidden only after their values were read above, and hidden cells still
            ' keep their text on the server.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(2).Visible = Not blnOcultarHoras
                e.Row.Cells(3).Visible = Not blnOcultarHoras
                e.Row.Cells(4).Visible = Not blnOcultarHoras
                e.Row.Cells(5).Visible = Not blnOcultarTurnos
                e.Row.Cells(6).Visible = Not blnOcultarTurnos
                e.Row.Cells(7).Visible = Not blnOcultarTurnos

                e.Row.Cells(9).Visible = False
                e.Row.Cells(10).Visible = False
                e.Row.Cells(10).Visible = False
                e.Row.Cells(10).Visible = False
                e.Row.Cells(11).Visible = False
                e.Row.Cells(12).Visible = False
            End If

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Combines the base filter, the stored cost-centre condition and the selected category from
    ''' cell 10, then loads the staff grid with it.
    ''' </summary>
    Protected Sub grdDadosCategorias_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdDadosCategorias.SelectedIndexChanged
        Dim strSqlFiltro As String = ""

        strSqlFiltro = lblSqlFiltro.Text

        If Not lblSqlFiltroCentroCusto.Text = "" Then
            strSqlFiltro &= IIf(strSqlFiltro = "", "", " And ") & lblSqlFiltroCentroCusto.Text
        End If

        ' An empty category adds nothing and leaves lblSqlFiltroCategoria and lblCategoria with
        ' their previous values.
        If Not grdDadosCategorias.SelectedRow.Cells(10).Text.Replace("&nbsp;", "") = "" Then
            strSqlFiltro &= IIf(strSqlFiltro = "", "", " And ") & " Categoria = '" & grdDadosCategorias.SelectedRow.Cells(10).Text.Replace("&nbsp;", "").Replace("'", "''") & "'"

            lblSqlFiltroCategoria.Text = " Categoria = '" & grdDadosCategorias.SelectedRow.Cells(10).Text.Replace("&nbsp;", "").Replace("'", "''") & "'"
            lblCategoria.Text = grdDadosCategorias.SelectedRow.Cells(10).Text.Replace("&nbsp;", "")
        End If

        lblSqlFiltroRegisto.Text = strSqlFiltro

        pnlFaltasExtras.Visible = False
        pnlFaltasExtrasPonto.Visible = False
        pnlPessoalDetalhe.Visible = False
        pnlPonto.Visible = False

        ' The employee selection is reset, so processing and detail links stay hidden until an
        ' employee is picked.
        lblEmpregadoEmEdicao.Visible = False
        lnkFaltasExtrasSair.Visible = False
        lblNumeroEmpregado.Text = ""
        lnkProcessar.Visible = False
        lnkEmpregadoDetalhe.Visible = False
        lnkEmpregadoDetalheOcultar.Visible = False

        CarregaGrelhaPessoal(strSqlFiltro, False)
    End Sub

End Class
