using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Web.UI;
using System.Web.UI.WebControls;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Telerik.Web.UI;
using Telerik.Web.UI.ExportInfrastructure;

namespace Jalritor.Util.UI.Controls
{
    /// <summary>
    /// Same class name as the Telerik base, so markup can swap it in; all configuration happens in
    /// the constructor and the lifecycle overrides below.
    /// </summary>
    public class RadGrid : Telerik.Web.UI.RadGrid
    {
        /// <summary>
        /// Cache of the expanded-item set, filled lazily by ItensExpandidos from ViewState; null
        /// means not yet read in this request.
        /// </summary>
        private HashSet<string> _itensExpandidos;

        public enum RecordsPageEnum
        {
            [Description("5")]
            _5 = 5,
            [Description("10")]
            _10 = 10,
            [Description("25")]
            _25 = 25,
            [Description("50")]
            _50 = 50,
            [Description("100")]
            _100 = 100,
            [Description("Todos")]
            Todos = 0
        }

        public bool AddItem
        {
            // The first read writes false into ViewState, so later reads always find a value to
            // convert.
            get { if (ViewState["add_Item"] == null) ViewState["add_Item"] = false; return ConversorHelper.Bool(ViewState["add_Item"].ToString()); }
            set { ViewState["add_Item"] = value; }
        }

        public string AddItemText
        {
            // Defaults to an empty string, which AlterHeaderRow later replaces with "Adicionar".
            get { if (ViewState["add_ItemText"] == null) ViewState["add_ItemText"] = string.Empty; return ViewState["add_ItemText"].ToString(); }
            set { ViewState["add_ItemText"] = value; }
        }

        /// <summary>
        /// Plain auto-property, not kept in ViewState, so it must be set again on every request,
        /// unlike AddItemText.
        /// </summary>
        public string AddItemTooltip { get; set; }

        public string AddItemDataTooltip { get; set; }

        public string AddItemIcon
        {
            get { if (ViewState["add_ItemIcon"] == null) ViewState["add_ItemIcon"] = string.Empty; return ViewState["add_ItemIcon"].ToString(); }
            set { ViewState["add_ItemIcon"] = value; }
        }

        public bool MostrarTotalRegistros { get; set; }

        public string DescricaoTotalRegistros { get; set; }

        public bool HideDropDownRecords { get; set; }

        /// <summary>
        /// Checked in OnPreRender, where it hooks RadGrid_PreRender.
        /// </summary>
        [Description("Esconde o ícone que expande os filhos se não possuir nenhum filho.")]
        public bool HideExpandColumnDetailIfEmpty { get; set; }

        /// <summary>
        /// When true, OnDataBinding and OnDataBound keep item expansion across rebinds through the
        /// ItensExpandidos set.
        /// </summary>
        public bool ManterItensExpandidos { get; set; }

        public bool WidthAuto { get; set; }

        public bool MarginAuto { get; set; }

        /// <summary>
        /// When false, OnLoad keeps paging only on the master table view and turns it off on every
        /// detail table.
        /// </summary>
        public bool AllowPagingOnDetailTable { get; set; }

