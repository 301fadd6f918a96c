' Prints a report of dated records with start, end, hours, value and notes, then opens the print
' dialog. Page_Load reads per-field hide options from OpcoesCampos and shifts the shared
' column-index fields to match. It also loads the default currency symbol and then binds grdDados.
' grdDados_RowDataBound relies on those indexes and that symbol, so they must be set before
' DataBind. It formats money, dates and times, turns note codes into text, and hides the last
' three columns.
Imports System.Data.Odbc
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class relatorios_rptExtras
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This is the Opcao value used to select this report's rows in OpcoesCampos.
    ''' </summary>
    Public intEsta_Opcao As Integer = 3
    Public blnOcultarCentroCusto As Boolean
    Public blnOcultarOficina As Boolean
    Public blnOcultarJustificacao As Boolean
    Public blnOcultarValorHoras As Boolean
    ''' <summary>
    ''' These are grid column positions with every optional column present. Page_Load lowers them
    ''' for each hidden column. For example, hiding both CentroCusto and Oficina moves indexDia from
    ''' 4 to 2, indexTotal from 7 to 5 and indexNotas from 13 to 11.
    ''' </summary>
    Public indexDia As Integer = 4
    Public indexData As Integer = 5
    Public indexDataInicio As Integer = 6
    Public indexValorHoras As Integer = 9
    Public indexNotas As Integer = 13
    Public indexCpoCodigoExtra As Integer = 14
    Public indexTotal As Integer = 7

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Title = String.Empty
    End Sub

    ''' <summary>
    ''' The symbol is either empty or has a leading space, so it can be appended directly to a
    ''' number.
    ''' </summary>
    Public strMoedaSimbolo As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' verificar os campos mostrados
        '-----------------------------------
        Dim tblDadosRelatorio As New DataTable
        Cabecalho()

        'OPCOES DE CAMPOS
        'CENTRO DE CUSTOS
        blnOcultarCentroCusto = Val(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%CentroCusto'", CStr(-1))) <> 0

        'OFICINA
        blnOcultarOficina = Val(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Oficina'", CStr(-1))) <> 0

        'JUSTIFICAÇÃO
        blnOcultarJustificacao = LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%JustificacaoExtra'", CStr(-1))

        'VALOR DAS HORAS
        blnOcultarValorHoras = LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like 'Valor'", CStr(-1))

        ' CentroCusto and Oficina sit before every indexed column, so hiding either one shifts
        ' them all by one. If the value CStr(-1) comes back from LerCampoTabela, Val gives -1 and
        ' the column counts as hidden.
        If blnOcultarCentroCusto Then
            indexDia -= 1
            indexData -= 1
            indexDataInicio -= 1
            indexValorHoras -= 1
            indexNotas -= 1
            indexCpoCodigoExtra -= 1
            indexTotal -= 1
        End If

        If blnOcultarOficina Then
            indexDia -= 1
            indexData -= 1
            indexDataInicio -= 1
            indexValorHoras -= 1
            indexNotas -= 1
            indexCpoCodigoExtra -= 1
            indexTotal -= 1
        End If

        ' The hours-value and justification columns sit before Notas and the code column only. The
        ' string results assigned to these two flags go through implicit Boolean conversion, so
        ' "0" gives False and "-1" gives True.
        If blnOcultarValorHoras Then
            indexNotas -= 1
            indexCpoCodigoExtra -= 1
        End If

        If blnOcultarJustificacao Then
            indexNotas -= 1
            indexCpoCodigoExtra -= 1
        End If


        ' MoedaDefault=-1 selects the default currency. Appending "" turns a null result into an
        ' empty string.
        strMoedaSimbolo = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select Moedas.Simbolo From Moedas Where MoedaDefault=-1") & ""
        If strMoedaSimbolo <> "" Then
            strMoedaSimbolo = " " & strMoedaSimbolo
        End If


        ' The query text comes from LordaVex.Relatorios.LerSQL. Binding must follow the index
        ' adjustments above.
        tblDadosRelatorio = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(LordaVex.Relatorios.LerSQL)

        grdDados.DataSource = tblDadosRelatorio
        grdDados.DataBind()


        Response.Write("<script language='javascript'> { window.print(); window.setTimeout('close()',250)}</script>")

    End Sub

    Protected Sub Cabecalho()

        ' The logo and name rules match the other report: 0 and 3 show the name only, 1 and 4 the
        ' logo only, and 2 and 5 show both.
        Dim intImprimirLogo As Integer = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "")

        lblCronos.Text = "Cronos" & Chr(174)
        lblNomeEmpresa.Text = LordaVex.FuncoesWeb.NomeEmpresa
        lblNomeEmpresa.Visible = intImprimirLogo = 0 Or intImprimirLogo = 2 Or intImprimirLogo = 3 Or intImprimirLogo = 5

        ' logotipo
        ImgCabecalho.Visible = intImprimirLogo <> 0 And intImprimirLogo <> 3
        If ImgCabecalho.Visible Then
            If Not LordaVex.FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ImgCabecalho.Visible = False
            End If
        End If

        ' titulo
        lblTitulo.Text = LordaVex.Relatorios.LerTitulo
    End Sub

    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound

        Dim intCodigoJustificacao As Integer
        Dim lngNota As Long
        Dim strNota As String
        Dim ex As Exception

        ' Any exception, such as CDate on a null date field, is swallowed. The row then renders as
        ' far as it had been formatted.
        Try

            If e.Row.RowType = DataControlRowType.DataRow Then
                ' alterar money
                If (e.Row.Cells(indexTotal).Text) = "Total" Then
                    ' A row whose indexTotal cell reads "Total" gets only its value formatted, and
                    ' the date conversions are skipped for it.
                    If blnOcultarValorHoras = False Then
                        ' A comma is swapped for a dot so Val can parse it. For example, "12,5"
                        ' becomes 12.5, which is shown as "12.50" plus the symbol.
                        e.Row.Cells(indexValorHoras).Text = Format(Val(e.Row.Cells(indexValorHoras).Text.Replace(",", ".")), "0.00") & strMoedaSimbolo
                    End If
                Else
                    ' Dates and times are read by field name from DataItem, not from cell text.
                    ' Início, Fim and Horas are written to indexDataInicio and the two cells after
                    ' it.
                    If blnOcultarValorHoras = False Then
                        e.Row.Cells(indexValorHoras).Text = Format(Val(e.Row.Cells(indexValorHoras).Text.Replace(",", ".")), "0.00") & strMoedaSimbolo
                    End If
                    'd-Dia
                    e.Row.Cells(indexDia).Text = LordaVex.Traducao.TraduzDiadeSemana(Weekday(e.Row.DataItem("Data")))

                    'dd-Data
                    e.Row.Cells(indexData).Text = Format(CDate(e.Row.DataItem("Data")), "dd-MM-yyyy")

                    'inicio
                    e.Row.Cells(indexDataInicio).Text = Format(CDate(e.Row.DataItem("Início")), "dd-MM-yyyy HH:mm")

                    'fim
                    e.Row.Cells(indexDataInicio + 1).Text = Format(CDate(e.Row.DataItem("Fim")), "dd-MM-yyyy HH:mm")

                    'horas
                    e.Row.Cells(indexDataInicio + 2).Text = Format(CDate(e.Row.DataItem("Horas")), "HH:mm")

                    'traduzir codigo e nota para texto
                    intCodigoJustificacao = Val(e.Row.Cells(indexCpoCodigoExtra).Text)
                    ' A zero or non-numeric code hides the notes cell for this row only.
                    If intCodigoJustificacao <> 0 Then
                        If IsNumeric(e.Row.Cells(indexNotas).Text) Then
                            lngNota = Val(e.Row.Cells(indexNotas).Text)
                        Else
                            lngNota = 0
                        End If
                        ' This reads the indexDataInicio cell after it was reformatted above, so
                        ' FormataStrData receives "dd-MM-yyyy HH:mm" text.
                        strNota = LordaVex.FuncoesWeb.NotaJustificacaoExtra(lngNota, LordaVex.FuncoesWeb.FormataStrData(e.Row.Cells(indexDataInicio).Text, "#"))
                        e.Row.Cells(indexNotas).Text = strNota
                    Else
                        e.Row.Cells(indexNotas).Visible = False
                    End If
                End If
            End If


            ' The last three columns are hidden in the header and data rows by counting back from
            ' the end, so the shifted indexes do not affect this.
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                ' ocultar colunas extra
                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False

            End If
        Catch ex

        End Try
    End Sub

End Class
