// Plain stand-in for Telerik.Web.UI's RadGrid (a commercial control library that no registry
// serves): a data-bound web control holding the table views, columns, items and events the code
// uses. It renders no grid of its own.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Web.UI;
using System.Web.UI.WebControls;
using Telerik.Web.UI.ExportInfrastructure;

namespace Telerik.Web.UI
{
    public enum ExportType { Excel, ExcelML, Word, Pdf, Csv }

    public enum GridSortOrder { None, Ascending, Descending }

    public enum GridItemType { Header, Item, AlternatingItem, Footer, Pager, NestedView, CommandItem, EditFormItem, GroupHeader, FilteringItem, NoRecordsItem }

    public class RadGrid : DataBoundControl
    {
        private GridTableView masterTableView;

        public RadGrid()
        {
            PagerStyle = new GridPagerStyle();
            SortingSettings = new SortingSettings();
            HierarchySettings = new HierarchySettings();
        }

        /// <summary>
        /// Stored only: the stub never reads Culture, the sorting and paging switches or the page
        /// settings, so they change no binding or output.
        /// </summary>
        public CultureInfo Culture { get; set; }
        public bool AllowSorting { get; set; }
        public bool AllowPaging { get; set; }
        public bool AllowCustomPaging { get; set; }
        public bool AutoGenerateColumns { get; set; } = true;
        public GridLines GridLines { get; set; }
        public int CellSpacing { get; set; }
        public int PageSize { get; set; } = 10;
        public int CurrentPageIndex { get; set; }
        public int VirtualItemCount { get; set; }
        public GridPagerStyle PagerStyle { get; private set; }
        public SortingSettings SortingSettings { get; private set; }
        public HierarchySettings HierarchySettings { get; private set; }
        public GridExportSettings ExportSettings { get; } = new GridExportSettings();

        public GridTableView MasterTableView
        {
            get { return masterTableView ?? (masterTableView = new GridTableView(this)); }
        }

        public GridColumnCollection Columns { get { return MasterTableView.Columns; } }

        public GridDataItemCollection Items { get { return MasterTableView.Items; } }

        public event GridItemEventHandler ItemCreated;
        public event GridItemEventHandler ItemDataBound;
        public event GridCommandEventHandler ItemCommand;
        public event GridSortCommandEventHandler SortCommand;
        public event GridPageChangedEventHandler PageIndexChanged;
        public event EventHandler<GridHTMLExportingEventArgs> HTMLExporting;
        public event OnGridExportingEventHandler GridExporting;
        public event EventHandler<GridInfrastructureExportingEventArgs> InfrastructureExporting;

        /// <summary>
        /// Telerik's Rebind raises NeedDataSource before binding; this stub has no such event and
        /// only calls DataBind on the data source already set.
        /// </summary>
        public virtual void Rebind()
        {
            DataBind();
        }

        /// <summary>
        /// Exports the master table's visible, exportable columns of every bound record to the
        /// current response in the format given.
        /// </summary>
        internal void Exportar(ExportType tipo)
        {
            var colunas = Columns.FindAll(c => c.Visible && c.Exportable);
            var exportador = new Exportador { EstiloCabecalho = MasterTableView.HeaderStyle };
            foreach (var coluna in colunas)
            {
                exportador.Cabecalhos.Add(coluna.HeaderText);
                exportador.Larguras.Add(coluna.HeaderStyle.Width.Value > 0 ? coluna.HeaderStyle.Width.Value : coluna.ItemStyle.Width.Value);
            }
            foreach (GridDataItem item in MasterTableView.Items)
                exportador.Linhas.Add(colunas.ConvertAll(c => Exportador.Valor(item.DataItem, c.DataField)));

            string nome = ExportSettings.FileName;
            bool grade = MasterTableView.GridLines != GridLines.None;
            // Only Excel, Word and Pdf write output; ExcelML and Csv, which Telerik exports, fall
            // through and send nothing.
            switch (tipo)
            {
                case ExportType.Excel:
                    var infraestrutura = new GridInfrastructureExportingEventArgs(exportador.Estrutura());
                    OnInfrastructureExporting(infraestrutura);
                    Exportador.Enviar(Exportador.Html(infraestrutura.ExportStructure, null, grade), "application/vnd.ms-excel", nome + ".xls", ExportSettings.OpenInNewWindow);
                    break;
                case ExportType.Word:
                    var html = new GridHTMLExportingEventArgs();
                    OnHTMLExporting(html);
                    var saida = new GridExportingArgs { ExportType = tipo, ExportOutput = Exportador.Html(exportador.Estrutura(), html.Styles.ToString(), grade) };
                    OnGridExporting(saida);
                    Exportador.Enviar(saida.ExportOutput, "application/msword", nome + ".doc", ExportSettings.OpenInNewWindow);
                    break;
                case ExportType.Pdf:
                    Exportador.Enviar(exportador.Pdf(ExportSettings.Pdf, ExportSettings.Pdf.PageHeader.MiddleCell.Text), "application/pdf", nome + ".pdf", ExportSettings.OpenInNewWindow);
                    break;
            }
        }

