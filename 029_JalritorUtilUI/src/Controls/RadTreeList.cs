/*
 * Extends Telerik's RadTreeList with preset defaults, view-state backed sort and add-item
 * settings, and export helpers. The constructor wires ItemCreated, where the pager's page-size
 * list is rebuilt with fixed sizes plus an all-records entry, and the header gets an extra item
 * holding an add-item button whose span OnPreRender later widens. InfrastructureExporting sizes
 * and wraps Excel columns by matching exported header cells to visible columns. Clone turns paging
 * off and rebinds, then copies properties, columns and handlers into a new instance added to a
 * page, binds it, and finally restores paging on the original.
 */
#region Imports

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Web.UI;
using System.Web.UI.WebControls;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Telerik.Web.UI;

#endregion Imports

namespace Jalritor.Util.UI.Controls
{
    #region RadTreeList

    /// <summary>
    /// Classe que representa um bind de dados de uma grade.
    /// </summary>
    public class RadTreeList : Telerik.Web.UI.RadTreeList
    {
        #region Constructor

        public RadTreeList()
        {
            // PageSize starts at 50, one of the entries ItemCreated rebuilds, so the first render
            // selects "50" instead of falling back to all records.
            PageSize = 50;
            AutoGenerateColumns = false;
            AllowSorting = true;
            SortingSettings.SortToolTip = "";
            ShowFooter = false;
            CssClass = "table table-hover datagrid";
            NoRecordsText = "Nenhum registro encontrado.";
            AllowPaging = true;
            PagerStyle.ChangePageSizeLabelText = "Registros:";            
            PagerStyle.Mode = TreeListPagerMode.NextPrevNumericAndAdvanced;
            PagerStyle.PageSizeControlType = PagerDropDownControlType.RadDropDownList;

            //EstilizandoFooter
            FooterItemStyle.Font.Bold = true;

            // Wired here so every instance, including those Clone creates through
            // Activator.CreateInstance, handles item creation and export.
            ItemCreated += RadTreeList_ItemCreated;
            InfrastructureExporting += RadTreeList_InfrastructureExporting;
        }

        #endregion Constructor

        #region Public Properties

        /// <summary>
        /// Get or Set Order By string
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.Category("NewDynamic")]
        [System.ComponentModel.Description("Get the order by string to use for this grid when sorting event is triggered")]
        public string OrderBy
        {
            get
            {
                if (ViewState["pgv_orderby"] == null)
                    ViewState["pgv_orderby"] = string.Empty;

                return ViewState["pgv_orderby"].ToString();
            }
            // The setter is protected, so only this class and derived ones, as in OnSorting,
            // change the stored sort column.
            protected set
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
        public TreeListSortOrder OrderByDirection
        {
            get
            {
                if (ViewState["pgv_orderbydirection"] == null)
                    ViewState["pgv_orderbydirection"] = SortDirection.Ascending;

                return EnumHelper.RetornaEnum<TreeListSortOrder>(ViewState["pgv_orderbydirection"].ToString());
            }
            protected set
            {
                ViewState["pgv_orderbydirection"] = value;
            }
        }

        /// <summary>
        /// True only while Clone runs, and reset in its finally block; as a public read/write
        /// property it is also copied onto the clone with the value true.
        /// </summary>
        public bool IsCloning { get; set; }

        /// <summary>
        /// Reads and writes the base IsNeedDataSourceInProgress flag directly under this name.
        /// </summary>
        public bool BloquearDataBind
        {
            get { return IsNeedDataSourceInProgress; }
            set { IsNeedDataSourceInProgress = value; }
        }

        /// <summary>
        /// Defaults to false in view state; the value is read back through the Bool extension on
        /// its text.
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
        /// Empty by default; AlterHeaderRow replaces an empty value with a default label and stores
        /// it.
        /// </summary>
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

        /// <summary>
        /// AddItemTooltip, AddItemDataTooltip, WidthAuto and MarginAuto are plain properties and
        /// are not kept across postbacks.
        /// </summary>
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

        public bool WidthAuto { get; set; }

        public bool MarginAuto { get; set; }
        #endregion Public Properties

        #region protected Methods

        /// <summary>
        /// The base pre-render runs first. Inline width and margin are then applied only when the
        /// first child control is a Table, and the add-item cell span is recalculated once the
        /// items exist.
        /// </summary>
        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);

