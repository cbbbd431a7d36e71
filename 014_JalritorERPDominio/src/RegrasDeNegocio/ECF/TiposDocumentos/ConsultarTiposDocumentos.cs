/*
 * Builds a deferred query that turns each row of paf_TAB_ECFTiposDocumentos into an
 * MV_ECFTiposDocumentos, sorted by Cod. The context is either the one the caller passes in, so the
 * query shares its unit of work, or a new one made in the constructor.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.TiposDocumentos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Web.UI.WebControls;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.TiposDocumentos
{
    public class ConsultarTiposDocumentos
    {
        private DataBaseEntities db;
        public ConsultarTiposDocumentos(DataBaseEntities db = null)
            {
                if (db != null)
                    this.db = db;
                else
                    this.db = new DataBaseEntities();
            }

        public IQueryable<MV_ECFTiposDocumentos> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = from doc in db.paf_TAB_ECFTiposDocumentos
                        select new MV_ECFTiposDocumentos()
                        {
                            Cod = doc.Cod,
                            Descricao = doc.Descricao,
                            UsadoPAFECF = doc.UsadoPAFECF,
                        };

            // Every value of ordem, the empty default included, goes to the default case, and
            // direcaoOrdem is never read, so the result is always ascending by Cod.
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
