/*
 * Deletes a webhook both at the bank and locally: after delete validation it loads the bank's API
 * settings by the webhook's CodBancos, asks the bank to cancel it, and only then removes and saves
 * the row.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhook
{
    using Repositorio;
    using Repositorio.ModelERP;
    using Util.UI.Mensagens.Exception;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhooks;

    public class ExcluirWebhook
    {
        private DataBaseEntities _db;

        public ExcluirWebhook(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codWebhook)
        {
            try
            {
                var webhook = _db.TAB_BancosWebhooks.Find(codWebhook);
                if (webhook == null)
                    throw new RegraDeNegocioException("Não foi possível remover, Webhook não foi encontrado");

                webhook.Validar(Util.TipoDeValidacao.Delete, _db);

                var configApi = new Configuracao(_db).Carregar(webhook.CodBancos);
                var webhookAPI = new Jalritor.Integracoes.Bancos.Pix.Webhook.Webhook(configApi);

                // A false result stops here with the row kept; since the cancel happens first, a
                // later save failure leaves the bank side already cancelled.
                if (!webhookAPI.Cancelar())
                {
                    throw new RegraDeNegocioException("Não foi possivel excluir o webhook no banco.");
                }

                _db.TAB_BancosWebhooks.Remove(webhook);
                _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
