<%@ Page Language="C#" AutoEventWireup="false" Inherits="relatorios_rptControloExtrasAnual" %>
<html>
<head runat="server"><title>Relatório</title></head>
<body>
<form id="form1" runat="server">
<asp:Image ID="ImgCabecalho" runat="server" ImageUrl="~/Imagens/Logo.jpg" />
<asp:Label ID="lblNomeEmpresa" runat="server" /> <asp:Label ID="lblCronos" runat="server" />
<h3><asp:Label ID="lblTitulo" runat="server" /></h3>
<asp:Panel ID="Panel2" runat="server"><asp:GridView ID="grdDados" runat="server" /></asp:Panel>
</form>
</body>
</html>
