public partial class TurnoDataGrelha : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState {
    /// <summary>
    /// Sets the text color of at most one day checkbox among ChkDiaIni1 to ChkDiaIni31. The first
    /// box, in numeric order, whose Text contains strDia gets its ForeColor set from lngCor, and
    /// every other box keeps the color it already had. When no Text contains strDia the call
    /// changes nothing, so resetting a box that was colored before needs another call with that
    /// box's day and a value other than 255.
    /// </summary>
    protected void ChkDiaIniCor(string strDia, long lngCor) {
        // InStr returns the 1-based position of strDia within the Text, or 0 when it is absent, so
        // "> 0" tests whether the Text contains strDia, not whether it equals it.
        // CompareMethod.Binary makes the match case-sensitive and ordinal. A null or empty Text
        // yields 0, so that box is skipped. A zero-length strDia is reported as found at position
        // 1, so it always lands on ChkDiaIni1.
        if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni1.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            // Only a lngCor of exactly 255 gives red, and any other value, including 0 or a
            // negative one, gives black. IIf evaluates both branches and returns object, so the
            // cast back to System.Drawing.Color is needed for the assignment to compile.
            ChkDiaIni1.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni2.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            // The else-if chain is what limits the effect to one box. Once ChkDiaIni1 has matched,
            // this branch and all later ones are never tested, even if their Text also contains
            // strDia.
            ChkDiaIni2.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni3.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni3.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni4.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni4.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni5.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni5.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni6.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni6.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni7.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            // Each test reads the Text at the moment of the call, so the box chosen depends on the
            // labels as they stand when this method runs.
            ChkDiaIni7.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni8.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni8.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni9.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni9.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni10.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            // Because matching is by containment, this box is reached only when none of ChkDiaIni1
            // to ChkDiaIni9 contains strDia. For example, if ChkDiaIni1.Text were "1" and this
            // box's Text "10", then strDia "1" would color ChkDiaIni1. strDia "10" would pass
            // ChkDiaIni1, since "1" does not contain "10", and could reach here.
            ChkDiaIni10.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni11.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni11.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni12.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni12.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni13.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni13.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni14.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni14.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni15.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            // Every branch repeats the same red-or-black rule as the first, so a change to the
            // colors or to the 255 test has to be made in all thirty-one assignments to keep the
            // boxes consistent.
            ChkDiaIni15.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni16.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni16.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni17.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni17.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni18.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni18.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni19.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni19.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni20.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni20.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni21.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            // A box this far down is colored only when every earlier box's Text lacks strDia.
            // Adding characters to an earlier label, or reordering these branches, can change
            // which box a given strDia reaches.
            ChkDiaIni21.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni22.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni22.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni23.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni23.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni24.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni24.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni25.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni25.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni26.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni26.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni27.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni27.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni28.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni28.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni29.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni29.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni30.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            ChkDiaIni30.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
        else if (Microsoft.VisualBasic.Strings.InStr(ChkDiaIni31.Text, strDia, Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
            // ChkDiaIni31 is the last candidate. If its Text also lacks strDia, the method returns
            // without touching any ForeColor, and being void it gives the caller no sign that
            // nothing matched.
            ChkDiaIni31.ForeColor = (System.Drawing.Color)(Microsoft.VisualBasic.Interaction.IIf(lngCor == 255, System.Drawing.Color.Red, System.Drawing.Color.Black));
        }
    }
}
