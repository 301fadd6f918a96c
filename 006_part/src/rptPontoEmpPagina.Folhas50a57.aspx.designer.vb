Option Strict On
Option Explicit On


Partial Public Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page

    '''<summary>
    '''Controle grdDados50.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDados50 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado50.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado50 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo51.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lbl_Titulo51 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho51.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents ImgCabecalho51 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa51.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa51 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos51.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblCronos51 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo51.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblTitulo51 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados51.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDados51 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado51.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado51 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo52.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lbl_Titulo52 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho52.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents ImgCabecalho52 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa52.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa52 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos52.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblCronos52 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo52.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblTitulo52 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados52.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDados52 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado52.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado52 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo53.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lbl_Titulo53 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho53.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents ImgCabecalho53 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa53.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa53 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos53.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblCronos53 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo53.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblTitulo53 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados53.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDados53 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado53.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado53 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo54.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lbl_Titulo54 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho54.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents ImgCabecalho54 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa54.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa54 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos54.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblCronos54 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo54.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblTitulo54 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados54.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDados54 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado54.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado54 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo55.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lbl_Titulo55 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho55.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents ImgCabecalho55 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa55.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa55 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos55.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblCronos55 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo55.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblTitulo55 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados55.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDados55 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado55.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado55 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo56.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lbl_Titulo56 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho56.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents ImgCabecalho56 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa56.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa56 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos56.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblCronos56 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo56.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblTitulo56 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados56.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDados56 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado56.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado56 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo57.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lbl_Titulo57 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho57.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents ImgCabecalho57 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa57.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa57 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos57.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do arquivo de designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblCronos57 As Global.System.Web.UI.WebControls.Label

End Class
