Partial Public Class Controlo1CentroCustoCategoria

    '''<summary>
    '''Controlo lblMsg.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblDataInicio.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblDataInicio As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblDataFim.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo movendo-a do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblDataFim As Global.System.Web.UI.WebControls.Label

End Class
