' Builds a printable absence report. Page_Load fills the header, binds the report query to the
' grid and writes script that prints and then closes the window. If any of these steps fails, it
' writes a message instead. As rows bind, grdDados_RowDataBound finds the "Dia" column in the
' header row and moves the date and hour indexes that follow it. It hides the last three columns,
' and on data rows with a day it formats the dates and replaces a note number with its text. The
' index fields are set while the header binds and read by later data rows, so data rows depend on
' the header being bound first.
Imports LordaVex
Imports System
Imports System.Data
Imports System.Math
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Profile
Imports System.Data.OleDb

Partial Class relatorios_rptFaltas

    Inherits System.Web.UI.Page

    Public Const indexCentroCusto = 3
    Public Const indexGrupo1Caracteristica1 = 4
    Public Const indexGrupo1Caracteristica2 = 5
    Public Const indexGrupo1Caracteristica3 = 6
    Public Const indexGrupo2Caracteristica1 = 7
    Public Const indexGrupo2Caracteristica2 = 8
    Public Const indexGrupo2Caracteristica3 = 9
    Public Const indexGrupo3Caracteristica1 = 10
    Public Const indexGrupo3Caracteristica2 = 11
    Public Const indexGrupo3Caracteristica3 = 12
    ''' <summary>
    ''' These are fields rather than constants because header binding overwrites them. Only indexDia
    ''' through indexHoras are recomputed, and indexCodigoFalta and indexConfirmacaoFalta keep these
    ''' values.
    ''' </summary>
    Public indexDia As Integer = 13
    Public indexData As Integer = 14
    Public indexDataInicio As Integer = 15
    Public indexDataFim As Integer = 16
    Public indexHoras As Integer = 17
    Public indexCodigoFalta As Integer = 18
    Public indexConfirmacaoFalta As Integer = 19
    Public Const indexNotas = 20
    Public Const indexPdf = 21
    Public Const indexbtnRegistadoPor = 22
    Public Const indexcpCodigoFalta = 23
    Public Const indexcpConfirmacaoFalta = 24
    Public Const indexDiadeSemana = 25
    Public Const indexIdObjecto = 26
    Public Const indexEnviadoPara = 27
    Public Const IndexcpRegistadoPor = 28
    Public Const IndexcpRegistadoEm = 29

    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        Title = String.Empty
    End Sub

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        Dim tblDadosRelatorio As New DataTable

        ' Any failure in the header, the query or binding jumps to trata_erro. The print script is
        ' then never written, and a message appears instead.
        On Error GoTo trata_erro

        Call Cabecalho()

        tblDadosRelatorio = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(Relatorios.LerSQL())

        Me.grdDados.DataSource = tblDadosRelatorio
        Me.grdDados.DataBind()

        Response.Write("<script language='javascript'> { window.print(); window.setTimeout('close()',250)}</script>")

        ' Keeps the normal path from falling into the error handler.
        Exit Sub
trata_erro:
        Trace.Warn("Page_Load", Err.Description)
        Response.Write("<p>Não foi possível gerar o relatório.</p>")

    End Sub

    Protected Sub Cabecalho()

        'se valor = 1 imprime logo/nome empresa
        Dim lImprimeLogoNome As Integer = Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "")

        lblCronos.Text = "Cronos®"

        lblNomeEmpresa.Text = FuncoesWeb.NomeEmpresa()
        ' Val of an empty result is 0. Values 0, 2, 3 and 5 show the company name.
        lblNomeEmpresa.Visible = lImprimeLogoNome = 0 Or lImprimeLogoNome = 2 Or lImprimeLogoNome = 3 Or lImprimeLogoNome = 5

        ' The logo shows unless the value is 0 or 3.
        ImgCabecalho.Visible = (lImprimeLogoNome <> 0 And lImprimeLogoNome <> 3)

        If ImgCabecalho.Visible Then

            ' If the image cannot be written to Imagens\Logo.jpg, it is hidden instead of printing
            ' broken.
            If Not FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ImgCabecalho.Visible = False
            End If

        End If

        lblTitulo.Text = Relatorios.LerTitulo()

    End Sub

    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound

        Dim i As Integer
        Dim iNota As Long
        Dim iOpcao As Integer = 42

        Try
            If e.Row.RowType = DataControlRowType.Header Then
                e.Row.Cells(indexCentroCusto).Text = e.Row.Cells(indexCentroCusto).Text
                ' Scans for the "Dia" header and places the next four columns after it. For
                ' example, "Dia" at 15 gives Data 16, DataInicio 17, DataFim 18 and Horas 19.
                For i = 2 To e.Row.Cells.Count - 1
                    If e.Row.Cells(i).Text = "Dia" Then
                        indexDia = i
                        indexData = indexDia + 1
                        indexDataInicio = indexDia + 2
                        indexDataFim = indexDia + 3
                        indexHoras = indexDia + 4
                        Exit For
                    End If
                Next
            End If

            If e.Row.RowType <> DataControlRowType.Pager Then
                ' The header, data and footer rows all lose their last three cells. Data rows
                ' repeat this below.
                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                ' The grid renders an empty cell as "&nbsp;", so stripping it tests for an empty
                ' day. Rows without a day keep their raw text.
                If e.Row.Cells(indexDia).Text.Replace("&nbsp;", "") <> "" Then
                    ' Values come from the data item columns, not from cell text. Weekday uses
                    ' Sunday as day 1 here.
                    e.Row.Cells(indexDia).Text = Traducao.TraduzDiadeSemana(Weekday(CDate(e.Row.DataItem("Data"))))
                    e.Row.Cells(indexData).Text = Format(CDate(e.Row.DataItem("Data")), "dd-MM-yyyy")
                    e.Row.Cells(indexDataInicio).Text = Format(CDate(e.Row.DataItem("Início")), "dd-MM-yyyy HH:mm")
                    e.Row.Cells(indexDataFim).Text = Format(CDate(e.Row.DataItem("Fim")), "dd-MM-yyyy HH:mm")
                    ' Horas is stored as a date-time, and only its hour and minute are shown.
                    e.Row.Cells(indexHoras).Text = Format(CDate(e.Row.DataItem("Horas")), "HH:mm")
                    ' The fourth-last cell holds a note number. Non-numeric text becomes 0, which
                    ' skips the lookup.
                    If IsNumeric(e.Row.Cells(e.Row.Cells.Count - 4).Text) Then
                        iNota = CLng(e.Row.Cells(e.Row.Cells.Count - 4).Text)
                    Else
                        iNota = 0
                    End If

                    'Notas Registadas nos Objectos
                    If iNota <> 0 Then
                        ' Reuses the start date just formatted above, converting it back with
                        ' FormataStrData. The returned note is HTML-encoded so it displays as text
                        ' rather than markup.
                        e.Row.Cells(e.Row.Cells.Count - 4).Text = HttpUtility.HtmlEncode(FuncoesWeb.NotaObjectosImagens_Memo(iNota, CDate(FuncoesWeb.FormataStrData(e.Row.Cells(indexDataInicio).Text, "#")), iOpcao))
                    End If
                End If

                e.Row.Cells(e.Row.Cells.Count - 3).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If

        Catch ex As Exception
            ' A failure is traced, and binding carries on with the remaining rows.
            Trace.Warn("grdDados_RowDataBound", ex.Message, ex)
        End Try
    End Sub
End Class
