/*
 * Builds a sorted, optionally filtered query over equipment records, projected into
 * MV_Equipamentos. The query is deferred: nothing runs against the database until the caller
 * enumerates the returned IQueryable. The caller can pass its own DataBaseEntities, or the class
 * creates a new context.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Equipamentos.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Equipamentos
{
    public class ConsultarEquipamentos
    {
        /// <summary>
        /// Context the query is built on. It is the caller's context when one was passed, otherwise
        /// a private one made in the constructor.
        /// </summary>
        private DataBaseEntities _db;
        public ConsultarEquipamentos(DataBaseEntities db)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_Equipamentos> Consultar(string filtro, SortDirection sentido, string ordem = "cod")
        {
            IQueryable<MV_Equipamentos> consulta = from equipamento in _db.agrotoxico_TAB_Equipamentos
                                                   select new MV_Equipamentos
                                                   {
                                                       Cod = equipamento.Cod,
                                                       Descricao = equipamento.Descricao
                                                   };

            ExpressionStarter<MV_Equipamentos> filtroBusca = PredicateBuilder.True<MV_Equipamentos>();
            // An empty or whitespace filter adds no condition, so the always-true starter keeps
            // every row.
            if (!string.IsNullOrWhiteSpace(filtro))
                filtroBusca = filtroBusca.And(x => x.Descricao.Contains(filtro) || x.Cod.ToString().Contains(filtro));
            // AsExpandable lets LinqKit expand the combined predicate before the provider
            // translates it.
            consulta = consulta.AsExpandable().Where(filtroBusca);

            // The match is case-sensitive: only "Descricao" sorts by description, and any other
            // value, including the default "cod", sorts by code.
            switch (ordem)
            {
                case "Descricao":
                    if (sentido == SortDirection.Ascending)
                        consulta = consulta.OrderBy(x => x.Descricao);
                    else
                        consulta = consulta.OrderByDescending(x => x.Descricao);
                    break;
                default:
                    if (sentido == SortDirection.Ascending)
                        consulta = consulta.OrderBy(x => x.Cod);
                    else
                        consulta = consulta.OrderByDescending(x => x.Cod);
                    break;
            }
            return consulta;
        }
    }
}
