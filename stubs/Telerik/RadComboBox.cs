// Plain stand-in for Telerik.Web.UI's combo box, tree view, editor, colour picker and drop-down
// list (a commercial control library that no registry serves): web controls holding the items,
// selection and settings the code uses; binding fills the items from the data source.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    public enum RadComboBoxFilter { None, Contains, StartsWith }

    public enum RadComboBoxCheckedItemsTexts { FitInInput, DisplayAllInInput }

    public class WebServiceSettings
    {
        public string Method { get; set; }
        public string Path { get; set; }
    }

    public class RadComboBoxItem : Control
    {
        public RadComboBoxItem() : this(string.Empty, string.Empty) { }
        public RadComboBoxItem(string text) : this(text, text) { }
        public RadComboBoxItem(string text, string value)
        {
            Text = text;
            Value = value;
        }

        public string Text { get; set; }
        public string Value { get; set; }
        public bool Selected { get; set; }
        public bool Checked { get; set; }
        public bool Enabled { get; set; } = true;
        public object DataItem { get; set; }
        public string ImageUrl { get; set; }
        public System.Web.UI.AttributeCollection Attributes { get; } = new System.Web.UI.AttributeCollection(new StateBag());
    }

    public class RadComboBoxItemCollection : List<RadComboBoxItem>
    {
        public RadComboBoxItem FindItemByValue(string value)
        {
            return Find(item => item.Value == value);
        }
    }

    public delegate void RadComboBoxItemEventHandler(object sender, RadComboBoxItemEventArgs e);

    public class RadComboBoxItemEventArgs : EventArgs
    {
        public RadComboBoxItemEventArgs(RadComboBoxItem item) { Item = item; }
        public RadComboBoxItem Item { get; private set; }
    }

    public class RadComboBoxLocalization
    {
        public string CheckAllString { get; set; } = "Check All";
    }

    public class RadComboBox : DataBoundControl
    {
        public RadComboBoxItemCollection Items { get; } = new RadComboBoxItemCollection();
        public string DataTextField { get; set; }
        public string DataValueField { get; set; }
        public string Text { get; set; }
        public bool CheckBoxes { get; set; }
        /// <summary>
        /// These settings, the load-on-demand web service and the client handler names are only
        /// stored; the stub never reads them, so none of the real control's filtering,
        /// load-on-demand, check-all or client-side behaviour follows.
        /// </summary>
        public bool EnableAutomaticLoadOnDemand { get; set; }
        public bool EnableLoadOnDemand { get; set; }
        public bool EnableCheckAllItemsCheckBox { get; set; }
        public RadComboBoxLocalization Localization { get; } = new RadComboBoxLocalization();
        public bool EnableVirtualScrolling { get; set; }
        public bool EnableItemCaching { get; set; }
        public bool ShowMoreResultsBox { get; set; }
        public bool MarkFirstMatch { get; set; }
        public bool HighlightTemplatedItems { get; set; }
        public bool AllowCustomText { get; set; }
        public bool AutoPostBack { get; set; }
        public RadComboBoxFilter Filter { get; set; }
        public RadComboBoxCheckedItemsTexts CheckedItemsTexts { get; set; }
        public WebServiceSettings WebServiceSettings { get; } = new WebServiceSettings();
        /// <summary>Names of the page's script functions run on the client's events.</summary>
        public string OnClientSelectedIndexChanged { get; set; }
        public string OnClientLoad { get; set; }

        /// <summary>
        /// The stub keeps the templates but never instantiates them, whereas Telerik instantiates
        /// ItemTemplate inside each item.
        /// </summary>
        [TemplateContainer(typeof(RadComboBoxItem))]
        public ITemplate HeaderTemplate { get; set; }

        [TemplateContainer(typeof(RadComboBoxItem))]
        public ITemplate ItemTemplate { get; set; }

        public event RadComboBoxItemEventHandler ItemDataBound;

        public int SelectedIndex
        {
            get { return Items.FindIndex(item => item.Selected); }
            set
            {
                for (int i = 0; i < Items.Count; i++) Items[i].Selected = i == value;
                Text = value >= 0 && value < Items.Count ? Items[value].Text : string.Empty;
            }
        }

        public RadComboBoxItem SelectedItem
        {
            get { int i = SelectedIndex; return i < 0 ? null : Items[i]; }
        }

        public string SelectedValue
        {
            get { var item = SelectedItem; return item == null ? string.Empty : item.Value; }
            set { SelectedIndex = Items.FindIndex(item => item.Value == value); }
        }

        public IList<RadComboBoxItem> CheckedItems
        {
            get { return Items.FindAll(item => item.Checked); }
        }

        public void ClearSelection()
        {
            foreach (var item in Items) item.Selected = false;
            Text = string.Empty;
        }

        public void ClearCheckedItems()
        {
            foreach (var item in Items) item.Checked = false;
        }

        protected virtual void OnItemDataBound(RadComboBoxItemEventArgs e)
        {
            ItemDataBound?.Invoke(this, e);
        }

        /// <summary>
        /// One item a record, text and value read from DataTextField and DataValueField (the whole
        /// record when a field is not set); items already there are kept.
        /// </summary>
        protected override void PerformDataBinding(IEnumerable data)
        {
            // Telerik clears the items before binding unless AppendDataBoundItems is set; this
            // stub has no such property and never clears them.
            base.PerformDataBinding(data);
            if (data == null) return;
            foreach (var registro in data)
            {
                var item = new RadComboBoxItem(Campo(registro, DataTextField), Campo(registro, DataValueField)) { DataItem = registro };
                Items.Add(item);
                OnItemDataBound(new RadComboBoxItemEventArgs(item));
            }
        }

        private static string Campo(object registro, string campo)
        {
            if (string.IsNullOrEmpty(campo)) return Convert.ToString(registro);
            return Convert.ToString(DataBinder.Eval(registro, campo));
        }
    }

    public class RadTreeNode : Control
    {
        public RadTreeNode() { }
        public RadTreeNode(string text, string value) { Text = text; Value = value; }

        public string Text { get; set; }
        public string Value { get; set; }
        public bool Checked { get; set; }
        public bool Selected { get; set; }
        public bool Expanded { get; set; }
        public System.Web.UI.AttributeCollection Attributes { get; } = new System.Web.UI.AttributeCollection(new StateBag());
        public List<RadTreeNode> Nodes { get; } = new List<RadTreeNode>();
    }

    public class RadTreeView : WebControl
    {
        public List<RadTreeNode> Nodes { get; } = new List<RadTreeNode>();
        public bool CheckBoxes { get; set; }

        public IList<RadTreeNode> GetAllNodes()
        {
            var todos = new List<RadTreeNode>();
            Juntar(Nodes, todos);
            return todos;
        }

        public IList<RadTreeNode> CheckedNodes
        {
            get { return ((List<RadTreeNode>)GetAllNodes()).FindAll(node => node.Checked); }
        }

        public void UncheckAllNodes()
        {
            foreach (var node in GetAllNodes()) node.Checked = false;
        }

        public void UnselectAllNodes()
        {
            foreach (var node in GetAllNodes()) node.Selected = false;
        }

        private static void Juntar(List<RadTreeNode> nodes, List<RadTreeNode> todos)
        {
            foreach (var node in nodes)
            {
                todos.Add(node);
                Juntar(node.Nodes, todos);
            }
        }
    }

    public class RadEditor : WebControl
    {
        public string Content { get; set; }
    }

    public class RadColorPicker : WebControl
    {
        public Color SelectedColor { get; set; }
    }

    public class DropDownListItem
    {
        public string Text { get; set; }
        public string Value { get; set; }
        public bool Selected { get; set; }
    }

    /// <summary>
    /// Derives from WebControl here, so there is no data binding to fill Items, unlike Telerik's
    /// data-bound drop-down list.
    /// </summary>
    public class RadDropDownList : WebControl
    {
        public List<DropDownListItem> Items { get; } = new List<DropDownListItem>();

        public int SelectedIndex
        {
            get { return Items.FindIndex(item => item.Selected); }
            set { for (int i = 0; i < Items.Count; i++) Items[i].Selected = i == value; }
        }
    }
}
