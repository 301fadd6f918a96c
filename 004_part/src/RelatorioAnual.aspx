<%@ Page Language="C#" AutoEventWireup="false" Inherits="RelatorioAnual" %>
<html>
<head runat="server"><title>Relatório anual</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="lblMsg" runat="server" />
<asp:Label ID="lblFiltroContador" runat="server" Visible="false" /><asp:Label ID="lblAccao" runat="server" Visible="false" />
<asp:Label ID="lblDataInicioAno" runat="server" Visible="false" /><asp:Label ID="lblDataFimAno" runat="server" Visible="false" />
<asp:Label ID="lblAno" runat="server" Visible="false" /><asp:Label ID="lblTipo" runat="server" Visible="false" />
<asp:Label ID="lblTipoMovimento" runat="server" Text="10" Visible="false" />
<div>
<asp:Label ID="RotuloFiltro" runat="server" Text="Filtro:" />
<asp:DropDownList ID="txtFiltro" runat="server" AutoPostBack="true" />
<asp:Label ID="LabelValor1" runat="server" /><asp:TextBox ID="txtFiltroValor1" runat="server" /><asp:TextBox ID="txtFiltroData1" runat="server" />
<asp:DropDownList ID="cboCampo1" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo1_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo1" runat="server" AlternateText="Lista" /><asp:ImageButton ID="btnOcultarPesquisarCampo1" runat="server" AlternateText="Texto" />
<asp:Label ID="LabelValor2" runat="server" /><asp:TextBox ID="txtFiltroValor2" runat="server" /><asp:TextBox ID="txtFiltroData2" runat="server" />
<asp:DropDownList ID="cboCampo2" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo2_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo2" runat="server" AlternateText="Lista" /><asp:ImageButton ID="btnOcultarPesquisarCampo2" runat="server" AlternateText="Texto" />
<asp:Label ID="LabelValor3" runat="server" /><asp:TextBox ID="txtFiltroValor3" runat="server" /><asp:TextBox ID="txtFiltroData3" runat="server" />
<asp:DropDownList ID="cboCampo3" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo3_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo3" runat="server" AlternateText="Lista" /><asp:ImageButton ID="btnOcultarPesquisarCampo3" runat="server" AlternateText="Texto" />
<asp:ImageButton ID="Pesquisar3" runat="server" AlternateText="Pesquisar" />
<asp:Label ID="LabelValor4" runat="server" /><asp:TextBox ID="txtFiltroValor4" runat="server" /><asp:TextBox ID="txtFiltroData4" runat="server" />
<asp:DropDownList ID="cboCampo4" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo4_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo4" runat="server" AlternateText="Lista" /><asp:ImageButton ID="btnOcultarPesquisarCampo4" runat="server" AlternateText="Texto" />
<asp:ImageButton ID="Pesquisar4" runat="server" AlternateText="Pesquisar" />
<asp:Label ID="LabelValor5" runat="server" /><asp:TextBox ID="txtFiltroValor5" runat="server" /><asp:TextBox ID="txtFiltroData5" runat="server" />
<asp:DropDownList ID="cboCampo5" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo5_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo5" runat="server" AlternateText="Lista" /><asp:ImageButton ID="btnOcultarPesquisarCampo5" runat="server" AlternateText="Texto" />
<asp:ImageButton ID="Pesquisar5" runat="server" AlternateText="Pesquisar" />
<asp:Label ID="LabelValor6" runat="server" /><asp:TextBox ID="txtFiltroValor6" runat="server" /><asp:TextBox ID="txtFiltroData6" runat="server" />
<asp:DropDownList ID="cboCampo6" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboCampo6_TextChanged" />
<asp:ImageButton ID="btnPesquisarCampo6" runat="server" AlternateText="Lista" /><asp:ImageButton ID="btnOcultarPesquisarCampo6" runat="server" AlternateText="Texto" />
<asp:ImageButton ID="Pesquisar6" runat="server" AlternateText="Pesquisar" />
</div>
<div>
<asp:ImageButton ID="lnkInserir" runat="server" AlternateText="Inserir" />
<asp:ImageButton ID="btnMovimentos" runat="server" AlternateText="Movimentos" />
<asp:ImageButton ID="btnTabelasAuxiliares" runat="server" AlternateText="Tabelas auxiliares" />
<asp:ImageButton ID="btnImprimir" runat="server" AlternateText="Imprimir" />
</div>
<asp:Panel ID="pnlEdit" runat="server" Visible="false">
<asp:Label ID="TituloEditarDados" runat="server" Text="Movimento" />
<asp:Label ID="RotuloData" runat="server" Text="Data:" /><asp:TextBox ID="txtData" runat="server" />
<asp:Label ID="RotuloCodigoMaterialDescricao" runat="server" Text="Rubrica:" /><asp:DropDownList ID="cboCodigoMaterialDescricao" runat="server" />
<asp:ImageButton ID="btnCodigoMaterialDescricao" runat="server" Visible="false" /><asp:TextBox ID="txtCodigoMaterialDescricao" runat="server" Visible="false" />
<asp:ImageButton ID="btnNovoCodigoMaterialDescricaoGravar" runat="server" Visible="false" />
<asp:Label ID="RotuloCondomino" runat="server" Text="Condómino:" /><asp:DropDownList ID="cboNumeroEmpregado" runat="server" />
<asp:Label ID="RotuloDespesa" runat="server" Text="Despesa:" /><asp:TextBox ID="txtDespesa" runat="server" />
<asp:Label ID="RotuloReceita" runat="server" Text="Receita:" /><asp:TextBox ID="txtReceita" runat="server" />
<asp:Label ID="RotuloPagamentosAnual" runat="server" Text="Anual:" Visible="false" /><asp:TextBox ID="txtPagamentosAnual" runat="server" Visible="false" />
<asp:Label ID="RotuloInserir" runat="server" Text="Inserir" /><asp:ImageButton ID="btnNovoRegisto" runat="server" AlternateText="Inserir" />
<asp:Label ID="RotuloAlterar" runat="server" Text="Alterar" /><asp:ImageButton ID="btnAlterarRegisto" runat="server" AlternateText="Alterar" />
<asp:LinkButton ID="lnkCancelar" runat="server" Text="Cancelar" />
<asp:GridView ID="grdDadosEdit" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateField><ItemTemplate>
<asp:ImageButton ID="btnPdfAta" runat="server" AlternateText="Acta" OnClick="btnPdfAta_Click" />
<asp:ImageButton ID="btnPdfConvocatoria" runat="server" AlternateText="Convocatória" OnClick="btnPdfConvocatoria_Click" />
<asp:ImageButton ID="btnPdfRelatorio" runat="server" AlternateText="Relatório" OnClick="btnPdfRelatorio_Click" />
</ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="Data" HeaderText="Data" />
<asp:BoundField DataField="Descricao" HeaderText="Descrição" />
<asp:BoundField DataField="Despesa" HeaderText="Despesa" />
<asp:BoundField DataField="Receita" HeaderText="Receita" />
<asp:BoundField DataField="Saldo" HeaderText="Saldo" />
<asp:BoundField DataField="Ano" />
<asp:BoundField DataField="Movimento" />
<asp:BoundField DataField="Contador" />
<asp:BoundField DataField="CodigoMaterial" />
<asp:BoundField DataField="Ordem" />
<asp:BoundField DataField="Tipo" />
<asp:BoundField DataField="Tipo" />
<asp:BoundField DataField="IdObjecto" />
<asp:BoundField DataField="NumeroEmpregado" />
</Columns>
</asp:GridView>
</asp:Panel>
<asp:Panel ID="pnlTabelasAuxiliares" runat="server" Visible="false">
<asp:Label ID="RotuloTabela" runat="server" Text="Tabela:" /><asp:DropDownList ID="cboTabela" runat="server" />
<asp:Label ID="RotuloCodigoTabelaAuxiliar" runat="server" /><asp:TextBox ID="txtTabelaAuxiliarCodigo" runat="server" />
<asp:Label ID="RotuloNumero" runat="server" Text="Número:" /><asp:TextBox ID="txtNumero" runat="server" />
<asp:Label ID="RotuloDescricao" runat="server" Text="Descrição:" /><asp:TextBox ID="txtDescricaoTabelaAuxiliar" runat="server" />
<asp:Label ID="RotuloOrdenacao" runat="server" Text="Ordenação:" /><asp:DropDownList ID="cboCampo1Ordenacao" runat="server" />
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
</asp:Panel>
<asp:Panel ID="pnlDados" runat="server">
<h3><asp:Label ID="lblTituloRelatorio" runat="server" Text="Relatório anual" /> <asp:Label ID="lblAnoRelatorio" runat="server" /></h3>
<asp:GridView ID="grdDadosRelatorio" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateField><ItemTemplate>
<asp:ImageButton ID="btnEditarMovimento" runat="server" AlternateText="Alterar" OnClick="btnEditarMovimento_Click" />
<asp:ImageButton ID="btnEliminarMovimento" runat="server" AlternateText="Eliminar" OnClick="btnEliminarMovimento_Click" />
</ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="Descricao" HeaderText="Rubrica" />
<asp:BoundField DataField="Totais" />
<asp:BoundField DataField="Despesa" HeaderText="Despesa" />
<asp:BoundField DataField="Receita" HeaderText="Receita" />
<asp:BoundField DataField="Tipo" />
<asp:BoundField DataField="TipoMovimento" />
<asp:BoundField DataField="CodigoMaterial" />
<asp:BoundField DataField="Data" />
</Columns>
</asp:GridView>
<asp:GridView ID="grdDadosContaPrazo" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundField DataField="Codigo" HeaderText="Código" />
<asp:BoundField DataField="Descricao" HeaderText="Conta a prazo" />
<asp:BoundField DataField="Receita" HeaderText="Saldo" />
</Columns>
</asp:GridView>
<h3><asp:Label ID="lblTituloPrevisao" runat="server" Text="Previsão" /> <asp:Label ID="lblAnoPrevisao" runat="server" /></h3>
<asp:GridView ID="grdDadosPrevisao" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:CommandField ShowSelectButton="true" ShowDeleteButton="true" />
<asp:BoundField DataField="Descricao" HeaderText="Rubrica" />
<asp:BoundField DataField="Totais" />
<asp:BoundField DataField="Despesa" HeaderText="Despesa" />
<asp:BoundField DataField="Receita" HeaderText="Receita" />
<asp:BoundField DataField="Tipo" />
<asp:BoundField DataField="Codigo" />
<asp:BoundField DataField="Data" />
</Columns>
</asp:GridView>
<asp:GridView ID="grdDadosPagamentos" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:CommandField ShowSelectButton="true" ShowDeleteButton="true" />
<asp:BoundField DataField="Descricao" HeaderText="Pagamentos" />
<asp:BoundField DataField="Anual" HeaderText="Anual" />
<asp:BoundField DataField="Prestacao" HeaderText="Prestação" />
<asp:BoundField DataField="Codigo" />
<asp:BoundField DataField="Data" />
</Columns>
</asp:GridView>
</asp:Panel>
</form>
</body>
</html>
