Partial Public Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''grdDados43 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados43 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado43 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado43 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo44 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo44 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho44 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho44 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa44 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa44 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos44 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos44 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo44 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo44 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados44 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados44 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado44 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado44 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo45 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo45 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho45 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho45 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa45 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa45 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos45 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos45 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo45 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo45 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados45 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados45 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado45 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado45 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo46 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo46 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho46 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho46 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa46 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa46 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos46 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos46 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo46 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo46 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados46 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados46 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado46 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado46 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo47 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo47 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho47 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho47 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa47 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa47 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos47 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos47 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo47 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo47 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados47 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados47 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado47 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado47 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo48 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo48 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho48 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho48 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa48 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa48 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos48 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos48 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo48 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo48 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados48 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados48 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado48 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado48 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo49 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo49 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho49 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho49 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa49 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa49 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos49 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos49 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo49 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo49 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdDados49 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdDados49 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pnlNumeroEmpregado49 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlNumeroEmpregado49 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbl_Titulo50 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Titulo50 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgCabecalho50 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgCabecalho50 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lblNomeEmpresa50 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa50 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCronos50 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCronos50 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitulo50 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTitulo50 As Global.System.Web.UI.WebControls.Label

End Class
