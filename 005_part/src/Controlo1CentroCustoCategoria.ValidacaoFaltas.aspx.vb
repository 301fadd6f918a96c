Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Web.UI
Imports LordaVex
Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the row's Validado checkbox on the matching HorasEmpregado record: checked stores -1,
    ''' unchecked stores 0. Type-1 rows must already carry an absence code. This handler reads the
    ''' employee number from the row rather than from the page label.
    ''' </summary>
    Protected Sub chkValidadoFaltasExtras_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)


        ' The checkbox sits in a cell, so the parent of its parent is the GridViewRow.
        Dim linha As GridViewRow = sender.parent.parent
        Dim bChecked As Boolean = sender.FindControl("chkValidadoFaltasExtras").Checked
        Dim i As Integer
        Dim x As Integer
        Dim y As Long
        Dim dia As String
        Dim delim As String
        If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
            delim = "'"
        Else
            delim = "#"
        End If


        ' x is TipoHora, y the employee number, dia the start-time literal with the provider's
        ' delimiter, and i the absence code. Each comes from different cells in views 5, 6 and 7.
        If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
            x = linha.Cells(19).Text.Replace("&nbsp;", "")
            y = CLng(linha.Cells(14).Text)
            dia = FormataStrData(linha.Cells(20).Text, delim)
            i = Val(linha.Cells(15).Text.Replace("&nbsp;", ""))
        Else
            x = linha.Cells(21).Text
            y = linha.Cells(1).Text.Replace("&nbsp;", "")
            dia = FormataStrData(linha.Cells(22).Text, delim)
            i = Val(linha.Cells(17).Text.Replace("&nbsp;", ""))
        End If

        ' A type-1 row without an absence code (i = 0) is refused before any write.
        If x = 1 And i = 0 Then
            lblMsg.ForeColor = System.Drawing.Color.Blue
            lblMsg.Text = "É necessário indicar um código de falta."
            lblMsg.Visible = True
            Exit Sub
        End If
        ' There is no Try block here, so a failed conversion of cell text or a database error
        ' leaves the handler.
        FastExecNonQuery("UPDATE HorasEmpregado SET Validado=" & IIf(bChecked, -1, 0) & ", RegistadoPor=" & login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now()) & "' " & _
            "WHERE HorasEmpregado.TipoHora=" & x & " And HorasEmpregado.NumeroEmpregado=" & y & " And HorasEmpregado.DataInicio=" & dia)


    End Sub
    ''' <summary>
    ''' Fills an absence-code dropdown from Faltas. It only queries when the list is empty, so items
    ''' restored on postback are not duplicated.
    ''' </summary>
    Protected Sub dropFaltas_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim dtAux As New DataTable

        Try
            'so faz uma ves O load
            If sender.Items.Count() <> 0 Then Exit Sub

            Dim linha As GridViewRow = sender.parent.parent

            Dim strSql As String
            ' The first SELECT yields Codigo 0 with an empty description once per Faltas row, and
            ' UNION collapses these to one row. ORDER BY Codigo puts that row first, ahead of the
            ' positive codes.
            strSql = "Select 0 As Codigo, 0 As CodigoFalta, '' As Descricao From Faltas " & _
                "Union " & _
                "SELECT Faltas.CodigoFalta As Codigo, Faltas.CodigoFalta, Faltas.Descricao " & _
                 "FROM Faltas Where Faltas.Web <> 0 " & _
                    "ORDER BY Codigo"


            dtAux = FastExecReader(strSql)

            For i = 0 To dtAux.Rows.Count - 1
                If dtAux.Rows(i).Item("Descricao") = "" Then
                    ' The empty entry gets value 0, which dropFaltas_SelectedIndexChanged treats
                    ' as removing the absence code.
                    sender.Items.Add(New ListItem("", 0))
                Else
                    ' Entries show as "code-description", with the description cut to 40
                    ' characters, and take the code as their value.
                    sender.Items.Add(New ListItem(dtAux.Rows(i).Item("CodigoFalta") & "-" & Left(dtAux.Rows(i).Item("Descricao"), 40), dtAux.Rows(i).Item("Codigo")))
                End If

            Next
        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Sets, changes or clears the absence code on the employee's type-1 HorasEmpregado record at
    ''' the row's start time. The previous code (strAux2) is read from a grid cell and put back into
    ''' the dropdown on refusals. After the checks, it reloads the personnel grid for the employee
    ''' and the absences/extras grid.
    ''' </summary>
    Protected Sub dropFaltas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'grava horas em horas empregado

        Dim data As Date
        Dim dataSaida As Date
        Dim dataChegada As Date
        Dim dataAux As Date
        Dim dtAux As New DataTable
        Dim nRegPointer As Long
        Dim confirmacao As Boolean
        Dim delim As String
        Dim strDia As String
        Dim strSql As String
        Dim strAux As Integer
        Dim strAux1 As String
        Dim strAux2 As Integer
        Dim strHoras As String
        Dim strCentroCusto As String = ""
        Dim msgAux As String
        Dim CentroCustoCategoria As String = ""
        Dim x As Integer
        msgAux = ""
        Try
            If permissoesFaltas.Alterar = False Then
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar faltas."
                lblMsg.Visible = True
                Exit Sub
            End If

            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                delim = "'"
            Else
                delim = "#"
            End If
            Dim linha As GridViewRow = sender.parent.parent
            Dim lngNumeroEmpregado As Long = Val(lblNumeroEmpregado.Text)

            '#################################################################
            '#################################################################
            'se vISUALIZACAO CENTRO DE CUSTO 

            If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then


                ' strDia is the start-time literal used to pick one record. strHoras is the day
                ' (first 10 characters) in provider syntax, used to match the Data column. data is
                ' the same day as a Date.
                strDia = FormataStrData(linha.Cells(20).Text, delim)
                strHoras = FormataStrData(Left(linha.Cells(23).Text, 10), delim)
                data = FormataStrData(Left(linha.Cells(23).Text, 10), "#")


                ' The previous absence code comes from the cell text, not the dropdown, because
                ' the dropdown already holds the new choice.
                strAux2 = Val(sender.Parent.Parent.Cells(15).Text.Replace("&nbsp;", ""))

                strAux1 = CType(linha.Cells(10).FindControl("dropConfirmacao"), DropDownList).SelectedValue()
                ' The new code is read from this row's dropFaltas dropdown. The other view uses
                ' the second-to-last cell, and FindControl resolves by ID within the row either
                ' way.
                strAux = CInt(CType(linha.Cells(15).FindControl("dropFaltas"), DropDownList).SelectedValue)
                ' dataSaida starts with the time in cell 22 as HH:mm. It is passed to
                ' lerHorarioIniFimHoras before being written to Horas.
                dataSaida = Format(CDate(linha.Cells(22).Text), "HH:mm")

                ' Only result 2 blocks the change. The old code is restored before returning.
                If ValidaMesAberto(CDate(FormataStrData(Left(linha.Cells(23).Text, 10), "#")), CDate(FormataStrData(Left(linha.Cells(23).Text, 10), "#")), msgAux) = 2 Then
                    lblMsg.Text = "Não pode alterar dados em meses fechados."
                    lblMsg.Visible = True
                    sender.SelectedValue = strAux2
                    Exit Sub
                End If


            Else
                strDia = FormataStrData(linha.Cells(22).Text, delim)
                strHoras = FormataStrData(Left(linha.Cells(4).Text, 10), delim)
                data = FormataStrData(Left(linha.Cells(4).Text, 10), "#")


                strAux2 = Val(sender.Parent.Parent.Cells(17).Text.Replace("&nbsp;", ""))
                strAux1 = CType(linha.Cells(14).FindControl("dropConfirmacao"), DropDownList).SelectedValue()
                strAux = CInt(CType(linha.Cells(linha.Cells.Count - 2).FindControl("dropFaltas"), DropDownList).SelectedValue)
                dataSaida = Format(CDate(linha.Cells(7).Text), "HH:mm")

                strAux1 = CType(linha.Cells(14).FindControl("dropConfirmacao"), DropDownList).SelectedValue()
                If ValidaMesAberto(CDate(FormataStrData(Left(linha.Cells(4).Text, 10), "#")), CDate(FormataStrData(Left(linha.Cells(4).Text, 10), "#")), msgAux) = 2 Then
                    lblMsg.Text = "Não pode alterar dados em meses fechados."
                    lblMsg.Visible = True
                    sender.SelectedValue = strAux2
                    Exit Sub
                End If

            End If


            ' FaltaAutomatica with True tests the old code: codes it flags may not be changed away
            ' from.
            If FaltaAutomatica(strAux2, True) Then
                lblMsg.Text = "Não pode alterar o código de falta '" & strAux2 & "'. (Código processado pela aplicação.)"
                lblMsg.Visible = True
                sender.selectedValue = strAux2
                Exit Sub
            End If
            ' A non-zero selection sets a code; "0" takes the clearing branch further down.
            If CType(linha.Cells(linha.Cells.Count - 2).FindControl("dropFaltas"), DropDownList).SelectedValue() <> "0" Then
                ' The new code is tested with False. The dropdown is only reset when there was an
                ' old code to restore.
                If FaltaAutomatica(CInt(Val(strAux)), False) Then
                    lblMsg.Text = "Não pode inserir o código de falta '" & strAux & "'. (Código processado pela aplicação.)"
                    lblMsg.Visible = True
                    If strAux2 <> 0 Then
                        sender.SelectedValue = strAux2
                    End If
                    Exit Sub
                End If


                ' The Faltas.UnidadeTempo of the new code chooses the path, with 0 as the
                ' fallback. Only 1 takes the branch that may merge records.
                x = LerCampoTabela("Faltas", "UnidadeTempo", "CodigoFalta=" & strAux, 0)
                If x = 1 Then

                    dtAux = FastExecReader("Select Horas From HorasEmpregado " & _
                            "WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado=" & lngNumeroEmpregado & _
                            " And HorasEmpregado.Data=" & strHoras)

                    If dtAux.Rows.Count > 0 Then
                        ' With several type-1 records on the same day, the others (different
                        ' DataInicio) are deleted and the remaining one gets the code and the
                        ' Horas value. With one record only the code is written; with none nothing
                        ' is written.
                        If dtAux.Rows.Count > 1 Then

                            lerHorarioIniFimHoras(lngNumeroEmpregado, data, dataChegada, dataAux, dataSaida, confirmacao, Weekday(data), 0, nRegPointer)

                            FastExecNonQuery("Delete From HorasEmpregado " & _
                              " WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado = " & lngNumeroEmpregado & _
                              " AND HorasEmpregado.Data = " & strHoras & _
                              " AND HorasEmpregado.DataInicio <> " & strDia)
                            strSql = Format(dataSaida, "HH:mm")
                            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                                ' On SQL Server the time gets a date prefix so the value is a full
                                ' date-time literal. The other provider receives only "HH:mm".
                                strSql = "1899-12-30 " & strSql

                            End If

                            FastExecNonQuery("UPDATE HorasEmpregado SET CodigoFalta=" & strAux & ", Horas='" & strSql & "', RegistadoPor=" & login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now()) & "' WHERE HorasEmpregado.TipoHora=1 And " & _
                            "HorasEmpregado.NumeroEmpregado=" & lngNumeroEmpregado & " And HorasEmpregado.DataInicio=" & strDia)

                        Else

                            FastExecNonQuery("UPDATE HorasEmpregado SET CodigoFalta=" & strAux & ", RegistadoPor=" & login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now()) & "' " & _
                            "WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado=" & lngNumeroEmpregado & " And HorasEmpregado.DataInicio=" & strDia)

                        End If

                    End If
                    dtAux.Clear()

                ElseIf strAux1 = "" Or strAux1 = "0" Then

                    ' Any other UnidadeTempo updates the code only while the confirmation is blank
                    ' or "0"; confirmed records are refused below.
                    FastExecNonQuery("UPDATE HorasEmpregado SET CodigoFalta=" & strAux & ", RegistadoPor=" & login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now()) & "' " & _
                    "WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado=" & lngNumeroEmpregado & " And HorasEmpregado.DataInicio=" & strDia)
                    dtAux = FastExecReader("Select Horas From HorasEmpregado " & _
                            "WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado=" & lngNumeroEmpregado & _
                            " And HorasEmpregado.Data=" & strHoras)


                    If dtAux.Rows.Count = 1 Then

                    End If
                Else
                    ' The message says "não" only for confirmation "2". The old code is put back
                    ' into the dropdown.
                    lblMsg.Text = "Não pode alterar faltas " & IIf(strAux1 = "2", "não ", "") & "Confirmadas."
                    sender.selectedValue = strAux2

                    lblMsg.Visible = True
                End If

            Else

                ' Clearing needs a blank confirmation. A record whose day is after now is deleted.
                ' Today or earlier keeps the record and sets CodigoFalta to Null; today's date at
                ' midnight is earlier than Now, so it takes the update path.
                If strAux1 = "" Then
                    If data > Now() Then
                        FastExecNonQuery("Delete From HorasEmpregado " & _
                         " WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado = " & lngNumeroEmpregado & _
                         " AND HorasEmpregado.DataInicio = " & strDia)
                    Else



                        FastExecNonQuery("UPDATE HorasEmpregado SET CodigoFalta=Null, RegistadoPor=" & login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now()) & "' " & _
                            "WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado=" & lngNumeroEmpregado & " And HorasEmpregado.DataInicio=" & strDia)
                    End If

                Else
                    lblMsg.Text = "Não pode alterar faltas " & IIf(strAux1 = "2", "não ", "") & "Confirmadas."
                    sender.selectedValue = strAux2

                    lblMsg.Visible = True
                End If

            End If

            strCentroCusto = lblSqlFiltro.Text
            CentroCustoCategoria = lblSqlFiltroCentroCusto.Text & IIf(lblSqlFiltroCategoria.Text <> "", " And ", "") & lblSqlFiltroCategoria.Text
            ' This is the same filter construction as in dropExtras_SelectedIndexChanged, narrowed
            ' to the edited employee.
            CentroCustoCategoria = CentroCustoCategoria & " And " & strCentroCusto & IIf(strCentroCusto = "", "", " And ") & " NumeroEmpregado = " & lngNumeroEmpregado
            CarregaGrelhaPessoal(CentroCustoCategoria, False)
            ' Both grids are reloaded even after a refusal, so the screen reflects the stored
            ' data.
            CarregaGrelhaFaltasExtrasPonto()
        Catch ex As Exception
            lblMsg.ForeColor = System.Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try


    End Sub


    ''' <summary>
    ''' Fills a confirmation dropdown once, then preselects the confirmation stored in the row. This
    ''' handler has no Try block.
    ''' </summary>
    Protected Sub DropConfirmacao_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim i As Integer
        Dim dtAux As New DataTable
        'so faz uma ves O load
        If sender.Items.Count() <> 0 Then Exit Sub

        Dim linha As GridViewRow = sender.parent.parent


        Dim strSql As String
        Dim strConfirmado As String
        If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
            ' An empty cell renders as &nbsp;, which matches no code, so nothing is preselected
            ' for it.
            strConfirmado = linha.Cells(8).Text
        Else
            strConfirmado = linha.Cells(9).Text

        End If
        ' Builds a blank entry plus the CaracteristicasTipoTabelas entries of the groups with
        ' TipoObjecto 46. The Contador column becomes both the text prefix and the value.
        strSql = "Select '' As Confirmacao, '' As Descricao From Faltas " & _
            "Union " & _
            "SELECT CaracteristicasTipoTabelas.Contador As Confirmacao, CaracteristicasTipoTabelas.Descricao " & _
             "FROM (CaracteristicasGrupos INNER JOIN CaracteristicasTipo ON CaracteristicasGrupos.Codigo = CaracteristicasTipo.Grupo) " & _
             "INNER JOIN CaracteristicasTipoTabelas ON CaracteristicasTipo.CodigoCaracteristica = CaracteristicasTipoTabelas.CodigoCaracteristica " & _
             "Where CaracteristicasGrupos.TipoObjecto = 46 " & _
             "ORDER BY Confirmacao"

        dtAux = FastExecReader(strSql)

        For i = 0 To dtAux.Rows.Count - 1
            If dtAux.Rows(i).Item("Descricao") = "" Then
                sender.Items.Add(New ListItem("", ""))
            Else
                sender.Items.Add(New ListItem(dtAux.Rows(i).Item("Confirmacao") & "-" & Left(dtAux.Rows(i).Item("Descricao"), 40), dtAux.Rows(i).Item("Confirmacao")))
                ' Preselection happens right after the matching item is added, so the value
                ' already exists in the list. FindControl by ID within the row returns this
                ' dropdown.
                If strConfirmado <> "" AndAlso CStr(dtAux.Rows(i).Item("Confirmacao")) = strConfirmado Then
                    If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
                        CType(linha.Cells(8).FindControl("DropConfirmacao"), DropDownList).SelectedValue = strConfirmado
                    Else
                        CType(linha.Cells(9).FindControl("DropConfirmacao"), DropDownList).SelectedValue = strConfirmado
                    End If

                End If
            End If

        Next

    End Sub

End Class
