/*
 * Request body that links local cod_sinc codes to the integer id_amp ids, sent with the API key;
 * dados starts as an empty list.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class AssociarProdutoRequest
    {
        public AssociarProdutoRequest()
        {
            dados = new List<AssociarDadosRequest>();
        }

        public string chave_api { get; set; }
        public List<AssociarDadosRequest> dados { get; set; }
    }

    class AssociarDadosRequest
    {
        public string cod_sinc { get; set; }
        public int id_amp { get; set; }
    }
}
