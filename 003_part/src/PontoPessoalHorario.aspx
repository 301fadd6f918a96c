<%@ Page Language="C#" AutoEventWireup="false" Inherits="PontoPessoalHorario" %>
<html>
<head runat="server"><title>Trabalho Previsto Versus Efectuado</title></head>
<body>
<form id="form1" runat="server">
<h3><asp:Label ID="Label5" runat="server" Text="Trabalho Previsto Versus Efectuado" /></h3>
<asp:Label ID="Label1" runat="server" Text="Filtro:" /> <asp:DropDownList ID="txtFiltro" runat="server" AutoPostBack="true" /><br />
<asp:Label ID="LabelValor1" runat="server" /> <asp:TextBox ID="txtFiltroValor1" runat="server" /><asp:TextBox ID="txtFiltroData1" runat="server" /><br />
<asp:Label ID="LabelValor2" runat="server" /> <asp:TextBox ID="txtFiltroValor2" runat="server" /><asp:TextBox ID="txtFiltroData2" runat="server" /><br />
<asp:Label ID="LabelValor3" runat="server" /> <asp:TextBox ID="txtFiltroValor3" runat="server" /><asp:TextBox ID="txtFiltroData3" runat="server" />
<asp:ImageButton ID="Pesquisar3" runat="server" AlternateText="Pesquisar" /><br />
<asp:Label ID="LabelValor4" runat="server" /> <asp:TextBox ID="txtFiltroValor4" runat="server" /><asp:TextBox ID="txtFiltroData4" runat="server" />
<asp:ImageButton ID="Pesquisar4" runat="server" AlternateText="Pesquisar" /><br />
<asp:Label ID="LabelValor5" runat="server" /> <asp:TextBox ID="txtFiltroValor5" runat="server" /><asp:TextBox ID="txtFiltroData5" runat="server" />
<asp:ImageButton ID="Pesquisar5" runat="server" AlternateText="Pesquisar" /><br />
<asp:Label ID="LabelValor6" runat="server" /> <asp:TextBox ID="txtFiltroValor6" runat="server" /><asp:TextBox ID="txtFiltroData6" runat="server" />
<asp:ImageButton ID="Pesquisar6" runat="server" AlternateText="Pesquisar" /><br />
<asp:ImageButton ID="lnkControlo2CentroCustoCategoria" runat="server" AlternateText="Controlo" />
<asp:ImageButton ID="btnTotais" runat="server" AlternateText="Horários e Turnos" />
<asp:ImageButton ID="btnOpenOffice" runat="server" AlternateText="CSV" />
<asp:ImageButton ID="btnExcel" runat="server" AlternateText="Excel" />
<asp:ImageButton ID="btnWord" runat="server" AlternateText="Word" />
<asp:ImageButton ID="btnImprimir" runat="server" AlternateText="Imprimir" /><br />
<asp:Label ID="lblMsg" runat="server" />
<asp:Label ID="lblIndex" runat="server" Text="Nome" Visible="false" />
<asp:Label ID="lblAccao" runat="server" Visible="false" />
<asp:Panel ID="pnlEdit" runat="server" Visible="false">
  <asp:Label ID="Label8" runat="server" Text="Empregado:" />
  <asp:DropDownList ID="cboNumeroEmpregado" runat="server" AutoPostBack="true" />
  <asp:ImageButton ID="btnIndex" runat="server" AlternateText="Ordenar" />
  <asp:DropDownList ID="cboNome" runat="server" AutoPostBack="true" />
  <asp:Label ID="RotuloDataVigor" runat="server" Text="Data:" /> <asp:TextBox ID="txtDataVigor" runat="server" />
  <asp:Label ID="RotuloHorario" runat="server" Text="Horário:" /> <asp:DropDownList ID="cboHorario" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboHorario_TextChanged" />
  <asp:Label ID="Label2" runat="server" Text="Ausência:" /> <asp:DropDownList ID="cboFalta" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboFalta_TextChanged" />
  <asp:LinkButton ID="lnkSair" runat="server" Text="Sair" />
