<%@ Page Language="C#" AutoEventWireup="true" Inherits="pontopessoal" %>
<html>
<head runat="server"><title>Ponto pessoal</title></head>
<body>
<form id="form1" runat="server">
<h3>Ponto pessoal</h3>
Filtro: <asp:DropDownList ID="txtFiltro" runat="server" DataValueField="Filtro" DataTextField="Descricao" />
Empregado: <asp:DropDownList ID="cboNumeroEmpregadoDia" runat="server" DataValueField="NumeroEmpregado" DataTextField="Nome" AutoPostBack="true" OnSelectedIndexChanged="cboNumeroEmpregadoDia_SelectedIndexChanged" />
Dias: <asp:DropDownList ID="cboDiasPonto" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ChkVisualizarTotais_CheckedChanged">
  <asp:ListItem Value="0" Text="Dias com ponto" /><asp:ListItem Value="1" Text="Ponto e faltas" /><asp:ListItem Value="2" Text="Todos os dias do mês" /></asp:DropDownList>
<asp:CheckBox ID="ChkVisualizarTotais" runat="server" Text="Totais" AutoPostBack="true" OnCheckedChanged="ChkVisualizarTotais_CheckedChanged" /><br />
<asp:Label ID="lblMsg" runat="server" /><br />
Dia: <asp:Label ID="lblDataProcDiaOriginal" runat="server" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal1" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia1" runat="server" AlternateText="-1 dia" />
    <asp:TextBox ID="txtDataProcDia1" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia1" runat="server" AlternateText="+1 dia" />
    <asp:TextBox ID="txtDataDia1" runat="server" /><asp:TextBox ID="txtHoraDia1" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia1" runat="server" AlternateText="Alterar" />
    <asp:ImageButton ID="btnGravarDia1" runat="server" AlternateText="Gravar" />
    <asp:ImageButton ID="btnEliminarDia1" runat="server" AlternateText="Eliminar" />
    <asp:ImageButton ID="btnAnularAlteracaoDia1" runat="server" AlternateText="Anular" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal2" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia2" runat="server" AlternateText="-1 dia" />
    <asp:TextBox ID="txtDataProcDia2" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia2" runat="server" AlternateText="+1 dia" />
    <asp:TextBox ID="txtDataDia2" runat="server" /><asp:TextBox ID="txtHoraDia2" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia2" runat="server" AlternateText="Alterar" />
    <asp:ImageButton ID="btnGravarDia2" runat="server" AlternateText="Gravar" />
    <asp:ImageButton ID="btnEliminarDia2" runat="server" AlternateText="Eliminar" />
    <asp:ImageButton ID="btnAnularAlteracaoDia2" runat="server" AlternateText="Anular" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal3" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia3" runat="server" AlternateText="-1 dia" />
    <asp:TextBox ID="txtDataProcDia3" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia3" runat="server" AlternateText="+1 dia" />
    <asp:TextBox ID="txtDataDia3" runat="server" /><asp:TextBox ID="txtHoraDia3" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia3" runat="server" AlternateText="Alterar" />
    <asp:ImageButton ID="btnGravarDia3" runat="server" AlternateText="Gravar" />
    <asp:ImageButton ID="btnEliminarDia3" runat="server" AlternateText="Eliminar" />
    <asp:ImageButton ID="btnAnularAlteracaoDia3" runat="server" AlternateText="Anular" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal4" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia4" runat="server" AlternateText="-1 dia" />
    <asp:TextBox ID="txtDataProcDia4" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia4" runat="server" AlternateText="+1 dia" />
    <asp:TextBox ID="txtDataDia4" runat="server" /><asp:TextBox ID="txtHoraDia4" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia4" runat="server" AlternateText="Alterar" />
    <asp:ImageButton ID="btnGravarDia4" runat="server" AlternateText="Gravar" />
    <asp:ImageButton ID="btnEliminarDia4" runat="server" AlternateText="Eliminar" />
    <asp:ImageButton ID="btnAnularAlteracaoDia4" runat="server" AlternateText="Anular" /><br />
