/*
 * Handlers for the Atrasos grid, which holds lateness rules keyed by absence code. RowDataBound
 * hides the raw code cells 17-22 and uses them to preselect each row's lists, formats the time
 * cells as HH:mm and sets the Activo box. The lists' Load handlers fill themselves from Faltas,
 * Atrasos, EspecialidadesEscaloes and JustificacaoExtras and also preselect the row's code.
 * Selecting a row copies its values into the edit fields; deleting removes every rule of its
 * absence code; changing the follow-up absence or extra list writes that one column with an
 * UPDATE. After each write the grid is reloaded through CarregaGrelhaTabelaAtrasos, and errors
 * appear in lblMsg.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.OleDb;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using LordaVex.Classes;
using LordaVex.DAL.OLEDB;
using LordaVex;

public partial class faltas : System.Web.UI.Page
{
    /// <summary>
    /// Cell map used throughout: 0 type list, 1 absence list, 2-3 lateness from and to, 4 extra
    /// list, 5 extra time, 6 monthly credit, 8 follow-up absence list, 9 justification list, 10
    /// Activo box, 12-16 limits and rounding, and 17-22 the raw TipoAtraso, CodigoFalta,
    /// CodigoExtra, AposCodigoFalta, JustificacaoExtra and Activo values.
    /// </summary>
    protected void grdDadosTabelaAtrasos_RowDataBound(object sender, System.Web.UI.WebControls.GridViewRowEventArgs e)
    {
        try
        {
            // Header and footer rows hide the same cells, so the columns stay aligned.
            if ((e.Row.RowType != System.Web.UI.WebControls.DataControlRowType.Pager))
            {
                //--Colunas que não ficam à vista, desnecessario mostrar
                e.Row.Cells[17].Visible = false;
                e.Row.Cells[18].Visible = false;
                e.Row.Cells[indexAtrasosCpoCodigoExtra].Visible = false;
                e.Row.Cells[20].Visible = false;
                e.Row.Cells[21].Visible = false;
                e.Row.Cells[22].Visible = false;
            }
            //--
            if ((e.Row.RowType == System.Web.UI.WebControls.DataControlRowType.DataRow))
            {
                //--Tipo Atraso)
                bool bAttCCActivo;
                // An empty cell gives type 0. Val reads text that does not start with a number,
                // such as "&nbsp;", as 0 too.
                int iXTipoAtraso = Conversions.ToInteger(Interaction.IIf(Operators.CompareString(e.Row.Cells[17].Text, "", false) == 0, 0, Conversion.Val(e.Row.Cells[17].Text)));
                ((DropDownList)e.Row.Cells[0].FindControl("dropTipoAtraso")).SelectedValue = Conversions.ToString(iXTipoAtraso);
                //--Faltas
                int iXFalta = Conversions.ToInteger(Interaction.IIf(Operators.CompareString(e.Row.Cells[18].Text, "", false) == 0, -1, Conversion.Val(e.Row.Cells[18].Text)));
                // Only a cell whose text is exactly empty gives -1 and leaves the list untouched.
                if (iXFalta != -1)
                {
                    ((DropDownList)e.Row.Cells[indexcpCodigoFalta].FindControl("dropAtrasosFaltas")).SelectedValue = Conversions.ToString(iXFalta);
                }
                //--Extras - pretence substituir o cpoJustificao
                int iXExtra = Conversions.ToInteger(Interaction.IIf(Operators.CompareString(e.Row.Cells[indexAtrasosCpoCodigoExtra].Text, "", false) == 0, 0, Conversion.Val(e.Row.Cells[indexAtrasosCpoCodigoExtra].Text)));
                // Code 0 means none, and the list keeps its blank first item, whose value is 0;
                // the same holds for the follow-up absence and justification lists below.
                if (iXExtra != 0)
                {
                    ((DropDownList)e.Row.Cells[4].FindControl("dropExtras")).SelectedValue = Conversions.ToString(iXExtra);
                }
                //--Falta Seguinte
                int iXFaltaSeguinte = Conversions.ToInteger(Interaction.IIf(Operators.CompareString(e.Row.Cells[20].Text, "", false) == 0, 0, Conversion.Val(e.Row.Cells[20].Text)));
                if (iXFaltaSeguinte != 0)
                {
                    ((DropDownList)e.Row.Cells[8].FindControl("dropAtrasosAposFalta")).SelectedValue = Conversions.ToString(iXFaltaSeguinte);
                }
                //--Justificacao falta (Trabalho, baixa,...)
                int iXJustificacaoExtra = Conversions.ToInteger(Interaction.IIf(Operators.CompareString(e.Row.Cells[21].Text, "", false) == 0, 0, Conversion.Val(e.Row.Cells[21].Text)));
                if (iXJustificacaoExtra != 0)
                {
                    ((DropDownList)e.Row.Cells[9].FindControl("dropJustificacaoExtra")).SelectedValue = Conversions.ToString(iXJustificacaoExtra);
                }
                //--Formatar Hora dos campos de tempo
                if (Operators.CompareString(e.Row.Cells[2].Text.Replace("&nbsp;", ""), "", false) != 0)
                {
                    // Cells 2, 3 and 5 hold date-time values; only the time part is shown, so a
                    // value at 08:15 appears as 08:15.
                    e.Row.Cells[2].Text = Strings.Format(Conversions.ToDate(e.Row.Cells[2].Text), "HH:mm");
                }
                if (Operators.CompareString(e.Row.Cells[3].Text.Replace("&nbsp;", ""), "", false) != 0)
                {
                    e.Row.Cells[3].Text = Strings.Format(Conversions.ToDate(e.Row.Cells[3].Text), "HH:mm");
                }
                if (Operators.CompareString(e.Row.Cells[5].Text.Replace("&nbsp;", ""), "", false) != 0)
                {
                    e.Row.Cells[5].Text = Strings.Format(Conversions.ToDate(e.Row.Cells[5].Text), "HH:mm");
                }
                if (Operators.CompareString(e.Row.Cells[6].Text.Replace("&nbsp;", ""), "", false) != 0)
                {
                    // The monthly credit goes through FuncoesWeb.strSomaHoras instead of date
                    // formatting, with the &nbsp; removed first.
                    e.Row.Cells[6].Text = FuncoesWeb.strSomaHoras(e.Row.Cells[6].Text.Replace("&nbsp;", ""));
                }
                //--Activo
                bAttCCActivo = Conversions.ToBoolean(Interaction.IIf(Operators.CompareString(e.Row.Cells[22].Text, "True", false) == 0, true, false));
                ((CheckBox)e.Row.Cells[10].FindControl("chkActivo")).Checked = bAttCCActivo;
                //--Arredondar Para
                if (Operators.CompareString(e.Row.Cells[IndexArredondarPara].Text.Replace("&nbsp;", ""), "", false) != 0)
                {
                    // The rounding target, the rounding threshold and the upper lateness limit get
                    // the same HH:mm display.
                    e.Row.Cells[IndexArredondarPara].Text = Strings.Format(Conversions.ToDate(e.Row.Cells[IndexArredondarPara].Text), "HH:mm");
                }
                //--Arredondar depois de
                if (Operators.CompareString(e.Row.Cells[15].Text.Replace("&nbsp;", ""), "", false) != 0)
                { 
                    e.Row.Cells[15].Text = Strings.Format(Conversions.ToDate(e.Row.Cells[15].Text), "HH:mm");
                }
                //--Tempo a partir do qual a falta e do dobro
                if (Operators.CompareString(e.Row.Cells[IndexLimiteSuperiorTempoFalta].Text.Replace("&nbsp;", ""), "", false) != 0)
                {
                    e.Row.Cells[IndexLimiteSuperiorTempoFalta].Text = Strings.Format(Conversions.ToDate(e.Row.Cells[IndexLimiteSuperiorTempoFalta].Text), "HH:mm");
                }
            }
        }
        catch (Exception ex)
        {
            // RowDataBound is raised once per row, so a failure in one row shows the error while
            // binding continues with the next.
            lblMsg.ForeColor = System.Drawing.Color.Red;
            lblMsg.Text = "Erro: " + ex.Message;
            lblMsg.Visible = true;
        }
    }
    /// <summary>
    /// Needs permission 54 to change data; without it, a blue warning is shown and the edit fields
    /// stay as they were.
    /// </summary>
    protected void grdDadosTabelaAtrasos_SelectedIndexChanged(object sender, System.EventArgs e)
    {
        if ((permissoes.Alterar))
        {
            if (grdDadosTabelaAtrasos.SelectedIndex > -1)
            {
                // The absence code comes from hidden cell 18, not from the row's list, and also
                // selects the matching entry in cboCodigoAtrasos.
                txtCodigoAtrasos.Text = grdDadosTabelaAtrasos.SelectedRow.Cells[18].Text.Replace("&nbsp;", "");
                cboCodigoAtrasos.SelectedValue = txtCodigoAtrasos.Text;
                // "&nbsp;" is the grid's text for an empty cell; stripping it leaves the field
                // blank for a null value.
                txtAtrasoDe.Text = grdDadosTabelaAtrasos.SelectedRow.Cells[2].Text.Replace("&nbsp;", "");
                txtAtrasoAte.Text = grdDadosTabelaAtrasos.SelectedRow.Cells[3].Text.Replace("&nbsp;", "");
                txtCreditoMensal.Text = grdDadosTabelaAtrasos.SelectedRow.Cells[6].Text.Replace("&nbsp;", "");
                txtLimiteHorasFalta.Text = grdDadosTabelaAtrasos.SelectedRow.Cells[12].Text.Replace("&nbsp;", "");
                txtPercentagemPenalizacao.Text = grdDadosTabelaAtrasos.SelectedRow.Cells[13].Text.Replace("&nbsp;", "");
                txtArredondarPara.Text = grdDadosTabelaAtrasos.SelectedRow.Cells[IndexArredondarPara].Text.Replace("&nbsp;", "");
                txtArredondarDepoisDe.Text = grdDadosTabelaAtrasos.SelectedRow.Cells[15].Text.Replace("&nbsp;", "");
                txtLimiteSuperiorTempoFalta.Text = grdDadosTabelaAtrasos.SelectedRow.Cells[IndexLimiteSuperiorTempoFalta].Text.Replace("&nbsp;", "");
            }
        }
        else
        {
            lblMsg.ForeColor = System.Drawing.Color.Blue;
            lblMsg.Text = "Aviso: Não tem permissão para alterar dados.";
            lblMsg.Visible = true;
        }
    }
    /// <summary>
    /// Needs the page's delete permission; without it, a blue warning is shown.
    /// </summary>
    protected void grdDadosTabelaAtrasos_RowDeleting(object sender, System.Web.UI.WebControls.GridViewDeleteEventArgs e)
    {
        try
        {
            if(permissoes.Apagar)
            {
                string cFalta;
                // Val yields "0" for an empty or non-numeric cell, and then nothing is deleted and
                // the grid is not reloaded.
                cFalta = Conversions.ToString(Conversion.Val(grdDadosTabelaAtrasos.Rows[e.RowIndex].Cells[18].Text));
                if (Conversions.ToDouble(cFalta) != 0.0)
                {
                    lblAccao.Text = "";
                    // Removes every Atrasos row with that absence code, then rebinds so the grid
                    // reflects the table.
                    long ReturnValue = LigacaoFastOLEDB.FastExecNonQuery("Delete From Atrasos WHERE Atrasos.CodigoFalta = " + cFalta);
                    CarregaGrelhaTabelaAtrasos();
                }
            }
            else
            {
                lblMsg.ForeColor = System.Drawing.Color.Blue;
                lblMsg.Text = "Aviso: Não tem permissão para eliminar dados.";
                lblMsg.Visible = true;
            }
        }
        catch (Exception ex)
        {
            lblMsg.ForeColor = System.Drawing.Color.Red;
            lblMsg.Text = "Erro: " + ex.Message;
            lblMsg.Visible = true;
        }
    }
    /// <summary>
    /// Each grid row owns its own copy of this list, and the handler fills it only while it has no
    /// items, so a list that already holds items is left as is.
    /// </summary>
    protected void dropAtrasosFaltas_Load(object sender, System.EventArgs e)
    {
        DataTable dtbl_Faltas = new DataTable();
        try
        {
            if (((System.Web.UI.WebControls.DropDownList)sender).Items.Count == 0)
            {
                int i;
                System.Web.UI.WebControls.GridViewRow oRowGrelha;
                // The list's Parent is its cell and the cell's Parent is the GridViewRow; the
                // late-bound "parent" resolves to Control.Parent.
                oRowGrelha = (System.Web.UI.WebControls.GridViewRow)NewLateBinding.LateGet(NewLateBinding.LateGet(sender, null, "parent", new object[] { }, null, null, null), null, "parent", new object[] { }, null, null, null);
                int iXFalta;
                // The row's absence code comes from hidden cell 18; an empty cell gives 0, which
                // matches no entry.
                iXFalta = Conversions.ToInteger(Interaction.IIf(!(Operators.CompareString(oRowGrelha.Cells[18].Text, "", false) == 0), Conversion.Val(oRowGrelha.Cells[18].Text), 0));
                string sSql;
                // The first Select returns one (0, 0, '') row per Faltas row, and Union reduces
                // them to one blank entry that sorts first under Codigo 0. With Faltas empty, the
                // list stays empty.
                sSql = "Select 0 As Codigo, 0 As CodigoFalta, '' As Descricao From Faltas Union SELECT Faltas.CodigoFalta As Codigo, Faltas.CodigoFalta, Faltas.Descricao"
                + " FROM Faltas Order By Codigo";
                dtbl_Faltas = LigacaoFastOLEDB.FastExecReader(sSql);
                for (i = 0; i < dtbl_Faltas.Rows.Count; i++)
                {
                    // The blank row becomes the item ("", "0"). A Faltas row whose Descricao is
                    // empty also becomes a blank item of value 0. Other rows are labelled code,
                    // "-" and the first 30 characters of Descricao, with Codigo as the value; code
                    // 7 shows as "7-" followed by its description.
                    if (Operators.ConditionalCompareObjectEqual(dtbl_Faltas.Rows[i]["Descricao"], "", false))
                    {
                        //Objecto pode estar vazio
                        ((System.Web.UI.WebControls.DropDownList)sender).Items.Add(new System.Web.UI.WebControls.ListItem("", Conversions.ToString(0)));
                    }
                    else
                    {
                        ((System.Web.UI.WebControls.DropDownList)sender).Items.Add(new System.Web.UI.WebControls.ListItem(Conversions.ToString(RuntimeHelpers.GetObjectValue(Operators.ConcatenateObject(Operators.ConcatenateObject(dtbl_Faltas.Rows[i]["CodigoFalta"], "-"), Strings.Left(Conversions.ToString(dtbl_Faltas.Rows[i]["Descricao"]), OBJ_PESSOAL)))), Conversions.ToString(dtbl_Faltas.Rows[i]["Codigo"])));
                        // When editing, the entry equal to the row's code is selected in the row's
                        // own list, found through the row. Code 0 never matches.
                        if ((iXFalta != 0) & (iXFalta == Conversion.Val(RuntimeHelpers.GetObjectValue(dtbl_Faltas.Rows[i]["CodigoFalta"]))))
                        {
                            //Se estiver a editar, procura a sua Falta e Pré definie para isso.
                            ((DropDownList)oRowGrelha.Cells[indexcpCodigoFalta].FindControl("dropAtrasosFaltas")).SelectedValue = Conversions.ToString(iXFalta);
                        }
                    }
                }
            }
        }
        catch (Exception e1)
        {
            lblMsg.ForeColor = System.Drawing.Color.Red;
            lblMsg.Text = "Erro: " + e1.Message;
            lblMsg.Visible = true;
        }
    }
    protected void dropAtrasosFaltas_SelectedIndexChanged(object sender, System.EventArgs e)
    {
    }
    /// <summary>
    /// The follow-up list offers only absence codes that have an Atrasos rule, each with its Faltas
    /// description; the blank entry comes from the same Union trick on Atrasos.
    /// </summary>
    protected void dropAtrasosAposFalta_Load(object sender, System.EventArgs e)
    {
        DataTable dtbl_AtrasosFaltas = new DataTable();
        try
        {
            if (((System.Web.UI.WebControls.DropDownList)sender).Items.Count == 0)
            {
                int i;
                System.Web.UI.WebControls.GridViewRow oRowGrelha;
                oRowGrelha = (System.Web.UI.WebControls.GridViewRow)NewLateBinding.LateGet(NewLateBinding.LateGet(sender, null, "parent", new object[] { }, null, null, null), null, "parent", new object[] { }, null, null, null);
                int iXFaltaSeguinte;
                // The stored follow-up code comes from hidden cell 20.
                iXFaltaSeguinte = Conversions.ToInteger(Interaction.IIf(!(Operators.CompareString(oRowGrelha.Cells[20].Text, "", false) == 0), Conversion.Val(oRowGrelha.Cells[20].Text), 0));
                string sSql;
                sSql = "Select 0 As CodigoFalta, '' As Descricao From Atrasos Union SELECT Atrasos.CodigoFalta, (Select Faltas.Descricao From Faltas Where Faltas.CodigoFalta=Atrasos.CodigoFalta) As Descricao"
                + " FROM Atrasos Order By CodigoFalta";
                dtbl_AtrasosFaltas = LigacaoFastOLEDB.FastExecReader(sSql);
                for (i = 0; i < dtbl_AtrasosFaltas.Rows.Count; i++)
                {
                    if (Operators.ConditionalCompareObjectEqual(dtbl_AtrasosFaltas.Rows[i]["Descricao"], "", false))
                    {
                        //Objecto pode estar vazio
                        ((System.Web.UI.WebControls.DropDownList)sender).Items.Add(new System.Web.UI.WebControls.ListItem("", Conversions.ToString(0)));
                    }
                    else
                    {
                        ((System.Web.UI.WebControls.DropDownList)sender).Items.Add(new System.Web.UI.WebControls.ListItem(Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(dtbl_AtrasosFaltas.Rows[i]["CodigoFalta"], "-"), Strings.Left(Conversions.ToString(dtbl_AtrasosFaltas.Rows[i]["Descricao"]), 30))), Conversions.ToString(dtbl_AtrasosFaltas.Rows[i]["CodigoFalta"])));
                        // Selects the matching code in this row's follow-up list.
                        if ((iXFaltaSeguinte != 0) & (iXFaltaSeguinte == Conversion.Val(RuntimeHelpers.GetObjectValue(dtbl_AtrasosFaltas.Rows[i]["CodigoFalta"]))))
                        {
                            //Se estiver a editar, procura a sua Falta seguinte e Pré definie para isso.
                            ((DropDownList)oRowGrelha.Cells[indexcpCodigoFalta].FindControl("dropAtrasosAposFalta")).SelectedValue = Conversions.ToString(iXFaltaSeguinte);
                        }
                    }
                }
            }
        }
        catch (Exception e1)
        {
            lblMsg.ForeColor = System.Drawing.Color.Red;
            lblMsg.Text = "Erro: " + e1.Message;
            lblMsg.Visible = true;
        }
    }
    /// <summary>
    /// Writes the new follow-up absence of this row's rule straight to Atrasos.
    /// </summary>
    protected void dropAtrasosAposFalta_SelectedIndexChanged(object sender, System.EventArgs e)
    {
        try
        {
            // Checks auxiliary-table permission 63, not the page's permission; without it, nothing
            // is written and a blue warning is shown.
            if (!permissoesTabelasAuxiliares.Alterar)
            {
                lblMsg.ForeColor = System.Drawing.Color.Blue;
                lblMsg.Text = "Aviso: Não tem permissão para alterar faltas.";
                lblMsg.Visible = true;
                return;
            }
            System.Web.UI.WebControls.GridViewRow oRowGrelha;
            oRowGrelha = (System.Web.UI.WebControls.GridViewRow)NewLateBinding.LateGet(NewLateBinding.LateGet(sender, null, "parent", new object[] { }, null, null, null), null, "parent", new object[] { }, null, null, null);
            int iCodigoFalta;
            int iXFalta;
            long lResult;
            // The checked conversion throws OverflowException for a code outside the int range;
            // the catch below shows that as an error.
            iXFalta = checked((int)Math.Round(Conversion.Val(oRowGrelha.Cells[18].Text)));
            // Table cells are not naming containers, so FindControl on any cell searches the whole
            // row; Cells[0] therefore finds the list bound in cell 8.
            iCodigoFalta = Conversions.ToInteger(((DropDownList)oRowGrelha.Cells[0].FindControl("dropAtrasosAposFalta")).SelectedValue);
            // The blank entry, value 0, clears the column. On the row with code 5, picking 12 runs
            // SET AposCodigoFalta=12 WHERE CodigoFalta=5, and picking blank sets it to Null.
            if (iCodigoFalta > 0)
            {
                lResult = LigacaoFastOLEDB.FastExecNonQuery("UPDATE Atrasos SET Atrasos.AposCodigoFalta=" + Conversions.ToString(iCodigoFalta) + " WHERE Atrasos.CodigoFalta=" + Conversions.ToString(iXFalta));
            }
            else
            {
                lResult = LigacaoFastOLEDB.FastExecNonQuery("UPDATE Atrasos SET Atrasos.AposCodigoFalta=Null WHERE Atrasos.CodigoFalta=" + Conversions.ToString(iXFalta));
            }
            // Rebinding creates fresh rows whose lists are refilled and preselected from the
            // stored values.
            CarregaGrelhaTabelaAtrasos();
        }
        catch (Exception ex)
        {
            lblMsg.ForeColor = System.Drawing.Color.Red;
            lblMsg.Text = "Erro: " + ex.Message;
            lblMsg.Visible = true;
        }
    }
    /// <summary>
    /// Extra codes are EspecialidadesEscaloes levels of 1 or more that have Web set; text is
    /// limited to 30 characters.
    /// </summary>
    protected void dropExtras_Load(object sender, System.EventArgs e)
    {
        DataTable dtbl_Extras = new DataTable();
        try
        {
            if (((System.Web.UI.WebControls.DropDownList)sender).Items.Count == 0)
            {
                int i;
                System.Web.UI.WebControls.GridViewRow oRowGrelha;
                oRowGrelha = (System.Web.UI.WebControls.GridViewRow)NewLateBinding.LateGet(NewLateBinding.LateGet(sender, null, "parent", new object[] { }, null, null, null), null, "parent", new object[] { }, null, null, null);
                int iCodigo;
                // The stored extra code comes from hidden cell 19.
                iCodigo = Conversions.ToInteger(Interaction.IIf(!(Operators.CompareString(oRowGrelha.Cells[indexAtrasosCpoCodigoExtra].Text, "", false) == 0), Conversion.Val(oRowGrelha.Cells[indexAtrasosCpoCodigoExtra].Text), 0));
                string sSql;
                // TOP 1 with Null adds one blank entry when the table has rows. There is no Order
                // By, so the entry order is left to the database.
                sSql = "SELECT TOP 1 Null AS Escalao, '' AS Descricao FROM EspecialidadesEscaloes UNION SELECT EspecialidadesEscaloes.Escalao, EspecialidadesEscaloes.Descricao"
                + " FROM EspecialidadesEscaloes Where EspecialidadesEscaloes.Escalao >= 1 And EspecialidadesEscaloes.Web <> 0";
                dtbl_Extras = LigacaoFastOLEDB.FastExecReader(sSql);
                for (i = 0; i < dtbl_Extras.Rows.Count; i++)
                {
                    if (Operators.ConditionalCompareObjectEqual(dtbl_Extras.Rows[i]["Descricao"], "", false))
                    {
                        //Objecto pode estar vazio
                        ((System.Web.UI.WebControls.DropDownList)sender).Items.Add(new System.Web.UI.WebControls.ListItem("", Conversions.ToString(0)));
                    }
                    else
                    {
                        ((System.Web.UI.WebControls.DropDownList)sender).Items.Add(new System.Web.UI.WebControls.ListItem(Conversions.ToString(RuntimeHelpers.GetObjectValue(Operators.ConcatenateObject(Operators.ConcatenateObject(dtbl_Extras.Rows[i]["Escalao"], "-"), Strings.Left(Conversions.ToString(dtbl_Extras.Rows[i]["Descricao"]), 30)))), Conversions.ToString(dtbl_Extras.Rows[i]["Escalao"])));
                        // The row's code is compared with Escalao as objects, so numeric values of
                        // different types still match.
                        if (Conversions.ToBoolean(Operators.AndObject(!(iCodigo == 0), Operators.CompareObjectEqual(RuntimeHelpers.GetObjectValue(iCodigo), dtbl_Extras.Rows[i]["Escalao"], false))) == true)
                        {
                            //Se estiver a editar, procura o seu Extra e Pré definie para isso.
                            ((DropDownList)oRowGrelha.Cells[indexcpCodigoFalta].FindControl("dropExtras")).SelectedValue = Conversions.ToString(iCodigo);
                        }
                    }
                }
            }
        }
        catch (Exception e1)
        {
            // ForeColor is not set here, so the message keeps whatever colour lblMsg last had.
            lblMsg.Text = e1.Message;
            lblMsg.Visible = true;
        }
    }
    /// <summary>
    /// Writes the row's new extra code to Atrasos.CodigoExtra; it follows the same permission,
    /// lookup and Null rules as the follow-up list.
    /// </summary>
    protected void dropExtras_SelectedIndexChanged(object sender, System.EventArgs e)
    {
        try
        {
            if (!permissoesTabelasAuxiliares.Alterar)
            {
                lblMsg.ForeColor = System.Drawing.Color.Blue;
                lblMsg.Text = "Aviso: Não tem permissão para alterar faltas.";
                lblMsg.Visible = true;
                return;
            }
            System.Web.UI.WebControls.GridViewRow oRowGrelha;
            oRowGrelha = (System.Web.UI.WebControls.GridViewRow)NewLateBinding.LateGet(NewLateBinding.LateGet(sender, null, "parent", new object[] { }, null, null, null), null, "parent", new object[] { }, null, null, null);
            int iCodigoExtras;
            int iXFalta;
            long lResult;
            // The absence code from hidden cell 18 picks the Atrasos rows to update.
            iXFalta = checked((int)Math.Round(Conversion.Val(oRowGrelha.Cells[18].Text)));
            iCodigoExtras = Conversions.ToInteger(((DropDownList)oRowGrelha.Cells[0].FindControl("dropExtras")).SelectedValue);
            // The blank entry, value 0, stores Null; any positive level is stored as chosen.
            if (iCodigoExtras > 0)
            {
                lResult = LigacaoFastOLEDB.FastExecNonQuery("UPDATE Atrasos SET Atrasos.CodigoExtra=" + Conversions.ToString(iCodigoExtras) + " WHERE Atrasos.CodigoFalta=" + Conversions.ToString(iXFalta));
            }
            else
            {
                lResult = LigacaoFastOLEDB.FastExecNonQuery("UPDATE Atrasos SET Atrasos.CodigoExtra=Null WHERE Atrasos.CodigoFalta=" + Conversions.ToString(iXFalta));
            }
            CarregaGrelhaTabelaAtrasos();
        }
        catch (Exception ex)
        {
            lblMsg.ForeColor = System.Drawing.Color.Red;
            lblMsg.Text = "Erro: " + ex.Message;
            lblMsg.Visible = true;
        }
    }
    /// <summary>
    /// Justifications with a code above 0 are listed, with the description cut to 20 characters;
    /// the value is built by concatenating with "", so it is always a string.
    /// </summary>
    protected void dropJustificacaoExtra_Load(object sender, System.EventArgs e)
    {
        DataTable dtbl_JustificacaoExtras = new DataTable();
        try
        {
            if (((System.Web.UI.WebControls.DropDownList)sender).Items.Count == 0)
            {
                int i;
                System.Web.UI.WebControls.GridViewRow oRowGrelha;
                oRowGrelha = (System.Web.UI.WebControls.GridViewRow)NewLateBinding.LateGet(NewLateBinding.LateGet(sender, null, "parent", new object[] { }, null, null, null), null, "parent", new object[] { }, null, null, null);
                int iCod;
                // The stored justification comes from hidden cell 21.
                iCod = Conversions.ToInteger(Interaction.IIf(!(Operators.CompareString(oRowGrelha.Cells[21].Text, "", false) == 0), Conversion.Val(oRowGrelha.Cells[21].Text), 0));
                string sSql;
                // The TOP 1 Null row adds a single blank entry, which the loop turns into ("",
                // "0").
                sSql = "SELECT TOP 1 Null AS JustificacaoExtra, '' AS Descricao FROM JustificacaoExtras UNION SELECT JustificacaoExtra, Descricao"
                + " FROM JustificacaoExtras Where JustificacaoExtra>0";
                dtbl_JustificacaoExtras = LigacaoFastOLEDB.FastExecReader(sSql);
                string sChar;
                sChar = "-";
                for (i = 0; i < dtbl_JustificacaoExtras.Rows.Count; i++)
                {
                    if (Operators.ConditionalCompareObjectEqual(dtbl_JustificacaoExtras.Rows[i]["Descricao"], "", false))
                    {
                        //Objecto pode estar vazio
                        ((System.Web.UI.WebControls.DropDownList)sender).Items.Add(new System.Web.UI.WebControls.ListItem("", Conversions.ToString(0)));
                    }
                    else
                    {
                        ((System.Web.UI.WebControls.DropDownList)sender).Items.Add(new System.Web.UI.WebControls.ListItem(Conversions.ToString(RuntimeHelpers.GetObjectValue(Operators.ConcatenateObject(Operators.ConcatenateObject(dtbl_JustificacaoExtras.Rows[i]["JustificacaoExtra"], sChar), Strings.Left(Conversions.ToString(dtbl_JustificacaoExtras.Rows[i]["Descricao"]), 20)))), Conversions.ToString(RuntimeHelpers.GetObjectValue(Operators.ConcatenateObject("", dtbl_JustificacaoExtras.Rows[i]["JustificacaoExtra"])))));
                        // When editing, the entry equal to the row's justification is selected; 0
                        // selects nothing.
                        if (Conversions.ToBoolean(Operators.AndObject(!(iCod == 0), Operators.CompareObjectEqual(RuntimeHelpers.GetObjectValue(iCod), dtbl_JustificacaoExtras.Rows[i]["JustificacaoExtra"], false))) == true)
                        {
                            //Se estiver a editar, procura a sua Justificacao e Pré definie para isso.
                            ((DropDownList)oRowGrelha.Cells[indexcpCodigoFalta].FindControl("dropJustificacaoExtra")).SelectedValue = Conversions.ToString(iCod);
                        }
                    }
                }
            }
        }
        catch (Exception e1)
        {
            // As in the extras list, the error text is shown without a colour change or an "Erro:"
            // prefix.
            lblMsg.Text = e1.Message;
            lblMsg.Visible = true;
        }
    }
}
