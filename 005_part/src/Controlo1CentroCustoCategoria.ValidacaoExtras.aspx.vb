Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex

Partial Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Código gerado pelo Web Form Designer "

#End Region

    ''' <summary>
    ''' Handles a new choice in a row's confirmation dropdown. It runs a chain of checks: edit
    ''' permission, open month, a justified absence on the record, not the user's own record, an
    ''' allowed code, and not an automatic code. Only then does it write the choice to the type-1
    ''' HorasEmpregado record at the row's start time. Each refusal puts the previous value back
    ''' into the dropdown, so the grid never shows an unsaved choice.
    ''' </summary>
    Protected Sub DropConfirmacao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Alterar Faltas
            If permissoesFaltas.Alterar = False Then
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar faltas."
                lblMsg.Visible = True
            Else
                Dim lowCodigo As Integer
                Dim lowAprovacao As Integer
                Dim lowNumeroEmpregado As Long

                Dim gvRow As GridViewRow 'Cast the sender object to GridViewRow

                Dim sqlCmd As String
                Dim strValorAntigo As String
                Dim strData As String
                Dim strDataIngles As String
                Dim aspas As String
                Dim strMsg As String = ""
                ' The dropdown sits inside a table cell, so the parent of its parent is the
                ' GridViewRow that holds the record's other cells.
                gvRow = sender.parent.parent

                ' The employee number comes from the page label, not from the row. Val turns blank
                ' or non-numeric text into 0.
                lowNumeroEmpregado = Val(lblNumeroEmpregado.Text)
                ' Date literals are wrapped in quotes when the connection string names sqloledb,
                ' and in # (Access/Jet date literal syntax) otherwise. Only strDataIngles goes
                ' into SQL with this delimiter. strData always uses # because it is only handed to
                ' ValidaMesAberto.
                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                    aspas = "'"
                Else
                    aspas = "#"
                End If

                ' Views 5, 6 and 7 lay the grid out with other columns, so the same values come
                ' from other cell indexes. A change to the grid's columns must be mirrored in both
                ' branches here and in the other handlers below.
                If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
                    strData = FormataStrData(Left(CType(CType(sender, System.Web.UI.WebControls.DropDownList).Parent.Parent, System.Web.UI.WebControls.GridViewRow).Cells(23).Text, 10), "#")
                    strDataIngles = FormataStrData(CType(CType(sender, System.Web.UI.WebControls.DropDownList).Parent.Parent, System.Web.UI.WebControls.GridViewRow).Cells(20).Text, aspas)
                    ' GridView writes &nbsp; for an empty cell. Stripping it gives "" when there
                    ' was no previous confirmation, and that "" is what gets restored into the
                    ' dropdown on a refusal.
                    strValorAntigo = CType(CType(sender, System.Web.UI.WebControls.DropDownList).Parent.Parent, System.Web.UI.WebControls.GridViewRow).Cells(8).Text.Replace("&nbsp;", "")
                Else
                    strData = FormataStrData(Left(CType(CType(sender, System.Web.UI.WebControls.DropDownList).Parent.Parent, System.Web.UI.WebControls.GridViewRow).Cells(4).Text, 10), "#")
                    strDataIngles = FormataStrData(CType(CType(sender, System.Web.UI.WebControls.DropDownList).Parent.Parent, System.Web.UI.WebControls.GridViewRow).Cells(22).Text, aspas)
                    strValorAntigo = CType(CType(sender, System.Web.UI.WebControls.DropDownList).Parent.Parent, System.Web.UI.WebControls.GridViewRow).Cells(9).Text.Replace("&nbsp;", "")
                End If

                ' The same date is passed as start and end. Only a result of 2 blocks the change;
                ' every other result falls through to the edit path.
                Select Case ValidaMesAberto(strData, strData, strMsg)
                    Case 2
                        lblMsg.Text = "Não pode alterar dados em meses fechados."
                        lblMsg.Visible = True
                        CType(sender, System.Web.UI.WebControls.DropDownList).SelectedValue = strValorAntigo
                    Case Else
                        ' aqui pode alterar

                        'falta Justificada apenas --> CodigoFalta>=0
                        lowCodigo = LerCampoTabela("HorasEmpregado", "CodigoFalta", "TipoHora=1 And CodigoFalta>=0 And NumeroEmpregado=" & lowNumeroEmpregado & " And DataInicio=" & strDataIngles, "0")
                        ' A lowCodigo of 0 is treated as no justified absence (CodigoFalta >= 0)
                        ' recorded for this employee at the row's start time, so there is nothing
                        ' to confirm.
                        If lowCodigo = 0 Then
                            lblMsg.ForeColor = Drawing.Color.Blue
                            lblMsg.Text = "Só pode confirmar faltas justificadas."
                            lblMsg.Visible = True
                            CType(sender, System.Web.UI.WebControls.DropDownList).SelectedValue = strValorAntigo
                        Else 'falta justificada

                            'nao pode confirmar as suas faltas
                            If lowNumeroEmpregado = login.NumeroEmpregado Then
                                ' A user may not confirm absences recorded under their own
                                ' employee number.
                                lblMsg.ForeColor = Drawing.Color.Blue
                                lblMsg.Text = "Confirmação não autorizada."
                                lblMsg.Visible = True
                                CType(sender, System.Web.UI.WebControls.DropDownList).SelectedValue = strValorAntigo
                            Else

                                ' The blank item gives Val("") = 0, which this method treats as
                                ' clearing the confirmation.
                                lowAprovacao = Val(CType(sender, System.Web.UI.WebControls.DropDownList).SelectedValue)
                                ' Non-administrators may only use codes found in
                                ' permissoesFaltas.strValor. When clearing (0), the old value is
                                ' tested; otherwise the new one is. The test is a substring
                                ' search, so a code passes if its text appears anywhere in
                                ' strValor.
                                If Not permissoesFaltas.utilizadorAdministrador AndAlso IIf(lowAprovacao = 0, InStr(permissoesFaltas.strValor, strValorAntigo) = 0, InStr(permissoesFaltas.strValor, lowAprovacao) = 0) Then
                                    lblMsg.ForeColor = Drawing.Color.Blue
                                    lblMsg.Text = "Confirmação não autorizada." & IIf(permissoesFaltas.strValor = "", "", " códigos autorizados: " & permissoesFaltas.strValor)
                                    lblMsg.Visible = True
                                    CType(sender, System.Web.UI.WebControls.DropDownList).SelectedValue = strValorAntigo
                                Else
                                    ' The check is made on the row's absence code lowCodigo, not
                                    ' on the chosen confirmation. Codes flagged by FaltaAutomatica
                                    ' are refused.
                                    If FaltaAutomatica(lowCodigo, False) Then
                                        lblMsg.ForeColor = Drawing.Color.Blue
                                        lblMsg.Text = "Não pode confirmar o código de falta '" & lowCodigo & "'. (Código processado pela aplicação.)"
                                        lblMsg.Visible = True
                                        CType(sender, System.Web.UI.WebControls.DropDownList).SelectedValue = strValorAntigo
                                    Else

                                        ' A value of 0 stores Null in ConfirmacaoFalta and 0 in
                                        ' Validado. Any other value stores the code and -1
                                        ' (VB/Access True). For example, choosing 3 gives
                                        ' ConfirmacaoFalta=3, Validado=-1. RegistadoPor and
                                        ' RegistadoEm record who made the change and when.
                                        sqlCmd = "UPDATE HorasEmpregado SET " & _
                                                 "HorasEmpregado.ConfirmacaoFalta=" & _
                                                 IIf(lowAprovacao = 0, "Null", lowAprovacao) & "," & _
                                                 " Validado= " & _
                                                 IIf(lowAprovacao = 0, 0, -1) & _
                                                 ", RegistadoPor=" & login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now()) & "'" & _
                                                 " WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado=" & lowNumeroEmpregado & " And HorasEmpregado.DataInicio=" & strDataIngles

                                        DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sqlCmd)
                                        ' The grid is reloaded only after a successful write, so
                                        ' the rows show the stored state.
                                        CarregaGrelhaFaltasExtras()
                                    End If
                                End If
                            End If
                        End If
                End Select
            End If

        Catch ex As Exception
            ' Unexpected errors are shown in red, while validation refusals above use blue.
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Fills an extras dropdown from EspecialidadesEscaloes. It runs on every Load but only queries
    ''' when the list is empty, so items kept across postbacks are not added twice.
    ''' </summary>
    Protected Sub dropExtras_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rsDados As DataTable = New DataTable

        Try

            If (CType(sender, System.Web.UI.WebControls.DropDownList).Items.Count = 0) Then
                Dim i As Integer
                Dim strCodigo As String
                Dim strRazao As String
                Dim strSQL As String
                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                    ' The first SELECT produces a single blank row for the empty choice. TOP 1
                    ' over the table keeps it to one row, so the table needs at least one row for
                    ' the blank to appear. The blank code is Null on SQL Server and '' otherwise.
                    ' UNION also removes duplicate rows.
                    strSQL = "SELECT TOP 1 Null AS Escalao, '' AS Descricao " & _
                    "FROM EspecialidadesEscaloes " & _
                    "UNION " & _
                    "SELECT EspecialidadesEscaloes.Escalao, EspecialidadesEscaloes.Descricao FROM EspecialidadesEscaloes Where EspecialidadesEscaloes.Escalao >= 1 And EspecialidadesEscaloes.Web <> 0"
                Else

                    strSQL = "SELECT TOP 1 '' AS Escalao, '' AS Descricao " & _
                    "FROM EspecialidadesEscaloes " & _
                    "UNION " & _
                    "SELECT EspecialidadesEscaloes.Escalao, EspecialidadesEscaloes.Descricao FROM EspecialidadesEscaloes Where EspecialidadesEscaloes.Escalao >= 1 And EspecialidadesEscaloes.Web <> 0"
                End If
                rsDados = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

                For i = 0 To rsDados.Rows.Count - 1
                    ' The blank row gets no separator. Other rows show as code, dash, then the
                    ' description cut to 40 characters. For example, Escalao 2 with description
                    ' "ABC" gives the text "2-ABC" and the value "2".
                    If rsDados.Rows(i).Item("Descricao") = "" Then strRazao = "" Else strRazao = "-"
                    ' A Null Escalao (the SQL Server blank row) becomes "". The blank item's value
                    ' is therefore always the empty string, which dropExtras_SelectedIndexChanged
                    ' refuses to save.
                    strCodigo = IIf(IsDBNull(rsDados.Rows(i).Item("Escalao")), "", rsDados.Rows(i).Item("Escalao"))
                    CType(sender, System.Web.UI.WebControls.DropDownList).Items.Add(New System.Web.UI.WebControls.ListItem(strCodigo & strRazao & Left(rsDados.Rows(i).Item("Descricao"), 40), strCodigo))
                Next
            End If

        Catch ex As Exception
            ' Load errors only set the message text and keep the label's current colour.
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try

    End Sub


    ''' <summary>
    ''' Fills the justification dropdown from JustificacaoExtras in the same way, only when it is
    ''' empty. JustificacaoExtra &gt;= 0 includes a code of 0.
    ''' </summary>
    Protected Sub dropJustificacao_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rsDados As DataTable = New DataTable

        Try
            If (CType(sender, System.Web.UI.WebControls.DropDownList).Items.Count = 0) Then
                Dim i As Integer
                Dim strCodigo As String
                Dim strRazao As String
                Dim strSQL As String
                Dim gvRow As GridViewRow = sender.parent.parent

                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                    ' As in dropExtras_Load, the first SELECT adds one blank entry: Null on SQL
                    ' Server, '' otherwise.
                    strSQL = "SELECT TOP 1 Null AS JustificacaoExtra, '' AS Descricao " & _
                      "FROM JustificacaoExtras " & _
                      "UNION " & _
                      "SELECT JustificacaoExtra, Descricao FROM JustificacaoExtras Where JustificacaoExtra>=0"
                Else
                    strSQL = "SELECT TOP 1 '' AS JustificacaoExtra, '' AS Descricao " & _
                    "FROM JustificacaoExtras " & _
                    "UNION " & _
                    "SELECT JustificacaoExtra, Descricao FROM JustificacaoExtras Where JustificacaoExtra>=0"
                End If
                rsDados = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQL)

                For i = 0 To rsDados.Rows.Count - 1
                    If rsDados.Rows(i).Item("Descricao") = "" Then strRazao = "" Else strRazao = "-"
                    ' The value is built with "" & so it is stored as a string. Text and value
                    ' follow the same "code-description" pattern, with descriptions truncated to
                    ' 40 characters.
                    CType(sender, System.Web.UI.WebControls.DropDownList).Items.Add(New System.Web.UI.WebControls.ListItem(rsDados.Rows(i).Item("JustificacaoExtra") & strRazao & Left(rsDados.Rows(i).Item("Descricao"), 40), "" & rsDados.Rows(i).Item("JustificacaoExtra")))
                Next
            End If

        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Saves the chosen extras justification on the HorasEmpregado record identified by the row's
    ''' TipoHora, employee number and start time. It then reloads the grid. This handler has no Try
    ''' block, so conversion errors from cell text leave the method.
    ''' </summary>
    Protected Sub dropJustificacao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim lowNumeroEmpregado As Long
        Dim lowJustificacao As Integer
        Dim strJustificacao As String
        Dim strMsg As String = ""
        Dim lowTipoHora As Integer
        Dim dataInicio As Date

        Dim aspas As String
        Dim sqlCmd As String
        Dim gvRow As GridViewRow
        'alterar Cds
        If permissoesExtras.Alterar = False Then
            lblMsg.ForeColor = Drawing.Color.Blue
            lblMsg.Text = "Aviso: Não tem permissão para alterar extras."
            lblMsg.Visible = True
        Else
            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                aspas = "'"
            Else
                aspas = "#"
            End If
            ' On this row, FindControl resolves by ID within the row's naming container, so the
            ' cell passed to it is only a starting point.
            gvRow = sender.parent.parent

            lowNumeroEmpregado = Val(lblNumeroEmpregado.Text)
            ' The view branch picks TipoHora from cell 19 or 21, the start date used for the month
            ' check, the start-time literal for the WHERE clause, and the current justification.
            If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
                lowTipoHora = CType(gvRow.Cells(19).Text, Integer)
                ' dataInicio must be a Date for ValidaMesAberto. CType throws if the cell text is
                ' not a date.
                dataInicio = CType(FormataStrData(gvRow.Cells(23).Text, "#"), Date)
                strJustificacao = FormataStrData(gvRow.Cells(20).Text, aspas)
                lowJustificacao = Val(CType(gvRow.Cells(17).FindControl("dropJustificacao"), System.Web.UI.WebControls.DropDownList).SelectedValue)
            Else
                lowTipoHora = CType(gvRow.Cells(21).Text, Integer)
                dataInicio = CType(FormataStrData(gvRow.Cells(4).Text, "#"), Date)
                strJustificacao = FormataStrData(gvRow.Cells(22).Text, aspas)
                lowJustificacao = Val(CType(gvRow.Cells(19).FindControl("dropJustificacao"), System.Web.UI.WebControls.DropDownList).SelectedValue)
            End If

            ' Only result 2 blocks the change. On this refusal the dropdown keeps the new
            ' selection, whereas the own-record refusal below resets it to the blank item.
            Select Case ValidaMesAberto(dataInicio, dataInicio, strMsg)
                Case 2
                    lblMsg.Text = "Não pode alterar dados em meses fechados."
                    lblMsg.Visible = True
                Case Else

                    'Alterar justificação
                    'nao pode justificar os seus extras
                    If lowNumeroEmpregado = login.NumeroEmpregado Then
                        ' A user may not justify extras recorded under their own employee number.
                        lblMsg.Text = "Justificação não autorizada."
                        lblMsg.Visible = True
                        CType(sender, System.Web.UI.WebControls.DropDownList).SelectedValue = ""
                    Else

                        ' A non-zero code is saved with Validado -1. The blank item, and equally a
                        ' code of 0 (both give Val 0), saves Null with Validado 0.
                        If lowJustificacao <> 0 Then
                            'não igual a nulo
                            'sql
                            sqlCmd = "UPDATE HorasEmpregado SET " & _
                            "JustificacaoExtra=" & lowJustificacao & _
                            ", Validado=-1, " & _
                            "RegistadoPor=" & login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now()) & "' WHERE " & _
                            "TipoHora = " & lowTipoHora & " And NumeroEmpregado=" & lowNumeroEmpregado & " And DataInicio=" & strJustificacao

                            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sqlCmd)
                        Else
                            'igual a nulo, justificação automatica
                            'sql
                            sqlCmd = "UPDATE HorasEmpregado SET " & _
                            "JustificacaoExtra=Null" & _
                            ", Validado=0, " & _
                            "RegistadoPor=" & login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now()) & "' WHERE " & _
                            "TipoHora = " & lowTipoHora & " And NumeroEmpregado=" & lowNumeroEmpregado & " And DataInicio=" & strJustificacao

                            ' This is the same WHERE clause as the non-zero branch, so both paths
                            ' touch exactly the same record.
                            DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sqlCmd)
                        End If

                        'recarrega grelha de faltas e extras
                        CarregaGrelhaFaltasExtras()
                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Saves the chosen extras code on the employee's type 2 and 3 HorasEmpregado records at the
    ''' row's start time. It logs an event and reloads the personnel grid filtered to that employee.
    ''' Changes are allowed only while the justification dropdown is blank.
    ''' </summary>
    Protected Sub dropExtras_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lowNumeroEmpregado As Long
        Dim lowExtra As Integer
        Dim strJustificacao As String
        Dim strData As String
        Dim strExtra As String
        Dim sqlCmd As String
        Dim lowCodigoEvento As Integer

        Try
            ' Alterar Extras
            If permissoesExtras.Alterar = False Then
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Aviso: Não tem permissão para alterar extras."
                lblMsg.Visible = True
            Else
                Dim aspas As String
                Dim gvRow As GridViewRow
                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                    aspas = "'"
                Else
                    aspas = "#"
                End If
                ' FindControl on any cell of gvRow searches the row's naming container by ID. That
                ' is why the blank check below can use cell 17 in either view.
                gvRow = sender.parent.parent

                ' se codigo Extra nulo não permite actualizar, pois não faz sentido
                If CType(CType(gvRow.Cells(17).FindControl("dropExtras"), WebControls.DropDownList).SelectedValue, String) = "" Then
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "Não pode alterar p/ um valor nulo."
                    lblMsg.Visible = True
                Else
                    lowNumeroEmpregado = Val(lblNumeroEmpregado.Text)
                    ' In views 5, 6 and 7 the controls and dates come from cells 17, 18, 20 and
                    ' 23; in other views from cells 19, 20, 22 and 4.
                    If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
                        strData = FormataStrData(Left(gvRow.Cells(23).Text, 10), "#")
                        ' The selected value is known to be non-blank at this point, so the
                        ' Integer conversion only fails on non-numeric codes.
                        lowExtra = CType(CType(gvRow.Cells(17).FindControl("dropExtras"), WebControls.DropDownList).SelectedValue, Integer)
                        strJustificacao = CType(CType(gvRow.Cells(18).FindControl("dropJustificacao"), WebControls.DropDownList).SelectedValue, String)
                        strExtra = FormataStrData(gvRow.Cells(20).Text, aspas)
                    Else
                        strData = FormataStrData(Left(gvRow.Cells(4).Text, 10), "#")
                        lowExtra = CType(CType(gvRow.Cells(19).FindControl("dropExtras"), WebControls.DropDownList).SelectedValue, Integer)
                        strJustificacao = CType(CType(gvRow.Cells(20).FindControl("dropJustificacao"), WebControls.DropDownList).SelectedValue, String)
                        strExtra = FormataStrData(gvRow.Cells(22).Text, aspas)
                    End If
                    Dim strMsg As String = ""
                    ' The month check gets the date string formatted with #, independent of the
                    ' provider delimiter in strExtra.
                    Select Case ValidaMesAberto(strData, strData, strMsg)
                        Case 2
                            lblMsg.Text = "Não pode alterar dados em meses fechados."
                            lblMsg.Visible = True
                        Case Else
                            ' A code of 0 writes nothing and shows no message.
                            If lowExtra <> 0 Then
                                'Extras confirmados
                                '2 -Negado, não Confirmados
                                If strJustificacao = "" Then
                                    ' TipoHora In(2,3) updates every type 2 or 3 record of the
                                    ' employee at that start time, not just one row.
                                    sqlCmd = "UPDATE HorasEmpregado SET " & _
                                    "CodigoExtra=" & lowExtra & ", " & _
                                    "Validado=-1, " & _
                                    "RegistadoPor=" & login.NumeroEmpregado & ", " & _
                                    "RegistadoEm='" & DataInglesaString(Now()) & "' " & _
                                    "WHERE TipoHora In(2,3) And NumeroEmpregado=" & lowNumeroEmpregado & " And DataInicio=" & strExtra

                                    ' SisTiposHistoricos 33:Extras, Acção 'Alteração'
                                    DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(sqlCmd)
                                    ' The event code depends on SisConfiguracaoGeral.Aplicacao for
                                    ' Codigo=1, with "Cronos" as the fallback value. "Obras"
                                    ' selects 13 and anything else selects 12.
                                    If LerCampoTabela("SisConfiguracaoGeral", "Aplicacao", "Codigo=1", "Cronos") = "Obras" Then
                                        lowCodigoEvento = 13
                                    Else
                                        lowCodigoEvento = 12

                                    End If

                                    ' The event is logged with the logged-in user as actor, the
                                    ' edited employee in both employee positions, and the row's
                                    ' date.
                                    InserirNovoEvento(33, lowCodigoEvento, login.NumeroEmpregado, Now(), "", "", lowNumeroEmpregado, lowNumeroEmpregado, Nothing, strData, "", "", True, "")
                                    Dim strSql1 As String = lblSqlFiltro.Text
                                    ' The personnel filter is rebuilt from the filter labels. For
                                    ' example, centro "A", categoria "B", filtro "" and employee 7
                                    ' give "A And B And  NumeroEmpregado = 7".
                                    Dim strSql2 As String = lblSqlFiltroCentroCusto.Text & IIf(lblSqlFiltroCategoria.Text <> "", " And ", "") & lblSqlFiltroCategoria.Text
                                    strSql2 &= " And " & strSql1 & IIf(strSql1 = "", "", " And ") & " NumeroEmpregado = " & lowNumeroEmpregado
                                    ' Only the edited employee's rows are reloaded, which
                                    ' refreshes the grid after the update.
                                    CarregaGrelhaPessoal(strSql2, False)
                                Else
                                    ' The message says "não" only when the justification value is
                                    ' "2".
                                    lblMsg.Text = "Não pode alterar extras " & IIf(strJustificacao = "2", "não ", "") & "Confirmadas."
                                    lblMsg.Visible = True
                                End If
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            ' Errors only set the text and keep the label's current colour.
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        End Try
    End Sub
End Class
