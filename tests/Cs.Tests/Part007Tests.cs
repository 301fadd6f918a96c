/*
 * Tests for the late-arrival rule grid of the absence page. Abrir seeds two rules, the absence
 * types, extra levels and justification they point to, and optionally a non-administrator with
 * per-option rights, then opens the page. Because grid rows are renamed on each bind, Nome looks
 * up a control's current posted name by row position before Lista reads it or Mudar posts it back.
 * Tests check the shown cells, the stored Atrasos rows and the permission warnings.
 */
using System.Collections.Generic;
using System.Linq;
using Harness;
using Xunit;

// faltas.aspx: the late-arrival rules (Atrasos) of the absence types.
public class Part007Tests
{
    /// <summary>
    /// Posted control names take the form grdDadosTabelaAtrasos$&lt;row&gt;$&lt;control&gt;, which
    /// is the pattern Nome matches.
    /// </summary>
    const string Grelha = "grdDadosTabelaAtrasos";

    // Rules for absences 10 (5 to 15 minutes late, extra level 1, 90 minutes a month, justification 1, active) and 11.
    // With rights: the administrator; otherwise employee 1's rows on options 54 (page) and 63 (lookup tables).
    static Browser Abrir(int alterar = -1, int apagar = -1, int alterarTabelas = -1, bool administrador = true)
    {
        Db.Reset();
        Db.Exec("Insert Into Faltas (CodigoFalta, Descricao) Values (10, 'Atraso leve'), (11, 'Atraso grave')");
        Db.Exec("Insert Into EspecialidadesEscaloes (Escalao, Descricao, Web) Values (1, 'Extra 50%', -1), (2, 'Extra 100%', -1)");
        Db.Exec("Insert Into JustificacaoExtras (JustificacaoExtra, Descricao) Values (1, 'Trabalho')");
        // Rule 10 stores CreditoMensal 90, which the grid shows as 1:30. Rule 11 is inactive and
        // has no extra, credit or justification.
        Db.Exec("Insert Into Atrasos (CodigoFalta, TipoAtraso, AtrasoDe, AtrasoAte, CodigoExtra, CreditoMensal, JustificacaoExtra, Activo, ArredondarPara)" +
            " Values (10, 1, '1899-12-30 00:05', '1899-12-30 00:15', 1, 90, 1, -1, '1899-12-30 00:30'), (11, 0, '1899-12-30 00:15', '1899-12-30 01:00', Null, Null, Null, 0, Null)");
        // Each right defaults to -1, and a test passes 0 to withdraw that one right from user 1.
        if (!administrador)
            Db.Exec("Update Utilizadores Set Administrador = 0; Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao, Alterar, Apagar) Values (1, 54, @p0, @p1), (1, 63, @p2, 0)",
                alterar, apagar, alterarTabelas);
        var b = new Browser();
        b.Get("faltas.aspx");
        return b;
    }

    // The name a control of the grid's row has on the page now (row ids change when the grid is bound again).
    static string Nome(Browser b, int linha, string controlo) =>
        System.Text.RegularExpressions.Regex.Matches(b.Html, "name=\"(" + Grelha + "\\$\\w+\\$" + controlo + ")\"")[linha].Groups[1].Value;

    static string Lista(Browser b, int linha, string lista) => b.FormFields()[Nome(b, linha, lista)];

    /// <summary>
    /// Posts back with the list as the event target and its new value, as a change of selection
    /// does.
    /// </summary>
    static void Mudar(Browser b, int linha, string lista, string valor) =>
        b.PostBack(Nome(b, linha, lista), new Dictionary<string, string> { { Nome(b, linha, lista), valor } });

    [Fact]
    public void Abre_e_lista_as_regras_com_listas_e_horas()
    {
        var b = Abrir();
        var regra = b.Rows(Grelha)[1];
        // Rule 10's row has 17 cells. Index 6 holds the monthly credit as hours (90 minutes gives
        // 1:30), and index 14 holds the rounding.
        Assert.Equal(17, regra.Count);
        Assert.Equal(new[] { "00:05", "00:15", "1:30", "00:30" }, new[] { regra[2], regra[3], regra[6], regra[14] });
        Assert.Equal(new[] { "1", "10", "1", "0", "1" },
            new[] { "dropTipoAtraso", "dropAtrasosFaltas", "dropExtras", "dropAtrasosAposFalta", "dropJustificacaoExtra" }.Select(l => Lista(b, 0, l)));
        // An unchecked checkbox posts no field, so only active rule 10 has its chkActivo in the
        // form.
        Assert.Equal(new[] { true, false }, new[] { 0, 1 }.Select(i => b.FormFields().ContainsKey(Nome(b, i, "chkActivo"))));
        Assert.Equal("11", Lista(b, 1, "dropAtrasosFaltas"));
    }

