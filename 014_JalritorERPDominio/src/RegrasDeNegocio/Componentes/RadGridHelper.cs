using System.Collections.Generic;
using Jalritor.Util.UI.Controls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    /// <summary>
    /// Binding of the domain's grids that hold their whole list (the grid pages it itself), on the
    /// grid helper of Jalritor.Util.UI.
    /// </summary>
    public static class RadGridHelper
    {
        /// <summary>
        /// Binds the list on the given page at the grid's page size; an empty list shows the grid's
        /// no-data state.
        /// </summary>
        public static void MontaRadGrid<TSource>(RadGrid radGrid, List<TSource> data, int page)
        {
            Jalritor.Util.UI.RadGridHelper.MontaRadGrid(radGrid, data, page, radGrid.PageSize, data == null ? 0 : data.Count);
        }
    }
}
