using System.Web.UI.WebControls;

public partial class TurnoDataGrelha
{
    protected CheckBox ChkDiaIni1, ChkDiaIni2, ChkDiaIni3, ChkDiaIni4, ChkDiaIni5, ChkDiaIni6, ChkDiaIni7, ChkDiaIni8, ChkDiaIni9, ChkDiaIni10, ChkDiaIni11, ChkDiaIni12, ChkDiaIni13, ChkDiaIni14, ChkDiaIni15, ChkDiaIni16;
    protected CheckBox ChkDiaIni17, ChkDiaIni18, ChkDiaIni19, ChkDiaIni20, ChkDiaIni21, ChkDiaIni22, ChkDiaIni23, ChkDiaIni24, ChkDiaIni25, ChkDiaIni26, ChkDiaIni27, ChkDiaIni28, ChkDiaIni29, ChkDiaIni30, ChkDiaIni31;
    protected CheckBox ChkDiaFim1, ChkDiaFim2, ChkDiaFim3, ChkDiaFim4, ChkDiaFim5, ChkDiaFim6, ChkDiaFim7, ChkDiaFim8, ChkDiaFim9, ChkDiaFim10, ChkDiaFim11, ChkDiaFim12, ChkDiaFim13, ChkDiaFim14, ChkDiaFim15, ChkDiaFim16;
    protected CheckBox ChkDiaFim17, ChkDiaFim18, ChkDiaFim19, ChkDiaFim20, ChkDiaFim21, ChkDiaFim22, ChkDiaFim23, ChkDiaFim24, ChkDiaFim25, ChkDiaFim26, ChkDiaFim27, ChkDiaFim28, ChkDiaFim29, ChkDiaFim30, ChkDiaFim31;
}