        public RadGrid()
            : base()
        {
            // Fixes the culture to pt-BR, which shapes date and number formatting in the grid.
            Culture = new System.Globalization.CultureInfo("pt-BR");
            AllowSorting = true;
            GridLines = GridLines.Horizontal;
            CellSpacing = 0;
            AutoGenerateColumns = false;

            ManterItensExpandidos = false;

            //Habilitando paginação
            AllowPaging = true;
            // Custom paging means the bound data is a single page, so the page-size math here
            // depends on VirtualItemCount holding the full total.
            AllowCustomPaging = true;

            //Habilitando paginação
            PagerStyle.ShowPagerText = false;
            PagerStyle.PageSizeLabelText = "Registros:";
            PagerStyle.CssClass = "paginador";
            PagerStyle.Mode = GridPagerMode.NumericPages;
            PagerStyle.PageSizeControlType = PagerDropDownControlType.DropDownList;
            PagerStyle.Width = Unit.Empty;
            PagerStyle.NextPagesToolTip = "Próximas Páginas";
            PagerStyle.PrevPagesToolTip = "Páginas Anteriores";


            // The master table view gets the same pager setup as the grid, because OnLoad moves
            // paging onto the master table view.
            MasterTableView.CssClass = "table table-hover  ";
            MasterTableView.EnableHierarchyExpandAll = true;
            MasterTableView.AllowMultiColumnSorting = false;
            MasterTableView.RetrieveDataTypeFromFirstItem = true;
            MasterTableView.ShowHeadersWhenNoRecords = true;
            MasterTableView.NoDetailRecordsText = "Nenhum registro filho encontrado.";
            MasterTableView.NoMasterRecordsText = "Nenhum registro encontrado.";

            MasterTableView.PagerStyle.NextPagesToolTip = "Próximas Páginas";
            MasterTableView.PagerStyle.PrevPagesToolTip = "Páginas Anteriores";
            //Habilitando paginação
            MasterTableView.PagerStyle.ShowPagerText = false;
            MasterTableView.PagerStyle.PageSizeLabelText = "Registros:";
            MasterTableView.PagerStyle.CssClass = "paginador";
            MasterTableView.PagerStyle.Mode = GridPagerMode.NumericPages;
            MasterTableView.PagerStyle.PageSizeControlType = PagerDropDownControlType.DropDownList;
            MasterTableView.PagerStyle.Width = Unit.Empty;

            SortingSettings.SortToolTip = "Clique para Ordenar";
            SortingSettings.SortedAscToolTip = "Clique para Ordenar";
            SortingSettings.SortedDescToolTip = "Clique para Ordenar";
            SortingSettings.EnableSkinSortStyles = false;

            // Empty tooltips hide the default expand and collapse hints.
            HierarchySettings.ExpandAllTooltip = "";
            HierarchySettings.ExpandTooltip = "";
            HierarchySettings.CollapseAllTooltip = "";
            HierarchySettings.CollapseTooltip = "";


            //Eventos de Controle
            ItemCreated += new GridItemEventHandler(RadGrid_ItemCreated);
            SortCommand += new GridSortCommandEventHandler(RadGrid_SortCommand);
            HTMLExporting += new EventHandler<GridHTMLExportingEventArgs>(RadGrid_HTMLExporting);
            GridExporting += new OnGridExportingEventHandler(RadGrid_GridExporting);
            InfrastructureExporting += new EventHandler<GridInfrastructureExportingEventArgs>(RadGrid_InfrastructureExporting);
        }

        /// <summary>
        /// Runs before base.OnLoad, so paging flags and PageSize are in place before the grid loads
        /// its data.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            if (AllowPaging)
            {
                MasterTableView.AllowPaging = true;
                // The grid-level flag is cleared after the master table view takes it over,
                // leaving paging set only where the loop below allows it.
                if (!AllowPagingOnDetailTable) AllowPaging = false;
            }
            if (AllowCustomPaging)
            {
                MasterTableView.AllowCustomPaging = true;
                if (!AllowPagingOnDetailTable) AllowCustomPaging = false;
            }
            // With ManterItensExpandidos on, the cached set and its ViewState entry are reset on
            // each load.
            if (ManterItensExpandidos)
            {
                _itensExpandidos = null;
                ViewState["_itensExpandidos"] = null;
            }
            foreach (GridTableView tabelaDetalhe in MasterTableView.DetailTables)
            {
                if (!AllowPagingOnDetailTable)
                {
                    tabelaDetalhe.AllowPaging = false;
                    tabelaDetalhe.AllowCustomPaging = false;
                }
                // Sorting is always off on detail tables; only the master table sorts, through
                // RadGrid_SortCommand.
                tabelaDetalhe.AllowSorting = false;
                tabelaDetalhe.AllowCustomSorting = false;
            }

            int pageSize = RecordsPage == RecordsPageEnum.Todos ? VirtualItemCount : (int)RecordsPage;
            if (pageSize == 0) pageSize = 1;
            PageSize = pageSize;
            base.OnLoad(e);
        }

        protected override void OnPreRender(EventArgs e)
        {
            // The handler is attached before base.OnPreRender raises PreRender, so it runs within
            // this same pre-render pass.
            if (HideExpandColumnDetailIfEmpty) PreRender += new EventHandler(RadGrid_PreRender);
            // Only the first detail table gets the localized empty-children text.
            if (MasterTableView.DetailTables.Count > 0) MasterTableView.DetailTables[0].NoDetailRecordsText = "Nenhum registro filho encontrado.";
            if (this.WidthAuto)
            {
                // A null CssClass gives null == true, which is false, so nothing is appended; the
                // Contains check stops the class from being added twice.
                if (!MasterTableView.CssClass?.Contains("width-auto") == true)
                {
                    GridTableView dt = this.MasterTableView;
                    dt.CssClass += " width-auto";
                }
            }
            if (this.MarginAuto)
            {
                if (!MasterTableView.CssClass?.Contains("margin-auto") == true)
                {
                    GridTableView dt = this.MasterTableView;
                    dt.CssClass += " margin-auto";
                }
            }
            base.OnPreRender(e);
        }