        protected virtual void OnItemCreated(GridItemEventArgs e) { ItemCreated?.Invoke(this, e); }
        protected virtual void OnItemDataBound(GridItemEventArgs e) { ItemDataBound?.Invoke(this, e); }
        protected virtual void OnItemCommand(GridCommandEventArgs e) { ItemCommand?.Invoke(this, e); }
        protected virtual void OnSortCommand(GridSortCommandEventArgs e) { SortCommand?.Invoke(this, e); }
        protected virtual void OnPageIndexChanged(GridPageChangedEventArgs e) { PageIndexChanged?.Invoke(this, e); }
        protected virtual void OnHTMLExporting(GridHTMLExportingEventArgs e) { HTMLExporting?.Invoke(this, e); }
        protected virtual void OnGridExporting(GridExportingArgs e) { GridExporting?.Invoke(this, e); }
        protected virtual void OnInfrastructureExporting(GridInfrastructureExportingEventArgs e) { InfrastructureExporting?.Invoke(this, e); }

        /// <summary>
        /// Binding fills the master table's items, one GridDataItem a record of the data source.
        /// </summary>
        protected override void PerformDataBinding(IEnumerable data)
        {
            base.PerformDataBinding(data);
            MasterTableView.Items.Clear();
            if (data == null) return;
            // Every record of the source is bound and each item gets GridItemType.Item, while
            // Telerik binds only the current page when paging is on and marks every other row
            // AlternatingItem.
            int indice = 0;
            foreach (var registro in data)
            {
                var item = new GridDataItem(MasterTableView, indice, indice) { DataItem = registro };
                MasterTableView.Items.Add(item);
                OnItemCreated(new GridItemEventArgs(item));
                OnItemDataBound(new GridItemEventArgs(item));
                indice++;
            }
        }
    }

    public class GridTableView
    {
        public GridTableView(RadGrid ownerGrid)
        {
            OwnerGrid = ownerGrid;
            PagerStyle = new GridPagerStyle();
            FooterStyle = new TableItemStyle();
        }

        public RadGrid OwnerGrid { get; private set; }
        public string Name { get; set; }
        public string CssClass { get; set; }
        public bool EnableHierarchyExpandAll { get; set; }
        public bool AllowMultiColumnSorting { get; set; }
        public bool RetrieveDataTypeFromFirstItem { get; set; }
        public bool ShowHeadersWhenNoRecords { get; set; }
        public string NoDetailRecordsText { get; set; }
        public string NoMasterRecordsText { get; set; }
        public bool AllowPaging { get; set; }
        public bool AllowCustomPaging { get; set; }
        public bool AllowSorting { get; set; }
        public bool AllowCustomSorting { get; set; }
        public int VirtualItemCount { get; set; }
        public GridPagerStyle PagerStyle { get; private set; }
        public TableItemStyle FooterStyle { get; private set; }
        public TableItemStyle HeaderStyle { get; } = new TableItemStyle();
        public GridLines GridLines { get; set; }
        public GridTableViewCollection DetailTables { get; } = new GridTableViewCollection();
        public GridColumnCollection Columns { get; } = new GridColumnCollection();
        public GridDataItemCollection Items { get; } = new GridDataItemCollection();
        /// <summary>
        /// Never filled, so GetItems finds no header, pager or footer items, which Telerik creates
        /// when it binds.
        /// </summary>
        private readonly List<GridItem> outrosItens = new List<GridItem>();

        public void ExportToExcel() { OwnerGrid.Exportar(ExportType.Excel); }

        public void ExportToWord() { OwnerGrid.Exportar(ExportType.Word); }

        public void ExportToPdf() { OwnerGrid.Exportar(ExportType.Pdf); }

        /// <summary>
        /// The column of this unique name; like the control, a name the table does not hold throws.
        /// </summary>
        public GridColumn GetColumn(string uniqueName)
        {
            var coluna = Columns.FindByUniqueNameSafe(uniqueName);
            if (coluna == null)
                throw new InvalidOperationException("Cannot find a column with UniqueName '" + uniqueName + "'");
            return coluna;
        }

        public GridItem[] GetItems(GridItemType tipo)
        {
            var itens = new List<GridItem>();
            foreach (GridItem item in Items) if (item.ItemType == tipo) itens.Add(item);
            foreach (GridItem item in outrosItens) if (item.ItemType == tipo) itens.Add(item);
            return itens.ToArray();
        }
    }

    public class GridTableViewCollection : List<GridTableView>
    {
    }

    public class GridItem : TableRow
    {
        public GridItem(GridTableView ownerTableView, GridItemType itemType)
        {
            OwnerTableView = ownerTableView;
            ItemType = itemType;
        }

        public GridTableView OwnerTableView { get; private set; }
        public GridItemType ItemType { get; private set; }
        public object DataItem { get; set; }
        public bool Expanded { get; set; }
        public string ItemIndexHierarchical { get; set; }
    }

