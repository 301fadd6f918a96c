' Builds a printable monthly staff schedule report and opens the browser's print dialog. Page_Load
' fills the header through Cabecalho, reads the hide flags for the cost-centre and workshop
' columns, then binds the report query to grdDados. During binding, grdDados_RowDataBound takes
' the day count and first day from the header row and keeps them in page fields. For each data row
' it rewrites every day cell as an absence abbreviation, a coloured schedule label or a
' placeholder, and colours weekends and holidays with 255. The holiday table is loaded on the
' first data row and reused by later rows while its count is non-zero.
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class relatorios_rptHorariosPessoal
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Selects which OpcoesCampos rows apply. Page_Load sets it to 13 before the two flag lookups.
    ''' </summary>
    Public intEsta_Opcao As Integer
    Public blnOcultarCentroCusto As Boolean
    Public blnOcultarOficina As Boolean

    'Definir o index das colunas dos Grids
    Public Const IndexNumeroEmpregado = 0
    ''' <summary>
    ''' Fixed positions of the leading columns. The day columns start right after IndexMes, at 6.
    ''' </summary>
    Public Const IndexNome = 1
    Public Const IndexCentroCusto = 2
    Public Const IndexOficina = 3
    Public Const IndexAno = 4
    Public Const IndexMes = 5

    ''' <summary>
    ''' Both are written only while the header row binds and are then read by every data row.
    ''' </summary>
    Dim NumeroDiasMes As Integer
    Dim PrimeiroDiaMes As Integer

    Const MAX_FERIADOS = 50
    ''' <summary>
    ''' Holiday table filled by LerFeriados. intTotFeriados holds how many entries it returned.
    ''' </summary>
    Dim Feriados(MAX_FERIADOS, 1)
    Dim FeriadosDescricao(MAX_FERIADOS, 1) As String
    Dim intTotFeriados As Integer


    Dim lngCor As Long


    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        Title = String.Empty

    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dtbTemp As New System.Data.DataTable

        ' Fills the title, company name and logo before the grid is bound.
        Cabecalho()

        intEsta_Opcao = 13
        ' Val turns the looked-up Ocultar value into a number, and any value other than 0 hides
        ' the column.
        blnOcultarCentroCusto = Not (Val(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%CentroCusto'", -1)) = 0)
        blnOcultarOficina = Not (Val(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Oficina'", -1)) = 0)

        ' The SQL comes from LordaVex.Relatorios.LerSQL. Binding raises grdDados_RowDataBound once
        ' per row, header included.
        dtbTemp = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(LordaVex.Relatorios.LerSQL)

        grdDados.DataSource = dtbTemp
        grdDados.DataBind()

        ' Prints the page, then closes the window 250 ms later.
        Response.Write("<script language='javascript'> { window.print(); window.setTimeout('close()',250)}</script>")

    End Sub
    Protected Sub Cabecalho()
        Dim intImprimirLogo, IntPos As Integer
        Dim StrCaract As String
        ' Appending "" turns a null result into an empty string, so Val gives 0. Values 0 and 3
        ' show only the name, 2 and 5 show both name and logo, and 1 and 4 show only the logo.
        intImprimirLogo = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "")
        lblCronos.Text = "Cronos®"
        lblNomeEmpresa.Text = LordaVex.FuncoesWeb.NomeEmpresa
        lblNomeEmpresa.Visible = ((intImprimirLogo = 0) Or (intImprimirLogo = 2) Or (intImprimirLogo = 3) Or (intImprimirLogo = 5))
        ImgCabecalho.Visible = (Not (intImprimirLogo = 0) And Not (intImprimirLogo = 3))

        If ImgCabecalho.Visible Then
            ' Writes the image from CabecalhosRodapes row 2 to Imagens\Logo.jpg. If that
            ' extraction fails, the logo is hidden.
            If Not (LordaVex.FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=" & 2, Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg")) Then
                ImgCabecalho.Visible = False
            End If
        End If
        lblTitulo.Text = LordaVex.Relatorios.LerTitulo

    End Sub


    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound
        Try
            Dim strFormatoCelula As String
            Dim intNumeroDiasMes, intDia As Integer
            Dim FirstDayofMonth As Date
            Dim LastDayofMonth As Date
            Dim lngCor1, lngCor2 As Long

            Dim intCont, intIndex As Integer

            Dim ArrayStr() As String
            Dim strCelula As String
            Dim decCodigoHora As Decimal
            Dim lngCor As Long
            Dim decHora1 As Decimal = 0
            Dim strH1 As String
            Dim intCodigoFalta As Integer
            Dim decHora1Anterior As Decimal = 0
            Dim strH1Anterior As String

            Dim strCharSeparador As String

            ' Date literals use quotes for the sqloledb provider and # for any other provider.
            If InStr(LordaVex.FuncoesWeb.LerWebConfig("ConnStr"), "sqloledb") Then
                strCharSeparador = "'"
            Else
                strCharSeparador = "#"
            End If

            ' Index of the first day column.
            intIndex = 6

            ' Every cell after the first six is a day. For example, 37 header cells give 31 days,
            ' and the first day header's text gives the starting day.
            If e.Row.RowType = DataControlRowType.Header Then
                'Guardar o número de dias do mês
                NumeroDiasMes = e.Row.Cells.Count - intIndex

                'Primeiro dia do mês
                PrimeiroDiaMes = Val(e.Row.Cells(intIndex).Text)
            End If

            ' The columns are hidden in both header and data rows so that the remaining columns
            ' stay aligned.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(IndexCentroCusto).Visible = Not (blnOcultarCentroCusto)
                e.Row.Cells(IndexOficina).Visible = Not (blnOcultarOficina)
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then

                ' Builds the row's start date from Ano, Mês and PrimeiroDiaMes. LastDayofMonth
                ' lies one month later and bounds the holiday query.
                FirstDayofMonth = CDate(e.Row.DataItem("Ano") & "-" & e.Row.DataItem("Mês") & "-" & PrimeiroDiaMes)
                LastDayofMonth = DateAdd(DateInterval.Month, 1, FirstDayofMonth)

                ' If LerFeriados returns zero, the lookup runs again on the next row.
                If intTotFeriados = 0 Then
                    intTotFeriados = LordaVex.FuncoesWeb.LerFeriados(Feriados, FirstDayofMonth, LastDayofMonth)
                End If

                ' After the first pass the date moves forward one day per column. The loop exits
                ' at the first date outside the row's month, so for a 30-day month the 31st column
                ' is left unchanged.
                For intDia = 0 To NumeroDiasMes - 1

                    If intDia > 0 Then
                        FirstDayofMonth = DateAdd(DateInterval.Day, 1, FirstDayofMonth)
                    End If

                    If Month(FirstDayofMonth) = e.Row.DataItem("Mês") Then
                        decHora1 = 0
                        intCodigoFalta = 0

                        ' A filled day cell holds "schedule|label|absence code", and "&nbsp;"
                        ' marks an empty one. A filled cell needs all three parts for the split to
                        ' work.
                        If Not (e.Row.Cells(intIndex + intDia).Text = "&nbsp;") Then
                            ' The first part is the schedule code, and the third part is an
                            ' optional absence code.
                            decHora1 = CInt(e.Row.Cells(intIndex + intDia).Text.Split("|")(0))
                            If Not (e.Row.Cells(intIndex + intDia).Text.Split("|")(2) = "") Then
                                intCodigoFalta = CInt(e.Row.Cells(intIndex + intDia).Text.Split("|")(2))
                            End If

                        End If

                        ' Holidays, Sundays and Saturdays get font colour 255; all other days get
                        ' 0.
                        If LordaVex.FuncoesWeb.DiaFeriado(FirstDayofMonth, "*", Feriados, intTotFeriados) Or Weekday(FirstDayofMonth, vbSunday) = 1 Or Weekday(FirstDayofMonth, vbSunday) = 7 Then
                            lngCor1 = 255
                        Else
                            lngCor1 = 0
                        End If

                        strFormatoCelula = Right("0" & Day(FirstDayofMonth), 2) & "-" & Right("0" & Month(FirstDayofMonth), 2) & "-" & Year(FirstDayofMonth)

                        ' When the cell carries no absence code, the TipoHora=1 entry in
                        ' HorasEmpregado for that employee and date is used instead.
                        If intCodigoFalta = 0 Then
                            intCodigoFalta = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select HorasEmpregado.CodigoFalta From HorasEmpregado Where HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado=" & e.Row.DataItem("Núm") & " And HorasEmpregado.Data=" & strCharSeparador & Format(FirstDayofMonth, "yyyy-MM-dd") & strCharSeparador) & "")
                        End If

                        If intCodigoFalta <> 0 Then
                            strCelula = LordaVex.FuncoesWeb.LerCampoTabela("Faltas", "Abreviatura", "CodigoFalta=" & intCodigoFalta, "")
                            e.Row.Cells(intIndex + intDia).Text = "<font color='" & LordaVex.FuncoesWeb.ConverterCorStr(lngCor1) & "'>" & strCelula & "</font></a>"

                        Else
                            If decHora1 <> 0 Then
                                ' Both colours are re-read only when the schedule code differs
                                ' from the last non-zero code, so runs of the same schedule reuse
                                ' lngCor2 and lngCor.
                                If decHora1 <> decHora1Anterior Then
                                    lngCor2 = LordaVex.FuncoesWeb.lerCorHorario(decHora1, "CorTexto")
                                End If
                                If decHora1 <> decHora1Anterior Then
                                    lngCor = LordaVex.FuncoesWeb.lerCorHorario(decHora1, "CorFundo")
                                End If
                                strCelula = e.Row.Cells(intIndex + intDia).Text.Split("|")(1)
                                ' On weekends and holidays colour 255 replaces the schedule's text
                                ' colour.
                                e.Row.Cells(intIndex + intDia).Text = "<font color='" & IIf(lngCor1 = 255, LordaVex.FuncoesWeb.ConverterCorStr(lngCor1), LordaVex.FuncoesWeb.ConverterCorStr(lngCor2)) & "'>" & strCelula & "</font></a>"
                                ' The background colour is applied only when it is positive.
                                If lngCor > 0 Then
                                    e.Row.Cells(intIndex + intDia).BackColor = LordaVex.FuncoesWeb.ConverterCorName(lngCor)
                                End If
                            Else
                                ' A day with neither a schedule nor an absence shows underscores.
                                e.Row.Cells(intIndex + intDia).Text = "<font color='" & LordaVex.FuncoesWeb.ConverterCorStr(lngCor1) & "'>___</font></a>"
                            End If
                        End If
                    Else
                        Exit For
                    End If
                    ' Blank days do not reset the remembered schedule code, so after a gap the
                    ' colours are reused if the same schedule resumes.
                    If decHora1 <> 0 Then
                        decHora1Anterior = decHora1
                    End If

                Next

                ' Steps back one day so the date falls inside the row's month, then writes its
                ' abbreviated month name into the Mês column at index 5.
                FirstDayofMonth = DateAdd(DateInterval.Day, -1, FirstDayofMonth)
                e.Row.Cells(intIndex - 1).Text = Format(FirstDayofMonth, "MMM")

            End If
        Catch EX As Exception
        End Try

    End Sub

End Class