        /// <summary>
        /// Hides the expand icon on rows without children. Each row is briefly expanded so its
        /// nested view is created, then the original state comes back.
        /// </summary>
        protected void RadGrid_PreRender(object sender, EventArgs e)
        {
            if (HideExpandColumnDetailIfEmpty)
            {
                bool expandido = false;
                foreach (GridDataItem linha in MasterTableView.Items)
                {
                    // The prior state is saved so that rows with children keep whatever expansion
                    // they had.
                    expandido = linha.Expanded;
                    linha.Expanded = true;
                    // Needs each row to have a child item with at least one nested table view;
                    // only the first nested view is counted.
                    if (linha.ChildItem.NestedTableViews[0].Items.Count == 0)
                    {
                        linha.Expanded = false;
                        // Replacing the expand cell's content with a space removes the expand
                        // button from rows that have no children.
                        linha.Cells[0].Text = " ";
                    }
                    else
                        linha.Expanded = expandido;
                }
            }
        }

        /// <summary>
        /// Turns the grid's sort event into the OrderBy and OrderByDirection ViewState values that
        /// the page reads when it queries its data.
        /// </summary>
        protected void RadGrid_SortCommand(object sender, GridSortCommandEventArgs e)
        {
            // A None order, reached when the grid cycles past descending, clears the sort
            // completely.
            if (e.NewSortOrder == GridSortOrder.None)
            {
                OrderBy = string.Empty;
                OrderByDirection = GridSortOrder.None;
            }
            else
            {
                // The direction follows the grid's new sort order, kept per sort expression.
                GridSortOrder direcao = e.NewSortOrder;
                ViewState[e.SortExpression] = direcao;
                OrderBy = e.SortExpression;
                OrderByDirection = direcao;
            }
        }

        /// <summary>
        /// Runs the JavaScriptHelper step after every bind, so re-rendered buttons receive it too,
        /// including grids built through Clone.
        /// </summary>
        public override void DataBind()
        {
            base.DataBind();

            JavaScriptHelper.DesabilitaBotoes(this);
        }

