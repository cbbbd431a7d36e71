/*
 * Builds a read-only list of card-reconciliation automatic routines, sorted by description and
 * reduced to code and description.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.ConciliadorasCartoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.ConciliadorasCartoes
{
    public class ConsultaRotinasAutomaticasConciliadorasCartoes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// With no context passed, the instance creates its own DataBaseEntities. Passing one lets
        /// the caller share a unit of work.
        /// </summary>
        public ConsultaRotinasAutomaticasConciliadorasCartoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns a query that has not run yet. It hits the database only when the caller
        /// enumerates it, so the context must still be alive then.
        /// </summary>
        public IQueryable<MV_ConsultaRotinasAutomaticasConciliadorasCartoes> CarregarDados()
        {
            var retorno = _db.TAB_RotinasAutomaticasConciliadoraCartoes
                .OrderBy(cons => cons.Descricao)
                .Select(cons => new MV_ConsultaRotinasAutomaticasConciliadorasCartoes()
                {
                    Cod = cons.Cod,
                    Descricao = cons.Descricao
                });

            return retorno;
        }
    }
}
