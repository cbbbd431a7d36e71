/*
 * Deletes one exit criterion by key. It looks the row up, runs delete validation on the same
 * context, marks the row removed and saves only when asked. Otherwise the removal waits in the
 * shared context for the caller's SaveChanges.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios
{
    public class ExcluirCriteriosSaida
    {
        private DataBaseEntities _db;

        public ExcluirCriteriosSaida(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Excluir(int codAtividadesGruposMatrizCriteriosSaida, bool PersisteEntidade)
        {
            try
            {
                var entidade = _db.crm_TAB_AtividadesGruposMatrizCriteriosSaida.Find(codAtividadesGruposMatrizCriteriosSaida);
                // Find returns null for an unknown key, and that becomes a business-rule error
                // before anything is removed.
                if (entidade == null)
                    throw new RegraDeNegocioException("Critério de saida não foi encontrado, não foi possível realizar a exclusão.");

                entidade.Validar(TipoDeValidacao.Excluir, _db);

                _db.crm_TAB_AtividadesGruposMatrizCriteriosSaida.Remove(entidade);

                if (PersisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule errors are rewrapped, keeping the message and the original as
                // the inner exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
