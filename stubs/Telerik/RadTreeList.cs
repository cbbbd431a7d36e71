// Plain stand-in for Telerik.Web.UI's RadTreeList (a commercial control library that no registry
// serves): a data-bound web control holding the columns, items, paging and events the code uses.
// It renders no tree of its own.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;
using Telerik.Web.UI.ExportInfrastructure;

namespace Telerik.Web.UI
{
    public enum TreeListSortOrder { None, Ascending, Descending }

    public enum TreeListItemType { Header, Item, AlternatingItem, Footer, Pager, NoRecordsItem, EditFormItem }

    public class RadTreeList : DataBoundControl
    {
        public RadTreeList()
        {
            PagerStyle = new TreeListPagerStyle();
            SortingSettings = new SortingSettings();
        }

        /// <summary>
        /// The paging and sorting switches are only stored. This stub binds every record at once
        /// and sorts nothing, whereas the real control pages and sorts when AllowPaging and
        /// AllowSorting are set.
        /// </summary>
        public int PageSize { get; set; } = 10;
        public bool AutoGenerateColumns { get; set; } = true;
        public bool AllowSorting { get; set; }
        public bool AllowPaging { get; set; }
        public bool ShowFooter { get; set; }
        public string NoRecordsText { get; set; }
        public bool IsNeedDataSourceInProgress { get; set; }
        public TreeListPagerStyle PagerStyle { get; private set; }
        public SortingSettings SortingSettings { get; private set; }
        public TableItemStyle FooterItemStyle { get; } = new TableItemStyle();
        public TreeListColumnCollection Columns { get; } = new TreeListColumnCollection();
        public List<TreeListDataItem> Items { get; } = new List<TreeListDataItem>();
        public bool IsExporting { get; set; }
        public TreeListGridLines GridLines { get; set; }
        public Unit ExpandCollapseColumnWidth { get; set; }
        public TreeListExportSettings ExportSettings { get; } = new TreeListExportSettings();

        // Hierarchy indexes of the expanded items, kept across binds.
        private readonly HashSet<string> expandidos = new HashSet<string>();
        private readonly List<TreeListItem> outrosItens = new List<TreeListItem>();

        public event EventHandler<TreeListItemCreatedEventArgs> ItemCreated;
        /// <summary>
        /// Nothing here calls OnItemCommand or OnSorting, so ItemCommand and SortCommand are never
        /// raised in this stub. The real control raises them for postback commands and sort clicks.
        /// </summary>
        public event EventHandler<TreeListCommandEventArgs> ItemCommand;
        public event EventHandler<TreeListSortEventArgs> SortCommand;
        public event EventHandler<TreeListInfrastructureExportingEventArgs> InfrastructureExporting;

        /// <summary>
        /// Rebind only calls DataBind here. The real RadTreeList's Rebind raises NeedDataSource, an
        /// event this stub does not declare.
        /// </summary>
        public virtual void Rebind()
        {
            DataBind();
        }

        /// <summary>
        /// Only data items come back. The stub creates no header, footer, pager or no-records rows,
        /// and nothing adds to outrosItens, whereas the real control returns those rows too.
        /// </summary>
        public IEnumerable<TreeListItem> GetItems(TreeListItemType tipo)
        {
            foreach (var item in Items) if (item.ItemType == tipo) yield return item;
            foreach (var item in outrosItens) if (item.ItemType == tipo) yield return item;
        }

        /// <summary>
        /// The deepest level of nesting among the items, 0 when no item has children.
        /// </summary>
        public int GetMaximumNestedLevel()
        {
            int maior = 0;
            foreach (var item in Items) maior = Math.Max(maior, Nivel(item));
            return maior;
        }

        private static int Nivel(TreeListDataItem item)
        {
            int maior = 0;
            foreach (var filho in item.ChildItems) maior = Math.Max(maior, 1 + Nivel(filho));
            return maior;
        }

        public void ExpandAllItems()
        {
            foreach (var item in Todos()) Expandir(item, true);
        }

        public void CollapseAllItems()
        {
            expandidos.Clear();
            foreach (var item in Todos()) item.Expanded = false;
        }

        /// <summary>
        /// Expands the items above the given nesting level (0: none).
        /// </summary>
        public void ExpandToLevel(int nivel)
        {
            foreach (var item in Todos())
                if (item.HierarchyIndex.NestedLevel < nivel) Expandir(item, true);
        }

