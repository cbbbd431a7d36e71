/*
 * Sends one card brand record to the remote delivery service. Integrar builds a request carrying
 * the configured API key and a single data entry, then posts it to the "/salvarBandeiras" path of
 * the configured web service and deserializes the reply. A reply whose sucesso flag is false
 * becomes a RegraDeNegocioException with its errors joined by commas. That exception, WebException
 * and RequestException are each handed to AnotaMeuPedidoHelper.TrataErro instead of leaving this
 * method directly.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Net;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Metodos
{
    internal class BandeiraCartao
    {
        /// <summary>
        /// Supplies the API key and web service address, set once by the constructor.
        /// </summary>
        private ECommerceDeliveryConfiguracao _configuracao;

        public BandeiraCartao(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
        }

        public void Integrar(Entidades.BandeiraCartao bandeiraCartao)
        {
            try
            {
                var json = MontaJsonCadastrarBandeiraCartao(bandeiraCartao);

                var jsonRetorno = Post(json);

                // Errors ["a", "b"] become the message "a,b".
                if (!jsonRetorno.sucesso)
                    throw new RegraDeNegocioException(string.Join(",", jsonRetorno.erros));
            }
            catch (WebException exWeb)
            {
                AnotaMeuPedidoHelper.TrataErro(exWeb);
            }
            catch (RequestException exRequest)
            {
                AnotaMeuPedidoHelper.TrataErro(exRequest);
            }
            catch (RegraDeNegocioException exMensagem)
            {
                AnotaMeuPedidoHelper.TrataErro(exMensagem);
            }
        }

        private string MontaJsonCadastrarBandeiraCartao(Entidades.BandeiraCartao bandeiraCartao)
        {
            SalvarBandeiraCartaoRequest json = new SalvarBandeiraCartaoRequest();
            json.chave_api = _configuracao.ChaveAPIAnotaMeuPedido;
            // Code and Ativo are sent as their ToString text, and Descricao goes into nome.
            json.dados.Add(new SalvarBandeiraCartaoDadosRequest()
            {
                cod_sinc = bandeiraCartao.CodBandeiraCartao.ToString(),
                ativo = bandeiraCartao.Ativo.ToString(),
                nome = bandeiraCartao.Descricao
            });
            return JsonHelper.SerializeObject(json);
        }

        private SalvarBandeiraCartaoResponse Post(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_configuracao.WebService, "/salvarBandeiras");
            string result = comunicacao.PostJsonAsync(json);
            return JsonHelper.DeserializeObject<SalvarBandeiraCartaoResponse>(result);
        }
    }
}
