Partial Public Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page

    Protected WithEvents lblTitulo57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados57 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado57 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho58 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados58 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado58 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho59 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados59 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado59 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho60 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo60 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados60 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado60 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho61 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados61 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado61 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho62 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados62 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado62 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho63 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados63 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado63 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho64 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados64 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado64 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho65 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados65 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado65 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho66 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados66 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado66 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho67 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados67 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado67 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho68 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados68 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado68 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lbl_Titulo69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho69 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo69 As Global.System.Web.UI.WebControls.Label

End Class
