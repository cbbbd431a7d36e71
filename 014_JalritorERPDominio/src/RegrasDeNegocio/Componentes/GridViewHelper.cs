using System.Collections.Generic;
using System.Data;
using GridView = Jalritor.Util.UI.Controls.GridView;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    /// <summary>
    /// Binds a grid the way the domain's screens call it: a page of a table or a list, with no
    /// page size meaning every row on one page. It hands on to 029's GridViewHelper, which also
    /// shows the empty-grid message when there are no rows.
    /// </summary>
    public static class GridViewHelper
    {
        public static void MontaGridView(GridView gvw, DataTable dt, int page = 0, int pageSize = 0)
        {
            Jalritor.Util.UI.GridViewHelper.MontaGridView(gvw, dt, page, pageSize, 0);
        }

        public static void MontaGridView<TSource>(GridView gvw, List<TSource> data, int page = 0, int pageSize = 0)
        {
            Jalritor.Util.UI.GridViewHelper.MontaGridView<TSource>(gvw, data, page, pageSize, 0);
        }
    }
}
