<%@ Page Language="C#" AutoEventWireup="true" Inherits="TotalFaltasAnual" %>
<html>
<head runat="server"><title>Total Anual Faltas / Ausências</title></head>
<body>
<form id="form1" runat="server">
<h3>Total Anual Faltas / Ausências</h3>
Filtro: <asp:DropDownList ID="txtFiltro" runat="server" AutoPostBack="true" OnSelectedIndexChanged="txtFiltro_SelectedIndexChanged" /><br />
<asp:Label ID="LabelValor1" runat="server" /> <asp:TextBox ID="txtFiltroValor1" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><asp:TextBox ID="txtFiltroData1" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><br />
<asp:Label ID="LabelValor2" runat="server" /> <asp:TextBox ID="txtFiltroValor2" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><asp:TextBox ID="txtFiltroData2" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><br />
<asp:Label ID="LabelValor3" runat="server" /> <asp:TextBox ID="txtFiltroValor3" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><asp:TextBox ID="txtFiltroData3" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><br />
<asp:Label ID="LabelValor4" runat="server" /> <asp:TextBox ID="txtFiltroValor4" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><asp:TextBox ID="txtFiltroData4" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><br />
<asp:Label ID="LabelValor5" runat="server" /> <asp:TextBox ID="txtFiltroValor5" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><asp:TextBox ID="txtFiltroData5" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><br />
<asp:Label ID="LabelValor6" runat="server" /> <asp:TextBox ID="txtFiltroValor6" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><asp:TextBox ID="txtFiltroData6" runat="server" AutoPostBack="true" OnTextChanged="txtFiltroValor_TextChanged" /><br />
Consulta: <asp:DropDownList ID="cboTipoConsulta" runat="server" AutoPostBack="true" OnSelectedIndexChanged="Opcoes_Changed">
  <asp:ListItem Value="0" Text="Dias / horas" /><asp:ListItem Value="1" Text="Ocorrências" /></asp:DropDownList>
Linhas: <asp:TextBox ID="txtLinhasPagina" runat="server" AutoPostBack="true" OnTextChanged="Opcoes_Changed" />
Paginação: <asp:DropDownList ID="cboPaginacaoPosicao" runat="server" AutoPostBack="true" OnSelectedIndexChanged="Opcoes_Changed">
  <asp:ListItem Value="0" Text="Em baixo" /><asp:ListItem Value="1" Text="Em cima" /><asp:ListItem Value="2" Text="Em cima e em baixo" /></asp:DropDownList>
<asp:DropDownList ID="cboPaginacaoTipo" runat="server" AutoPostBack="true" OnSelectedIndexChanged="Opcoes_Changed">
  <asp:ListItem Value="0" Text="Anterior / seguinte" /><asp:ListItem Value="1" Text="Números" />
  <asp:ListItem Value="2" Text="Primeira / anterior / seguinte / última" /><asp:ListItem Value="3" Text="Números, primeira e última" /></asp:DropDownList>
Grelha: <asp:DropDownList ID="cboGrelha" runat="server" AutoPostBack="true" OnSelectedIndexChanged="Opcoes_Changed">
  <asp:ListItem Value="0" Text="Vertical" /><asp:ListItem Value="1" Text="Horizontal" /><asp:ListItem Value="2" Text="Ambas" /></asp:DropDownList><br />
<asp:ImageButton ID="btnOpenOffice" runat="server" AlternateText="CSV" OnClick="btnOpenOffice_Click" />
<asp:ImageButton ID="btnExcel" runat="server" AlternateText="Excel" OnClick="btnExcel_Click" />
<asp:ImageButton ID="btnWord" runat="server" AlternateText="Word" OnClick="btnWord_Click" />
<asp:ImageButton ID="btnImprimir" runat="server" AlternateText="Imprimir" OnClick="btnImprimir_Click" />
<asp:ImageButton ID="btnOpcoesCampos" runat="server" AlternateText="Opções campos" OnClick="btnOpcoesCampos_Click" />
<asp:ImageButton ID="btnTotalMensal" runat="server" AlternateText="Total mensal" /><br />
<asp:Label ID="lblMsg" runat="server" />
<asp:Label ID="lblSqlFiltro" runat="server" Visible="false" />
<asp:Panel ID="pnlOpcoesCampos" runat="server" Visible="false">
  Ocultar: <asp:CheckBoxList ID="chkOpcoesCampos" runat="server" DataValueField="Campo" DataTextField="Descricao" AutoPostBack="true" OnSelectedIndexChanged="chkOpcoesCampos_SelectedIndexChanged" />
</asp:Panel>
<asp:GridView ID="grdDados" runat="server" AllowPaging="true" OnPageIndexChanging="grdDados_PageIndexChanging" OnRowDataBound="grdDados_RowDataBound" />
<asp:Panel ID="pnlFaltas" runat="server" Visible="false">
  <asp:Label ID="lblNumeroEmpregado" runat="server" /> <asp:Label ID="lblCentroCusto" runat="server" />
  <asp:Label ID="lblFiltroMes" runat="server" Visible="false" />
  <asp:GridView ID="grdFaltas" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:BoundField DataField="NumeroEmpregado" HeaderText="Número" />
      <asp:BoundField DataField="Nome" HeaderText="Nome" />
      <asp:BoundField DataField="Data" HeaderText="Data" DataFormatString="{0:dd-MM-yyyy}" />
      <asp:BoundField DataField="Descricao" HeaderText="Falta" />
      <asp:BoundField DataField="Horas" HeaderText="Horas" DataFormatString="{0:HH:mm}" />
    </Columns>
  </asp:GridView>
</asp:Panel>
</form>
</body>
</html>
