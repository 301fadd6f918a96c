Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class PontoPessoalHorario
    Inherits System.Web.UI.Page

    Protected Sub ChkDiaCor(ByVal intDia As Integer, ByVal lngCor As Long)
        If intDia = 1 Then
            ChkDia1.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 2 Then
            ChkDia2.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 3 Then
            ChkDia3.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 4 Then
            ChkDia4.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 5 Then
            ChkDia5.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 6 Then
            ChkDia6.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 7 Then
            ChkDia7.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 8 Then
            ChkDia8.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 9 Then
            ChkDia9.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 10 Then
            ChkDia10.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 11 Then
            ChkDia11.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 12 Then
            ChkDia12.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 13 Then
            ChkDia13.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 14 Then
            ChkDia14.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 15 Then
            ChkDia15.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 16 Then
            ChkDia16.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 17 Then
            ChkDia17.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 18 Then
            ChkDia18.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 19 Then
            ChkDia19.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 20 Then
            ChkDia20.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 21 Then
            ChkDia21.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 22 Then
            ChkDia22.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 23 Then
            ChkDia23.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 24 Then
            ChkDia24.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 25 Then
            ChkDia25.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 26 Then
            ChkDia26.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 27 Then
            ChkDia27.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 28 Then
            ChkDia28.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 29 Then
            ChkDia29.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 30 Then
            ChkDia30.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        ElseIf intDia = 31 Then
            ChkDia31.ForeColor = IIf(lngCor = 255, Color.Red, Color.Black)
        End If
    End Sub

    Protected Sub ChkDiaEdit(ByVal intDia As Integer, ByVal blnOpcao As Boolean)
        If intDia = 1 Then
            ChkDia1.Checked = blnOpcao
        ElseIf intDia = 2 Then
            ChkDia2.Checked = blnOpcao
        ElseIf intDia = 3 Then
            ChkDia3.Checked = blnOpcao
        ElseIf intDia = 4 Then
            ChkDia4.Checked = blnOpcao
        ElseIf intDia = 5 Then
            ChkDia5.Checked = blnOpcao
        ElseIf intDia = 6 Then
            ChkDia6.Checked = blnOpcao
        ElseIf intDia = 7 Then
            ChkDia7.Checked = blnOpcao
        ElseIf intDia = 8 Then
            ChkDia8.Checked = blnOpcao
        ElseIf intDia = 9 Then
            ChkDia9.Checked = blnOpcao
        ElseIf intDia = 10 Then
            ChkDia10.Checked = blnOpcao
        ElseIf intDia = 11 Then
            ChkDia11.Checked = blnOpcao
        ElseIf intDia = 12 Then
            ChkDia12.Checked = blnOpcao
        ElseIf intDia = 13 Then
            ChkDia13.Checked = blnOpcao
        ElseIf intDia = 14 Then
            ChkDia14.Checked = blnOpcao
        ElseIf intDia = 15 Then
            ChkDia15.Checked = blnOpcao
        ElseIf intDia = 16 Then
            ChkDia16.Checked = blnOpcao
        ElseIf intDia = 17 Then
            ChkDia17.Checked = blnOpcao
        ElseIf intDia = 18 Then
            ChkDia18.Checked = blnOpcao
        ElseIf intDia = 19 Then
            ChkDia19.Checked = blnOpcao
        ElseIf intDia = 20 Then
            ChkDia20.Checked = blnOpcao
        ElseIf intDia = 21 Then
            ChkDia21.Checked = blnOpcao
        ElseIf intDia = 22 Then
            ChkDia22.Checked = blnOpcao
        ElseIf intDia = 23 Then
            ChkDia23.Checked = blnOpcao
        ElseIf intDia = 24 Then
            ChkDia24.Checked = blnOpcao
        ElseIf intDia = 25 Then
            ChkDia25.Checked = blnOpcao
        ElseIf intDia = 26 Then
            ChkDia26.Checked = blnOpcao
        ElseIf intDia = 27 Then
            ChkDia27.Checked = blnOpcao
        ElseIf intDia = 28 Then
            ChkDia28.Checked = blnOpcao
        ElseIf intDia = 29 Then
            ChkDia29.Checked = blnOpcao
        ElseIf intDia = 30 Then
            ChkDia30.Checked = blnOpcao
        ElseIf intDia = 31 Then
            ChkDia31.Checked = blnOpcao
        End If
    End Sub


    ''' <summary>
    ''' Each checkbox shows or hides its own label and dropdown pair, so only the schedule and
    ''' absence choices that are ticked appear in the edit area.
    ''' </summary>
    Protected Sub btnGravarOpoes2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnGravarOpoes2.Click
        RotuloHorario2.Visible = ChkHorarios.Checked
        cboHorario2.Visible = ChkHorarios.Checked
        RotuloFalta2.Visible = ChkAusencias.Checked
        cboFalta2.Visible = ChkAusencias.Checked
    End Sub

    ''' <summary>
    ''' Cancelling only hides the edit panel. Nothing that was typed into it is cleared or saved
    ''' here.
    ''' </summary>
    Protected Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        pnlEdit2.Visible = False
    End Sub

    ''' <summary>
    ''' A schedule and an absence exclude each other, so choosing a schedule clears the absence.
    ''' Setting Text in code does not raise the other control's TextChanged, so the two handlers do
    ''' not keep clearing each other.
    ''' </summary>
    Protected Sub cboHorario2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboHorario2.TextChanged
        cboFalta2.Text = ""
    End Sub

    ''' <summary>
    ''' This mirrors cboHorario2_TextChanged: choosing an absence clears the schedule.
    ''' </summary>
    Protected Sub cboFalta2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFalta2.TextChanged
        cboHorario2.Text = ""
    End Sub


    ''' <summary>
    ''' The button works as a toggle for all 31 day boxes, and only the value of ChkDia(1) decides
    ''' which way it goes. When that value is 0, every box is checked; any other value clears every
    ''' box.
    ''' </summary>
    Protected Sub btnActivarDias_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnActivarDias.Click
        Dim intI As Integer

        If ChkDia(1) = 0 Then
            For intI = 1 To 31
                ChkDiaEdit(intI, True)
            Next
        Else
            For intI = 1 To 31
                ChkDiaEdit(intI, False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The button swaps the employee list order between "Nome" and "NumeroEmpregado" and keeps the
    ''' choice in lblIndex. Any other label text becomes "Nome". The lists are then reloaded with
    ''' the current employee number, and an empty selection reaches CarregaCombosPessoal as 0
    ''' through Val.
    ''' </summary>
    Protected Sub btnIndex_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnIndex.Click
        If lblIndex.Text = "Nome" Then
            lblIndex.Text = "NumeroEmpregado"
        Else
            lblIndex.Text = "Nome"
        End If

        CarregaCombosPessoal(lblIndex.Text, CLng(Val(cboNumeroEmpregado.SelectedValue)))
    End Sub

    ''' <summary>
    ''' This works like btnIndex_Click but keeps the employee chosen in cboNumeroEmpregado2. Both
    ''' buttons share lblIndex, so pressing either one changes the order used by both.
    ''' </summary>
    Protected Sub btnIndex2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnIndex2.Click
        If lblIndex.Text = "Nome" Then
            lblIndex.Text = "NumeroEmpregado"
        Else
            lblIndex.Text = "Nome"
        End If

        CarregaCombosPessoal(lblIndex.Text, CLng(Val(cboNumeroEmpregado2.SelectedValue)))
    End Sub

#Region "TabelasAuxiliares"

    ''' <summary>
    ''' Opens the auxiliary-table editor in its full mode, which rebuilds the table list rather than
    ''' only refreshing it.
    ''' </summary>
    Protected Sub btnTotais_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnTotais.Click
        CarregaEdicaoTabelaAuxiliares(False)
    End Sub

    ''' <summary>
    ''' With refrescar True, used after the table changes, the grid is reloaded, the code and
    ''' description boxes are cleared, and the extra fields and btnCor show only for Horarios. With
    ''' False, the table list is rebound first, and that selects Horarios. The labels "Abreviatura:"
    ''' and "Cor:" are set only in the False path, so the refresh path relies on an earlier full
    ''' load having set them.
    ''' </summary>
    Private Sub CarregaEdicaoTabelaAuxiliares(ByVal refrescar As Boolean)
        If refrescar Then
            CarregaGrelhaTabelaAuxiliar()
            txtCodigoTabelaAuxiliar.Text = ""
            txtDescricaoTabelaAuxiliar.Text = ""
            ' The grid is reloaded above before these flags are set, so both follow the same newly
            ' selected table.
            RotuloCpo3.Visible = cboTabela.SelectedValue = "Horarios"
            txtcpo3.Visible = cboTabela.SelectedValue = "Horarios"
            RotuloCpo4.Visible = cboTabela.SelectedValue = "Horarios"
            txtcpo4.Visible = cboTabela.SelectedValue = "Horarios"
            btnCor.Visible = cboTabela.SelectedValue = "Horarios"
        Else
            ' The main grid is hidden while the auxiliary panel is shown.
            grdDados.Visible = False
            CarregaCombosTabelasAuxiliares()
            CarregaGrelhaTabelaAuxiliar()
            pnlTabelasAuxiliares.Visible = True
            ' CarregaCombosTabelasAuxiliares has just selected Horarios, so this branch runs
            ' whenever that binding succeeded. This path only turns the fields on, never off.
            If cboTabela.SelectedValue = "Horarios" Then
                RotuloCpo3.Visible = True
                txtcpo3.Visible = True
                RotuloCpo3.Text = "Abreviatura:"
                RotuloCpo4.Visible = True
                txtcpo4.Visible = True
                RotuloCpo4.Text = "Cor:"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The list holds at most the Turnos and Horarios rows registered for the current option
    ''' (intEsta_Opcao), sorted by description. The Tabela column gives each item's value, and the
    ''' code elsewhere compares that value with "Turnos" and "Horarios".
    ''' </summary>
    Private Sub CarregaCombosTabelasAuxiliares()
        Dim strSql As String = "SELECT Tabela, Descricao FROM FixaImportacaoTabelas Where FixaImportacaoTabelas.Opcao=" & intEsta_Opcao & " And (FixaImportacaoTabelas.Tabela = 'Turnos' or FixaImportacaoTabelas.Tabela = 'Horarios' )"

        cboTabela.DataValueField = "Tabela"
        cboTabela.DataTextField = "Descricao"
        cboTabela.DataSource = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql & " Order By Descricao")
        cboTabela.DataBind()
        ' Setting SelectedValue to a value that is not in the list throws, so a Horarios row must
        ' exist for this option.
        cboTabela.SelectedValue = "Horarios"
    End Sub

    ''' <summary>
    ''' For Horarios rows, cells 3 and 4 are turned into links to TurnoDataGrelha.aspx. Each link's
    ''' text is coloured by the number in cell 4. Any error is shown in lblMsg, and the row is left
    ''' as far as it had been changed.
    ''' </summary>
    Protected Sub grdDadosTabelasAuxiliares_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosTabelasAuxiliares.RowDataBound
        Dim strLink As String
        Dim strTabela As String

        Try
            strTabela = cboTabela.SelectedValue

            If e.Row.RowType = DataControlRowType.Header Then
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                If strTabela = "Horarios" Then
                    ' GridView renders an empty value as "&nbsp;", so it is stripped before the
                    ' emptiness test. Cell 3 must be handled before cell 4: it reads cell 4's
                    ' plain number, and once cell 4 holds HTML, Val would return 0.
                    If e.Row.Cells(3).Text.Replace("&nbsp;", "") <> "" Then
                        strLink = "<a href='TurnoDataGrelha.aspx?acc=e&Valor=" & e.Row.Cells(3).Text & " ' style='text-decoration: none'>"
                        ' Val is used on the colour here, so an empty colour cell becomes 0
                        ' instead of an error.
                        e.Row.Cells(3).Text = strLink & "<font color='" & LordaVex.FuncoesWeb.ConverterCorStr(CLng(Val(e.Row.Cells(4).Text.Replace("&nbsp;", "")))) & "'>" & e.Row.Cells(3).Text & "</font></a>"
                    End If

                    If e.Row.Cells(4).Text.Replace("&nbsp;", "") <> "" Then
                        strLink = "<a href='TurnoDataGrelha.aspx?acc=e&Valor=" & e.Row.Cells(4).Text & " ' style='text-decoration: none'>"
                        ' CLng is used without Val here, so non-numeric colour text throws and the
                        ' Catch below handles it.
                        e.Row.Cells(4).Text = strLink & "<font color='" & LordaVex.FuncoesWeb.ConverterCorStr(CLng(e.Row.Cells(4).Text)) & "'>" & e.Row.Cells(4).Text & "</font></a>"
                    End If
                End If
            End If
        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Deleting needs the Apagar permission and works only for Turnos and Horarios. The first row
    ''' value is turned into a numeric criterion, so "12" becomes "Turno=12" or "Horario=12", and
    ''' non-numeric text becomes 0. A record still referenced is refused with a message instead of
    ''' being deleted.
    ''' </summary>
    Protected Sub grdDadosTabelasAuxiliares_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grdDadosTabelasAuxiliares.RowDeleting
        Try
            If permissoes.Apagar Then
                Dim strCampo As String
                Dim strCriterio As String

                Dim strCodigo As String = CStr(e.Values(0))
                Dim strTabela As String = cboTabela.SelectedValue
                If strTabela <> "Turnos" AndAlso strTabela <> "Horarios" Then
                    Exit Sub
                End If
                strCampo = "Horario"
                ' Horario is the default field and criterion, and it is replaced below when the
                ' table is Turnos.
                strCriterio = "Horario=" & CLng(Val(strCodigo))

                If strTabela = "Turnos" Then
                    strCampo = "Turno"
                    strCriterio = "Turno=" & CLng(Val(strCodigo))
                End If

                If strTabela = "Horarios" Then
                    strCampo = "Horario"
                End If

                ' LerCampoTabela is given "" as its fallback, so any non-empty result means at
                ' least one employee schedule row still points to this code.
                If LordaVex.FuncoesWeb.LerCampoTabela("HorarioEmpregado", strCampo, strCriterio, "") <> "" Then
                    lblMsg2.ForeColor = Drawing.Color.Blue
                    lblMsg2.Text = "Registo associado a Empregados, não pode ser eliminado."
                    lblMsg2.Visible = True
                    Exit Sub
                End If

                ' A schedule can also be referenced by shift dates in TurnoData, so that table is
                ' checked too. This check is only for Horarios.
                If strTabela = "Horarios" Then
                    If LordaVex.FuncoesWeb.LerCampoTabela("TurnoData", strCampo, strCriterio, "") <> "" Then
                        lblMsg2.ForeColor = Drawing.Color.Blue
                        lblMsg2.Text = "Registo associado a turnos, não pode ser eliminado."
                        lblMsg2.Visible = True
                        Exit Sub
                    End If
                End If

                ' The reference checks above have already run, even with an empty code, which
                ' gives a criterion of 0. This test only prevents the DELETE itself from running
                ' on an empty code.
                If strCodigo <> "" Then
                    lblAccao.Text = ""
                    LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery("Delete From " & strTabela & " WHERE " & strCriterio)
                    ' The grid is reloaded so that the deleted row disappears.
                    CarregaGrelhaTabelaAuxiliar()
                End If
            Else
                lblMsg2.ForeColor = Drawing.Color.Blue
                lblMsg2.Text = "Aviso: Não tem permissão para eliminar dados."
                lblMsg2.Visible = True
            End If
        Catch ex As Exception
            lblMsg2.ForeColor = Drawing.Color.Red
            lblMsg2.Text = "Erro: " & ex.Message
            lblMsg2.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a row needs the Alterar permission. The code is taken from cell 1 without
    ''' "&amp;nbsp;", and then the description is read from the selected table. For Horarios, the
    ''' abbreviation and the colour number are read too.
    ''' </summary>
    Protected Sub grdDadosTabelasAuxiliares_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosTabelasAuxiliares.SelectedIndexChanged
        Dim strCampo As String
        Dim strCriterio As String

        If permissoes.Alterar Then
            If grdDadosTabelasAuxiliares.SelectedIndex > -1 Then
                txtCodigoTabelaAuxiliar.Text = grdDadosTabelasAuxiliares.SelectedRow.Cells(1).Text.Replace("&nbsp;", "")
                Dim strTabela As String = cboTabela.SelectedValue
                If strTabela <> "Turnos" AndAlso strTabela <> "Horarios" Then
                    Exit Sub
                End If
                strCampo = "Horario"
                ' For Horarios, the code text goes into the criterion as it is. Only the Turnos
                ' branch below converts it with CLng(Val(...)).
                strCriterio = "Horario=" & txtCodigoTabelaAuxiliar.Text

                If strTabela = "Turnos" Then
                    strCampo = "Turno"
                    strCriterio = "Turno=" & CLng(Val(txtCodigoTabelaAuxiliar.Text))
                End If

                If strTabela = "Horarios" Then
                    txtcpo3.Text = LordaVex.FuncoesWeb.LerCampoTabela(strTabela, "Abreviatura", strCriterio, "")
                    txtcpo4.Text = LordaVex.FuncoesWeb.LerCampoTabela(strTabela, "CorTexto", strCriterio, "")
                    ' Both boxes are shown in the schedule's own colour. An empty colour becomes 0
                    ' through Val.
                    txtcpo3.ForeColor = LordaVex.FuncoesWeb.ConverterCorName(CLng(Val(txtcpo4.Text)))
                    txtcpo4.ForeColor = LordaVex.FuncoesWeb.ConverterCorName(CLng(Val(txtcpo4.Text)))
                End If

                txtDescricaoTabelaAuxiliar.Text = LordaVex.FuncoesWeb.LerCampoTabela(strTabela, "Descricao", strCriterio, "")
            End If
        Else
            lblMsg2.ForeColor = Drawing.Color.Blue
            lblMsg2.Text = "Aviso: Não tem permissão para alterar dados."
            lblMsg2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Changing the table only refreshes the editor and does not rebuild the table list.
    ''' </summary>
    Protected Sub cboTabela_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTabela.TextChanged
        CarregaEdicaoTabelaAuxiliares(True)
    End Sub

    ''' <summary>
    ''' Any runtime error jumps to L0 and is shown in lblMsg2, and the Exit Sub stops a successful
    ''' run from reaching it. Horarios lists schedules with a code of at least 1 that are either in
    ''' some employee's current assignment or used in TurnoData. The current assignment is the
    ''' HorarioEmpregado row that matches qryHorarioEmpregadoDataVigor on employee and DataVigor.
    ''' The schedule type description comes from a subquery. Turnos lists only shifts that appear in
    ''' a current assignment.
    ''' </summary>
    Private Sub CarregaGrelhaTabelaAuxiliar()
        On Error GoTo L0

        Dim objLigacao As New LordaVex.DAL.OLEDB.LigacaoOLEDB
        Dim objDados As DataTable = New DataTable()
        Dim objDados2 As DataTable = New DataTable()
        Dim strSQL As String = ""

        If cboTabela.SelectedValue = "Horarios" Then
            strSQL = "Select Horarios.Horario As Código, Horarios.Descricao As Descrição, Horarios.Abreviatura, Horarios.CorTexto As Cor, (Select FixaTipoHorario.Descricao From FixaTipoHorario Where FixaTipoHorario.TipoHorario=Horarios.TipoHorario) As [Tipo Horário] From Horarios Where Horarios.Horario>=1 And ((Horarios.Horario In (Select HorarioEmpregado.Horario From HorarioEmpregado, qryHorarioEmpregadoDataVigor Where HorarioEmpregado.NumeroEmpregado = qryHorarioEmpregadoDataVigor.NumeroEmpregado And HorarioEmpregado.DataVigor = qryHorarioEmpregadoDataVigor.DataVigor And Not HorarioEmpregado.Horario Is Null)) Or Horarios.Horario In (Select TurnoData.Horario From TurnoData)) Order By Horarios.TipoHorario, Horarios.Horario"
        ElseIf cboTabela.SelectedValue = "Turnos" Then
            strSQL = "Select Turnos.Turno As Código, Turnos.Descricao As Descrição From Turnos  Where Turnos.Turno In (Select HorarioEmpregado.Turno From HorarioEmpregado, qryHorarioEmpregadoDataVigor Where HorarioEmpregado.NumeroEmpregado = qryHorarioEmpregadoDataVigor.NumeroEmpregado And HorarioEmpregado.DataVigor = qryHorarioEmpregadoDataVigor.DataVigor And Not HorarioEmpregado.Turno Is Null) Order By Turnos.Turno"
        End If
        ' For any other table, strSQL stays empty and the grid is not rebound, so it keeps showing
        ' its previous rows.
        If strSQL <> "" Then
            objLigacao.DataAdapter.SelectCommand.CommandText = strSQL
            objLigacao.DataAdapter.Fill(objDados2)
            grdDadosTabelasAuxiliares.DataSource = objDados2
            grdDadosTabelasAuxiliares.DataBind()
        End If

        Exit Sub
' This is the error handler reached through On Error GoTo. Err.Description holds the message of
' the error that sent control here.
L0:
        lblMsg2.ForeColor = Drawing.Color.Red
        lblMsg2.Text = "Erro: " & Err.Description
        lblMsg2.Visible = True

    End Sub

#End Region

End Class
