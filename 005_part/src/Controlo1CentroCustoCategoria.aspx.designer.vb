Option Strict On
Option Explicit On


Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

    '''<summary>
    '''Controlo RotuloTurnosSemana.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloTurnosSemana As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtTurnosSemanaTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtTurnosSemanaTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloCorTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloCorTabelaAuxiliar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtCorTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtCorTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo btnCorTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents btnCorTabelaAuxiliar As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo RotuloAnoTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloAnoTabelaAuxiliar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtAnoTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtAnoTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloMesTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloMesTabelaAuxiliar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtMesTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtMesTabelaAuxiliar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloDataInicioTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloDataInicioTabelaAuxiliar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtDataInicio.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtDataInicio As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloDataFimTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloDataFimTabelaAuxiliar As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtDataFim.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtDataFim As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo lnkTabelaAuxiliarGravar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents lnkTabelaAuxiliarGravar As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo lnkTabelaAuxiliarCancelar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents lnkTabelaAuxiliarCancelar As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo grdDadosCores.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDadosCores As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo grdDadosTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDadosTabelaAuxiliar As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo pnlTabelaAuxiliar.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlTabelaAuxiliar As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo TituloHorarios.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents TituloHorarios As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblFiltroHorario.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblFiltroHorario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo lblMsg2.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblMsg2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo RotuloHorario.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloHorario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosHorario.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosHorario As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloDescricao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosHorarioDesc.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosHorarioDesc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloActualizarHorario.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloActualizarHorario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosActualizarHorario.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosActualizarHorario As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloInicioDia.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloInicioDia As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosInicioDia.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosInicioDia As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloFimDia.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloFimDia As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosFimDia.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosFimDia As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloToleranciaDia.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloToleranciaDia As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosToleranciaDia.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosToleranciaDia As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloHorasSemana.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloHorasSemana As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosHorasSemana.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosHorasSemana As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloHorasTurno.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloHorasTurno As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosHorasTurno.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosHorasTurno As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloAbreviatura.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloAbreviatura As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosAbreviatura.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosAbreviatura As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo RotuloCorTexto.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents RotuloCorTexto As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controlo txtHorariosCorTexto.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents txtHorariosCorTexto As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controlo btnCor.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents btnCor As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo lnkGravarHorarios.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents lnkGravarHorarios As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo lnkCancelarHorarios.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents lnkCancelarHorarios As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Controlo grdDadosHorarios.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDadosHorarios As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo pnlHorarios.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlHorarios As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo grdDadosHorariosPeriodos.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDadosHorariosPeriodos As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo pnlHorariosPeriodos.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlHorariosPeriodos As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo grdDadosCentrosCusto.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDadosCentrosCusto As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo grdDadosCategorias.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDadosCategorias As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo pnlCategorias.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlCategorias As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo grdDadosPessoal.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDadosPessoal As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo btnOpcoesCamposPessoal.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents btnOpcoesCamposPessoal As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Controlo Panel1.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo pnlPessoal.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlPessoal As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controlo grdDadosCentroCusto.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents grdDadosCentroCusto As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controlo lblMsgFaltasExtras.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mude a declara??o do campo do arquivo de designer para um arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblMsgFaltasExtras As Global.System.Web.UI.WebControls.Label
End Class
