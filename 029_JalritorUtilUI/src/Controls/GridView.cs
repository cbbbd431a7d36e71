/*
 * Extends the ASP.NET GridView with fixed defaults for a custom-paged, sortable table. It keeps
 * the sort column, sort direction, page size and add-item settings in view state so they survive
 * postbacks. A sorting click updates OrderBy and OrderByDirection before the base Sorting event
 * fires, so page handlers can read them when they query the data. The pager row gains a page-size
 * drop-down and an optional total count, and changing the drop-down stores the new size and raises
 * a page change to page 0. When AddItem is on, creating the header inserts an extra row above it,
 * holding a button that raises RowCommand with the "AddItem" command name.
 */
using System;
using System.ComponentModel;
using System.Web.UI.WebControls;
using System.Web.UI;
using Evvavex.Util;

namespace Jalritor.Util.UI.Controls
{
    /// <summary>
    /// Classe que representa um bind de dados de uma grade.
    /// </summary>
    public class GridView : System.Web.UI.WebControls.GridView
    {
        #region Constructor

        /// <summary>
        /// Custom paging is switched on, so the bound source is expected to hold only the current
        /// page and the total comes from the pager's virtual count; Responsivo starts true and
        /// BotaoFlutuante false on every instance.
        /// </summary>
        public GridView()
        {
            AllowPaging = true;
            AllowCustomPaging = true;
            AllowSorting = true;
            GridLines = GridLines.Horizontal;            
            BorderStyle = BorderStyle.None;
            AutoGenerateColumns = false;
            PagerSettings.Mode = PagerButtons.Numeric;
            CssClass = "table table-hover datagrid";
            PagerStyle.CssClass = "paginador";
            Responsivo = true;
            BotaoFlutuante = false;
           
        }

        #endregion 

