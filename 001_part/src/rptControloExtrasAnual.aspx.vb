' Builds a printable annual report of extra and missing hours. Page_Load fills the header, reads a
' setting that decides whether the value column is shown, binds the report query to the grid, then
' writes script that opens the print dialog and closes the window. As each grid row binds,
' grdDados_RowDataBound turns numeric header cells into month names, rewrites data cells as hour
' strings coloured by column range, applies the sign flags carried in the data item and hides the
' last two columns. ColunaValorVisivel must be set before DataBind, because every row reads it
' while binding.
Imports LordaVex
Imports System
Imports System.Data
Imports System.Math
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Profile
Imports System.Data.OleDb

Partial Class relatorios_rptControloExtrasAnual

    Inherits System.Web.UI.Page

    Public Const indexValor = 33
    ''' <summary>
    ''' Set once in Page_Load before binding, then applied to column indexValor of every bound row.
    ''' </summary>
    Private ColunaValorVisivel As Boolean

    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        Title = String.Empty
    End Sub

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        Dim tblDadosRelatorio As New DataTable

        Call Cabecalho()

        ' Not works bitwise on the Long, and the result becomes a Boolean. A stored -1 gives Not
        ' -1 = 0, so the column is hidden. A stored 0 gives -1, so it is shown. A value such as 1
        ' gives -2, which is still True.
        ColunaValorVisivel = Not CLng(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao In(41,42) And OpcoesCampos.Campo Like '%CodigoVencimento'", -1))

        tblDadosRelatorio = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(Relatorios.LerSQL())

        Me.grdDados.DataSource = tblDadosRelatorio
        Me.grdDados.DataBind()



        ' Written after binding so the grid is already rendered when printing starts; the window
        ' closes 250 ms after print is called.
        Response.Write("<script language='javascript'> { window.print(); window.setTimeout('close()',250)}</script>")

    End Sub

    Protected Sub Cabecalho()

        'se valor = 1 imprime logo/nome empresa
        Dim lImprimeLogoNome As Integer = Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "")


        lblCronos.Text = "Cronos®"

        lblNomeEmpresa.Text = FuncoesWeb.NomeEmpresa()
        ' Val of an empty result is 0. Values 0, 2, 3 and 5 show the company name.
        lblNomeEmpresa.Visible = lImprimeLogoNome = 0 Or lImprimeLogoNome = 2 Or lImprimeLogoNome = 3 Or lImprimeLogoNome = 5

        ' The logo shows for every value except 0 and 3. For example, 1 shows the logo only, 0 and
        ' 3 show the name only, and 2 and 5 show both.
        ImgCabecalho.Visible = (lImprimeLogoNome <> 0 And lImprimeLogoNome <> 3)

        If ImgCabecalho.Visible Then

            ' The stored image is written to Imagens\Logo.jpg under the application path. If
            ' extraction fails the image is hidden so no broken picture prints.
            If Not FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ImgCabecalho.Visible = False
            End If

        End If

        lblTitulo.Text = Relatorios.LerTitulo()

    End Sub

    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound

        Try
            Dim lMes As Integer


            If e.Row.RowType = DataControlRowType.Header Then

                ' Skips the first column and the last two, which are the total and average columns
                ' hidden below.
                For lColuna As Integer = 1 To e.Row.Cells.Count - 3

                    ' Numeric headers are months. A value of 100 or more is divided by 100 and
                    ' stored in an Integer, so 300 becomes 3. A smaller value such as 7 is used as
                    ' it is.
                    If IsNumeric(e.Row.Cells(lColuna).Text) Then

                        'TRADUZ PARA MES
                        If CType(e.Row.Cells(lColuna).Text, Double) >= 100 Then
                            lMes = CType(e.Row.Cells(lColuna).Text, Double) / 100
                        Else
                            lMes = CInt(e.Row.Cells(lColuna).Text)
                        End If
                        e.Row.Cells(lColuna).Text = FuncoesWeb.descMes(lMes)

                    End If

                Next

                'TOTAL
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False

                'MEDIA
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False

            End If

            If e.Row.RowType <> DataControlRowType.Pager Then

            End If

            If e.Row.RowType = DataControlRowType.DataRow Then

                Dim sValor As String

                ' Stops at Count-3, the balance column, whose sign is handled separately after
                ' this loop.
                For lColuna As Integer = 4 To e.Row.Cells.Count - 3

                    'Cor EXTRAS
                    If lColuna > 4 And lColuna <= 17 Then
                        ' Columns 5 to 17 are green and 18 to 31 Indian red. A negative number
                        ' below overrides either colour with red.
                        e.Row.Cells(lColuna).ForeColor = System.Drawing.Color.Green
                    End If

                    'Cor FALTAS
                    If lColuna > 17 And lColuna <= 31 Then
                        e.Row.Cells(lColuna).ForeColor = System.Drawing.Color.IndianRed
                    End If

                    ' A cell is treated as a time only if it parses as a date, is longer than 6
                    ' characters and contains a colon.
                    If IsDate(e.Row.Cells(lColuna).Text) And Len(e.Row.Cells(lColuna).Text) > 6 And Not InStr(e.Row.Cells(lColuna).Text, ":") = 0 Then
                        e.Row.Cells(lColuna).Text = FuncoesWeb.strSomaHoras(CDate(e.Row.Cells(lColuna).Text))
                    Else
                        If IsNumeric(e.Row.Cells(lColuna).Text) Then

                            sValor = Left(e.Row.Cells(lColuna).Text, 1)

                            If sValor = "-" Then

                                ' Formats the value without its minus sign. The non-breaking
                                ' spaces used as padding are then removed so the minus sits right
                                ' next to the digits.
                                e.Row.Cells(lColuna).Text = FuncoesWeb.strSomaHoras(Mid(e.Row.Cells(lColuna).Text, 2))

                                e.Row.Cells(lColuna).Text = "-" & FuncoesWeb.StrTran(e.Row.Cells(lColuna).Text, ChrW(160), "", 0, 0)

                                e.Row.Cells(lColuna).ForeColor = System.Drawing.Color.Red

                            Else
                                'inserido -> Horas Reais de Afectação;H_Pagamento
                                e.Row.Cells(lColuna).Text = FuncoesWeb.strSomaHoras(e.Row.Cells(lColuna).Text)
                            End If

                        End If
                    End If

                Next

                '[Tempo->Absentismo]
                If e.Row.DataItem("SinalA") = -1 Then
                    ' A SinalA of -1 marks column 4 as negative: it is prefixed with a minus and
                    ' shown in red.
                    e.Row.Cells(4).ForeColor = System.Drawing.Color.Red
                    e.Row.Cells(4).Text = "-" & FuncoesWeb.StrTran(e.Row.Cells(4).Text, ChrW(160), "", 0, 0)
                End If

                'Trata sinal do campo ΔSaldo
                If e.Row.DataItem("Sinal") = -1 And e.Row.Cells(e.Row.Cells.Count - 3).Text <> ChrW(160) & ChrW(160) & "0:00" Then
                    ' Skipped when the cell reads exactly two non-breaking spaces and "0:00", so a
                    ' zero balance never prints as "-0:00".
                    e.Row.Cells(e.Row.Cells.Count - 3).ForeColor = System.Drawing.Color.Red
                    e.Row.Cells(e.Row.Cells.Count - 3).Text = "-" & FuncoesWeb.StrTran(e.Row.Cells(e.Row.Cells.Count - 3).Text, ChrW(160), "", 0, 0)
                End If

                'TOTAL
                e.Row.Cells(e.Row.Cells.Count - 2).Visible = False

                'MEDIA
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False

            End If

            ' Runs for every row type, so the header and data cells of this column are shown or
            ' hidden together.
            e.Row.Cells(indexValor).Visible = ColunaValorVisivel

        Catch ex As Exception


        End Try

    End Sub

End Class
