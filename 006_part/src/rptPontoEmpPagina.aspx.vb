Imports System.Data.SqlClient
Imports System.Drawing

Partial Public Class relatorios_rptPontoEmpPagina
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields hold the page's server controls. ASP.NET fills each one on every request from
    ''' the control in the markup with the same ID, so renaming a field or an ID means changing
    ''' both. WithEvents lets methods attach to a control with a Handles clause; if the field is
    ''' reassigned, those handlers move to the new object.
    ''' </summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    ''' <summary>
    ''' This label is not part of the numbered sheet series. The page has only this one instance.
    ''' </summary>
    Protected WithEvents lblPeriodicidadeCompensacao As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Sheet 1 starts here. Every sheet has the same seven controls in this order: lbl_Titulo,
    ''' ImgCabecalho, lblNomeEmpresa, lblCronos, lblTitulo, grdDados and pnlNumeroEmpregado, each
    ''' followed by the sheet number.
    ''' </summary>
    Protected WithEvents lbl_Titulo1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' ImgCabecalho1 is only a reference to the Image control in the markup. While the page
    ''' constructor runs, this field and every other control field here are still Nothing. ASP.NET
    ''' assigns them when it builds the control tree, so any code that touches them has to run at
    ''' Init or later in the page life cycle.
    ''' </summary>
    Protected WithEvents ImgCabecalho1 As Global.System.Web.UI.WebControls.Image
    ''' <summary>
    ''' A Label writes its Text into the page as given, without HTML encoding. A company name that
    ''' holds characters such as &lt; or &amp; must be encoded before it is assigned if it should
    ''' appear literally rather than be read by the browser as markup.
    ''' </summary>
    Protected WithEvents lblNomeEmpresa1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Setting Visible to False on a control like this label means ASP.NET writes no markup for it
    ''' at all. Hiding it with CSS is different: the element is still sent to the browser and stays
    ''' in the page source.
    ''' </summary>
    Protected WithEvents lblCronos1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' lblTitulo1 and lbl_Titulo1 differ only by the underscore. They are two separate controls
    ''' with two separate markup IDs, so using one in place of the other compiles without error and
    ''' writes to the wrong label.
    ''' </summary>
    Protected WithEvents lblTitulo1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A GridView renders no rows until code sets a DataSource and calls DataBind. After binding,
    ''' both Rows and each row's Cells collection are zero-based, so the first cell of a row is
    ''' Cells(0). The Index constants further down use the same zero-based counting.
    ''' </summary>
    Protected WithEvents grdDados1 As Global.System.Web.UI.WebControls.GridView
    ''' <summary>
    ''' This panel closes sheet 1's group of seven controls.
    ''' </summary>
    Protected WithEvents pnlNumeroEmpregado1 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Sheet 2 starts here, in the same seven-control order as sheet 1. Each block's controls are
    ''' separate objects, so filling or hiding sheet 2 leaves sheet 1 and every other sheet
    ''' unchanged.
    ''' </summary>
    Protected WithEvents lbl_Titulo2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The lbl_TituloN and lblTituloN pair, which differ only by an underscore, recurs in every
    ''' sheet. The mix-up risk described for sheet 1 applies to each number, here lbl_Titulo2 and
    ''' lblTitulo2.
    ''' </summary>
    Protected WithEvents lblTitulo2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each sheet binds its own GridView. A DataSource given to grdDados2 is not shared with
    ''' grdDados1 or any other grid, so every grid that should show rows needs its own source and
    ''' its own DataBind call.
    ''' </summary>
    Protected WithEvents grdDados2 As Global.System.Web.UI.WebControls.GridView
    ''' <summary>
    ''' A Panel renders as a div around whatever the markup nests inside it. If controls are nested
    ''' in this panel, setting its Visible to False removes them from the output as well. Their own
    ''' Visible then also reads False, even if it was set True on them.
    ''' </summary>
    Protected WithEvents pnlNumeroEmpregado2 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo3 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Image.ImageUrl accepts a path that starts with ~/, which ASP.NET resolves against the
    ''' application root. A header picture given that way keeps working wherever the page sits in
    ''' the site.
    ''' </summary>
    Protected WithEvents ImgCabecalho3 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo3 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' GridView.AutoGenerateColumns is True by default. Unless the markup turns it off, each field
    ''' of the bound data becomes one column, in the order the data supplies them. Reordering the
    ''' fields in the source then reorders the grid's columns and shifts every zero-based cell
    ''' position.
    ''' </summary>
    Protected WithEvents grdDados3 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado3 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho4 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo4 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' If code handles this grid's RowDataBound event, the handler also runs for the header and
    ''' footer rows, not only the data rows. It should check e.Row.RowType before it reads data
    ''' cells, or it will treat header text as data.
    ''' </summary>
    Protected WithEvents grdDados4 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado4 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho5 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa5 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A Label keeps Text assigned in code across postbacks through view state. Text set on the
    ''' first request therefore stays on later postbacks unless code clears or replaces it.
    ''' </summary>
    Protected WithEvents lblCronos5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo5 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A GridView column hidden by setting its Visible to False is not rendered, but its cells
    ''' still occupy their positions in each row's Cells collection. Zero-based positions such as
    ''' the Index constants still count the hidden columns.
    ''' </summary>
    Protected WithEvents grdDados5 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado5 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho6 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo6 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' With AllowPaging left at its default of False, every bound row renders at once. This grid
    ''' then shows its whole data source in a single table, however many rows it holds.
    ''' </summary>
    Protected WithEvents grdDados6 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado6 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho7 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo7 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Cells that belong to a BoundField hold their value in the cell's Text. Cells of a
    ''' TemplateField have an empty Text, because their content lives in child controls. Code
    ''' reading Cells(n).Text therefore depends on what kind of column sits at position n.
    ''' </summary>
    Protected WithEvents grdDados7 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado7 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho8 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo8 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' BoundField.HtmlEncode defaults to True, so bound values are encoded before they reach the
    ''' page. This differs from the Label fields in each sheet, whose Text is written as given.
    ''' </summary>
    Protected WithEvents grdDados8 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado8 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho9 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo9 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Controls placed inside this grid's templates get no field of their own in this class. Each
    ''' row is its own naming container, so such a control is reached through that row's
    ''' FindControl, not through the page.
    ''' </summary>
    Protected WithEvents grdDados9 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado9 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho10 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo10 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' By default a GridView keeps its rendered rows in view state so it can rebuild them on
    ''' postback. With one grid per sheet, the page's hidden view state field grows with the data
    ''' bound to every grid.
    ''' </summary>
    Protected WithEvents grdDados10 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado10 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho11 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo11 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' GridView.HeaderRow is Nothing until the grid has been bound and has created its header. Code
    ''' that styles or reads the header has to run after DataBind.
    ''' </summary>
    Protected WithEvents grdDados11 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado11 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho12 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo12 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The field type must match the control type the markup declares for the same ID. grdDados12
    ''' expects a GridView, and a different control type under that ID would not fit this field.
    ''' </summary>
    Protected WithEvents grdDados12 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado12 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho13 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados13 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado13 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho14 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados14 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado14 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho15 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados15 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado15 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho16 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados16 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado16 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho17 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados17 As Global.System.Web.UI.WebControls.GridView
    ''' <summary>
    ''' Sheet 17's block, like every full block, holds three Labels for titles and names, one Image,
    ''' one GridView and one Panel.
    ''' </summary>
    Protected WithEvents pnlNumeroEmpregado17 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho18 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados18 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado18 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho19 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados19 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado19 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho20 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados20 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado20 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho21 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados21 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado21 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho22 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados22 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado22 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho23 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados23 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado23 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho24 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados24 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado24 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Because each sheet repeats the same seven names with only the number changed, lblCronos25
    ''' and lblCronos26 are easy to swap by a single digit. The compiler accepts either, so a wrong
    ''' number fills another sheet's label.
    ''' </summary>
    Protected WithEvents lbl_Titulo25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho25 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados25 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado25 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho26 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados26 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado26 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho27 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados27 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado27 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho28 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados28 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado28 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho29 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados29 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado29 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho30 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados30 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado30 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho31 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados31 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado31 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho32 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados32 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado32 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho33 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados33 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado33 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho34 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados34 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado34 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho35 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados35 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado35 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho36 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados36 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado36 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho37 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados37 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado37 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho38 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados38 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado38 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho39 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados39 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado39 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho40 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados40 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado40 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho41 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados41 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado41 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho42 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados42 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado42 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' The sheet 43 block has five fields rather than seven. It declares lbl_Titulo43,
    ''' ImgCabecalho43, lblNomeEmpresa43, lblCronos43 and lblTitulo43, but no GridView or Panel
    ''' field for that number.
    ''' </summary>
    Protected WithEvents lbl_Titulo43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho43 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo43 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The numbered blocks jump from 43 to 94 here. Fields exist for sheets 1 to 43 and 94 to 100,
    ''' fifty numbers in all, and there is no field for any number from 44 to 93. Code that chooses
    ''' a sheet's controls through these fields can only reach the declared numbers.
    ''' </summary>
    Protected WithEvents lbl_Titulo94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho94 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo94 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados94 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado94 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho95 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo95 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados95 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado95 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho96 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo96 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados96 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado96 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho97 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo97 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados97 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado97 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho98 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo98 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados98 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlNumeroEmpregado98 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lbl_Titulo99 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho99 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa99 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos99 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo99 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDados99 As Global.System.Web.UI.WebControls.GridView
    ''' <summary>
    ''' pnlNumeroEmpregado99 closes sheet 99; sheet 100's group follows.
    ''' </summary>
    Protected WithEvents pnlNumeroEmpregado99 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Sheet 100 is the last set declared. The suffixes run from 1 to 100 with none skipped, so
    ''' fields exist for at most 100 sheets. Adding a sheet needs all seven fields here and seven
    ''' matching IDs in the markup.
    ''' </summary>
    Protected WithEvents lbl_Titulo100 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCabecalho100 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lblNomeEmpresa100 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCronos100 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo100 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' grdDados100 is the grid of the highest-numbered sheet. As with every grid here, it shows
    ''' nothing until it gets its own source and DataBind call.
    ''' </summary>
    Protected WithEvents grdDados100 As Global.System.Web.UI.WebControls.GridView
    ''' <summary>
    ''' This panel is the last numbered control field, and the final sheet's group ends with it.
    ''' </summary>
    Protected WithEvents pnlNumeroEmpregado100 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' form1 is declared after every sheet, but the order of these fields does not affect render
    ''' order. The markup alone sets where each control appears in the control tree.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' VB.NET applies a single As clause to every name in the list, so all eight of these are Long,
    ''' a 64-bit integer, despite the int prefix. Each starts at 0.
    ''' </summary>
    Public intCor0, intCor1, intCor2, intCor3, intCor4, intCor5, intCor6, intCor7 As Long
    ''' <summary>
    ''' By the same rule both of these are Integer, and each starts at 0 until it is assigned.
    ''' </summary>
    Public intOcultarHorasWeb, intOcultarSaldoWeb As Integer

    ''' <summary>
    ''' Boolean fields default to False. ASP.NET builds a new page object for each request,
    ''' postbacks included, so every flag here is False again at the start of each request until
    ''' code sets it.
    ''' </summary>
    Public blnOcultarCentroCusto As Boolean
    ''' <summary>
    ''' Each blnOcultar flag is independent. Setting one leaves the others at their own values, so
    ''' any behaviour keyed to True happens only for the flags that code actually sets.
    ''' </summary>
    Public blnOcultarOficina As Boolean
    Public blnOcultarNotas As Boolean
    Public blnOcultarHorario As Boolean
    ''' <summary>
    ''' blnOcultarLocalizacao and blnOcultarLocalizacaoDescricao are two separate fields. Setting
    ''' the first does not set the second, so code that needs both must assign both.
    ''' </summary>
    Public blnOcultarLocalizacao As Boolean
    Public blnOcultarLocalizacaoDescricao As Boolean
    ''' <summary>
    ''' blnOcultarAcumuladoBH and blnOcultarAcumuladoDiarioBH are likewise separate fields that
    ''' share no value.
    ''' </summary>
    Public blnOcultarAcumuladoBH As Boolean
    Public blnOcultarAcumuladoDiarioBH As Boolean
    Public blnOcultarKmViaturaPropria As Boolean
    ''' <summary>
    ''' blnOcultarSaldo is a Boolean and separate from the Integer intOcultarSaldoWeb declared
    ''' above, so a value in one does not carry into the other. In VB, CInt(True) is -1, so
    ''' assigning True to that Integer stores -1, not 1.
    ''' </summary>
    Public blnOcultarSaldo As Boolean
    ''' <summary>
    ''' These are plain fields, not properties, so markup data-binding expressions can read them
    ''' directly. They are not saved in view state, so a value must be set again on each request
    ''' that needs it.
    ''' </summary>
    Public blnOcultarFalhaPicagem As Boolean

    ''' <summary>
    ''' Both are Public Integer fields and both start at 0 on each request.
    ''' </summary>
    Public intEsta_Opcao As Integer
    ''' <summary>
    ''' As a Const, 57 is fixed at compile time and cannot be changed at run time.
    ''' </summary>
    Public Const OBJ_RELOGIOS As Integer = 57

    ''' <summary>
    ''' Both start at 0, so a stored 0 cannot be told apart from a value that was never set.
    ''' </summary>
    Private UltimaColunaExtras As Integer
    ''' <summary>
    ''' UltimaColunaFaltas and UltimaColunaExtras are two separate counters, and nothing here
    ''' derives one from the other. If either holds a zero-based column position, 0 is also a valid
    ''' first column.
    ''' </summary>
    Private UltimaColunaFaltas As Integer

    ''' <summary>
    ''' A String field starts as Nothing, not as an empty string. Code that reads it before
    ''' assignment gets Nothing.
    ''' </summary>
    Private strHoraVazia As String

    ''' <summary>
    ''' This counter is a field, not a local. Its value lasts between method calls on the same page
    ''' instance, and any method that writes it changes it for every other method that reads it,
    ''' including one still looping on it.
    ''' </summary>
    Private i As Integer

    ''' <summary>
    ''' These are zero-based Integer positions. Their values do not follow the order they are
    ''' declared in: 10 is declared before 8, 7 and 6. Values 0 to 8 and 10 each appear once, and 9
    ''' is not used by any constant here. Go by the value, not by the line order.
    ''' </summary>
    Public Const IndexNumeroEmpregado As Integer = 0
    ''' <summary>
    ''' Public Const values are compiled as literals into any code that uses them. Changing one of
    ''' these numbers means recompiling every caller, including callers outside this assembly.
    ''' IndexNumeroEmpregado is 0, the first position.
    ''' </summary>
    Public Const IndexNome As Integer = 1
    ''' <summary>
    ''' IndexNome is 1, so it names the second position. In a zero-based row, Cells(IndexNome) is
    ''' the second cell.
    ''' </summary>
    Public Const IndexCentroCusto As Integer = 2
    Public Const IndexOficina As Integer = 3
    ''' <summary>
    ''' IndexHorario is 4, the fifth position. IndexCentroCusto at 2 and IndexOficina at 3 come
    ''' before it.
    ''' </summary>
    Public Const IndexHorario As Integer = 4
    ''' <summary>
    ''' IndexLocalizacao is 5. By value the next constant is IndexNotas at 6, even though IndexNotas
    ''' is declared last.
    ''' </summary>
    Public Const IndexLocalizacao As Integer = 5
    ''' <summary>
    ''' This constant sits among the lower numbers but holds 10, the highest value in the set.
    ''' </summary>
    Public Const IndexDiadeSemana As Integer = 10
    ''' <summary>
    ''' IndexPenalizacaoBH holds 8 and IndexSaldoAcumuladoBH holds 7, so by position the
    ''' SaldoAcumuladoBH entry comes before the PenalizacaoBH entry, the reverse of their
    ''' declaration order.
    ''' </summary>
    Public Const IndexPenalizacaoBH As Integer = 8
    Public Const IndexSaldoAcumuladoBH As Integer = 7
    ''' <summary>
    ''' Sorted by value, the set reads NumeroEmpregado 0, Nome 1, CentroCusto 2, Oficina 3, Horario
    ''' 4, Localizacao 5, Notas 6, SaldoAcumuladoBH 7, PenalizacaoBH 8 and DiadeSemana 10.
    ''' </summary>
    Public Const IndexNotas As Integer = 6

    ''' <summary>
    ''' DateTime is a value type, so this field can never be Nothing. Until it is assigned it holds
    ''' DateTime.MinValue.
    ''' </summary>
    Private dtDataInicioProcessamento As DateTime

    ''' <summary>
    ''' This flag starts False until assigned, like the Public flags above.
    ''' </summary>
    Private blnOcultarExtrasFaltasWeb As Boolean

    ''' <summary>
    ''' This also starts at 0 until assigned.
    ''' </summary>
    Private intColunasExtra As Integer

    ''' <summary>
    ''' The .aspx markup compiles to a class derived from this one, so Public and Protected members
    ''' here can be reached from markup expressions. A rename may need a matching change there.
    ''' </summary>
    Public blnOcultarRepeticoes As Boolean
    ''' <summary>
    ''' intFiltro is a plain Integer field like the other Public Integers. A value assigned on one
    ''' request is not there on the next unless code sets it again.
    ''' </summary>
    Public intFiltro As Integer

End Class