            Table tabela = null;
            if (Controls.Count > 0 && (tabela = Controls[0] as Table) != null)
            {
                if (WidthAuto)
                    tabela.Style.Add("width", "auto");
                if (MarginAuto)
                    tabela.Style.Add("margin", "auto");
            }

            AtualizarColumnSpanAddItem();
        }

        protected void RadTreeList_ItemCreated(Object sender, TreeListItemCreatedEventArgs e)
        {
            // For the pager item, the RadDropDownList Telerik creates under the id
            // "PageSizeDropDownList" is resized and its entries are replaced.
            var pagerItem = e.Item as TreeListPagerItem;

            if (pagerItem != null)
            {
                var ddlRecords = e.Item.FindControl("PageSizeDropDownList") as RadDropDownList;
                ddlRecords.Height = new Unit(30);
                ddlRecords.Width = new Unit(75);

                ddlRecords.Items.Clear();
                int recordsTotal = ((TreeListPagerItem)e.Item).Paging.DataSourceCount;

                var dicPaginacao = new Dictionary<string, string>()
                            {
                                { "5", "5" } ,
                                { "10", "10" },
                                { "25", "25" },
                                { "50", "50" },
                                { "100", "100" },
                                { "Todos", recordsTotal.ToString() }
                            };

                DropDownListItem dropDownListItem;
                foreach (var item in dicPaginacao) 
                {
                    dropDownListItem = new DropDownListItem() { Text = item.Key, Value = item.Value };
                    ddlRecords.Items.Add(dropDownListItem);
                }

                var indice = -1;
                for (int i = 0; i < ddlRecords.Items.Count; i++)
                {
                    if (ddlRecords.Items[i].Value.Equals(e.Item.OwnerTreeList.PageSize.ToString()))
                        indice = i;
                }

                if(indice == -1)
                {
                    ddlRecords.SelectedIndex = (dicPaginacao.Count - 1);
                    ((RadTreeList)sender).PageSize = recordsTotal;
                }
                else
                {
                    ddlRecords.SelectedIndex = indice;
                }
            }

            if (e.Item == null)
                return;

            // Header items receive the add-item row; other item types are left as created.
            switch (e.Item.ItemType)
            {
                case TreeListItemType.Header:
                    AlterHeaderRow(e);
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Manipula o merge de células do Excel ao realizar exportação pelo Telerik, tomando uma abordagem
        /// diferente para manter a tabela estruturada em coluna (e não em linhas)
        /// </summary>
        protected void RadTreeList_InfrastructureExporting(object sender, TreeListInfrastructureExportingEventArgs e)
        {
            RadTreeList grid = (RadTreeList)sender;
            Telerik.Web.UI.ExportInfrastructure.CellCollection cells = null;

            // Obtém todas as células do header caso o grid contenha algum registro
            if (e.ExportStructure.Tables[0].Rows.Count > 0)
                cells = e.ExportStructure.Tables[0].Rows[1].Cells;

            if (cells == null)
                return;


            // Auxilia relacionando as colunas já alteradas no Excel
            var colunasExcelAlteradas = new List<int>();
            Telerik.Web.UI.ExportInfrastructure.Cell cell;

            double widthColuna = 0;
            // Walks only the visible columns, in column order; the colunasExcelAlteradas list
            // makes columns sharing a header text claim successive cells, so two "Total" columns
            // take the first and then the second "Total" cell.
            foreach (var coluna in grid.Columns.Where(x => x.Visible))
            {
                // Obtém a primeira célula do Excel (documento parseado) que foi trivialmente criada conforme cabeçalho
                // e que ainda não foi alterada anteriormente em nenhuma iteração das colunas.
                cell = cells.FirstOrDefault(x => x.Text == coluna.HeaderText && !colunasExcelAlteradas.Contains(x.ColIndex));

                if (cell != null)
                {
                    // The starting width is the header width when positive, otherwise the item
                    // width; a header width of 0 and an item width of 110 gives 110.
                    widthColuna = coluna.HeaderStyle.Width.Value > 0 ? coluna.HeaderStyle.Width.Value : coluna.ItemStyle.Width.Value;

                    // Largura do coluna tomando como base o maior texto entre o cabeçalho e os itens listados
                    using (var valorImage = new System.Drawing.Bitmap(1, 1))
                    using (var grafico = System.Drawing.Graphics.FromImage(valorImage))
                    {
                        // Measures the header cell text in bold Arial at the export cell's font
                        // size on a throwaway 1x1 bitmap; a measured 140 would raise the width
                        // from 110 to 140.
                        System.Drawing.SizeF widthOcupado = grafico.MeasureString(cell.Text, new System.Drawing.Font("Arial", (float)cell.Style.Font.Size.Unit.Value, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point));
                        if (widthColuna < widthOcupado.Width)
                            widthColuna = widthOcupado.Width;
                    }

                    // Atualiza a largura da coluna
                    if (widthColuna > 0)
                        e.ExportStructure.Tables[0].Columns[cell.ColIndex].Width = widthColuna;

                    // Faz a manipulação das células (para fazer quebra de linha usando Alt + Enter)
                    // Porque ao definir a regra de qualidade para fixar apenas a linha do header, e criar nova linha para o rodapé,
                    // torna-se limitante a ação de manipular as colunas no Excel através da cell específica do header
                    foreach (var ecell in e.ExportStructure.Tables[0].Columns[cell.ColIndex].Cells)
                    {
                        // Every cell of the column, header and data alike, wraps its text and
                        // aligns to the top.
                        ecell.TextWrap = true;
                        ecell.Style.VerticalAlign = System.Web.UI.WebControls.VerticalAlign.Top;
                    }

                    // Recorded so later columns with the same header text skip this cell.
                    colunasExcelAlteradas.Add(cell.ColIndex);
                }
            }
        }

        /// <summary>
        /// A cleared sort (None) resets OrderBy to empty and the direction to None. Otherwise the
        /// direction is taken from the control's new sort order, not toggled. The base call comes
        /// last, so Sorting handlers already see the new values.
        /// </summary>
        protected override void OnSorting(TreeListSortEventArgs e)
        {
            if (e.NewSortOrder == TreeListSortOrder.None)
            {
                OrderBy = string.Empty;
                OrderByDirection = TreeListSortOrder.None;
            }
            else
            {
                TreeListSortOrder direction = e.NewSortOrder;

                // Direction follows the control's new sort order, kept per sort expression in view
                // state.
                ViewState[e.SortExpression] = direction;

                OrderBy = e.SortExpression;
                OrderByDirection = direction;
            }

            base.OnSorting(e);
        }

        #endregion protected Methods

        #region private Methods

        /// <summary>
        /// Does nothing unless AddItem is set; an empty text or icon is replaced by a default and
        /// stored back in view state.
        /// </summary>
        private void AlterHeaderRow(TreeListItemCreatedEventArgs e)
        {
            if (!AddItem) return;

            if (string.IsNullOrEmpty(AddItemText))
                AddItemText = "Adicionar";

            if (string.IsNullOrEmpty(AddItemIcon))
                AddItemIcon = "fa-regular fa-plus-circle";

            var lnkAddItem = new LinkButton();
            lnkAddItem.ID = "lnkAddItem";
            lnkAddItem.Text = string.Format("<i class=\"{0}\"></i> {1}", AddItemIcon, AddItemText);
            lnkAddItem.CssClass = "btn btn-secondary d-inline-block";

            // With no tooltip, the title falls back to the button text, for example "Adicionar".
            if (!string.IsNullOrEmpty(AddItemTooltip))
                lnkAddItem.Attributes.Add("title", AddItemTooltip);
            else
                lnkAddItem.Attributes.Add("title", AddItemText);

            if (!string.IsNullOrEmpty(AddItemDataTooltip))
                lnkAddItem.Attributes.Add("data-tooltip", AddItemDataTooltip);

            lnkAddItem.Command += lnkAddItem_Click;

            // The header is taken out of its parent: the second child when there is more than one,
            // otherwise the first. The parent is then cleared and refilled with the new add-item
            // item followed by that header, so the button row renders above the column titles;
            // other children are not added back.
            var parent = e.Item.Parent;
            TreeListHeaderItem headerRow = null;

            if (parent.Controls.Count > 1)
                headerRow = (TreeListHeaderItem)parent.Controls[1];
            else
                headerRow = (TreeListHeaderItem)parent.Controls[0];

            parent.Controls.Clear();

            var headerAddItem = new TreeListHeaderItem(this, TreeListItemType.Header, false);
            headerAddItem.ID = "headerAddItem";

            // Adds one hidden cell for each entry in Columns, visible or not, and only the first
            // of them gets an empty Label.
            for (int i = 0; i < Columns.Count; i++)
            {
                var td = new TreeListTableHeaderCell();

                if (headerAddItem.Cells.Count == 0)
                    td.Controls.Add(new Label());

                td.ColumnSpan = 1;
                td.CssClass = "d-none";
                headerAddItem.Cells.Add(td);
            }

            // The visible cell starts with a span of 1; AtualizarColumnSpanAddItem widens it
            // during OnPreRender.
            var cellAddItem = new TreeListTableHeaderCell();
            cellAddItem.ID = "cellAddItem";
            cellAddItem.Controls.Add(lnkAddItem);
            cellAddItem.ColumnSpan = 1;
            cellAddItem.CssClass = "border-0 text-right";

            headerAddItem.Cells.Add(cellAddItem);

            parent.Controls.Add(headerAddItem);
            parent.Controls.Add(headerRow);
        }

        /// <summary>
        /// Finds the header item with the id "headerAddItem", if there is one, and sets the button
        /// cell's span to the visible column count + 1 + GetMaximumNestedLevel(); 4 visible columns
        /// with a maximum nesting level of 2 gives 7.
        /// </summary>
        private void AtualizarColumnSpanAddItem()
        {
            var headerItemAddItem = GetItems(TreeListItemType.Header).FirstOrDefault(x => x.ID == "headerAddItem");

            if (headerItemAddItem != null)
            {
                var cellAddItem = headerItemAddItem.FindControl("cellAddItem") as TreeListTableHeaderCell;

                if (cellAddItem != null)
                {
                    int levelHierarquica = GetMaximumNestedLevel();
                    cellAddItem.ColumnSpan = Columns.Where(x => x.Visible).Count() + 1 + levelHierarquica;
                }
            }
        }

        /// <summary>
        /// Raises ItemCommand with the command name "AddItem", an empty argument and null item and
        /// source, so handlers detect it by command name.
        /// </summary>
        protected void lnkAddItem_Click(object sender, EventArgs e)
        {
            var args = new CommandEventArgs("AddItem", string.Empty);
            OnItemCommand(new TreeListCommandEventArgs(null, null, args));
        }

        #endregion private Methods

        #region public Methods

        /// <summary>
        /// Paging is switched off and the original rebound first, so Items holds every row when
        /// expanded items are collected, and the reflection copy carries AllowPaging false and
        /// IsCloning true onto the clone.
        /// </summary>
        public RadTreeList Clone(Page page, RadTreeListItensExpandidos itensExpandidos = null, string idClone = "")
        {
            IsCloning = true;
            bool tempAllowPaging = AllowPaging;

            try
            {
                if (tempAllowPaging)
                {
                    AllowPaging = false;
                    Rebind();
                }

                var newGrid = (RadTreeList)Activator.CreateInstance(GetType());

                // Foreach system property 
                foreach (var prop in GetType().GetProperties())
                {
                    // both read and write
                    if (prop.CanRead && prop.CanWrite && prop.Name != "InnerHtml" && prop.Name != "InnerText" && prop.Name != "Page")
                        prop.SetValue(newGrid, prop.GetValue(this, null));
                }

                // The same column objects are added to the new grid; they are not copied.
                foreach (TreeListColumn coluna in Columns)
                    newGrid.Columns.Add(coluna);

                // Fills the caller's list with the original's expanded items, parents before
                // children, and records the deepest nesting level.
                if (itensExpandidos != null)
                {
                    PopulaItensExpandidos(Items, itensExpandidos.Itens);
                    itensExpandidos.MaiorNivel = GetMaximumNestedLevel();
                }

                if (!string.IsNullOrWhiteSpace(idClone))
                    newGrid.ID = idClone;

                // Copies the original's event handler list, so handlers the page attached also
                // fire on the clone.
                newGrid.Events.AddHandlers(Events);

                // Add to the calling page
                page.Controls.Add(newGrid);
                // Databind is needed
                newGrid.DataBind();

                return newGrid;
            }
            catch (Exception ex)
            {
                // Any failure, in the reflection copy or in binding included, is wrapped in
                // RegraDeNegocioException with the original exception as inner; the finally block
                // still runs.
                throw new RegraDeNegocioException("Ocorreu um erro durante a exportação do grid", ex);
            }
            finally
            {
                // Runs on success and on failure: it clears IsCloning and, if paging was on, turns
                // it back on and rebinds the original after the clone has been bound.
                IsCloning = false;

                if (tempAllowPaging)
                {
                    AllowPaging = tempAllowPaging;
                    Rebind();
                }
            }
        }

        /// <summary>
        /// Depth-first walk in which an expanded item is added before its children are searched;
        /// children of a collapsed item are never visited.
        /// </summary>
        private void PopulaItensExpandidos(List<TreeListDataItem> itens, List<TreeListDataItem> itensExpandidos)
        {
            foreach (var item in itens)
            {
                if (item.Expanded)
                {
                    itensExpandidos.Add(item);
                    PopulaItensExpandidos(item.ChildItems, itensExpandidos);
                }
            }
        }

        /// <summary>
        /// Adds a template column bound to dataField, by default with 110-unit header and item
        /// widths, right alignment and no item wrapping. OrderIndex is set only when above 0 and
        /// the template only when one is given, while visible is applied as passed.
        /// </summary>
        public virtual void AdicionarColuna(string dataField, string headerText, string uniqueName, ITemplate itemTemplate = null, int orderIndex = 0, bool visible = true, bool aplicarEstiloPadrao = true)
        {
            var column = new TreeListTemplateColumn { DataField = dataField, HeaderText = headerText, UniqueName = uniqueName };

            if (aplicarEstiloPadrao)
            {
                column.HeaderStyle.Width = new Unit(110);
                column.HeaderStyle.HorizontalAlign = HorizontalAlign.Right;
                column.ItemStyle.Wrap = false;
                column.ItemStyle.Width = new Unit(110);
                column.ItemStyle.HorizontalAlign = HorizontalAlign.Right;
            }

            if (orderIndex > 0)
            {
                column.OrderIndex = orderIndex;
            }

            if (itemTemplate != null)
            {
                column.ItemTemplate = itemTemplate;
            }

            column.Visible = visible;
            Columns.Add(column);
        }

        #endregion public Methods
    }

    #endregion RadTreeList

    /// <summary>
    /// Holds Clone's output: Itens starts as an empty list and receives the expanded data items,
    /// and MaiorNivel receives the deepest nesting level.
    /// </summary>
    public class RadTreeListItensExpandidos
    {
        public RadTreeListItensExpandidos()
        {
            Itens = new List<TreeListDataItem>();
        }

        public List<TreeListDataItem> Itens { get; set; }

        public int MaiorNivel { get; set; }
    }
}
