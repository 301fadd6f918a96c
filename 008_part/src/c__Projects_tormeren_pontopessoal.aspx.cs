/*
 * Declares the server controls of a Web Forms page class whose declaration is split across partial
 * parts, covering numbered groups 4 through 9. Each full group, 5 to 8, holds three labels, three
 * text boxes and five image buttons. Group 4 appears here only through its labels, and group 9
 * only through its first two buttons and the text box between them. Plain controls are stored in
 * fields. Every image button sits behind a virtual property whose setter moves its Click handler
 * from the previous instance to the new one. Assigning a property is therefore what connects each
 * button to its handler.
 */
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.SessionState;
using System.Data.SqlClient;


public partial class pontopessoal : System.Web.UI.Page
{
    /// <summary>
    /// Declared as a bare field, so no event is wired to it here; like every field in this class it
    /// holds null until something assigns it.
    /// </summary>
    protected global::System.Web.UI.WebControls.Label lblDataHoraDiaOriginal4;

    /// <summary>
    /// Groups 4 to 8 each repeat this pair, lblAlinharN followed by lblAlinharN_2, right after
    /// their lblDataHoraDiaOriginalN label.
    /// </summary>
    protected global::System.Web.UI.WebControls.Label lblAlinhar4;

    protected global::System.Web.UI.WebControls.Label lblAlinhar4_2;

    /// <summary>
    /// Declared between the group 4 labels and the group 5 buttons, with pnlEditDiaSub2 placed
    /// between groups 8 and 9; declaration order here does not decide which controls the panel
    /// contains.
    /// </summary>
    protected global::System.Web.UI.WebControls.Panel pnlEditDiaSub1;

    /// <summary>
    /// Private backing store, so code outside this class can only change the button through the
    /// property setter, which keeps the Click subscription in step with the stored instance.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnDiaMenosDia5;

    /// <summary>
    /// Virtual, so a derived page may override it; an override that never calls this setter skips
    /// the wiring below, and btnDiaMenosDia5_Click would then not run for that button.
    /// </summary>
    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMenosDia5
    {
        get { return _btnDiaMenosDia5; }
        // Order matters: unsubscribe from the old instance, replace the field, then subscribe the
        // new one. Example: assigning button A and then button B leaves the handler on B only.
        // Without the first step, a click on A would still run the handler.
        set
        {
            // Guards the first assignment, when the field still holds its default null, and any
            // reassignment made after null was stored.
            if (_btnDiaMenosDia5 != null)
            {
                _btnDiaMenosDia5.Click -= btnDiaMenosDia5_Click;
            }
            _btnDiaMenosDia5 = value;
            // Assigning null clears the field and skips this block, so the handler is left
            // attached to no button. Assigning the same instance twice removes it and then re-adds
            // it, so the handler still fires once per click rather than twice.
            if (_btnDiaMenosDia5 != null)
            {
                _btnDiaMenosDia5.Click += btnDiaMenosDia5_Click;
            }
        }
    }

    /// <summary>
    /// Declared between the btnDiaMenosDia5 and btnDiaMaisDia5 properties; any link between this
    /// box and those buttons lives in their Click handlers, not in this declaration.
    /// </summary>
    protected global::System.Web.UI.WebControls.TextBox txtDataProcDia5;

    private global::System.Web.UI.WebControls.ImageButton _btnDiaMaisDia5;

    /// <summary>
    /// Same setter pattern as btnDiaMenosDia5, but bound to btnDiaMaisDia5_Click; each button has
    /// its own handler, so the two subscriptions never interfere.
    /// </summary>
    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMaisDia5
    {
        get { return _btnDiaMaisDia5; }
        set
        {
            if (_btnDiaMaisDia5 != null)
            {
                _btnDiaMaisDia5.Click -= btnDiaMaisDia5_Click;
            }
            _btnDiaMaisDia5 = value;
            if (_btnDiaMaisDia5 != null)
            {
                _btnDiaMaisDia5.Click += btnDiaMaisDia5_Click;
            }
        }
    }

    /// <summary>
    /// Plain field with no events hooked here, unlike the image buttons around it; the same holds
    /// for txtHoraDia5 below.
    /// </summary>
    protected global::System.Web.UI.WebControls.TextBox txtDataDia5;

