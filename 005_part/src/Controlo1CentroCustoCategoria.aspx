<%@ Page Language="C#" AutoEventWireup="false" Inherits="Controlo1CentroCustoCategoria" %>
<html>
<head runat="server"><title>Controlo por Centro de Custo e Categoria</title></head>
<body>
<form id="form1" runat="server">
<h3><asp:Label ID="TituloPontoIndividual" runat="server" Text="Controlo por Centro de Custo, Categoria e Empregado" /></h3>
<asp:Label ID="RotuloFiltro" runat="server" Text="Filtro:" /> <asp:DropDownList ID="txtFiltro" runat="server" AutoPostBack="true" /><br />
<asp:Label ID="LabelValor1" runat="server" /> <asp:TextBox ID="txtFiltroValor1" runat="server" /><asp:TextBox ID="txtFiltroData1" runat="server" />
<asp:DropDownList ID="cboCampo1" runat="server" /><asp:ImageButton ID="btnPesquisarCampo1" runat="server" /><asp:ImageButton ID="btnOcultarPesquisarCampo1" runat="server" /><br />
<asp:Label ID="LabelValor2" runat="server" /> <asp:TextBox ID="txtFiltroValor2" runat="server" /><asp:TextBox ID="txtFiltroData2" runat="server" />
<asp:DropDownList ID="cboCampo2" runat="server" /><asp:ImageButton ID="btnPesquisarCampo2" runat="server" /><asp:ImageButton ID="btnOcultarPesquisarCampo2" runat="server" /><br />
<asp:Label ID="LabelValor3" runat="server" /> <asp:TextBox ID="txtFiltroValor3" runat="server" /><asp:TextBox ID="txtFiltroData3" runat="server" />
<asp:DropDownList ID="cboCampo3" runat="server" /><asp:ImageButton ID="btnPesquisarCampo3" runat="server" /><asp:ImageButton ID="btnOcultarPesquisarCampo3" runat="server" />
<asp:ImageButton ID="Pesquisar3" runat="server" AlternateText="Pesquisar" /><br />
<asp:Label ID="LabelValor4" runat="server" /> <asp:TextBox ID="txtFiltroValor4" runat="server" /><asp:TextBox ID="txtFiltroData4" runat="server" />
<asp:DropDownList ID="cboCampo4" runat="server" /><asp:ImageButton ID="btnPesquisarCampo4" runat="server" /><asp:ImageButton ID="btnOcultarPesquisarCampo4" runat="server" />
<asp:ImageButton ID="Pesquisar4" runat="server" AlternateText="Pesquisar" /><br />
<asp:Label ID="LabelValor5" runat="server" /> <asp:TextBox ID="txtFiltroValor5" runat="server" /><asp:TextBox ID="txtFiltroData5" runat="server" />
<asp:DropDownList ID="cboCampo5" runat="server" /><asp:ImageButton ID="btnPesquisarCampo5" runat="server" /><asp:ImageButton ID="btnOcultarPesquisarCampo5" runat="server" />
<asp:ImageButton ID="Pesquisar5" runat="server" AlternateText="Pesquisar" /><br />
<asp:Label ID="LabelValor6" runat="server" /> <asp:TextBox ID="txtFiltroValor6" runat="server" /><asp:TextBox ID="txtFiltroData6" runat="server" />
<asp:DropDownList ID="cboCampo6" runat="server" /><asp:ImageButton ID="btnPesquisarCampo6" runat="server" /><asp:ImageButton ID="btnOcultarPesquisarCampo6" runat="server" />
<asp:ImageButton ID="Pesquisar6" runat="server" AlternateText="Pesquisar" /><br />
<asp:ImageButton ID="lnkProcessar" runat="server" AlternateText="Processar" />
<asp:ImageButton ID="btnPontoPessoal" runat="server" />
<asp:ImageButton ID="lnkTrabalhoPrevistoEfectuado" runat="server" />
<asp:ImageButton ID="lnkHorarios" runat="server" AlternateText="Horários" />
<asp:ImageButton ID="lnkTabelasAuxiliares" runat="server" AlternateText="Tabelas auxiliares" /><br />
<asp:Label ID="lblMsg" runat="server" /> <asp:Label ID="lblMsg2" runat="server" /> <asp:Label ID="lblMsg3" runat="server" />
<asp:Label ID="lblPeriodicidadeCompensacao" runat="server" Visible="false" />
<asp:Label ID="lblDataInicio" runat="server" Visible="false" /><asp:Label ID="lblDataFim" runat="server" Visible="false" />
<asp:Label ID="lblAccao" runat="server" Visible="false" /><asp:Label ID="lblSqlFiltro" runat="server" Visible="false" />
<asp:Label ID="lblSqlFiltroCentroCusto" runat="server" Visible="false" /><asp:Label ID="lblSqlFiltroCategoria" runat="server" Visible="false" />
<asp:Label ID="lblCategoria" runat="server" Visible="false" /><asp:Label ID="lblSqlFiltroRegisto" runat="server" Visible="false" />
<asp:Label ID="lblTipoRegisto" runat="server" Visible="false" /><asp:Label ID="lblNumeroEmpregado" runat="server" Visible="false" />

