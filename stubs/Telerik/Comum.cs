// Plain stand-in for Telerik.Web.UI (a commercial control library that no registry serves):
// the shared pieces of its grids (pager, sorting and hierarchy settings, export structure).
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    public enum PagerDropDownControlType { DropDownList, RadDropDownList, RadComboBox }

    public enum GridPagerMode { NextPrev, NumericPages, NextPrevAndNumeric, Advanced, NextPrevNumericAndAdvanced, Slider }

    public enum TreeListPagerMode { NextPrev, NumericPages, NextPrevAndNumeric, Advanced, NextPrevNumericAndAdvanced, Slider }

    public class RadPagerStyle : TableItemStyle
    {
        public bool ShowPagerText { get; set; } = true;
        public string PageSizeLabelText { get; set; }
        public string ChangePageSizeLabelText { get; set; }
        public string NextPagesToolTip { get; set; }
        public string PrevPagesToolTip { get; set; }
        public PagerDropDownControlType PageSizeControlType { get; set; }
    }

    public class GridPagerStyle : RadPagerStyle
    {
        public GridPagerMode Mode { get; set; }
    }

    public class TreeListPagerStyle : RadPagerStyle
    {
        public TreeListPagerMode Mode { get; set; }
    }

    public class SortingSettings
    {
        public string SortToolTip { get; set; }
        public string SortedAscToolTip { get; set; }
        public string SortedDescToolTip { get; set; }
        public bool EnableSkinSortStyles { get; set; } = true;
    }

    public class HierarchySettings
    {
        public string ExpandAllTooltip { get; set; }
        public string ExpandTooltip { get; set; }
        public string CollapseAllTooltip { get; set; }
        public string CollapseTooltip { get; set; }
    }
}

namespace Telerik.Web.UI.ExportInfrastructure
{
    /// <summary>
    /// The table structure a grid hands to its export event: tables of rows and columns of cells.
    /// Rows, columns and a cell's ColIndex count from 1, as the handlers read them (Rows[1] is the
    /// header row).
    /// </summary>
    public class ExportStructure
    {
        public List<ExportTable> Tables { get; } = new List<ExportTable>();
    }

    public class ExportTable
    {
        public ExportItemCollection<ExportRow> Rows { get; } = new ExportItemCollection<ExportRow>();
        public ExportItemCollection<ExportColumn> Columns { get; } = new ExportItemCollection<ExportColumn>();
    }

    /// <summary>
    /// A list read by a 1-based index.
    /// </summary>
    public class ExportItemCollection<T> : IEnumerable<T>
    {
        private readonly List<T> itens = new List<T>();

        public int Count { get { return itens.Count; } }

        public T this[int indice] { get { return itens[indice - 1]; } }

        public void Add(T item) { itens.Add(item); }

        public IEnumerator<T> GetEnumerator() { return itens.GetEnumerator(); }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return itens.GetEnumerator(); }
    }

    public class ExportRow
    {
        public CellCollection Cells { get; } = new CellCollection();
    }

    public class ExportColumn
    {
        public double Width { get; set; }
        public CellCollection Cells { get; } = new CellCollection();
    }

    public class Cell
    {
        public string Text { get; set; }
        public int ColIndex { get; set; }
        public bool TextWrap { get; set; }
        public TableItemStyle Style { get; } = new TableItemStyle();
    }

    public class CellCollection : List<Cell>
    {
    }
}