        /// <summary>
        /// Builds the pager's page-size area on each pager item. It inserts a "Registros:" label
        /// and drop-down table first and can add a total-count table after it.
        /// </summary>
        protected void RadGrid_ItemCreated(object sender, GridItemEventArgs e)
        {
            if (e.Item is GridPagerItem)
            {
                DropDownList drlitens = new DropDownList();
                drlitens.ID = "drlPageSizeDropDownList";
                drlitens.CssClass = "form-control";
                drlitens.Style.Add("width", "auto !important");
                drlitens.AutoPostBack = true;
                drlitens.ToolTip = "Registros por página.";

                DropDownHelper.MontaCombo<RecordsPageEnum>(drlitens, false, "Value", "Value", false, false);
                drlitens.SelectedIndexChanged += new EventHandler(drlPageSizeDropDownList_SelectedIndexChanged);
                // Selects the stored RecordsPage in the fresh drop-down, so the page size survives
                // postbacks even though the control is rebuilt each time.
                DropDownHelper.MostraCombo(drlitens, (int)RecordsPage);
                PageSize = RecordsPage == RecordsPageEnum.Todos ? VirtualItemCount == 0 ? 1 : VirtualItemCount : (int)RecordsPage;

                TableCell linkLabel = new TableCell();

                linkLabel.Style.Add("vertical-align", "middle");

                Literal recordsText = new Literal
                {
                    Text = "Registros:  "
                };
                linkLabel.Controls.Add(recordsText);

                TableCell linkTopo = new TableCell();

                linkTopo.Controls.Add(drlitens);

                Table records = new Table();
                if (HideDropDownRecords) records.CssClass = "d-none hidden";
                else records.CssClass = "records";

                records.Rows.Add(new TableRow());
                records.Rows[0].CssClass = "rgWrap";
                records.Rows[0].Cells.Add(linkLabel);
                records.Rows[0].Cells.Add(linkTopo);
                // Inserted at index 0, ahead of Telerik's own pager content, which moves to index
                // 1 and gets the auto width on the next line.
                e.Item.Controls[0].Controls.AddAt(0, records);

                (((Table)e.Item.Controls[0].Controls[1])).Style.Add("width", "auto!important");

                if (MostrarTotalRegistros)
                {
                    TableCell nCelula = new TableCell();
                    Literal nem = new Literal();
                    if (!string.IsNullOrEmpty(DescricaoTotalRegistros))
                        nem.Text = DescricaoTotalRegistros;
                    else
                        nem.Text = "Registros Encontrados: ";


                    TableCell totalRegistros = new TableCell();
                    Literal nRegistros = new Literal();
                    // An unnamed table view uses the grid's VirtualItemCount; a named table view,
                    // such as a detail table given a Name, reports its own count.
                    if (string.IsNullOrWhiteSpace(e.Item.OwnerTableView.Name))
                        nRegistros.Text = VirtualItemCount.ToString();
                    else
                        nRegistros.Text = e.Item.OwnerTableView.VirtualItemCount.ToString();

                    nCelula.Controls.Add(nem);
                    totalRegistros.Controls.Add(nRegistros);

                    Table desabilitarExportar = new Table();
                    desabilitarExportar.CssClass = "totalRegistros";

                    desabilitarExportar.Rows.Add(new TableRow());
                    desabilitarExportar.Rows[0].CssClass = "rgWrap";
                    desabilitarExportar.Rows[0].Cells.Add(nCelula);
                    desabilitarExportar.Rows[0].Cells.Add(totalRegistros);

                    // Index 2 puts the total after the page-size table and the original pager
                    // content.
                    e.Item.Controls[0].Controls.AddAt(2, desabilitarExportar);
                }

                // Reads the selection back so RecordsPage holds a normalized enum value after each
                // pager item is created.
                RecordsPage = EnumHelper.RetornaEnum<RecordsPageEnum>(ConversorHelper.Int(drlitens.SelectedItem.Value));
            }
        }

        protected void RadGrid_HTMLExporting(object sender, GridHTMLExportingEventArgs e)
        {
            // Defines a Word page section of 297 mm × 210 mm (A4 landscape) with small margins; it
            // only applies to content inside the WordSection1 div added in RadGrid_GridExporting.
            e.Styles.Append("<!-- @page WordSection1 { size: 297mm 210mm; margin: 0.8cm 0.5cm 0.8cm 0.5cm; }div.WordSection1 {page:WordSection1;} -->");
        }

        protected void RadGrid_GridExporting(object sender, GridExportingArgs e)
        {
            // Wrapping the whole body in the section div makes Word apply the landscape page rule
            // to the exported grid.
            if (e.ExportType == ExportType.Word)
            {
                e.ExportOutput = e.ExportOutput.Replace("<body>", "<body><div class=WordSection1>");
                e.ExportOutput = e.ExportOutput.Replace("</body>", "</div></body>");
            }
        }

        /// <summary>
        /// Sizes exported columns from the grid's column definitions. Each visible, exportable
        /// column is matched to its header cell by text, widened to fit the bold header, then set
        /// to wrap and top-align.
        /// </summary>
        protected void RadGrid_InfrastructureExporting(object sender, GridInfrastructureExportingEventArgs e)
        {
            var _grid = (RadGrid)sender;

            CellCollection _collumn = null;
            if (e.ExportStructure.Tables[0].Rows.Count > 0)
                _collumn = e.ExportStructure.Tables[0].Rows[1].Cells;
            if (_collumn == null) return;
            List<int> colunasExcelAlteradas = new List<int>();

            foreach (GridColumn coluna in _grid.Columns)
            {
                if (coluna.Visible && coluna.Exportable)
                {
                    // Skipping indexes already handled lets two columns with the same header text
                    // map to different export columns, in order.
                    Cell header = _collumn.Cast<Cell>().FirstOrDefault(x => x.Text == coluna.HeaderText && !colunasExcelAlteradas.Contains(x.ColIndex));
                    if (header != null)
                    {
                        // Example: header width 0 and item width 80 give 80; if the measured
                        // header text is 120 wide, the next step widens it to 120.
                        double giantWidth = coluna.HeaderStyle.Width.Value > 0 ? coluna.HeaderStyle.Width.Value : coluna.ItemStyle.Width.Value;
                        using (var graphics = Graphics.FromImage(new Bitmap(1, 1)))
                        {
                            SizeF sizeOfString = graphics.MeasureString(header.Text, new Font("Arial", (float)(header.Style.Font.Size.Unit.Value), FontStyle.Bold, GraphicsUnit.Point));
                            if (giantWidth < sizeOfString.Width)
                                giantWidth = sizeOfString.Width;
                        }
                        // A width of 0 leaves the export's default width in place.
                        if (giantWidth > 0) e.ExportStructure.Tables[0].Columns[header.ColIndex].Width = giantWidth;
                        foreach (Cell cell in e.ExportStructure.Tables[0].Columns[header.ColIndex].Cells)
                        {
                            cell.TextWrap = true;
                            cell.Style.VerticalAlign = VerticalAlign.Top;
                        }
                        colunasExcelAlteradas.Add(header.ColIndex);
                    }
                }
            }
        }

