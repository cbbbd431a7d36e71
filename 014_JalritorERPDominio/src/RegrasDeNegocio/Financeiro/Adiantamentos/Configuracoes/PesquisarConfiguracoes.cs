/*
 * Loads a single advance-payment setting by primary key and returns the entity itself. When no row
 * matches, it throws RegraDeNegocioException telling the user to search again.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Configuracoes
{
    public class PesquisarConfiguracoes
    {
        private DataBaseEntities _db;

        public PesquisarConfiguracoes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_FinanceiroAdiantamentosConfiguracoes Pesquisar(int codConfiguracoes)
        {
            // Find returns an entity the context is already tracking when there is one, and
            // queries the database only otherwise.
            var adiantamentosConfiguracoes = _db.TAB_FinanceiroAdiantamentosConfiguracoes.Find(codConfiguracoes);

            if (adiantamentosConfiguracoes == null)
                throw new RegraDeNegocioException("Configuração de adiantamentos não encontrada, realize a pesquisa novamente.");

            return adiantamentosConfiguracoes;
        }
    }
}
