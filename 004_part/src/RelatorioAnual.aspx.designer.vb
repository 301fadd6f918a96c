Option Strict On
Option Explicit On


Partial Public Class RelatorioAnual
    Inherits System.Web.UI.Page

    '''<summary>
    '''Controlo btnOcultarPesquisarCampo2.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnOcultarPesquisarCampo2 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo txtFiltroData2.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtFiltroData2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo LabelValor3.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents LabelValor3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor3.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtFiltroValor3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo cboCampo3.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents cboCampo3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo btnPesquisarCampo3.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnPesquisarCampo3 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnOcultarPesquisarCampo3.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnOcultarPesquisarCampo3 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo txtFiltroData3.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtFiltroData3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo Pesquisar3.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents Pesquisar3 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo LabelValor4.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents LabelValor4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor4.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtFiltroValor4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo cboCampo4.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents cboCampo4 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo btnPesquisarCampo4.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnPesquisarCampo4 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnOcultarPesquisarCampo4.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnOcultarPesquisarCampo4 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo txtFiltroData4.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtFiltroData4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo Pesquisar4.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents Pesquisar4 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo LabelValor5.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents LabelValor5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor5.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtFiltroValor5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo cboCampo5.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents cboCampo5 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo btnPesquisarCampo5.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnPesquisarCampo5 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnOcultarPesquisarCampo5.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnOcultarPesquisarCampo5 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo txtFiltroData5.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtFiltroData5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo Pesquisar5.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents Pesquisar5 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo LabelValor6.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents LabelValor6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtFiltroValor6.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtFiltroValor6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo cboCampo6.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents cboCampo6 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo btnPesquisarCampo6.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnPesquisarCampo6 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnOcultarPesquisarCampo6.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnOcultarPesquisarCampo6 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo txtFiltroData6.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtFiltroData6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo Pesquisar6.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents Pesquisar6 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo lnkInserir.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lnkInserir As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnMovimentos.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnMovimentos As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnTabelasAuxiliares.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnTabelasAuxiliares As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnImprimir.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnImprimir As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo lblMsg.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblFiltroContador.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblFiltroContador As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblAccao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblAccao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblDataInicioAno.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblDataInicioAno As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblDataFimAno.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblDataFimAno As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblAno.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblAno As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblTipo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblTipo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblTipoMovimento.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents lblTipoMovimento As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo TituloEditarDados.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents TituloEditarDados As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo RotuloData.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents RotuloData As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtData.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtData As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloCodigoMaterialDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents RotuloCodigoMaterialDescricao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboCodigoMaterialDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents cboCodigoMaterialDescricao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo btnCodigoMaterialDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnCodigoMaterialDescricao As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo txtCodigoMaterialDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtCodigoMaterialDescricao As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo btnNovoCodigoMaterialDescricaoGravar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents btnNovoCodigoMaterialDescricaoGravar As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo RotuloCondomino.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents RotuloCondomino As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboNumeroEmpregado.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents cboNumeroEmpregado As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo RotuloDespesa.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents RotuloDespesa As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtDespesa.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtDespesa As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloReceita.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents RotuloReceita As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtReceita.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents txtReceita As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloPagamentosAnual.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração do campo movendo-o do ficheiro de designer para o ficheiro code-behind.
    '''</remarks>
    Protected WithEvents RotuloPagamentosAnual As Global.System.Web.UI.WebControls.Label
End Class