<asp:Panel ID="pnlOpcoesCampos" runat="server" Visible="false">
  <asp:Label ID="RotuloTituloOpcoesCampos" runat="server" Text="Opções dos campos" /><br />
  <asp:Label ID="Label8" runat="server" Text="Coluna:" /> <asp:TextBox ID="TxtCampoColunaOpcoesCampos" runat="server" />
  <asp:LinkButton ID="lnkOpcoesCamposGravar" runat="server" Text="Gravar" /> <asp:LinkButton ID="lnkOpcoesCamposSair" runat="server" Text="Sair" />
  <asp:GridView ID="grdDadosOpcoesCampos" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:CommandField ShowSelectButton="true" />
      <asp:BoundField DataField="Campo" HeaderText="Campo" />
      <asp:BoundField DataField="Descricao" HeaderText="Descrição" />
      <asp:TemplateField HeaderText="Ocultar"><ItemTemplate><asp:CheckBox ID="chkOcultar" runat="server" AutoPostBack="true" OnCheckedChanged="chkOcultar_Clicked" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Inserir desconto BH"><ItemTemplate><asp:CheckBox ID="chkInserirDescontoBH" runat="server" AutoPostBack="true" OnCheckedChanged="chkInserirDescontoBH_Clicked" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="Campo" /><asp:BoundField DataField="Ocultar" /><asp:BoundField DataField="Categoria" /><asp:BoundField DataField="InserirDescontoBH" />
    </Columns>
  </asp:GridView>
</asp:Panel>

