/*
 * Keeps a `DataBaseEntities` context for despesas identificadores queries.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.FinanceiroDespesas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.FinanceiroDespesas.DespesasIdentificadores
{
    public class ConsultarDespesasIdentificadores
    {
        private DataBaseEntities _db;

        public ConsultarDespesasIdentificadores(DataBaseEntities db = null)
        {
            // Reusing the caller's context lets its work share one change tracker. A null argument
            // gives this instance a fresh context.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