    public class GridDataItem : GridItem
    {
        /// <summary>
        /// The dataSetIndex argument is ignored; no DataSetIndex is kept as on Telerik's item.
        /// </summary>
        public GridDataItem(GridTableView ownerTableView, int itemIndex, int dataSetIndex) : base(ownerTableView, GridItemType.Item)
        {
            ItemIndex = itemIndex;
            ItemIndexHierarchical = itemIndex.ToString(CultureInfo.InvariantCulture);
            ChildItem = new GridNestedViewItem(ownerTableView);
        }

        public int ItemIndex { get; private set; }
        public GridNestedViewItem ChildItem { get; private set; }
    }

    public class GridNestedViewItem : GridItem
    {
        public GridNestedViewItem(GridTableView ownerTableView) : base(ownerTableView, GridItemType.NestedView) { }

        /// <summary>
        /// Stays empty, since the stub never binds DetailTables, unlike Telerik's hierarchy.
        /// </summary>
        public GridTableView[] NestedTableViews { get; set; } = new GridTableView[0];
    }

    public class GridDataItemCollection : List<GridDataItem>
    {
    }

    public class GridHeaderItem : GridItem
    {
        /// <summary>
        /// Both index arguments are ignored.
        /// </summary>
        public GridHeaderItem(GridTableView ownerTableView, int itemIndex, int dataSetIndex) : base(ownerTableView, GridItemType.Header) { }
    }

    public class GridPagerItem : GridItem
    {
        public GridPagerItem(GridTableView ownerTableView) : base(ownerTableView, GridItemType.Pager) { }
    }

    public class GridTHead : WebControl
    {
        public GridTHead() : base(HtmlTextWriterTag.Thead) { }
    }

    public class GridTableHeaderCell : TableHeaderCell
    {
    }

    public class GridColumn
    {
        public string UniqueName { get; set; }
        public string HeaderText { get; set; }
        public string DataField { get; set; }
        public bool Visible { get; set; } = true;
        public bool Exportable { get; set; } = true;
        public TableItemStyle HeaderStyle { get; } = new TableItemStyle();
        public TableItemStyle ItemStyle { get; } = new TableItemStyle();
        public TableItemStyle FooterStyle { get; } = new TableItemStyle();

        public virtual GridColumn Clone()
        {
            var copia = (GridColumn)MemberwiseClone();
            copia.HeaderStyle.CopyFrom(HeaderStyle);
            copia.ItemStyle.CopyFrom(ItemStyle);
            copia.FooterStyle.CopyFrom(FooterStyle);
            return copia;
        }
    }

    public class GridBoundColumn : GridColumn
    {
    }

    public class GridColumnCollection : List<GridColumn>
    {
        /// <summary>
        /// The column of this unique name, or null.
        /// </summary>
        public GridColumn FindByUniqueNameSafe(string uniqueName)
        {
            return Find(c => c.UniqueName == uniqueName);
        }
    }

    public delegate void GridItemEventHandler(object sender, GridItemEventArgs e);
    public delegate void GridCommandEventHandler(object sender, GridCommandEventArgs e);
    public delegate void GridSortCommandEventHandler(object sender, GridSortCommandEventArgs e);
    public delegate void GridPageChangedEventHandler(object sender, GridPageChangedEventArgs e);
    public delegate void OnGridExportingEventHandler(object sender, GridExportingArgs e);

    public class GridItemEventArgs : EventArgs
    {
        public GridItemEventArgs(GridItem item) { Item = item; }
        public GridItem Item { get; private set; }
    }

    public class GridCommandEventArgs : CommandEventArgs
    {
        public GridCommandEventArgs(GridItem item, object commandSource, CommandEventArgs originalArgs) : base(originalArgs)
        {
            Item = item;
            CommandSource = commandSource;
        }

        public GridItem Item { get; private set; }
        public object CommandSource { get; private set; }
    }

    public class GridSortCommandEventArgs : GridCommandEventArgs
    {
        public GridSortCommandEventArgs(string sortExpression, GridSortOrder oldSortOrder, GridSortOrder newSortOrder)
            : base(null, null, new CommandEventArgs("Sort", sortExpression))
        {
            SortExpression = sortExpression;
            OldSortOrder = oldSortOrder;
            NewSortOrder = newSortOrder;
        }

        public string SortExpression { get; private set; }
        public GridSortOrder OldSortOrder { get; private set; }
        public GridSortOrder NewSortOrder { get; private set; }
    }

    public class GridPageChangedEventArgs : GridCommandEventArgs
    {
        public GridPageChangedEventArgs(GridItem item, object commandSource, int newPageIndex)
            : base(item, commandSource, new CommandEventArgs("Page", newPageIndex))
        {
            NewPageIndex = newPageIndex;
        }

        public int NewPageIndex { get; private set; }
    }

    public class GridHTMLExportingEventArgs : EventArgs
    {
        public System.Text.StringBuilder Styles { get; } = new System.Text.StringBuilder();
    }

    public class GridExportingArgs : EventArgs
    {
        public string ExportOutput { get; set; }
        public ExportType ExportType { get; set; }
    }

    public class GridInfrastructureExportingEventArgs : EventArgs
    {
        public GridInfrastructureExportingEventArgs(ExportStructure exportStructure) { ExportStructure = exportStructure; }
        public ExportStructure ExportStructure { get; private set; }
    }
}
