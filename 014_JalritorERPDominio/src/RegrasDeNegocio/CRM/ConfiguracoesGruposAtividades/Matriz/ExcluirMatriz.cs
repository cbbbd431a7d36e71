/*
 * Deletes a matrix by key after delete validation on the same context and saves only when asked.
 * Otherwise the removal waits in the shared context for the caller's SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz
{
    public class ExcluirMatriz
    {
        private DataBaseEntities _db;

        public ExcluirMatriz(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Excluir(int codAtividadesGruposMatriz, bool PersisteEntidade)
        {
            try
            {
                var matriz = _db.crm_TAB_AtividadesGruposMatriz.Find(codAtividadesGruposMatriz);
                // An unknown key makes Find return null, which is reported as a business-rule
                // error before anything is removed.
                if (matriz == null)
                    throw new RegraDeNegocioException("Matriz não foi encontrada, não foi possível realizar a exclusão.");

                matriz.Validar(TipoDeValidacao.Excluir, _db);

                _db.crm_TAB_AtividadesGruposMatriz.Remove(matriz);

                if (PersisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rewrapped with the same message and the original as the
                // inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