    protected global::System.Web.UI.WebControls.TextBox txtHoraDia5;

    /// <summary>
    /// Each handler name is the property name plus _Click, and the setter refers to it directly, so
    /// renaming a handler without updating its setter stops the class from compiling.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnAlterarRegistoDia5;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnAlterarRegistoDia5
    {
        get { return _btnAlterarRegistoDia5; }
        set
        {
            if (_btnAlterarRegistoDia5 != null)
            {
                _btnAlterarRegistoDia5.Click -= btnAlterarRegistoDia5_Click;
            }
            _btnAlterarRegistoDia5 = value;
            if (_btnAlterarRegistoDia5 != null)
            {
                _btnAlterarRegistoDia5.Click += btnAlterarRegistoDia5_Click;
            }
        }
    }

    /// <summary>
    /// Same detach-then-attach setter as the buttons above, tied to btnGravarDia5_Click.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnGravarDia5;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnGravarDia5
    {
        get { return _btnGravarDia5; }
        set
        {
            if (_btnGravarDia5 != null)
            {
                _btnGravarDia5.Click -= btnGravarDia5_Click;
            }
            _btnGravarDia5 = value;
            if (_btnGravarDia5 != null)
            {
                _btnGravarDia5.Click += btnGravarDia5_Click;
            }
        }
    }

    /// <summary>
    /// To add another button, copy the whole field-plus-property pair rather than just a field; a
    /// bare field would never get its handler subscribed.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnEliminarDia5;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnEliminarDia5
    {
        get { return _btnEliminarDia5; }
        set
        {
            if (_btnEliminarDia5 != null)
            {
                _btnEliminarDia5.Click -= btnEliminarDia5_Click;
            }
            _btnEliminarDia5 = value;
            if (_btnEliminarDia5 != null)
            {
                _btnEliminarDia5.Click += btnEliminarDia5_Click;
            }
        }
    }

    /// <summary>
    /// Last of the five group 5 buttons; after it come the group 5 labels, just as the group 4
    /// labels precede pnlEditDiaSub1.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnAnularAlteracaoDia5;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnAnularAlteracaoDia5
    {
        get { return _btnAnularAlteracaoDia5; }
        set
        {
            if (_btnAnularAlteracaoDia5 != null)
            {
                _btnAnularAlteracaoDia5.Click -= btnAnularAlteracaoDia5_Click;
            }
            _btnAnularAlteracaoDia5 = value;
            if (_btnAnularAlteracaoDia5 != null)
            {
                _btnAnularAlteracaoDia5.Click += btnAnularAlteracaoDia5_Click;
            }
        }
    }

    /// <summary>
    /// Group labels follow their buttons, so within each group the list reads buttons and text
    /// boxes first and labels last.
    /// </summary>
    protected global::System.Web.UI.WebControls.Label lblDataHoraDiaOriginal5;

    protected global::System.Web.UI.WebControls.Label lblAlinhar5;

    protected global::System.Web.UI.WebControls.Label lblAlinhar5_2;

    /// <summary>
    /// Group 6 starts here and repeats group 5 member for member, with every name ending in 6 and
    /// each property wired to the matching handler ending in Dia6_Click.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnDiaMenosDia6;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMenosDia6
    {
        get { return _btnDiaMenosDia6; }
        set
        {
            if (_btnDiaMenosDia6 != null)
            {
                _btnDiaMenosDia6.Click -= btnDiaMenosDia6_Click;
            }
            _btnDiaMenosDia6 = value;
            if (_btnDiaMenosDia6 != null)
            {
                _btnDiaMenosDia6.Click += btnDiaMenosDia6_Click;
            }
        }
    }

    /// <summary>
    /// Counterpart of txtDataProcDia5, sitting between the two day-step buttons of group 6.
    /// </summary>
    protected global::System.Web.UI.WebControls.TextBox txtDataProcDia6;

    private global::System.Web.UI.WebControls.ImageButton _btnDiaMaisDia6;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMaisDia6
    {
        get { return _btnDiaMaisDia6; }
        set
        {
            if (_btnDiaMaisDia6 != null)
            {
                _btnDiaMaisDia6.Click -= btnDiaMaisDia6_Click;
            }
            _btnDiaMaisDia6 = value;
            if (_btnDiaMaisDia6 != null)
            {
                _btnDiaMaisDia6.Click += btnDiaMaisDia6_Click;
            }
        }
    }

