/*
 * Holds a data context for treated-lot queries, using the one given or creating a new one when
 * given null. It declares no methods.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.TratamentoSementesLotes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.TratamentoSementesLotes
{
    public class PesquisarTratamentoSementesLotes
    {
        private readonly DataBaseEntities _db;
        public PesquisarTratamentoSementesLotes(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }
    }
}
