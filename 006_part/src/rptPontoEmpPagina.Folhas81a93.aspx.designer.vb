Option Strict On
Option Explicit On


Partial Public Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page

    '''<summary>
    '''Controle pnlNumeroEmpregado81.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado81 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo82.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo82 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho82.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho82 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa82.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa82 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos82.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos82 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo82.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo82 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados82.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados82 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado82.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado82 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo83.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo83 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho83.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho83 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa83.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa83 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos83.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos83 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo83.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo83 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados83.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados83 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado83.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado83 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo84.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo84 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho84.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho84 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa84.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa84 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos84.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos84 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo84.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo84 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados84.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados84 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado84.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado84 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo85.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo85 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho85.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho85 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa85.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa85 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos85.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos85 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo85.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo85 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados85.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados85 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado85.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado85 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo86.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo86 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho86.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho86 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa86.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa86 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos86.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos86 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo86.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo86 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados86.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados86 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado86.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado86 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo87.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo87 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho87.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho87 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa87.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa87 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos87.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos87 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo87.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo87 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados87.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados87 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado87.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado87 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo88.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo88 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho88.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho88 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa88.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa88 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos88.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos88 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo88.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo88 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados88.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados88 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado88.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado88 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo89.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo89 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho89.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho89 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa89.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa89 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos89.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos89 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo89.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo89 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados89.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados89 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado89.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado89 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo90.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo90 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho90.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho90 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa90.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa90 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos90.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos90 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo90.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo90 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados90.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados90 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado90.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado90 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo91.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo91 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho91.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho91 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa91.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa91 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos91.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos91 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo91.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo91 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados91.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados91 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado91.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado91 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo92.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo92 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho92.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho92 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa92.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa92 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos92.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos92 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo92.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo92 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados92.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados92 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado92.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado92 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lbl_Titulo93.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lbl_Titulo93 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle ImgCabecalho93.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents ImgCabecalho93 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa93.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa93 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos93.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblCronos93 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo93.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents lblTitulo93 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle grdDados93.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents grdDados93 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle pnlNumeroEmpregado93.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo move o controle do Designer do arquivo de código-fonte.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado93 As Global.System.Web.UI.WebControls.Panel

End Class
