<%@ Page Language="C#" AutoEventWireup="true" Inherits="faltas" %>
<html>
<head runat="server"><title>Faltas: atrasos</title></head>
<body>
<form id="form1" runat="server">
<h3>Atrasos</h3>
<asp:Label ID="lblMsg" runat="server" /> <asp:Label ID="lblAccao" runat="server" Visible="false" /><br />
Código: <asp:TextBox ID="txtCodigoAtrasos" runat="server" />
<asp:DropDownList ID="cboCodigoAtrasos" runat="server" DataValueField="CodigoFalta" DataTextField="Descricao" /><br />
De: <asp:TextBox ID="txtAtrasoDe" runat="server" /> Até: <asp:TextBox ID="txtAtrasoAte" runat="server" />
Crédito mensal: <asp:TextBox ID="txtCreditoMensal" runat="server" />
Limite horas falta: <asp:TextBox ID="txtLimiteHorasFalta" runat="server" />
% penalização: <asp:TextBox ID="txtPercentagemPenalizacao" runat="server" /><br />
Arredondar para: <asp:TextBox ID="txtArredondarPara" runat="server" />
depois de: <asp:TextBox ID="txtArredondarDepoisDe" runat="server" />
Falta a dobrar a partir de: <asp:TextBox ID="txtLimiteSuperiorTempoFalta" runat="server" /><br />
<asp:GridView ID="grdDadosTabelaAtrasos" runat="server" AutoGenerateColumns="false" OnRowDataBound="grdDadosTabelaAtrasos_RowDataBound"
  OnSelectedIndexChanged="grdDadosTabelaAtrasos_SelectedIndexChanged" OnRowDeleting="grdDadosTabelaAtrasos_RowDeleting">
  <Columns>
    <asp:TemplateField HeaderText="Tipo"><ItemTemplate><asp:DropDownList ID="dropTipoAtraso" runat="server">
      <asp:ListItem Value="0" Text="Entrada" /><asp:ListItem Value="1" Text="Saída" /></asp:DropDownList></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Falta"><ItemTemplate><asp:DropDownList ID="dropAtrasosFaltas" runat="server"
      OnLoad="dropAtrasosFaltas_Load" OnSelectedIndexChanged="dropAtrasosFaltas_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="AtrasoDe" HeaderText="De" />
    <asp:BoundField DataField="AtrasoAte" HeaderText="Até" />
    <asp:TemplateField HeaderText="Extra"><ItemTemplate><asp:DropDownList ID="dropExtras" runat="server" AutoPostBack="true"
      OnLoad="dropExtras_Load" OnSelectedIndexChanged="dropExtras_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="TempoExtra" HeaderText="Tempo extra" />
    <asp:BoundField DataField="CreditoMensal" HeaderText="Crédito mensal" />
    <asp:CommandField ShowSelectButton="true" SelectText="Alterar" />
    <asp:TemplateField HeaderText="Após falta"><ItemTemplate><asp:DropDownList ID="dropAtrasosAposFalta" runat="server" AutoPostBack="true"
      OnLoad="dropAtrasosAposFalta_Load" OnSelectedIndexChanged="dropAtrasosAposFalta_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Justificação"><ItemTemplate><asp:DropDownList ID="dropJustificacaoExtra" runat="server"
      OnLoad="dropJustificacaoExtra_Load" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Activo"><ItemTemplate><asp:CheckBox ID="chkActivo" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:CommandField ShowDeleteButton="true" DeleteText="Eliminar" />
    <asp:BoundField DataField="LimiteHorasFalta" HeaderText="Limite horas falta" />
    <asp:BoundField DataField="PercentagemPenalizacao" HeaderText="% penalização" />
    <asp:BoundField DataField="ArredondarPara" HeaderText="Arredondar para" />
    <asp:BoundField DataField="ArredondarDepoisDe" HeaderText="Arredondar depois de" />
    <asp:BoundField DataField="LimiteSuperiorTempoFalta" HeaderText="Falta a dobrar a partir de" />
    <asp:BoundField DataField="TipoAtraso" />
    <asp:BoundField DataField="CodigoFalta" />
    <asp:BoundField DataField="CodigoExtra" />
    <asp:BoundField DataField="AposCodigoFalta" />
    <asp:BoundField DataField="JustificacaoExtra" />
    <asp:BoundField DataField="Activo" />
  </Columns>
</asp:GridView>
</form>
</body>
</html>