<asp:Panel ID="pnlTabelaAuxiliar" runat="server" Visible="false">
  <asp:Label ID="Label2" runat="server" Text="Tabelas auxiliares" /><br />
  <asp:Label ID="RotuloTabela" runat="server" Text="Tabela:" /> <asp:DropDownList ID="cboTabela" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboTabela_TextChanged" /><br />
  <asp:Label ID="RotuloCodigoTabelaAuxiliar" runat="server" Text="Código:" /> <asp:TextBox ID="txtCodigoTabelaAuxiliar" runat="server" />
  <asp:Label ID="RotuloDescricaoTabelaAuxiliar" runat="server" Text="Descrição:" /> <asp:TextBox ID="txtDescricaoTabelaAuxiliar" runat="server" />
  <asp:Label ID="RotuloTurnosMes" runat="server" Text="Turnos mês:" /> <asp:TextBox ID="txtTurnosMesTabelaAuxiliar" runat="server" />
  <asp:Label ID="RotuloTurnosSemana" runat="server" Text="Turnos semana:" /> <asp:TextBox ID="txtTurnosSemanaTabelaAuxiliar" runat="server" />
  <asp:Label ID="RotuloCorTabelaAuxiliar" runat="server" Text="Cor:" /> <asp:TextBox ID="txtCorTabelaAuxiliar" runat="server" />
  <asp:ImageButton ID="btnCorTabelaAuxiliar" runat="server" AlternateText="Cores" />
  <asp:Label ID="RotuloAnoTabelaAuxiliar" runat="server" Text="Ano:" Visible="false" /> <asp:TextBox ID="txtAnoTabelaAuxiliar" runat="server" Visible="false" />
  <asp:Label ID="RotuloMesTabelaAuxiliar" runat="server" Text="Mês:" Visible="false" /> <asp:TextBox ID="txtMesTabelaAuxiliar" runat="server" Visible="false" />
  <asp:Label ID="RotuloDataInicioTabelaAuxiliar" runat="server" Text="Data início:" Visible="false" /> <asp:TextBox ID="txtDataInicio" runat="server" Visible="false" />
  <asp:Label ID="RotuloDataFimTabelaAuxiliar" runat="server" Text="Data fim:" Visible="false" /> <asp:TextBox ID="txtDataFim" runat="server" Visible="false" /><br />
  <asp:LinkButton ID="lnkTabelaAuxiliarGravar" runat="server" Text="Gravar" /> <asp:LinkButton ID="lnkTabelaAuxiliarCancelar" runat="server" Text="Sair" />
  <asp:GridView ID="grdDadosTabelaAuxiliar" runat="server">
    <Columns><asp:CommandField ShowSelectButton="true" ShowDeleteButton="true" /></Columns>
  </asp:GridView>
</asp:Panel>
<asp:GridView ID="grdDadosCores" runat="server" Visible="false" AutoGenerateColumns="false">
  <Columns>
    <asp:CommandField ShowSelectButton="true" />
    <asp:BoundField DataField="ID" HeaderText="ID" /><asp:BoundField DataField="Cor" HeaderText="Cor" /><asp:BoundField DataField="Codigo" HeaderText="Código" />
    <asp:TemplateField HeaderText="Activa"><ItemTemplate><asp:CheckBox ID="chkActiva" runat="server" AutoPostBack="true" OnCheckedChanged="chkActiva_Clicked" /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="Activa" />
  </Columns>
</asp:GridView>

