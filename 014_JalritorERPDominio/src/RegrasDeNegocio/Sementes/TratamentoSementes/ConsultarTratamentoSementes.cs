/*
 * Holds a context for seed treatment queries. It takes a caller's context when given one and
 * otherwise creates its own.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes
{
    public class ConsultarTratamentoSementes
    {
        DataBaseEntities db;

        public ConsultarTratamentoSementes(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
    }
}
