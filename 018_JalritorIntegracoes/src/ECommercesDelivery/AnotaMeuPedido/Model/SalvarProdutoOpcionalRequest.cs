/*
 * Request body that saves option groups for products. Each group names its product through
 * prod_cod_sinc and lists its entries in itens. Most values are sent as strings. The constructors
 * create both lists empty, so groups and entries can be added without null checks.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class SalvarProdutoOpcionalRequest
    {
        public SalvarProdutoOpcionalRequest()
        {
            dados = new List<SalvarDadosProdutoOpcionalRequest>();
        }

        public string chave_api { get; set; }
        public List<SalvarDadosProdutoOpcionalRequest> dados { get; set; }
    }

    class SalvarDadosProdutoOpcionalRequest
    {
        public SalvarDadosProdutoOpcionalRequest()
        {
            itens = new List<ItensProdutoOpcional>();
        }

        public string cod_sinc { get; set; }
        /// <summary>
        /// Links the group to the product whose cod_sinc was saved through SalvarProdutoRequest.
        /// </summary>
        public string prod_cod_sinc { get; set; }
        public string descricao { get; set; }
        public string tipo { get; set; }
        public string cor_texto { get; set; }
        public string cor_fundo { get; set; }
        public string ordem { get; set; }
        public string selecao_inversa { get; set; }
        public string calculo_rateio { get; set; }
        /// <summary>
        /// qtd_max is the same limit that comes back as Opcional.qtd_max on orders.
        /// </summary>
        public string qtd_max { get; set; }
        public string multi_qtd { get; set; }
        public List<ItensProdutoOpcional> itens { get; set; }
    }

    class ItensProdutoOpcional
    {
        public string cod_sinc { get; set; }
        public string descricao { get; set; }
        public string vlr_adicional { get; set; }
        public string obrigatorio { get; set; } //0 ou 1
        public string selecionado { get; set; } //0 ou 1
        public string ordem { get; set; }
        public string dados_adicionais { get; set; }
        /// <summary>
        /// saldo_estoque is the only integer in the entry; every other value is sent as a string.
        /// </summary>
        public int saldo_estoque { get; set; }
    }
}