<asp:Panel ID="pnlHorarios" runat="server" Visible="false">
  <asp:Label ID="TituloHorarios" runat="server" Text="Horários" /> <asp:Label ID="lblFiltroHorario" runat="server" Visible="false" />
  <br />
  <asp:Label ID="RotuloHorario" runat="server" Text="Horário:" /> <asp:TextBox ID="txtHorariosHorario" runat="server" />
  <asp:Label ID="RotuloDescricao" runat="server" Text="Descrição:" /> <asp:TextBox ID="txtHorariosHorarioDesc" runat="server" />
  <asp:Label ID="RotuloActualizarHorario" runat="server" Text="Actualizar horário:" /> <asp:TextBox ID="txtHorariosActualizarHorario" runat="server" />
  <asp:Label ID="RotuloInicioDia" runat="server" Text="Início dia:" /> <asp:TextBox ID="txtHorariosInicioDia" runat="server" />
  <asp:Label ID="RotuloFimDia" runat="server" Text="Fim dia:" /> <asp:TextBox ID="txtHorariosFimDia" runat="server" />
  <asp:Label ID="RotuloToleranciaDia" runat="server" Text="Tolerância dia:" /> <asp:TextBox ID="txtHorariosToleranciaDia" runat="server" />
  <asp:Label ID="RotuloHorasSemana" runat="server" Text="Horas semana:" /> <asp:TextBox ID="txtHorariosHorasSemana" runat="server" />
  <asp:Label ID="RotuloHorasTurno" runat="server" Text="Horas turno:" /> <asp:TextBox ID="txtHorariosHorasTurno" runat="server" />
  <asp:Label ID="RotuloAbreviatura" runat="server" Text="Abreviatura:" /> <asp:TextBox ID="txtHorariosAbreviatura" runat="server" />
  <asp:Label ID="RotuloCorTexto" runat="server" Text="Cor:" /> <asp:TextBox ID="txtHorariosCorTexto" runat="server" />
  <asp:ImageButton ID="btnCor" runat="server" AlternateText="Cores" /><br />
  <asp:LinkButton ID="lnkGravarHorarios" runat="server" Text="Gravar" /> <asp:LinkButton ID="lnkCancelarHorarios" runat="server" Text="Sair" />
  <asp:GridView ID="grdDadosHorarios" runat="server" AutoGenerateColumns="false" AllowPaging="true">
    <Columns>
      <asp:CommandField ShowSelectButton="true" />
      <asp:BoundField DataField="DescHorario" HeaderText="Horário" /><asp:BoundField DataField="Tipo" HeaderText="Tipo" />
      <asp:BoundField DataField="IntervaloActualizarHorario" HeaderText="Actualizar" />
      <asp:TemplateField HeaderText="Actualização"><ItemTemplate><asp:DropDownList ID="DropTipoActualizacaoHorario" runat="server" OnSelectedIndexChanged="DropTipoActualizacaoHorario_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="HoraInicioDia" HeaderText="Início dia" /><asp:BoundField DataField="HoraFimDia" HeaderText="Fim dia" />
      <asp:TemplateField HeaderText="Automático"><ItemTemplate><asp:CheckBox ID="chkInicioFimDiaAutomatico" runat="server" OnCheckedChanged="chkInicioFimDiaAutomatico_Clicked" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="ToleranciaDia" HeaderText="Tolerância" /><asp:BoundField DataField="HorasSemanais" HeaderText="Horas semana" />
      <asp:TemplateField HeaderText="Unidade"><ItemTemplate><asp:DropDownList ID="dropUnidadeTempo" runat="server" AutoPostBack="true" OnLoad="dropUnidadeTempo_Load" OnSelectedIndexChanged="dropUnidadeTempo_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="HorasTurno" HeaderText="Horas turno" /><asp:BoundField DataField="Abreviatura" HeaderText="Abreviatura" /><asp:BoundField DataField="CorTexto" HeaderText="Cor" />
      <asp:BoundField DataField="Horario" /><asp:BoundField DataField="UnidadeTempo" />
    </Columns>
  </asp:GridView>
</asp:Panel>
<asp:Panel ID="pnlHorariosPeriodos" runat="server" Visible="false">
  <asp:GridView ID="grdDadosHorariosPeriodos" runat="server" AutoGenerateColumns="false" AllowPaging="true">
    <Columns>
      <asp:BoundField DataField="DescHorario" HeaderText="Horário" />
      <asp:TemplateField HeaderText="Dia"><ItemTemplate><asp:DropDownList ID="dropDiadeSemana" runat="server" OnLoad="dropDiadeSemana_Load" OnSelectedIndexChanged="dropDiadeSemana_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Período"><ItemTemplate><asp:DropDownList ID="dropTipoPeriodo" runat="server" OnLoad="dropTipoPeriodo_Load" OnSelectedIndexChanged="dropTipoPeriodo_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="HoraInicio" HeaderText="Início" />
      <asp:TemplateField HeaderText="Dia início"><ItemTemplate><asp:DropDownList ID="dropDiaProcessamentoIni" runat="server" OnSelectedIndexChanged="dropDiaProcessamentoIni_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="ToleranciaInicio" HeaderText="Tolerância" /><asp:BoundField DataField="HoraFim" HeaderText="Fim" />
      <asp:TemplateField HeaderText="Dia fim"><ItemTemplate><asp:DropDownList ID="dropDiaProcessamentoFim" runat="server" OnSelectedIndexChanged="dropDiaProcessamentoFim_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="ToleranciaFim" HeaderText="Tolerância" /><asp:BoundField DataField="MinimoHoras" HeaderText="Mínimo" /><asp:BoundField DataField="MaximoHoras" HeaderText="Máximo" />
      <asp:BoundField DataField="DiaDeSemana" /><asp:BoundField DataField="TipoPeriodo" /><asp:BoundField DataField="Horario" />
    </Columns>
  </asp:GridView>
