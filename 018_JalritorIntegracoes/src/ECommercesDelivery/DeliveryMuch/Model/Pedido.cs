/*
 * Deserialization model for one order returned by the API. Doc is the order and nests the company,
 * consumer, payment, delivery form and product list. Each product can carry size options and a
 * tree of groups, subgroups and items. Property names follow the JSON fields, so renaming one
 * stops it from being filled.
 */
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model
{
    internal class Doc
    {
        public string id { get; set; }
        public string code { get; set; }
        /// <summary>
        /// Timestamps stay as strings, so no date parsing or time-zone handling happens while
        /// reading an order.
        /// </summary>
        public string created_at { get; set; }
        public string updated_at { get; set; }
        public string status { get; set; }
        public string stage { get; set; }
        public bool integrated { get; set; }
        public bool viewed { get; set; }
        /// <summary>
        /// Three separate cancellation texts are kept as received, with no rule tying them to
        /// status or stage.
        /// </summary>
        public string cancellation_reason { get; set; }
        public string cancellation_description { get; set; }
        public string cancellation_description_consumer { get; set; }
        public Company company { get; set; }
        public Consumer consumer { get; set; }
        public Payment payment { get; set; }
        public DeliveryForm delivery_form { get; set; }
        public List<Product> products { get; set; }
    }

    internal class Company
    {
        public string id { get; set; }
        public string name { get; set; }
    }

    internal class Payment
    {
        /// <summary>
        /// Money values use decimal, so amounts keep exact cents instead of binary floating-point
        /// rounding.
        /// </summary>
        public decimal delivery { get; set; }
        public decimal subtotal { get; set; }
        public decimal total { get; set; }
        /// <summary>
        /// Change appears both here and on PaymentForm. Nothing in the model links the two values.
        /// </summary>
        public decimal change { get; set; }
        public Coupon coupon { get; set; }
        public PaymentForm payment_form { get; set; }
    }

    internal class Coupon
    {
        public string code { get; set; }
        public decimal discount { get; set; }
    }

    internal class PaymentForm
    {
        public string method { get; set; }
        public decimal change { get; set; }
        public Card card { get; set; }
    }

    internal class Card
    {
        public int id { get; set; }
        public string name { get; set; }
    }

    internal class DeliveryForm
    {
        public string method { get; set; }
        /// <summary>
        /// estimated_time is an int whose unit the model does not state.
        /// </summary>
        public int estimated_time { get; set; }
        public Address address { get; set; }
    }

    internal class Product
    {
        public int id { get; set; }
        /// <summary>
        /// The product has the platform's numeric id and a separate string id_erp, which can hold
        /// non-numeric codes.
        /// </summary>
        public string id_erp { get; set; }
        public string name { get; set; }
        public string description { get; set; }
        public int quantity { get; set; }
        public decimal total_price { get; set; }
        public string image { get; set; }
        public string comment { get; set; }
        public SizeOptions size_options { get; set; }
        public List<Group> groups { get; set; }
    }

    internal class SizeOptions
    {
        public string label { get; set; }
        public Size size { get; set; }
    }

    internal class Group
    {
        public int id { get; set; }
        public string name { get; set; }
        /// <summary>
        /// rule is a free string, not an enum, so unexpected values still deserialize.
        /// </summary>
        public string rule { get; set; }
        public List<Subgroup> subgroups { get; set; }
    }

    internal class Subgroup
    {
        public int id { get; set; }
        public string name { get; set; }
        public List<Item> items { get; set; }
    }
}
