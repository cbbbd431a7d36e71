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
    /// </summary>
    public class ExportStructure
    {
        public List<ExportTable> Tables { get; } = new List<ExportTable>();
    }

    public class ExportTable
    {
        public List<ExportRow> Rows { get; } = new List<ExportRow>();
        public List<ExportColumn> Columns { get; } = new List<ExportColumn>();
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