</asp:Panel>
<asp:Panel ID="pnlEdit2" runat="server" Visible="false">
  <asp:CheckBox ID="ChkHorarios" runat="server" Text="Horários" /> <asp:CheckBox ID="ChkAusencias" runat="server" Text="Ausências" />
  <asp:ImageButton ID="btnGravarOpoes2" runat="server" AlternateText="Aplicar" /><br />
  <asp:Label ID="RotuloHorario2" runat="server" Text="Horário:" /> <asp:DropDownList ID="cboHorario2" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboHorario2_TextChanged" />
  <asp:Label ID="RotuloFalta2" runat="server" Text="Ausência:" /> <asp:DropDownList ID="cboFalta2" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboFalta2_TextChanged" /><br />
  <asp:Label ID="Label3" runat="server" Text="Empregado:" /> <asp:DropDownList ID="cboNumeroEmpregado2" runat="server" />
  <asp:ImageButton ID="btnIndex2" runat="server" AlternateText="Ordenar" /> <asp:DropDownList ID="cboNome2" runat="server" />
  <asp:Label ID="RotuloMes" runat="server" Text="Mês:" /> <asp:TextBox ID="TxtMes" runat="server" /><br />
  <asp:CheckBox ID="ChkDia1" runat="server" Text="1" /><asp:CheckBox ID="ChkDia2" runat="server" Text="2" /><asp:CheckBox ID="ChkDia3" runat="server" Text="3" /><asp:CheckBox ID="ChkDia4" runat="server" Text="4" />
  <asp:CheckBox ID="ChkDia5" runat="server" Text="5" /><asp:CheckBox ID="ChkDia6" runat="server" Text="6" /><asp:CheckBox ID="ChkDia7" runat="server" Text="7" /><asp:CheckBox ID="ChkDia8" runat="server" Text="8" />
  <asp:CheckBox ID="ChkDia9" runat="server" Text="9" /><asp:CheckBox ID="ChkDia10" runat="server" Text="10" /><asp:CheckBox ID="ChkDia11" runat="server" Text="11" /><asp:CheckBox ID="ChkDia12" runat="server" Text="12" />
  <asp:CheckBox ID="ChkDia13" runat="server" Text="13" /><asp:CheckBox ID="ChkDia14" runat="server" Text="14" /><asp:CheckBox ID="ChkDia15" runat="server" Text="15" /><asp:CheckBox ID="ChkDia16" runat="server" Text="16" />
  <asp:CheckBox ID="ChkDia17" runat="server" Text="17" /><asp:CheckBox ID="ChkDia18" runat="server" Text="18" /><asp:CheckBox ID="ChkDia19" runat="server" Text="19" /><asp:CheckBox ID="ChkDia20" runat="server" Text="20" />
  <asp:CheckBox ID="ChkDia21" runat="server" Text="21" /><asp:CheckBox ID="ChkDia22" runat="server" Text="22" /><asp:CheckBox ID="ChkDia23" runat="server" Text="23" /><asp:CheckBox ID="ChkDia24" runat="server" Text="24" />
  <asp:CheckBox ID="ChkDia25" runat="server" Text="25" /><asp:CheckBox ID="ChkDia26" runat="server" Text="26" /><asp:CheckBox ID="ChkDia27" runat="server" Text="27" /><asp:CheckBox ID="ChkDia28" runat="server" Text="28" />
  <asp:CheckBox ID="ChkDia29" runat="server" Text="29" /><asp:CheckBox ID="ChkDia30" runat="server" Text="30" /><asp:CheckBox ID="ChkDia31" runat="server" Text="31" />
  <asp:ImageButton ID="btnActivarDias" runat="server" AlternateText="Todos" /><br />
  <asp:LinkButton ID="btnGravar2" runat="server" Text="Gravar" /> <asp:LinkButton ID="btnCancelar" runat="server" Text="Cancelar" />
