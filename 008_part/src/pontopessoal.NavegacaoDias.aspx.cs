/*
 * Moves a clocking's processing day by one day, backwards for rows 11 and 12 and forwards for rows
 * 1 to 12. It also stores the grid view options when the totals checkbox changes. Each row handler
 * reads its row's hidden original timestamp and text boxes and picks the new processing day
 * against lblDataProcDiaOriginal. It then calls gravarRegisto and reloads the rows with
 * CarregaEdicaoDia. The shift is a toggle: the day in edition goes to its neighbour, and any other
 * processing day goes back to the day in edition. The checkbox handler writes DiasPonto and
 * VisualizarTotais to the preference row that Page_Load reads.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.OleDb;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using LordaVex.DAL.OLEDB;

using System.Web.SessionState;



public partial class pontopessoal : System.Web.UI.Page, IRequiresSessionState
{
    /// <summary>
    /// Previous-day shift for row 11, with the same rule as the shared btnDiaMenosDia_Click.
    /// </summary>
    protected void btnDiaMenosDia11_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        // Key of the Ponto row: the timestamp CarregaEdicaoDia put in the row's hidden label,
        // unchanged by an open change on the row.
        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal11.Text);
        // The first ten characters are the dd-MM-yyyy date; FormataStrData with "#" and
        // Conversions.ToDate turn them into a date.
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia11.Text, 10), "#"));
        // Date of the clocking itself, passed on unchanged so the rebuilt timestamp keeps its day.
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia11.Text, 10), "#"));
        // An empty result makes gravarRegisto show its warning and write nothing.
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia11.Text);

        // CompareTo returning 0 means the row is still processed on the day in edition.
        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            // The day before, formatted as dd-MM-yyyy and read back: editing 15-03 gives 14-03.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, -1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            // The row was already moved, so it goes back to the day in edition and a second click
            // undoes the first.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        // The employee comes straight from the selected value through Convert.ToInt64, which needs
        // a numeric value, unlike Conversion.Val in Empregado. The empty note means no note is
        // written.
        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        // Reload after the write; the clocking stays listed while its timestamp still falls on the
        // day in edition.
        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Previous-day shift for row 12, using row 12's controls.
    /// </summary>
    protected void btnDiaMenosDia12_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        // Original timestamp of row 12, the key of the Ponto row to move.
        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal12.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia12.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia12.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia12.Text);

        // A row processed on 14-03 while 15-03 is in edition takes the else branch and returns to
        // 15-03.
        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, -1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        // gravarRegisto reloads the month grid itself; this handler adds only the row reload.
        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 1, the mirror of the previous-day rule with +1.
    /// </summary>
    protected void btnDiaMaisDia1_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        // Key of the Ponto row, the original timestamp of row 1.
        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal1.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia1.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia1.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia1.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            // The day after: editing 15-03 gives 16-03, and gravarRegisto queues 15-03 to 16-03
            // for reprocessing.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            // A row already moved to another day returns to the day in edition.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        // A 00:20 clocking of the 16th that was processed on the 15th and is moved to the 16th
        // matches neither condition of the 15-03 query, so it drops out of the rows.
        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 2.
    /// </summary>
    protected void btnDiaMaisDia2_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal2.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia2.Text, 10), "#"));
        // The clocking's own date, which for clockings around midnight may differ from the
        // processing day in the previous box.
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia2.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia2.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            // DateAdd rolls over month ends: a day in edition of 31-03 gives 01-04.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            // Any other processing day, earlier or later, resets to the day in edition.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 3.
    /// </summary>
    protected void btnDiaMaisDia3_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal3.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia3.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia3.Text, 10), "#"));
        // The typed hour is checked by validaHorasMinutos before gravarRegisto rebuilds the
        // timestamp from date and hour.
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia3.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            // For a row processed on 28-02 of a non-leap year this gives 01-03.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        // The note argument is empty, so a day shift leaves any existing note where it is.
        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 4.
    /// </summary>
    protected void btnDiaMaisDia4_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal4.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia4.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia4.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia4.Text);

        // The comparison is on whole dates, both parsed from dd-MM-yyyy text.
        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        // With blnAnular false the clocking is rewritten, not cancelled.
        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 5; the row is visible only when there are more than 4 clockings.
    /// </summary>
    protected void btnDiaMaisDia5_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal5.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia5.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia5.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia5.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            // Editing 10-05, a row processed on 10-05 moves to 11-05.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        // An empty hour box stops the save inside gravarRegisto; the rows are still reloaded
        // afterwards.
        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 6.
    /// </summary>
    protected void btnDiaMaisDia6_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal6.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia6.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia6.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia6.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            // The day after the day in edition, since both are equal here.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 7.
    /// </summary>
    protected void btnDiaMaisDia7_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal7.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia7.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia7.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia7.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            // The row was processed on another day, so it is set back to the day in edition.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 8, the last row of the first sub-panel's range.
    /// </summary>
    protected void btnDiaMaisDia8_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal8.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia8.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia8.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia8.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 9; rows 9 to 12 show only when there are more than 8 clockings.
    /// </summary>
    protected void btnDiaMaisDia9_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal9.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia9.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia9.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia9.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            // Editing 15-03, a row processed on 15-03 moves to 16-03.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 10.
    /// </summary>
    protected void btnDiaMaisDia10_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal10.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia10.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia10.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia10.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        // The event range covers both the old and the new processing day.
        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 11.
    /// </summary>
    protected void btnDiaMaisDia11_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal11.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia11.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia11.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia11.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            // The day after the day in edition.
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }
    /// <summary>
    /// Next-day shift for row 12, the last row CarregaEdicaoDia fills.
    /// </summary>
    protected void btnDiaMaisDia12_Click(object sender, ImageClickEventArgs e)
    {
        DateTime VDataHoraProcesso;
        DateTime VNovaDataProcesso;
        DateTime VNovaDataHora;

        VDataHoraProcesso = Conversions.ToDate(lblDataHoraDiaOriginal12.Text);
        VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataProcDia12.Text, 10), "#"));
        VNovaDataHora = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Left(txtDataDia12.Text, 10), "#"));
        string VHora = LordaVex.FuncoesWeb.validaHorasMinutos(txtHoraDia12.Text);

        if ((VNovaDataProcesso.CompareTo(Conversions.ToDate(lblDataProcDiaOriginal.Text)) == 0))
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(DateAndTime.DateAdd(DateInterval.Day, 1, VNovaDataProcesso), "dd-MM-yyyy"), "#"));
        }
        else
        {
            VNovaDataProcesso = Conversions.ToDate(LordaVex.FuncoesWeb.FormataStrData(Strings.Format(Conversions.ToDate(lblDataProcDiaOriginal.Text), "dd-MM-yyyy"), "#"));
        }

        gravarRegisto(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue), VDataHoraProcesso, VNovaDataProcesso, VNovaDataHora, VHora, "", false);

        // After the reload, row 12 again holds the twelfth clocking in timestamp order, which may
        // now be a different one.
        CarregaEdicaoDia(Convert.ToInt64(cboNumeroEmpregadoDia.SelectedValue));
    }

    /// <summary>
    /// Stores both view options and reloads the grid whenever the totals box changes.
    /// </summary>
    protected void ChkVisualizarTotais_CheckedChanged(object sender, EventArgs e)
    {
        // Totals need days with absences or all days; with DiasPonto 0 the box is unchecked again
        // and a warning shown, and the unchecked state is what gets stored.
        if ((ChkVisualizarTotais.Checked) && (Conversions.ToDouble(cboDiasPonto.SelectedValue) == 0.0))
        {
            ChkVisualizarTotais.Checked = false;
            lblMsg.ForeColor = Color.Blue;
            lblMsg.Text = @"Para activar opção totais, é necessário, seleccionar opção ponto e faltas ou todos os dias do mês.";
            lblMsg.Visible = true;
        }

        // Stores the DiasPonto choice for the current filter and the session's employee; filter 3
        // and choice 1 give ...Set DiasPonto = 1 Where Filtro = 3 And NumeroEmpregado= followed by
        // the session number. Only an existing row is updated.
        long retval = LigacaoFastOLEDB.FastExecNonQuery(Conversions.ToString(Operators.ConcatenateObject("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.DiasPonto = " + Conversions.ToString(Conversion.Val(cboDiasPonto.SelectedValue)) + " Where OpcoesFiltrosLinhasValores.Filtro = " + Conversions.ToString(Conversion.Val(txtFiltro.Text)) + " And OpcoesFiltrosLinhasValores.NumeroEmpregado=", Context.Session["NumeroEmpregado"])));
        // Stores checked as -1 and unchecked as 0, the form Page_Load reads back as non-zero.
        retval = LigacaoFastOLEDB.FastExecNonQuery(Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(Operators.ConcatenateObject("Update OpcoesFiltrosLinhasValores Set OpcoesFiltrosLinhasValores.VisualizarTotais = ", Interaction.IIf(ChkVisualizarTotais.Checked, -1, 0)), " Where OpcoesFiltrosLinhasValores.Filtro = " + Conversions.ToString(Conversion.Val(txtFiltro.Text)) + " And OpcoesFiltrosLinhasValores.NumeroEmpregado="), Context.Session["NumeroEmpregado"])));
        // Reload with the defaults so the footer and the day filter follow the new choices.
        CarregaGrelha(0,DateTime.MinValue,DateTime.MinValue, false, false);
    }
}