</asp:Panel>

<asp:GridView ID="grdDadosCentrosCusto" runat="server" AutoGenerateColumns="false" AllowPaging="true">
  <Columns>
    <asp:CommandField ShowSelectButton="true" />
    <asp:BoundField DataField="CentroCusto" HeaderText="Centro custo" />
    <asp:BoundField DataField="HorasTeoricas" HeaderText="Horas teóricas" /><asp:BoundField DataField="HorasPrevistas" HeaderText="Horas previstas" /><asp:BoundField DataField="HorasEfectuadas" HeaderText="Horas efectuadas" />
    <asp:BoundField DataField="TurnosTeoricos" HeaderText="Turnos teóricos" /><asp:BoundField DataField="TurnosPrevistos" HeaderText="Turnos previstos" /><asp:BoundField DataField="TurnosEfectuados" HeaderText="Turnos efectuados" />
    <asp:TemplateField HeaderText="Validado"><ItemTemplate><asp:CheckBox ID="chkValidado" runat="server" AutoPostBack="true" OnCheckedChanged="chkValidado_Clicked" /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="Tipo" /><asp:BoundField DataField="CentroCusto1" /><asp:BoundField DataField="Validado" /><asp:BoundField DataField="totalMinutosFalta" />
  </Columns>
</asp:GridView>
<asp:Panel ID="pnlCategorias" runat="server" Visible="false">
  <asp:GridView ID="grdDadosCategorias" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:CommandField ShowSelectButton="true" />
      <asp:BoundField DataField="Categoria" HeaderText="Categoria" />
      <asp:BoundField DataField="HorasTeoricas" HeaderText="Horas teóricas" /><asp:BoundField DataField="HorasPrevistas" HeaderText="Horas previstas" /><asp:BoundField DataField="HorasEfectuadas" HeaderText="Horas efectuadas" />
      <asp:BoundField DataField="TurnosTeoricos" HeaderText="Turnos teóricos" /><asp:BoundField DataField="TurnosPrevistos" HeaderText="Turnos previstos" /><asp:BoundField DataField="TurnosEfectuados" HeaderText="Turnos efectuados" />
      <asp:TemplateField HeaderText="Validado"><ItemTemplate><asp:CheckBox ID="chkValidado" runat="server" AutoPostBack="true" OnCheckedChanged="chkValidado_Clicked" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="Tipo" /><asp:BoundField DataField="Categoria1" /><asp:BoundField DataField="Validado" /><asp:BoundField DataField="totalMinutosFalta" />
    </Columns>
  </asp:GridView>
</asp:Panel>
<asp:Panel ID="pnlPessoal" runat="server" Visible="false">
  <asp:GridView ID="grdDadosPessoal" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:CommandField ShowSelectButton="true" />
      <asp:BoundField DataField="Empregado" HeaderText="Empregado" />
      <asp:BoundField DataField="Campo1" HeaderText="Campo1" />
      <asp:TemplateField HeaderText="Campo2"><ItemTemplate><asp:Button ID="btnMenos" runat="server" OnClick="btnMenos_Click" /><asp:Label ID="lblCampo2" runat="server" Text='<%# Eval("Campo2") %>' /><asp:Button ID="btnMais" runat="server" OnClick="btnMais_Click" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="Campo3" HeaderText="Campo3" /><asp:BoundField DataField="Campo4" HeaderText="Campo4" /><asp:BoundField DataField="Campo5" HeaderText="Campo5" /><asp:BoundField DataField="Campo6" HeaderText="Campo6" />
      <asp:TemplateField HeaderText="Validado"><ItemTemplate><asp:CheckBox ID="chkValidado" runat="server" AutoPostBack="true" OnCheckedChanged="chkValidadoPessoal_Clicked" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="Tipo" /><asp:BoundField DataField="CentroCusto1" /><asp:BoundField DataField="Categoria1" /><asp:BoundField DataField="NumeroEmpregado1" />
      <asp:BoundField DataField="Validado" /><asp:BoundField DataField="totalMinutosFalta" /><asp:BoundField DataField="FolgaPrimeiraSemana" /><asp:BoundField DataField="FolgaUltimaSemana" />
    </Columns>
  </asp:GridView>
  <asp:Panel ID="Panel1" runat="server"><asp:ImageButton ID="btnOpcoesCamposPessoal" runat="server" AlternateText="Opções dos campos" /></asp:Panel>
