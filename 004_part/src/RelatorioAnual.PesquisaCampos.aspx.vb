' Drives the per-field search filters of an annual report page and the PDF buttons in its event
' grid. Each of six filter fields shows either a free text box or a dropdown of valid values.
' CarregaComboCampoPesquisa builds that dropdown from a lookup query and restores the saved mode,
' while ActivarPesquisarCampo switches the mode and, when asked, stores it in
' OpcoesFiltrosLinhasValores per filter, counter and session employee. The show and hide buttons
' call ActivarPesquisarCampo, dropdown changes copy the chosen value into the text box and run
' Pesquisar, and text and date box changes set blnTeclaEnter so a show click in the same postback
' searches instead. The three PDF handlers read the row's date, look up an object by type number
' and hand both to LerFicheiroObjectosImagens.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports Participacao
Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB

Partial Public Class RelatorioAnual
Inherits System.Web.UI.Page

#Region "Filtro"
    ''' <summary>
    ''' Builds the dropdown for filter field intNumeroCampo (1 to 6) from strSql, a lookup query
    ''' that must contain an ORDER BY clause, then restores the saved mode and the saved value
    ''' txtFiltroValor. Other field numbers bind nothing.
    ''' </summary>
    Private Sub CarregaComboCampoPesquisa(ByVal intNumeroCampo As Integer, ByVal strSql As String, ByVal intFiltro As Integer, ByVal txtFiltroValor As String, ByVal intContador As Integer)
        Dim blnPesquisarCampo As Boolean
        Dim dt As New DataTable
        Dim intPos As Integer
        Dim strCampoSeleccionado As String
        Dim strCampoTexto As String
        Dim strSqlUtilizador As String = ""

        ' Any error, including a failing query or a saved value missing from the list, jumps to
        ' the empty label at the end, so the method returns with no message and leaves the
        ' controls as far as they got.
        On Error GoTo Erro_CarregaComboCampoPesquisa
        dt = FastExecReader(strSql)
        ' With no rows, strSqlUtilizador stays empty and the final block is skipped, so the
        ' dropdown keeps its previous items and mode.
        If dt.Rows.Count > 0 Then
            ' A first column named Nome marks a name lookup: column 1 supplies the stored code and
            ' the name alone is the shown text, with no code prefix.
            If dt.Columns(0).ColumnName = "Nome" Then 'Campo Utilizador
                strCampoSeleccionado = dt.Columns(1).ColumnName
                strCampoTexto = dt.Columns(0).ColumnName
                ' InStr here is case sensitive, so only these two spellings are found; with
                ' neither, no dropdown query is built and nothing is bound.
                intPos = InStr(strSql, "Order By")
                If intPos = 0 Then intPos = InStr(strSql, "ORDER BY")
                If intPos > 0 Then
                    ' The one-row select of two Nulls adds an empty choice, and Union also merges
                    ' duplicate rows. Mid keeps only the text before ORDER BY because the query
                    ' becomes a derived table: "Select Nome, Numero From Pessoal Order By Nome"
                    ' turns into "... From (Select Nome, Numero From Pessoal ) As Pesquisa".
                    strSqlUtilizador = "Select Top 1 Null As Codigo, Null  As Descricao From Pessoal"
                    strSqlUtilizador = strSqlUtilizador _
                                & " Union Select " & strCampoSeleccionado & " As Codigo, " & strCampoTexto _
                                & " As Descricao From (" & Mid(strSql, 1, intPos - 1) & ") As Pesquisa"
                    ' Name lists are sorted by the shown name, while code lists further down are
                    ' sorted by the code.
                    strSqlUtilizador = strSqlUtilizador & " Order By Descricao, Codigo"
                End If
            Else
                ' Brackets let column names with spaces or reserved words be used in the outer
                ' select.
                strCampoSeleccionado = "[" & dt.Columns(0).ColumnName & "]"
                ' Numeric codes are turned into text with Str before the ' - ' join. Str puts a
                ' leading space before a positive number, so code 12 with description Lisboa shows
                ' " 12 - Lisboa". The dropdown change handlers rely on this "code - " text to tell
                ' code lists from name lists.
                If dt.Columns(0).DataType.Name = "Int32" Or dt.Columns(0).DataType.Name = "Int16" Then
                    strCampoTexto = "Str([" & dt.Columns(0).ColumnName & "]) + ' - ' + [" & dt.Columns(1).ColumnName & "]"
                Else
                    strCampoTexto = "[" & dt.Columns(0).ColumnName & "] + ' - ' + [" & dt.Columns(1).ColumnName & "]"
                End If
                intPos = InStr(strSql, "Order By")
                If intPos = 0 Then intPos = InStr(strSql, "ORDER BY")
                If intPos > 0 Then
                    strSqlUtilizador = "Select Top 1 Null As Codigo, Null  As Descricao From Pessoal"
                    strSqlUtilizador = strSqlUtilizador _
                                & " Union Select " & strCampoSeleccionado & " As Codigo, " & strCampoTexto _
                                & " As Descricao From (" & Mid(strSql, 1, intPos - 1) & ") As Pesquisa"
                    strSqlUtilizador = strSqlUtilizador & " Order By Codigo, Descricao"
                End If
            End If
        End If
        If strSqlUtilizador <> "" Then
            ' The saved mode is read for this filter, counter and session employee, with 0 (text
            ' box mode) when no row is found. Any nonzero stored value, such as the -1 written by
            ' ActivarPesquisarCampo, becomes True.
            blnPesquisarCampo = CInt(LerCampoTabela("OpcoesFiltrosLinhasValores", "PesquisarCampo", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.Contador=" & intContador & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Context.Current.Session("NumeroEmpregado"), 0))
            ' lblFiltroContador carries the counters of the fields, and ActivarPesquisarCampo
            ' later reads this field's entry from it, so it is updated before a click can change
            ' the mode.
            Me.lblFiltroContador.Text = FiltroContador(Me.lblFiltroContador.Text, intNumeroCampo, intContador)

            ' Passing False only sets visibility and writes nothing back to the database.
            ActivarPesquisarCampo(blnPesquisarCampo, intNumeroCampo, False)
            If intNumeroCampo = 1 Then
                Me.cboCampo1.DataValueField = "Codigo"
                Me.cboCampo1.DataTextField = "Descricao"
                ' The lookup runs again, this time wrapped in the union query; the first run only
                ' served to read column names and types.
                Me.cboCampo1.DataSource = FastExecReader(strSqlUtilizador)
                Me.cboCampo1.DataBind()
                ' Empty text and a single space both mean no saved value. A saved value that is
                ' not among the items raises an error in SelectedValue, which the On Error handler
                ' above catches.
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    Me.cboCampo1.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 2 Then
                Me.cboCampo2.DataValueField = "Codigo"
                Me.cboCampo2.DataTextField = "Descricao"
                Me.cboCampo2.DataSource = FastExecReader(strSqlUtilizador)
                Me.cboCampo2.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    Me.cboCampo2.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 3 Then
                Me.cboCampo3.DataValueField = "Codigo"
                Me.cboCampo3.DataTextField = "Descricao"
                Me.cboCampo3.DataSource = FastExecReader(strSqlUtilizador)
                Me.cboCampo3.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    Me.cboCampo3.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 4 Then
                Me.cboCampo4.DataValueField = "Codigo"
                Me.cboCampo4.DataTextField = "Descricao"
                Me.cboCampo4.DataSource = FastExecReader(strSqlUtilizador)
                Me.cboCampo4.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    Me.cboCampo4.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 5 Then
                Me.cboCampo5.DataValueField = "Codigo"
                Me.cboCampo5.DataTextField = "Descricao"
                Me.cboCampo5.DataSource = FastExecReader(strSqlUtilizador)
                Me.cboCampo5.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    Me.cboCampo5.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 6 Then
                Me.cboCampo6.DataValueField = "Codigo"
                Me.cboCampo6.DataTextField = "Descricao"
                Me.cboCampo6.DataSource = FastExecReader(strSqlUtilizador)
                Me.cboCampo6.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    Me.cboCampo6.SelectedValue = txtFiltroValor
                End If
            End If


        End If
        ' Keeps normal flow from falling into the error label.
        Exit Sub
Erro_CarregaComboCampoPesquisa:

    End Sub
    ''' <summary>
    ''' Hides every input of one filter field: the value label, the text box, the date box, the
    ''' dropdown and both mode buttons, since blnPesquisa is always False. The Pesquisar3 to
    ''' Pesquisar6 controls are hidden on every call, whatever field is passed.
    ''' </summary>
    Protected Sub InicializarFiltro(ByVal intNumeroCampo As Integer)
        Dim blnPesquisa As Boolean = False

        Me.Pesquisar3.Visible = False
        Me.Pesquisar4.Visible = False
        Me.Pesquisar5.Visible = False
        Me.Pesquisar6.Visible = False

        If intNumeroCampo = 1 Then
            Me.LabelValor1.Visible = False
            Me.txtFiltroValor1.Visible = False
            Me.txtFiltroData1.Visible = False
            Me.cboCampo1.Visible = blnPesquisa
            Me.btnPesquisarCampo1.Visible = blnPesquisa
            Me.btnOcultarPesquisarCampo1.Visible = blnPesquisa
        ElseIf intNumeroCampo = 2 Then
            Me.LabelValor2.Visible = False
            Me.txtFiltroValor2.Visible = False
            Me.txtFiltroData2.Visible = False
            Me.cboCampo2.Visible = blnPesquisa
            Me.btnPesquisarCampo2.Visible = blnPesquisa
            Me.btnOcultarPesquisarCampo2.Visible = blnPesquisa
        ElseIf intNumeroCampo = 3 Then
            Me.LabelValor3.Visible = False
            Me.txtFiltroValor3.Visible = False
            Me.txtFiltroData3.Visible = False
            Me.cboCampo3.Visible = blnPesquisa
            Me.btnPesquisarCampo3.Visible = blnPesquisa
            Me.btnOcultarPesquisarCampo3.Visible = blnPesquisa
        ElseIf intNumeroCampo = 4 Then
            Me.LabelValor4.Visible = False
            Me.txtFiltroValor4.Visible = False
            Me.txtFiltroData4.Visible = False
            Me.cboCampo4.Visible = blnPesquisa
            Me.btnPesquisarCampo4.Visible = blnPesquisa
            Me.btnOcultarPesquisarCampo4.Visible = blnPesquisa
        ElseIf intNumeroCampo = 5 Then
            Me.LabelValor5.Visible = False
            Me.txtFiltroValor5.Visible = False
            Me.txtFiltroData5.Visible = False
            Me.cboCampo5.Visible = blnPesquisa
            Me.btnPesquisarCampo5.Visible = blnPesquisa
            Me.btnOcultarPesquisarCampo5.Visible = blnPesquisa
        ElseIf intNumeroCampo = 6 Then
            Me.LabelValor6.Visible = False
            Me.txtFiltroValor6.Visible = False
            Me.txtFiltroData6.Visible = False
            Me.cboCampo6.Visible = blnPesquisa
            Me.btnPesquisarCampo6.Visible = blnPesquisa
            Me.btnOcultarPesquisarCampo6.Visible = blnPesquisa
        End If
        Return

    End Sub

    ''' <summary>
    ''' Switches filter field intNumeroCampo between dropdown mode (blnPesquisarCampo True) and text
    ''' box mode. When blnActualizarPesquisarCampo is True it also saves the choice, so
    ''' CarregaComboCampoPesquisa restores it on a later load.
    ''' </summary>
    Protected Sub ActivarPesquisarCampo(ByVal blnPesquisarCampo As Boolean, ByVal intNumeroCampo As Integer, ByVal blnActualizarPesquisarCampo As Boolean)
        Dim intContador As Integer
        Dim lngRetorno As Long
        Dim strSql As String

        If blnActualizarPesquisarCampo Then
            ' lblFiltroContador holds one counter or a semicolon list with one entry per field in
            ' order, so for "12;15;18" and field 2 the counter is 15. The list must have at least
            ' intNumeroCampo entries, and Val turns non-numeric text into 0.
            If InStr(Me.lblFiltroContador.Text, ";") > 0 Then
                intContador = Val(Me.lblFiltroContador.Text.Split(";"c)(intNumeroCampo - 1))
            Else
                intContador = Val(Me.lblFiltroContador.Text)
            End If
            ' The mode is stored as -1 or 0 under the filter number from txtFiltro, the counter
            ' and the session employee, which is the same key CarregaComboCampoPesquisa reads.
            strSql = "Update OpcoesFiltrosLinhasValores Set PesquisarCampo=" & IIf(blnPesquisarCampo, -1, 0) & " Where OpcoesFiltrosLinhasValores.Filtro = " & CLng(Val(Me.txtFiltro.Text)) _
                                & " And OpcoesFiltrosLinhasValores.Contador=" & intContador & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & Context.Current.Session("NumeroEmpregado")
            lngRetorno = FastExecNonQuery(strSql)

        End If

        ' The dropdown and the hide button show together, and the text box and the show button
        ' take the opposite state, so only one of the two inputs is visible.
        If intNumeroCampo = 1 Then
            Me.cboCampo1.Visible = blnPesquisarCampo
            Me.btnPesquisarCampo1.Visible = Not blnPesquisarCampo
            Me.btnOcultarPesquisarCampo1.Visible = blnPesquisarCampo
            Me.txtFiltroValor1.Visible = Not blnPesquisarCampo
            ' On a click into dropdown mode, the text box takes the current dropdown value so the
            ' filter text matches the visible choice.
            If blnPesquisarCampo And blnActualizarPesquisarCampo Then Me.txtFiltroValor1.Text = Me.cboCampo1.SelectedValue
        ElseIf intNumeroCampo = 2 Then
            Me.cboCampo2.Visible = blnPesquisarCampo
            Me.btnPesquisarCampo2.Visible = Not blnPesquisarCampo
            Me.btnOcultarPesquisarCampo2.Visible = blnPesquisarCampo
            Me.txtFiltroValor2.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo And blnActualizarPesquisarCampo Then Me.txtFiltroValor2.Text = Me.cboCampo2.SelectedValue
        ElseIf intNumeroCampo = 3 Then
            Me.cboCampo3.Visible = blnPesquisarCampo
            Me.btnPesquisarCampo3.Visible = Not blnPesquisarCampo
            Me.btnOcultarPesquisarCampo3.Visible = blnPesquisarCampo
            Me.txtFiltroValor3.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo And blnActualizarPesquisarCampo Then Me.txtFiltroValor3.Text = Me.cboCampo3.SelectedValue
        ElseIf intNumeroCampo = 4 Then
            Me.cboCampo4.Visible = blnPesquisarCampo
            Me.btnPesquisarCampo4.Visible = Not blnPesquisarCampo
            Me.btnOcultarPesquisarCampo4.Visible = blnPesquisarCampo
            Me.txtFiltroValor4.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo And blnActualizarPesquisarCampo Then Me.txtFiltroValor4.Text = Me.cboCampo4.SelectedValue
        ElseIf intNumeroCampo = 5 Then
            Me.cboCampo5.Visible = blnPesquisarCampo
            Me.btnPesquisarCampo5.Visible = Not blnPesquisarCampo
            Me.btnOcultarPesquisarCampo5.Visible = blnPesquisarCampo
            Me.txtFiltroValor5.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo And blnActualizarPesquisarCampo Then Me.txtFiltroValor5.Text = Me.cboCampo5.SelectedValue
        ElseIf intNumeroCampo = 6 Then
            Me.cboCampo6.Visible = blnPesquisarCampo
            Me.btnPesquisarCampo6.Visible = Not blnPesquisarCampo
            Me.btnOcultarPesquisarCampo6.Visible = blnPesquisarCampo
            Me.txtFiltroValor6.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo And blnActualizarPesquisarCampo Then Me.txtFiltroValor6.Text = Me.cboCampo6.SelectedValue
        End If
        Return
    End Sub
    ''' <summary>
    ''' The text and date box change events run before the click event in the same postback and set
    ''' blnTeclaEnter. An edited value therefore makes this button run the search instead of opening
    ''' the dropdown. Fields 2 to 6 repeat this pattern.
    ''' </summary>
    Protected Sub btnPesquisarCampo1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo1.Click
        If blnTeclaEnter Then
            Pesquisar()
            Return
        End If
        ActivarPesquisarCampo(True, 1, True)
    End Sub
    ''' <summary>
    ''' Returns field 1 to text box mode and saves that choice. Fields 2 to 6 follow the same
    ''' pattern.
    ''' </summary>
    Protected Sub btnOcultarPesquisarCampo1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo1.Click
        ActivarPesquisarCampo(False, 1, True)
    End Sub

    Protected Sub btnPesquisarCampo2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo2.Click
        If blnTeclaEnter Then
            Pesquisar()
            Return
        End If
        ActivarPesquisarCampo(True, 2, True)
    End Sub
    Protected Sub btnOcultarPesquisarCampo2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo2.Click
        ActivarPesquisarCampo(False, 2, True)
    End Sub

    Protected Sub btnPesquisarCampo3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo3.Click
        If blnTeclaEnter Then
            Pesquisar()
            Return
        End If
        ActivarPesquisarCampo(True, 3, True)
    End Sub
    Protected Sub btnOcultarPesquisarCampo3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo3.Click
        ActivarPesquisarCampo(False, 3, True)
    End Sub

    Protected Sub btnPesquisarCampo4_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo4.Click
        If blnTeclaEnter Then
            Pesquisar()
            Return
        End If
        ActivarPesquisarCampo(True, 4, True)
    End Sub
    Protected Sub btnOcultarPesquisarCampo4_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo4.Click
        ActivarPesquisarCampo(False, 4, True)
    End Sub

    Protected Sub btnPesquisarCampo5_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo5.Click
        If blnTeclaEnter Then
            Pesquisar()
            Return
        End If
        ActivarPesquisarCampo(True, 5, True)
    End Sub
    Protected Sub btnOcultarPesquisarCampo5_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo5.Click
        ActivarPesquisarCampo(False, 5, True)
    End Sub

    Protected Sub btnPesquisarCampo6_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo6.Click
        If blnTeclaEnter Then
            Pesquisar()
            Return
        End If
        ActivarPesquisarCampo(True, 6, True)
    End Sub
    Protected Sub btnOcultarPesquisarCampo6_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo6.Click
        ActivarPesquisarCampo(False, 6, True)
    End Sub

    ''' <summary>
    ''' Items from a code list read "code - description", so finding the value followed by " - " in
    ''' the text marks a code, and the value itself is used. For " 12 - Lisboa" with value 12 the
    ''' match is at position 2. Name-list items have no such prefix and go through NomeCompleto with
    ''' the numeric value and the shown name. The search then runs at once.
    ''' </summary>
    Protected Sub cboCampo1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCampo1.TextChanged
        If InStr(Me.cboCampo1.SelectedItem.Text, Me.cboCampo1.SelectedValue & " - ") = 0 Then Me.txtFiltroValor1.Text = NomeCompleto(Val(Me.cboCampo1.SelectedValue), Me.cboCampo1.SelectedItem.Text) Else Me.txtFiltroValor1.Text = Me.cboCampo1.SelectedValue
        Pesquisar()
    End Sub

    Protected Sub cboCampo2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCampo2.TextChanged
        If InStr(Me.cboCampo2.SelectedItem.Text, Me.cboCampo2.SelectedValue & " - ") = 0 Then Me.txtFiltroValor2.Text = NomeCompleto(Val(Me.cboCampo2.SelectedValue), Me.cboCampo2.SelectedItem.Text) Else Me.txtFiltroValor2.Text = Me.cboCampo2.SelectedValue
        Pesquisar()
    End Sub

    Protected Sub cboCampo3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCampo3.TextChanged
        If InStr(Me.cboCampo3.SelectedItem.Text, Me.cboCampo3.SelectedValue & " - ") = 0 Then Me.txtFiltroValor3.Text = NomeCompleto(Val(Me.cboCampo3.SelectedValue), Me.cboCampo3.SelectedItem.Text) Else Me.txtFiltroValor3.Text = Me.cboCampo3.SelectedValue
        Pesquisar()
    End Sub

    Protected Sub cboCampo4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCampo4.TextChanged
        If InStr(Me.cboCampo4.SelectedItem.Text, Me.cboCampo4.SelectedValue & " - ") = 0 Then Me.txtFiltroValor4.Text = NomeCompleto(Val(Me.cboCampo4.SelectedValue), Me.cboCampo4.SelectedItem.Text) Else Me.txtFiltroValor4.Text = Me.cboCampo4.SelectedValue
        Pesquisar()
    End Sub

    Protected Sub cboCampo5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCampo5.TextChanged
        If InStr(Me.cboCampo5.SelectedItem.Text, Me.cboCampo5.SelectedValue & " - ") = 0 Then Me.txtFiltroValor5.Text = NomeCompleto(Val(Me.cboCampo5.SelectedValue), Me.cboCampo5.SelectedItem.Text) Else Me.txtFiltroValor5.Text = Me.cboCampo5.SelectedValue
        Pesquisar()
    End Sub

    Protected Sub cboCampo6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCampo6.TextChanged
        If InStr(Me.cboCampo6.SelectedItem.Text, Me.cboCampo6.SelectedValue & " - ") = 0 Then Me.txtFiltroValor6.Text = NomeCompleto(Val(Me.cboCampo6.SelectedValue), Me.cboCampo6.SelectedItem.Text) Else Me.txtFiltroValor6.Text = Me.cboCampo6.SelectedValue
        Pesquisar()
    End Sub
    ''' <summary>
    ''' Marks that a filter value was edited in this postback; the show-dropdown click handlers read
    ''' the flag and run the search instead.
    ''' </summary>
    Protected Sub txtFiltroValor1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroValor1.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroValor2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroValor2.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroValor3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroValor3.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroValor4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroValor4.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroValor5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroValor5.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroValor6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroValor6.TextChanged
        blnTeclaEnter = True
    End Sub
    ''' <summary>
    ''' Date boxes set the same flag as the text boxes, so an edited date also turns a show click
    ''' into a search.
    ''' </summary>
    Protected Sub txtFiltroData1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroData1.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroData2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroData2.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroData3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroData3.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroData4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroData4.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroData5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroData5.TextChanged
        blnTeclaEnter = True
    End Sub
    Protected Sub txtFiltroData6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltroData6.TextChanged
        blnTeclaEnter = True
    End Sub