        /// <summary>
        /// Expands the item and its descendants down to the given number of levels.
        /// </summary>
        public void ExpandItemToLevel(TreeListDataItem item, int niveis)
        {
            if (item == null || niveis <= 0) return;
            Expandir(item, true);
            foreach (var filho in item.ChildItems) ExpandItemToLevel(filho, niveis - 1);
        }

        public void ExportToExcel() { Exportar(ExportType.Excel); }

        public void ExportToPdf() { Exportar(ExportType.Pdf); }

        /// <summary>
        /// Exports the visible columns of the shown items (root items, and the children of
        /// expanded ones) to the current response.
        /// </summary>
        private void Exportar(ExportType tipo)
        {
            var colunas = Columns.FindAll(c => c.Visible);
            var exportador = new Exportador { EstiloCabecalho = tipo == ExportType.Pdf ? ExportSettings.Pdf.HeaderStyle : ExportSettings.Excel.HeaderStyle };
            foreach (var coluna in colunas)
            {
                exportador.Cabecalhos.Add(coluna.HeaderText);
                exportador.Larguras.Add(coluna.HeaderStyle.Width.Value > 0 ? coluna.HeaderStyle.Width.Value : coluna.ItemStyle.Width.Value);
            }
            foreach (var item in Mostrados(Items))
                exportador.Linhas.Add(colunas.ConvertAll(c => Exportador.Valor(item.DataItem, c.DataField)));

            string nome = ExportSettings.FileName;
            if (tipo == ExportType.Pdf)
            {
                Exportador.Enviar(exportador.Pdf(ExportSettings.Pdf, null), "application/pdf", nome + ".pdf", ExportSettings.OpenInNewWindow);
                return;
            }
            var infraestrutura = new TreeListInfrastructureExportingEventArgs(exportador.Estrutura());
            OnInfrastructureExporting(infraestrutura);
            Exportador.Enviar(Exportador.Html(infraestrutura.ExportStructure, null, GridLines != TreeListGridLines.None || ExportSettings.Excel.ShowGridlines),
                "application/vnd.ms-excel", nome + ".xls", ExportSettings.OpenInNewWindow);
        }

        private static IEnumerable<TreeListDataItem> Mostrados(List<TreeListDataItem> itens)
        {
            foreach (var item in itens)
            {
                yield return item;
                if (item.Expanded)
                    foreach (var filho in Mostrados(item.ChildItems)) yield return filho;
            }
        }

        private void Expandir(TreeListDataItem item, bool expandido)
        {
            item.Expanded = expandido;
            if (expandido) expandidos.Add(item.HierarchyIndex.ToString()); else expandidos.Remove(item.HierarchyIndex.ToString());
        }

        private IEnumerable<TreeListDataItem> Todos()
        {
            var pilha = new Stack<TreeListDataItem>(Items);
            while (pilha.Count > 0)
            {
                var item = pilha.Pop();
                yield return item;
                foreach (var filho in item.ChildItems) pilha.Push(filho);
            }
        }

        /// <summary>
        /// Where the item stands: its nesting level and its position at each level.
        /// </summary>
        internal TreeListHierarchyIndex IndiceDe(TreeListDataItem procurado)
        {
            var caminho = new List<int>();
            return Procurar(Items, procurado, caminho) ? new TreeListHierarchyIndex(caminho) : new TreeListHierarchyIndex(new List<int>());
        }

        private static bool Procurar(List<TreeListDataItem> itens, TreeListDataItem procurado, List<int> caminho)
        {
            for (int i = 0; i < itens.Count; i++)
            {
                caminho.Add(i);
                if (itens[i] == procurado || Procurar(itens[i].ChildItems, procurado, caminho)) return true;
                caminho.RemoveAt(caminho.Count - 1);
            }
            return false;
        }

        protected virtual void OnItemCreated(TreeListItemCreatedEventArgs e) { ItemCreated?.Invoke(this, e); }
        protected virtual void OnItemCommand(TreeListCommandEventArgs e) { ItemCommand?.Invoke(this, e); }
        protected virtual void OnSorting(TreeListSortEventArgs e) { SortCommand?.Invoke(this, e); }
        protected virtual void OnInfrastructureExporting(TreeListInfrastructureExportingEventArgs e) { InfrastructureExporting?.Invoke(this, e); }