</asp:Panel>
<asp:Panel ID="pnlTabelasAuxiliares" runat="server" Visible="false">
  <asp:Label ID="lblMsg2" runat="server" /><br />
  <asp:Label ID="RotuloTabela" runat="server" Text="Tabela:" /> <asp:DropDownList ID="cboTabela" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboTabela_TextChanged" /><br />
  <asp:Label ID="RotuloCodigo" runat="server" Text="Código:" /> <asp:TextBox ID="txtCodigoTabelaAuxiliar" runat="server" />
  <asp:Label ID="RotuloDescricao" runat="server" Text="Descrição:" /> <asp:TextBox ID="txtDescricaoTabelaAuxiliar" runat="server" /><br />
  <asp:Label ID="RotuloCpo3" runat="server" Visible="false" /> <asp:TextBox ID="txtcpo3" runat="server" Visible="false" />
  <asp:Label ID="RotuloCpo4" runat="server" Visible="false" /> <asp:TextBox ID="txtcpo4" runat="server" Visible="false" />
  <asp:ImageButton ID="btnCor" runat="server" AlternateText="Cores" />
  <asp:Label ID="RotuloCpo5" runat="server" Visible="false" /> <asp:TextBox ID="txtcpo5" runat="server" Visible="false" />
  <asp:Label ID="RotuloCpo6" runat="server" Visible="false" /> <asp:TextBox ID="txtcpo6" runat="server" Visible="false" /><br />
  <asp:LinkButton ID="lnkGravar2" runat="server" Text="Gravar" /> <asp:LinkButton ID="lnkCancelar2" runat="server" Text="Sair" />
  <asp:GridView ID="grdDadosCores" runat="server" Visible="false" AutoGenerateColumns="false">
    <Columns>
      <asp:CommandField ShowSelectButton="true" />
      <asp:BoundField DataField="ID" HeaderText="ID" />
      <asp:BoundField DataField="Cor" HeaderText="Cor" />
      <asp:BoundField DataField="Codigo" HeaderText="Código" />
      <asp:TemplateField><ItemTemplate><asp:DropDownList ID="DropAbreviatura" runat="server" OnSelectedIndexChanged="DropAbreviatura_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Activa"><ItemTemplate><asp:CheckBox ID="chkActiva" runat="server" AutoPostBack="true" OnCheckedChanged="chkActiva_Clicked" /></ItemTemplate></asp:TemplateField>
      <asp:BoundField DataField="Activa" />
    </Columns>
  </asp:GridView>
  <asp:GridView ID="grdDadosTabelasAuxiliares" runat="server">
    <Columns><asp:CommandField ShowSelectButton="true" ShowDeleteButton="true" /></Columns>
  </asp:GridView>
</asp:Panel>
<asp:GridView ID="grdDados" runat="server" AllowPaging="true">
  <Columns><asp:CommandField ShowSelectButton="true" /></Columns>
</asp:GridView>
<asp:Panel ID="pnlOpcoesRodape" runat="server">
  <asp:Label ID="RotuloGrelha" runat="server" Text="Grelha:" />
  <asp:DropDownList ID="cboGrelha" runat="server">
    <asp:ListItem Value="0" Text="Vertical" /><asp:ListItem Value="1" Text="Horizontal" /><asp:ListItem Value="2" Text="Ambas" />
  </asp:DropDownList>
  <asp:Label ID="RotuloLinhasPagina" runat="server" Text="Linhas por página:" /> <asp:TextBox ID="txtLinhasPagina" runat="server" />
  <asp:Label ID="Label4" runat="server" Text="Paginação:" />
  <asp:DropDownList ID="cboPaginacaoPosicao" runat="server">
    <asp:ListItem Value="0" Text="Em baixo" /><asp:ListItem Value="1" Text="Em cima" /><asp:ListItem Value="2" Text="Em cima e em baixo" />
  </asp:DropDownList>
  <asp:Label ID="Label6" runat="server" Text="Tipo:" />
  <asp:DropDownList ID="cboPaginacaoTipo" runat="server">
    <asp:ListItem Value="0" Text="Anterior/Seguinte" /><asp:ListItem Value="1" Text="Números" />
    <asp:ListItem Value="2" Text="Anterior/Seguinte, primeira e última" /><asp:ListItem Value="3" Text="Números, primeira e última" />
  </asp:DropDownList>
  <asp:ImageButton ID="btnGravarOpoes" runat="server" AlternateText="Gravar opções" />
</asp:Panel>
</form>
</body>
</html>