</asp:Panel>
<asp:Panel ID="pnlCentroCusto" runat="server" Visible="false">
  <asp:GridView ID="grdDadosCentroCusto" runat="server" AutoGenerateColumns="false" AllowPaging="true">
    <Columns>
      <asp:CommandField ShowSelectButton="true" />
      <asp:BoundField DataField="CentroCusto" HeaderText="Centro custo" /><asp:BoundField DataField="Categoria" HeaderText="Categoria" /><asp:BoundField DataField="Empregado" HeaderText="Empregado" />
      <asp:BoundField DataField="HorasTeoricas" HeaderText="Horas teóricas" /><asp:BoundField DataField="HorasPrevistas" HeaderText="Horas previstas" /><asp:BoundField DataField="HorasEfectuadas" HeaderText="Horas efectuadas" />
      <asp:BoundField DataField="TurnosTeoricos" HeaderText="Turnos teóricos" /><asp:BoundField DataField="TurnosPrevistos" HeaderText="Turnos previstos" /><asp:BoundField DataField="TurnosEfectuados" HeaderText="Turnos efectuados" />
      <asp:TemplateField HeaderText="Validado"><ItemTemplate><asp:CheckBox ID="chkValidado" runat="server" AutoPostBack="true" OnCheckedChanged="chkValidado_Clicked" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="Tipo" /><asp:BoundField DataField="CentroCusto1" /><asp:BoundField DataField="Categoria1" /><asp:BoundField DataField="NumeroEmpregado1" /><asp:BoundField DataField="Validado" />
    </Columns>
  </asp:GridView>
</asp:Panel>

<asp:Label ID="lblEmpregadoEmEdicao" runat="server" Visible="false" />
<asp:LinkButton ID="lnkFaltasExtrasSair" runat="server" Text="Fechar" Visible="false" />
<asp:LinkButton ID="lnkEmpregadoDetalhe" runat="server" Text="Detalhe" Visible="false" />
<asp:LinkButton ID="lnkEmpregadoDetalheOcultar" runat="server" Text="Ocultar detalhe" Visible="false" /><br />
<asp:Label ID="lblMsgFaltasExtras" runat="server" />
<asp:Panel ID="pnlPessoalDetalhe" runat="server" Visible="false">
  <asp:Label ID="Label7" runat="server" Text="Detalhe diário" />
  <asp:GridView ID="grdDadosPessoalDetalhe" runat="server" AllowPaging="true">
    <Columns><asp:TemplateField /></Columns>
  </asp:GridView>
</asp:Panel>
<asp:Panel ID="pnlEditNotas" runat="server" Visible="false">
  <asp:Label ID="RotuloNotas" runat="server" Text="Notas:" /> <asp:TextBox ID="txtNotas" runat="server" TextMode="MultiLine" />
  <asp:ImageButton ID="btnEliminarPdf" runat="server" AlternateText="Eliminar PDF" />
  <asp:Label ID="RotuloFileUploadFaltas" runat="server" Text="Documento:" /> <asp:FileUpload ID="FileUploadFaltas" runat="server" />
  <asp:LinkButton ID="lnkGravarNotas" runat="server" Text="Gravar" />
