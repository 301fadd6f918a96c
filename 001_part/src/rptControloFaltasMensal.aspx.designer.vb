Option Strict On
Option Explicit On


Partial Public Class relatorios_rptControloFaltasMensal

    '''<summary>
    '''Controlo ImgCabecalho.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo de declaração a Friend WithEvents.
    '''</remarks>
    Protected WithEvents ImgCabecalho As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Controlo lblNomeEmpresa.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo de declaração a Friend WithEvents.
    '''</remarks>
    Protected WithEvents lblNomeEmpresa As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblCronos.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo de declaração a Friend WithEvents.
    '''</remarks>
    Protected WithEvents lblCronos As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblTitulo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo de declaração a Friend WithEvents.
    '''</remarks>
    Protected WithEvents lblTitulo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo Panel2.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo de declaração a Friend WithEvents.
    '''</remarks>
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo grdDados.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo de declaração a Friend WithEvents.
    '''</remarks>
    Protected WithEvents grdDados As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo form1.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo de declaração a Friend WithEvents.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