<asp:Panel ID="pnlEditDiaSub1" runat="server">
  <asp:Label ID="lblDataHoraDiaOriginal5" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia5" runat="server" AlternateText="-1 dia" />
    <asp:TextBox ID="txtDataProcDia5" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia5" runat="server" AlternateText="+1 dia" />
    <asp:TextBox ID="txtDataDia5" runat="server" /><asp:TextBox ID="txtHoraDia5" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia5" runat="server" AlternateText="Alterar" />
    <asp:ImageButton ID="btnGravarDia5" runat="server" AlternateText="Gravar" />
    <asp:ImageButton ID="btnEliminarDia5" runat="server" AlternateText="Eliminar" />
    <asp:ImageButton ID="btnAnularAlteracaoDia5" runat="server" AlternateText="Anular" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal6" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia6" runat="server" AlternateText="-1 dia" />
    <asp:TextBox ID="txtDataProcDia6" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia6" runat="server" AlternateText="+1 dia" />
    <asp:TextBox ID="txtDataDia6" runat="server" /><asp:TextBox ID="txtHoraDia6" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia6" runat="server" AlternateText="Alterar" />
    <asp:ImageButton ID="btnGravarDia6" runat="server" AlternateText="Gravar" />
    <asp:ImageButton ID="btnEliminarDia6" runat="server" AlternateText="Eliminar" />
    <asp:ImageButton ID="btnAnularAlteracaoDia6" runat="server" AlternateText="Anular" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal7" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia7" runat="server" AlternateText="-1 dia" />
    <asp:TextBox ID="txtDataProcDia7" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia7" runat="server" AlternateText="+1 dia" />
    <asp:TextBox ID="txtDataDia7" runat="server" /><asp:TextBox ID="txtHoraDia7" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia7" runat="server" AlternateText="Alterar" />
    <asp:ImageButton ID="btnGravarDia7" runat="server" AlternateText="Gravar" />
    <asp:ImageButton ID="btnEliminarDia7" runat="server" AlternateText="Eliminar" />
    <asp:ImageButton ID="btnAnularAlteracaoDia7" runat="server" AlternateText="Anular" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal8" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia8" runat="server" AlternateText="-1 dia" />
    <asp:TextBox ID="txtDataProcDia8" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia8" runat="server" AlternateText="+1 dia" />
    <asp:TextBox ID="txtDataDia8" runat="server" /><asp:TextBox ID="txtHoraDia8" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia8" runat="server" AlternateText="Alterar" />
    <asp:ImageButton ID="btnGravarDia8" runat="server" AlternateText="Gravar" />
    <asp:ImageButton ID="btnEliminarDia8" runat="server" AlternateText="Eliminar" />
    <asp:ImageButton ID="btnAnularAlteracaoDia8" runat="server" AlternateText="Anular" /><br />
