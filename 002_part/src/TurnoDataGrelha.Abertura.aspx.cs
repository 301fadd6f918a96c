using System;
using System.Web.UI.WebControls;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using LordaVex;

public partial class TurnoDataGrelha
{
    // Opened with acc=e from a schedule (Valor: this month) or from a shift and date (DataEdicao: that month): the
    // month's days on the start and end day boxes, weekends and holidays in red, the days past its end hidden.
    protected void Page_Load(object sender, EventArgs e)
    {
        DateTime dataini = Request["DataEdicao"] == null ? DateTime.Today : Conversions.ToDate(FuncoesWeb.FormataStrData(Request["DataEdicao"], "#"));
        dataini = new DateTime(dataini.Year, dataini.Month, 1);
        DateTime datafim = FuncoesWeb.UltimoDiaMes(dataini);
        object[,] Feriados = new object[50, 2];
        int intTotFeriados = FuncoesWeb.LerFeriados(Feriados, dataini, datafim);
        for (DateTime curDia = dataini; curDia <= datafim; curDia = curDia.AddDays(1))
        {
            long lngCor = FuncoesWeb.DiaFeriado(curDia, "*", Feriados, intTotFeriados) || curDia.DayOfWeek == DayOfWeek.Saturday || curDia.DayOfWeek == DayOfWeek.Sunday ? 255 : 0;
            ChkDiaIniCor(Convert.ToString(curDia.Day), lngCor);
            ChkDiaFimCor(Convert.ToString(curDia.Day), lngCor);
        }
        for (int intDia = datafim.Day + 1; intDia <= 31; intDia++)
        {
            FindControl("ChkDiaIni" + intDia).Visible = false;
            FindControl("ChkDiaFim" + intDia).Visible = false;
        }
    }
}
