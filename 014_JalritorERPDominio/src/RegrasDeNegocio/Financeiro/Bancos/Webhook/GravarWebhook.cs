/*
 * Inserts or updates a bank webhook row from MV_Webhooks, and on insert also registers the webhook
 * with the bank before the row is staged. The URL sent to the bank is built from the given base
 * URL, the stored API token and the bank code, and the row is saved now or left for the caller's
 * SaveChanges.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhook
{
    using Repositorio;
    using Repositorio.ModelERP;
    using System.Data.Entity;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhooks.Entidades;
    using Util.UI.Mensagens.Exception;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhooks;

    public class GravarWebhook
    {
        private DataBaseEntities _db;

        public GravarWebhook(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_BancosWebhooks Gravar(MV_Webhooks mvWebhook, bool persisteEntidade)
        {
            try
            {
                var webhook = new TAB_BancosWebhooks();
                var tipoValidacao = Util.TipoDeValidacao.Insert;
                // On edit the stored row is fetched by Cod and UrlWebhook and CodTokenAPI keep
                // their stored values, since only the insert branch copies them.
                if (mvWebhook.Edit)
                {
                    tipoValidacao = Util.TipoDeValidacao.Update;
                    webhook = _db.TAB_BancosWebhooks.Find(mvWebhook.Cod);
                    if (webhook == null)
                        throw new RegraDeNegocioException("O webhook não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }
                else
                {
                    webhook.UrlWebhook = mvWebhook.UrlWebhook;
                    webhook.CodTokenAPI = mvWebhook.CodTokenAPI;
                }

                // These four fields are copied on both paths, so an edit can change the bank,
                // schedule limits and active flag.
                webhook.TempoDuracaoQRCodePixPedidosPreVenda = mvWebhook.TempoDuracaoQRCodePixPedidosPreVenda;
                webhook.HorarioLimitePix = mvWebhook.HorarioLimitePix;
                webhook.CodBancos = mvWebhook.CodBancos;
                webhook.Ativo = mvWebhook.Ativo;
                webhook.Validar(tipoValidacao, _db);

                // enviar webhook para o banco
                if (!mvWebhook.Edit)
                {
                    // The token is read from the database, so a CodTokenAPI with no row stops the
                    // insert before any call to the bank.
                    var tokenAPI = _db.TAB_TokenAPI.Find(mvWebhook.CodTokenAPI);
                    if (tokenAPI == null)
                        throw new RegraDeNegocioException("Token API não encontrada.");

                    var configApi = new Configuracao(_db).Carregar(mvWebhook.CodBancos);
                    // The bank receives base URL, token and bank code joined by slashes: base B,
                    // token T and bank 7 give "B/T/7".
                    configApi.UrlWebhook = mvWebhook.UrlWebhook + "/" + tokenAPI.Token + "/" + mvWebhook.CodBancos.ToString();
                    var webhookAPI = new Jalritor.Integracoes.Bancos.Pix.Webhook.Webhook(configApi);

                    // Registration happens before Add, so a refusal throws with nothing staged;
                    // with persisteEntidade false the bank already holds the webhook before the
                    // row is saved.
                    if (!webhookAPI.Cadastrar())
                    {
                        throw new RegraDeNegocioException("Não foi possivel cadastrar o webhook no banco.");
                    }
                }

                if (mvWebhook.Edit)
                    _db.Entry(webhook).State = EntityState.Modified;
                else
                    _db.TAB_BancosWebhooks.Add(webhook);
                if (persisteEntidade)
                    _db.SaveChanges();

                return webhook;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
