/*
 * Loads one remittance/return integration configuration by key and turns a missing row into a
 * business-rule error.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.IntegracaoRemessasRetornos
{
    public class PesquisarIntegracaoRemessasRetornos
    {
        private DataBaseEntities _db;

        #region Construtor
        public PesquisarIntegracaoRemessasRetornos(DataBaseEntities db = null)
        {
            if (db != null)
            {
                _db = db;
            }
            else
            {
                _db = new DataBaseEntities();
            }
        }
        #endregion

        public TAB_RotinasAutomaticasIntegracaoRemessasRetornos Pesquisar(int cod)
        {
            // Find returns an entity tracked by this context, so a caller sharing the context, as
            // the save class does, can change it and save it directly.
            var tabRotinasAutomaticasIntegracaoRemessasRetornos = _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Find(cod);

            // A missing key is reported as a business-rule exception, never as null, so callers
            // can use the result without a null check.
            if (tabRotinasAutomaticasIntegracaoRemessasRetornos == null)
                throw new RegraDeNegocioException("Configuração de integração de remessas/retornos não encontrada, realize a pesquisa novamente.");

            return tabRotinasAutomaticasIntegracaoRemessasRetornos;
        }
    }
}