    /// <summary>
    /// Counterpart of txtDataDia5; as with every text box here, nothing in this declaration reacts
    /// to its changes.
    /// </summary>
    protected global::System.Web.UI.WebControls.TextBox txtDataDia6;

    protected global::System.Web.UI.WebControls.TextBox txtHoraDia6;

    private global::System.Web.UI.WebControls.ImageButton _btnAlterarRegistoDia6;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnAlterarRegistoDia6
    {
        get { return _btnAlterarRegistoDia6; }
        set
        {
            if (_btnAlterarRegistoDia6 != null)
            {
                _btnAlterarRegistoDia6.Click -= btnAlterarRegistoDia6_Click;
            }
            _btnAlterarRegistoDia6 = value;
            if (_btnAlterarRegistoDia6 != null)
            {
                _btnAlterarRegistoDia6.Click += btnAlterarRegistoDia6_Click;
            }
        }
    }

    private global::System.Web.UI.WebControls.ImageButton _btnGravarDia6;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnGravarDia6
    {
        get { return _btnGravarDia6; }
        set
        {
            if (_btnGravarDia6 != null)
            {
                _btnGravarDia6.Click -= btnGravarDia6_Click;
            }
            _btnGravarDia6 = value;
            if (_btnGravarDia6 != null)
            {
                _btnGravarDia6.Click += btnGravarDia6_Click;
            }
        }
    }

    private global::System.Web.UI.WebControls.ImageButton _btnEliminarDia6;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnEliminarDia6
    {
        get { return _btnEliminarDia6; }
        set
        {
            if (_btnEliminarDia6 != null)
            {
                _btnEliminarDia6.Click -= btnEliminarDia6_Click;
            }
            _btnEliminarDia6 = value;
            if (_btnEliminarDia6 != null)
            {
                _btnEliminarDia6.Click += btnEliminarDia6_Click;
            }
        }
    }

    private global::System.Web.UI.WebControls.ImageButton _btnAnularAlteracaoDia6;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnAnularAlteracaoDia6
    {
        get { return _btnAnularAlteracaoDia6; }
        set
        {
            if (_btnAnularAlteracaoDia6 != null)
            {
                _btnAnularAlteracaoDia6.Click -= btnAnularAlteracaoDia6_Click;
            }
            _btnAnularAlteracaoDia6 = value;
            if (_btnAnularAlteracaoDia6 != null)
            {
                _btnAnularAlteracaoDia6.Click += btnAnularAlteracaoDia6_Click;
            }
        }
    }

    /// <summary>
    /// Closing labels of group 6, in the same three-label order used by every full group.
    /// </summary>
    protected global::System.Web.UI.WebControls.Label lblDataHoraDiaOriginal6;

    protected global::System.Web.UI.WebControls.Label lblAlinhar6;

    protected global::System.Web.UI.WebControls.Label lblAlinhar6_2;

    /// <summary>
    /// Group 7 begins with the same layout as groups 5 and 6, each property bound to a handler
    /// ending in Dia7_Click.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnDiaMenosDia7;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMenosDia7
    {
        get { return _btnDiaMenosDia7; }
        set
        {
            if (_btnDiaMenosDia7 != null)
            {
                _btnDiaMenosDia7.Click -= btnDiaMenosDia7_Click;
            }
            _btnDiaMenosDia7 = value;
            if (_btnDiaMenosDia7 != null)
            {
                _btnDiaMenosDia7.Click += btnDiaMenosDia7_Click;
            }
        }
    }

    protected global::System.Web.UI.WebControls.TextBox txtDataProcDia7;

    private global::System.Web.UI.WebControls.ImageButton _btnDiaMaisDia7;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMaisDia7
    {
        get { return _btnDiaMaisDia7; }
        set
        {
            if (_btnDiaMaisDia7 != null)
            {
                _btnDiaMaisDia7.Click -= btnDiaMaisDia7_Click;
            }
            _btnDiaMaisDia7 = value;
            if (_btnDiaMaisDia7 != null)
            {
                _btnDiaMaisDia7.Click += btnDiaMaisDia7_Click;
            }
        }
    }

    protected global::System.Web.UI.WebControls.TextBox txtDataDia7;

