/*
 * Deletes one despesas identificador by key. It loads the row, throws a `RegraDeNegocioException`
 * if the row is absent, runs the entity's `Remover` validation against the same context, and then
 * marks the row removed.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.FinanceiroDespesas.DespesasIdentificadores
{
    public class ExcluirDespesasIdentificadores
    {
        private DataBaseEntities _db;

        public ExcluirDespesasIdentificadores(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codComexDespesasIdentificadores, bool persisteEntidade)
        {
            TAB_ComexDespesasIdentificadores tabDespesasIdentificadores = _db.TAB_ComexDespesasIdentificadores.Find(codComexDespesasIdentificadores);

            if (tabDespesasIdentificadores == null)
                throw new RegraDeNegocioException("Não foi possível remover, identificador não encontrado.");

            tabDespesasIdentificadores.Validar(TipoDeValidacao.Remover, _db);

            _db.TAB_ComexDespesasIdentificadores.Remove(tabDespesasIdentificadores);

            // When `persisteEntidade` is false, the removal stays pending in the context, so a
            // caller that shares that context can save it together with its other changes.
            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
        }
    }
}
