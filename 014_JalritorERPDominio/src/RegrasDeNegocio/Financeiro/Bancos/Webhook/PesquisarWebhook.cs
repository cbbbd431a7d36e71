/*
 * Fetches one webhook row by its key and throws a business-rule exception with a user message when
 * no row has that key.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhook
{
    using Repositorio;
    using Repositorio.ModelERP;
    using Util.UI.Mensagens.Exception;

    public class PesquisarWebhook
    {
        private DataBaseEntities db;

        public PesquisarWebhook(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_BancosWebhooks Pesquisar(int Cod)
        {
            var webhook = db.TAB_BancosWebhooks.Find(Cod);
            if (webhook == null)
                throw new RegraDeNegocioException("O webhook pesquisado não foi encontrado.");

            return webhook;
        }
    }
}