#End Region

#Region "Ata"

    ''' <summary>
    ''' The clicked button sits in a cell of a GridView row, so two Parent steps reach the row; cell
    ''' 1 holds the event date.
    ''' </summary>
    Protected Sub btnPdfAta_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim datEvento As Date
        Dim lngIdObjecto As Long
        Dim rowEvento As GridViewRow = sender.parent.parent

        ' A GridView renders an empty cell as "&nbsp;", so it is stripped before the test. An
        ' empty date becomes Nothing, i.e. Date.MinValue. CDate parses with the current culture
        ' and throws on text it cannot read.
        If rowEvento.Cells(1).Text.Replace("&nbsp;", "") <> "" Then datEvento = CDate(rowEvento.Cells(1).Text.Replace("&nbsp;", "")) Else datEvento = Nothing
        ' The first object of type 4 is used. Appending "" makes the scalar result text so Val can
        ' read it, and a result Val cannot read gives 0.
        lngIdObjecto = Val(FastExecScalar("Select top 1 Objectos.IdObjecto From Objectos Where Objectos.TipoObjecto=" & 4) & "")
        ' The type number, object id and event date are handed on together; the two handlers below
        ' differ from this one only in the type number.
        LerFicheiroObjectosImagens(4, lngIdObjecto, datEvento)

    End Sub

    ''' <summary>
    ''' Same steps as the Ata handler, with object type 5 in both the lookup and the call.
    ''' </summary>
    Protected Sub btnPdfConvocatoria_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim datEvento As Date
        Dim lngIdObjecto As Long
        Dim rowEvento As GridViewRow = sender.parent.parent

        If rowEvento.Cells(1).Text.Replace("&nbsp;", "") <> "" Then datEvento = CDate(rowEvento.Cells(1).Text.Replace("&nbsp;", "")) Else datEvento = Nothing
        lngIdObjecto = Val(FastExecScalar("Select top 1 Objectos.IdObjecto From Objectos Where Objectos.TipoObjecto=" & 5) & "")
        LerFicheiroObjectosImagens(5, lngIdObjecto, datEvento)

    End Sub
    ''' <summary>
    ''' Same steps as the Ata handler, with object type 6 in both the lookup and the call.
    ''' </summary>
    Protected Sub btnPdfRelatorio_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim datEvento As Date
        Dim lngIdObjecto As Long
        Dim rowEvento As GridViewRow = sender.parent.parent

        If rowEvento.Cells(1).Text.Replace("&nbsp;", "") <> "" Then datEvento = CDate(rowEvento.Cells(1).Text.Replace("&nbsp;", "")) Else datEvento = Nothing
        lngIdObjecto = Val(FastExecScalar("Select top 1 Objectos.IdObjecto From Objectos Where Objectos.TipoObjecto=" & 6) & "")
        LerFicheiroObjectosImagens(6, lngIdObjecto, datEvento)

    End Sub

#End Region
End Class
