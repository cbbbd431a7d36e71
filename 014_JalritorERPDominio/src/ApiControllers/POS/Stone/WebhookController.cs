/*
 * Receives the payment order webhook and converts its body into a RetornoTransacaoPOS of the Stone
 * POS type. It forwards that result as JSON through GerenciadorComunicacaoWeb, keyed by the order
 * id and pointed at this application's base URL. There is no catch, so a body missing data, order
 * or metadata throws and the exception propagates to Web API.
 */
using Evvavex.Serialization.Json;
using Jalritor.ERP.Dominio.ApiControllers.POS.Stone.Entidades;
using Jalritor.Integracoes.POS.Entidades;
using Jalritor.Util.UI;
using Jalritor.Util.UI.SignalR;
using System;
using System.Threading.Tasks;
using System.Web;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.POS.Stone
{
    [RoutePrefix("api/webhooks/pagarme")]
    public class WebhookController : ApiController
    {
        [HttpPost]
        [Route("pedido")]
        public async Task<IHttpActionResult> PedidoWebhook([FromBody()] DadosRetornoWebhook data)        
        {
            String url = String.Format("{0}://{1}:{2}/{3}", HttpContext.Current.Request.Url.Scheme, HttpContext.Current.Request.Url.Host, HttpContext.Current.Request.Url.Port, Jalritor.Util.UI.UrlHelper.ResolveUrl("~/", HttpContext.Current));
           
            GerenciadorComunicacaoWeb gerenciador = new GerenciadorComunicacaoWeb(data.data.order.id,
                JsonHelper.SerializeObject(MontaRetornoTransacao(data)), url, GerenciadorComunicacaoWeb.TipoComunicacao.TEF);

            // The response is sent only after the forwarded JSON has been handled.
            await gerenciador.ReceberJson();

            return Ok("Entrou no pedido");
        }


        private RetornoTransacaoPOS MontaRetornoTransacao(DadosRetornoWebhook dados)
        {
            RetornoTransacaoPOS Retorno = new RetornoTransacaoPOS();
            Retorno.IDTransacao = dados.data.metadata.authorization_code;
            Retorno.OrderIdStone = dados.data.order.id;
            Retorno.IdentificacaoBandeira = dados.data.metadata.scheme_name;
            Retorno.TipoPOS = TipoPOS.Stone;
          
            // created_at is split at 'T': the text before it becomes DataTransacao, and the text
            // after it up to the first '_' becomes HoraTransacao. So "<date>T<time>_<rest>" yields
            // "<date>" and "<time>"; with no 'T' at all, sep[1] throws IndexOutOfRangeException.
            if (!string.IsNullOrWhiteSpace(dados.created_at))
            {
                String[] sep = dados.created_at.Split('T');
                String data = sep[0];
                String hora = sep[1].ToString().Split('_')[0];               
                Retorno.DataTransacao = data;
                Retorno.HoraTransacao = hora;
            }

            return Retorno;
        }



    }
}
