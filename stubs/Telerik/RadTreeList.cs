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
        private readonly List<TreeListItem> outrosItens = new List<TreeListItem>();

        public event EventHandler<TreeListItemCreatedEventArgs> ItemCreated;
        public event EventHandler<TreeListCommandEventArgs> ItemCommand;
        public event EventHandler<TreeListSortEventArgs> SortCommand;
        public event EventHandler<TreeListInfrastructureExportingEventArgs> InfrastructureExporting;

        public virtual void Rebind()
        {
            DataBind();
        }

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

        protected virtual void OnItemCreated(TreeListItemCreatedEventArgs e) { ItemCreated?.Invoke(this, e); }
        protected virtual void OnItemCommand(TreeListCommandEventArgs e) { ItemCommand?.Invoke(this, e); }
        protected virtual void OnSorting(TreeListSortEventArgs e) { SortCommand?.Invoke(this, e); }
        protected virtual void OnInfrastructureExporting(TreeListInfrastructureExportingEventArgs e) { InfrastructureExporting?.Invoke(this, e); }

        protected override void PerformDataBinding(IEnumerable data)
        {
            base.PerformDataBinding(data);
            Items.Clear();
            if (data == null) return;
            foreach (var registro in data)
            {
                var item = new TreeListDataItem(this) { DataItem = registro };
                Items.Add(item);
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
        public ExportStructure ExportStructure { get; } = new ExportStructure();
    }
}
