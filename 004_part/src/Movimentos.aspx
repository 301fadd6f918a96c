<%@ Page Language="C#" AutoEventWireup="false" Inherits="Movimentos" %>
<html>
<head runat="server"><title>Movimentos</title></head>
<body>
<form id="form1" runat="server">
<h3><asp:Label ID="TituloMovimentos" runat="server" Text="Movimentos Receitas / Despesas" /></h3>
<asp:Label ID="lblMsg" runat="server" />
<asp:LinkButton ID="lnkConfirmarEliminacao" runat="server" Text="Confirmar" Visible="false" />
<asp:LinkButton ID="lnkCancelarEliminacao" runat="server" Text="Cancelar" Visible="false" />
<asp:Label ID="lblFiltroContador" runat="server" Visible="false" /><asp:Label ID="lblAccao" runat="server" Visible="false" />
<asp:Label ID="lblDataInicioAno" runat="server" Visible="false" /><asp:Label ID="lblDataFimAno" runat="server" Visible="false" />
<asp:Label ID="lblSqlFiltro" runat="server" Visible="false" /><asp:Label ID="lblMovimento" runat="server" Visible="false" />
<asp:Label ID="lblEntradasLinhasContador" runat="server" Visible="false" /><asp:Label ID="lblCodigoMaterial" runat="server" Visible="false" />
<div>
<asp:Label ID="RotuloFiltro" runat="server" Text="Filtro:" />
<asp:DropDownList ID="txtFiltro" runat="server" AutoPostBack="true" />
<asp:Label ID="LabelValor1" runat="server" /><asp:TextBox ID="txtFiltroValor1" runat="server" /><asp:TextBox ID="txtFiltroData1" runat="server" />
<asp:DropDownList ID="cboCampo1" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo1_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo1" runat="server" AlternateText="Pesquisar" /><asp:ImageButton ID="btnOcultarPesquisarCampo1" runat="server" AlternateText="Ocultar" />
<asp:Label ID="LabelValor2" runat="server" /><asp:TextBox ID="txtFiltroValor2" runat="server" /><asp:TextBox ID="txtFiltroData2" runat="server" />
<asp:DropDownList ID="cboCampo2" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo2_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo2" runat="server" AlternateText="Pesquisar" /><asp:ImageButton ID="btnOcultarPesquisarCampo2" runat="server" AlternateText="Ocultar" />
<asp:Label ID="LabelValor3" runat="server" /><asp:TextBox ID="txtFiltroValor3" runat="server" /><asp:TextBox ID="txtFiltroData3" runat="server" />
<asp:DropDownList ID="cboCampo3" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo3_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo3" runat="server" AlternateText="Pesquisar" /><asp:ImageButton ID="btnOcultarPesquisarCampo3" runat="server" AlternateText="Ocultar" />
<asp:ImageButton ID="Pesquisar3" runat="server" AlternateText="Pesquisar" />
<asp:Label ID="LabelValor4" runat="server" /><asp:TextBox ID="txtFiltroValor4" runat="server" /><asp:TextBox ID="txtFiltroData4" runat="server" />
<asp:DropDownList ID="cboCampo4" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo4_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo4" runat="server" AlternateText="Pesquisar" /><asp:ImageButton ID="btnOcultarPesquisarCampo4" runat="server" AlternateText="Ocultar" />
<asp:ImageButton ID="Pesquisar4" runat="server" AlternateText="Pesquisar" />
<asp:Label ID="LabelValor5" runat="server" /><asp:TextBox ID="txtFiltroValor5" runat="server" /><asp:TextBox ID="txtFiltroData5" runat="server" />
<asp:DropDownList ID="cboCampo5" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo5_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo5" runat="server" AlternateText="Pesquisar" /><asp:ImageButton ID="btnOcultarPesquisarCampo5" runat="server" AlternateText="Ocultar" />
<asp:ImageButton ID="Pesquisar5" runat="server" AlternateText="Pesquisar" />
<asp:Label ID="LabelValor6" runat="server" /><asp:TextBox ID="txtFiltroValor6" runat="server" /><asp:TextBox ID="txtFiltroData6" runat="server" />
<asp:DropDownList ID="cboCampo6" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo6_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo6" runat="server" AlternateText="Pesquisar" /><asp:ImageButton ID="btnOcultarPesquisarCampo6" runat="server" AlternateText="Ocultar" />
<asp:ImageButton ID="Pesquisar6" runat="server" AlternateText="Pesquisar" />
</div>
<div>
<asp:DropDownList ID="cboArmazensContas" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboArmazensContas_TextChanged" />
<asp:ImageButton ID="lnkInserir" runat="server" AlternateText="Inserir" />
<asp:ImageButton ID="lnkAlterardePara" runat="server" AlternateText="Alterar de / para" />
<asp:ImageButton ID="btnImportacaoDados" runat="server" AlternateText="Importar" />
<asp:ImageButton ID="btnTabelasAuxiliares" runat="server" AlternateText="Tabelas auxiliares" />
<asp:ImageButton ID="btnOpenOffice" runat="server" AlternateText="CSV" />
<asp:ImageButton ID="btnExcel" runat="server" AlternateText="Excel" />
<asp:ImageButton ID="btnWord" runat="server" AlternateText="Word" />
<asp:ImageButton ID="btnImprimir" runat="server" AlternateText="Imprimir" />
<asp:ImageButton ID="btnRelatorioAnual" runat="server" AlternateText="Relatório anual" OnClientClick="location.href='RelatorioAnual.aspx'; return false;" />
</div>
<asp:Panel ID="pnlEdit" runat="server" Visible="false">
<asp:Label ID="TituloEditarDados" runat="server" Text="Movimento" />
<asp:Label ID="RotuloData" runat="server" Text="Data:" /><asp:TextBox ID="txtData" runat="server" />
<asp:Label ID="RotuloCodigoMaterialDescricao" runat="server" Text="Rubrica:" />
<asp:DropDownList ID="cboCodigoMaterialDescricao" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="btnCodigoMaterialDescricao" runat="server" Visible="false" /><asp:TextBox ID="txtCodigoMaterialDescricao" runat="server" Visible="false" />
<asp:ImageButton ID="btnNovoCodigoMaterialDescricaoGravar" runat="server" Visible="false" />
<asp:Label ID="RotuloCondomino" runat="server" Text="Condómino:" /><asp:DropDownList ID="cboNumeroEmpregado" runat="server" />
<asp:Label ID="RotuloDespesa" runat="server" Text="Despesa:" /><asp:TextBox ID="txtDespesa" runat="server" />
<asp:Label ID="RotuloReceita" runat="server" Text="Receita:" /><asp:TextBox ID="txtReceita" runat="server" />
<asp:Label ID="RotuloInserir" runat="server" Text="Inserir" /><asp:ImageButton ID="btnMovimentosNovoRegisto" runat="server" AlternateText="Inserir" />
<asp:Label ID="RotuloAlterar" runat="server" Text="Alterar" /><asp:ImageButton ID="btnMovimentosAlterarRegisto" runat="server" AlternateText="Alterar" />
<asp:LinkButton ID="lnkMovimentosCancelar" runat="server" Text="Cancelar" />
</asp:Panel>
<asp:Panel ID="pnlEditAlterarDePara" runat="server" Visible="false">
<asp:Label ID="RotuloCampo" runat="server" Text="Campo:" /><asp:DropDownList ID="cboCampoAlterarDePara" runat="server" AutoPostBack="true" />
<asp:Label ID="RotuloAlterarDe" runat="server" /><asp:TextBox ID="txtAlterarDe" runat="server" /><asp:DropDownList ID="cboAlterarDe" runat="server" />
<asp:Label ID="RotuloAlterarPara" runat="server" /><asp:TextBox ID="TxtAlterarPara" runat="server" /><asp:DropDownList ID="cboAlterarPara" runat="server" />
<asp:LinkButton ID="lnkConfirmarAlterarDePara" runat="server" Text="Confirmar" /><asp:LinkButton ID="lnkSairAlterarDePara" runat="server" Text="Sair" />
</asp:Panel>
<asp:Panel ID="pnlAnexarPdf" runat="server" Visible="false">
<asp:Label ID="RotuloFileUpload" runat="server" Text="Documento Pdf:" /><asp:FileUpload ID="FileUploadPdf" runat="server" />
<asp:LinkButton ID="lnkAnexarPdfGravar" runat="server" Text="Gravar" /><asp:LinkButton ID="lnkAnexarPdfSair" runat="server" Text="Sair" />
</asp:Panel>
<asp:Panel ID="pnlImportacaoDados" runat="server" Visible="false">
<asp:Label ID="RotuloFileUploadFicheiroDados" runat="server" Text="Ficheiro:" />
<asp:DropDownList ID="cboFicheiroImportacao" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="btnConfigurarImportacao" runat="server" AlternateText="Configurar" />
<asp:FileUpload ID="FileUploadFicheiroDados" runat="server" />
<asp:LinkButton ID="lnkConfirmarImportacaoFicheiro" runat="server" Text="Importar" />
<asp:LinkButton ID="lnkCancelarImportacaoFicheiro" runat="server" Text="Cancelar" />
<asp:Panel ID="pnlConfigurarTabelaImportacao" runat="server" Visible="false">
<asp:Label ID="RotuloOrdemFicheiro" runat="server" Text="Ordem:" /><asp:TextBox ID="txtOrdemFicheiro" runat="server" />
<asp:Label ID="RotuloTabelaImportacao" runat="server" Text="Tabela:" /><asp:DropDownList ID="cboCodigoTabelaImportacao" runat="server" />
<asp:Label ID="RotuloFicheiroImportacao" runat="server" Text="Ficheiro:" /><asp:TextBox ID="txtFicheiroImportacao" runat="server" />
<asp:Label ID="RotuloSeparadorColunas" runat="server" Text="Separador:" /><asp:TextBox ID="txtSeparadorColunas" runat="server" />
<asp:Label ID="RotuloImportacaoCondicao" runat="server" Text="Condição:" /><asp:TextBox ID="txtImportacaoCondicao" runat="server" />
<asp:ImageButton ID="btnFicheiroImportacaoNovoRegisto" runat="server" AlternateText="Novo ficheiro" />
<asp:LinkButton ID="lnkTabelaImportacaoGravar" runat="server" Text="Gravar" /><asp:LinkButton ID="lnkTabelaImportacaoCancelar" runat="server" Text="Cancelar" />
</asp:Panel>
<asp:Panel ID="pnlConfigurarTabelaImportacaoSub" runat="server" Visible="false">
<asp:Label ID="RotuloOrdenacaoCampo" runat="server" Text="Ordem:" /><asp:TextBox ID="txtOrdenacaoCampo" runat="server" />
<asp:Label ID="RotuloCampoImportacao" runat="server" Text="Campo:" /><asp:DropDownList ID="cboCodigoCampoImportacao" runat="server" />
<asp:Label ID="RotuloColuna" runat="server" Text="Coluna:" /><asp:TextBox ID="txtColunaNumero" runat="server" />
<asp:Label ID="RotuloValorFixo" runat="server" Text="Valor fixo:" /><asp:TextBox ID="txtValorFixo" runat="server" />
<asp:LinkButton ID="lnkTabelaImportacaoSubGravar" runat="server" Text="Gravar" /><asp:LinkButton ID="lnkTabelaImportacaoSubCancelar" runat="server" Text="Cancelar" />
</asp:Panel>
<asp:GridView ID="grdDadosImportacaoTabelas" runat="server" Visible="false" AutoGenerateSelectButton="true" AutoGenerateDeleteButton="true" />
<asp:GridView ID="grdDadosImportacaoMeiosMateriaisConfiguracao" runat="server" Visible="false" AutoGenerateColumns="false" AllowPaging="true">
<Columns>
<asp:CommandField ShowDeleteButton="true" />
<asp:TemplateField HeaderText="Tipo"><ItemTemplate><asp:DropDownList ID="DropImportacaoMeiosMateriaisTipo" runat="server" AutoPostBack="true" SelectedValue='<%# Bind("Tipo") %>' OnSelectedIndexChanged="DropImportacaoMeiosMateriaisTipo_SelectedIndexChanged"><asp:ListItem Value="0" /><asp:ListItem Value="1" Text="Receita" /><asp:ListItem Value="2" Text="Despesa" /></asp:DropDownList></ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="CodigoExterno" HeaderText="Código externo" />
<asp:TemplateField HeaderText="Rubrica"><ItemTemplate><asp:DropDownList ID="dropCodigoMaterial" runat="server" AutoPostBack="true" OnLoad="DropCodigoMaterial_Load" OnSelectedIndexChanged="dropCodigoMaterial_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
<asp:TemplateField HeaderText="Condómino"><ItemTemplate><asp:DropDownList ID="DropCondomino" runat="server" AutoPostBack="true" OnLoad="dropCondomino_Load" OnSelectedIndexChanged="dropCondomino_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="CodigoMaterial" />
<asp:BoundField DataField="NumeroEmpregado" />
</Columns>
</asp:GridView>
</asp:Panel>
<asp:Panel ID="pnlTabelasAuxiliares" runat="server" Visible="false">
<asp:Label ID="RotuloTabela" runat="server" Text="Tabela:" /><asp:DropDownList ID="cboTabela" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboTabela_TextChanged" />
<asp:Label ID="RotuloCodigoTabelaAuxiliar" runat="server" /><asp:TextBox ID="txtCodigoTabelaAuxiliar" runat="server" />
<asp:Label ID="RotuloNumero" runat="server" Text="Número:" /><asp:TextBox ID="txtNumero" runat="server" />
<asp:Label ID="RotuloDescricaoTabelaAuxiliar" runat="server" Text="Descrição:" /><asp:TextBox ID="txtDescricaoTabelaAuxiliar" runat="server" />
<asp:Label ID="RotuloSimbolo" runat="server" Text="Símbolo:" /><asp:TextBox ID="txtSimboloTabelaAuxiliar" runat="server" />
<asp:Label ID="RotuloOrdenacao" runat="server" Text="Ordenação:" /><asp:DropDownList ID="cboCampo1Ordenacao" runat="server" />
<asp:DropDownList ID="cboCampo1OrdenacaoTipo" runat="server"><asp:ListItem Value="0" Text="Ascendente" /><asp:ListItem Value="1" Text="Descendente" /></asp:DropDownList>
<asp:LinkButton ID="lnkTabelaAuxiliarGravar" runat="server" Text="Gravar" />
<asp:ImageButton ID="btnTabelaAuxiliarNovoFiltro" runat="server" AlternateText="Novo filtro" />
<asp:ImageButton ID="btnTabelaAuxiliarAlterarFiltro" runat="server" AlternateText="Alterar filtro" />
<asp:LinkButton ID="lnkTabelaAuxiliarSair" runat="server" Text="Sair" />
<asp:GridView ID="grdDadosTabelasAuxiliares" runat="server" AutoGenerateSelectButton="true" AutoGenerateDeleteButton="true" />
<asp:GridView ID="grdDadosOpcoesFiltros" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:CommandField ShowSelectButton="true" ShowDeleteButton="true" />
<asp:BoundField DataField="Descricao" HeaderText="Filtro" />
<asp:TemplateField HeaderText="Activo"><ItemTemplate><asp:CheckBox ID="chkFiltroActivo" runat="server" AutoPostBack="true" OnCheckedChanged="chkFiltroActivo_Clicked" /></ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="Filtro" />
<asp:BoundField DataField="Activo" />
</Columns>
</asp:GridView>
<asp:Label ID="RotuloContador" runat="server" Text="Linha:" /><asp:TextBox ID="txtContador" runat="server" />
<asp:TextBox ID="txtParenteses1" runat="server" />
<asp:Label ID="RotulocboCamposOpcoesFiltros" runat="server" Text="Campo:" /><asp:DropDownList ID="cboCamposOpcoesFiltros" runat="server" />
<asp:Label ID="RotuloOperador" runat="server" Text="Operador:" /><asp:DropDownList ID="cboOperadores" runat="server" />
<asp:Label ID="RotuloValorOpcoesFiltros" runat="server" Text="Valor:" /><asp:TextBox ID="txtValorOpcoesFiltros" runat="server" />
<asp:TextBox ID="txtParenteses2" runat="server" />
<asp:Label ID="RotuloCondicao" runat="server" Text="Conjunção:" /><asp:DropDownList ID="cboCondicao" runat="server" />
<asp:ImageButton ID="btnNovoCampo" runat="server" AlternateText="Nova linha" /><asp:ImageButton ID="btnAlterarCampo" runat="server" AlternateText="Alterar linha" />
<asp:GridView ID="grdDadosOpcoesFiltrosCampos" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:CommandField ShowSelectButton="true" ShowDeleteButton="true" />
<asp:BoundField DataField="Contador" HeaderText="Linha" />
<asp:TemplateField HeaderText="Campo"><ItemTemplate><asp:DropDownList ID="dropOpcoesCampos" runat="server" AutoPostBack="true" OnLoad="dropOpcoesCampos_Load" OnSelectedIndexChanged="dropOpcoesCampos_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
<asp:TemplateField HeaderText="Operador"><ItemTemplate><asp:DropDownList ID="DropOperacao" runat="server" AutoPostBack="true" OnLoad="dropOperacao_Load" OnSelectedIndexChanged="dropOperacao_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="Valor" HeaderText="Valor" />
<asp:TemplateField HeaderText="Conjunção"><ItemTemplate><asp:DropDownList ID="DropConjuncao" runat="server" AutoPostBack="true" OnLoad="dropConjuncao_Load" OnSelectedIndexChanged="dropConjuncao_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="Parenteses1" HeaderText="(" />
<asp:BoundField DataField="Parenteses2" HeaderText=")" />
<asp:BoundField DataField="Descricao" HeaderText="Filtro" />
<asp:BoundField DataField="Tipo" />
<asp:BoundField DataField="Filtro2" />
<asp:BoundField DataField="Opcao2" />
<asp:BoundField DataField="Campo2" />
<asp:BoundField DataField="Contador2" />
<asp:BoundField DataField="NumeroEmpregado2" />
<asp:BoundField DataField="Condicao" />
<asp:BoundField DataField="Conjuncao" />
</Columns>
</asp:GridView>
<asp:Panel ID="pnlMeiosMateriais" runat="server" Visible="false">
<asp:Label ID="RotuloEstrutura" runat="server" Text="Estrutura:" /><asp:DropDownList ID="cboEstrutura" runat="server" />
<asp:Label ID="Label1" runat="server" Text="Código:" /><asp:TextBox ID="txtCodigoMaterial" runat="server" />
<asp:Label ID="RotuloDescricaoMaterial" runat="server" Text="Descrição:" /><asp:TextBox ID="txtDescricaoMaterial" runat="server" />
<asp:Label ID="RotuloCodigoTipo" runat="server" Text="Tipo:" /><asp:DropDownList ID="cboCodigoTipo" runat="server" />
<asp:ImageButton ID="btnNovoMaterial" runat="server" AlternateText="Nova rubrica" /><asp:ImageButton ID="btnAlterarMaterial" runat="server" AlternateText="Alterar rubrica" />
<asp:LinkButton ID="lnkTabelaAuxiliarMateriaisSair" runat="server" Text="Sair" />
<asp:GridView ID="grdDadosMeiosMateriais" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:CommandField ShowSelectButton="true" ShowDeleteButton="true" />
<asp:BoundField DataField="DescEstrutura" HeaderText="Estrutura" />
<asp:BoundField DataField="CodigoMaterial" HeaderText="Código" />
<asp:BoundField DataField="Descricao" HeaderText="Descrição" />
<asp:TemplateField HeaderText="Tipo / Unidades"><ItemTemplate>
<asp:DropDownList ID="dropCodigoTipo" runat="server" AutoPostBack="true" OnLoad="dropCodigoTipo_Load" OnSelectedIndexChanged="dropCodigoTipo_SelectedIndexChanged" />
<asp:DropDownList ID="dropUnidades" runat="server" AutoPostBack="true" OnLoad="dropUnidades_Load" OnSelectedIndexChanged="dropUnidades_SelectedIndexChanged" />
</ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="CodigoEstrutura2" />
<asp:BoundField DataField="CodigoTipo" />
<asp:BoundField DataField="Unidades" />
</Columns>
</asp:GridView>
</asp:Panel>
</asp:Panel>
<asp:GridView ID="grdDados" runat="server" AutoGenerateColumns="false" AllowPaging="true">
<Columns>
<asp:TemplateField><ItemTemplate>
<asp:ImageButton ID="btnPdf" runat="server" AlternateText="Ver Pdf" OnClick="btnVerPdf_Click" />
<asp:ImageButton ID="btnAnexarPdf" runat="server" AlternateText="Anexar Pdf" OnClick="btnAnexarPdf_Click" />
<asp:ImageButton ID="btnEliminarPdf" runat="server" AlternateText="Eliminar Pdf" OnClick="btnEliminarPdf_Click" />
</ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="Data" HeaderText="Data" />
<asp:BoundField DataField="Descricao" HeaderText="Descrição" />
<asp:BoundField DataField="Despesa" HeaderText="Despesa" />
<asp:BoundField DataField="Receita" HeaderText="Receita" />
<asp:BoundField DataField="Saldo" HeaderText="Saldo" />
<asp:CommandField ShowSelectButton="true" ShowDeleteButton="true" />
<asp:BoundField DataField="Movimento" />
<asp:BoundField DataField="Contador" />
<asp:BoundField DataField="CodigoMaterial" />
<asp:BoundField DataField="Ano" />
<asp:BoundField DataField="Armazem" />
<asp:BoundField DataField="Tipo" />
<asp:BoundField DataField="IdObjecto" />
<asp:BoundField DataField="NumeroEmpregado" />
</Columns>
</asp:GridView>
<asp:Panel ID="pnlOpcoesRodape" runat="server">
<asp:Label ID="RotuloGrelha" runat="server" Text="Grelha:" />
<asp:DropDownList ID="cboGrelha" runat="server"><asp:ListItem Value="0" Text="Vertical" /><asp:ListItem Value="1" Text="Horizontal" /><asp:ListItem Value="2" Text="Ambas" /></asp:DropDownList>
<asp:Label ID="RotuloLinhasPagina" runat="server" Text="Linhas por página:" /><asp:TextBox ID="txtLinhasPagina" runat="server" />
<asp:Label ID="Label2" runat="server" Text="Paginação:" />
<asp:DropDownList ID="cboPaginacaoPosicao" runat="server"><asp:ListItem Value="0" Text="Em baixo" /><asp:ListItem Value="1" Text="Em cima" /><asp:ListItem Value="2" Text="Em cima e em baixo" /></asp:DropDownList>
<asp:Label ID="Label3" runat="server" Text="Tipo:" />
<asp:DropDownList ID="cboPaginacaoTipo" runat="server"><asp:ListItem Value="0" Text="Anterior / seguinte" /><asp:ListItem Value="1" Text="Números" /><asp:ListItem Value="2" Text="Primeira / anterior / seguinte / última" /><asp:ListItem Value="3" Text="Números, primeira e última" /></asp:DropDownList>
<asp:ImageButton ID="btnGravarOpoes" runat="server" AlternateText="Gravar opções" />
</asp:Panel>
</form>
</body>
</html>
