/*
 * Loads one provider configuration entity by key. A business-rule exception is thrown when no row
 * matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesProvedores
{
    public class PesquisarConfiguracaoProvedores
    {
        private DataBaseEntities _db;

        public PesquisarConfiguracaoProvedores(DataBaseEntities db = null)
        {
            _db = db != null ? db : new DataBaseEntities();
        }

        public TAB_ConfiguradorProvedores Pesquisar(int cod)
        {
            // Find returns an entity already tracked by this context before querying the database.
            var entidade = _db.TAB_ConfiguradorProvedores.Find(cod);
            if (entidade == null)
                throw new RegraDeNegocioException("A configuração de provedor pesquisada não foi encontrada.");

            return entidade;
        }
    }
}
