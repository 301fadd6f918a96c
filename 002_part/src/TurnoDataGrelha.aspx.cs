/*
 * Recolours one of the page's thirty-one ChkDiaFim check boxes to flag a day. ChkDiaFimCor scans
 * the boxes in order from 1 to 31 and looks for the day text in each box's label. Only the first
 * box whose label contains that text is changed. Its foreground becomes red or black depending on
 * the colour code passed in. No other state is read or kept, and the rest of the page decides when
 * this runs and with what values.
 */
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.Drawing;
using Microsoft.VisualBasic;
using System.Web;

public partial class TurnoDataGrelha : System.Web.UI.Page
{
    /// <summary>
    /// Takes a day string and a numeric colour code, and changes the ForeColor of at most one check
    /// box. If no label contains strDia, every box keeps its current colour and the call has no
    /// effect. Because the boxes are tested in a fixed order, the result depends on their label
    /// texts as well as on strDia.
    /// </summary>
    protected void ChkDiaFimCor(string strDia, long lngCor)
    {
        // Strings.InStr returns the 1-based position of strDia inside the label, or 0 when it is
        // absent, so any non-zero result counts as a match. CompareMethod.Binary makes the test
        // case-sensitive. It is also a substring test rather than an equality test. For example,
        // if ChkDiaFim1.Text were "21" and strDia were "1", this first branch would match, and no
        // later box would be examined.
        if (Strings.InStr(ChkDiaFim1.Text, strDia, CompareMethod.Binary) != 0)
        {
            // Only the exact value 255 yields red; every other lngCor, including 0 or negative
            // values, yields black. So passing anything but 255 clears an earlier red mark on the
            // matched box.
            ChkDiaFim1.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim2.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim2.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim3.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim3.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim4.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim4.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim5.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim5.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim6.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim6.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim7.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim7.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim8.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim8.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim9.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim9.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim10.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim10.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim11.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim11.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim12.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim12.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim13.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim13.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim14.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim14.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim15.Text, strDia, CompareMethod.Binary) != 0)
        {
            // From here on, a box is reached only when every lower-numbered box's label failed to
            // contain strDia. For instance, ChkDiaFim15 changes colour only if boxes 1 through 14
            // had no match.
            ChkDiaFim15.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim16.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim16.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim17.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim17.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim18.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim18.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim19.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim19.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim20.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim20.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim21.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim21.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim22.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim22.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim23.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim23.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim24.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim24.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim25.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim25.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim26.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim26.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim27.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim27.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim28.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim28.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim29.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim29.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim30.Text, strDia, CompareMethod.Binary) != 0)
        {
            ChkDiaFim30.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
        else if (Strings.InStr(ChkDiaFim31.Text, strDia, CompareMethod.Binary) != 0)
        {
            // This is the last box tested, so a day text found here but in no earlier label is the
            // only way ChkDiaFim31 gets recoloured. A match on several labels still touches just
            // the lowest-numbered one.
            ChkDiaFim31.ForeColor = (lngCor == 255) ? Color.Red : Color.Black;
        }
    }
}
