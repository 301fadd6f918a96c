' Code-behind for a per-employee report page whose sheets 97 to 100 each have a header panel and a
' data grid. For each sheet, a Cabecalho routine fills the header from the general configuration,
' and a CarregaGrelha routine runs a query for one employee and binds the result to that sheet's
' grid. Every grid's RowDataBound handler passes its rows on to the shared grdDados_RowData.
' InicializarCores loads grid colour values from the CoresGrelha table into the intCor0 to intCor7
' fields.
Imports System.Data.OleDb
Imports System.Data
Imports System
Imports Microsoft.VisualBasic
Imports LordaVex

Partial Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page

    'Definições das cores

    '************************************Botão Alternado
    '************************************Fim Botão Alternado


    '************************************Botão Alternado
    '************************************Fim Botão Alternado


    '************************************Botão Alternado
    '************************************Fim Botão Alternado

    '************************************Botão Alternado
    '************************************Fim Botão Alternado


    ' Sheets 1 to 96 have no routines of their own: Imprimir puts sheet N's controls in sheet 97's
    ' fields (the grid takes grdDados97's RowDataBound handler along), runs Cabecalho97 and
    ' CarregaGrelha97, then gives sheet 97 its own controls back with Folha(97).
    Private Sub Folha(ByVal n As Integer)
        ' FindControl's result is stored in a field typed for that kind of control. n must name a
        ' sheet whose six controls all exist, because a missing ID leaves the field Nothing and
        ' the next Cabecalho97 or CarregaGrelha97 call would fail on it. For example, Folha(5)
        ' points grdDados97 at the control with ID grdDados5.
        pnlNumeroEmpregado97 = FindControl("pnlNumeroEmpregado" & n)
        ImgCabecalho97 = FindControl("ImgCabecalho" & n)
        lblNomeEmpresa97 = FindControl("lblNomeEmpresa" & n)
        lblCronos97 = FindControl("lblCronos" & n)
        lblTitulo97 = FindControl("lblTitulo" & n)
        grdDados97 = FindControl("grdDados" & n)
    End Sub

    '**************************************************************************************************
    '                                   Botão Alternado
    '
    Protected Sub Cabecalho97()


        'Cabeçalho do ultimo utilizador
        pnlNumeroEmpregado97.Visible = True

        ' Whichever sheet's controls the 97 fields currently hold are the ones filled here, so
        ' Folha must already have been called for the intended sheet.
        lblCronos97.Text = "Cronos®"
        lblNomeEmpresa97.Text = FuncoesWeb.NomeEmpresa()

        ' Reads the ImprimirLogo setting from the configuration row with Codigo 1. Appending ""
        ' turns the scalar into text before Val takes its leading number, and text that Val cannot
        ' read as a number gives 0.
        Dim intImprimirLogo As Integer = CInt(Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & ""))
        ' The company name shows for settings 0, 2, 3 and 5, and the logo shows for every setting
        ' except 0 and 3. So 0 and 3 give the name only, 2 and 5 give both, and 1, 4 or any other
        ' value give the logo only.
        lblNomeEmpresa97.Visible = intImprimirLogo = 0 Or intImprimirLogo = 2 Or intImprimirLogo = 3 Or intImprimirLogo = 5
        ImgCabecalho97.Visible = Not (intImprimirLogo = 0) And Not (intImprimirLogo = 3)
        If ImgCabecalho97.Visible = True Then
            ' The logo is fetched only when the setting asks for it. ExtrairImagem gets the query
            ' for the CabecalhosRodapes row with Codigo 2, the application's physical Imagens
            ' folder and the file name Logo.jpg.
            If Not FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", _
                                    Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ' A False result hides the logo again, so with a logo-only setting such as 1 the
                ' header then shows neither the logo nor the company name.
                ImgCabecalho97.Visible = False
            End If
        End If
        ' The title comes from Relatorios.LerTitulo rather than from any argument, so the caller
        ' supplies nothing for it.
        lblTitulo97.Text = Relatorios.LerTitulo()

    End Sub

    '**************************************************************************************************
    '                                   Botão Alternado
    '
    Protected Sub CarregaGrelha97(ByVal lngNumeroEmpregado As Long, ByVal strSql As String)
        'Preencher Grelha

        Dim dtbTabelaInfo As New DataTable

        ' ValidarstrSql receives the caller's query and the employee number, and its result
        ' replaces strSql. The text that runs is therefore the returned query, not the argument as
        ' passed.
        strSql = ValidarstrSql(strSql, lngNumeroEmpregado)
        dtbTabelaInfo = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql)

        grdDados97.DataSource = dtbTabelaInfo
        ' DataBind builds the grid rows from the table at once and raises RowDataBound for each
        ' row, so the rows exist before the table is cleared below.
        grdDados97.DataBind()

        ' Clearing empties only the DataTable after binding; the grid keeps the rows DataBind has
        ' already created for this response.
        dtbTabelaInfo.Clear()

    End Sub

    '              grdDados97_RowDataBound    CABEÇALHO E RODAPÉ DA GRELHA
    '***************************************************************************
    Protected Sub grdDados97_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados97.RowDataBound
        ' sender and e are passed unchanged, so the shared routine works on whichever grid raised
        ' the event, including a sheet's grid that Folha has placed in grdDados97.
        Call grdDados_RowData(sender, e)


    End Sub

    '**************************************************************************************************
    '                                   Botão Alternado
    '

    Protected Sub Cabecalho98()


        'Cabeçalho do ultimo utilizador
        pnlNumeroEmpregado98.Visible = True

        ' Sheet 98 runs the same header steps as sheet 97 on its own controls, which Folha never
        ' reassigns.
        lblCronos98.Text = "Cronos®"
        lblNomeEmpresa98.Text = FuncoesWeb.NomeEmpresa()

        ' Each Cabecalho call issues its own query for the setting; nothing is cached between
        ' sheets.
        Dim intImprimirLogo As Integer = CInt(Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & ""))
        lblNomeEmpresa98.Visible = intImprimirLogo = 0 Or intImprimirLogo = 2 Or intImprimirLogo = 3 Or intImprimirLogo = 5
        ' With setting 4, for example, lblNomeEmpresa98 is hidden and ImgCabecalho98 is shown
        ' unless the image extraction below fails.
        ImgCabecalho98.Visible = Not (intImprimirLogo = 0) And Not (intImprimirLogo = 3)
        If ImgCabecalho98.Visible = True Then
            If Not FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", _
                                    Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ImgCabecalho98.Visible = False
            End If
        End If
        lblTitulo98.Text = Relatorios.LerTitulo()

    End Sub

    '**************************************************************************************************
    '                                   Botão Alternado
    '
    Protected Sub CarregaGrelha98(ByVal lngNumeroEmpregado As Long, ByVal strSql As String)
        'Preencher Grelha

        Dim dtbTabelaInfo As New DataTable

        ' Same flow as CarregaGrelha98's sibling routines: the employee number reaches the query
        ' only through ValidarstrSql.
        strSql = ValidarstrSql(strSql, lngNumeroEmpregado)
        dtbTabelaInfo = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql)

        grdDados98.DataSource = dtbTabelaInfo
        grdDados98.DataBind()

        dtbTabelaInfo.Clear()

    End Sub

    '              grdDados98_RowDataBound    CABEÇALHO E RODAPÉ DA GRELHA
    '***************************************************************************
    Protected Sub grdDados98_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados98.RowDataBound
        ' All sheets forward to one row handler, so changes to row formatting belong in
        ' grdDados_RowData rather than here.
        Call grdDados_RowData(sender, e)


    End Sub

    '**************************************************************************************************
    '                                   Botão Alternado
    '
    Protected Sub Cabecalho99()


        'Cabeçalho do ultimo utilizador
        pnlNumeroEmpregado99.Visible = True

        ' Sheet 99's header follows the same rules, driven by the same ImprimirLogo values and the
        ' same CabecalhosRodapes row.
        lblCronos99.Text = "Cronos®"
        lblNomeEmpresa99.Text = FuncoesWeb.NomeEmpresa()

        Dim intImprimirLogo As Integer = CInt(Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & ""))
        lblNomeEmpresa99.Visible = intImprimirLogo = 0 Or intImprimirLogo = 2 Or intImprimirLogo = 3 Or intImprimirLogo = 5
        ' With setting 0, for example, Not (0 = 0) is False, so ImgCabecalho99 is hidden and no
        ' extraction is attempted.
        ImgCabecalho99.Visible = Not (intImprimirLogo = 0) And Not (intImprimirLogo = 3)
        If ImgCabecalho99.Visible = True Then
            If Not FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", _
                                    Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ImgCabecalho99.Visible = False
            End If
        End If
        lblTitulo99.Text = Relatorios.LerTitulo()

    End Sub

    '**************************************************************************************************
    '                                   Botão Alternado
    '
    Protected Sub CarregaGrelha99(ByVal lngNumeroEmpregado As Long, ByVal strSql As String)
        'Preencher Grelha

        Dim dtbTabelaInfo As New DataTable

        ' strSql is a ByVal copy, so replacing it with ValidarstrSql's result does not change the
        ' caller's variable.
        strSql = ValidarstrSql(strSql, lngNumeroEmpregado)
        dtbTabelaInfo = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql)

        grdDados99.DataSource = dtbTabelaInfo
        grdDados99.DataBind()

        dtbTabelaInfo.Clear()

    End Sub

    '              grdDados99_RowDataBound    CABEÇALHO E RODAPÉ DA GRELHA
    Protected Sub grdDados99_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados99.RowDataBound
        ' This handler runs during grdDados99.DataBind in CarregaGrelha99, once for each header,
        ' data and footer row.
        Call grdDados_RowData(sender, e)


    End Sub


    '**************************************************************************************************
    '                                   Botão Alternado
    '
    Protected Sub Cabecalho100()


        'Cabeçalho do ultimo utilizador
        pnlNumeroEmpregado100.Visible = True

        ' Sheet 100 repeats the header steps on its own fields.
        lblCronos100.Text = "Cronos®"
        lblNomeEmpresa100.Text = FuncoesWeb.NomeEmpresa()

        Dim intImprimirLogo As Integer = CInt(Val(DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select sisConfiguracaoGeral.ImprimirLogo From sisConfiguracaoGeral Where sisConfiguracaoGeral.Codigo=1") & ""))
        lblNomeEmpresa100.Visible = intImprimirLogo = 0 Or intImprimirLogo = 2 Or intImprimirLogo = 3 Or intImprimirLogo = 5
        ' With setting 5, for example, both the company name and the logo are shown.
        ImgCabecalho100.Visible = Not (intImprimirLogo = 0) And Not (intImprimirLogo = 3)
        If ImgCabecalho100.Visible = True Then
            If Not FuncoesWeb.ExtrairImagem("Select CabecalhosRodapes.ObjectoStream As Imagem From CabecalhosRodapes Where CabecalhosRodapes.Codigo=2", _
                                    Request.PhysicalApplicationPath & "Imagens\", "Logo.jpg") Then
                ImgCabecalho100.Visible = False
            End If
        End If
        lblTitulo100.Text = Relatorios.LerTitulo()

    End Sub

    '**************************************************************************************************
    '                                   Botão Alternado
    '
    Protected Sub CarregaGrelha100(ByVal lngNumeroEmpregado As Long, ByVal strSql As String)
        'Preencher Grelha

        Dim dtbTabelaInfo As New DataTable

        ' As in the other sheets, the query and employee number are combined by ValidarstrSql
        ' before FastExecReader runs them.
        strSql = ValidarstrSql(strSql, lngNumeroEmpregado)
        dtbTabelaInfo = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql)

        grdDados100.DataSource = dtbTabelaInfo
        grdDados100.DataBind()

        dtbTabelaInfo.Clear()

    End Sub

    '              grdDados100_RowDataBound    CABEÇALHO E RODAPÉ DA GRELHA
    Protected Sub grdDados100_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDados100.RowDataBound
        ' Forwarding keeps grid 100's rows formatted the same way as the other sheets' rows.
        Call grdDados_RowData(sender, e)
    End Sub

    ''' <summary>
    ''' Loads colour rows with Codigo 0 and below and stores codes 0 to -7 in intCor0 to intCor7.
    ''' Rows with lower codes are ignored, and a field whose code has no row keeps its earlier
    ''' value. The function returns True whenever it completes; failures surface as exceptions.
    ''' </summary>
    Public Function InicializarCores() As Boolean
        'Definições das cores

        Dim strSql As String = "Select Codigo, Cor From CoresGrelha Where Codigo <= 0"
        Dim dtbCoresGrelha As New DataTable

        dtbCoresGrelha = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql)

        Dim intContador As Integer
        ' Ler as cores da grelha da tabela CoresGrelha
        For intContador = 1 To dtbCoresGrelha.Rows.Count
            ' The counter starts at 1, so each row is read at index intContador - 1, and an empty
            ' table skips the loop. If two rows share a code, the later one overwrites the field.
            ' For example, a row with Codigo -3 and Cor 255 sets intCor3 to 255.
            If dtbCoresGrelha.Rows.Item(intContador - 1).Item(0) = 0 Then
                ' CLng converts the Cor column, so a null or non-numeric colour raises an
                ' exception and stops the loop.
                intCor0 = CLng(dtbCoresGrelha.Rows.Item(intContador - 1).Item(1))
            ElseIf dtbCoresGrelha.Rows.Item(intContador - 1).Item(0) = -1 Then
                intCor1 = CLng(dtbCoresGrelha.Rows.Item(intContador - 1).Item(1))
            ElseIf dtbCoresGrelha.Rows.Item(intContador - 1).Item(0) = -2 Then
                intCor2 = CLng(dtbCoresGrelha.Rows.Item(intContador - 1).Item(1))
            ElseIf dtbCoresGrelha.Rows.Item(intContador - 1).Item(0) = -3 Then
                intCor3 = CLng(dtbCoresGrelha.Rows.Item(intContador - 1).Item(1))
            ElseIf dtbCoresGrelha.Rows.Item(intContador - 1).Item(0) = -4 Then
                intCor4 = CLng(dtbCoresGrelha.Rows.Item(intContador - 1).Item(1))
            ElseIf dtbCoresGrelha.Rows.Item(intContador - 1).Item(0) = -5 Then
                intCor5 = CLng(dtbCoresGrelha.Rows.Item(intContador - 1).Item(1))
            ElseIf dtbCoresGrelha.Rows.Item(intContador - 1).Item(0) = -6 Then
                intCor6 = CLng(dtbCoresGrelha.Rows.Item(intContador - 1).Item(1))
            ElseIf dtbCoresGrelha.Rows.Item(intContador - 1).Item(0) = -7 Then
                intCor7 = CLng(dtbCoresGrelha.Rows.Item(intContador - 1).Item(1))
            End If
        Next

        InicializarCores = True

    End Function


End Class
