Partial Public Class Movimentos
    Inherits System.Web.UI.Page

    '''<summary>
    '''Controlo txtFicheiroImportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtFicheiroImportacao As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloSeparadorColunas.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloSeparadorColunas As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtSeparadorColunas.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtSeparadorColunas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloImportacaoCondicao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloImportacaoCondicao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtImportacaoCondicao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtImportacaoCondicao As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo btnFicheiroImportacaoNovoRegisto.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents btnFicheiroImportacaoNovoRegisto As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo lnkTabelaImportacaoGravar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents lnkTabelaImportacaoGravar As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo lnkTabelaImportacaoCancelar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents lnkTabelaImportacaoCancelar As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo pnlConfigurarTabelaImportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents pnlConfigurarTabelaImportacao As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo RotuloOrdenacaoCampo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloOrdenacaoCampo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtOrdenacaoCampo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtOrdenacaoCampo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloCampoImportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloCampoImportacao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboCodigoCampoImportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents cboCodigoCampoImportacao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo RotuloColuna.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloColuna As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtColunaNumero.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtColunaNumero As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloValorFixo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloValorFixo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtValorFixo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtValorFixo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo lnkTabelaImportacaoSubGravar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents lnkTabelaImportacaoSubGravar As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo lnkTabelaImportacaoSubCancelar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents lnkTabelaImportacaoSubCancelar As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo pnlConfigurarTabelaImportacaoSub.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents pnlConfigurarTabelaImportacaoSub As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo grdDadosImportacaoTabelas.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents grdDadosImportacaoTabelas As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo grdDadosImportacaoMeiosMateriaisConfiguracao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents grdDadosImportacaoMeiosMateriaisConfiguracao As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo pnlImportacaoDados.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents pnlImportacaoDados As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo RotuloTabela.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloTabela As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboTabela.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents cboTabela As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo RotuloCodigoTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloCodigoTabelaAuxiliar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtCodigoTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtCodigoTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloNumero.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloNumero As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtNumero.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtNumero As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloDescricaoTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloDescricaoTabelaAuxiliar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtDescricaoTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtDescricaoTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloSimbolo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloSimbolo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtSimboloTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtSimboloTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo lnkTabelaAuxiliarGravar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents lnkTabelaAuxiliarGravar As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo btnTabelaAuxiliarNovoFiltro.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents btnTabelaAuxiliarNovoFiltro As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnTabelaAuxiliarAlterarFiltro.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents btnTabelaAuxiliarAlterarFiltro As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo lnkTabelaAuxiliarSair.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents lnkTabelaAuxiliarSair As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo RotuloOrdenacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloOrdenacao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboCampo1Ordenacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents cboCampo1Ordenacao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo cboCampo1OrdenacaoTipo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents cboCampo1OrdenacaoTipo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo grdDadosTabelasAuxiliares.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents grdDadosTabelasAuxiliares As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo RotuloEstrutura.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloEstrutura As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboEstrutura.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents cboEstrutura As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo Label1.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtCodigoMaterial.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtCodigoMaterial As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloDescricaoMaterial.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloDescricaoMaterial As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtDescricaoMaterial.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents txtDescricaoMaterial As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloCodigoTipo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents RotuloCodigoTipo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboCodigoTipo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents cboCodigoTipo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo btnNovoMaterial.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents btnNovoMaterial As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnAlterarMaterial.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents btnAlterarMaterial As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo lnkTabelaAuxiliarMateriaisSair.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents lnkTabelaAuxiliarMateriaisSair As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo grdDadosMeiosMateriais.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do ficheiro de designer ao ficheiro de código subjacente.
    '''</remarks>
    Protected WithEvents grdDadosMeiosMateriais As Global.System.Web.UI.WebControls.GridView
End Class
