Partial Public Class Movimentos
    Inherits System.Web.UI.Page

    '''<summary>
    '''Controlo btnRelatorioAnual.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnRelatorioAnual As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnTabelasAuxiliares.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnTabelasAuxiliares As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnOpenOffice.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnOpenOffice As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnExcel.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnExcel As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnWord.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnWord As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo btnImprimir.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnImprimir As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo lblMsg.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lnkConfirmarEliminacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lnkConfirmarEliminacao As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo lnkCancelarEliminacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lnkCancelarEliminacao As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo lblFiltroContador.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lblFiltroContador As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblAccao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lblAccao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblDataInicioAno.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lblDataInicioAno As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblDataFimAno.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lblDataFimAno As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblSqlFiltro.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lblSqlFiltro As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblMovimento.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lblMovimento As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblEntradasLinhasContador.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lblEntradasLinhasContador As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblCodigoMaterial.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lblCodigoMaterial As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo TituloEditarDados.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents TituloEditarDados As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo RotuloData.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloData As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtData.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents txtData As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloCodigoMaterialDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloCodigoMaterialDescricao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboCodigoMaterialDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents cboCodigoMaterialDescricao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo btnCodigoMaterialDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnCodigoMaterialDescricao As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo txtCodigoMaterialDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents txtCodigoMaterialDescricao As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo btnNovoCodigoMaterialDescricaoGravar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnNovoCodigoMaterialDescricaoGravar As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo RotuloCondomino.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloCondomino As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboNumeroEmpregado.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents cboNumeroEmpregado As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo RotuloDespesa.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloDespesa As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtDespesa.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents txtDespesa As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloReceita.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloReceita As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtReceita.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents txtReceita As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloInserir.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloInserir As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo btnMovimentosNovoRegisto.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnMovimentosNovoRegisto As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo RotuloAlterar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloAlterar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo btnMovimentosAlterarRegisto.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnMovimentosAlterarRegisto As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo lnkMovimentosCancelar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lnkMovimentosCancelar As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo pnlEdit.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents pnlEdit As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo RotuloCampo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloCampo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboCampoAlterarDePara.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents cboCampoAlterarDePara As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo RotuloAlterarDe.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloAlterarDe As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtAlterarDe.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents txtAlterarDe As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo cboAlterarDe.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents cboAlterarDe As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo RotuloAlterarPara.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloAlterarPara As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo TxtAlterarPara.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents TxtAlterarPara As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo cboAlterarPara.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents cboAlterarPara As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo lnkConfirmarAlterarDePara.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lnkConfirmarAlterarDePara As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo lnkSairAlterarDePara.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lnkSairAlterarDePara As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo pnlEditAlterarDePara.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents pnlEditAlterarDePara As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo RotuloFileUpload.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloFileUpload As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo FileUploadPdf.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents FileUploadPdf As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''Controlo lnkAnexarPdfGravar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lnkAnexarPdfGravar As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo lnkAnexarPdfSair.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lnkAnexarPdfSair As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo pnlAnexarPdf.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents pnlAnexarPdf As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo RotuloFileUploadFicheiroDados.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloFileUploadFicheiroDados As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboFicheiroImportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents cboFicheiroImportacao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo btnConfigurarImportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents btnConfigurarImportacao As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo FileUploadFicheiroDados.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents FileUploadFicheiroDados As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''Controlo lnkConfirmarImportacaoFicheiro.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lnkConfirmarImportacaoFicheiro As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo lnkCancelarImportacaoFicheiro.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents lnkCancelarImportacaoFicheiro As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo RotuloOrdemFicheiro.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloOrdemFicheiro As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtOrdemFicheiro.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents txtOrdemFicheiro As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloTabelaImportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloTabelaImportacao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo cboCodigoTabelaImportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents cboCodigoTabelaImportacao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controlo RotuloFicheiroImportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a declaração de campo para o tipo apropriado.
    '''</remarks>
    Protected WithEvents RotuloFicheiroImportacao As Global.System.Web.UI.WebControls.Label

End Class
