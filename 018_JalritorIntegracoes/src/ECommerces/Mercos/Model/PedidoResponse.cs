/*
 * An order as read from Mercos, with its delivery address, contact lists and items. Each item
 * keeps its discounts in three lists, which DescontosAcrescimos merges into one. The JsonIgnore
 * properties are never read from or written to JSON and are left for the caller to fill.
 */
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class PedidoResponse
    {
        public PedidoResponse()
        {
            // The lists start empty, so code reading them doesn't meet null when the JSON omits
            // them.
            cliente_email = new List<string>();
            cliente_telefone = new List<string>();
            itens = new List<Itens>();
        }

        public int id { get; set; }
        public int numero { get; set; }
        public string data_criacao { get; set; }
        /// <summary>
        /// Freight is nullable, unlike total, so a missing freight can be told apart from zero.
        /// </summary>
        public decimal? valor_frete { get; set; }
        public decimal total { get; set; }
        public string status { get; set; }
        public string observacoes { get; set; }
        public string condicao_pagamento { get; set; }
        public int criador_id { get; set; }
        public string cliente_razao_social { get; set; }
        public string cliente_cnpj { get; set; }
        public string ultima_alteracao { get; set; }
        public int cliente_id { get; set; }
        public int? tipo_pedido_id { get; set; }
        public EnderecoEntrega endereco_entrega { get; set; }
        public List<string> cliente_email { get; set; }
        public List<string> cliente_telefone { get; set; }
        public List<Itens> itens { get; set; }
    }

    internal class EnderecoEntrega
    {
        public int? id { get; set; }
        public string cep { get; set; }
        public string endereco { get; set; }
        public string numero { get; set; }
        public string complemento { get; set; }
        public string bairro { get; set; }
        public string cidade { get; set; }
        public string estado { get; set; }
    }

    internal class Itens
    {
        public Itens()
        {
            // Empty by default, so DescontosAcrescimos can concatenate them when the JSON has no
            // discounts.
            descontos_do_vendedor = new List<decimal>();
            descontos_de_promocoes = new List<Desconto>();
            descontos_de_politicas = new List<Desconto>();
        }

        public int produto_id { get; set; }
        public string produto_nome { get; set; }
        public decimal quantidade { get; set; }
        public int tabela_preco_id { get; set; }
        public decimal preco_liquido { get; set; }
        public decimal preco_tabela { get; set; }
        /// <summary>
        /// Not mapped to JSON: these three values stay at 0 until something sets them outside
        /// deserialization.
        /// </summary>
        [Newtonsoft.Json.JsonIgnore]
        public decimal DescontoPercentual { get; set; }
        [Newtonsoft.Json.JsonIgnore]
        public decimal ValorAcrescimo { get; set; }
        [Newtonsoft.Json.JsonIgnore]
        public decimal ValorDesconto { get; set; }
        public string observacoes { get; set; }
        public bool excluido { get; set; }
        public List<decimal> descontos_do_vendedor { get; set; }
        public List<Desconto> descontos_de_promocoes { get; set; }
        public List<Desconto> descontos_de_politicas { get; set; }
        public string grupo_grades { get; set; }
        [Newtonsoft.Json.JsonIgnore]
        public List<decimal> DescontosAcrescimos
        {
            // Rebuilt on each read in a fixed order: seller discounts, then promotion discounts,
            // then policy discounts. For example, seller [5], promotions [2] and policies [1.5]
            // give [5, 2, 1.5].
            get { return new List<decimal>().Concat(descontos_do_vendedor).Concat(descontos_de_promocoes.Select(x => x.desconto)).Concat(descontos_de_politicas.Select(x => x.desconto)).ToList(); }
        }
    }

    internal class Desconto
    {
        public decimal desconto { get; set; }
    }
}
