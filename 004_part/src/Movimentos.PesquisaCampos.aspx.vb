' Drives up to six filter fields on this page, each of which can show either a free-text value box
' or a drop-down list of allowed values. CarregaComboCampoPesquisa runs a field's source query,
' rewrites it into a list query with a blank first row, binds that field's combo, and then calls
' ActivarPesquisarCampo to restore the combo-or-text choice saved in OpcoesFiltrosLinhasValores.
' The per-field buttons call ActivarPesquisarCampo with saving turned on, which writes the choice
' back for the current filter, counter and session employee. Text and date box change handlers set
' blnTeclaEnter, so a later button click in the same postback runs Pesquisar instead of switching
' mode, and picking a combo item copies its value into the text box and runs Pesquisar. Choosing a
' material in cboCodigoMaterialDescricao can reveal the employee list for some material types.
Option Strict Off
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports LordaVex
Partial Class Movimentos
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Binds combo number intNumeroCampo (1 to 6) from strSql, reselects txtFiltroValor and applies
    ''' the saved combo-or-text state. Another number still updates lblFiltroContador but binds and
    ''' shows nothing. intFiltro and intContador identify the saved row for the session employee.
    ''' </summary>
    Private Sub CarregaComboCampoPesquisa(ByVal intNumeroCampo As Integer, ByVal strSql As String, ByVal intFiltro As Integer, ByVal txtFiltroValor As String, ByVal intContador As Integer)
        Dim dtsDados As New Data.DataTable
        Dim blnEncontrou As Boolean
        Dim i As Integer
        Dim strCampoCodigo As String
        Dim strCampoDescricao As String
        Dim strCampoValor As String
        Dim strCampoOrigem As String
        Dim strSqlPesquisa As String = ""
        Dim strFiltroPeriodo As String = ""
        Dim strOrderBy As String = ""
        Dim dtaInicioAno As Date
        Dim dtaFimAno As Date

        ' The handler below only leaves the method, so any failure (bad SQL, date conversion, an
        ' unbound selected value) silently ends the load with the combo left as it was.
        On Error GoTo ErrHandler
        strCampoCodigo = "Codigo"
        strCampoDescricao = "Descricao"
        ' The source query runs once here only to learn its column names and types. The rows
        ' themselves are not bound.
        dtsDados = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql)
        ' When the source returns no rows, strSqlPesquisa stays empty and nothing from the
        ' save-state check onward runs, so the combo and its visibility are left untouched.
        If dtsDados.Rows.Count > 0 Then
            ' The period filter applies only to queries over MeiosMateriais when both year labels
            ' hold text. Under Option Strict Off the label text is converted implicitly to Date,
            ' using the current culture.
            If InStr(strSql, "FROM MeiosMateriais") <> 0 And lblDataInicioAno.Text <> "" And lblDataFimAno.Text <> "" Then
                dtaInicioAno = lblDataInicioAno.Text
                dtaFimAno = lblDataFimAno.Text
                ' The filter keeps materials that have type-0 entry lines or type-0 exit lines
                ' dated inside the inclusive start/end range. Both bounds are written as
                ' "yyyy-MM-dd HH:mm:ss" literals.
                strFiltroPeriodo = " Where MeiosMateriais.CodigoMaterial In (Select MeiosMateriaisEntradasLinhas.CodigoMaterial From MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas ON MeiosMateriaisEntradasLinhas.Entrada = MeiosMateriaisEntradas.Entrada And MeiosMateriaisEntradasLinhas.Armazem = MeiosMateriaisEntradas.Armazem Where MeiosMateriaisEntradas.TipoEntrada=0 And MeiosMateriaisEntradasLinhas.Data>='" & Format(dtaInicioAno, "yyyy-MM-dd HH:mm:ss") & "' And MeiosMateriaisEntradasLinhas.Data<='" & Format(dtaFimAno, "yyyy-MM-dd HH:mm:ss") & "')"
                strFiltroPeriodo = strFiltroPeriodo & " Or MeiosMateriais.CodigoMaterial In (Select MeiosMateriaisSaidasLinhas.CodigoMaterial From MeiosMateriaisSaidasLinhas INNER JOIN MeiosMateriaisSaidas ON MeiosMateriaisSaidasLinhas.Saida = MeiosMateriaisSaidas.Saida And MeiosMateriaisSaidasLinhas.Armazem = MeiosMateriaisSaidas.Armazem Where MeiosMateriaisSaidas.TipoSaida=0 And MeiosMateriaisSaidasLinhas.Data>='" & Format(dtaInicioAno, "yyyy-MM-dd HH:mm:ss") & "' And MeiosMateriaisSaidasLinhas.Data<='" & Format(dtaFimAno, "yyyy-MM-dd HH:mm:ss") & "')"
            End If
            ' When the first column is Nome, the second column becomes the value and the name
            ' becomes the text. The list then uses the fixed column names Codigo and Descricao,
            ' which the defaults set above already hold.
            If dtsDados.Columns.Item(0).ColumnName = "Nome" Then
                strCampoValor = dtsDados.Columns.Item(1).ColumnName
                strCampoOrigem = dtsDados.Columns.Item(0).ColumnName
                ' InStr is case-sensitive here, so only "Order By" or "ORDER BY" is found. Any
                ' other casing leaves i at 0, no list query is built, and nothing is bound.
                i = InStr(strSql, "Order By")
                If i = 0 Then
                    i = InStr(strSql, "ORDER BY")
                End If
                If i > 0 Then
                    strSqlPesquisa = "Select Top 1 Null As Codigo, Null  As Descricao From Pessoal"
                    ' For example, "Select Nome, Numero From X Order By Nome" becomes "Select Top
                    ' 1 Null As Codigo, Null As Descricao From Pessoal Union Select Numero As
                    ' Codigo, Nome As Descricao From (Select Nome, Numero From X ) As Pesquisa
                    ' Order By Descricao, Codigo". The Null row gives a blank first item, but only
                    ' if Pessoal has a row. UNION also drops duplicate rows.
                    strSqlPesquisa = strSqlPesquisa & " Union Select " & strCampoValor & " As Codigo, " & strCampoOrigem & " As Descricao From (" & Mid(strSql, 1, i - 1) & ") As Pesquisa"
                    strSqlPesquisa = strSqlPesquisa & " Order By Descricao, Codigo"
                End If
            Else
                ' Otherwise the source's own first two column names are kept, so DataValueField
                ' and DataTextField match what the list query returns.
                strCampoCodigo = dtsDados.Columns.Item(0).ColumnName
                strCampoDescricao = dtsDados.Columns.Item(1).ColumnName
                strCampoValor = "[" & dtsDados.Columns.Item(0).ColumnName & "]"
                ' Integer codes are passed through Str so they can be joined as text, giving items
                ' such as code, " - ", description.
                If dtsDados.Columns.Item(0).DataType.Name = "Int32" Or dtsDados.Columns.Item(0).DataType.Name = "Int16" Then
                    strCampoOrigem = "Str([" & dtsDados.Columns.Item(0).ColumnName & "]) + ' - ' + [" & dtsDados.Columns.Item(1).ColumnName & "]"
                ElseIf strFiltroPeriodo <> "" Then
                    ' With the period filter active, each item's text is prefixed 'Receita ' if
                    ' its code has a type-0 entry line in the period, otherwise 'Despesa '.
                    strCampoOrigem = "Case When " & dtsDados.Columns.Item(0).ColumnName & " In (Select MeiosMateriaisEntradasLinhas.CodigoMaterial From MeiosMateriaisEntradasLinhas INNER JOIN MeiosMateriaisEntradas ON MeiosMateriaisEntradasLinhas.Entrada = MeiosMateriaisEntradas.Entrada And MeiosMateriaisEntradasLinhas.Armazem = MeiosMateriaisEntradas.Armazem Where MeiosMateriaisEntradas.TipoEntrada=0 And MeiosMateriaisEntradasLinhas.Data>='" & Format(dtaInicioAno, "yyyy-MM-dd HH:mm:ss") & "' And MeiosMateriaisEntradasLinhas.Data<='" & Format(dtaFimAno, "yyyy-MM-dd HH:mm:ss") & "') then 'Receita ' Else 'Despesa ' End"
                    strCampoOrigem = strCampoOrigem & " + [" & dtsDados.Columns.Item(0).ColumnName & "] + ' - ' + [" & dtsDados.Columns.Item(1).ColumnName & "]"
                Else
                    ' Text codes are joined directly, e.g. code "A1" and description "Cabo" give
                    ' "A1 - Cabo". The combo handlers later look for the value followed by " - "
                    ' in this text.
                    strCampoOrigem = "[" & dtsDados.Columns.Item(0).ColumnName & "] + ' - ' + [" & dtsDados.Columns.Item(1).ColumnName & "]"
                End If
                i = InStr(strSql, "Order By")
                If i = 0 Then
                    i = InStr(strSql, "ORDER BY")
                End If
                If i > 0 Then
                    ' This is the same blank-first-row header as the Nome branch, but it is
                    ' aliased to the source's column names so the UNION columns line up.
                    strSqlPesquisa = "Select Top 1 Null As [" & strCampoCodigo & "], Null  As [" & strCampoDescricao & "] From Pessoal"
                    Dim strSqlTemp As String
                    strSqlTemp = Mid(strSql, 1, i - 1)
                    ' The closing ") As Pesquisa" is stripped so the period filter lands inside
                    ' the inner query. It is then restored. Without this, the Where would end up
                    ' outside the derived table.
                    strSqlTemp = strSqlTemp.Replace(") As Pesquisa", "")
                    If strFiltroPeriodo <> "" Then
                        strSqlTemp = strSqlTemp & strFiltroPeriodo
                    End If
                    ' This ") As Pesquisa" closes the parenthesis opened by "From (" just below,
                    ' unless the source already wraps a derived table. In that case it closes the
                    ' inner one, and the extra closing appended after it closes the outer wrapper.
                    strSqlTemp = strSqlTemp & ") As Pesquisa"
                    strSqlPesquisa = strSqlPesquisa & " Union Select [" & strCampoCodigo & "], " & strCampoOrigem & " From (" & strSqlTemp
                    ' For example, "Select * From (Select CodigoMaterial, Descricao From
                    ' MeiosMateriais) As Pesquisa Order By ..." yields "... From (Select * From
                    ' (Select ... From MeiosMateriais <filter>) As Pesquisa) As Pesquisa". That
                    ' has two opening and two closing parentheses.
                    If InStr(strSqlTemp, "Select * From") <> 0 Then
                        strSqlPesquisa = strSqlPesquisa & ") As Pesquisa"
                    End If
                    ' strOrderBy is used only when it names the description column. Otherwise the
                    ' list is ordered by the code column, so the Null row sorts with the codes.
                    If InStr(strOrderBy, strCampoDescricao) > 0 Then
                        strSqlPesquisa = strSqlPesquisa & " " & strOrderBy
                    Else
                        strSqlPesquisa = strSqlPesquisa & " Order By [" & strCampoCodigo & "]"
                    End If
                End If
            End If
        End If
        If strSqlPesquisa <> "" Then
            ' This reads the saved PesquisarCampo flag for this filter, counter and session
            ' employee, with 0 passed as the final argument. CInt then implicit Boolean conversion
            ' makes any nonzero value, such as the -1 written by ActivarPesquisarCampo, mean True.
            blnEncontrou = CInt(FuncoesWeb.LerCampoTabela("OpcoesFiltrosLinhasValores", "PesquisarCampo", "OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.Contador=" & intContador & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado"), 0))
            ' lblFiltroContador is updated for this field before the state is applied.
            ' ActivarPesquisarCampo later reads it back by position to find the counter when it
            ' saves.
            lblFiltroContador.Text = FuncoesWeb.FiltroContador(lblFiltroContador.Text, intNumeroCampo, intContador)
            ' This passes False for saving, so loading only restores visibility and writes nothing
            ' back to the table.
            ActivarPesquisarCampo(blnEncontrou, intNumeroCampo, False)
            If intNumeroCampo = 1 Then
                cboCampo1.DataValueField = strCampoCodigo
                cboCampo1.DataTextField = strCampoDescricao
                cboCampo1.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSqlPesquisa)
                cboCampo1.DataBind()
                ' Reselects the current filter value unless it is empty or a single space. An
                ' assignment that fails goes to ErrHandler, which ends the method.
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    cboCampo1.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 2 Then
                cboCampo2.DataValueField = strCampoCodigo
                cboCampo2.DataTextField = strCampoDescricao
                cboCampo2.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSqlPesquisa)
                cboCampo2.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    cboCampo2.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 3 Then
                cboCampo3.DataValueField = strCampoCodigo
                cboCampo3.DataTextField = strCampoDescricao
                cboCampo3.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSqlPesquisa)
                cboCampo3.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    cboCampo3.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 4 Then
                cboCampo4.DataValueField = strCampoCodigo
                cboCampo4.DataTextField = strCampoDescricao
                cboCampo4.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSqlPesquisa)
                cboCampo4.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    cboCampo4.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 5 Then
                cboCampo5.DataValueField = strCampoCodigo
                cboCampo5.DataTextField = strCampoDescricao
                cboCampo5.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSqlPesquisa)
                cboCampo5.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    cboCampo5.SelectedValue = txtFiltroValor
                End If
            ElseIf intNumeroCampo = 6 Then
                cboCampo6.DataValueField = strCampoCodigo
                cboCampo6.DataTextField = strCampoDescricao
                cboCampo6.DataSource = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSqlPesquisa)
                cboCampo6.DataBind()
                If txtFiltroValor <> "" And txtFiltroValor <> " " Then
                    cboCampo6.SelectedValue = txtFiltroValor
                End If
            End If
        End If
        Exit Sub
ErrHandler:

    End Sub

    ''' <summary>
    ''' Resets one field to hidden. blnPesquisarCampo is always False here, so the value label, text
    ''' box, date box, combo and both toggle buttons of the chosen field all end up invisible.
    ''' </summary>
    Protected Sub InicializarFiltro(ByVal intNumeroCampo As Integer)
        Dim blnPesquisarCampo As Boolean

        blnPesquisarCampo = False

        ' Pesquisar3 to Pesquisar6 are hidden on every call, whatever field number is passed.
        Pesquisar3.Visible = False
        Pesquisar4.Visible = False
        Pesquisar5.Visible = False
        Pesquisar6.Visible = False
        If intNumeroCampo = 1 Then
            LabelValor1.Visible = False
            txtFiltroValor1.Visible = False
            txtFiltroData1.Visible = False
            cboCampo1.Visible = blnPesquisarCampo
            btnPesquisarCampo1.Visible = blnPesquisarCampo
            btnOcultarPesquisarCampo1.Visible = blnPesquisarCampo
        ElseIf intNumeroCampo = 2 Then
            LabelValor2.Visible = False
            txtFiltroValor2.Visible = False
            txtFiltroData2.Visible = False
            cboCampo2.Visible = blnPesquisarCampo
            btnPesquisarCampo2.Visible = blnPesquisarCampo
            btnOcultarPesquisarCampo2.Visible = blnPesquisarCampo
        ElseIf intNumeroCampo = 3 Then
            LabelValor3.Visible = False
            txtFiltroValor3.Visible = False
            txtFiltroData3.Visible = False
            cboCampo3.Visible = blnPesquisarCampo
            btnPesquisarCampo3.Visible = blnPesquisarCampo
            btnOcultarPesquisarCampo3.Visible = blnPesquisarCampo
        ElseIf intNumeroCampo = 4 Then
            LabelValor4.Visible = False
            txtFiltroValor4.Visible = False
            txtFiltroData4.Visible = False
            cboCampo4.Visible = blnPesquisarCampo
            btnPesquisarCampo4.Visible = blnPesquisarCampo
            btnOcultarPesquisarCampo4.Visible = blnPesquisarCampo
        ElseIf intNumeroCampo = 5 Then
            LabelValor5.Visible = False
            txtFiltroValor5.Visible = False
            txtFiltroData5.Visible = False
            cboCampo5.Visible = blnPesquisarCampo
            btnPesquisarCampo5.Visible = blnPesquisarCampo
            btnOcultarPesquisarCampo5.Visible = blnPesquisarCampo
        ElseIf intNumeroCampo = 6 Then
            LabelValor6.Visible = False
            txtFiltroValor6.Visible = False
            txtFiltroData6.Visible = False
            cboCampo6.Visible = blnPesquisarCampo
            btnPesquisarCampo6.Visible = blnPesquisarCampo
            btnOcultarPesquisarCampo6.Visible = blnPesquisarCampo
        End If
    End Sub

    ''' <summary>
    ''' Switches one field between combo mode (blnPesquisarCampo True) and text-box mode. When
    ''' blnActualizarPesquisarCampo is True it also stores the choice in OpcoesFiltrosLinhasValores
    ''' for the filter in txtFiltro and the session employee.
    ''' </summary>
    Protected Sub ActivarPesquisarCampo(ByVal blnPesquisarCampo As Boolean, ByVal intNumeroCampo As Integer, ByVal blnActualizarPesquisarCampo As Boolean)
        Dim intContador As Integer
        Dim lngRegistosActualizados As Long
        Dim strCmd As String

        If blnActualizarPesquisarCampo = True Then
            If InStr(lblFiltroContador.Text, ";") > 0 Then
                ' lblFiltroContador holds one counter per field, separated by ";". For example,
                ' "3;7;9" with intNumeroCampo 2 takes index 1 and gives 7. The text must hold at
                ' least intNumeroCampo entries, or the index raises, and no handler catches it
                ' here.
                intContador = Val(Split(lblFiltroContador.Text, ";")(intNumeroCampo - 1))
            Else
                ' With no ";" the whole label is one counter, used for whichever field is passed.
                ' Val turns empty or non-numeric text into 0.
                intContador = Val(lblFiltroContador.Text)
            End If
            ' True is stored as -1 and False as 0. This matches the flag that the combo load reads
            ' back through CInt.
            strCmd = "Update OpcoesFiltrosLinhasValores Set PesquisarCampo=" & IIf(blnPesquisarCampo = True, -1, 0) & " Where OpcoesFiltrosLinhasValores.Filtro = " & Val(txtFiltro.Text) & " And OpcoesFiltrosLinhasValores.Contador=" & intContador & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & System.Web.HttpContext.Current.Session("NumeroEmpregado")
            lngRegistosActualizados = DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strCmd)
        End If
        ' The combo and the hide button are visible together, and the show button and text box are
        ' visible together, so exactly one input is shown for fields 1 to 6.
        If intNumeroCampo = 1 Then
            cboCampo1.Visible = blnPesquisarCampo
            btnPesquisarCampo1.Visible = Not blnPesquisarCampo
            btnOcultarPesquisarCampo1.Visible = blnPesquisarCampo
            txtFiltroValor1.Visible = Not blnPesquisarCampo
            ' This copies the combo's current value into the text box only on a user switch to
            ' combo mode, not when state is restored during loading.
            If blnPesquisarCampo = True And blnActualizarPesquisarCampo = True Then
                txtFiltroValor1.Text = cboCampo1.SelectedValue
            End If
        ElseIf intNumeroCampo = 2 Then
            cboCampo2.Visible = blnPesquisarCampo
            btnPesquisarCampo2.Visible = Not blnPesquisarCampo
            btnOcultarPesquisarCampo2.Visible = blnPesquisarCampo
            txtFiltroValor2.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo = True And blnActualizarPesquisarCampo = True Then
                txtFiltroValor2.Text = cboCampo2.SelectedValue
            End If
        ElseIf intNumeroCampo = 3 Then
            cboCampo3.Visible = blnPesquisarCampo
            btnPesquisarCampo3.Visible = Not blnPesquisarCampo
            btnOcultarPesquisarCampo3.Visible = blnPesquisarCampo
            txtFiltroValor3.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo = True And blnActualizarPesquisarCampo = True Then
                txtFiltroValor3.Text = cboCampo3.SelectedValue
            End If
        ElseIf intNumeroCampo = 4 Then
            cboCampo4.Visible = blnPesquisarCampo
            btnPesquisarCampo4.Visible = Not blnPesquisarCampo
            btnOcultarPesquisarCampo4.Visible = blnPesquisarCampo
            txtFiltroValor4.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo = True And blnActualizarPesquisarCampo = True Then
                txtFiltroValor4.Text = cboCampo4.SelectedValue
            End If
        ElseIf intNumeroCampo = 5 Then
            cboCampo5.Visible = blnPesquisarCampo
            btnPesquisarCampo5.Visible = Not blnPesquisarCampo
            btnOcultarPesquisarCampo5.Visible = blnPesquisarCampo
            txtFiltroValor5.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo = True And blnActualizarPesquisarCampo = True Then
                txtFiltroValor5.Text = cboCampo5.SelectedValue
            End If
        ElseIf intNumeroCampo = 6 Then
            cboCampo6.Visible = blnPesquisarCampo
            btnPesquisarCampo6.Visible = Not blnPesquisarCampo
            btnOcultarPesquisarCampo6.Visible = blnPesquisarCampo
            txtFiltroValor6.Visible = Not blnPesquisarCampo
            If blnPesquisarCampo = True And blnActualizarPesquisarCampo = True Then
                txtFiltroValor6.Text = cboCampo6.SelectedValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' blnTeclaEnter is set by the text and date change handlers. ASP.NET raises change events
    ''' before the click event of the same postback, so edited text makes this click run Pesquisar
    ''' instead of switching the field to combo mode.
    ''' </summary>
    Protected Sub btnPesquisarCampo1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo1.Click
        If blnTeclaEnter = True Then
            Call Pesquisar()
        Else
            ActivarPesquisarCampo(True, 1, True)
        End If
    End Sub

    ''' <summary>
    ''' Returns field 1 to text-box mode and saves that choice. The other hide buttons below do the
    ''' same for their own field numbers.
    ''' </summary>
    Protected Sub btnOcultarPesquisarCampo1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo1.Click
        ActivarPesquisarCampo(False, 1, True)
    End Sub

    Protected Sub btnPesquisarCampo2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo2.Click
        If blnTeclaEnter = True Then
            Call Pesquisar()
        Else
            ActivarPesquisarCampo(True, 2, True)
        End If
    End Sub

    Protected Sub btnOcultarPesquisarCampo2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo2.Click
        ActivarPesquisarCampo(False, 2, True)
    End Sub

    Protected Sub btnPesquisarCampo3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo3.Click
        If blnTeclaEnter = True Then
            Call Pesquisar()
        Else
            ActivarPesquisarCampo(True, 3, True)
        End If
    End Sub

    Protected Sub btnOcultarPesquisarCampo3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo3.Click
        ActivarPesquisarCampo(False, 3, True)
    End Sub

    Protected Sub btnPesquisarCampo4_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo4.Click
        If blnTeclaEnter = True Then
            Call Pesquisar()
        Else
            ActivarPesquisarCampo(True, 4, True)
        End If
    End Sub

    Protected Sub btnOcultarPesquisarCampo4_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo4.Click
        ActivarPesquisarCampo(False, 4, True)
    End Sub

    Protected Sub btnPesquisarCampo5_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo5.Click
        If blnTeclaEnter = True Then
            Call Pesquisar()
        Else
            ActivarPesquisarCampo(True, 5, True)
        End If
    End Sub

    Protected Sub btnOcultarPesquisarCampo5_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo5.Click
        ActivarPesquisarCampo(False, 5, True)
    End Sub

    Protected Sub btnPesquisarCampo6_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPesquisarCampo6.Click
        If blnTeclaEnter = True Then
            Call Pesquisar()
        Else
            ActivarPesquisarCampo(True, 6, True)
        End If
    End Sub

    Protected Sub btnOcultarPesquisarCampo6_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOcultarPesquisarCampo6.Click
        ActivarPesquisarCampo(False, 6, True)
    End Sub

    ''' <summary>
    ''' Runs when the user picks an item. It puts a filter value into the text box, then searches at
    ''' once.
    ''' </summary>
    Protected Sub cboCampo1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCampo1.TextChanged
        ' If the item text does not contain the value followed by " - ", as with the Nome-first
        ' lists, NomeCompleto receives the value as a Long plus the item text. For example, the
        ' blank item has value "" and text "", so InStr gives 0 and the call gets 0 and "". Items
        ' built as code " - " description put the raw code in the text box.
        If InStr(cboCampo1.SelectedItem.Text, cboCampo1.SelectedValue & " - ") = 0 Then
            txtFiltroValor1.Text = FuncoesWeb.NomeCompleto(CLng(Val(cboCampo1.SelectedValue)), cboCampo1.SelectedItem.Text)
        Else
            txtFiltroValor1.Text = cboCampo1.SelectedValue
        End If
        Call Pesquisar()
    End Sub

    Protected Sub cboCampo2_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCampo2.TextChanged
        If InStr(cboCampo2.SelectedItem.Text, cboCampo2.SelectedValue & " - ") = 0 Then
            txtFiltroValor2.Text = FuncoesWeb.NomeCompleto(CLng(Val(cboCampo2.SelectedValue)), cboCampo2.SelectedItem.Text)
        Else
            txtFiltroValor2.Text = cboCampo2.SelectedValue
        End If
        Call Pesquisar()
    End Sub

    Protected Sub cboCampo3_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCampo3.TextChanged
        If InStr(cboCampo3.SelectedItem.Text, cboCampo3.SelectedValue & " - ") = 0 Then
            txtFiltroValor3.Text = FuncoesWeb.NomeCompleto(CLng(Val(cboCampo3.SelectedValue)), cboCampo3.SelectedItem.Text)
        Else
            txtFiltroValor3.Text = cboCampo3.SelectedValue
        End If
        Call Pesquisar()
    End Sub

    Protected Sub cboCampo4_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCampo4.TextChanged
        If InStr(cboCampo4.SelectedItem.Text, cboCampo4.SelectedValue & " - ") = 0 Then
            txtFiltroValor4.Text = FuncoesWeb.NomeCompleto(CLng(Val(cboCampo4.SelectedValue)), cboCampo4.SelectedItem.Text)
        Else
            txtFiltroValor4.Text = cboCampo4.SelectedValue
        End If
        Call Pesquisar()
    End Sub

    Protected Sub cboCampo5_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCampo5.TextChanged
        If InStr(cboCampo5.SelectedItem.Text, cboCampo5.SelectedValue & " - ") = 0 Then
            txtFiltroValor5.Text = FuncoesWeb.NomeCompleto(CLng(Val(cboCampo5.SelectedValue)), cboCampo5.SelectedItem.Text)
        Else
            txtFiltroValor5.Text = cboCampo5.SelectedValue
        End If
        Call Pesquisar()
    End Sub

    Protected Sub cboCampo6_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCampo6.TextChanged
        If InStr(cboCampo6.SelectedItem.Text, cboCampo6.SelectedValue & " - ") = 0 Then
            txtFiltroValor6.Text = FuncoesWeb.NomeCompleto(CLng(Val(cboCampo6.SelectedValue)), cboCampo6.SelectedItem.Text)
        Else
            txtFiltroValor6.Text = cboCampo6.SelectedValue
        End If
        Call Pesquisar()
    End Sub

    ''' <summary>
    ''' This only marks that a value was typed. A following PesquisarCampo click then runs Pesquisar
    ''' instead of switching to the combo.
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
    ''' Date boxes set the same flag as the value boxes, so an edited date also turns the next
    ''' PesquisarCampo click into a search.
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

    ''' <summary>
    ''' Passing 0 means no employee is preselected after the material changes.
    ''' </summary>
    Protected Sub cboCodigoMaterialDescricao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCodigoMaterialDescricao.SelectedIndexChanged
        ActualizacboNumeroEmpregado(0)
    End Sub

    ''' <summary>
    ''' Shows the employee row when the selected material's type is 6, 7 or 8. When
    ''' lngNumeroEmpregado is positive it also selects that employee. Other types, or an empty
    ''' selection, leave the current visibility unchanged.
    ''' </summary>
    Protected Sub ActualizacboNumeroEmpregado(ByVal lngNumeroEmpregado As Long)
        Dim intCodigoTipo As Integer
        Dim strCodigoMaterial As String

        If cboCodigoMaterialDescricao.SelectedValue <> "" Then
            strCodigoMaterial = cboCodigoMaterialDescricao.SelectedValue
            ' The material code has its quotes doubled so it stays a single SQL string literal.
            ' Appending "" turns a Nothing result into text, so a missing material gives type 0.
            intCodigoTipo = Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select MeiosMateriais.CodigoTipo From MeiosMateriais Where MeiosMateriais.codigoMaterial='" & Replace(strCodigoMaterial, "'", "''") & "'") & "")
            If intCodigoTipo >= 6 And intCodigoTipo <= 8 Then
                RotuloCondomino.Visible = True
                cboNumeroEmpregado.Visible = True
                If lngNumeroEmpregado > 0 Then
                    ' Under Option Strict Off the Long is converted to a string to match the
                    ' list's item values.
                    cboNumeroEmpregado.SelectedValue = lngNumeroEmpregado
                End If
            End If
        End If
    End Sub

End Class
