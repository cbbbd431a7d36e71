/*
 * Response to a product query: a success flag, untyped error entries, and the product data records
 * returned.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class ProdutoResponse
    {
        public bool sucesso { get; set; }

        public List<object> erros { get; set; }

        public List<DadosProdutoResponse> dados { get; set; }
    }

    class DadosProdutoResponse
    {
        public int id { get; set; }
        public string nome { get; set; }
        public string descricao { get; set; }
        public int id_uni_med { get; set; }
        /// <summary>
        /// Price and discount come back as strings, unlike the integer ids.
        /// </summary>
        public string preco_uni { get; set; }
        public string desconto { get; set; }
        public int id_sub_grupo { get; set; }
        public bool ativo { get; set; }
        /// <summary>
        /// Nullable because a product may have no size.
        /// </summary>
        public int? id_tamanho { get; set; }
        public string cod_sinc { get; set; }

        public int sabores { get; set; }
    }
}