        /// <summary>
        /// Defaults to _25 when ViewState has no value or when the stored value doesn't convert to
        /// an enum member.
        /// </summary>
        public RecordsPageEnum RecordsPage
        {
            get
            {
                RecordsPageEnum? result;
                result = null;
                if (ViewState["pgv_records"] == null)
                    ViewState["pgv_records"] = RecordsPageEnum._25;
                else
                    result = (RecordsPageEnum?)EnumHelper.RetornaEnum<RecordsPageEnum>(ViewState["pgv_records"].ToString());

                if (!result.HasValue)
                    result = RecordsPageEnum._25;
                return result.Value;
            }
            // Stores the enum's identifier via EnumHelper; the getter converts the stored text
            // back to the enum.
            set { ViewState["pgv_records"] = EnumHelper.RetornaIdDoEnumerado(value); }
        }

        [Browsable(true), Category("NewDynamic")]
        [Description("Get the order by string to use for this grid when sorting event is triggered")]
        public string OrderBy
        {
            get { if (ViewState["pgv_orderby"] == null) ViewState["pgv_orderby"] = string.Empty; return ViewState["pgv_orderby"].ToString(); }
            protected set { ViewState["pgv_orderby"] = value; }
        }

        [Browsable(true), Category("NewDynamic")]
        [Description("Get a direction of the string order to use for this grade when the screening event fires")]
        public GridSortOrder OrderByDirection
        {
            // The default is written as SortDirection.Ascending and read back through its text
            // into GridSortOrder.
            get { if (ViewState["pgv_orderbydirection"] == null) ViewState["pgv_orderbydirection"] = SortDirection.Ascending; return EnumHelper.RetornaEnum<GridSortOrder>(ViewState["pgv_orderbydirection"].ToString()); }
            protected set { ViewState["pgv_orderbydirection"] = value; }
        }

        /// <summary>
        /// Handles the pager drop-down's postback: it updates RecordsPage and PageSize, then raises
        /// a page change to index 0 so the page rebinds from the first page.
        /// </summary>
        protected virtual void drlPageSizeDropDownList_SelectedIndexChanged(object sender, EventArgs e)
        {
            DropDownList drlist = (DropDownList)sender;
            RecordsPage = EnumHelper.RetornaEnum<RecordsPageEnum>(drlist.SelectedItem.Value);
            int pageSize = RecordsPage == RecordsPageEnum.Todos ? VirtualItemCount : (int)RecordsPage;
            if (pageSize == 0) pageSize = 1;
            PageSize = pageSize;
            // The event is built with a null item, so PageIndexChanged handlers must not depend on
            // a source item.
            OnPageIndexChanged(new GridPageChangedEventArgs(null, "Page", 0));
        }

        /// <summary>
        /// Wired to the header's add button; it raises ItemCommand with command name "AddItem" and
        /// a null item, which page handlers must check for.
        /// </summary>
        protected void lnkAddItem_Click(object sender, EventArgs e)
        {
            CommandEventArgs c = new CommandEventArgs("AddItem", string.Empty);
            OnItemCommand(new GridCommandEventArgs(null, null, c));
        }

