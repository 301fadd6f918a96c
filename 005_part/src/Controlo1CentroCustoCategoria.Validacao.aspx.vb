' Two checkbox handlers on grid rows mark an employee's hours as validated or not validated for
' the date range of the selected filter. Each rebuilds six value/date criteria pairs from the
' page's text boxes and passes them to FuncoesWeb.lerFiltro, which returns a semicolon-separated
' filter line. The start and end dates come from that line's third and fourth fields. The employee
' number is read from a cell of the clicked row, and an UPDATE on HorasEmpregado sets Validado,
' RegistadoPor and RegistadoEm for TipoHora 0 rows in that range. The second handler first blocks
' validation while unvalidated TipoHora 1 rows exist.
Imports LordaVex
Imports LordaVex.DAL.OLEDB
Imports System.Web.UI.WebControls

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Handler for the grid whose employee number sits in cell index 10.
    ''' </summary>
    Protected Sub chkValidado_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim f As Boolean
        Dim DataIni As DateTime
        Dim DataFim As DateTime
        Dim Nemp As Long


        Dim row As GridViewRow
        Dim cellNemp As String

        Dim maxNumCrit As Integer = 6
        ' VB bounds are inclusive, so this holds indices 0 to 6 by 0 to 2; only rows 1 to 6 and
        ' columns 0 and 1 are filled below.
        Dim arrayCrit(maxNumCrit, 2) As String
        Dim linhaFiltro As String
        Dim Aspas As String


        'Verificar filtro e datas!

        'Se não existe filtro sai...
        If txtFiltro.Text = "" Then Exit Sub

        arrayCrit(1, 0) = txtFiltroValor1.Text
        arrayCrit(1, 1) = txtFiltroData1.Text
        arrayCrit(2, 0) = txtFiltroValor2.Text
        arrayCrit(2, 1) = txtFiltroData2.Text
        arrayCrit(3, 0) = txtFiltroValor3.Text
        arrayCrit(3, 1) = txtFiltroData3.Text
        arrayCrit(4, 0) = txtFiltroValor4.Text
        arrayCrit(4, 1) = txtFiltroData4.Text
        arrayCrit(5, 0) = txtFiltroValor5.Text
        arrayCrit(5, 1) = txtFiltroData5.Text
        arrayCrit(6, 0) = txtFiltroValor6.Text
        arrayCrit(6, 1) = txtFiltroData6.Text

        ' CInt throws on non-numeric filter text; an empty returned line skips all work.
        linhaFiltro = FuncoesWeb.lerFiltro(CInt(txtFiltro.Text), arrayCrit)

        If linhaFiltro <> "" Then
            ' An empty field leaves the date at DateTime's default, so Format gives "0001-01-01"
            ' in the WHERE clause.
            If linhaFiltro.Split(";")(2) <> "" Then DataIni = CDate(linhaFiltro.Split(";")(2))
            If linhaFiltro.Split(";")(3) <> "" Then DataFim = CDate(linhaFiltro.Split(";")(3))

            ' The sender is the checkbox; its parent is the table cell, and the cell's parent is
            ' the GridViewRow.
            row = sender.parent.parent

            ' GridView renders an empty cell as "&nbsp;", so it is stripped first. An empty result
            ' makes CLng throw.
            cellNemp = row.Cells(10).Text.Replace("&nbsp;", "") '20.02.2020 replaced cell 9 por 10 (até CC colocada)

            Nemp = CLng(cellNemp)

            ' FindControl on the checkbox searches its naming container, the row, so this reads
            ' that row's chkValidado state.
            f = sender.FindControl("chkValidado").Checked

            ' The connection string decides the date literal delimiter: ' for sqloledb, #
            ' otherwise.
            If InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                Aspas = "'"
            Else
                Aspas = "#"
            End If

            ' A checked box writes -1 and an unchecked one writes 0, stamped with the logged-in
            ' employee and the current time, for TipoHora 0 rows between both dates inclusive.
            LigacaoFastOLEDB.FastExecNonQuery("UPDATE HorasEmpregado SET HorasEmpregado.Validado=" & IIf(f = True, -1, 0) &
                                              ", RegistadoPor=" & login.NumeroEmpregado &
                                        ", RegistadoEm='" & FuncoesWeb.DataInglesaString(Now()) & "'" &
                                              " WHERE HorasEmpregado.TipoHora = 0 And HorasEmpregado.NumeroEmpregado = " & Nemp &
                                              " And HorasEmpregado.Data >= " & Aspas & Format(DataIni, "yyyy-MM-dd") & Aspas &
                                              " And HorasEmpregado.Data <= " & Aspas & Format(DataFim, "yyyy-MM-dd") & Aspas)

        End If 'If linhaFiltro != "" Then

    End Sub

    ''' <summary>
    ''' Same flow for the grid whose employee number sits in cell index 12, with an extra check for
    ''' pending TipoHora 1 rows.
    ''' </summary>
    Protected Sub chkValidadoPessoal_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim f As Boolean
        Dim DataIni As DateTime
        Dim DataFim As DateTime
        Dim Nemp As Long

        Dim row As GridViewRow
        Dim cellNemp As String

        Dim maxNumCrit As Integer = 6
        Dim arrayCrit(maxNumCrit, 2) As String
        Dim linhaFiltro As String
        Dim Aspas As String
        Dim query As String
        Dim tmp As Double

        'Verificar filtro e datas!

        'Se não existe filtro sai...
        If txtFiltro.Text = "" Then Exit Sub

        arrayCrit(1, 0) = txtFiltroValor1.Text
        arrayCrit(1, 1) = txtFiltroData1.Text
        arrayCrit(2, 0) = txtFiltroValor2.Text
        arrayCrit(2, 1) = txtFiltroData2.Text
        arrayCrit(3, 0) = txtFiltroValor3.Text
        arrayCrit(3, 1) = txtFiltroData3.Text
        arrayCrit(4, 0) = txtFiltroValor4.Text
        arrayCrit(4, 1) = txtFiltroData4.Text
        arrayCrit(5, 0) = txtFiltroValor5.Text
        arrayCrit(5, 1) = txtFiltroData5.Text
        arrayCrit(6, 0) = txtFiltroValor6.Text
        arrayCrit(6, 1) = txtFiltroData6.Text

        linhaFiltro = FuncoesWeb.lerFiltro(CInt(txtFiltro.Text), arrayCrit)

        If linhaFiltro <> "" Then
            If linhaFiltro.Split(";")(2) <> "" Then DataIni = CDate(linhaFiltro.Split(";")(2))
            If linhaFiltro.Split(";")(3) <> "" Then DataFim = CDate(linhaFiltro.Split(";")(3))

            row = sender.parent.parent

            cellNemp = row.Cells(12).Text.Replace("&nbsp;", "")

            Nemp = CLng(cellNemp)
            f = sender.FindControl("chkValidado").Checked

            If InStr(FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                Aspas = "'"
            Else
                Aspas = "#"
            End If
            'Verificar se existe Horas Extra não validadas
            query = "Select HorasEmpregado.NumeroEmpregado From HorasEmpregado WHERE HorasEmpregado.TipoHora = 1 And (HorasEmpregado.Validado Is Null Or HorasEmpregado.Validado = 0) And HorasEmpregado.NumeroEmpregado = " & Nemp & " And HorasEmpregado.Data >= " & Aspas & Format(DataIni, "yyyy-MM-dd") & Aspas & " And HorasEmpregado.Data <= " & Aspas & Format(DataFim, "yyyy-MM-dd") & Aspas

            ' Appending "" turns a missing scalar into "", which Val reads as 0; any returned
            ' employee number such as 37 gives a nonzero value, meaning pending rows exist.
            tmp = Val(LigacaoFastOLEDB.FastExecScalar(query) & "")

            'Se existir algum erro nas horas Extra não valida e manda esta
            If tmp <> 0 And f = True Then
                ' Only reached when checking; unchecking always falls through to the update.
                lblMsg.ForeColor = Drawing.Color.Blue
                lblMsg.Text = "Validar primeiro as anomalias associadas ao empregado."
                lblMsg.Visible = True
                Exit Sub
            Else

                ' Comparing a DateTime to Nothing tests for its default value, so a filter line
                ' with an empty date field, or an employee number below 1, skips the update.
                If Nemp >= 1 And DataIni <> Nothing And DataFim <> Nothing Then



                    query = "UPDATE HorasEmpregado SET HorasEmpregado.Validado=" & IIf(f = True, -1, 0) &
                                              ", RegistadoPor=" & login.NumeroEmpregado &
                                        ", RegistadoEm='" & FuncoesWeb.DataInglesaString(Now()) & "'" &
                                              " WHERE HorasEmpregado.TipoHora = 0 And HorasEmpregado.NumeroEmpregado = " & Nemp &
                                              " And HorasEmpregado.Data >= " & Aspas & Format(DataIni, "yyyy-MM-dd") & Aspas &
                                              " And HorasEmpregado.Data <= " & Aspas & Format(DataFim, "yyyy-MM-dd") & Aspas
                    LigacaoFastOLEDB.FastExecNonQuery(query)
                End If
            End If
        End If 'If linhaFiltro != "" Then
    End Sub
End Class
