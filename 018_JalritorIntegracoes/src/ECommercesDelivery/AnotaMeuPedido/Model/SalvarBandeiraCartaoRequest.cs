/*
 * Request body that saves card brands under cod_sinc codes, sent with the API key; dados starts as
 * an empty list.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class SalvarBandeiraCartaoRequest
    {
        public SalvarBandeiraCartaoRequest()
        {
            dados = new List<SalvarBandeiraCartaoDadosRequest>();
        }

        public string chave_api { get; set; }
        public List<SalvarBandeiraCartaoDadosRequest> dados { get; set; }
    }

    class SalvarBandeiraCartaoDadosRequest
    {
        public string cod_sinc { get; set; }
        /// <summary>
        /// ativo and the other values are sent as strings.
        /// </summary>
        public string ativo { get; set; }
        public string nome { get; set; }
    }
}
