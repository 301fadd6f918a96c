using System.Web.UI.WebControls;

public partial class ControloExtrasAnual
{
    protected GridView grdDados;
    protected DropDownList txtFiltro, cboNumeroEmpregado, cboNome, cboJustificacaoExtra;
    protected TextBox txtFiltroValor1, txtFiltroValor2, txtFiltroValor3, txtFiltroValor4, txtFiltroValor5, txtFiltroValor6, txtAno, txtSaldoInicial;
    protected Label LabelValor1, LabelValor2, LabelValor3, LabelValor4, LabelValor5, LabelValor6;
    protected Label lblMsg, lblAccao, lblCentrosCusto;
    protected Panel pnlEdit;
    protected LinkButton lnkSair;
    protected ImageButton btnOpenOffice, btnExcel, btnWord;
}
