/*
 * Request body that saves product groups, sent with the API key. Each entry sends its values as
 * strings; dados starts empty.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class SalvarProdutoGrupoRequest
    {
        public SalvarProdutoGrupoRequest()
        {
            dados = new List<SalvarDadosProdutoGrupoRequest>();
        }

        public string chave_api { get; set; }
        public List<SalvarDadosProdutoGrupoRequest> dados { get; set; }
    }

    class SalvarDadosProdutoGrupoRequest
    {
        public string cod_sinc { get; set; }
        public string ativo { get; set; }
        public string descricao { get; set; }
        public string ordem { get; set; }
        /// <summary>
        /// A missing rota is what TrataErro maps to the "Rota de integração não informada" message,
        /// which asks the user to choose a store group.
        /// </summary>
        public string rota { get; set; }
    }
}
