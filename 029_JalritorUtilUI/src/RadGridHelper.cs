/*
 * Binds Telerik grids to lists or DataTables and marks grid columns for responsive display by
 * adding CSS classes. Each MontaRadGrid overload counts its rows first. With rows, it fills in
 * zero paging arguments and binds. With none, it hands off to MontaRadGridSemDados, which either
 * shows headers over an empty source or hides the grid. The column methods only append classes to
 * the existing header and item styles, so calling them again on the same column adds the classes
 * again.
 */
using Evvavex.Util;
using Jalritor.Util.UI.Controls;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.UI.WebControls;
using Telerik.Web.UI;
using RadGrid = Jalritor.Util.UI.Controls.RadGrid;

namespace Jalritor.Util.UI
{
    public class RadGridHelper
    {
        /// <summary>
        /// Each case adds its class names after whatever CSS class the column already has, with a
        /// leading space as the separator. An enum value not covered by a case leaves the column
        /// unchanged.
        /// </summary>
        public static void DefineVisibilidadeColuna(ref RadGrid radGrid, int indiceColuna, VisibilidadeGridView visibilidade)
        {
            GridColumnCollection colecaoColunas = radGrid.Columns;
            var coluna = colecaoColunas[indiceColuna];

            switch (visibilidade)
            {
                case VisibilidadeGridView.OcultaSempre:
                    coluna.HeaderStyle.CssClass = System.String.Concat(coluna.HeaderStyle.CssClass, " d-none");
                    coluna.ItemStyle.CssClass = System.String.Concat(coluna.ItemStyle.CssClass, " d-none");
                    break;
                case VisibilidadeGridView.VisivelEmTodos:
                    coluna.HeaderStyle.CssClass = System.String.Concat(coluna.HeaderStyle.CssClass, " hide-xs");
                    coluna.ItemStyle.CssClass = System.String.Concat(coluna.ItemStyle.CssClass, " hide-xs");
                    break;
                case VisibilidadeGridView.VisivelEmTabletsPadraoEDesktops:
                    coluna.HeaderStyle.CssClass = System.String.Concat(coluna.HeaderStyle.CssClass, " hide-sm");
                    coluna.ItemStyle.CssClass = System.String.Concat(coluna.ItemStyle.CssClass, " hide-sm");
                    break;
                case VisibilidadeGridView.VisivelEmDesktops:
                    coluna.HeaderStyle.CssClass = System.String.Concat(coluna.HeaderStyle.CssClass, " hide-xs hide-sm");
                    coluna.ItemStyle.CssClass = System.String.Concat(coluna.ItemStyle.CssClass, " hide-xs hide-sm");
                    break;
                case VisibilidadeGridView.VisivelApenasEmMobile:
                    coluna.HeaderStyle.CssClass = System.String.Concat(coluna.HeaderStyle.CssClass, " hide-xs hide-sm hide-md hide-lg hide-xlg");
                    coluna.ItemStyle.CssClass = System.String.Concat(coluna.ItemStyle.CssClass, " hide-xs hide-sm hide-md hide-lg hide-xlg");
                    break;
                // Unlike the other cases, this one changes only the header style; the item cells
                // keep their classes.
                case VisibilidadeGridView.OcultaVisibilyShort:
                    coluna.HeaderStyle.CssClass = System.String.Concat(coluna.HeaderStyle.CssClass, " html-col");
                    break;
            }
        }
         
        public static void DefineVisibilidadeColuna(ref RadGrid radGrid, GridColumn coluna, VisibilidadeGridView visibilidade)
        {
            // Finds the column's position in the master table's column collection, then applies
            // the visibility through the index-based overload.
            DefineVisibilidadeColuna(ref radGrid, radGrid.MasterTableView.Columns.IndexOf(coluna), visibilidade);
        }

		public static void MontaRadGrid<TSource>(RadGrid radGrid, List<TSource> data, int page, int pageSize, int totalRecords)
		{
			// A null list counts as zero rows and goes the same way as an empty one.
			int countItens = data == null ? 0 : data.Count;
			if (countItens > 0)
			{
				// A zero total is replaced by the row count. With 25 rows, page size 0 and total
				// 0, the total becomes 25 and the page size becomes 25, so everything shows on one
				// page.
				if (totalRecords == 0)
					totalRecords = countItens;
				if (pageSize == 0)
					pageSize = totalRecords;
				radGrid.CurrentPageIndex = page;
				radGrid.DataSource = data;
				radGrid.PageSize = pageSize;
				// VirtualItemCount gives the grid the total number of records, so its pager can
				// count pages beyond the rows bound here.
				radGrid.VirtualItemCount = totalRecords;
				radGrid.DataBind();
				radGrid.Visible = true;
			}
			else
			{
				MontaRadGridSemDados(radGrid);
			}
		}
		public static void MontaRadGrid<TSource>(RadGrid radGrid, List<object> data, int page, int pageSize, int totalRecords)
		{
			// This overload follows the same steps as the one above, but for a list of objects.
			int countItens = data == null ? 0 : data.Count;
			if (countItens > 0)
			{
				if (totalRecords == 0)
					totalRecords = countItens;
				if (pageSize == 0)
					pageSize = totalRecords;
				radGrid.CurrentPageIndex = page;
				radGrid.DataSource = data;
				radGrid.PageSize = pageSize;
				radGrid.VirtualItemCount = totalRecords;
				radGrid.DataBind();
				radGrid.Visible = true;
			}
			else
			{
				MontaRadGridSemDados(radGrid);
			}
		}

		public static void MontaRadGrid(RadGrid radGrid, DataTable dt, int page, int pageSize, int totalRecords)
		{
			// For a DataTable, only its rows are counted. A null table counts as zero rows and is
			// treated like an empty table.
			int countItens = dt == null ? 0 : dt.Rows.Count;
			if (countItens > 0)
			{
				if (totalRecords == 0)
					totalRecords = countItens;
				if (pageSize == 0)
					pageSize = totalRecords;
				radGrid.CurrentPageIndex = page;
				radGrid.DataSource = dt;
				radGrid.PageSize = pageSize;
				radGrid.VirtualItemCount = totalRecords;
				radGrid.DataBind();
				radGrid.Visible = true;
			}
			else
			{
				MontaRadGridSemDados(radGrid);
			}
		}
		private static void MontaRadGridSemDados(RadGrid radGrid)
		{
			// When the grid should show headers without records, an empty list is bound and the
			// grid stays visible. Otherwise a null source is bound and the grid is hidden. Both
			// branches reset VirtualItemCount to 0 so the pager does not keep an earlier total.
			if (radGrid.MasterTableView.ShowHeadersWhenNoRecords)
			{
				radGrid.DataSource = new List<Object>();
				radGrid.VirtualItemCount = 0;
				radGrid.DataBind();
				radGrid.Visible = true;
			}
			else
			{
				radGrid.DataSource = null;
				radGrid.VirtualItemCount = 0;
				radGrid.DataBind();
				radGrid.Visible = false;
			}

		}
	}
}
