' Prints a report grid whose column positions depend on which optional fields are hidden.
' Page_Load reads the hide flags for option 21 from OpcoesCampos and lowers the public column
' indexes for each hidden column that comes before them. Only then does it bind the SQL result to
' grdDados. During binding, grdDados_RowDataBound uses those indexes to translate some header
' captions and to hide the trailing helper columns on every row. Cabecalho fills the report
' header, and a script prints the page and closes the window.
Imports System.Data
Imports System.Web.UI.WebControls
Imports LordaVex
Imports Microsoft.VisualBasic

Partial Public Class relatorios_rptPontoObras
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Option number that selects this report's rows in OpcoesCampos; it is set in Page_Load before
    ''' the flags are read.
    ''' </summary>
    Public intEsta_Opcao As Integer

    ''' <summary>
    ''' Each flag is True when its matching OpcoesCampos row marks the field as hidden. They are set
    ''' in Page_Load and read again while rows are bound.
    ''' </summary>
    Public blnOcultarEmissor As Boolean
    Public blnOcultarOficina As Boolean
    Public blnOcultarFase As Boolean
    Public blnOcultarQuantidade As Boolean
    Public blnOcultarValor As Boolean
    Public blnOcultarMateriais As Boolean

    ''' <summary>
    ''' Cell positions that assume no optional column is hidden; Page_Load lowers them before
    ''' DataBind. IndexNumeroEmpregado and IndexEmissor never change, because no optional column
    ''' precedes them.
    ''' </summary>
    Public IndexNumeroEmpregado As Integer = 0
    Public IndexEmissor As Integer = 2
    Public IndexDropOrdemTrabalho As Integer = 3
    Public IndexDropOficina As Integer = 4
    Public IndexDropFase As Integer = 5
    Public IndexData As Integer = 6
    Public IndexDataHoraInicio As Integer = 7
    Public IndexDataHoraFim As Integer = 8
    Public IndexHoras As Integer = 9
    Public IndexQuantidade As Integer = 10
    Public IndexValorMo As Integer = 11
    Public IndexValorMateriais As Integer = 12

    ''' <summary>
    ''' The columns from here to IndexTipo are always hidden in grdDados_RowDataBound. Their indexes
    ''' must still follow the shifts so that the correct cells get hidden.
    ''' </summary>
    Public IndexCodigoExtra As Integer = 13
    Public IndexEmissor2 As Integer = 14
    Public IndexOrdemTrabalho As Integer = 15
    Public IndexOficina2 As Integer = 16
    Public IndexFase2 As Integer = 17
    Public IndexOrdemTrabalhoDescricao As Integer = 18
    Public IndexNumeroEmpregado2 As Integer = 19
    Public IndexData2 As Integer = 20
    Public IndexDataHoraInicio2 As Integer = 21
    Public IndexContador As Integer = 22
    Public IndexSaidaMaterial As Integer = 23
    Public IndexCodigoMaterial As Integer = 24
    Public IndexUnidadeMovimentacao As Integer = 25
    Public IndexTipo As Integer = 26

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Page.Title = String.Empty
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dt As New DataTable

        Cabecalho()

        intEsta_Opcao = 21

        ' The Like patterns match any field name ending in the given word. The SaidaMaterial
        ' pattern has no wildcard, so it matches that name alone. CBool treats any non-zero value
        ' as True.
        blnOcultarEmissor = CBool(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Emissor'", -1))
        blnOcultarOficina = CBool(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Oficina'", -1))
        blnOcultarFase = CBool(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Fase'", -1))
        blnOcultarQuantidade = CBool(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Quantidade'", -1))
        blnOcultarValor = CBool(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Valor'", -1))
        blnOcultarMateriais = CBool(LordaVex.FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like 'SaidaMaterial'", -1))

        ' Each hidden column moves every later column one place left, and the blocks add up. For
        ' example, with Emissor and Fase hidden, IndexData goes from 6 to 4 and IndexTipo from 26
        ' to 24. IndexDropOficina only drops to 3, because Fase comes after it.
        If blnOcultarEmissor = True Then
            IndexDropOrdemTrabalho -= 1
            IndexDropOficina -= 1
            IndexDropFase -= 1
            IndexData -= 1
            IndexDataHoraInicio -= 1
            IndexDataHoraFim -= 1
            IndexHoras -= 1
            IndexQuantidade -= 1
            IndexValorMo -= 1
            IndexValorMateriais -= 1

            IndexCodigoExtra -= 1
            IndexEmissor2 -= 1
            IndexOrdemTrabalho -= 1
            IndexOficina2 -= 1
            IndexFase2 -= 1
            IndexOrdemTrabalhoDescricao -= 1
            IndexNumeroEmpregado2 -= 1
            IndexData2 -= 1
            IndexDataHoraInicio2 -= 1
            IndexContador -= 1
            IndexSaidaMaterial -= 1
            IndexCodigoMaterial -= 1
            IndexUnidadeMovimentacao -= 1
            IndexTipo -= 1
        End If

        ' Hiding Oficina leaves IndexDropOficina itself unchanged and shifts only the columns
        ' after it.
        If blnOcultarOficina = True Then
            IndexDropFase -= 1
            IndexData -= 1
            IndexDataHoraInicio -= 1
            IndexDataHoraFim -= 1
            IndexHoras -= 1
            IndexQuantidade -= 1
            IndexValorMo -= 1
            IndexValorMateriais -= 1

            IndexCodigoExtra -= 1
            IndexEmissor2 -= 1
            IndexOrdemTrabalho -= 1
            IndexOficina2 -= 1
            IndexFase2 -= 1
            IndexOrdemTrabalhoDescricao -= 1
            IndexNumeroEmpregado2 -= 1
            IndexData2 -= 1
            IndexDataHoraInicio2 -= 1
            IndexContador -= 1
            IndexSaidaMaterial -= 1
            IndexCodigoMaterial -= 1
            IndexUnidadeMovimentacao -= 1
            IndexTipo -= 1
        End If

        If blnOcultarFase = True Then
            IndexData -= 1
            IndexDataHoraInicio -= 1
            IndexDataHoraFim -= 1
            IndexHoras -= 1
            IndexQuantidade -= 1
            IndexValorMo -= 1
            IndexValorMateriais -= 1

            IndexCodigoExtra -= 1
            IndexEmissor2 -= 1
            IndexOrdemTrabalho -= 1
            IndexOficina2 -= 1
            IndexFase2 -= 1
            IndexOrdemTrabalhoDescricao -= 1
            IndexNumeroEmpregado2 -= 1
            IndexData2 -= 1
            IndexDataHoraInicio2 -= 1
            IndexContador -= 1
            IndexSaidaMaterial -= 1
            IndexCodigoMaterial -= 1
            IndexUnidadeMovimentacao -= 1
            IndexTipo -= 1
        End If

        ' Hiding Quantidade shifts the columns from IndexValorMo onward; IndexQuantidade keeps its
        ' value.
        If blnOcultarQuantidade = True Then
            IndexValorMo -= 1
            IndexValorMateriais -= 1

            IndexCodigoExtra -= 1
            IndexEmissor2 -= 1
            IndexOrdemTrabalho -= 1
            IndexOficina2 -= 1
            IndexFase2 -= 1
            IndexOrdemTrabalhoDescricao -= 1
            IndexNumeroEmpregado2 -= 1
            IndexData2 -= 1
            IndexDataHoraInicio2 -= 1
            IndexContador -= 1
            IndexSaidaMaterial -= 1
            IndexCodigoMaterial -= 1
            IndexUnidadeMovimentacao -= 1
            IndexTipo -= 1
        End If

        ' The value flag hides both ValorMo and ValorMateriais, so the helper columns after them
        ' move by two. With all five flags set, IndexCodigoExtra falls from 13 to 7 and IndexTipo
        ' from 26 to 20.
        If blnOcultarValor = True Then
            IndexCodigoExtra -= 2
            IndexEmissor2 -= 2
            IndexOrdemTrabalho -= 2
            IndexOficina2 -= 2
            IndexFase2 -= 2
            IndexOrdemTrabalhoDescricao -= 2
            IndexNumeroEmpregado2 -= 2
            IndexData2 -= 2
            IndexDataHoraInicio2 -= 2
            IndexContador -= 2
            IndexSaidaMaterial -= 2
            IndexCodigoMaterial -= 2
            IndexUnidadeMovimentacao -= 2
            IndexTipo -= 2
        End If

        ' This must run after the index adjustments, because DataBind raises RowDataBound for each
        ' row and that handler reads the indexes.
        dt = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(Relatorios.LerSQL())

        grdDados.DataSource = dt
        grdDados.DataBind()

        ' Opens the browser print dialog, then closes the window 250 ms later.
        Response.Write("<script language='javascript'> { window.print(); window.setTimeout('close()',250)}</script>")
    End Sub

    ''' <summary>
    ''' ImprimirLogo 0 or 3 shows only the company name, 1 or 4 only the logo, and 2 or 5 both; a
    ''' null setting counts as 0. If ExtrairImagem reports failure for record 2 of
    ''' CabecalhosRodapes, the logo is hidden.
    ''' </summary>
    Protected Sub Cabecalho()
        Dim MostrarLogo As Integer

        MostrarLogo = Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & "")

        lblCronos.Text = "Cronos®"
        lblNomeEmpresa.Text = FuncoesWeb.NomeEmpresa()

        lblNomeEmpresa.Visible = (MostrarLogo = 0) Or (MostrarLogo = 2) Or (MostrarLogo = 3) Or (MostrarLogo = 5)

        ImgCabecalho.Visible = (MostrarLogo <> 0) And (MostrarLogo <> 3)

        If ImgCabecalho.Visible = True Then
            If Not FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ImgCabecalho.Visible = False
            End If
        End If

        lblTitulo.Text = Relatorios.LerTitulo()
    End Sub

    Protected Sub grdDados_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados.RowDataBound
        ' Any exception, such as an index beyond a row's cell count, is swallowed. The rest of
        ' that row's steps are skipped, and binding moves on to the next row.
        Try

            If e.Row.RowType = DataControlRowType.Header Then
                ' A caption is replaced only while it still holds the default text. The Emissor
                ' and Fase checks are skipped when those columns are hidden, because their index
                ' would then point at a different column.
                If blnOcultarEmissor = False And e.Row.Cells(IndexEmissor).Text = "Emissor" Then e.Row.Cells(IndexEmissor).Text = Traducao.MensagemStr("Emissor")
                If e.Row.Cells(IndexDropOrdemTrabalho).Text = "Ordem Trabalho" Then e.Row.Cells(IndexDropOrdemTrabalho).Text = Traducao.MensagemStr("Ordem Trabalho")
                If blnOcultarFase = False And e.Row.Cells(IndexDropFase).Text = "Fase" Then e.Row.Cells(IndexDropFase).Text = Traducao.MensagemStr("Fase")
            End If

            If e.Row.RowType = DataControlRowType.DataRow Then
                If e.Row.Cells(IndexNumeroEmpregado).Text.Replace("&nbsp;", "") <> "" AndAlso e.Row.Cells(IndexDataHoraInicio).Text.Replace("&nbsp;", "") <> "" Then


                End If
            End If

            ' These cells are hidden on every row type, so header and data cells stay aligned. The
            ' cells remain in the row but are not rendered.
            e.Row.Cells(IndexCodigoExtra).Visible = False
            e.Row.Cells(IndexEmissor2).Visible = False
            e.Row.Cells(IndexOrdemTrabalho).Visible = False
            e.Row.Cells(IndexOficina2).Visible = False
            e.Row.Cells(IndexFase2).Visible = False
            e.Row.Cells(IndexOrdemTrabalhoDescricao).Visible = False
            e.Row.Cells(IndexNumeroEmpregado2).Visible = False
            e.Row.Cells(IndexData2).Visible = False
            e.Row.Cells(IndexDataHoraInicio2).Visible = False
            e.Row.Cells(IndexContador).Visible = False
            e.Row.Cells(IndexSaidaMaterial).Visible = False
            e.Row.Cells(IndexCodigoMaterial).Visible = False
            e.Row.Cells(IndexUnidadeMovimentacao).Visible = False
            e.Row.Cells(IndexTipo).Visible = False

        Catch ex As Exception

        End Try
    End Sub

End Class