</asp:Panel>
<asp:Panel ID="pnlFaltasExtras" runat="server" Visible="false">
  <asp:Label ID="RotuloFaltasExtras" runat="server" Text="Ausências e extras" />
  <asp:GridView ID="grdDadosFaltasExtras" runat="server" AutoGenerateColumns="false" AllowPaging="true">
    <Columns>
      <asp:CommandField ShowDeleteButton="true" />
      <asp:BoundField DataField="NumeroEmpregado" HeaderText="Núm" /><asp:BoundField DataField="Nome" HeaderText="Nome" />
      <asp:TemplateField HeaderText="Dia" /><asp:BoundField DataField="Data" HeaderText="Data" />
      <asp:BoundField DataField="IniFalta" HeaderText="Início" /><asp:BoundField DataField="FimFalta" HeaderText="Fim" /><asp:BoundField DataField="HorasFalta" HeaderText="Horas" />
      <asp:TemplateField HeaderText="Falta"><ItemTemplate><asp:DropDownList ID="dropFaltas" runat="server" AutoPostBack="true" OnLoad="dropFaltas_Load" OnSelectedIndexChanged="dropFaltas_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Confirmação"><ItemTemplate><asp:DropDownList ID="dropConfirmacao" runat="server" AutoPostBack="true" OnLoad="DropConfirmacao_Load" OnSelectedIndexChanged="DropConfirmacao_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="IniExtra" HeaderText="Início" /><asp:BoundField DataField="FimExtra" HeaderText="Fim" /><asp:BoundField DataField="HorasExtra" HeaderText="Horas" />
      <asp:TemplateField HeaderText="Extra"><ItemTemplate><asp:DropDownList ID="dropExtras" runat="server" AutoPostBack="true" OnLoad="dropExtras_Load" OnSelectedIndexChanged="dropExtras_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Justificação"><ItemTemplate><asp:DropDownList ID="dropJustificacao" runat="server" AutoPostBack="true" OnLoad="dropJustificacao_Load" OnSelectedIndexChanged="dropJustificacao_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Validado"><ItemTemplate><asp:CheckBox ID="chkValidadoFaltasExtras" runat="server" AutoPostBack="true" OnCheckedChanged="chkValidadoFaltasExtras_Clicked" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="Notas" HeaderText="Notas" />
      <asp:BoundField DataField="CodigoFalta" /><asp:BoundField DataField="ConfirmacaoFalta" /><asp:BoundField DataField="CodigoExtra" /><asp:BoundField DataField="JustificacaoExtra" />
      <asp:BoundField DataField="TipoHora" /><asp:BoundField DataField="DataInicio" /><asp:BoundField DataField="Validado" />
    </Columns>
  </asp:GridView>
</asp:Panel>
<asp:Panel ID="pnlFaltasExtrasPonto" runat="server" Visible="false">
  <asp:ImageButton ID="btnValidarFaltasExtras" runat="server" AlternateText="Validar" />
  <asp:GridView ID="grdDadosFaltasExtrasPonto" runat="server" AutoGenerateColumns="false" AllowPaging="true">
    <Columns>
      <asp:CommandField ShowDeleteButton="true" />
      <asp:BoundField DataField="Data" HeaderText="Data" /><asp:BoundField DataField="HorarioPrevisto" HeaderText="Horário previsto" />
      <asp:BoundField DataField="NumeroTurnosPrevistos" HeaderText="Turnos previstos" /><asp:BoundField DataField="HorarioRealizado" HeaderText="Horário realizado" />
      <asp:BoundField DataField="HorasNormaisEfectuadas" HeaderText="Normais" /><asp:BoundField DataField="HorasTotaisEfectuadas" HeaderText="Totais" />
      <asp:TemplateField HeaderText="Falta"><ItemTemplate><asp:DropDownList ID="dropFaltas" runat="server" AutoPostBack="true" OnLoad="dropFaltas_Load" OnSelectedIndexChanged="dropFaltas_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Confirmação"><ItemTemplate><asp:DropDownList ID="dropConfirmacao" runat="server" AutoPostBack="true" OnLoad="DropConfirmacao_Load" OnSelectedIndexChanged="DropConfirmacao_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Extra"><ItemTemplate><asp:DropDownList ID="dropExtras" runat="server" AutoPostBack="true" OnLoad="dropExtras_Load" OnSelectedIndexChanged="dropExtras_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Justificação"><ItemTemplate><asp:DropDownList ID="dropJustificacao" runat="server" AutoPostBack="true" OnLoad="dropJustificacao_Load" OnSelectedIndexChanged="dropJustificacao_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Validado"><ItemTemplate><asp:CheckBox ID="chkValidadoFaltasExtras" runat="server" AutoPostBack="true" OnCheckedChanged="chkValidadoFaltasExtras_Clicked" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Notas"><ItemTemplate><asp:ImageButton ID="btnNotas" runat="server" AlternateText="Notas" OnClick="btnNotas_Click" /><asp:Label ID="lblNotas" runat="server" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Pdf"><ItemTemplate><asp:ImageButton ID="btnPdf" runat="server" AlternateText="Pdf" OnClick="btnVerPdf_Click" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="NumeroEmpregado" /><asp:BoundField DataField="CodigoFalta" /><asp:BoundField DataField="ConfirmacaoFalta" /><asp:BoundField DataField="CodigoExtra" />
      <asp:BoundField DataField="JustificacaoExtra" /><asp:BoundField DataField="TipoHora" /><asp:BoundField DataField="DataInicio" /><asp:BoundField DataField="Validado" />
      <asp:BoundField DataField="HorasFalta" /><asp:BoundField DataField="Data2" /><asp:BoundField DataField="IdObjecto" />
    </Columns>
  </asp:GridView>
  <asp:Panel ID="Panel2" runat="server"><asp:ImageButton ID="btnOpcoesCamposFaltasExtras" runat="server" AlternateText="Opções dos campos" /></asp:Panel>
