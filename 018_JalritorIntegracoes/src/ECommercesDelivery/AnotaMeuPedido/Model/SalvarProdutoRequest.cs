/*
 * Request body that saves products, sent with the API key. Each product carries its values as
 * strings, plus nested unit and size objects. The constructor creates only the dados list, so
 * unidade and tamanho stay null until they are assigned.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class SalvarProdutoRequest
    {
        public SalvarProdutoRequest()
        {
            dados = new List<SalvarDadosProdutoRequest>();
        }

        public string chave_api { get; set; }
        public List<SalvarDadosProdutoRequest> dados { get; set; }
    }

    class SalvarDadosProdutoRequest
    {
        public string cod_sinc { get; set; }
        public string nome { get; set; }
        public string descricao { get; set; }
        public Unidade unidade { get; set; }
        public string preco_uni { get; set; }
        public string desconto { get; set; }
        /// <summary>
        /// Must name a subgroup already saved; otherwise TrataErro maps the API's "subgrupo não
        /// localizado" reply into its message about linking the product's group.
        /// </summary>
        public string cod_sinc_subgrupo { get; set; }
        public string ativo { get; set; }
        public Tamanho tamanho { get; set; }
    }

    class Unidade
    {
        public string cod_sinc { get; set; }
        public string sigla { get; set; }
        public string descricao { get; set; }
    }

    class Tamanho
    {
        public string cod_sinc { get; set; }
        public string descricao { get; set; }
        /// <summary>
        /// sabores is the number of flavors for the size, sent as a string; ProdutoResponse returns
        /// it as an integer.
        /// </summary>
        public string sabores { get; set; }
        public string ativo { get; set; }
    }
}
