Imports System.Data
Imports System.Data.OleDb
Imports LordaVex
Imports LordaVex.DAL.OLEDB
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB
Imports System.Web.UI.WebControls


Partial Public Class PontoPessoalHorario
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves one row of the auxiliary table chosen in cboTabela. The key column is Horario, or
    ''' Turno when the table is Turnos. A lookup on the typed code decides between update and
    ''' insert. For example, table Turnos with code "7" looks up "Select Turno From Turnos Where
    ''' Turno=7".
    ''' </summary>
    Protected Sub lnkGravar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkGravar2.Click
        Dim Dt As New DataTable
        Dim strCampo As String
        Dim strValorChave As String
        Dim strTabela As String
        Dim strSQL As String
        Dim strWhere As String

        Try
            lblMsg2.Text = ""
            ' When the code is empty but a description is given, nothing is saved and no message
            ' is shown. Only the grid reload below runs.
            If txtCodigoTabelaAuxiliar.Text <> "" And txtDescricaoTabelaAuxiliar.Text <> "" Then

                strTabela = cboTabela.SelectedValue
                strCampo = "Horario"
                ' Val reads leading digits only, so the code "12a" is looked up as 12.
                strWhere = "Horario=" & Val(txtCodigoTabelaAuxiliar.Text)

                If strTabela = "Turnos" Then
                    strCampo = "Turno"
                    strWhere = "Turno=" & Val(txtCodigoTabelaAuxiliar.Text)
                End If

                strValorChave = FastExecScalar("Select " & strCampo & " From " & strTabela & " Where " & strWhere)

                If lblAccao.Text = "" Then
                    lblAccao.Text = ";"
                End If

                ' A value from the lookup means the row exists and is updated. Nothing means a new
                ' row is inserted with the typed code.
                If strValorChave <> Nothing Then

                    strSQL = "Update " & strTabela & " Set Descricao = '" & txtDescricaoTabelaAuxiliar.Text.Replace("'", "''") & "'"

                    ' Only Horarios has Abreviatura and CorTexto, so Turnos rows get only their
                    ' Descricao changed. CorTexto goes through Val, so an empty colour box stores
                    ' 0.
                    If strTabela = "Horarios" Then
                        strSQL = strSQL & ", Abreviatura='" & txtcpo3.Text.Replace("'", "''") & "'"

                    End If

                    If strTabela = "Horarios" Then
                        strSQL = strSQL & ", CorTexto=" & Val(txtcpo4.Text)
                    End If

                    ' The key in the Where clause is the value the lookup returned, so the update
                    ' hits the row that was found.
                    strSQL = strSQL & " Where " & strCampo & " = " & strValorChave

                Else

                    ' For Horarios with code 3, description "Manhã", abbreviation "M" and colour
                    ' 255, this builds "Insert Into Horarios(Horario, Descricao, Abreviatura,
                    ' CorTexto) Values('3', 'Manhã', 'M', 255)". Quotes in the text are doubled
                    ' first.
                    strSQL = "Insert Into " & strTabela & "(" & strCampo & ", Descricao"
                    If strTabela = "Horarios" Then strSQL = strSQL & ", Abreviatura, CorTexto"
                    strSQL = strSQL & ")"
                    strSQL = strSQL & " Values('" & txtCodigoTabelaAuxiliar.Text.Replace("'", "''") & "', '" & txtDescricaoTabelaAuxiliar.Text.Replace("'", "''") & "'"
                    If strTabela = "Horarios" Then strSQL = strSQL & ", '" & txtcpo3.Text.Replace("'", "''") & "', " & Val(txtcpo4.Text)
                    strSQL = strSQL & ")"
                End If

                FastExecNonQuery(strSQL)

            Else

                If txtDescricaoTabelaAuxiliar.Text = "" Then
                    lblMsg2.ForeColor = Drawing.Color.Blue
                    lblMsg2.Text = "É necessário indicar uma descrição."
                    lblMsg2.Visible = True
                End If
            End If

            ' The grid is reloaded after a save and after the validation message, but not when an
            ' exception is raised.
            CarregaGrelhaTabelaAuxiliar()

        Catch EX As Exception
            lblMsg2.ForeColor = Drawing.Color.Red
            lblMsg2.Text = "Erro: " & EX.Message
            lblMsg2.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Clears the message, closes the edit panels through CancelarEdicao and shows the main grid
    ''' again.
    ''' </summary>
    Protected Sub lnkCancelar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancelar2.Click
        lblMsg2.Text = ""
        CancelarEdicao()
        grdDados.Visible = True
    End Sub

    ''' <summary>
    ''' LimpaEdit resets the employee lists and lblAccao before both edit panels are hidden and
    ''' printing is offered again.
    ''' </summary>
    Private Sub CancelarEdicao()
        LimpaEdit()
        pnlEdit.Visible = False
        pnlTabelasAuxiliares.Visible = False
        btnImprimir.Visible = True
    End Sub


    ''' <summary>
    ''' Casts the sender's grandparent (cell, then row) to the grid row that holds the list. A
    ''' failed cast is reported in lblMsg.
    ''' </summary>
    Protected Sub DropAbreviatura_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim objDropDown As DropDownList
        Dim objRowPai As GridViewRow

        Try

            objRowPai = CType(sender.parent.parent, GridViewRow)

        Catch EX As Exception
            lblMsg.Text = EX.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Shows or hides the colour grid and reloads it. Both colour boxes are then painted with the
    ''' colour code currently in txtcpo4.
    ''' </summary>
    Protected Sub btnCor_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCor.Click
        grdDadosCores.Visible = Not grdDadosCores.Visible
        CarregaGrelhaCores()
        txtcpo3.ForeColor = FuncoesWeb.ConverterCorName(Val(txtcpo4.Text))
        txtcpo4.ForeColor = FuncoesWeb.ConverterCorName(Val(txtcpo4.Text))
    End Sub

    ''' <summary>
    ''' Fills FixaCores with known colours on first use, then binds the active ones. On Error sends
    ''' any failure to PROC_ERR, which leaves without a message and with the grid as it was.
    ''' </summary>
    Private Sub CarregaGrelhaCores()

        On Error GoTo PROC_ERR

        Dim LstSql As New DAL.OLEDB.LigacaoOLEDB
        Dim dtTemp As New DataTable
        Dim dtGrelha As New DataTable
        Dim strSQL As String = ""
        Dim clrCor As System.Drawing.Color
        Dim nIdx As Integer

        ' Appending "" turns a Nothing result into "", so the seeding runs only when the table
        ' returns no ID.
        If FastExecScalar("Select FixaCores.ID From FixaCores") & "" = "" Then

            ' Each index 1 to 174 is cast to System.Drawing.KnownColor. Its Name is stored as both
            ' Cor and Descricao. The insert does not set Activa, so these rows show below only
            ' when the stored Activa is nonzero.
            For nIdx = 1 To 174

                FastExecNonQuery("Insert Into FixaCores(ID, Cor, Descricao, Codigo) Values(" _
                & nIdx _
                & ", '" & Drawing.Color.FromKnownColor(CType(nIdx, Drawing.KnownColor)).Name _
                & "', '" & Drawing.Color.FromKnownColor(CType(nIdx, Drawing.KnownColor)).Name _
                & "', " & FuncoesWeb.ConverterCorRGBLong(Drawing.Color.FromKnownColor(CType(nIdx, Drawing.KnownColor))) _
                & ")")

            Next

        End If

        ' The column order ID, Cor, Codigo, Activa is what the RowDataBound and click handlers
        ' rely on when they read cells by index.
        strSQL = "Select FixaCores.ID, FixaCores.Cor, FixaCores.Codigo, FixaCores.Activa From FixaCores Where FixaCores.Activa <> 0 Order By FixaCores.ID"
        LstSql.DataAdapter.SelectCommand.CommandText = strSQL
        LstSql.DataAdapter.Fill(dtGrelha)
        grdDadosCores.DataSource = dtGrelha
        grdDadosCores.DataBind()

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Exit Sub

    End Sub

    ''' <summary>
    ''' The handlers read cell 1 as ID, cell 3 as the colour code and the last cell as Activa. Cells
    ''' 1 to 3 are painted in the row's own colour.
    ''' </summary>
    Protected Sub grdDadosCores_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosCores.RowDataBound

        Try

            If e.Row.RowType = DataControlRowType.Header Then
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(1).ForeColor = FuncoesWeb.ConverterCorName(Val(e.Row.Cells(3).Text))
                e.Row.Cells(2).ForeColor = FuncoesWeb.ConverterCorName(Val(e.Row.Cells(3).Text))
                e.Row.Cells(3).ForeColor = FuncoesWeb.ConverterCorName(Val(e.Row.Cells(3).Text))

                ' Activa counts as true only when the text is "-1", the value chkActiva_Clicked
                ' writes for a ticked box.
                Dim blnActiva As Boolean = IIf(e.Row.Cells(e.Row.Cells.Count - 1).Text = "-1", True, False)
                Dim chkActiva As CheckBox = CType(e.Row.Cells(5).FindControl("chkActiva"), CheckBox)
                chkActiva.Checked = blnActiva
            End If

            ' The Activa cell is hidden for every row type, header included, so the columns stay
            ' aligned.
            e.Row.Cells(e.Row.Cells.Count - 1).Visible = False

        Catch EX As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & EX.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Writes -1 or 0 to Activa for the row whose ID is in cell 1, then reloads. An unticked colour
    ''' drops out of the grid because only active rows are listed.
    ''' </summary>
    Protected Sub chkActiva_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim objRowPai As GridViewRow = CType(sender.parent.parent, GridViewRow)
        Dim idCor As Integer = CInt(objRowPai.Cells(1).Text)
        Dim blnActiva As Boolean = sender.FindControl("chkActiva").Checked

        FastExecNonQuery("UPDATE FixaCores SET Activa=" & IIf(blnActiva, -1, 0) & " WHERE FixaCores.ID =" & idCor)

        CarregaGrelhaCores()
    End Sub

    ''' <summary>
    ''' GridView renders an empty cell as "&amp;nbsp;", which is stripped before the code goes into
    ''' txtcpo4. lnkGravar2_Click later saves that box as CorTexto.
    ''' </summary>
    Protected Sub grdDadosCores_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDadosCores.SelectedIndexChanged

        If grdDadosCores.SelectedIndex > -1 Then
            txtcpo4.Text = grdDadosCores.SelectedRow.Cells(3).Text.Replace("&nbsp;", "")
            txtcpo3.ForeColor = FuncoesWeb.ConverterCorName(Val(txtcpo4.Text))
            txtcpo4.ForeColor = FuncoesWeb.ConverterCorName(Val(txtcpo4.Text))
            grdDadosCores.Visible = False
        End If

    End Sub

    Private Sub OcultarActivarBotoes(ByVal blnOcultar As Boolean)
        If blnOcultar Then
            'DO NOTHING
        Else
            'DO NOTHING
        End If
    End Sub

    ''' <summary>
    ''' The name starts empty, so the page opened is always ~/relatorios/rptHorariosPessoal.aspx.
    ''' </summary>
    Protected Sub btnImprimir_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnImprimir.Click

        Dim strScriptPDF As String = ""

        If strScriptPDF = "" Then
            strScriptPDF = "rptHorariosPessoal.aspx"
        End If

        FuncoesWeb.AbrePagina("~/relatorios/" & strScriptPDF)

    End Sub
End Class
