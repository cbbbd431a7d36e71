/*
 * Moves one filter row to the display position of another and shifts every row between them by one
 * place to keep the ordering contiguous. Only the Ordem property is marked modified on each
 * affected row, and the changes are saved only when the caller asks.
 */
using System;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros
{
    public class ReordenarFiltrosParametros
    {
        private DataBaseEntities _db;

        public ReordenarFiltrosParametros(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Reordenar(int codFiltrosParametrosOrigem, int codFiltrosParametrosDestino, int codOrigem, bool persisteEntidade)
        {
            // Find returns the tracked instance, so the repeated lookups of the same key below
            // refer to this same entity.
            var tabFiltrosParametros = _db.TAB_FiltrosParametrosPersonalizados.Find(codFiltrosParametrosOrigem);

            var ordemLinhaOrigem = _db.TAB_FiltrosParametrosPersonalizados.Find(codFiltrosParametrosOrigem).Ordem;
            var ordemLinhaDestino = _db.TAB_FiltrosParametrosPersonalizados.Find(codFiltrosParametrosDestino).Ordem;


            // Equal positions mean nothing moves.
            if (ordemLinhaDestino == ordemLinhaOrigem)
                return;

            // Moving up, e.g. origin 5 to destination 2: rows at 2, 3 and 4 become 3, 4 and 5,
            // then the moved row takes 2.
            if (ordemLinhaOrigem > ordemLinhaDestino)
            {
                // The list is always loaded for dashboard-indicator origin, whatever kind of row
                // is being moved.
                var lista = new ConsultarFiltrosParametros(_db).CarregarDados(codOrigem, "", System.Web.UI.WebControls.SortDirection.Descending, OrigemFiltrosParametros.IndicadoresDashboards);
                foreach (var item in lista.Where(x => x.Ordem >= ordemLinhaDestino && x.Ordem < ordemLinhaOrigem))
                {
                    // The row is re-fetched by key so the change lands on the context-tracked
                    // entity.
                    var model = _db.TAB_FiltrosParametrosPersonalizados.Find(item.Cod);
                    model.Ordem = model.Ordem + 1;
                    _db.Entry(model).Property(x => x.Ordem).IsModified = true;
                }
            }
            else
            {
                var lista = new ConsultarFiltrosParametros(_db).CarregarDados(codOrigem, "", System.Web.UI.WebControls.SortDirection.Descending, OrigemFiltrosParametros.IndicadoresDashboards);
                // Moving down, e.g. origin 2 to destination 5: rows at 3, 4 and 5 become 2, 3 and
                // 4, then the moved row takes 5.
                foreach (var item in lista.Where(x => x.Ordem > ordemLinhaOrigem && x.Ordem <= ordemLinhaDestino))
                {
                    var model = _db.TAB_FiltrosParametrosPersonalizados.Find(item.Cod);
                    model.Ordem = model.Ordem - 1;
                    _db.Entry(model).Property(x => x.Ordem).IsModified = true;
                }
            }

            tabFiltrosParametros.Ordem = Convert.ToInt32(ordemLinhaDestino);
            
            _db.Entry(tabFiltrosParametros).Property(x => x.Ordem).IsModified = true;

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
