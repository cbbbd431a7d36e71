/*
 * Holds the parts of one order detail reply as plain settable properties, so a JSON deserializer
 * can fill them by key; a key absent from the reply leaves a text property null and a non-nullable
 * number property zero.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    /// <summary>
    /// Classes of the order detail JSON that the order import reads: the customer, the delivery
    /// address, each shipment, item and payment. Property names mirror the JSON keys.
    /// </summary>
    internal class Cliente
    {
        public string nome { get; set; }
        public string cpf { get; set; }
        public string cnpj { get; set; }
        public string email { get; set; }
        public string telefone_celular { get; set; }
        public string telefone_principal { get; set; }
    }

    internal class Endereco_Entrega
    {
        public int id { get; set; }
        public string nome { get; set; }
        public string endereco { get; set; }
        public string numero { get; set; }
        public string complemento { get; set; }
        public string bairro { get; set; }
        public string referencia { get; set; }
        public string cidade { get; set; }
        public string estado { get; set; }
        public string cep { get; set; }
    }

    internal class Envio
    {
        public Forma_Envio forma_envio { get; set; }
        /// <summary>
        /// Nullable so a delivery time that the reply leaves out or sends as null stays null
        /// instead of turning into zero days.
        /// </summary>
        public int? prazo { get; set; }
        public decimal valor { get; set; }
    }

    internal class Item
    {
        public string nome { get; set; }
        /// <summary>
        /// Typed as object, so it takes the key's value in whatever shape the deserializer makes of
        /// it, with no fixed class.
        /// </summary>
        public object produto { get; set; }
        public string produto_pai { get; set; }
        /// <summary>
        /// Quantity and sale price arrive as text, so a reader converts them before any arithmetic.
        /// </summary>
        public string quantidade { get; set; }
        public string preco_venda { get; set; }
    }

    internal class Pagamento
    {
        public Forma_Pagamento forma_pagamento { get; set; }
        public string pagamento_tipo { get; set; }
        public string bandeira { get; set; }
    }

    internal class Forma_Pagamento
    {
        public int id { get; set; }
        public string nome { get; set; }
    }
}
