/*
 * Holds a database context, either the caller's, which it then shares, or a new DataBaseEntities
 * of its own; it declares no query methods.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GNRE
{
    public class PesquisarNotasCentrosCusto
    {
        private DataBaseEntities db;

        public PesquisarNotasCentrosCusto(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
    }
}