</asp:Panel>
<asp:Panel ID="pnlPonto" runat="server" Visible="false">
  <asp:Label ID="Label66" runat="server" Text="Picagens" />
  <asp:GridView ID="grdDadosPonto" runat="server" AllowPaging="true">
    <Columns><asp:TemplateField /></Columns>
  </asp:GridView>
</asp:Panel>
<asp:Panel ID="pnlOpcoesRodape" runat="server">
  <asp:ImageButton ID="btnOpcoesCampos" runat="server" AlternateText="Opções dos campos" />
  <asp:Label ID="RotuloVisualizacao" runat="server" Text="Visualização:" />
  <asp:DropDownList ID="cboVisualizacao" runat="server">
    <asp:ListItem Value="1" Text="Centro custo, categoria, empregado" /><asp:ListItem Value="2" Text="Centro custo, categoria, empregado e picagens" />
    <asp:ListItem Value="3" Text="Árvore" /><asp:ListItem Value="4" Text="Árvore e picagens" />
    <asp:ListItem Value="5" Text="Ausências e extras com horário" /><asp:ListItem Value="6" Text="Ausências, extras e dias com picagens" />
    <asp:ListItem Value="7" Text="Ausências e extras com horário e picagens" />
  </asp:DropDownList>
  <asp:CheckBox ID="ChkFiltroporOmissao" runat="server" Text="Filtro por omissão" />
  <asp:Label ID="RotuloLinhasPagina" runat="server" Text="Linhas por página:" /> <asp:TextBox ID="txtLinhasPagina" runat="server" />
  <asp:Label ID="Label3" runat="server" Text="Paginação:" />
  <asp:DropDownList ID="cboPaginacaoPosicao" runat="server">
    <asp:ListItem Value="0" Text="Em baixo" /><asp:ListItem Value="1" Text="Em cima" /><asp:ListItem Value="2" Text="Em cima e em baixo" />
  </asp:DropDownList>
  <asp:Label ID="Label4" runat="server" Text="Tipo:" />
  <asp:DropDownList ID="cboPaginacaoTipo" runat="server">
    <asp:ListItem Value="0" Text="Anterior / seguinte" /><asp:ListItem Value="1" Text="Números" />
    <asp:ListItem Value="2" Text="Primeira, anterior, seguinte, última" /><asp:ListItem Value="3" Text="Números, primeira e última" />
  </asp:DropDownList>
  <asp:ImageButton ID="btnGravarOpcoes" runat="server" AlternateText="Gravar opções" />
</asp:Panel>
</form>
</body>
</html>
