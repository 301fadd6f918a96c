Partial Public Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page

    '''<summary>
    '''grdDados69 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados69 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado69 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado69 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo70 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo70 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho70 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho70 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa70 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa70 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos70 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos70 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo70 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo70 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados70 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados70 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado70 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado70 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo71 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo71 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho71 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho71 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa71 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa71 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos71 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos71 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo71 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo71 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados71 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados71 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado71 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado71 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo72 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo72 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho72 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho72 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa72 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa72 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos72 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos72 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo72 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo72 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados72 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados72 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado72 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado72 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo73 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo73 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho73 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho73 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa73 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa73 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos73 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos73 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo73 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo73 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados73 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados73 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado73 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado73 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo74 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo74 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho74 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho74 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa74 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa74 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos74 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos74 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo74 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo74 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados74 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados74 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado74 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado74 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo75 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo75 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho75 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho75 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa75 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa75 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos75 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos75 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo75 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo75 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados75 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados75 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado75 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado75 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo76 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo76 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho76 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho76 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa76 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa76 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos76 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos76 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo76 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo76 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados76 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados76 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado76 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado76 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo77 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo77 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho77 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho77 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa77 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa77 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos77 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos77 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo77 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo77 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados77 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados77 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado77 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado77 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo78 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo78 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho78 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho78 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa78 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa78 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos78 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos78 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo78 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo78 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados78 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados78 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado78 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado78 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo79 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo79 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho79 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho79 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa79 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa79 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos79 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos79 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo79 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo79 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados79 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados79 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado79 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado79 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo80 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo80 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho80 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho80 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa80 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa80 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos80 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos80 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo80 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo80 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados80 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados80 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado80 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado80 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo81 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo81 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho81 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho81 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa81 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa81 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos81 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos81 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo81 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo81 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados81 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados81 As Global.System.Web.UI.WebControls.GridView
End Class
