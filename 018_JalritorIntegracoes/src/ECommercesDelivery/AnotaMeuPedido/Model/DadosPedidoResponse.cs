/*
 * Describes one order read from the delivery API: header and status, customer contact, totals,
 * payment, delivery address, card brand, and the item list. Each item holds its chosen option
 * groups, and each group lists the selected entries. Dates and the item count arrive as strings
 * and are not parsed here. No constructor creates the lists, so itens and opcionais stay null
 * unless the deserializer fills them.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    class DadosPedidoResponse
    {
        public int id { get; set; }
        public int id_pessoa { get; set; }
        /// <summary>
        /// status holds the numeric code and status_str its text form; both come from the same
        /// order.
        /// </summary>
        public int status { get; set; }
        public string status_str { get; set; }
        public string cli_nome { get; set; }
        public string cli_fone { get; set; }
        public string cli_email { get; set; }
        public string cli_ponto_referencia { get; set; }
        /// <summary>
        /// Kept as raw text; any date parsing is left to the code that reads this object.
        /// </summary>
        public string data_compra { get; set; }
        public string data_compra_str { get; set; }
        public string qtd_itens { get; set; }
        public decimal total_itens { get; set; }
        public decimal total_desconto { get; set; }
        public decimal total_pedido { get; set; }
        public string tipo_pagamento { get; set; }
        public string tipo_pagamento_str { get; set; }
        public string tipo_entrega { get; set; }
        public decimal taxa_entrega { get; set; }
        /// <summary>
        /// troco and desconto_cupom are plain decimals with no rounding or checks applied in this
        /// class.
        /// </summary>
        public decimal troco { get; set; }
        public decimal desconto_cupom { get; set; }
        public int pagseguro_status { get; set; }
        public string end_logradouro { get; set; }
        public string end_numero { get; set; }
        public string end_complemento { get; set; }
        public string end_bairro { get; set; }
        public string end_id_ibge { get; set; }
        public string end_cep { get; set; }
        public string end_cidade { get; set; }
        public string end_uf { get; set; }
        public string bandeira { get; set; }
        public string bandeira_cod_sinc { get; set; }
        public string tipo_bandeira { get; set; }
        public List<Itens> itens { get; set; }
    }

    class Itens
    {
        public int id { get; set; }
        public int id_pedido { get; set; }
        public int id_produto { get; set; }
        /// <summary>
        /// Uses the same cod_sinc key that the Salvar requests send for products, which lets an
        /// order line be matched back to a local product.
        /// </summary>
        public string produto_cod_sinc { get; set; }
        public string nome { get; set; }
        public decimal qtd { get; set; }
        public decimal preco_uni { get; set; }
        public decimal desconto_uni { get; set; }
        public decimal total_desconto { get; set; }
        public decimal total_item { get; set; }
        /// <summary>
        /// total_adicionais is a separate amount for the item's options, kept apart from
        /// total_item.
        /// </summary>
        public decimal total_adicionais { get; set; }
        public string obs { get; set; }
        public string url_completa { get; set; }
        public List<Opcional> opcionais { get; set; } 
    }

    /// <summary>
    /// One option group chosen on an item; its cod_sinc matches the group code sent in
    /// SalvarDadosProdutoOpcionalRequest, and qtd_max caps how many entries may be picked.
    /// </summary>
    class Opcional
    {
        public int qtd_max { get; set; }
        public string cod_sinc { get; set; }

        public List<OpcionalItens> itens { get; set; }
    }

    class OpcionalItens
    {
        public int id { get; set; }
        public int id_produto { get; set; }
        public string descricao { get; set; }
        public decimal vlr_adicional { get; set; }
        public int ordem { get; set; }
        public string dados_adicionais { get; set; }
        public string cod_sinc { get; set; }
        /// <summary>
        /// quantidade is how many of this option entry were picked.
        /// </summary>
        public int quantidade { get; set; }        
    }
}
