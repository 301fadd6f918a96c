Imports System.Drawing
Imports System.Web.UI.WebControls

Imports LordaVex
Imports LordaVex.DAL.OLEDB
Imports LordaVex.FuncoesWeb


Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page


    Protected Sub grdDadosCentrosCusto_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosCentrosCusto.RowDataBound


        Try

            If e.Row.RowType <> DataControlRowType.Pager Then
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim blnOK As Boolean
                ' Only the exact text "-1" counts as validated; "0", "1", "True" or an empty cell
                ' all leave blnOK False.
                blnOK = CBool(IIf(e.Row.Cells(11).Text = "-1", True, False))
                CType(e.Row.Cells(8).FindControl("chkValidado"), CheckBox).Checked = blnOK


                Dim lngCor As Long
                ' Val returns 0 for empty or non-numeric text, so such a cell picks lngCor30 just
                ' as a real zero does.
                If Val(e.Row.Cells(12).Text) = 0 Then
                    lngCor = lngCor30
                Else
                    lngCor = lngCor31
                End If


                ' A validated row switches to a second pair of colors: lngCor30 becomes lngCor32
                ' and any other value becomes lngCor33. For example, cell 12 = "5" with cell 11 =
                ' "-1" gives lngCor31 first, then lngCor33.
                If blnOK Then
                    lngCor = CLng(IIf(lngCor = lngCor30, lngCor32, lngCor33))
                End If

                Dim varCor As String
                ' Columns 1 to 7 keep their bound text, wrapped in an anchor without underline and
                ' a font tag in the chosen color; column 0 and the checkbox column are left as
                ' bound.
                For intCols = 1 To 7
                    varCor = "<a style='text-decoration: none'>"
                    e.Row.Cells(intCols).Text = varCor & "<font color='" & LordaVex.FuncoesWeb.ConverterCorStr(lngCor) & "'>" & e.Row.Cells(intCols).Text & "</font></a>"
                Next
                ' Disabling the cell makes the checkbox display only, so the validated state
                ' cannot be changed from this grid.
                e.Row.Cells(8).Enabled = False
            End If


            ' Visibility is set on header and data rows alike so header cells stay aligned with
            ' the data below them; columns 2-4 follow blnOcultarHoras and 5-7 follow
            ' blnOcultarTurnos.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(2).Visible = Not (blnOcultarHoras)
                e.Row.Cells(3).Visible = Not (blnOcultarHoras)
                e.Row.Cells(4).Visible = Not (blnOcultarHoras)
                e.Row.Cells(5).Visible = Not (blnOcultarTurnos)
                e.Row.Cells(6).Visible = Not (blnOcultarTurnos)
                e.Row.Cells(7).Visible = Not (blnOcultarTurnos)


                ' Columns 9 to 12 are always hidden; hiding does not clear their Text, and 11 and
                ' 12 have already been read above for this row.
                e.Row.Cells(9).Visible = False
                e.Row.Cells(10).Visible = False
                e.Row.Cells(10).Visible = False
                e.Row.Cells(10).Visible = False

                e.Row.Cells(11).Visible = False
                e.Row.Cells(12).Visible = False
            End If

        Catch ex As Exception
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True

        End Try

    End Sub

    ''' <summary>
    ''' Moving to another page reruns Pesquisar. That rebuilds the filter from the text boxes,
    ''' resets the detail panels and reloads the grid, instead of rebinding the data already held.
    ''' </summary>
    Protected Sub grdDadosCentrosCusto_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDadosCentrosCusto.PageIndexChanging
        Me.grdDadosCentrosCusto.PageIndex = e.NewPageIndex
        Me.Pesquisar()
    End Sub

    ''' <summary>
    ''' Builds and runs the crosstab query of punches for grdDadosPonto in two stages. It first
    ''' finds the largest number of punches any matching employee has on one day, which sets
    ''' maxPontosDia. It then selects detail rows from qryPontoRefCruzada, joined to extras,
    ''' absences and processed days, and unions per-employee totals from qryTotaisRefCruzada. The
    ''' employee comes from lblNumeroEmpregado and the base filter from lblSqlFiltroRegisto, so both
    ''' must be set before the call.
    ''' </summary>
    Private Sub CarregaGrelhaPonto()
        Dim objListaPonto As New DAL.OLEDB.LigacaoOLEDB
        Dim dt1 As New DataTable
        Dim dt2 As New DataTable
        Dim lngNumeroEmpregado As Long
        Dim strCmd As String = ""
        Dim strCmdES As String
        Dim strSQLTotalSelect As String = ""
        Dim strCmdFinal As String = ""
        Dim strSQLSelect As String
        Dim strSQLTot As String = ""
        Dim strSQLConstr As String


        Dim blnOcultarFaltas As Boolean

        'ver os pontos que o empregado tem registados num determinado dia
        'Se tem mais de 4 pontos por dia - formato da grelha----

        Dim strTimeAbre As String
        Dim strTimeFecha As String

        strTimeAbre = "<FONT style=""BACKGROUND-COLOR: #330099"" color=""#ffffff"">"
        strTimeFecha = "</FONT>"
        Try

            ' Val yields 0 for a blank label, which selects the all-employees path below; -1 and
            ' -2 have their own handling.
            lngNumeroEmpregado = CLng(Val(lblNumeroEmpregado.Text))
            strSQLConstr = lblSqlFiltroRegisto.Text
            blnOcultarFaltas = True
            strCmdES = "SELECT Ponto.NumeroEmpregado, Ponto.Data, Ponto.DataHora"

            Dim filtro As String
            Dim datahini As Date
            Dim datahfim As Date
            Dim data2 As String

            'Se utiliza SQL
            Dim ch As String
            Dim vetorC(6, 2) As String
            filtro = ""
            datahini = Nothing
            datahfim = Nothing
            Dim datainicio As String
            datainicio = ""
            data2 = ""

            ' The delimiter for date literals depends on the connection string: one naming the
            ' sqloledb provider gets single quotes, anything else gets #.
            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                ch = "'"
            Else
                ch = "#"
            End If
            strCmdES = "SELECT Ponto.NumeroEmpregado, Ponto.Data, Ponto.DataHora"

            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                ch = "'"
            Else
                ch = "#"
            End If

            data2 = ""
            If Me.txtFiltro.Text <> "" Then
                ' Rows 1 to 6 of vetorC hold each filter value in column 0 and its date in column
                ' 1; row 0 and column 2 stay Nothing.
                vetorC(1, 0) = Me.txtFiltroValor1.Text
                vetorC(1, 1) = Me.txtFiltroData1.Text
                vetorC(2, 0) = Me.txtFiltroValor2.Text
                vetorC(2, 1) = Me.txtFiltroData2.Text
                vetorC(3, 0) = Me.txtFiltroValor3.Text
                vetorC(3, 1) = Me.txtFiltroData3.Text
                vetorC(4, 0) = Me.txtFiltroValor4.Text
                vetorC(4, 1) = Me.txtFiltroData4.Text
                vetorC(5, 0) = Me.txtFiltroValor5.Text
                vetorC(5, 1) = Me.txtFiltroData5.Text
                vetorC(6, 0) = Me.txtFiltroValor6.Text
                vetorC(6, 1) = Me.txtFiltroData6.Text

                ' CInt throws on non-numeric filter text, which is caught by the Catch below.
                filtro = lerFiltro(CInt(Me.txtFiltro.Text), vetorC)
            End If

            ' The filter string is split on ";" and fields 2 and 3 are parsed as start and end
            ' dates. Fewer than four fields raises an index error, and non-date text raises a
            ' CDate error; both are caught below.
            If filtro <> "" Then
                If filtro.Split(";")(2) <> "" Then
                    datahini = CDate(filtro.Split(";")(2))
                Else
                    datahini = Nothing
                End If

                If filtro.Split(";")(3) <> "" Then
                    datahfim = CDate(filtro.Split(";")(3))
                Else
                    datahfim = Nothing
                End If
            End If


            ' When the stored filter refers to RegistosDia, that column is added to the inner
            ' select so the filter can use it, and the later GROUP BY includes it.
            If InStr(strSQLConstr, "RegistosDia") <> 0 Then
                strCmdES = strCmdES & ", DiasProcEmpregado.RegistosDia"
            End If

            ' Stored filters use # as the date delimiter; the sqloledb provider needs single
            ' quotes instead.
            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 And strSQLConstr <> "" Then
                strSQLConstr = StrTran(strSQLConstr, "#", "'", 0, 0)
            End If

            ' With no employee and no filter, the query is limited to punches dated today or
            ' later. With sqloledb this gives Ponto.Data >= followed by today's yyyy-MM-dd date in
            ' single quotes.
            If lngNumeroEmpregado = 0 And strSQLConstr = "" Then
                strSQLConstr = " Ponto.Data >= " & ch & Format(Now, "yyyy-MM-dd") & ch
            End If

            Dim strCmdEs2 As String
            strSQLSelect = ""
            strCmdEs2 = ""
            Dim constr2 As String
            constr2 = strSQLConstr
            ' Bare column names are qualified only when surrounded by spaces, so
            ' "NumeroEmpregado=5", or a name at the very start of the string, is left unchanged.
            ' constr2 is taken before the cost-centre clause is added to strSQLConstr; the count
            ' query gets that restriction from its own WHERE instead.
            constr2 = StrTran(strSQLConstr, " NumeroEmpregado ", " Ponto.NumeroEmpregado ", 0, 0)
            constr2 = StrTran(constr2, " CentroCusto ", " Pessoal.CentroCusto ", 0, 0)

            strCmdES = strCmdES & " FROM Ponto INNER JOIN Pessoal ON Ponto.NumeroEmpregado = Pessoal.NumeroEmpregado"
            strCmdES = strCmdES & " INNER JOIN DiasProcEmpregado ON DiasProcEmpregado.NumeroEmpregado=Ponto.NumeroEmpregado And DiasProcEmpregado.Inicio=Ponto.Data"

            ' Administrators, users with Pessoal permission and single-employee requests (number 1
            ' or more) get an open WHERE 1=1 that later AND clauses extend. Employee -2 gets the
            ' same open WHERE regardless of permissions.
            If (permissoesPonto.utilizadorAdministrador = True Or permissoesPonto.Pessoal = True Or lngNumeroEmpregado >= 1) And lngNumeroEmpregado <> -2 Then
                strCmdES = strCmdES & " WHERE 1=1"
            ElseIf lngNumeroEmpregado = 0 And lngNumeroEmpregado <> -2 Then
                strCmd = "Select PessoalCentrosCusto.CentroCusto From PessoalCentrosCusto Where PessoalCentrosCusto.NumeroEmpregado =" & login.NumeroEmpregado
                dt1 = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strCmd)
                strCmdES = strCmdES & " WHERE Pessoal.CentroCusto IN (" & strCmd & ")"
                strSQLConstr = "( " & strSQLConstr & " ) And Pessoal.CentroCusto IN (" & strCmd & ")"
            ElseIf lngNumeroEmpregado = -2 Then
                strCmdES = strCmdES & " WHERE 1=1"
            End If

            ' A value of -1 skips the count query, so maxPontosDia keeps whatever value it already
            ' holds.
            If lngNumeroEmpregado <> -1 Then
                strCmdES = strCmdES & " AND " & constr2

                'procurar os maximos registos por dia para definir executar logo pergunta..(maxPontosDia)---- 
                strCmdES = "Select NumeroEmpregado, Data, Count(DataHora) AS MaxPontos From (" & strCmdES

                ' The inner query groups by employee, date and punch time, so identical timestamps
                ' count once. The outer query counts per employee and day and sorts descending, so
                ' the first row holds the maximum. Example: 5 distinct punches on one day and 3 on
                ' another gives 5.
                If InStr(strSQLConstr, "RegistosDia") <> 0 Then
                    strCmdES = strCmdES & " GROUP BY Ponto.NumeroEmpregado, Ponto.Data, Ponto.DataHora, DiasProcEmpregado.RegistosDia ) As QPonto"
                Else
                    strCmdES = strCmdES & " GROUP BY Ponto.NumeroEmpregado, Ponto.Data, Ponto.DataHora ) As QPonto"
                End If
                strCmdES = strCmdES & " GROUP BY NumeroEmpregado, Data ORDER BY  Count(DataHora) Desc"
                dt1 = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strCmdES)

                ' With no matching punches, the jump leaves maxPontosDia unchanged and goes
                ' straight to building the crosstab.
                If dt1.Rows.Count = 0 Then GoTo saida_leitura
                maxPontosDia = CInt(dt1.Rows(0).Item(2))

                ' The number of punch columns is capped at 20 per day.
                If maxPontosDia > 20 Then maxPontosDia = 20
            End If