    protected global::System.Web.UI.WebControls.TextBox txtHoraDia7;

    private global::System.Web.UI.WebControls.ImageButton _btnAlterarRegistoDia7;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnAlterarRegistoDia7
    {
        get { return _btnAlterarRegistoDia7; }
        set
        {
            if (_btnAlterarRegistoDia7 != null)
            {
                _btnAlterarRegistoDia7.Click -= btnAlterarRegistoDia7_Click;
            }
            _btnAlterarRegistoDia7 = value;
            if (_btnAlterarRegistoDia7 != null)
            {
                _btnAlterarRegistoDia7.Click += btnAlterarRegistoDia7_Click;
            }
        }
    }

    private global::System.Web.UI.WebControls.ImageButton _btnGravarDia7;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnGravarDia7
    {
        get { return _btnGravarDia7; }
        set
        {
            if (_btnGravarDia7 != null)
            {
                _btnGravarDia7.Click -= btnGravarDia7_Click;
            }
            _btnGravarDia7 = value;
            if (_btnGravarDia7 != null)
            {
                _btnGravarDia7.Click += btnGravarDia7_Click;
            }
        }
    }

    private global::System.Web.UI.WebControls.ImageButton _btnEliminarDia7;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnEliminarDia7
    {
        get { return _btnEliminarDia7; }
        set
        {
            if (_btnEliminarDia7 != null)
            {
                _btnEliminarDia7.Click -= btnEliminarDia7_Click;
            }
            _btnEliminarDia7 = value;
            if (_btnEliminarDia7 != null)
            {
                _btnEliminarDia7.Click += btnEliminarDia7_Click;
            }
        }
    }

    private global::System.Web.UI.WebControls.ImageButton _btnAnularAlteracaoDia7;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnAnularAlteracaoDia7
    {
        get { return _btnAnularAlteracaoDia7; }
        set
        {
            if (_btnAnularAlteracaoDia7 != null)
            {
                _btnAnularAlteracaoDia7.Click -= btnAnularAlteracaoDia7_Click;
            }
            _btnAnularAlteracaoDia7 = value;
            if (_btnAnularAlteracaoDia7 != null)
            {
                _btnAnularAlteracaoDia7.Click += btnAnularAlteracaoDia7_Click;
            }
        }
    }

    /// <summary>
    /// Closing labels of group 7; group 8 follows with the identical pattern.
    /// </summary>
    protected global::System.Web.UI.WebControls.Label lblDataHoraDiaOriginal7;

    protected global::System.Web.UI.WebControls.Label lblAlinhar7;

    protected global::System.Web.UI.WebControls.Label lblAlinhar7_2;

    /// <summary>
    /// Group 8 begins; its five buttons and three text boxes mirror the earlier groups, with
    /// handlers ending in Dia8_Click.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnDiaMenosDia8;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMenosDia8
    {
        get { return _btnDiaMenosDia8; }
        set
        {
            if (_btnDiaMenosDia8 != null)
            {
                _btnDiaMenosDia8.Click -= btnDiaMenosDia8_Click;
            }
            _btnDiaMenosDia8 = value;
            if (_btnDiaMenosDia8 != null)
            {
                _btnDiaMenosDia8.Click += btnDiaMenosDia8_Click;
            }
        }
    }

    protected global::System.Web.UI.WebControls.TextBox txtDataProcDia8;

    private global::System.Web.UI.WebControls.ImageButton _btnDiaMaisDia8;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMaisDia8
    {
        get { return _btnDiaMaisDia8; }
        set
        {
            if (_btnDiaMaisDia8 != null)
            {
                _btnDiaMaisDia8.Click -= btnDiaMaisDia8_Click;
            }
            _btnDiaMaisDia8 = value;
            if (_btnDiaMaisDia8 != null)
            {
                _btnDiaMaisDia8.Click += btnDiaMaisDia8_Click;
            }
        }
    }

    protected global::System.Web.UI.WebControls.TextBox txtDataDia8;

    protected global::System.Web.UI.WebControls.TextBox txtHoraDia8;

