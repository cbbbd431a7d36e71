/*
 * Supporting shapes for a payment reply: additional info with items, cardholder name and
 * identification, an order reference, point of interaction, account movement and amounts.
 */
using System.Linq;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    public class Additional_Info
    {
        /// <summary>
        /// Fields typed object accept any JSON value, so a caller must check and cast them before
        /// use.
        /// </summary>
        public object authentication_code { get; set; }
        public object available_balance { get; set; }
        public Item[] items { get; set; }
        public object nsu_processadora { get; set; }
    }

    public class Cardholder
    {
        public Identification identification { get; set; }
        public string name { get; set; }
    }

    public class Identification
    {
        public string number { get; set; }
        public string type { get; set; }
    }

    public class Metadata
    {
        public object official_store_id { get; set; }
    }

    public class Order
    {
        public string id { get; set; }
        public string type { get; set; }
    }

    /// <summary>
    /// Has the same two fields as Identification but is a separate type, so the two cannot be
    /// assigned to each other.
    /// </summary>
    public class Identification1
    {
        public string number { get; set; }
        public string type { get; set; }
    }

    public class Point_Of_Interaction
    {
        public Business_Info business_info { get; set; }
        public string type { get; set; }
    }

    public class Business_Info
    {
        public string sub_unit { get; set; }
        public string unit { get; set; }
    }

    public class Accounts
    {
        public string from { get; set; }
        public string to { get; set; }
    }

    public class Amounts
    {
        /// <summary>
        /// Non-nullable decimals, so an absent key leaves 0.
        /// </summary>
        public decimal original { get; set; }
        public decimal refunded { get; set; }
    }
}