    [Fact]
    public void Abre_sem_direito_a_pagina_e_recusado()
    {
        Db.Reset();
        // Option 63 without option 54 is not enough to open the page, which answers 403.
        Db.Exec("Update Utilizadores Set Administrador = 0; Insert Into PermissoesUtilizador (NumeroEmpregado, Opcao) Values (1, 63)");
        var b = new Browser();
        b.Get("faltas.aspx");
        Assert.Equal(403, b.Status);
    }

    [Fact]
    public void Seleccionar_preenche_a_edicao()
    {
        var b = Abrir();
        b.PostBack(Grelha, eventArgument: "Select$0");
        var campos = b.FormFields();
        Assert.Equal(new[] { "10", "10", "00:05", "00:15", "00:30" },
            new[] { "txtCodigoAtrasos", "cboCodigoAtrasos", "txtAtrasoDe", "txtAtrasoAte", "txtArredondarPara" }.Select(c => campos[c]));
    }

    [Fact]
    public void Seleccionar_sem_alterar_avisa()
    {
        var b = Abrir(alterar: 0, administrador: false);
        b.PostBack(Grelha, eventArgument: "Select$0");
        Assert.Equal("Aviso: Não tem permissão para alterar dados.", b.Text("lblMsg"));
        // Without the change right the edit fields stay empty.
        Assert.Equal("", b.FormFields()["txtAtrasoDe"]);
    }

    [Fact]
    public void Mudar_falta_seguinte_e_extra_na_grelha_grava()
    {
        var b = Abrir();
        Mudar(b, 0, "dropAtrasosAposFalta", "11");
        Assert.Equal(11, Db.Scalar("Select AposCodigoFalta From Atrasos Where CodigoFalta = 10"));
        Mudar(b, 0, "dropExtras", "2");
        Assert.Equal(2, Db.Scalar("Select CodigoExtra From Atrasos Where CodigoFalta = 10"));
        Assert.Equal("2", Lista(b, 0, "dropExtras"));
        // Choosing 0 in the extras list stores NULL in place of a level.
        Mudar(b, 0, "dropExtras", "0");
        Assert.Null(Db.Scalar("Select CodigoExtra From Atrasos Where CodigoFalta = 10"));
    }

    [Fact]
    public void Mudar_na_grelha_sem_alterar_tabelas_avisa()
    {
        var b = Abrir(alterarTabelas: 0, administrador: false);
        Mudar(b, 0, "dropExtras", "2");
        Assert.Equal("Aviso: Não tem permissão para alterar faltas.", b.Text("lblMsg"));
        // The refused change leaves the stored CodigoExtra at 1.
        Assert.Equal(1, Db.Scalar("Select CodigoExtra From Atrasos Where CodigoFalta = 10"));
    }

    [Fact]
    public void Eliminar_apaga_a_regra_da_linha()
    {
        var b = Abrir();
        b.PostBack(Grelha, eventArgument: "Delete$1");
        Assert.Equal("10", Db.Scalar("Select string_agg(CodigoFalta::text, ',') From Atrasos"));
        // Delete$1 removes rule 11, leaving the header and one row.
        Assert.Equal(2, b.Rows(Grelha).Count);
    }

    [Fact]
    public void Eliminar_sem_apagar_avisa()
    {
        var b = Abrir(apagar: 0, administrador: false);
        b.PostBack(Grelha, eventArgument: "Delete$1");
        Assert.Equal("Aviso: Não tem permissão para eliminar dados.", b.Text("lblMsg"));
        // count(*) comes back as bigint, hence 2L.
        Assert.Equal(2L, Db.Scalar("Select count(*) From Atrasos"));
    }
}
