/*
 * Builds a deferred query that turns each row of paf_TAB_ECFVersoes into an MV_ECFVersoes, sorted
 * by Cod. It uses the caller's context when one is given, otherwise a new one, and the caller
 * enumerates the query.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Versoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Web.UI.WebControls;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Versoes
{
    public class ConsultarVersoes
    {
        private DataBaseEntities db;
        public ConsultarVersoes(DataBaseEntities db = null)
            {
                if (db != null)
                    this.db = db;
                else
                    this.db = new DataBaseEntities();
            }

        public IQueryable<MV_ECFVersoes> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = from ver in db.paf_TAB_ECFVersoes
                        select new MV_ECFVersoes()
                        {
                            Cod = ver.Cod,
                            CodECFModelos = ver.CodECFModelos,
                            Nome = ver.Nome,
                        };

            // Any ordem ends in the default case and direcaoOrdem is ignored, so versions always
            // come back ascending by Cod.
            switch (ordem)
            {
                default:
                    query = query.OrderBy(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
