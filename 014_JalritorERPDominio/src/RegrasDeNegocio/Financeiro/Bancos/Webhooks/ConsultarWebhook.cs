/*
 * Lists the webhooks registered for one bank as view-model rows, sorted as the caller asks.
 * CarregarDados returns a deferred query, so nothing reaches the database until the caller
 * enumerates it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhooks.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhooks
{
    public class ConsultarWebhook
    {
        DataBaseEntities db;

        public ConsultarWebhook(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_Webhooks> CarregarDados(int codBancos, string ordem = "",
            SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var retorno = this.db.TAB_BancosWebhooks
                .Where(bw => bw.CodBancos == codBancos)
                .Select(bw => new MV_Webhooks
                {
                    Cod = bw.Cod,
                    CodBancos = bw.CodBancos,
                    UrlWebhook = bw.UrlWebhook,
                    CodTokenAPI = bw.CodTokenAPI,
                    Ativo = bw.Ativo,
                    TempoDuracaoQRCodePixPedidosPreVenda = bw.TempoDuracaoQRCodePixPedidosPreVenda,
                    HorarioLimitePix = bw.HorarioLimitePix ?? ""
                });

            // Only "Cod" honours direcaoOrdem; any other value, including the empty default, sorts
            // by Cod ascending. Example: rows with Cod 2, 5, 9 and "Cod" with Descending give 9,
            // 5, 2; with "" they give 2, 5, 9.
            switch (ordem)
            {
                case "Cod":
                    retorno = direcaoOrdem == SortDirection.Ascending ? retorno.OrderBy(x => x.Cod) : retorno.OrderByDescending(x => x.Cod);
                    break;

                default:
                    retorno = retorno.OrderBy(x => x.Cod);
                    break;
            }

            return retorno;
        }
    }
}
