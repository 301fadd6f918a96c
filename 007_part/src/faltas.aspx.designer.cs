using System.Web.UI.WebControls;

public partial class faltas
{
    protected GridView grdDadosTabelaAtrasos;
    protected Label lblMsg, lblAccao;
    protected DropDownList cboCodigoAtrasos;
    protected TextBox txtCodigoAtrasos, txtAtrasoDe, txtAtrasoAte, txtCreditoMensal, txtLimiteHorasFalta, txtPercentagemPenalizacao;
    protected TextBox txtArredondarPara, txtArredondarDepoisDe, txtLimiteSuperiorTempoFalta;
}
