/*
 * Deactivates one webhook row after update validation by setting Ativo false, flagging only that
 * column, and saving at once; an already inactive webhook is processed again without error.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhook
{
    using Repositorio;
    using System.Data.Entity;
    using Util.UI.Mensagens.Exception;

    public class InativarWebhook
    {
        private DataBaseEntities _db;

        public InativarWebhook(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Inativar(int codWebhook)
        {
            var webhook = _db.TAB_BancosWebhooks.Find(codWebhook);
            if (webhook == null)
                throw new RegraDeNegocioException("Não foi possível inativar, webhook não foi encontrado");

            webhook.Validar(Util.TipoDeValidacao.Update, _db);
            webhook.Ativo = false;
            _db.Entry(webhook).Property(x => x.Ativo).IsModified = true;
            _db.SaveChanges();
        }
    }
}
