Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Drawing.Color
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex
Imports LordaVex.FuncoesWeb
Imports LordaVex.Traducao
Imports LordaVex.DAL.OLEDB
Imports System.Drawing
Imports LordaVex.Classes
Imports System

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Fills grdDadosHorariosPeriodos with the periods of every schedule whose period day code
    ''' occurs in the date range taken from the filter text boxes. It turns each day in that range
    ''' into a day code, builds one SELECT over Horarios joined to HorariosPeriodos, and binds the
    ''' result. Any exception is caught and shown in red in lblMsg instead of reaching the page.
    ''' </summary>
    Private Sub CarregaGrelhaHorariosPeriodos(ByVal intTipoAccao As Integer, ByVal dtData As Date, ByVal dblPesquisar As Boolean)
        Dim blnVesperaFeriado As Boolean
        Dim objConn As New LigacaoOLEDB
        Dim dt As New DataTable
        Dim lngNumeroEmpregado As Long
        Dim objHolidays(10, 10) As Object
        Dim dtDataInicio As Date
        Dim dtDataFim As Date
        Dim intDiaSemana As Integer
        Dim blnFeriado As Boolean
        Dim blnFeriadoProximoDia As Boolean
        Dim intContFeriados As Integer
        Dim blnCentroCustoCategoria As Boolean
        Dim strCentroCustoCategoria As String
        Dim strSqlCentroCusto As String
        Dim strFiltroHorario As String
        Dim strQuery As String
        Dim strDiaSemana As String
        Dim strHoras As String
        Dim sqlDiasSemanaNaoIncluidos As String
        Dim strDiasCalendarios As String
        Dim strSql As String
        Dim Filtro As String
        ' Declared as (6, 2), so indexes run 0 to 6 and 0 to 2. Only rows 1 to 6 are filled:
        ' column 0 takes the value text and column 1 the date text, and the other slots stay
        ' Nothing.
        Dim filtrosDisponiveis(6, 2) As String
        Dim dtAux As Date
        Dim strFiltro As String
        Dim strDelim As String
        Try
            strFiltro = ""
            strFiltroHorario = lblFiltroHorario.Text
            dtDataInicio = #12:00:00 AM#
            dtDataFim = Now
            lngNumeroEmpregado = Val(lblNumeroEmpregado.Text)

            ' True only when the logged-in employee has a PessoalCentrosCusto row and
            ' permissoesPonto.Pessoal is False; the And evaluates both sides.
            blnCentroCustoCategoria = LerCampoTabela("PessoalCentrosCusto", "CentroCusto", "NumeroEmpregado=" & login.NumeroEmpregado, "") <> "" And permissoesPonto.Pessoal = False

            ' The connection string's provider picks the dialect. SQL Server gets Case When, '+'
            ' and a subquery, with a ' date delimiter. Access gets iif, '&' and Dlookup, with a #
            ' date delimiter.
            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                ' é sql
                strDelim = "'"
                strCentroCustoCategoria = " Case When Pessoal.CentroCusto Is Null Then Pessoal.CentroCusto Else Pessoal.CentroCusto " & _
                    "End + Case When Pessoal.CentroCusto Is Null Then Case When Pessoal.CentroCusto Is Null Then '' " & _
                    "Else '-' + (Select Descricao From CentroCusto Where CentroCusto= Pessoal.CentroCusto ) End Else '-' + " & _
                    "(Select Descricao From CentroCusto Where CentroCusto= Pessoal.CentroCusto ) End As CentroCusto,"
            Else
                strDelim = "#"
                'é access
                strCentroCustoCategoria = " iif(Pessoal.CentroCusto Is Null, Pessoal.CentroCusto, Pessoal.CentroCusto) & iif(Pessoal.CentroCusto Is Null, iif(Pessoal.CentroCusto Is Null, '', '-' & Dlookup(" & Chr(34) & "Descricao" & Chr(34) & ", " & Chr(34) & "CentroCusto" & Chr(34) & ", " & Chr(34) & "CentroCusto='" & Chr(34) & " & Pessoal.CentroCusto & " & Chr(34) & "'" & Chr(34) & ")), '-' & Dlookup(" & Chr(34) & "Descricao" & Chr(34) & ", " & Chr(34) & "CentroCusto" & Chr(34) & ", " & Chr(34) & "CentroCusto='" & Chr(34) & " & Pessoal.CentroCusto & " & Chr(34) & "'" & Chr(34) & "))" & _
                            " As CentroCusto,"
            End If

            strSql = lblSqlFiltro.Text

            Filtro = ""
            If Not txtFiltro.Text = "" Then

                filtrosDisponiveis(1, 0) = txtFiltroValor1.Text
                filtrosDisponiveis(1, 1) = txtFiltroData1.Text
                filtrosDisponiveis(2, 0) = txtFiltroValor2.Text
                filtrosDisponiveis(2, 1) = txtFiltroData2.Text
                filtrosDisponiveis(3, 0) = txtFiltroValor3.Text
                filtrosDisponiveis(3, 1) = txtFiltroData3.Text
                filtrosDisponiveis(4, 0) = txtFiltroValor4.Text
                filtrosDisponiveis(4, 1) = txtFiltroData4.Text
                filtrosDisponiveis(5, 0) = txtFiltroValor5.Text
                filtrosDisponiveis(5, 1) = txtFiltroData5.Text
                filtrosDisponiveis(6, 0) = txtFiltroValor6.Text
                filtrosDisponiveis(6, 1) = txtFiltroData6.Text

                ' lerFiltro returns a ';'-separated string whose fields 2 and 3 hold the start and
                ' end dates. With fewer than four fields, Split(...)(3) throws and the Catch
                ' reports it. Field text that is not a valid date also throws on the implicit Date
                ' conversion.
                Filtro = lerFiltro(txtFiltro.Text, filtrosDisponiveis)
                ' verifica se no parametro existem 2 datas para saber se tem que
                ' impor limites as datas

                If Filtro.Split(";")(2) <> "" Then
                    dtDataInicio = Filtro.Split(";")(2)
                Else
                    dtDataInicio = #12:00:00 AM#
                End If

                If Filtro.Split(";")(3) <> "" Then
                    dtDataFim = Filtro.Split(";")(3)
                Else
                    dtDataFim = Now
                End If
            End If

            strDiasCalendarios = ""
            strQuery = ""
            sqlDiasSemanaNaoIncluidos = "*"

            If dtDataInicio = #12:00:00 AM# Then
                dtDataInicio = Now
            End If

            dtAux = dtDataInicio


            ' Clamping guarantees the loop runs at least once. For a start of 10 Mar and an end of
            ' 5 Mar, only 5 Mar is processed, while dtDataInicio itself keeps 10 Mar for
            ' lerHorariosEmpregado.
            If dtAux > dtDataFim Then
                dtAux = dtDataFim
            End If


            ' The default 0 converts to False, so a missing configuration row disables holiday-eve
            ' handling.
            blnVesperaFeriado = LerCampoTabela("sisConfiguracaoGeral", "ProcessamentoVesperaFeriado", "Codigo=1", 0)

            While dtAux <= dtDataFim

                ' blnFeriado starts False and is assigned only while the setting is on, so with
                ' the setting off it stays False for every day. Despite the names, blnFeriado
                ' holds whether the day after dtAux is a holiday, and blnFeriadoProximoDia holds
                ' whether dtAux itself is one.
                If blnVesperaFeriado Then
                    blnFeriado = DiaFeriado(DateAdd(DateInterval.Day, 1, dtAux), sqlDiasSemanaNaoIncluidos, objHolidays, intContFeriados)
                End If
                blnFeriadoProximoDia = DiaFeriado(dtAux, sqlDiasSemanaNaoIncluidos, objHolidays, intContFeriados)

                ' A holiday on dtAux gives code -1 and takes precedence over the eve code -3.
                ' Otherwise the code is Weekday with the default Sunday start: Sunday = 1 through
                ' Saturday = 7.
                If blnFeriadoProximoDia Then
                    intDiaSemana = -1
                ElseIf blnFeriado Then
                    intDiaSemana = -3
                Else
                    intDiaSemana = Weekday(dtAux)
                End If

                ' Wrapping the list in ", " and "," makes the search match whole entries only. For
                ' the list "2, -1" the search text is ", 2, -1,". Searching for ", 1," does not
                ' match "-1", so 1 is still added.
                If InStr(", " & strDiasCalendarios & ",", ", " & intDiaSemana & ",") = 0 Then
                    strDiasCalendarios = strDiasCalendarios & IIf(strDiasCalendarios = "", "", ", ") & intDiaSemana
                End If

                dtAux = DateAdd(DateInterval.Day, 1, dtAux)
            End While

            strSqlCentroCusto = IIf(Not strDiasCalendarios = "", " Where HorariosPeriodos.DiaDeSemana In ( " & strDiasCalendarios & ")", "")

            strHoras = lerHorariosEmpregado(lngNumeroEmpregado, dtDataInicio, dtDataFim)

            ' A non-empty result from lerHorariosEmpregado is wrapped as an IN condition on
            ' Horarios.Horario; an empty result gives an empty condition.
            strDiaSemana = IIf(Not strHoras = "", " And Horarios.Horario In ( " & strHoras & ")", "")

            ' RowDataBound formats and hides cells by fixed index. Reordering these columns, or
            ' the grid's columns, shifts what those indexes reach. For example, cells 3, 5, 6, 8,
            ' 9 and 10 line up with the time fields.
            strQuery = "SELECT str(Horarios.Horario) + ' - ' + Horarios.Descricao As DescHorario, HorariosPeriodos.DiaDeSemana, HorariosPeriodos.TipoPeriodo, " & _
                    "HorariosPeriodos.HoraInicio, HorariosPeriodos.DiaInicio, HorariosPeriodos.ToleranciaInicio, " & _
                    "HorariosPeriodos.HoraFim, HorariosPeriodos.DiaFim, HorariosPeriodos.ToleranciaFim, " & _
                    "HorariosPeriodos.MinimoHoras, HorariosPeriodos.MaximoHoras, Horarios.Horario " & _
                    "FROM Horarios INNER JOIN HorariosPeriodos ON Horarios.Horario = HorariosPeriodos.Horario" & strSqlCentroCusto & _
                         IIf(Not strFiltroHorario = "", " And ", "") & strFiltroHorario

            ' Rows are grouped by schedule type and schedule, then by day code and period type, so
            ' each schedule's periods appear together.
            strQuery = strQuery & " ORDER BY Horarios.TipoHorario, Horarios.Horario, HorariosPeriodos.DiaDeSemana, " & _
                "HorariosPeriodos.TipoPeriodo"

            objConn.DataAdapter.SelectCommand.CommandText = strQuery
            objConn.DataAdapter.Fill(dt)

            grdDadosHorariosPeriodos.DataSource = dt
            grdDadosHorariosPeriodos.DataBind()

            ' The "no records" message is set only when no earlier message, such as an error,
            ' already occupies lblMsg.
            If grdDadosHorariosPeriodos.Rows.Count = 0 And lblMsg.Text = "" Then
                lblMsg.ForeColor = System.Drawing.Color.Blue
                lblMsg.Text = "Não existem registos para o filtro indicado"
                lblMsg.Visible = True
            End If

        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Paging reruns the whole query, reading the range and filters again from the page controls;
    ''' the arguments passed are placeholders.
    ''' </summary>
    Protected Sub grdDadosHorariosPeriodos_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDadosHorariosPeriodos.PageIndexChanging
        grdDadosHorariosPeriodos.PageIndex = e.NewPageIndex
        CarregaGrelhaHorariosPeriodos(0, #12:00:00 AM#, False)
    End Sub

    Protected Sub grdDadosHorariosPeriodos_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosHorariosPeriodos.RowDataBound

        Try
            ' Cells 11 to 13 are hidden on header and data rows alike, so header and body columns
            ' stay aligned. Pager rows are left alone because they have a single cell.
            If e.Row.RowType <> DataControlRowType.Pager Then
                e.Row.Cells(11).Visible = False
                e.Row.Cells(12).Visible = False
                e.Row.Cells(13).Visible = False
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                ' The pattern has a leading space, so 08:30 renders as " 08:30". A cell whose text
                ' is not a date makes CDate throw; the Catch reports it and the rest of that row
                ' keeps its raw values.
                e.Row.Cells(3).Text = Format(CDate(e.Row.Cells(3).Text), " HH:mm")
                e.Row.Cells(5).Text = Format(CDate(e.Row.Cells(5).Text), " HH:mm")
                e.Row.Cells(6).Text = Format(CDate(e.Row.Cells(6).Text), " HH:mm")
                e.Row.Cells(8).Text = Format(CDate(e.Row.Cells(8).Text), " HH:mm")
                e.Row.Cells(9).Text = Format(CDate(e.Row.Cells(9).Text), " HH:mm")
                e.Row.Cells(10).Text = Format(CDate(e.Row.Cells(10).Text), " HH:mm")

                Dim intDiadeSemana As Integer = Val(e.Row.Cells(11).Text)
                ' Day code 0 means no day, so the dropdown keeps its first item. A code missing
                ' from the list makes SelectedValue throw, which the Catch reports.
                If Not intDiadeSemana = 0 Then
                    Dim dropDiaDeSemana As DropDownList = CType(e.Row.Cells(1).FindControl("dropDiadeSemana"), DropDownList)

                    dropDiaDeSemana.SelectedValue = intDiadeSemana

                End If

                Dim intTipoPeriodo As Integer = Val(e.Row.Cells(12).Text)

                Dim dropTipoPeriodo As DropDownList = CType(e.Row.Cells(2).FindControl("dropTipoPeriodo"), DropDownList)

                ' Unlike the day code, the period type is assigned even when it is 0.
                dropTipoPeriodo.SelectedValue = intTipoPeriodo
                e.Row.Cells(11).Visible = False
                e.Row.Cells(12).Visible = False
                ' Disabling the cells makes the dropdowns and the day cells read-only, so the grid
                ' is display-only.
                e.Row.Cells(1).Enabled = False
                e.Row.Cells(2).Enabled = False
                e.Row.Cells(4).Enabled = False
                e.Row.Cells(7).Enabled = False
                e.Row.Cells(13).Visible = False
            End If
        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Fills a row's day dropdown from FixaDiasSemana, excluding Dia -2 and inactive days. The
    ''' Items.Count check stops a postback from adding the items a second time. sender.parent.parent
    ''' climbs from the dropdown through its cell to the GridViewRow. A null Descricao makes Left
    ''' throw, and the Catch shows the message.
    ''' </summary>
    Protected Sub dropDiadeSemana_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As New DataTable
        Try
            lblMsg.Visible = False
            If CType(sender, DropDownList).Items.Count = 0 Then
                Dim intI As Integer
                Dim row As GridViewRow = sender.parent.parent
                Dim intDia As Integer = Val(row.Cells(11).Text)
                Dim strSql As String = "SELECT FixaDiasSemana.Dia, FixaDiasSemana.Descricao FROM FixaDiasSemana " & _
                                       "Where FixaDiasSemana.Dia <> -2 And FixaDiasSemana.Activo <> 0 ORDER BY FixaDiasSemana.Dia"
                dt = LigacaoFastOLEDB.FastExecReader(strSql)
                For intI = 0 To dt.Rows.Count - 1
                    CType(sender, DropDownList).Items.Add(New ListItem(dt.Rows(intI)("Dia") & " - " & Left(dt.Rows(intI)("Descricao"), 40), dt.Rows(intI)("Dia")))
                    If Not intDia = 0 And intDia = Val(dt.Rows(intI)("Dia")) Then
                        Dim dropDiaDeSemana As DropDownList = CType(row.Cells(1).FindControl("dropDiaDeSemana"), DropDownList)

                        ' The control found here is the sender's own dropdown. It is preselected
                        ' when its value matches the row's non-zero day code in cell 11.
                        dropDiaDeSemana.SelectedValue = intDia
                    End If
                Next

            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the period-type dropdown, but without a Try, so errors here reach the page.
    ''' Both provider branches build identical SQL text.
    ''' </summary>
    Protected Sub dropTipoPeriodo_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strDescricao As String
        Dim intTipoPeriodo As Integer
        Dim strQuerySql As String
        Dim dt As New DataTable
        Dim row As GridViewRow
        Dim intI As Integer

        lblMsg.Visible = False
        If CType(sender, DropDownList).Items.Count = 0 Then
            row = sender.parent.parent
            intTipoPeriodo = Val(row.Cells(12).Text)
            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                strQuerySql = "SELECT TipoPeriodo, Descricao FROM HorariosTiposPeriodos"
            Else
                strQuerySql = "SELECT TipoPeriodo, " & "Descricao " & "FROM HorariosTiposPeriodos"
            End If
            dt = LigacaoFastOLEDB.FastExecReader(strQuerySql)
            For intI = 0 To dt.Rows.Count - 1
                If IsDBNull(dt.Rows(intI)("Descricao")) Then
                    strDescricao = "-"
                Else
                    strDescricao = dt.Rows(intI)("Descricao")
                End If

                ' A null Descricao is shown as "-". Prefixing "" & turns the TipoPeriodo value
                ' into a string for the item value.
                CType(sender, DropDownList).Items.Add(New ListItem(dt.Rows(intI)("TipoPeriodo") & " - " & Left(strDescricao, 40), "" & dt.Rows(intI)("TipoPeriodo")))

                If Not intTipoPeriodo = 0 And intTipoPeriodo = Val("" & dt.Rows(intI)("TipoPeriodo")) Then
                    ' Cells are not naming containers, so FindControl resolves through the row.
                    ' Searching from Cells(12) still finds the dropdown held in cell 2.
                    Dim dropTipoPeriodo As DropDownList = CType(row.Cells(12).FindControl("dropTipoPeriodo"), DropDownList)

                    dropTipoPeriodo.SelectedValue = intTipoPeriodo
                End If
            Next
        End If
    End Sub

    Protected Sub dropDiadeSemana_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub dropTipoPeriodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Protected Sub dropDiaProcessamentoIni_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub dropDiaProcessamentoFim_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Paging the schedule grid rebinds it through CarregaGrelhaHorarios.
    ''' </summary>
    Protected Sub grdDadosHorarios_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDadosHorarios.PageIndexChanging
        grdDadosHorarios.PageIndex = e.NewPageIndex
        CarregaGrelhaHorarios()
    End Sub

    ''' <summary>
    ''' Toggles the color picker grid. The ViewState flag routes a later color selection to
    ''' txtHorariosCorTexto, and the text box is colored by its numeric code.
    ''' </summary>
    Protected Sub btnCor_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCor.Click
        grdDadosCores.Visible = Not grdDadosCores.Visible
        ViewState("CorHorarios") = True
        CarregaGrelhaCores()
        txtHorariosCorTexto.ForeColor = ConverterCorName(Val(txtHorariosCorTexto.Text))
    End Sub

    Private Sub CarregaGrelhaCores()
        ' Errors jump to the label at the end, which shows Err.Description in lblMsg.
        On Error GoTo erro
        Dim objConn As New LigacaoOLEDB
        Dim dt As New DataTable
        Dim dtNew As New DataTable
        Dim SQLCores As String
        Dim intCont As Integer
        SQLCores = ""

        ' A scalar that is Nothing or empty means FixaCores has no rows. The table is then seeded
        ' once with integers 1 to 174 taken as KnownColor values, storing the name as both Cor and
        ' Descricao and the RGB code as Codigo.
        If FastExecScalar("Select FixaCores.ID From FixaCores") & "" = "" Then
            For intCont = 1 To 174
                FastExecNonQuery("Insert Into FixaCores(ID, Cor, Descricao, Codigo) Values(" & intCont & ", '" & Color.FromKnownColor(intCont).Name & "', '" & Color.FromKnownColor(intCont).Name & "', " & ConverterCorRGBLong(Color.FromKnownColor(intCont)) & ")")
            Next intCont
        End If

        ' Only rows with Activa not equal to 0 are loaded. Clearing a color's checkbox therefore
        ' removes it from the grid on the reload in chkActiva_Clicked.
        SQLCores = "Select FixaCores.ID, FixaCores.Cor, FixaCores.Codigo, FixaCores.Activa From FixaCores Where FixaCores.Activa <> 0 Order By FixaCores.ID"

        objConn.DataAdapter.SelectCommand.CommandText = SQLCores
        objConn.DataAdapter.Fill(dtNew)

        grdDadosCores.DataSource = dtNew
        grdDadosCores.DataBind()
        Exit Sub
erro:
        lblMsg.ForeColor = System.Drawing.Color.Red
        lblMsg.Text = "Erro: " & Err.Description
        lblMsg.Visible = True

    End Sub

    Protected Sub grdDadosCores_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosCores.RowDataBound
        Try

            If e.Row.RowType = DataControlRowType.Header Then

            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Cells 1 to 3 are all painted in the color whose numeric code is in cell 3.
                e.Row.Cells(1).ForeColor = ConverterCorName(Val(e.Row.Cells(3).Text))
                e.Row.Cells(2).ForeColor = ConverterCorName(Val(e.Row.Cells(3).Text))
                e.Row.Cells(3).ForeColor = ConverterCorName(Val(e.Row.Cells(3).Text))

                ' Activa is the last column and is treated as active only when its text is exactly
                ' "-1". That column is then hidden on every row type.
                Dim activa As Boolean = IIf(e.Row.Cells(e.Row.Cells.Count - 1).Text = "-1", True, False)

                Dim chkActiva As CheckBox = CType(e.Row.Cells(5).FindControl("chkActiva"), CheckBox)
                chkActiva.Checked = activa
            End If


            e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    Protected Sub chkActiva_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim row As GridViewRow = sender.parent.parent
        Dim Id As Integer
        Dim activa As Boolean

        ' Cell 1 holds the color ID, converted implicitly to Integer; non-numeric text throws
        ' here.
        Id = row.Cells(1).Text
        activa = sender.FindControl("chkActiva").Checked

        ' True is stored as -1 and False as 0, matching the "-1" test in
        ' grdDadosCores_RowDataBound.
        FastExecNonQuery("UPDATE FixaCores SET Activa=" & IIf(activa, -1, 0) & " WHERE FixaCores.ID =" & Id)

        CarregaGrelhaCores()
    End Sub

    Protected Sub grdDadosCores_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosCores.SelectedIndexChanged
        If grdDadosCores.SelectedIndex > -1 Then
            ' When the CorHorarios flag was never set, the ViewState value is Nothing and converts
            ' to False. The code then goes to txtCorTabelaAuxiliar.
            Dim txtCor As TextBox = IIf(ViewState("CorHorarios"), txtHorariosCorTexto, txtCorTabelaAuxiliar)
            ' An empty cell renders as "&nbsp;", which is stripped so the text box gets an empty
            ' code instead of that markup.
            txtCor.Text = grdDadosCores.SelectedRow.Cells(3).Text.Replace("&nbsp;", "")
            txtCor.ForeColor = ConverterCorName(Val(txtCor.Text))
            grdDadosCores.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Searching just reloads the schedule grid with the current page state.
    ''' </summary>
    Protected Sub PesquisarHorarios()
        CarregaGrelhaHorarios()
    End Sub

End Class
