Option Strict On
Option Explicit On


Partial Public Class relatorios_rptHorariosPessoal

    '''<summary>
    '''Controle ImgCabecalho.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificá-lo, mova a declaração do campo do arquivo de design para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents ImgCabecalho As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controle lblNomeEmpresa.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificá-lo, mova a declaração do campo do arquivo de design para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblCronos.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificá-lo, mova a declaração do campo do arquivo de design para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblCronos As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblTitulo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificá-lo, mova a declaração do campo do arquivo de design para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblTitulo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle Panel2.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificá-lo, mova a declaração do campo do arquivo de design para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle grdDados.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificá-lo, mova a declaração do campo do arquivo de design para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDados As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controle form1.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificá-lo, mova a declaração do campo do arquivo de design para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
