' Prepares a printable report page: it picks the filter, reads which columns and totals to hide
' from configuration tables, adjusts the start date of processing, then calls Imprimir and opens
' the browser's print dialog. Every flag and value is stored in a class field before Imprimir
' runs, so Imprimir reads them all as already set.
Imports System.Web
Imports LordaVex
Imports LordaVex.DAL.OLEDB

Partial Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        Dim SituacaoAprovada As Integer = 6
        'Pode ser Solicitado por parametro
        If Request("Filtro") = Nothing = False Then
            intFiltro = Request("Filtro")
        End If

        ' This must be set before the OpcoesCampos lookups below, which all filter on this option
        ' number.
        intEsta_Opcao = 1

        ' When the parameter is absent or empty, the filter falls back to the stored Variaveis
        ' value.
        If Request("Filtro") = Nothing Then intFiltro = Variaveis.LerintFiltro

        ' Appending "" turns a null or missing row into "", and Val gives 0 for that, so the flag
        ' is False unless a non-zero value is stored.
        blnOcultarRepeticoes = (Val(LigacaoFastOLEDB.FastExecScalar("Select OcultarRepeticoes From OpcoesFiltrosLinhasValores Where OpcoesFiltrosLinhasValores.Filtro = " & intFiltro & " And OpcoesFiltrosLinhasValores.NumeroEmpregado=" & HttpContext.Current.Session("NumeroEmpregado")) & "") <> 0)


        InicializarCores()
        login.getLogin("")
        ' The login must be filled before it is handed to the permissions object.
        permissoes.Login = login

        intOcultarHorasWeb = Val(FuncoesWeb.LerCampoTabela("sisConfiguracaoGeral", "OcultarHorasWeb", "Not OcultarHorasWeb Is Null", 0))
        intOcultarSaldoWeb = Val(FuncoesWeb.LerCampoTabela("sisConfiguracaoGeral", "OcultarSaldoWeb", "Not OcultarSaldoWeb Is Null", 0))
        blnOcultarExtrasFaltasWeb = Variaveis.LerOcultarExtrasFaltasWeb

        ' The default is -1 when no row matches, and Val(-1) <> 0, so a field with no entry is
        ' hidden. AcumuladoDiarioBH defaults to 0 and is therefore shown.
        blnOcultarCentroCusto = Val(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%CentroCusto'", -1)) <> 0
        blnOcultarOficina = Val(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Oficina'", -1)) <> 0
        blnOcultarHorario = Val(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Horario'", -1)) <> 0
        blnOcultarLocalizacao = Val(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%IdObjecto'", -1)) <> 0
        blnOcultarLocalizacaoDescricao = Val(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like 'Objectos.Descricao'", -1)) <> 0
        ' There is no Val here: the flag is set only when the stored value equals 2, and the
        ' default 0 leaves it shown.
        blnOcultarAcumuladoBH = FuncoesWeb.LerCampoTabela("sisBarrasMenusSubOpcoes", "Ocultar", "OpcaoMenu=409", 0) = 2
        blnOcultarAcumuladoDiarioBH = Val(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like 'AcumuladoDiarioBH'", 0)) <> 0
        blnOcultarSaldo = Val(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo='Saldo'", -1)) <> 0
        blnOcultarNotas = Val(FuncoesWeb.LerCampoTabela("OpcoesCampos", "Ocultar", "OpcoesCampos.Opcao=" & intEsta_Opcao & " And OpcoesCampos.Campo Like '%Notas'", -1)) <> 0

        ' The field is shown only when Activo is -1. A missing row gives Val("") = 0, which hides
        ' it.
        blnOcultarKmViaturaPropria = (Val(LigacaoFastOLEDB.FastExecScalar("Select FixaSubsidios.Activo From FixaSubsidios Where FixaSubsidios.TipoSubsidio=8") & "") <> -1)
        blnOcultarFalhaPicagem = (LigacaoFastOLEDB.FastExecScalar("Select FixaTiposHora.Horas From FixaTiposHora Where FixaTiposHora.TipoHora=12") & "" = "")

        dtDataInicioProcessamento = Variaveis.LerDataInicioProcessamento

        'Determinar foma de aquisição de dados, ou seja o inicio da verificação dos dados da compensação
        If blnOcultarAcumuladoDiarioBH Then
            ' The start date is moved back to 1 January of its own year, so compensation is
            ' checked from the start of that year.
            dtDataInicioProcessamento = Year(dtDataInicioProcessamento) & "-01-01"
        End If

        ' The label is only filled when the column exists. Otherwise it keeps its markup value. A
        ' null Meses gives 0.
        If FuncoesWeb.TemCampo("FixaTiposHora", "Meses") Then
            Dim strSql As String = "Select FixaTiposHora.Meses From FixaTiposHora Where FixaTiposHora.TipoHora=" & SituacaoAprovada
            i = Val(LigacaoFastOLEDB.FastExecScalar(strSql) & "")
            lblPeriodicidadeCompensacao.Text = i
        End If

        Imprimir()
        ' This runs after Imprimir has rendered the content.
        Response.Write("<script language='javascript'> window.print() </script>")
    End Sub

End Class