        #region Overrides

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
        }


        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
        }

        /// <summary>
        /// Appends CSS classes picked by plain auto-properties just before rendering; these flags
        /// are not kept in view state, so they must come from markup or be set on every request, or
        /// the classes are lost after a postback.
        /// </summary>
        protected override void OnPreRender(EventArgs e)
        {
            // Runs before the base pre-render, so the header row already belongs to the thead
            // section when rendering starts.
            UsingSemanticTags();
            if (HideHeader) HeaderStyle.CssClass += " d-none hidden";
            if (WidthAuto) CssClass = CssClass + " width-auto";
            if (MarginAuto) CssClass = CssClass + " margin-auto";
            if(!Responsivo) CssClass = CssClass + " unresponsive";
            base.OnPreRender(e);
        }
        #endregion

        #region Métodos Privados
        
        /// <summary>
        /// Marks the header row as a table header section so it renders inside a thead element; it
        /// does nothing while no header row exists, as before any data is bound.
        /// </summary>
        private void UsingSemanticTags()
        {
            if (HeaderRow != null) HeaderRow.TableSection = TableRowSection.TableHeader;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Get or Set Order By string
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.Category("NewDynamic")]
        [System.ComponentModel.Description("Get the order by string to use for this grid when sorting event is triggered")]
        public string OrderBy
        {
            // The first read stores an empty string, so callers get an empty string rather than
            // null before any sort has happened.
            get
            {
                if (ViewState["pgv_orderby"] == null)
                    ViewState["pgv_orderby"] = string.Empty;

                return ViewState["pgv_orderby"].ToString();
            }
            set
            {
                ViewState["pgv_orderby"] = value;
            }
        }

        /// <summary>
        /// Get or Set Order By String
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.Category("NewDynamic")]
        [System.ComponentModel.Description("Get a direction of the string order to use for this grade when the screening event fires")]
        public SortDirection OrderByDirection
        {
            // On the first read Ascending is stored; every read turns the stored value into text
            // and converts it back with EnumHelper.RetornaEnum.
            get
            {
                if (ViewState["pgv_orderbydirection"] == null)
                    ViewState["pgv_orderbydirection"] = SortDirection.Ascending;

                return EnumHelper.RetornaEnum<SortDirection>(ViewState["pgv_orderbydirection"].ToString());
            }
            set
            {
                ViewState["pgv_orderbydirection"] = value;
            }
        }

        #endregion

        #region Public Enums
        /// <summary>
        /// Enum. This enumerator uses the number of registers per page on the grid  
        /// </summary>
        public enum RecordsPageEnum
        {
            [System.ComponentModel.Description("5")]
            _5 = 5,
            [System.ComponentModel.Description("10")]
            _10 = 10,
            [System.ComponentModel.Description("25")]
            _25 = 25,
            [System.ComponentModel.Description("50")]
            _50 = 50,
            [System.ComponentModel.Description("100")]
            _100 = 100,
            [System.ComponentModel.Description("Todos")]
            Todos = 0,
        }
        #endregion

        #region Public Properties     

        public RecordsPageEnum RecordsPage
        {
            // On the first read, the id of _25 is written to view state and records stays null, so
            // _25 is returned; later reads convert the stored text with RetornaEnum, and a null
            // result also falls back to _25.
            get
            {
                RecordsPageEnum? records = null;
                if (ViewState["pgv_records"] == null)
                    ViewState["pgv_records"] = (RecordsPageEnum._25).RetornaIdDoEnumerado<RecordsPageEnum>();
                else
                    records = EnumHelper.RetornaEnum<RecordsPageEnum>(ViewState["pgv_records"].ToString());

                if (!records.HasValue)
                    records = RecordsPageEnum._25;

                return records.Value;
            }
            set
            {
                ViewState["pgv_records"] = EnumHelper.RetornaIdDoEnumerado<RecordsPageEnum>(value);
            }
        }

        /// <summary>
        /// Defaults to false in view state; the value is read back by passing its text through the
        /// Bool extension.
        /// </summary>
        public bool AddItem
        {
            get
            {
                if (ViewState["add_Item"] == null)
                    ViewState["add_Item"] = false;

                return ViewState["add_Item"].ToString().Bool();
            }
            set
            {
                ViewState["add_Item"] = value;
            }
        }

        /// <summary>
        /// WidthAuto, MarginAuto, Responsivo, BotaoFlutuante and the other auto-properties below
        /// last only for the current request, unlike the view-state backed ones.
        /// </summary>
        public bool WidthAuto { get; set; }

        public bool MarginAuto { get; set; }

        public bool Responsivo { get; set; }
        
        public bool BotaoFlutuante { get; set; }

        public string AddItemText
        {
            get
            {
                if (ViewState["add_ItemText"] == null)
                    ViewState["add_ItemText"] = string.Empty;

                return ViewState["add_ItemText"].ToString();
            }
            set
            {
                ViewState["add_ItemText"] = value;
            }
        }

        public string AddItemTooltip { get; set; }

        public string AddItemDataTooltip { get; set; }

        public string AddItemIcon
        {
            get
            {
                if (ViewState["add_ItemIcon"] == null)
                    ViewState["add_ItemIcon"] = string.Empty;

                return ViewState["add_ItemIcon"].ToString();
            }
            set
            {
                ViewState["add_ItemIcon"] = value;
            }
        }

        public bool HideHeader { get; set; }

        public bool MostrarTotalRegistros { get; set; }

        public string DescricaoTotalRegistros { get; set; }

        public bool HideDropDownRecords { get; set; }
        
        #endregion

        #region Override Methods
        /// <summary>
        /// Método sobrecarregado que possibilita o tratamento do GridView na ordenação de colunas.
        /// </summary>
        /// <param name="e">Parametros de entrada.</param>
        protected override void OnSorting(GridViewSortEventArgs e)
        {
            // Toggles the direction for each sort expression, stored in view state under the
            // expression itself. The first click on "Nome" finds nothing and sorts Ascending, the
            // second finds Ascending and switches to Descending, and the third goes back to
            // Ascending.
            SortDirection direction = SortDirection.Ascending;

            if (ViewState[e.SortExpression] != null && (SortDirection)ViewState[e.SortExpression] == SortDirection.Ascending)
            {
                direction = SortDirection.Descending;
            }

            ViewState[e.SortExpression] = direction;

            // Set before base.OnSorting so a Sorting handler already reads the new column and
            // direction.
            OrderBy = e.SortExpression;
            OrderByDirection = direction;

            base.OnSorting(e);
        }

        /// <summary>
        /// Método sobrecarregado que possibilita o tratamento do GridView quando uma linha é criada.
        /// </summary>
        /// <param name="e">Parametros de entrada.</param>
        protected override void OnRowCreated(GridViewRowEventArgs e)
        {
            // The base call raises RowCreated first; the add-item row is only added afterwards,
            // and only for header rows.
            base.OnRowCreated(e);

            if (e.Row == null) return;

            switch (e.Row.RowType)
            {
                case DataControlRowType.Header:
                    AlterHeaderRow(e);
                    break;                
                default:
                    break;
            }
        }


        protected override void InitializePager(GridViewRow row, int columnSpan, PagedDataSource pagedDataSource)
        {
            // The base builds the numeric pager first; the records panel and the optional total
            // are then inserted into the pager row's first cell, around that content.
            base.InitializePager(row, columnSpan, pagedDataSource);

            var drlRecords = new DropDownList();
            drlRecords.ID = "drlRecords";
            drlRecords.CssClass = "form-control";
            drlRecords.Style.Add("width", "auto !important");
            drlRecords.AutoPostBack = true;
            drlRecords.ToolTip = "Registros por página.";

            drlRecords.MontaCombo<RecordsPageEnum>(false,
                                                    propriedadeValor:"Value",
                                                    propriedadeDescricao: "Value",
                                                    adicionaOption: false,
                                                    utilizaDescription: false);
            drlRecords.SelectedIndexChanged += drlRecords_SelectedIndexChanged;
            // MontaCombo fills the list from RecordsPageEnum, and MostraCombo gets the current
            // page size as an int, for example 25 on a first request.
            drlRecords.MostraCombo((int)RecordsPage);

            var tdTitleRecords = new TableCell();
            var lblTitle = new Literal();
            lblTitle.Text = "Registros:  ";
            tdTitleRecords.Controls.Add(lblTitle);

            var tdDropDowRecords = new TableCell();
            tdDropDowRecords.Controls.Add(drlRecords);

            var tablePnlRecords = new Table();
            
            // With HideDropDownRecords set, the panel is still built and added, only hidden by
            // CSS, so the change handler and the final RecordsPage write still take place.
            if (HideDropDownRecords)
                tablePnlRecords.CssClass = "d-none hidden";
            else
                tablePnlRecords.CssClass = "records";
            
            tablePnlRecords.Rows.Add(new TableRow());
            tablePnlRecords.Rows[0].Cells.Add(tdTitleRecords);
            tablePnlRecords.Rows[0].Cells.Add(tdDropDowRecords);
            // Inserted at index 0 so the records panel comes before whatever the base pager placed
            // in the cell.
            row.Controls[0].Controls.AddAt(0, tablePnlRecords);

            if (MostrarTotalRegistros)
            {
                //Titulo Total de Registros
                var tdTitleTotalRegistros = new TableCell();
                var lblTotalRegistros = new Literal();
                if (!string.IsNullOrEmpty(DescricaoTotalRegistros))
                    lblTotalRegistros.Text = DescricaoTotalRegistros;
                else
                    lblTotalRegistros.Text = "Registros Encontrados:";

                var tdNumberTotalRegistros = new TableCell();
                var lblNumberTotalRegistros = new Literal();
                // Under custom paging, VirtualCount is the total across all pages, not the row
                // count of the current page.
                lblNumberTotalRegistros.Text = pagedDataSource.VirtualCount.ToString();

                tdTitleTotalRegistros.Controls.Add(lblTotalRegistros);
                tdNumberTotalRegistros.Controls.Add(lblNumberTotalRegistros);

                var tablePnlTotalRegistros = new Table();
                tablePnlTotalRegistros.CssClass = "totalRegistros";
                tablePnlTotalRegistros.Rows.Add(new TableRow());
                tablePnlTotalRegistros.Rows[0].Cells.Add(tdTitleTotalRegistros);
                tablePnlTotalRegistros.Rows[0].Cells.Add(tdNumberTotalRegistros);
                // Index 2 places the total after the records panel at index 0 and the content the
                // base pager left at index 1.
                row.Controls[0].Controls.AddAt(2, tablePnlTotalRegistros);
            }
            
            // Writes back the drop-down's selected value, so RecordsPage and the list agree each
            // time the pager is built.
            this.RecordsPage = EnumHelper.RetornaEnum<RecordsPageEnum>(drlRecords.SelectedValue);
        }

        /// <summary>
        /// Raises RowCommand with the command name "AddItem", an empty argument and no source
        /// control, so handlers recognise it by CommandName rather than by a row.
        /// </summary>
        protected void lnkAddItem_Click(object sender, EventArgs e)
        {
            var args = new CommandEventArgs("AddItem", string.Empty);
            OnRowCommand(new GridViewCommandEventArgs(null, args));
        }

        /// <summary>
        /// Stores the chosen size, then raises PageIndexChanging with new index 0, so the page's
        /// handler rebinds from the first page using the new size.
        /// </summary>
        protected virtual void drlRecords_SelectedIndexChanged(object sender, EventArgs e)
        {
            var drlRecords = (DropDownList)sender;
            this.RecordsPage = EnumHelper.RetornaEnum<RecordsPageEnum>(drlRecords.SelectedValue);
            OnPageIndexChanging(new GridViewPageEventArgs(0)); 
        }
        #endregion

        /// <summary>
        /// Called from OnRowCreated for header rows only, and does nothing unless AddItem is true.
        /// </summary>
        private void AlterHeaderRow(GridViewRowEventArgs e)
        {            
            if(AddItem)
            {
                // An empty text or icon is replaced by a default and written back through the
                // view-state setter, so later reads return the default too.
                if(string.IsNullOrEmpty(AddItemText))
                    AddItemText = "Adicionar"; 
                
                var lnkAddItem = new LinkButton();
                lnkAddItem.ID = "lnkAddItem";
                
                if(string.IsNullOrEmpty(AddItemIcon))
                    AddItemIcon = "fa-regular fa-plus-circle";
                
                lnkAddItem.Text = string.Format("<i class=\"{0}\"></i> {1}", 
                                                AddItemIcon, 
                                                AddItemText); 
                
                lnkAddItem.CssClass = "btn btn-secondary" + (BotaoFlutuante? " BotaoFlutuante":"");
                if(!string.IsNullOrEmpty(AddItemTooltip))
                    lnkAddItem.ToolTip = AddItemTooltip; 
                
                if(!string.IsNullOrEmpty(AddItemDataTooltip))
                    lnkAddItem.Attributes.Add("data-tooltip", AddItemDataTooltip); 
                
                // The Command handler ignores its arguments and only raises the grid's RowCommand.
                lnkAddItem.Command += lnkAddItem_Click;

                // CreateRow with -1 indexes builds a header-type row outside the data rows; its
                // single cell spans Columns.Count, which counts every column, visible or not.
                var headerRow = CreateRow(-1,
                                          -1,
                                          DataControlRowType.Header,
                                          DataControlRowState.Normal);

                var th = new TableHeaderCell();
                th.Controls.Add(lnkAddItem);
                th.ColumnSpan = Columns.Count;
                th.CssClass = "border-0 pr-0 pt-0";

                headerRow.TableSection = TableRowSection.TableHeader;
                headerRow.Cells.Add(th);
                headerRow.CssClass = "d-contents text-right p-1";
                
                // Controls[0] is the grid's child table; inserting at 0 puts this row above the
                // real header row.
                var gridTable = (Table)Controls[0];
                gridTable.Rows.AddAt(0, headerRow);
            }
        }
    }
}