</asp:Panel>
<asp:Panel ID="pnlEditDiaSub2" runat="server">
  <asp:Label ID="lblDataHoraDiaOriginal9" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia9" runat="server" AlternateText="-1 dia" />
    <asp:TextBox ID="txtDataProcDia9" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia9" runat="server" AlternateText="+1 dia" />
    <asp:TextBox ID="txtDataDia9" runat="server" /><asp:TextBox ID="txtHoraDia9" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia9" runat="server" AlternateText="Alterar" OnClick="btnAlterarRegistoDia_Click" />
    <asp:ImageButton ID="btnGravarDia9" runat="server" AlternateText="Gravar" OnClick="btnGravarDia_Click" />
    <asp:ImageButton ID="btnEliminarDia9" runat="server" AlternateText="Eliminar" OnClick="btnEliminarDia_Click" />
    <asp:ImageButton ID="btnAnularAlteracaoDia9" runat="server" AlternateText="Anular" OnClick="btnAnularAlteracaoDia_Click" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal10" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia10" runat="server" AlternateText="-1 dia" OnClick="btnDiaMenosDia_Click" />
    <asp:TextBox ID="txtDataProcDia10" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia10" runat="server" AlternateText="+1 dia" OnClick="btnDiaMaisDia10_Click" />
    <asp:TextBox ID="txtDataDia10" runat="server" /><asp:TextBox ID="txtHoraDia10" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia10" runat="server" AlternateText="Alterar" OnClick="btnAlterarRegistoDia_Click" />
    <asp:ImageButton ID="btnGravarDia10" runat="server" AlternateText="Gravar" OnClick="btnGravarDia_Click" />
    <asp:ImageButton ID="btnEliminarDia10" runat="server" AlternateText="Eliminar" OnClick="btnEliminarDia_Click" />
    <asp:ImageButton ID="btnAnularAlteracaoDia10" runat="server" AlternateText="Anular" OnClick="btnAnularAlteracaoDia_Click" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal11" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia11" runat="server" AlternateText="-1 dia" OnClick="btnDiaMenosDia11_Click" />
    <asp:TextBox ID="txtDataProcDia11" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia11" runat="server" AlternateText="+1 dia" OnClick="btnDiaMaisDia11_Click" />
    <asp:TextBox ID="txtDataDia11" runat="server" /><asp:TextBox ID="txtHoraDia11" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia11" runat="server" AlternateText="Alterar" OnClick="btnAlterarRegistoDia_Click" />
    <asp:ImageButton ID="btnGravarDia11" runat="server" AlternateText="Gravar" OnClick="btnGravarDia_Click" />
    <asp:ImageButton ID="btnEliminarDia11" runat="server" AlternateText="Eliminar" OnClick="btnEliminarDia_Click" />
    <asp:ImageButton ID="btnAnularAlteracaoDia11" runat="server" AlternateText="Anular" OnClick="btnAnularAlteracaoDia_Click" /><br />
  <asp:Label ID="lblDataHoraDiaOriginal12" runat="server" Visible="false" />
    <asp:ImageButton ID="btnDiaMenosDia12" runat="server" AlternateText="-1 dia" OnClick="btnDiaMenosDia12_Click" />
    <asp:TextBox ID="txtDataProcDia12" runat="server" Enabled="false" />
    <asp:ImageButton ID="btnDiaMaisDia12" runat="server" AlternateText="+1 dia" OnClick="btnDiaMaisDia12_Click" />
    <asp:TextBox ID="txtDataDia12" runat="server" /><asp:TextBox ID="txtHoraDia12" runat="server" />
    <asp:ImageButton ID="btnAlterarRegistoDia12" runat="server" AlternateText="Alterar" OnClick="btnAlterarRegistoDia_Click" />
    <asp:ImageButton ID="btnGravarDia12" runat="server" AlternateText="Gravar" OnClick="btnGravarDia_Click" />
    <asp:ImageButton ID="btnEliminarDia12" runat="server" AlternateText="Eliminar" OnClick="btnEliminarDia_Click" />
    <asp:ImageButton ID="btnAnularAlteracaoDia12" runat="server" AlternateText="Anular" OnClick="btnAnularAlteracaoDia_Click" /><br />
</asp:Panel>
<asp:Panel ID="pnlEditNotasPonto" runat="server" Visible="false">
  Notas: <asp:TextBox ID="txtEditNotasPonto" runat="server" />
  <asp:ImageButton ID="btnEditNotasGravarJustificacaoExtras" runat="server" AlternateText="Gravar notas" /><br />
  <asp:Label ID="RotuloFileUploadEditNotasPonto" runat="server" Text="Documento:" /> <asp:FileUpload ID="FileUploadEditNotasPonto" runat="server" />
  <asp:ImageButton ID="btnEditNotasBaixarPdf" runat="server" AlternateText="Ver documento" />
  <asp:ImageButton ID="btnEditNotasEliminarPdf" runat="server" AlternateText="Eliminar documento" />
  <asp:LinkButton ID="lnkEditGravarNotasPonto" runat="server" Text="Gravar" />
</asp:Panel>
<asp:GridView ID="grdDados" runat="server" AutoGenerateColumns="false">
  <Columns>
    <asp:HyperLinkField HeaderText="Dia" DataTextField="Data" DataTextFormatString="{0:dd-MM-yyyy}" DataNavigateUrlFields="NumeroEmpregado,Data"
      DataNavigateUrlFormatString="pontopessoal.aspx?acc=e&amp;EmpregadoEdicao={0}&amp;DataEdicao={1:dd-MM-yyyy}" />
    <asp:BoundField DataField="1" HeaderText="1" />
    <asp:BoundField DataField="2" HeaderText="2" />
    <asp:BoundField DataField="3" HeaderText="3" />
    <asp:BoundField DataField="4" HeaderText="4" />
    <asp:BoundField DataField="5" HeaderText="5" />
    <asp:BoundField DataField="6" HeaderText="6" />
    <asp:BoundField DataField="7" HeaderText="7" />
    <asp:BoundField DataField="8" HeaderText="8" />
    <asp:BoundField DataField="Horas" HeaderText="Horas" DataFormatString="{0:HH:mm}" />
    <asp:BoundField DataField="Falta" HeaderText="Falta" />
  </Columns>
</asp:GridView>
</form>
</body>
</html>