saida_leitura:

            If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                ' With sqloledb, an odd maximum is rounded up to even: 5 becomes 6 (5 + 5 Mod 2),
                ' while 6 stays 6.
                maxPontosDia = maxPontosDia + (maxPontosDia Mod 2)
                ' lercamposSql builds the select list; strSQLTot, passed in empty, is what the
                ' totals SELECT uses after this call.
                strSQLSelect = lercamposSql(strSQLConstr, strCmdEs2, strSQLTot, False, 0, "")

                ' The filter is retargeted at qryPontoRefCruzada by replacing space-delimited
                ' tokens, qualified names before bare ones. For example, " Ponto.Data >= '...'"
                ' becomes " qryPontoRefCruzada.Data >= '...'". Names touching an operator or
                ' bracket are not matched.
                strSQLConstr = StrTran(strSQLConstr, " Pessoal.NumeroEmpregado ", " qryPontoRefCruzada.NumeroEmpregado ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " Ponto.NumeroEmpregado ", " qryPontoRefCruzada.NumeroEmpregado ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " Ponto.Data ", " qryPontoRefCruzada.Data ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " Data ", " qryPontoRefCruzada.Data ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " NumeroEmpregado ", " qryPontoRefCruzada.NumeroEmpregado ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " Ponto.NumeroEmpregado ", " qryPontoRefCruzada.NumeroEmpregado ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " Ponto.Data ", " qryPontoRefCruzada.Data ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " Data ", " qryPontoRefCruzada.Data ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " CentroCusto ", " qryPontoRefCruzada.CentroCusto ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " Pessoal.Nome ", " qryPontoRefCruzada.Nome ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " Pessoal.CentroCusto ", " qryPontoRefCruzada.CentroCusto ", 0, 0)
                strSQLConstr = StrTran(strSQLConstr, " Pessoal.Categoria ", " qryPontoRefCruzada.Categoria ", 0, 0)
                ' A select list containing a column that starts with "[S_" needs
                ' qryPontoRefCruzadaSubsidios, so only then is it joined, together with Pessoal.
                ' Otherwise the query reads DiasProcEmpregado, qryPontoRefCruzada and the extras
                ' and absences queries.
                If InStr(strSQLSelect, "[S_") > 0 Then
                    strCmd = "SELECT " & strSQLSelect & " FROM qryPontoRefCruzadaSubsidios RIGHT JOIN (DiasProcEmpregado INNER JOIN (((qryPontoRefCruzada INNER JOIN Pessoal ON qryPontoRefCruzada.NumeroEmpregado = Pessoal.NumeroEmpregado) LEFT JOIN qryPontoRefCruzadaExtras ON (qryPontoRefCruzada.NumeroEmpregado = qryPontoRefCruzadaExtras.NumeroEmpregadoE) AND (qryPontoRefCruzada.Data = qryPontoRefCruzadaExtras.DataE)) LEFT JOIN qryPontoRefCruzadaFaltas ON (qryPontoRefCruzada.Data = qryPontoRefCruzadaFaltas.DataF) AND (qryPontoRefCruzada.NumeroEmpregado = qryPontoRefCruzadaFaltas.NumeroEmpregadoF)) ON (DiasProcEmpregado.Inicio = qryPontoRefCruzada.Data) AND (DiasProcEmpregado.NumeroEmpregado = qryPontoRefCruzada.NumeroEmpregado)) ON (qryPontoRefCruzadaSubsidios.NumeroEmpregadoS = qryPontoRefCruzada.NumeroEmpregado) AND (qryPontoRefCruzadaSubsidios.DataS = qryPontoRefCruzada.Data)"
                Else

                    strCmd = "SELECT " & strSQLSelect & " FROM DiasProcEmpregado INNER JOIN ((qryPontoRefCruzada LEFT JOIN qryPontoRefCruzadaExtras ON (qryPontoRefCruzada.NumeroEmpregado = qryPontoRefCruzadaExtras.NumeroEmpregadoE) AND (qryPontoRefCruzada.Data = qryPontoRefCruzadaExtras.DataE)) LEFT JOIN qryPontoRefCruzadaFaltas ON (qryPontoRefCruzada.Data = qryPontoRefCruzadaFaltas.DataF) AND (qryPontoRefCruzada.NumeroEmpregado = qryPontoRefCruzadaFaltas.NumeroEmpregadoF)) ON (DiasProcEmpregado.Inicio = qryPontoRefCruzada.Data) AND (DiasProcEmpregado.NumeroEmpregado = qryPontoRefCruzada.NumeroEmpregado)"
                End If
                ' In this branch rows with Anulado = -1 are excluded; the other branch applies no
                ' such condition.
                strCmd = strCmd & " WHERE qryPontoRefCruzada.Anulado <> -1 And " & strSQLConstr

                ' The totals reuse the same filter, with the query name swapped to
                ' qryTotaisRefCruzada.
                strSQLTotalSelect = "SELECT " & strSQLTot & " FROM qryTotaisRefCruzada"
                strSQLTotalSelect = strSQLTotalSelect & " WHERE " & Replace(strSQLConstr, "qryPontoRefCruzada", "qryTotaisRefCruzada")
            Else

                ' On the non-sqloledb path only " Ponto." prefixes are retargeted; Pessoal and
                ' CentroCusto are always joined here, so their columns still resolve.
                strSQLSelect = lercamposSql(strSQLConstr, strCmdEs2, strSQLTot, False, 0, "")
                strSQLConstr = StrTran(strSQLConstr, " Ponto.", " qryPontoRefCruzada.", 0, 0)
                strCmd = "SELECT " & strSQLSelect & " FROM qryPontoRefCruzadaSubsidios RIGHT JOIN (CentroCusto RIGHT JOIN (DiasProcEmpregado INNER JOIN (((qryPontoRefCruzada INNER JOIN Pessoal ON qryPontoRefCruzada.NumeroEmpregado = Pessoal.NumeroEmpregado) LEFT JOIN qryPontoRefCruzadaExtras ON (qryPontoRefCruzada.Data = qryPontoRefCruzadaExtras.DataE) AND (qryPontoRefCruzada.NumeroEmpregado = qryPontoRefCruzadaExtras.NumeroEmpregadoE)) LEFT JOIN qryPontoRefCruzadaFaltas ON (qryPontoRefCruzada.NumeroEmpregado = qryPontoRefCruzadaFaltas.NumeroEmpregadoF) AND (qryPontoRefCruzada.Data = qryPontoRefCruzadaFaltas.DataF)) ON (DiasProcEmpregado.NumeroEmpregado = qryPontoRefCruzada.NumeroEmpregado) AND (DiasProcEmpregado.Inicio = qryPontoRefCruzada.Data)) ON CentroCusto.CentroCusto = Pessoal.CentroCusto) ON (qryPontoRefCruzadaSubsidios.DataS = qryPontoRefCruzada.Data) AND (qryPontoRefCruzadaSubsidios.NumeroEmpregadoS = qryPontoRefCruzada.NumeroEmpregado)"

                strCmd = strCmd & " WHERE " & strSQLConstr
                strSQLTotalSelect = "SELECT " & strSQLTot & " FROM qryTotaisRefCruzada"
                ' For the totals, both Pessoal. and qryPontoRefCruzada references point to
                ' qryTotaisRefCruzada, since that query is the only source.
                strSQLTotalSelect = strSQLTotalSelect & " WHERE " & Replace(Replace(strSQLConstr, "Pessoal.", "qryTotaisRefCruzada."), "qryPontoRefCruzada", "qryTotaisRefCruzada")
            End If

            ' The totals are grouped per employee, giving one row each.
            strSQLTotalSelect = strSQLTotalSelect & " Group By qryTotaisRefCruzada.NumeroEmpregado"


            ' UNION needs the detail select list and strSQLTot to have the same number of columns.
            ' Ordering by NumeroEmpregado2 first, only when all employees are listed, keeps each
            ' employee's days and totals together.
            strCmdFinal = strCmd & " Union " & strSQLTotalSelect & IIf(lngNumeroEmpregado = 0, " Order By NumeroEmpregado2, Data2, Tipo", " Order By Data2, Tipo")

            objListaPonto.DataAdapter.SelectCommand.CommandText = strCmdFinal
            objListaPonto.DataAdapter.Fill(dt2)

            ' NumColunas is set before DataBind, so it already holds the column count while the
            ' rows of grdDadosPonto bind.
            NumColunas = dt2.Columns.Count

            Me.grdDadosPonto.DataSource = dt2
            Me.grdDadosPonto.DataBind()


        Catch ex As Exception

            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True

        End Try
    End Sub

    ''' <summary>
    ''' Paging rebuilds and reruns the whole crosstab query before binding the new page.
    ''' </summary>
    Protected Sub grdDadosPonto_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDadosPonto.PageIndexChanging
        Me.grdDadosPonto.PageIndex = e.NewPageIndex
        CarregaGrelhaPonto()

    End Sub

    ''' <summary>
    ''' Builds the criteria from the filter text boxes, keeps them in lblSqlFiltro, hides the detail
    ''' panels and reloads grdDadosCentrosCusto. The categories and personnel grids load only when
    ''' their extra conditions are non-empty. The CInt on txtFiltro is outside any Try, so
    ''' non-numeric text raises to the caller.
    ''' </summary>
    Protected Sub Pesquisar()
        Dim strCriterio As String
        Dim strFiltroWhere1 As String
        Dim strFiltroWhere2 As String
        ' Rows 1 to 6 hold value and date pairs in columns 0 and 1; row 0 and column 2 are not
        ' filled.
        Dim matrizFiltro1(6, 2) As String
        strFiltroWhere1 = ""
        strFiltroWhere2 = ""

        strCriterio = ""

        If Me.txtFiltro.Text <> "" Then
            matrizFiltro1(1, 0) = Me.txtFiltroValor1.Text
            matrizFiltro1(1, 1) = Me.txtFiltroData1.Text
            matrizFiltro1(2, 0) = Me.txtFiltroValor2.Text
            matrizFiltro1(2, 1) = Me.txtFiltroData2.Text
            matrizFiltro1(3, 0) = Me.txtFiltroValor3.Text
            matrizFiltro1(3, 1) = Me.txtFiltroData3.Text
            matrizFiltro1(4, 0) = Me.txtFiltroValor4.Text
            matrizFiltro1(4, 1) = Me.txtFiltroData4.Text
            matrizFiltro1(5, 0) = Me.txtFiltroValor5.Text
            matrizFiltro1(5, 1) = Me.txtFiltroData5.Text
            matrizFiltro1(6, 0) = Me.txtFiltroValor6.Text
            matrizFiltro1(6, 1) = Me.txtFiltroData6.Text
            strCriterio = CriaFiltro2(CInt(Me.txtFiltro.Text), matrizFiltro1)

            If strCriterio <> "" Then
                ' With the sqloledb provider, every # in the criteria becomes a single quote.
                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                    strCriterio = Replace(strCriterio, "#", "'")
                End If


            End If
        End If

        lblSqlFiltro.Text = strCriterio

        pnlCentroCusto.Visible = False
        pnlFaltasExtras.Visible = False
        pnlFaltasExtrasPonto.Visible = False
        pnlPessoalDetalhe.Visible = False
        pnlPonto.Visible = False
        lblEmpregadoEmEdicao.Visible = False
        lnkFaltasExtrasSair.Visible = False
        ' Clearing lblNumeroEmpregado means a later CarregaGrelhaPonto reads employee 0, the
        ' all-employees case, until a number is set again.
        lblNumeroEmpregado.Text = ""
        lnkEmpregadoDetalhe.Visible = False
        lnkEmpregadoDetalheOcultar.Visible = False

        pnlHorarios.Visible = False
        pnlHorariosPeriodos.Visible = False
        grdDadosCentrosCusto.Visible = True

        Me.CarregaGrelhaCentrosCusto(strCriterio, False)

        ' Each deeper level adds its condition with And: categories use strFiltroWhere1, and
        ' personnel add strFiltroWhere2 on top of that.
        If strFiltroWhere1 <> "" Then
            pnlCategorias.Visible = True

            strCriterio = strCriterio & IIf(strFiltroWhere1 <> "", " And ", "") & strFiltroWhere1
            Me.CarregaGrelhaCategorias(strCriterio, False)

            If strFiltroWhere2 <> "" Then
                pnlPessoal.Visible = True
                grdDadosPessoal.Visible = True
                strCriterio = strCriterio & IIf(strCriterio <> "", " And ", "") & strFiltroWhere2

                ' lblCategoria shows the bare category value, so "Categoria = 'A1'" yields A1.
                lblCategoria.Text = strFiltroWhere2.Replace("Categoria = ", "")
                lblCategoria.Text = lblCategoria.Text.Replace("'", "")

                Me.CarregaGrelhaPessoal(strCriterio, False)

            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds the criteria the same way as Pesquisar, but shows only the single grdDadosCentroCusto
    ''' grid and hides grdDadosCentrosCusto, categories and personnel. Unlike Pesquisar, it leaves
    ''' the visibility of pnlCentroCusto as it was.
    ''' </summary>
    Protected Sub Pesquisar2()
        Dim strCriterio As String
        Dim strFiltroWhere2 As String
        Dim matrizFiltro1(6, 2) As String

        strFiltroWhere2 = ""

        strCriterio = ""


        If Me.txtFiltro.Text <> "" Then
            matrizFiltro1(1, 0) = Me.txtFiltroValor1.Text
            matrizFiltro1(1, 1) = Me.txtFiltroData1.Text
            matrizFiltro1(2, 0) = Me.txtFiltroValor2.Text
            matrizFiltro1(2, 1) = Me.txtFiltroData2.Text
            matrizFiltro1(3, 0) = Me.txtFiltroValor3.Text
            matrizFiltro1(3, 1) = Me.txtFiltroData3.Text
            matrizFiltro1(4, 0) = Me.txtFiltroValor4.Text
            matrizFiltro1(4, 1) = Me.txtFiltroData4.Text
            matrizFiltro1(5, 0) = Me.txtFiltroValor5.Text
            matrizFiltro1(5, 1) = Me.txtFiltroData5.Text
            matrizFiltro1(6, 0) = Me.txtFiltroValor6.Text
            matrizFiltro1(6, 1) = Me.txtFiltroData6.Text
            strCriterio = CriaFiltro2(CInt(Me.txtFiltro.Text), matrizFiltro1)

            If strCriterio <> "" Then
                If InStr(LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                    strCriterio = Replace(strCriterio, "#", "'")
                End If


            End If
        End If

        lblSqlFiltro.Text = strCriterio

        pnlFaltasExtras.Visible = False
        pnlFaltasExtrasPonto.Visible = False
        pnlPessoalDetalhe.Visible = False
        pnlPonto.Visible = False
        lblEmpregadoEmEdicao.Visible = False
        lnkFaltasExtrasSair.Visible = False
        lblNumeroEmpregado.Text = ""
        lnkEmpregadoDetalhe.Visible = False
        lnkEmpregadoDetalheOcultar.Visible = False

        pnlHorarios.Visible = False
        pnlHorariosPeriodos.Visible = False
        grdDadosCentrosCusto.Visible = False

        pnlCategorias.Visible = False
        pnlPessoal.Visible = False
        grdDadosCentroCusto.Visible = True


        Me.CarregaGrelhaCentroCusto(strCriterio, False)

    End Sub


    ''' <summary>
    ''' Views "3" and "4" go to Pesquisar2's single cost-centre grid; any other value, including an
    ''' empty selection, runs Pesquisar.
    ''' </summary>
    Protected Sub Pesquisar3_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar3.Click
        pnlCategorias.Visible = False
        pnlPessoal.Visible = False

        If cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4" Then
            Me.Pesquisar2()
        Else
            Me.Pesquisar()
        End If
    End Sub

    ''' <summary>
    ''' Routes the search the same way as Pesquisar3_Click, as do the Pesquisar5 and Pesquisar6
    ''' handlers.
    ''' </summary>
    Protected Sub Pesquisar4_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar4.Click
        pnlCategorias.Visible = False
        pnlPessoal.Visible = False

        If cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4" Then
            Me.Pesquisar2()
        Else
            Me.Pesquisar()
        End If
    End Sub

    Protected Sub Pesquisar5_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar5.Click
        pnlCategorias.Visible = False
        pnlPessoal.Visible = False

        If cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4" Then
            Me.Pesquisar2()
        Else
            Me.Pesquisar()
        End If
    End Sub

    Protected Sub Pesquisar6_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles Pesquisar6.Click
        pnlCategorias.Visible = False
        pnlPessoal.Visible = False

        If cboVisualizacao.SelectedValue = "3" Or cboVisualizacao.SelectedValue = "4" Then
            Me.Pesquisar2()
        Else
            Me.Pesquisar()
        End If
    End Sub



    Private Sub InicializaEdit(ByVal blnInserir As Boolean, ByVal blnImportar As Boolean)

        Try

        Catch ex As Exception

        End Try

    End Sub


End Class
