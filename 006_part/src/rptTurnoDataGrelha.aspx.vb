' Builds a printable shift calendar report. Page_Load fills the header through Cabecalho, runs the
' report's SQL into grdDados and then writes a script that prints the page and closes the window.
' As the grid binds, grdDados_RowDataBound turns each type 1 row into a month of day cells, each a
' link to TurnoDataGrelha.aspx showing a schedule abbreviation in its text colour. The header row
' must bind first, since it sets NumeroDiasMes, the count of day columns the data rows walk.
' Holidays are loaded into Feriados once and shared by all later rows.
Imports System.Web.UI.WebControls

Partial Public Class relatorios_rptTurnoDataGrelha
    Inherits System.Web.UI.Page

    Public intEsta_Opcao As Integer
    Public blnOcultarCentroCusto As Boolean
    Public blnOcultarOficina As Boolean
    ''' <summary>
    ''' Grid column positions in the data source. Columns 3 to 6 carry helper values and are hidden
    ''' in the header and in every data row, and day columns start at index 7.
    ''' </summary>
    Public Const IndexAno As Integer = 1
    Public Const IndexMes As Integer = 2
    Public Const IndexMes2 As Integer = 3
    Public Const IndexTipo As Integer = 4
    Public Const IndexTurno2 As Integer = 5
    Public Const IndexDataFim2 As Integer = 6

    Private NumeroDiasMes As Integer
    Private PrimeiroDiaMes As Integer

    ''' <summary>
    ''' Holiday table filled by LerFeriados, with intTotFeriados holding the count it returns. With
    ''' upper bound MAX_FERIADOS, the array has 51 by 2 slots.
    ''' </summary>
    Const MAX_FERIADOS As Integer = 50
    Dim Feriados(MAX_FERIADOS, 1)
    Dim FeriadosDescricao(MAX_FERIADOS, 1) As String
    Dim intTotFeriados As Integer

    Private lngCor As Long


    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Me.Title = String.Empty
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Dt As New DataTable

        Call Cabecalho()

        intEsta_Opcao = 13
        ' A field is hidden when the Ocultar value for option 13 and a field name ending in
        ' CentroCusto (or Oficina, below) parses to non-zero.
        blnOcultarCentroCusto = (Val(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%CentroCusto'", -1)) <> 0)
        blnOcultarOficina = (Val(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Oficina'", -1)) <> 0)

        Dt = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(LordaVex.Relatorios.LerSQL())

        grdDados.DataSource = Dt
        grdDados.DataBind()

        ' Opens the print dialog as soon as the script runs and closes the window 250 milliseconds
        ' later.
        Response.Write("<script language='javascript'> { window.print(); window.setTimeout('close()',250)}</script>")
    End Sub

    Protected Sub Cabecalho()
        Dim intImprimirLogo As Integer

        ' Appending an empty string turns a null result into text, so Val yields 0.
        intImprimirLogo = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "")

        lblCronos.Text = "Cronos®"


        lblNomeEmpresa.Text = LordaVex.FuncoesWeb.NomeEmpresa
        ' The company name shows for settings 0, 2, 3 and 5, and the logo for any setting but 0
        ' and 3. So 2 shows both, 1 shows only the logo, and 0 shows only the name.
        lblNomeEmpresa.Visible = (intImprimirLogo = 0) Or (intImprimirLogo = 2) Or (intImprimirLogo = 3) Or (intImprimirLogo = 5)

        ImgCabecalho.Visible = (intImprimirLogo <> 0) And (intImprimirLogo <> 3)
        If ImgCabecalho.Visible Then
            ' The logo is written to Imagens\Logo.jpg from CabecalhosRodapes code 2; if extraction
            ' fails the image is hidden.
            If Not (LordaVex.FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem " & _
                    "From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", _
                    Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg")) Then
                ImgCabecalho.Visible = False
            End If
        End If

        lblTitulo.Text = LordaVex.Relatorios.LerTitulo
    End Sub

    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound
        Dim intIndexInicial As Integer
        Dim intIndexRow As Integer
        Dim intTurno As Integer
        Dim OpenLink As String
        Dim strIndicador As String = ""
        Dim strCharSeparador As String

        Dim datData As Date
        Dim datDataFim As Date
        Dim longCorLetra As Long

        Try
            ' Date literals in the lookups below are wrapped in quotes for a sqloledb connection
            ' and in # signs otherwise.
            If InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") <> 0 Then
                strCharSeparador = "'"
            Else
                strCharSeparador = "#"
            End If

            intIndexInicial = 7
            If e.Row.RowType = DataControlRowType.Header Then
                ' Every column after the seven fixed ones is a day, so a header with 38 cells
                ' gives 31 days.
                NumeroDiasMes = e.Row.Cells.Count - intIndexInicial

                e.Row.Cells(IndexMes2).Visible = False
                e.Row.Cells(IndexTipo).Visible = False
                e.Row.Cells(IndexTurno2).Visible = False
                e.Row.Cells(IndexDataFim2).Visible = False
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                If Val(e.Row.Cells(IndexTipo).Text) = 1 Then
                    intTurno = e.Row.Cells(IndexTurno2).Text
                    ' Builds the first of the month from the year and month cells.
                    datData = CDate(e.Row.Cells(IndexAno).Text & "-" & e.Row.Cells(IndexMes).Text & "-" & 1)
                    e.Row.Cells(IndexMes).Text = Format(datData, "MMM")
                    ' The month's holidays are read once, on the first row of type 1.
                    If intTotFeriados = 0 Then intTotFeriados = LordaVex.FuncoesWeb.LerFeriados(Feriados, datData, DateAdd(DateInterval.Month, 1, datData))

                    ' Resets the end date to Date.MinValue for each row, so unless the DataFim
                    ' cell holds a date, the lookup branch below is never taken.
                    datDataFim = CDate(Nothing)

                    strIndicador = ""
                    ' Index 0 is the first of the month and the date advances one day per column.
                    ' Columns past the month's end, such as 29 to 31 in a 28-day February, fail
                    ' the month check and are left as bound.
                    For intIndexRow = 0 To NumeroDiasMes - 1
                        ' Each day has its own handler, so one failing cell is traced and the
                        ' remaining days still render.
                        Try
                        If intIndexRow > 0 Then
                            datData = DateAdd(DateInterval.Day, 1, datData)
                        End If

                        If e.Row.Cells(IndexDataFim2).Text.Replace("&nbsp;", "") <> "" Then
                            datDataFim = CDate(e.Row.Cells(IndexDataFim2).Text.Replace("&nbsp;", ""))
                        End If


                        If Month(datData) = e.Row.DataItem("Mês") Then
                            e.Row.Cells(intIndexRow + intIndexInicial).Text = e.Row.Cells(intIndexRow + intIndexInicial).Text.Replace("&nbsp;", "")
                            ' An empty day after a shown abbreviation, still within the end date,
                            ' keeps the previous indicator and colour.
                            If ((strIndicador <> "") And _
                                    (e.Row.Cells(intIndexRow + intIndexInicial).Text = "") And _
                                    (datDataFim >= datData)) Then
                                ' continuação do turno
                            ElseIf (e.Row.Cells(intIndexRow + intIndexInicial).Text.Replace("&nbsp;", "") = "") And (strIndicador = "") And (datData <= datDataFim) Then
                                ' The lookup uses the latest TurnoData row starting on or before
                                ' this day, and its end date (none for a shift with no end) replaces the current one.
                                Dim objDataFim As Object = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Top 1 TurnoData.DataFim " & _
                                    "From TurnoData " & _
                                    "Where TurnoData.Turno=" & intTurno & _
                                    " And TurnoData.DataInicio <= " & strCharSeparador & Format(datData, "yyyy-MM-dd") & strCharSeparador & _
                                    " Order By TurnoData.DataInicio DESC")
                                ' A null end date becomes Date.MinValue. On later days the
                                ' continuation test then fails, but the branch that clears the
                                ' indicator is also skipped.
                                datDataFim = IIf(IsDBNull(objDataFim), Nothing, objDataFim)

                                ' The result has the form abbreviation|colour; prefixing an empty
                                ' string turns a missing result into an empty cell.
                                e.Row.Cells(intIndexRow + intIndexInicial).Text = "" & _
                                    LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Top 1 " & _
                                    "Horarios.Abreviatura + '|' + str(Horarios.CorTexto) " & _
                                    "From Horarios INNER JOIN TurnoData ON Horarios.Horario = TurnoData.Horario Where TurnoData.Turno=" & intTurno & _
                                " And TurnoData.DataInicio <= " & strCharSeparador & Format(datData, "yyyy-MM-dd") & strCharSeparador & _
                                    " Order By TurnoData.DataInicio DESC")
                            End If

                            If e.Row.Cells(intIndexRow + intIndexInicial).Text <> "" Then
                                ' Splits the cell at the pipe. For "M|255" the indicator is "M"
                                ' and the colour 255, and both carry over to following
                                ' continuation days.
                                strIndicador = Mid(e.Row.Cells(intIndexRow + intIndexInicial).Text, 1, InStr(e.Row.Cells(intIndexRow + intIndexInicial).Text, "|") - 1)
                                longCorLetra = CLng(Mid(e.Row.Cells(intIndexRow + intIndexInicial).Text, InStr(e.Row.Cells(intIndexRow + intIndexInicial).Text, "|") + 1))
                            ElseIf ((datDataFim <> CDate(Nothing)) And (datData > datDataFim)) Then
                                'Sai da data do turno
                                strIndicador = ""
                            End If

                            ' With vbSunday as the first day, Weekday 1 is Sunday and 7 is
                            ' Saturday. Holidays and weekends keep the default link underline,
                            ' while other days suppress it.
                            If (LordaVex.FuncoesWeb.DiaFeriado(datData, "*", Feriados, intTotFeriados)) Or _
                                (Weekday(datData, vbSunday) = 1) Or _
                                (Weekday(datData, vbSunday) = 7) Then
                                ' The date is appended using the current culture's default
                                ' Date-to-string conversion.
                                OpenLink = "<a href='TurnoDataGrelha.aspx?acc=e&Filtro=" & intTurno & "&DataEdicao=" & datData & "' >"
                            Else
                                OpenLink = "<a href='TurnoDataGrelha.aspx?acc=e&Filtro=" & intTurno & "&DataEdicao=" & datData & "' style='text-decoration: none'>"
                            End If
                            e.Row.Cells(intIndexRow + intIndexInicial).Text = OpenLink & "<font Color='" & LordaVex.FuncoesWeb.ConverterCorStr(longCorLetra) & "'>" & strIndicador & "</font></a>"
                        End If
                        Catch exDia As Exception
                            Trace.Warn("grdDados_RowDataBound", exDia.Message, exDia)
                        End Try
                    Next intIndexRow
                End If
                ' Helper columns are hidden for every data row, type 1 or not, so rows stay
                ' aligned with the header.
                e.Row.Cells(IndexMes2).Visible = False
                e.Row.Cells(IndexTipo).Visible = False
                e.Row.Cells(IndexTurno2).Visible = False
                e.Row.Cells(IndexDataFim2).Visible = False
            End If
        Catch ex As Exception
            Trace.Warn("grdDados_RowDataBound", ex.Message, ex)
            ' Even after a failure, the helper columns are hidden so the row keeps the header's
            ' shape.
            If e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(IndexMes2).Visible = False
                e.Row.Cells(IndexTipo).Visible = False
                e.Row.Cells(IndexTurno2).Visible = False
                e.Row.Cells(IndexDataFim2).Visible = False
            End If
        End Try
    End Sub
End Class
