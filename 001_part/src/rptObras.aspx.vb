' Builds a printable report page. Page_Load fills the header through Cabecalho, runs the SQL from
' Relatorios.LerSQL and binds the result to grdDados. It then writes a script that opens the print
' dialog and closes the window. The ImprimirLogo setting decides whether the header shows the
' company name, the logo image or both.
Imports System.Data
Imports System.Web.UI.WebControls
Imports LordaVex
Imports Microsoft.VisualBasic

Partial Public Class relatorios_rptObras
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page_Init clears the page title; the header and grid are filled in Page_Load.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Page.Title = String.Empty
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dt As New DataTable

        Cabecalho()

        dt = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(Relatorios.LerSQL())

        grdDados.DataSource = dt
        grdDados.DataBind()

        Response.Write("<script language='javascript'> { window.print(); window.setTimeout('close()',250)}</script>")
    End Sub

    Protected Sub Cabecalho()
        Dim MostrarLogo As Integer

        ' Appending "" turns a null result into an empty string, so Val yields 0 and the header
        ' falls back to showing the name only.
        MostrarLogo = Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "")

        lblCronos.Text = "Cronos®"
        lblNomeEmpresa.Text = FuncoesWeb.NomeEmpresa()

        lblNomeEmpresa.Visible = (MostrarLogo = 0) Or (MostrarLogo = 2) Or (MostrarLogo = 3) Or (MostrarLogo = 5)

        ' Worked cases: 0 or 3 shows the name only, 1 or 4 the logo only, and 2 or 5 both. Any
        ' other value shows only the logo.
        ImgCabecalho.Visible = (MostrarLogo <> 0) And (MostrarLogo <> 3)

        If ImgCabecalho.Visible = True Then
            If Not FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ImgCabecalho.Visible = False
            End If
        End If

        lblTitulo.Text = Relatorios.LerTitulo()
    End Sub

    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound
        Try

            If e.Row.RowType = DataControlRowType.DataRow Then

            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
