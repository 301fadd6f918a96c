using System.Web.UI.WebControls;

public partial class TotalFaltasAnual
{
    protected ImageButton btnExcel, btnOpenOffice, btnWord, btnTotalMensal, btnOpcoesCampos, btnImprimir;
    protected Label lblMsg, lblNumeroEmpregado, lblCentroCusto, lblFiltroMes, lblSqlFiltro;
    protected Label LabelValor1, LabelValor2, LabelValor3, LabelValor4, LabelValor5, LabelValor6;
    protected TextBox txtLinhasPagina, txtFiltroValor1, txtFiltroValor2, txtFiltroValor3, txtFiltroValor4, txtFiltroValor5, txtFiltroValor6;
    protected TextBox txtFiltroData1, txtFiltroData2, txtFiltroData3, txtFiltroData4, txtFiltroData5, txtFiltroData6;
    protected DropDownList txtFiltro, cboTipoConsulta, cboPaginacaoPosicao, cboPaginacaoTipo, cboGrelha;
    protected GridView grdDados, grdFaltas;
    protected Panel pnlFaltas, pnlOpcoesCampos;
    protected CheckBoxList chkOpcoesCampos;
}
