<%@ Page Language="C#" AutoEventWireup="true" Inherits="ControloExtrasAnual" %>
<html>
<head runat="server"><title>Banco Horas</title></head>
<body>
<form id="form1" runat="server">
<h3>Banco Horas</h3>
Filtro: <asp:DropDownList ID="txtFiltro" runat="server" AutoPostBack="true" OnSelectedIndexChanged="txtFiltro_SelectedIndexChanged" /><br />
<asp:Label ID="LabelValor1" runat="server" /> <asp:TextBox ID="txtFiltroValor1" runat="server" /><br />
<asp:Label ID="LabelValor2" runat="server" /> <asp:TextBox ID="txtFiltroValor2" runat="server" /><br />
<asp:Label ID="LabelValor3" runat="server" /> <asp:TextBox ID="txtFiltroValor3" runat="server" /><br />
<asp:Label ID="LabelValor4" runat="server" /> <asp:TextBox ID="txtFiltroValor4" runat="server" /><br />
<asp:Label ID="LabelValor5" runat="server" /> <asp:TextBox ID="txtFiltroValor5" runat="server" /><br />
<asp:Label ID="LabelValor6" runat="server" /> <asp:TextBox ID="txtFiltroValor6" runat="server" /><br />
Banco de horas: <asp:DropDownList ID="cboJustificacaoExtra" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboJustificacaoExtra_SelectedIndexChanged" />
<asp:ImageButton ID="btnOpenOffice" runat="server" AlternateText="CSV" OnClick="btnOpenOffice_Click" />
<asp:ImageButton ID="btnExcel" runat="server" AlternateText="Excel" OnClick="btnExcel_Click" />
<asp:ImageButton ID="btnWord" runat="server" AlternateText="Word" OnClick="btnWord_Click" /><br />
<asp:Label ID="lblMsg" runat="server" />
<asp:Label ID="lblAccao" runat="server" Visible="false" /> <asp:Label ID="lblCentrosCusto" runat="server" Visible="false" />
<asp:Panel ID="pnlEdit" runat="server" Visible="false">
  Empregado: <asp:DropDownList ID="cboNumeroEmpregado" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboNumeroEmpregado_SelectedIndexChanged" />
  <asp:DropDownList ID="cboNome" runat="server" AutoPostBack="true" OnSelectedIndexChanged="cboNome_SelectedIndexChanged" />
  Ano: <asp:TextBox ID="txtAno" runat="server" />
  Saldo inicial: <asp:TextBox ID="txtSaldoInicial" runat="server" AutoPostBack="true" OnTextChanged="txtSaldoInicial_TextChanged" />
  <asp:LinkButton ID="lnkSair" runat="server" Text="Sair" OnClick="lnkSair_Click" />
</asp:Panel>
<asp:GridView ID="grdDados" runat="server" AllowPaging="true" OnPageIndexChanging="grdDados_PageIndexChanging" OnRowDataBound="grdDados_RowDataBound" OnSelectedIndexChanged="grdDados_SelectedIndexChanged">
  <Columns><asp:CommandField ShowSelectButton="true" SelectText="Seleccionar" /></Columns>
</asp:GridView>
</form>
</body>
</html>
