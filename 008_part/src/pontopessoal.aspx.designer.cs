using System.Web.UI.WebControls;

public partial class pontopessoal
{
    // Backing fields of the control properties of pontopessoal.aspx.cs.
    TextBox _txtEditNotasPonto, _txtDataProcDia1, _txtDataDia1, _txtHoraDia1, _txtDataProcDia2, _txtDataDia2, _txtHoraDia2, _txtDataProcDia3;
    TextBox _txtDataDia3, _txtHoraDia3, _txtDataProcDia4, _txtDataDia4, _txtHoraDia4;
    ImageButton _btnEditNotasGravarJustificacaoExtras, _btnEditNotasBaixarPdf, _btnEditNotasEliminarPdf, _btnDiaMenosDia1, _btnDiaMaisDia1, _btnAlterarRegistoDia1, _btnGravarDia1, _btnEliminarDia1;
    ImageButton _btnAnularAlteracaoDia1, _btnDiaMenosDia2, _btnDiaMaisDia2, _btnAlterarRegistoDia2, _btnGravarDia2, _btnEliminarDia2, _btnAnularAlteracaoDia2, _btnDiaMenosDia3;
    ImageButton _btnDiaMaisDia3, _btnAlterarRegistoDia3, _btnGravarDia3, _btnEliminarDia3, _btnAnularAlteracaoDia3, _btnDiaMenosDia4, _btnDiaMaisDia4, _btnAlterarRegistoDia4;
    ImageButton _btnGravarDia4, _btnEliminarDia4, _btnAnularAlteracaoDia4;
    LinkButton _lnkEditGravarNotasPonto;
    Label _RotuloFileUploadEditNotasPonto, _lblDataHoraDiaOriginal1, _lblAlinhar1, _lblAlinhar1_2, _lblDataHoraDiaOriginal2, _lblAlinhar2, _lblAlinhar2_2, _lblDataHoraDiaOriginal3;
    Label _lblAlinhar3, _lblAlinhar3_2;
    FileUpload _FileUploadEditNotasPonto;
    Panel _pnlEditNotasPonto;
    // Rows 9-12 (row 9 from its date box on) and the page's other controls.
    protected TextBox txtDataDia9, txtHoraDia9, txtDataProcDia10, txtDataDia10, txtHoraDia10, txtDataProcDia11, txtDataDia11, txtHoraDia11;
    protected TextBox txtDataProcDia12, txtDataDia12, txtHoraDia12;
    protected ImageButton btnAlterarRegistoDia9, btnGravarDia9, btnEliminarDia9, btnAnularAlteracaoDia9, btnAlterarRegistoDia10, btnGravarDia10, btnEliminarDia10, btnAnularAlteracaoDia10;
    protected ImageButton btnAlterarRegistoDia11, btnGravarDia11, btnEliminarDia11, btnAnularAlteracaoDia11, btnAlterarRegistoDia12, btnGravarDia12, btnEliminarDia12, btnAnularAlteracaoDia12;
    protected ImageButton btnDiaMenosDia10, btnDiaMaisDia10, btnDiaMenosDia11, btnDiaMaisDia11, btnDiaMenosDia12, btnDiaMaisDia12;
    protected Label lblDataHoraDiaOriginal9, lblDataHoraDiaOriginal10, lblDataHoraDiaOriginal11, lblDataHoraDiaOriginal12, lblDataProcDiaOriginal, lblMsg;
    protected DropDownList cboNumeroEmpregadoDia, cboDiasPonto, txtFiltro;
    protected CheckBox ChkVisualizarTotais;
    protected GridView grdDados;
}
