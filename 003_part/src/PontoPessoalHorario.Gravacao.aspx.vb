' A web page that lets a user fill in parameters for a saved filter, store per-employee grid
' options, and apply an absence or a schedule to the checked days of one month. The filter routine
' reads the filter's rows and shows up to six label/input pairs plus one search button, based on
' each parameter row's position. The options handler writes four settings to
' OpcoesFiltrosLinhasValores for the filter in txtFiltro and the employee held in
' Session("NumeroEmpregado"), then reloads the grid. The save handler walks days 1 to 31, asks
' ChkDia which are ticked, and for each one deletes and re-inserts HorasEmpregado rows for the
' employee chosen in cboNumeroEmpregado2.
Partial Public Class PontoPessoalHorario
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the filter's SQL and sets up the parameter inputs. It returns strResult, which stays an
    ''' empty string on every path, so callers get their effect only through the page controls.
    ''' </summary>
    Function imputFiltro(ByVal Filtro As Integer, ByVal intEsta_Opcao As Integer) As String
        Dim strSQL As String
        Dim dtFiltro As New DataTable

        Dim i As Integer = 1
        Dim intConta As Integer = 0

        ' The result must have the columns Valor, Descricao, DescricaoOperador, ValorFiltro and
        ' Tipo, which the loop below reads by name.
        strSQL = LordaVex.FuncoesWeb.CriaSqlFiltro(Filtro)
        dtFiltro = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)
        Dim strResult As String = ""
        If dtFiltro.Rows.Count = 0 Then
            lblMsg.Text = "O filtro não tem nenhuma linha."
            lblMsg.Visible = True
        Else
            '************************************ DEFINE CAMPOS OCULTOS ************************************
            LabelValor1.Visible = False
            txtFiltroValor1.Visible = False
            txtFiltroData1.Visible = False
            LabelValor2.Visible = False
            txtFiltroValor2.Visible = False
            txtFiltroData2.Visible = False
            LabelValor3.Visible = False
            txtFiltroValor3.Visible = False
            txtFiltroData3.Visible = False
            LabelValor4.Visible = False
            txtFiltroValor4.Visible = False
            txtFiltroData4.Visible = False
            LabelValor5.Visible = False
            txtFiltroValor5.Visible = False
            txtFiltroData5.Visible = False
            LabelValor6.Visible = False
            txtFiltroValor6.Visible = False
            txtFiltroData6.Visible = False

            ' All four search buttons start hidden; exactly one is shown again after the loop.
            Pesquisar3.Visible = False
            Pesquisar4.Visible = False
            Pesquisar5.Visible = False
            Pesquisar6.Visible = False

            '************************************ MOSTRAR LINHAS ********************************************
            i = 1
            While i <= dtFiltro.Rows.Count
                ' A row with a null Valor is neither shown nor counted in intConta.
                If IsDBNull(dtFiltro.Rows(i - 1).Item("Valor")) = False Then
                    If CType(dtFiltro.Rows(i - 1).Item("Valor"), String) = "?" Then 'se linha não é fixa
                        Dim strDescricao As String
                        If IsDBNull(dtFiltro.Rows(i - 1).Item("Descricao")) Then
                            strDescricao = ""
                        Else
                            strDescricao = CType(dtFiltro.Rows(i - 1).Item("Descricao"), String)
                        End If
                        Dim strDescricaoOperador As String
                        If IsDBNull(dtFiltro.Rows(i - 1).Item("DescricaoOperador")) Then
                            strDescricaoOperador = ""
                        Else
                            strDescricaoOperador = LordaVex.FuncoesWeb.StrTran(CType(dtFiltro.Rows(i - 1).Item("DescricaoOperador"), String), "Semelhante", "", 0, 0)
                        End If
                        Dim strValorFiltro As String
                        If IsDBNull(dtFiltro.Rows(i - 1).Item("ValorFiltro")) Then
                            strValorFiltro = ""
                        Else
                            strValorFiltro = "" & CType(dtFiltro.Rows(i - 1).Item("ValorFiltro"), String)
                        End If

                        ' The slot is picked by the row's position i, not by how many editable
                        ' rows came before it. For example, if row 1 is fixed and rows 2 and 3 are
                        ' "?", slots 2 and 3 are shown, slot 1 stays hidden, and intConta ends at
                        ' 2. Editable rows past the sixth get no slot but are still counted.
                        If i = 1 Then
                            ' Tipo 2 uses the date box; any other value, and any text that Val
                            ' reads as 0, uses the plain value box.
                            If Val(dtFiltro.Rows(i - 1).Item("Tipo")) = 2 Then
                                txtFiltroData1.Visible = True
                                txtFiltroData1.Text = strValorFiltro
                            Else
                                txtFiltroValor1.Visible = True
                                txtFiltroValor1.Text = strValorFiltro
                            End If
                            LabelValor1.Visible = True
                            LabelValor1.Text = strDescricao & " " & strDescricaoOperador & ":"
                            ' Focus goes to the value box of slot 1 even when that row uses the
                            ' date box instead.
                            txtFiltroValor1.Focus()
                        ElseIf i = 2 Then
                            If Val(dtFiltro.Rows(i - 1).Item("Tipo")) = 2 Then
                                txtFiltroData2.Visible = True
                                txtFiltroData2.Text = strValorFiltro
                            Else
                                txtFiltroValor2.Visible = True
                                txtFiltroValor2.Text = strValorFiltro
                            End If
                            LabelValor2.Visible = True
                            LabelValor2.Text = strDescricao & " " & strDescricaoOperador & ":"
                        ElseIf i = 3 Then
                            If Val(dtFiltro.Rows(i - 1).Item("Tipo")) = 2 Then
                                txtFiltroData3.Visible = True
                                txtFiltroData3.Text = strValorFiltro
                            Else
                                txtFiltroValor3.Visible = True
                                txtFiltroValor3.Text = strValorFiltro
                            End If
                            LabelValor3.Visible = True
                            LabelValor3.Text = strDescricao & " " & strDescricaoOperador & ":"
                        ElseIf i = 4 Then
                            If Val(dtFiltro.Rows(i - 1).Item("Tipo")) = 2 Then
                                txtFiltroData4.Visible = True
                                txtFiltroData4.Text = strValorFiltro
                            Else
                                txtFiltroValor4.Visible = True
                                txtFiltroValor4.Text = strValorFiltro
                            End If
                            LabelValor4.Visible = True
                            LabelValor4.Text = strDescricao & " " & strDescricaoOperador & ":"
                        ElseIf i = 5 Then
                            If Val(dtFiltro.Rows(i - 1).Item("Tipo")) = 2 Then
                                txtFiltroData5.Visible = True
                                txtFiltroData5.Text = strValorFiltro
                            Else
                                txtFiltroValor5.Visible = True
                                txtFiltroValor5.Text = strValorFiltro
                            End If
                            LabelValor5.Visible = True
                            LabelValor5.Text = strDescricao & " " & strDescricaoOperador & ":"
                        ElseIf i = 6 Then
                            If Val(dtFiltro.Rows(i - 1).Item("Tipo")) = 2 Then
                                txtFiltroData6.Visible = True
                                txtFiltroData6.Text = strValorFiltro
                            Else
                                txtFiltroValor6.Visible = True
                                txtFiltroValor6.Text = strValorFiltro
                            End If
                            LabelValor6.Visible = True
                            LabelValor6.Text = strDescricao & " " & strDescricaoOperador & ":"
                        End If
                        intConta += 1
                    End If
                End If

                i += 1
            End While
            ' After the loop, i equals Rows.Count + 1, so the branches after the first test use
            ' the row count, not intConta. Five editable rows give intConta 5 and i 6, which shows
            ' Pesquisar5. Seven rows with four editable give i 8, which shows Pesquisar6.
            If intConta <= 3 Then
                Pesquisar3.Visible = True
            ElseIf i = 5 Then
                Pesquisar4.Visible = True
            ElseIf i = 6 Then
                Pesquisar5.Visible = True
            Else
                Pesquisar6.Visible = True
            End If
        End If

        Return strResult
    End Function


    ''' <summary>
    ''' Encodes the fixed text as UTF-8 Base64, puts it in the note query argument and registers a
    ''' startup script that opens ViewNotes.aspx in a 400x250 pop-up. The script key "Notas" lets it
    ''' register once per page type.
    ''' </summary>
    Protected Sub txtNotas()
        ' With Resume Next, any error continues at the following statement instead of stopping the
        ' method.
        On Error GoTo ProcError

        Dim strNota As String = "teste"
        Dim buffer() As Byte = System.Text.Encoding.UTF8.GetBytes(strNota)
        Dim strNotaBase64 As String = Convert.ToBase64String(buffer)
        Dim strUrl As String = "ViewNotes.aspx?note=" & strNotaBase64
        ClientScript.RegisterStartupScript(Me.GetType(), "Notas", "window.open('" & strUrl & "', 'Notas', 'status=1,width=400,height=250');", True)
        Exit Sub

ProcError:
        Resume Next
    End Sub

    ''' <summary>
    ''' Does nothing when the rows-per-page box is empty. Otherwise it runs four separate UPDATEs
    ''' against the same filter and employee row. Val turns non-numeric text into 0 before it is
    ''' concatenated into the SQL.
    ''' </summary>
    Protected Sub btnGravarOpoes_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnGravarOpoes.Click
        If txtLinhasPagina.Text <> "" Then
            LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.LinhasPagina = " & Val(txtLinhasPagina.Text) & _
                         " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado"))
            ' The grid's page size is set here before the reload, so the new size takes effect
            ' right away.
            grdDados.PageSize = CInt(Val(txtLinhasPagina.Text))
            LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.PaginacaoPosicao = " & Val(cboPaginacaoPosicao.SelectedValue) & _
             " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado"))
            LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.PaginacaoTipo = " & Val(cboPaginacaoTipo.SelectedValue) & _
             " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado"))
            LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.Grelha = " & Val(cboGrelha.SelectedValue) & _
             " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado"))
            CarregaGrelha(0, Date.MinValue, False, False)
        End If
    End Sub

    Protected Sub grdDados_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDados.SelectedIndexChanged
        CarregaEdicao2(True)
    End Sub

    ''' <summary>
    ''' A ticked day gets either an absence (intFalta) or a schedule (intHorario). When both lists
    ''' have a selection, the absence wins because it is tested first. The month comes from
    ''' txtDataVigor, and any exception ends the whole loop in the Catch.
    ''' </summary>
    Protected Sub btnGravar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGravar2.Click
        Dim dtInicio As Date
        Dim dtFim As Date
        Dim strData As String

        Dim strDiaMes(6) As String

        Dim intMes As Integer
        Dim intAno As Integer
        Dim intDia As Integer
        Dim intFalta As Integer
        Dim intHorario As Integer
        Dim dtMarca6 As Date
        Dim dtMarca7 As Date
        Dim totalH As Date
        Dim strHora As String
        Dim strCharSeparador As String
        Dim blnTemDia As Boolean = False

        Try
            intFalta = CInt(Val(cboFalta2.SelectedValue))
            intHorario = CInt(Val(cboHorario2.SelectedValue))
            ' When neither list has a selection, nothing is written.
            If intFalta = 0 And intHorario = 0 Then
                lblMsg.ForeColor = System.Drawing.Color.Blue
                lblMsg.Text = "seleccione um horário ou uma Ausência."
                lblMsg.Visible = True
                Exit Sub
            End If

            ' Date literals are wrapped in single quotes when the connection string names the
            ' sqloledb provider, and in "#" otherwise.
            If InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") Then ' Ver provider da LigaCao
                strCharSeparador = "'"
            Else
                strCharSeparador = "#"
            End If

            ' Only the first 10 characters are read. This value is only turned into a .NET Date to
            ' get the year and month, so the "#" delimiter here never reaches SQL.
            strData = Mid(txtDataVigor.Text, 1, 10)
            strData = LordaVex.FuncoesWeb.FormataStrData(strData, "#")

            dtInicio = CType(strData, Date)
            dtFim = LordaVex.FuncoesWeb.UltimoDiaMes(dtInicio)

            intAno = Year(dtInicio)
            intMes = Month(dtInicio)
            intDia = 1
            ' The loop always runs for days 1 to 31, whatever the month's length. A ticked day
            ' that does not exist in the month, such as 31 in a 30-day month, makes the conversion
            ' below throw, so the Catch logs it and no later day is processed.
            Do
                Dim strAno As String
                Dim strMes As String
                Dim strDia As String
                If ChkDia(intDia) > 0 Then
                    blnTemDia = True
                    strAno = CType(intAno, String)
                    strMes = CType(intMes, String)
                    strDia = CType(intDia, String)

                    ' Builds an unpadded year-month-day string; for example, month 3 and day 5
                    ' give "yyyy-3-5".
                    dtInicio = CType(strAno & "-" & strMes & "-" & strDia, Date)
                    Dim strData2 As String = LordaVex.FuncoesWeb.FormataStrData(CStr(dtInicio), strCharSeparador)

                    If intFalta >= 1 Then
                        ' Both marks start at the chosen day and are passed to CalcHorasTrabalho2.
                        ' Whatever values they hold after that call are what the second delete,
                        ' the lookup and the insert use as start and end.
                        dtMarca6 = dtInicio
                        dtMarca7 = dtInicio
                        totalH = LordaVex.FuncoesWeb.CalcHorasTrabalho2(CLng(cboNumeroEmpregado2.SelectedValue), dtInicio, dtMarca6, dtMarca7)

                        ' When the computed total is midnight (zero hours), the stored hours
                        ' default to "8:00:00 AM". Otherwise the total is written in 24-hour HH:mm
                        ' form.
                        If totalH = #12:00:00 AM# Then
                            strHora = "8:00:00 AM"
                        Else
                            strHora = Format(totalH, "HH:mm")
                        End If
                        ' For SQL Server, the time is prefixed with 1899-12-30, the zero day of
                        ' OLE Automation dates, so the column holds only a time of day.
                        If InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") Then
                            strHora = "1899-12-30 " & strHora
                        End If

                        'ja nao sao mostrados no calendario, para ja sao apagados
                        Dim sql As String = "Delete From HorasEmpregado Where TipoHora=1 And (Validado=2 Or CodigoFalta Is Null)" & _
                        " And NumeroEmpregado = " & CLng(cboNumeroEmpregado2.SelectedValue) & " And DataInicio = " & strData2
                        ' Rows that are validated (Validado other than 2) and carry an absence
                        ' code survive both deletes.
                        LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sql)
                        sql = "Delete From HorasEmpregado Where TipoHora=1 And (Validado=2 Or CodigoFalta Is Null)" & _
                        " And NumeroEmpregado = " & CLng(cboNumeroEmpregado2.SelectedValue) & " And DataInicio = " & LordaVex.FuncoesWeb.FormataStrData(CStr(dtMarca6), strCharSeparador)
                        ' The second delete uses the start mark, which can differ from the day
                        ' itself once CalcHorasTrabalho2 has run.
                        LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sql)

                        ' The new row is stored with Validado 2, the logged-in user as
                        ' RegistadoPor, and the current time as a quoted string.
                        sql = "INSERT INTO HorasEmpregado (NumeroEmpregado, TipoHora, Data, DataInicio, DataFim, Horas, CodigoFalta, RegistadoPor, RegistadoEm, Validado) " & _
                        " VALUES (" & CLng(cboNumeroEmpregado2.SelectedValue) & ", 1, " & strData2 & ", " & LordaVex.FuncoesWeb.FormataStrData(CStr(dtMarca6), strCharSeparador) & ", " & _
                        LordaVex.FuncoesWeb.FormataStrData(CStr(dtMarca7), strCharSeparador) & ", " & strCharSeparador & strHora & strCharSeparador & ", " & intFalta & ", " & login.NumeroEmpregado & ", '" & _
                        LordaVex.FuncoesWeb.DataInglesaString(Now) & "', 2)"
                        ' The insert runs only when the lookup on the start mark gives 0. A
                        ' surviving validated absence at that start therefore blocks a second row.
                        ' A lookup result that CDbl cannot convert throws and ends the loop.
                        If CDbl(LordaVex.FuncoesWeb.LerCampoTabela("HorasEmpregado", "CodigoFalta", "TipoHora=1 And NumeroEmpregado=" & CLng(cboNumeroEmpregado2.SelectedValue) & " And DataInicio=" & LordaVex.FuncoesWeb.FormataStrData(CStr(dtMarca6), strCharSeparador), "0")) = 0 Then

                            LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sql)
                        End If
                    ElseIf intHorario >= 1 Then
                        ' The schedule branch clears that day's rows by the Data column rather
                        ' than DataInicio, then lets InserirHorarioEmpregado create the new ones.
                        Dim sql As String = "Delete From HorasEmpregado Where TipoHora=1 And (Validado=2 Or CodigoFalta Is Null)" & _
                        " And NumeroEmpregado = " & CLng(cboNumeroEmpregado2.SelectedValue) & " And Data = " & strData2
                        LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sql)

                        intHorario = CInt(Val(cboHorario2.SelectedValue))

                        LordaVex.FuncoesWeb.InserirHorarioEmpregado(CLng(cboNumeroEmpregado2.SelectedValue), dtInicio, intHorario, 0, False)
                    End If
                End If
                intDia += 1
            Loop While intDia <= 31

            ' This message appears only when no day was ticked. A successful run shows no message.
            If blnTemDia = False Then
                lblMsg.ForeColor = System.Drawing.Color.Blue
                lblMsg.Text = "Nenhum dia seleccionado."
                lblMsg.Visible = True
                Exit Sub
            End If
        Catch ex As Exception
            ' The exception is logged with code 0 and its message, and the user sees no error
            ' text.
            LordaVex.FuncoesWeb.RegistaErro(0, "cboHorario_TextChanged ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the day number when that day's checkbox is ticked and 0 otherwise. Any argument
    ''' outside 1 to 31 also returns 0, and the caller treats any value above 0 as selected.
    ''' </summary>
    Protected Function ChkDia(ByVal intDia As Integer) As Integer
        ChkDia = 0
        If intDia = 1 Then
            If ChkDia1.Checked Then ChkDia = intDia
        ElseIf intDia = 2 Then
            If ChkDia2.Checked Then ChkDia = intDia
        ElseIf intDia = 3 Then
            If ChkDia3.Checked Then ChkDia = intDia
        ElseIf intDia = 4 Then
            If ChkDia4.Checked Then ChkDia = intDia
        ElseIf intDia = 5 Then
            If ChkDia5.Checked Then ChkDia = intDia
        ElseIf intDia = 6 Then
            If ChkDia6.Checked Then ChkDia = intDia
        ElseIf intDia = 7 Then
            If ChkDia7.Checked Then ChkDia = intDia
        ElseIf intDia = 8 Then
            If ChkDia8.Checked Then ChkDia = intDia
        ElseIf intDia = 9 Then
            If ChkDia9.Checked Then ChkDia = intDia
        ElseIf intDia = 10 Then
            If ChkDia10.Checked Then ChkDia = intDia
        ElseIf intDia = 11 Then
            If ChkDia11.Checked Then ChkDia = intDia
        ElseIf intDia = 12 Then
            If ChkDia12.Checked Then ChkDia = intDia
        ElseIf intDia = 13 Then
            If ChkDia13.Checked Then ChkDia = intDia
        ElseIf intDia = 14 Then
            If ChkDia14.Checked Then ChkDia = intDia
        ElseIf intDia = 15 Then
            If ChkDia15.Checked Then ChkDia = intDia
        ElseIf intDia = 16 Then
            If ChkDia16.Checked Then ChkDia = intDia
        ElseIf intDia = 17 Then
            If ChkDia17.Checked Then ChkDia = intDia
        ElseIf intDia = 18 Then
            If ChkDia18.Checked Then ChkDia = intDia
        ElseIf intDia = 19 Then
            If ChkDia19.Checked Then ChkDia = intDia
        ElseIf intDia = 20 Then
            If ChkDia20.Checked Then ChkDia = intDia
        ElseIf intDia = 21 Then
            If ChkDia21.Checked Then ChkDia = intDia
        ElseIf intDia = 22 Then
            If ChkDia22.Checked Then ChkDia = intDia
        ElseIf intDia = 23 Then
            If ChkDia23.Checked Then ChkDia = intDia
        ElseIf intDia = 24 Then
            If ChkDia24.Checked Then ChkDia = intDia
        ElseIf intDia = 25 Then
            If ChkDia25.Checked Then ChkDia = intDia
        ElseIf intDia = 26 Then
            If ChkDia26.Checked Then ChkDia = intDia
        ElseIf intDia = 27 Then
            If ChkDia27.Checked Then ChkDia = intDia
        ElseIf intDia = 28 Then
            If ChkDia28.Checked Then ChkDia = intDia
        ElseIf intDia = 29 Then
            If ChkDia29.Checked Then ChkDia = intDia
        ElseIf intDia = 30 Then
            If ChkDia30.Checked Then ChkDia = intDia
        ElseIf intDia = 31 Then
            If ChkDia31.Checked Then ChkDia = intDia
        End If
    End Function
End Class