        /// <summary>
        /// base.OnItemCreated runs first, so the ItemCreated event, including the pager setup,
        /// fires before the header is changed.
        /// </summary>
        protected override void OnItemCreated(GridItemEventArgs e)
        {
            base.OnItemCreated(e);
            if (e.Item != null)
            {
                switch (e.Item.ItemType)
                {
                    case GridItemType.Header:
                        AlterHeaderRow(e);
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Puts a row above the column headers that holds the add button. The header is rebuilt so
        /// that the button row comes first and the real header row second.
        /// </summary>
        private void AlterHeaderRow(GridItemEventArgs e)
        {
            if (AddItem)
            {
                // The defaults are written back through the properties, so they are also kept in
                // ViewState.
                if (string.IsNullOrEmpty(AddItemText)) AddItemText = "Adicionar";
                if (string.IsNullOrEmpty(AddItemIcon)) AddItemIcon = "fa-regular fa-plus-circle";
                LinkButton incluirRegistro = new LinkButton();
                incluirRegistro.ID = "lnkAddItem";
                incluirRegistro.Text = string.Format(@"<i class=""{0}""></i> {1}", AddItemIcon, AddItemText);
                incluirRegistro.CssClass = "btn btn-secondary d-inline-block";
                if (!string.IsNullOrEmpty(AddItemTooltip)) incluirRegistro.Attributes.Add("title", AddItemTooltip);
                else incluirRegistro.Attributes.Add("title", AddItemText);
                if (!string.IsNullOrEmpty(AddItemDataTooltip)) incluirRegistro.Attributes.Add("data-tooltip", AddItemDataTooltip);
                incluirRegistro.Command += new CommandEventHandler(lnkAddItem_Click);

                GridItem[] nHeader = MasterTableView.GetItems(GridItemType.Header);
                // Going to the parent of the first sibling gives the header item's own parent, the
                // thead container.
                GridTHead header = (GridTHead)nHeader[0].Parent.Controls[0].Parent;
                GridHeaderItem headerRow = null;
                // When the thead already has two rows, an earlier pass has added the button row,
                // so the real header is the second one.
                if (header.Controls.Count > 1)
                {
                    headerRow = (GridHeaderItem)header.Controls[1];
                }
                else
                {
                    headerRow = (GridHeaderItem)header.Controls[0];
                }
                header.Controls.Clear();

                GridHeaderItem newRow = new GridHeaderItem(MasterTableView, -1, -1);
                // Adds headerRow.Cells.Count + 1 hidden cells, the first holding an empty label.
                // Example: 4 header cells give 5 hidden cells before the button cell.
                while (newRow.Cells.Count <= headerRow.Cells.Count)
                {
                    GridTableHeaderCell newColumn = new GridTableHeaderCell();
                    if (newRow.Cells.Count == 0) newColumn.Controls.Add(new Label());
                    newColumn.ColumnSpan = 1;
                    newColumn.CssClass = "d-none";
                    newRow.Cells.Add(newColumn);
                }

                GridTableHeaderCell ultimaColuna = new GridTableHeaderCell();
                ultimaColuna.Controls.Add(incluirRegistro);
                // The button cell spans as many columns as the real header has cells.
                ultimaColuna.ColumnSpan = headerRow.Cells.Count;
                ultimaColuna.CssClass = "border-0 text-right";
                newRow.Cells.Add(ultimaColuna);

                header.Controls.Add(newRow);
                header.Controls.Add(headerRow);
            }
        }

        /// <summary>
        /// Copies this grid into a new instance of the same runtime type, adds it to the given page
        /// and binds it. Any property copy failure becomes a RegraDeNegocioException about
        /// exporting.
        /// </summary>
        public RadGrid Clone(Page page)
        {
            //Copia as configurações para um outro grid.
            RadGrid novoGrid = (RadGrid)Activator.CreateInstance(GetType());

            foreach (PropertyInfo item in GetType().GetProperties())
            {
                // Skips InnerHtml, InnerText and Page; Page is excluded because the new grid gets
                // its page by being added to page.Controls below.
                if (item.CanRead && item.CanWrite && item.Name != "InnerHtml" &&
                    item.Name != "InnerText" && item.Name != "Page")
                {
                    try
                    {
                        item.SetValue(novoGrid, item.GetValue(this, null), null);
                    }
                    catch (Exception Ex)
                    {
                        throw new RegraDeNegocioException("Ocorreu um erro durante a exportação do grid", Ex);
                    }
                }
            }

            foreach (GridColumn coluna in this.Columns)
            {
                // Each column is cloned, so the copy doesn't share column objects with this grid.
                novoGrid.Columns.Add(coluna.Clone());
            }

            // Only the alignment, bold and wrap of the footer style are carried over explicitly.
            novoGrid.MasterTableView.FooterStyle.HorizontalAlign = MasterTableView.FooterStyle.HorizontalAlign;
            novoGrid.MasterTableView.FooterStyle.Font.Bold = MasterTableView.FooterStyle.Font.Bold;
            novoGrid.MasterTableView.FooterStyle.Wrap = MasterTableView.FooterStyle.Wrap;

            page.Controls.Add(novoGrid);
            // Binding after the copy has been added to the page runs the overridden DataBind on
            // the copy.
            novoGrid.DataBind();

            return novoGrid;
        }

        /// <summary>
        /// Lazily loads the set of expanded hierarchical indexes from ViewState, falling back to an
        /// empty set. The setter writes only to ViewState, not to the cached field.
        /// </summary>
        private HashSet<string> ItensExpandidos
        {
            get
            {
                if (_itensExpandidos == null)
                {
                    _itensExpandidos = ViewState["_itensExpandidos"] as HashSet<string> ?? new HashSet<string>();
                }
                return _itensExpandidos;
            }
            set => ViewState["_itensExpandidos"] = value;
        }

        /// <summary>
        /// Removes the descendants of a parent index. Example: parent "3" removes "3_1" and "3:0_2"
        /// but keeps "31_0", because the separator is part of the prefix.
        /// </summary>
        private void LimpaEstadoExpandidoFilhos(string indexPai, HashSet<string> estado)
        {
            // Materialized with ToList before removing, so the set isn't changed while it is being
            // enumerated.
            var todosFilhos = estado.Where(index => index.StartsWith(indexPai + "_") || index.StartsWith(indexPai + ":")).ToList();
            foreach (var index in todosFilhos)
            {
                estado.Remove(index);
            }
        }

        /// <summary>
        /// Drops saved indexes that are not among the current items, along with their descendants,
        /// so stale expansions don't return after rows disappear.
        /// </summary>
        private void RemoveEstadoItensExcluidos(IEnumerable<string> indicesAtuais)
        {
            // Works on a snapshot, so removing from ItensExpandidos inside the loop doesn't
            // disturb the Except enumeration.
            var estadoAtual = new HashSet<string>(ItensExpandidos);
            var excluidos = estadoAtual.Except(indicesAtuais).ToList();

            foreach (var index in excluidos)
            {
                ItensExpandidos.Remove(index);
                LimpaEstadoExpandidoFilhos(index, ItensExpandidos);
            }
        }

        /// <summary>
        /// Records each item's expansion before base rebinding replaces the items; collapsed items
        /// also lose their descendants' saved state.
        /// </summary>
        protected override void OnDataBinding(EventArgs e)
        {
            if (ManterItensExpandidos)
            {
                var indicesAtuais = new List<string>();

                foreach (GridDataItem item in Items)
                {
                    indicesAtuais.Add(item.ItemIndexHierarchical);

                    if (item.Expanded)
                    {
                        ItensExpandidos.Add(item.ItemIndexHierarchical);
                    }
                    else
                    {
                        ItensExpandidos.Remove(item.ItemIndexHierarchical);
                        LimpaEstadoExpandidoFilhos(item.ItemIndexHierarchical, ItensExpandidos);
                    }
                }

                RemoveEstadoItensExcluidos(indicesAtuais);
            }

            // Called last, so the state is recorded from the items as they were before the rebind.
            base.OnDataBinding(e);
        }

        /// <summary>
        /// After binding, expands each item whose hierarchical index was saved; indexes that match
        /// no current item are ignored.
        /// </summary>
        protected override void OnDataBound(EventArgs e)
        {
            if (ManterItensExpandidos)
            {
                // Ordena os indices para processar pais antes dos filhos
                var indicesOrdenados = ItensExpandidos.OrderBy(x => x).ToList();

                foreach (var indexHierarchical in indicesOrdenados)
                {
                    foreach (GridDataItem item in Items)
                    {
                        if (item.ItemIndexHierarchical == indexHierarchical)
                        {
                            item.Expanded = true;
                            break;
                        }
                    }
                }
            }
            // base.OnDataBound runs after the re-expansion, so DataBound handlers see the restored
            // state.
            base.OnDataBound(e);
        }
    }
}
