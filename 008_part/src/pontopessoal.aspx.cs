/*
 * Holds the server controls of the pontopessoal page behind protected virtual properties, each
 * backed by a like-named field with a leading underscore. TextBox, Label, FileUpload and Panel
 * properties just store the reference. Each ImageButton property and the LinkButton property also
 * move this page's matching _Click handler from the control being replaced to the new one, so each
 * property keeps its handler subscribed once on its current control. Every setter locks on the
 * page instance and no getter locks. Controls fall into a notes-editing group and sets suffixed
 * Dia1 to Dia4, each set with its own fields and handlers, so changing one set's control leaves
 * the others untouched.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.Common;
using System.Data.OleDb;

public partial class pontopessoal : System.Web.UI.Page 
{
    /// <summary>
    /// Pass-through property: the setter only stores the TextBox, so replacing it attaches no
    /// events, and a null value is kept as null.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtEditNotasPonto {
        get {
            // Reads the field into a local and returns it without taking the setter's lock; a
            // reference read is atomic, so a get that overlaps a set returns either the old or the
            // new control, never a torn value.
            System.Web.UI.WebControls.TextBox e = _txtEditNotasPonto;
            return e;
        }
        // Synchronized on an instance accessor makes the runtime lock on this page object for the
        // whole setter body, so two setters called on the same page run one after the other, and
        // other code locking on the same page object waits for them.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            // Stores whatever is passed, including null; every property in this class keeps its
            // value in the field named with a leading underscore, so txtEditNotasPonto lives in
            // _txtEditNotasPonto.
            _txtEditNotasPonto = value;
        }
    }
    
    /// <summary>
    /// Keeps btnEditNotasGravarJustificacaoExtras_Click subscribed on whichever ImageButton is
    /// current. Trace: assign button A and A gets one handler; assign B and the setter removes it
    /// from A (A now 0) and adds it to B (B now 1); assign null and B drops to 0 with nothing
    /// added.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnEditNotasGravarJustificacaoExtras {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnEditNotasGravarJustificacaoExtras;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            // Checked before touching Click because reading an event through a null reference
            // throws NullReferenceException; on the first assignment the field is still null, so
            // this branch is skipped and only the add below runs.
            if ((_btnEditNotasGravarJustificacaoExtras != null)) {
                // A new delegate is built just to remove, which works because delegate equality
                // compares target and method, not object identity; the handler must match
                // ImageClickEventHandler, taking object and ImageClickEventArgs, or this line does
                // not compile.
                _btnEditNotasGravarJustificacaoExtras.Click -= new System.Web.UI.ImageClickEventHandler(this.btnEditNotasGravarJustificacaoExtras_Click);
            }
            // The old handler must be removed before this store, since overwriting the field loses
            // the only reference this setter has to the old control, and its subscription could
            // then no longer be undone here.
            _btnEditNotasGravarJustificacaoExtras = value;
            if ((_btnEditNotasGravarJustificacaoExtras != null)) {
                // Subscribing stores a delegate that targets this page in the button's event list,
                // so the button holds a reference to the page for as long as it stays subscribed;
                // the removal step is what breaks that link when the button is replaced.
                _btnEditNotasGravarJustificacaoExtras.Click += new System.Web.UI.ImageClickEventHandler(this.btnEditNotasGravarJustificacaoExtras_Click);
            }
        }
    }
    
    /// <summary>
    /// Wires btnEditNotasBaixarPdf_Click the same way. Because the property is virtual, a derived
    /// class overriding the setter without these steps would store the control but leave its clicks
    /// without this handler.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnEditNotasBaixarPdf {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnEditNotasBaixarPdf;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnEditNotasBaixarPdf != null)) {
                // ImageClickEventArgs gives the handler the X and Y of the click within the image,
                // which the plain EventArgs of the LinkButton below does not.
                _btnEditNotasBaixarPdf.Click -= new System.Web.UI.ImageClickEventHandler(this.btnEditNotasBaixarPdf_Click);
            }
            _btnEditNotasBaixarPdf = value;
            if ((_btnEditNotasBaixarPdf != null)) {
                _btnEditNotasBaixarPdf.Click += new System.Web.UI.ImageClickEventHandler(this.btnEditNotasBaixarPdf_Click);
            }
        }
    }
    
    /// <summary>
    /// Bound to btnEditNotasEliminarPdf_Click alone; each property adds and removes only its own
    /// handler, so swapping this button never touches the subscription held through
    /// btnEditNotasBaixarPdf.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnEditNotasEliminarPdf {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnEditNotasEliminarPdf;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnEditNotasEliminarPdf != null)) {
                _btnEditNotasEliminarPdf.Click -= new System.Web.UI.ImageClickEventHandler(this.btnEditNotasEliminarPdf_Click);
            }
            _btnEditNotasEliminarPdf = value;
            if ((_btnEditNotasEliminarPdf != null)) {
                // Adding after the remove keeps the count right when the same instance is assigned
                // again: the remove takes it from one to zero and this add brings it back to one,
                // never two.
                _btnEditNotasEliminarPdf.Click += new System.Web.UI.ImageClickEventHandler(this.btnEditNotasEliminarPdf_Click);
            }
        }
    }
    
    /// <summary>
    /// The one LinkButton here raises Click as a plain EventHandler, so
    /// lnkEditGravarNotasPonto_Click takes object and EventArgs; the null-guarded remove, store and
    /// add follow the same order as for the image buttons.
    /// </summary>
    protected virtual System.Web.UI.WebControls.LinkButton lnkEditGravarNotasPonto {
        get {
            System.Web.UI.WebControls.LinkButton e = _lnkEditGravarNotasPonto;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_lnkEditGravarNotasPonto != null)) {
                // If this handler is not in the control's list, removal leaves the event unchanged
                // and does not throw, so unhooking a control that was never subscribed is
                // harmless.
                _lnkEditGravarNotasPonto.Click -= new System.EventHandler(this.lnkEditGravarNotasPonto_Click);
            }
            _lnkEditGravarNotasPonto = value;
            if ((_lnkEditGravarNotasPonto != null)) {
                _lnkEditGravarNotasPonto.Click += new System.EventHandler(this.lnkEditGravarNotasPonto_Click);
            }
        }
    }
    
    /// <summary>
    /// Label whose name refers to FileUploadEditNotasPonto below; the two are separate properties
    /// with separate fields, and nothing here keeps them in step.
    /// </summary>
    protected virtual System.Web.UI.WebControls.Label RotuloFileUploadEditNotasPonto {
        get {
            System.Web.UI.WebControls.Label e = _RotuloFileUploadEditNotasPonto;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _RotuloFileUploadEditNotasPonto = value;
        }
    }
    
    /// <summary>
    /// Stores the FileUpload with no event wiring; the backing field starts as null, so this getter
    /// returns null until something assigns the control.
    /// </summary>
    protected virtual System.Web.UI.WebControls.FileUpload FileUploadEditNotasPonto {
        get {
            System.Web.UI.WebControls.FileUpload e = _FileUploadEditNotasPonto;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _FileUploadEditNotasPonto = value;
        }
    }
    
    /// <summary>
    /// Panel reference only; its setter still takes the page lock even though there is no event to
    /// move.
    /// </summary>
    protected virtual System.Web.UI.WebControls.Panel pnlEditNotasPonto {
        get {
            System.Web.UI.WebControls.Panel e = _pnlEditNotasPonto;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _pnlEditNotasPonto = value;
        }
    }
    
    /// <summary>
    /// btnDiaMenosDia1 opens the Dia1 set and is wired to btnDiaMenosDia1_Click; it is declared
    /// with btnDiaMaisDia1 around txtDataProcDia1, and neither button's setter reads or changes
    /// that text box.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnDiaMenosDia1 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnDiaMenosDia1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnDiaMenosDia1 != null)) {
                // The guard is per property: the same ImageButton placed in both btnDiaMenosDia1
                // and btnDiaMaisDia1 would carry both handlers, and clearing one of the two
                // properties removes only its own.
                _btnDiaMenosDia1.Click -= new System.Web.UI.ImageClickEventHandler(this.btnDiaMenosDia1_Click);
            }
            _btnDiaMenosDia1 = value;
            if ((_btnDiaMenosDia1 != null)) {
                _btnDiaMenosDia1.Click += new System.Web.UI.ImageClickEventHandler(this.btnDiaMenosDia1_Click);
            }
        }
    }
    
    /// <summary>
    /// Plain storage for the Dia1 text box declared between the two day buttons; no event of it is
    /// wired in this class.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtDataProcDia1 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtDataProcDia1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtDataProcDia1 = value;
        }
    }
    
    /// <summary>
    /// Wired to btnDiaMaisDia1_Click, a different method from the minus button's, so the two
    /// buttons' clicks reach separate handlers even though their setters share one shape.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnDiaMaisDia1 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnDiaMaisDia1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnDiaMaisDia1 != null)) {
                _btnDiaMaisDia1.Click -= new System.Web.UI.ImageClickEventHandler(this.btnDiaMaisDia1_Click);
            }
            _btnDiaMaisDia1 = value;
            if ((_btnDiaMaisDia1 != null)) {
                _btnDiaMaisDia1.Click += new System.Web.UI.ImageClickEventHandler(this.btnDiaMaisDia1_Click);
            }
        }
    }

    /// <summary>
    /// txtDataDia1 and txtHoraDia1 are distinct TextBoxes stored independently; these accessors
    /// neither check their text nor combine the two values.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtDataDia1 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtDataDia1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtDataDia1 = value;
        }
    }
    
    /// <summary>
    /// No TextChanged or other event is attached, so edits typed into this box raise nothing that
    /// this class subscribes to.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtHoraDia1 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtHoraDia1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtHoraDia1 = value;
        }
    }
    
    /// <summary>
    /// Hooks btnAlterarRegistoDia1_Click. The Dia1 buttons AlterarRegisto, Gravar, Eliminar and
    /// AnularAlteracao each have their own handler, so any of them can be swapped without affecting
    /// the rest.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnAlterarRegistoDia1 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnAlterarRegistoDia1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            // The setter compares against the field itself, not the virtual getter, so a derived
            // getter override cannot change which control gets unhooked here.
            if ((_btnAlterarRegistoDia1 != null)) {
                _btnAlterarRegistoDia1.Click -= new System.Web.UI.ImageClickEventHandler(this.btnAlterarRegistoDia1_Click);
            }
            _btnAlterarRegistoDia1 = value;
            if ((_btnAlterarRegistoDia1 != null)) {
                _btnAlterarRegistoDia1.Click += new System.Web.UI.ImageClickEventHandler(this.btnAlterarRegistoDia1_Click);
            }
        }
    }
    
    /// <summary>
    /// btnGravarDia1_Click is attached here; because the setter runs under the page lock, an
    /// assignment of btnEliminarDia1 from another thread waits until this remove, store and add
    /// complete.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnGravarDia1 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnGravarDia1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnGravarDia1 != null)) {
                _btnGravarDia1.Click -= new System.Web.UI.ImageClickEventHandler(this.btnGravarDia1_Click);
            }
            _btnGravarDia1 = value;
            if ((_btnGravarDia1 != null)) {
                _btnGravarDia1.Click += new System.Web.UI.ImageClickEventHandler(this.btnGravarDia1_Click);
            }
        }
    }
    
    /// <summary>
    /// Hooks btnEliminarDia1_Click; on a null assignment the previous button is left without this
    /// handler and the getter returns null afterwards.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnEliminarDia1 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnEliminarDia1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnEliminarDia1 != null)) {
                _btnEliminarDia1.Click -= new System.Web.UI.ImageClickEventHandler(this.btnEliminarDia1_Click);
            }
            _btnEliminarDia1 = value;
            if ((_btnEliminarDia1 != null)) {
                _btnEliminarDia1.Click += new System.Web.UI.ImageClickEventHandler(this.btnEliminarDia1_Click);
            }
        }
    }
    
    /// <summary>
    /// Last Dia1 button, wired to btnAnularAlteracaoDia1_Click with the same null-guarded steps;
    /// the labels that follow in the set carry no events.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnAnularAlteracaoDia1 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnAnularAlteracaoDia1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnAnularAlteracaoDia1 != null)) {
                _btnAnularAlteracaoDia1.Click -= new System.Web.UI.ImageClickEventHandler(this.btnAnularAlteracaoDia1_Click);
            }
            _btnAnularAlteracaoDia1 = value;
            if ((_btnAnularAlteracaoDia1 != null)) {
                _btnAnularAlteracaoDia1.Click += new System.Web.UI.ImageClickEventHandler(this.btnAnularAlteracaoDia1_Click);
            }
        }
    }
    
    /// <summary>
    /// Stores the Dia1 label named DataHoraDiaOriginal; no accessor here writes its Text or copies
    /// txtDataDia1 or txtHoraDia1 into it.
    /// </summary>
    protected virtual System.Web.UI.WebControls.Label lblDataHoraDiaOriginal1 {
        get {
            System.Web.UI.WebControls.Label e = _lblDataHoraDiaOriginal1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _lblDataHoraDiaOriginal1 = value;
        }
    }
    
    /// <summary>
    /// lblAlinhar1 and lblAlinhar1_2 are two separate labels with fields _lblAlinhar1 and
    /// _lblAlinhar1_2; assigning one does not change the other.
    /// </summary>
    protected virtual System.Web.UI.WebControls.Label lblAlinhar1 {
        get {
            System.Web.UI.WebControls.Label e = _lblAlinhar1;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _lblAlinhar1 = value;
        }
    }
    
    protected virtual System.Web.UI.WebControls.Label lblAlinhar1_2 {
        get {
            System.Web.UI.WebControls.Label e = _lblAlinhar1_2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _lblAlinhar1_2 = value;
        }
    }
    
    /// <summary>
    /// The Dia2 set repeats the Dia1 members with their own fields and handlers, such as
    /// btnDiaMenosDia2_Click here, so assigning a Dia2 control leaves every Dia1 subscription as it
    /// was.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnDiaMenosDia2 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnDiaMenosDia2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnDiaMenosDia2 != null)) {
                _btnDiaMenosDia2.Click -= new System.Web.UI.ImageClickEventHandler(this.btnDiaMenosDia2_Click);
            }
            _btnDiaMenosDia2 = value;
            if ((_btnDiaMenosDia2 != null)) {
                _btnDiaMenosDia2.Click += new System.Web.UI.ImageClickEventHandler(this.btnDiaMenosDia2_Click);
            }
        }
    }
    
    /// <summary>
    /// Stores the Dia2 counterpart of txtDataProcDia1 in its own field _txtDataProcDia2.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtDataProcDia2 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtDataProcDia2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtDataProcDia2 = value;
        }
    }
    
    /// <summary>
    /// btnDiaMaisDia2_Click is subscribed here; handlers are named per set number, so a Dia2 click
    /// never reaches btnDiaMaisDia1_Click through this property.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnDiaMaisDia2 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnDiaMaisDia2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnDiaMaisDia2 != null)) {
                _btnDiaMaisDia2.Click -= new System.Web.UI.ImageClickEventHandler(this.btnDiaMaisDia2_Click);
            }
            _btnDiaMaisDia2 = value;
            if ((_btnDiaMaisDia2 != null)) {
                _btnDiaMaisDia2.Click += new System.Web.UI.ImageClickEventHandler(this.btnDiaMaisDia2_Click);
            }
        }
    }

    /// <summary>
    /// txtDataDia2 is stored with no checks, so an empty or null value is kept exactly as given.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtDataDia2 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtDataDia2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtDataDia2 = value;
        }
    }
    
    /// <summary>
    /// txtHoraDia2, like txtDataDia2, is independent storage whose setter moves no events.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtHoraDia2 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtHoraDia2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtHoraDia2 = value;
        }
    }
    
    /// <summary>
    /// Wires btnAlterarRegistoDia2_Click; replacing the Dia2 button unhooks only this handler from
    /// the old control and leaves any other subscriptions on it in place.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnAlterarRegistoDia2 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnAlterarRegistoDia2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnAlterarRegistoDia2 != null)) {
                _btnAlterarRegistoDia2.Click -= new System.Web.UI.ImageClickEventHandler(this.btnAlterarRegistoDia2_Click);
            }
            _btnAlterarRegistoDia2 = value;
            if ((_btnAlterarRegistoDia2 != null)) {
                _btnAlterarRegistoDia2.Click += new System.Web.UI.ImageClickEventHandler(this.btnAlterarRegistoDia2_Click);
            }
        }
    }
    
    /// <summary>
    /// With a null old value only the add runs, and with a null new value only the remove runs, so
    /// both first assignment and clearing go through the same setter.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnGravarDia2 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnGravarDia2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnGravarDia2 != null)) {
                _btnGravarDia2.Click -= new System.Web.UI.ImageClickEventHandler(this.btnGravarDia2_Click);
            }
            _btnGravarDia2 = value;
            if ((_btnGravarDia2 != null)) {
                _btnGravarDia2.Click += new System.Web.UI.ImageClickEventHandler(this.btnGravarDia2_Click);
            }
        }
    }
    
    /// <summary>
    /// btnEliminarDia2_Click moves with the control; the delegate built for removal equals the one
    /// built for adding because both target this page and the same method.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnEliminarDia2 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnEliminarDia2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnEliminarDia2 != null)) {
                _btnEliminarDia2.Click -= new System.Web.UI.ImageClickEventHandler(this.btnEliminarDia2_Click);
            }
            _btnEliminarDia2 = value;
            if ((_btnEliminarDia2 != null)) {
                _btnEliminarDia2.Click += new System.Web.UI.ImageClickEventHandler(this.btnEliminarDia2_Click);
            }
        }
    }
    
    /// <summary>
    /// Wires btnAnularAlteracaoDia2_Click with the same remove, store and add order that keeps one
    /// live subscription per property.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnAnularAlteracaoDia2 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnAnularAlteracaoDia2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnAnularAlteracaoDia2 != null)) {
                _btnAnularAlteracaoDia2.Click -= new System.Web.UI.ImageClickEventHandler(this.btnAnularAlteracaoDia2_Click);
            }
            _btnAnularAlteracaoDia2 = value;
            if ((_btnAnularAlteracaoDia2 != null)) {
                _btnAnularAlteracaoDia2.Click += new System.Web.UI.ImageClickEventHandler(this.btnAnularAlteracaoDia2_Click);
            }
        }
    }
    
    /// <summary>
    /// Dia2 label named DataHoraDiaOriginal, held in _lblDataHoraDiaOriginal2 with no events.
    /// </summary>
    protected virtual System.Web.UI.WebControls.Label lblDataHoraDiaOriginal2 {
        get {
            System.Web.UI.WebControls.Label e = _lblDataHoraDiaOriginal2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _lblDataHoraDiaOriginal2 = value;
        }
    }
    
    /// <summary>
    /// lblAlinhar2 and lblAlinhar2_2 mirror the two Dia1 labels, each in its own field.
    /// </summary>
    protected virtual System.Web.UI.WebControls.Label lblAlinhar2 {
        get {
            System.Web.UI.WebControls.Label e = _lblAlinhar2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _lblAlinhar2 = value;
        }
    }
    
    protected virtual System.Web.UI.WebControls.Label lblAlinhar2_2 {
        get {
            System.Web.UI.WebControls.Label e = _lblAlinhar2_2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _lblAlinhar2_2 = value;
        }
    }
    
    /// <summary>
    /// The Dia3 set begins with btnDiaMenosDia3_Click and follows the Dia1 layout member for
    /// member, again with separate fields and handlers.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnDiaMenosDia3 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnDiaMenosDia3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnDiaMenosDia3 != null)) {
                _btnDiaMenosDia3.Click -= new System.Web.UI.ImageClickEventHandler(this.btnDiaMenosDia3_Click);
            }
            _btnDiaMenosDia3 = value;
            if ((_btnDiaMenosDia3 != null)) {
                _btnDiaMenosDia3.Click += new System.Web.UI.ImageClickEventHandler(this.btnDiaMenosDia3_Click);
            }
        }
    }
    
    /// <summary>
    /// Dia3's txtDataProc text box; its value is the reference last stored, with no event attached.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtDataProcDia3 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtDataProcDia3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtDataProcDia3 = value;
        }
    }
    
    /// <summary>
    /// btnDiaMaisDia3_Click is added only when the new value is not null; a null assignment leaves
    /// this property with no subscription at all.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnDiaMaisDia3 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnDiaMaisDia3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnDiaMaisDia3 != null)) {
                _btnDiaMaisDia3.Click -= new System.Web.UI.ImageClickEventHandler(this.btnDiaMaisDia3_Click);
            }
            _btnDiaMaisDia3 = value;
            if ((_btnDiaMaisDia3 != null)) {
                _btnDiaMaisDia3.Click += new System.Web.UI.ImageClickEventHandler(this.btnDiaMaisDia3_Click);
            }
        }
    }

    /// <summary>
    /// txtDataDia3 keeps the reference given, including null, and wires nothing.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtDataDia3 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtDataDia3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtDataDia3 = value;
        }
    }
    
    protected virtual System.Web.UI.WebControls.TextBox txtHoraDia3 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtHoraDia3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtHoraDia3 = value;
        }
    }
    
    /// <summary>
    /// Hooks btnAlterarRegistoDia3_Click; since the getter does not lock, a read during this setter
    /// returns the control from either before or after the swap.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnAlterarRegistoDia3 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnAlterarRegistoDia3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnAlterarRegistoDia3 != null)) {
                _btnAlterarRegistoDia3.Click -= new System.Web.UI.ImageClickEventHandler(this.btnAlterarRegistoDia3_Click);
            }
            _btnAlterarRegistoDia3 = value;
            if ((_btnAlterarRegistoDia3 != null)) {
                _btnAlterarRegistoDia3.Click += new System.Web.UI.ImageClickEventHandler(this.btnAlterarRegistoDia3_Click);
            }
        }
    }
    
    /// <summary>
    /// btnGravarDia3_Click is moved on each assignment even if the new value equals the old,
    /// because the setter never compares the two before acting.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnGravarDia3 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnGravarDia3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnGravarDia3 != null)) {
                _btnGravarDia3.Click -= new System.Web.UI.ImageClickEventHandler(this.btnGravarDia3_Click);
            }
            _btnGravarDia3 = value;
            if ((_btnGravarDia3 != null)) {
                _btnGravarDia3.Click += new System.Web.UI.ImageClickEventHandler(this.btnGravarDia3_Click);
            }
        }
    }
    
    /// <summary>
    /// Wires btnEliminarDia3_Click; the page stays referenced by this button through the delegate
    /// until the button is replaced or cleared.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnEliminarDia3 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnEliminarDia3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnEliminarDia3 != null)) {
                _btnEliminarDia3.Click -= new System.Web.UI.ImageClickEventHandler(this.btnEliminarDia3_Click);
            }
            _btnEliminarDia3 = value;
            if ((_btnEliminarDia3 != null)) {
                _btnEliminarDia3.Click += new System.Web.UI.ImageClickEventHandler(this.btnEliminarDia3_Click);
            }
        }
    }
    
    /// <summary>
    /// btnAnularAlteracaoDia3_Click is the last Dia3 handler moved by a setter; the three labels
    /// after it are stored only.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnAnularAlteracaoDia3 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnAnularAlteracaoDia3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnAnularAlteracaoDia3 != null)) {
                _btnAnularAlteracaoDia3.Click -= new System.Web.UI.ImageClickEventHandler(this.btnAnularAlteracaoDia3_Click);
            }
            _btnAnularAlteracaoDia3 = value;
            if ((_btnAnularAlteracaoDia3 != null)) {
                _btnAnularAlteracaoDia3.Click += new System.Web.UI.ImageClickEventHandler(this.btnAnularAlteracaoDia3_Click);
            }
        }
    }
    
    /// <summary>
    /// Dia3 label named DataHoraDiaOriginal in _lblDataHoraDiaOriginal3; no text is assigned here.
    /// </summary>
    protected virtual System.Web.UI.WebControls.Label lblDataHoraDiaOriginal3 {
        get {
            System.Web.UI.WebControls.Label e = _lblDataHoraDiaOriginal3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _lblDataHoraDiaOriginal3 = value;
        }
    }
    
    /// <summary>
    /// lblAlinhar3 and lblAlinhar3_2 are distinct labels, so setting one leaves the other's field
    /// as it was.
    /// </summary>
    protected virtual System.Web.UI.WebControls.Label lblAlinhar3 {
        get {
            System.Web.UI.WebControls.Label e = _lblAlinhar3;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _lblAlinhar3 = value;
        }
    }
    
    protected virtual System.Web.UI.WebControls.Label lblAlinhar3_2 {
        get {
            System.Web.UI.WebControls.Label e = _lblAlinhar3_2;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _lblAlinhar3_2 = value;
        }
    }
    
    /// <summary>
    /// The Dia4 set starts with btnDiaMenosDia4_Click; its members are declared in the same order
    /// as the earlier sets, up to btnAnularAlteracaoDia4.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnDiaMenosDia4 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnDiaMenosDia4;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnDiaMenosDia4 != null)) {
                _btnDiaMenosDia4.Click -= new System.Web.UI.ImageClickEventHandler(this.btnDiaMenosDia4_Click);
            }
            _btnDiaMenosDia4 = value;
            if ((_btnDiaMenosDia4 != null)) {
                _btnDiaMenosDia4.Click += new System.Web.UI.ImageClickEventHandler(this.btnDiaMenosDia4_Click);
            }
        }
    }
    
    /// <summary>
    /// txtDataProcDia4 stores its TextBox only, between the two Dia4 day buttons in declaration
    /// order.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtDataProcDia4 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtDataProcDia4;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtDataProcDia4 = value;
        }
    }
    
    /// <summary>
    /// Wires btnDiaMaisDia4_Click; reassigning this property never affects btnDiaMenosDia4's
    /// subscription even when both hold the same button.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnDiaMaisDia4 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnDiaMaisDia4;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnDiaMaisDia4 != null)) {
                _btnDiaMaisDia4.Click -= new System.Web.UI.ImageClickEventHandler(this.btnDiaMaisDia4_Click);
            }
            _btnDiaMaisDia4 = value;
            if ((_btnDiaMaisDia4 != null)) {
                _btnDiaMaisDia4.Click += new System.Web.UI.ImageClickEventHandler(this.btnDiaMaisDia4_Click);
            }
        }
    }

    /// <summary>
    /// txtDataDia4 and txtHoraDia4 follow the Dia1 pattern: separate fields, no validation, no
    /// events.
    /// </summary>
    protected virtual System.Web.UI.WebControls.TextBox txtDataDia4 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtDataDia4;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtDataDia4 = value;
        }
    }
    
    protected virtual System.Web.UI.WebControls.TextBox txtHoraDia4 {
        get {
            System.Web.UI.WebControls.TextBox e = _txtHoraDia4;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            _txtHoraDia4 = value;
        }
    }
    
    /// <summary>
    /// Hooks btnAlterarRegistoDia4_Click, removing it from the previous Dia4 button before the
    /// field is overwritten.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnAlterarRegistoDia4 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnAlterarRegistoDia4;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnAlterarRegistoDia4 != null)) {
                _btnAlterarRegistoDia4.Click -= new System.Web.UI.ImageClickEventHandler(this.btnAlterarRegistoDia4_Click);
            }
            _btnAlterarRegistoDia4 = value;
            if ((_btnAlterarRegistoDia4 != null)) {
                _btnAlterarRegistoDia4.Click += new System.Web.UI.ImageClickEventHandler(this.btnAlterarRegistoDia4_Click);
            }
        }
    }
    
    /// <summary>
    /// btnGravarDia4_Click moves under the page lock; the getter, being unlocked, may be read by
    /// other code while this runs.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnGravarDia4 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnGravarDia4;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnGravarDia4 != null)) {
                _btnGravarDia4.Click -= new System.Web.UI.ImageClickEventHandler(this.btnGravarDia4_Click);
            }
            _btnGravarDia4 = value;
            if ((_btnGravarDia4 != null)) {
                _btnGravarDia4.Click += new System.Web.UI.ImageClickEventHandler(this.btnGravarDia4_Click);
            }
        }
    }
    
    /// <summary>
    /// Wires btnEliminarDia4_Click; a null old value skips removal, so the first assignment only
    /// subscribes.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnEliminarDia4 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnEliminarDia4;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            if ((_btnEliminarDia4 != null)) {
                _btnEliminarDia4.Click -= new System.Web.UI.ImageClickEventHandler(this.btnEliminarDia4_Click);
            }
            _btnEliminarDia4 = value;
            if ((_btnEliminarDia4 != null)) {
                _btnEliminarDia4.Click += new System.Web.UI.ImageClickEventHandler(this.btnEliminarDia4_Click);
            }
        }
    }
    
    /// <summary>
    /// btnAnularAlteracaoDia4_Click is attached here with the same remove, store and add sequence
    /// as every other button property.
    /// </summary>
    protected virtual System.Web.UI.WebControls.ImageButton btnAnularAlteracaoDia4 {
        get {
            System.Web.UI.WebControls.ImageButton e = _btnAnularAlteracaoDia4;
            return e;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            // Unhooking first matters here as elsewhere: once _btnAnularAlteracaoDia4 is
            // overwritten, the old button could no longer be reached to remove its handler.
            if ((_btnAnularAlteracaoDia4 != null)) {
                _btnAnularAlteracaoDia4.Click -= new System.Web.UI.ImageClickEventHandler(this.btnAnularAlteracaoDia4_Click);
            }
            _btnAnularAlteracaoDia4 = value;
            if ((_btnAnularAlteracaoDia4 != null)) {
                _btnAnularAlteracaoDia4.Click += new System.Web.UI.ImageClickEventHandler(this.btnAnularAlteracaoDia4_Click);
            }
        }
    }
}
