/*
 * Builds a query that projects each paf_TAB_ECFMarcas row into a MV_ECFMarca holding only Cod and
 * Nome, sorted by Cod.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Marcas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Marcas
{
    public class ConsultarMarcas
    {
        private DataBaseEntities db;

        /// <summary>
        /// Uses the context the caller passes, so queries can share it; with null it creates a
        /// context of its own.
        /// </summary>
        public ConsultarMarcas(DataBaseEntities db = null)
        {
            if (db != null) this.db = db;
            else this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Sorting is always ascending by Cod. The query is deferred, so it runs only when the
        /// caller enumerates it.
        /// </summary>
        public IQueryable<MV_ECFMarca> CarregarDados(string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var result = db.paf_TAB_ECFMarcas.Select(mar => new MV_ECFMarca
            {
                Cod = mar.Cod,
                Nome = mar.Nome,

            }).OrderBy(x => x.Cod);

            return result;
        }
    }
}
