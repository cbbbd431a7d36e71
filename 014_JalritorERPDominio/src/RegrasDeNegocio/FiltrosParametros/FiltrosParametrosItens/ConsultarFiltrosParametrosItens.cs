/*
 * Builds a deferred query that loads customized filter/parameter items and narrows them to a set
 * of parent filter codes. Items are left-joined to their parent filters, ordered by item code, and
 * projected into MV_FiltrosParametrosItens. A LinqKit predicate is then applied to that
 * projection. The query runs only when the caller enumerates it, using the context given to the
 * constructor.
 */
using LinqKit;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.FiltrosParametrosItens
{
    public class ConsultarFiltrosParametrosItens
    {
        DataBaseEntities _db;

        /// <summary>
        /// Uses the supplied context so the query can share it with other work; if none is given, a
        /// new DataBaseEntities is created.
        /// </summary>
        public ConsultarFiltrosParametrosItens(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<Entidades.MV_FiltrosParametrosItens> CarregarDados(List<int> codFiltrosParametros)
        {
            var query = (from grfi in _db.TAB_FiltrosParametrosPersonalizadosItens
                         from grf in _db.TAB_FiltrosParametrosPersonalizados.Where(x => (int?)x.Cod == grfi.CodFiltrosParametrosPersonalizados).DefaultIfEmpty()
                         orderby grfi.Cod
                         select new
                         {
                             grfi.Cod,
                             grfi.CodFiltrosParametrosPersonalizados,
                             grfi.Valor,
                             grfi.Descricao,
                         });

            var predicate = PredicateBuilder.True<Entidades.MV_FiltrosParametrosItens>();

            // Count() throws on a null list. An empty list does not mean "all items": it keeps
            // only items with no parent filter code.
            if (codFiltrosParametros.Count() > 0)
                predicate = predicate.And(x => codFiltrosParametros.Contains((int)x.CodGeradorRelatoriosFiltrosParametros));
            else
                predicate = predicate.And(x => x.CodGeradorRelatoriosFiltrosParametros == null);

            // AsExpandable lets LinqKit expand the composed predicate before Entity Framework
            // translates it to SQL.
            var data = query.Select(grfi => new Entidades.MV_FiltrosParametrosItens
            {
                Cod = grfi.Cod,
                CodGeradorRelatoriosFiltrosParametros = grfi.CodFiltrosParametrosPersonalizados,
                Valor = grfi.Valor,
                Descricao = grfi.Descricao,
            }).AsExpandable().Where(predicate);
            return data;
        }
    }
}
