/*
 * Builds a query that projects each paf_TAB_ECFModelos row into a MV_ECFModelos with Cod,
 * CodECFMarcas, Nome and Tipo, sorted by Cod.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Modelos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Modelos
{
    public class ConsultarModelos
    {
        private DataBaseEntities db;

        /// <summary>
        /// Uses the context the caller passes; with null it creates a context of its own.
        /// </summary>
        public ConsultarModelos(DataBaseEntities db = null)
        {
            if (db != null) this.db = db;
            else this.db = new DataBaseEntities();
        }

        /// <summary>
        /// The order is always ascending by Cod. The database runs the query only when the caller
        /// enumerates the result.
        /// </summary>
        public IQueryable<MV_ECFModelos> CarregarDados(string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var result = db.paf_TAB_ECFModelos.Select(mod => new MV_ECFModelos
            {
                Cod = mod.Cod,
                CodECFMarcas = mod.CodECFMarcas,
                Nome = mod.Nome,
                Tipo = mod.Tipo

            }).OrderBy(x => x.Cod);

            return result;
        }
    }
}
