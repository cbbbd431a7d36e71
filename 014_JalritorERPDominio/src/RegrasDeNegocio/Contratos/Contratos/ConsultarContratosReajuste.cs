/*
 * Holds the data context for contract readjustment queries, using the caller's context or, when
 * null is passed, a new one.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Contratos.Contratos
{
    public class ConsultarContratosReajuste
    {
        public DataBaseEntities _db;

        public ConsultarContratosReajuste(DataBaseEntities db)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
