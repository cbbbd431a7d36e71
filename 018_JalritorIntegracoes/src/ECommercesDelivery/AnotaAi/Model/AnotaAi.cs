/*
 * Data shapes for the AnotaAi service's JSON bodies: errors, the paged order list, a single
 * order's details and status changes. Every class here has no access modifier and so is internal
 * to the assembly.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaAi.Model
{
    /// <summary>
    /// The body carries only the free-text justification field.
    /// </summary>
    class CancelarPedidoRequest
    {
        public string justification { get; set; }
    }
    /// <summary>
    /// AnotaAiHelper reads only message; success and err are carried but not read there.
    /// </summary>
    class ErroResponse
    {
        public Boolean success { get; set; }
        public string err { get; set; }
        public string message { get; set; }
    }

    /// <summary>
    /// Order listing reply. info holds one page of docs plus count, limit and currentpage. Each doc
    /// gives only an _id and a check value, so an order's items, customer and address are not in
    /// this shape but in InfoPedido.
    /// </summary>
    class OrdersResponse
    {
        public Boolean success { get; set; }
        public InfoOrder info { get; set; }
    }

    class InfoOrder
    {
        public List<Docs> docs { get; set; }
        public int count { get; set; }
        public int limit { get; set; }
        public int currentpage { get; set; }
    }

    class Docs
    {
        public string _id { get; set; }
        public int check { get; set; }
    }

    class PedidoResponse
    {
        public Boolean success { get; set; }
        public InfoPedido info { get; set; }
    }

    class InfoPedido
    {
        /// <summary>
        /// The lists start empty, so code walking the payments, items or discounts of an order
        /// built here, or read from a body that omits them, sees no entries rather than null.
        /// </summary>
        public InfoPedido()
        {
            payments = new List<Payment>();
            items = new List<Item>();
            discounts = new List<Discounts>();
        }

        public int menu_version { get; set; }
        public string _id { get; set; }
        public string id { get; set; }
        public int check { get; set; }
        public string shortReference { get; set; }
        public string createdAt { get; set; }
        public string type { get; set; }
        public string time_max { get; set; }
        public Merchant merchant { get; set; }
        public List<Payment> payments { get; set; }
        public Customer customer { get; set; }
        public List<Item> items { get; set; }
        /// <summary>
        /// Money fields here are Decimal. Payment.value and the Coordinates fields are strings and
        /// would need parsing before any arithmetic.
        /// </summary>
        public Decimal total { get; set; }
        public Decimal deliveryFee { get; set; }
        public DeliveryAddress deliveryAddress { get; set; }
        public List<Discounts> discounts { get; set; }
    }

    class Discounts
    {
        public string tag { get; set; }
        public Decimal amount { get; set; }
    }

    class Merchant
    {
        public string restaurantId { get; set; }
        public string name { get; set; }
        public string id { get; set; }
        public string unit { get; set; }
    }

    class Payment
    {
        public string name { get; set; }
        public string code { get; set; }
        public string cardSelected { get; set; }
        /// <summary>
        /// This is nullable, so an absent change amount stays null instead of becoming zero.
        /// </summary>
        public Decimal? changeFor { get; set; }
        public Boolean prepaid { get; set; }
        public string value { get; set; }
        public string externalId { get; set; }
    }

    class Customer
    {
        public string id { get; set; }
        public string name { get; set; }
        public string phone { get; set; }
    }

    class Item
    {
        /// <summary>
        /// subItems starts empty for the same reason as the lists in InfoPedido.
        /// </summary>
        public Item()
        {
            subItems = new List<SubItem>();
        }

        public string name { get; set; }
        public int quantity { get; set; }
        public string observation { get; set; }
        public Decimal price { get; set; }
        public Decimal total { get; set; }
        public string externalId { get; set; }
        public List<SubItem> subItems { get; set; }
    }

    class SubItem
    {
        public string name { get; set; }
        public int quantity { get; set; }
        public Decimal price { get; set; }
        public Decimal total { get; set; }
        public string externalCode { get; set; }
        public string externalId { get; set; }
    }

    class DeliveryAddress
    {
        public string formattedAddress { get; set; }
        public string country { get; set; }
        public string state { get; set; }
        public string city { get; set; }
        public Coordinates coordinates { get; set; }
        public string neighborhood { get; set; }
        public string streetName { get; set; }
        public string streetNumber { get; set; }
        public string postalCode { get; set; }
        public string reference { get; set; }
        public string complement { get; set; }
    }

    class Coordinates
    {
        public string latitude { get; set; }
        public string longitude { get; set; }
    }

    /// <summary>
    /// Status-change reply, whose info carries a check value and a justification.
    /// </summary>
    class AlteracaoStatusResponse
    {
        public Boolean success { get; set; }
        public string message { get; set; }
        public InfoAlteracaoStatus info { get; set; }
    }

    class InfoAlteracaoStatus
    {
        public int check { get; set; }
        public string justification { get; set; }
    }

    /// <summary>
    /// A status pair: a numeric code and its description text.
    /// </summary>
    class PedidoStatus
    {
        public int Status { get; set; }
        public string StatusDescricao { get; set; }
    }
}
