/*
 * Loads one missing-item record by primary key. A miss becomes a business-rule error instead of a
 * null return, so callers can use the result directly.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.ItensFaltantes
{
    public class PesquisarItensFaltantes
    {
        private DataBaseEntities db;

        public PesquisarItensFaltantes(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_ComprasItensFaltantes Pesquisar(int cod)
        {
            // Find checks entities the context already tracks before querying the database.
            var itensFaltantes = this.db.TAB_ComprasItensFaltantes.Find(cod);
            if (itensFaltantes == null)
                throw new RegraDeNegocioException("Item não encontrado.");
            return itensFaltantes;
        }
    }
}