        /// <summary>
        /// Every record becomes a root item with no children, because this stub ignores key and
        /// parent-key fields. The real control builds the hierarchy from DataKeyNames and
        /// ParentDataKeyNames. So after a bind, GetMaximumNestedLevel gives 0 here, and
        /// ItemDataBound is never raised.
        /// </summary>
        protected override void PerformDataBinding(IEnumerable data)
        {
            base.PerformDataBinding(data);
            Items.Clear();
            if (data == null) return;
            foreach (var registro in data)
            {
                var item = new TreeListDataItem(this) { DataItem = registro };
                Items.Add(item);
                item.Expanded = expandidos.Contains(item.HierarchyIndex.ToString());
                OnItemCreated(new TreeListItemCreatedEventArgs(item));
            }
        }
    }

    public class TreeListItem : TableRow
    {
        public TreeListItem(RadTreeList ownerTreeList, TreeListItemType itemType)
        {
            OwnerTreeList = ownerTreeList;
            ItemType = itemType;
        }

        public RadTreeList OwnerTreeList { get; private set; }
        public TreeListItemType ItemType { get; private set; }
    }

    public class TreeListDataItem : TreeListItem
    {
        public TreeListDataItem(RadTreeList ownerTreeList) : base(ownerTreeList, TreeListItemType.Item) { }

        public object DataItem { get; set; }
        public bool Expanded { get; set; }
        public List<TreeListDataItem> ChildItems { get; } = new List<TreeListDataItem>();

        public TreeListHierarchyIndex HierarchyIndex { get { return OwnerTreeList.IndiceDe(this); } }

        /// <summary>
        /// The value of the record's field of this name.
        /// </summary>
        public object GetDataKeyValue(string keyName)
        {
            return DataBinder.Eval(DataItem, keyName);
        }
    }

    public class TreeListHierarchyIndex
    {
        private readonly List<int> posicoes;

        internal TreeListHierarchyIndex(List<int> posicoes) { this.posicoes = posicoes; }

        /// <summary>0 for a root item, 1 for its children and so on.</summary>
        public int NestedLevel { get { return Math.Max(0, posicoes.Count - 1); } }

        public override string ToString() { return string.Join(":", posicoes); }
    }

    public class TreeListHeaderItem : TreeListItem
    {
        public TreeListHeaderItem(RadTreeList ownerTreeList, TreeListItemType itemType, bool isAlternate) : base(ownerTreeList, itemType) { }
    }

    public class TreeListPagingManager
    {
        public int DataSourceCount { get; set; }
    }

    public class TreeListPagerItem : TreeListItem
    {
        public TreeListPagerItem(RadTreeList ownerTreeList) : base(ownerTreeList, TreeListItemType.Pager) { }

        public TreeListPagingManager Paging { get; } = new TreeListPagingManager();
    }

    public class TreeListTableHeaderCell : TableHeaderCell
    {
    }

    public class TreeListColumn
    {
        public string UniqueName { get; set; }
        public string HeaderText { get; set; }
        public string DataField { get; set; }
        public bool Visible { get; set; } = true;
        public int OrderIndex { get; set; }
        public TableItemStyle HeaderStyle { get; } = new TableItemStyle();
        public TableItemStyle ItemStyle { get; } = new TableItemStyle();
    }

    public class TreeListTemplateColumn : TreeListColumn
    {
        public ITemplate ItemTemplate { get; set; }
    }

    public class TreeListColumnCollection : List<TreeListColumn>
    {
    }

    public class TreeListItemCreatedEventArgs : EventArgs
    {
        public TreeListItemCreatedEventArgs(TreeListItem item) { Item = item; }
        public TreeListItem Item { get; private set; }
    }

    public class TreeListCommandEventArgs : CommandEventArgs
    {
        public TreeListCommandEventArgs(TreeListItem item, object commandSource, CommandEventArgs originalArgs) : base(originalArgs)
        {
            Item = item;
            CommandSource = commandSource;
        }

        public TreeListItem Item { get; private set; }
        public object CommandSource { get; private set; }
    }

    public class TreeListSortEventArgs : EventArgs
    {
        public TreeListSortEventArgs(string sortExpression, TreeListSortOrder oldSortOrder, TreeListSortOrder newSortOrder)
        {
            SortExpression = sortExpression;
            OldSortOrder = oldSortOrder;
            NewSortOrder = newSortOrder;
        }

        public string SortExpression { get; private set; }
        public TreeListSortOrder OldSortOrder { get; private set; }
        public TreeListSortOrder NewSortOrder { get; private set; }
    }

    public class TreeListInfrastructureExportingEventArgs : EventArgs
    {
        public TreeListInfrastructureExportingEventArgs(ExportStructure exportStructure) { ExportStructure = exportStructure; }
        public ExportStructure ExportStructure { get; private set; }
    }
}
