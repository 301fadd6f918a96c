' Prints a grid report with a header and then opens the print dialog. Page_Load fills the header
' through Cabecalho, binds grdDados to the table returned for the query from
' LordaVex.Relatorios.LerSQL, and writes a script that prints and closes the window. While
' binding, grdDados_RowDataBound reshapes every row. It folds hidden column 5 into column 4,
' reformats numeric cells from column 6 on with strSomaHoras, and hides the last column, which
' acts as a per-row flag.
Imports System.Data.Odbc
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class relatorios_rptControloFaltasMensal
    Inherits System.Web.UI.Page

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Title = String.Empty
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim tblDadosRelatorio As New DataTable
        Cabecalho()

        'carrega dados para grid
        tblDadosRelatorio = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(LordaVex.Relatorios.LerSQL)

        grdDados.DataSource = tblDadosRelatorio
        grdDados.DataBind()

        ' The script calls window.print() and then schedules close() 250 ms later. Because it is
        ' written during Load, it goes out ahead of the rendered page markup.
        Response.Write("<script language='javascript'> { window.print(); window.setTimeout('close()',250)}</script>")

    End Sub

    Protected Sub Cabecalho()


        ' Appending "" turns a null scalar into an empty string, so Val returns 0 instead of
        ' failing.
        Dim intImprimirLogo As Integer = Val(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "")

        lblCronos.Text = "Cronos" & Chr(174)
        lblNomeEmpresa.Text = LordaVex.FuncoesWeb.NomeEmpresa
        ' The company name shows for settings 0, 2, 3 and 5.
        lblNomeEmpresa.Visible = intImprimirLogo = 0 Or intImprimirLogo = 2 Or intImprimirLogo = 3 Or intImprimirLogo = 5

        ' logotipo
        ImgCabecalho.Visible = intImprimirLogo <> 0 And intImprimirLogo <> 3
        ' The logo shows for every setting except 0 and 3. So 1 and 4 give the logo only, 2 and 5
        ' give both, and 0 and 3 give the name only.
        If ImgCabecalho.Visible Then
            ' The image is taken from the CabecalhosRodapes row with Codigo 2 and written as
            ' Logo.jpg under the Imagens folder. A False result hides the image instead of leaving
            ' a broken picture.
            If Not LordaVex.FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ImgCabecalho.Visible = False
            End If
        End If

        ' titulo
        lblTitulo.Text = LordaVex.Relatorios.LerTitulo
    End Sub

    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound

        Dim i As Integer
        Dim ex As Exception
        Try

            ' The header drops the same columns as the data rows so the columns stay aligned, and
            ' column 4 is relabelled.
            If e.Row.RowType = DataControlRowType.Header Then
                e.Row.Cells(5).Visible = False
                e.Row.Cells(4).Text = "Mês"
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Cells(5).Visible = False
                ' A hidden cell keeps its Text, so column 5 can still be read after it is hidden.
                e.Row.Cells(4).Text = LordaVex.FuncoesWeb.descMes(Val(e.Row.Cells(5).Text)) & " " & e.Row.Cells(4).Text

                For i = 6 To e.Row.Cells.Count - 1
                    ' The row's last cell is checked on every pass. When it reads "1", no cell in
                    ' the row is converted, and non-numeric cells are never touched.
                    If IsNumeric(e.Row.Cells(i).Text) = True And e.Row.Cells(e.Row.Cells.Count - 1).Text <> "1" Then
                        e.Row.Cells(i).Text = LordaVex.FuncoesWeb.strSomaHoras(e.Row.Cells(i).Text)
                    End If
                Next

                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False

            End If

        Catch ex
            ' An exception, such as a row with too few cells, is only traced. The row is left as
            ' far as it had been changed.
            Trace.Warn("grdDados_RowDataBound", ex.Message, ex)
        End Try
    End Sub

End Class