    private global::System.Web.UI.WebControls.ImageButton _btnAlterarRegistoDia8;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnAlterarRegistoDia8
    {
        get { return _btnAlterarRegistoDia8; }
        set
        {
            if (_btnAlterarRegistoDia8 != null)
            {
                _btnAlterarRegistoDia8.Click -= btnAlterarRegistoDia8_Click;
            }
            _btnAlterarRegistoDia8 = value;
            if (_btnAlterarRegistoDia8 != null)
            {
                _btnAlterarRegistoDia8.Click += btnAlterarRegistoDia8_Click;
            }
        }
    }

    private global::System.Web.UI.WebControls.ImageButton _btnGravarDia8;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnGravarDia8
    {
        get { return _btnGravarDia8; }
        set
        {
            if (_btnGravarDia8 != null)
            {
                _btnGravarDia8.Click -= btnGravarDia8_Click;
            }
            _btnGravarDia8 = value;
            if (_btnGravarDia8 != null)
            {
                _btnGravarDia8.Click += btnGravarDia8_Click;
            }
        }
    }

    private global::System.Web.UI.WebControls.ImageButton _btnEliminarDia8;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnEliminarDia8
    {
        get { return _btnEliminarDia8; }
        set
        {
            if (_btnEliminarDia8 != null)
            {
                _btnEliminarDia8.Click -= btnEliminarDia8_Click;
            }
            _btnEliminarDia8 = value;
            if (_btnEliminarDia8 != null)
            {
                _btnEliminarDia8.Click += btnEliminarDia8_Click;
            }
        }
    }

    private global::System.Web.UI.WebControls.ImageButton _btnAnularAlteracaoDia8;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnAnularAlteracaoDia8
    {
        get { return _btnAnularAlteracaoDia8; }
        set
        {
            if (_btnAnularAlteracaoDia8 != null)
            {
                _btnAnularAlteracaoDia8.Click -= btnAnularAlteracaoDia8_Click;
            }
            _btnAnularAlteracaoDia8 = value;
            if (_btnAnularAlteracaoDia8 != null)
            {
                _btnAnularAlteracaoDia8.Click += btnAnularAlteracaoDia8_Click;
            }
        }
    }

    /// <summary>
    /// Closing labels of group 8, after which pnlEditDiaSub2 separates it from group 9.
    /// </summary>
    protected global::System.Web.UI.WebControls.Label lblDataHoraDiaOriginal8;

    protected global::System.Web.UI.WebControls.Label lblAlinhar8;

    protected global::System.Web.UI.WebControls.Label lblAlinhar8_2;

    /// <summary>
    /// Second panel field; like pnlEditDiaSub1, it is a bare field with no wiring.
    /// </summary>
    protected global::System.Web.UI.WebControls.Panel pnlEditDiaSub2;

    /// <summary>
    /// Group 9 begins with the same minus-button property, bound to btnDiaMenosDia9_Click.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnDiaMenosDia9;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMenosDia9
    {
        get { return _btnDiaMenosDia9; }
        set
        {
            if (_btnDiaMenosDia9 != null)
            {
                _btnDiaMenosDia9.Click -= btnDiaMenosDia9_Click;
            }
            _btnDiaMenosDia9 = value;
            if (_btnDiaMenosDia9 != null)
            {
                _btnDiaMenosDia9.Click += btnDiaMenosDia9_Click;
            }
        }
    }

    /// <summary>
    /// Counterpart of txtDataProcDia5 for group 9, placed between its minus and plus buttons.
    /// </summary>
    protected global::System.Web.UI.WebControls.TextBox txtDataProcDia9;

    /// <summary>
    /// ImageButton.Click is an ImageClickEventHandler, so btnDiaMaisDia9_Click and every other
    /// handler wired in these setters must take an object and an ImageClickEventArgs for the += and
    /// -= lines to compile.
    /// </summary>
    private global::System.Web.UI.WebControls.ImageButton _btnDiaMaisDia9;

    protected virtual global::System.Web.UI.WebControls.ImageButton btnDiaMaisDia9
    {
        get { return _btnDiaMaisDia9; }
        set
        {
            if (_btnDiaMaisDia9 != null)
            {
                _btnDiaMaisDia9.Click -= btnDiaMaisDia9_Click;
            }
            _btnDiaMaisDia9 = value;
            if (_btnDiaMaisDia9 != null)
            {
                _btnDiaMaisDia9.Click += btnDiaMaisDia9_Click;
            }
        }
    }
}
