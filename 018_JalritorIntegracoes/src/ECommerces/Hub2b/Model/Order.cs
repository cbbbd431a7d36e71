/*
 * Shape of an order: a numeric reference, the customer, a status, shipping and payment details
 * that each carry an Address, and a list of product lines. Money and quantities are decimal, while
 * the status date stays an unparsed string.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class Order
    {        
        public Reference reference { get; set; }
        public Customer customer { get; set; }
        public Status status { get; set; }
        public Shipping shipping { get; set; }
        public Payment payment { get; set; }
        public List<OrderProducts> products { get; set; }
    }
    class Reference
    {
        public int id { get; set; }
    }
    class Customer
    {
        public string name { get; set; }
        public string telephone { get; set; }
        public string email { get; set; }
        public string documentNumber { get; set; }
    }
    /// <summary>
    /// Both fields are strings, so updatedDate is not converted to a date on deserialization.
    /// </summary>
    class Status
    {
        public string status { get; set; }
        public string updatedDate { get; set; }
    }
    /// <summary>
    /// One order line; its price, shippingCost and discount are separate decimals that are not
    /// combined here.
    /// </summary>
    class OrderProducts
    {
        public string sku { get; set; }

        public string name { get; set; }

        public decimal quantity { get; set; }

        public decimal price { get; set; }

        public decimal shippingCost { get; set; }

        public decimal discount { get; set; }

        public Groupers groupers { get; set; }

        /// <summary>
        /// Inside OrderProducts the name Groupers resolves to this nested class, which has string
        /// grouper fields, and not to the top-level Groupers used by SkusList.
        /// </summary>
        internal class Groupers
        {
            public string parentSKU { get; set; }

            public string grouper { get; set; }

            public string destinationGrouper { get; set; }
        }
    }
    class Shipping
    {
        public decimal price { get; set; }
        public Address address { get; set; }
    }
    class Payment
    {
        /// <summary>
        /// Payment carries the order total including shipping, while Shipping.price holds the
        /// shipping part alone.
        /// </summary>
        public decimal totalAmountPlusShipping { get; set; }
        public Address address { get; set; }
    }
    class Address
    {
        public string address { get; set; }
        public string city { get; set; }
        public string neighborhood { get; set; }
        public string state { get; set; }
        public string country { get; set; }
        public string zipCode { get; set; }
        public string additionalInfo { get; set; }
        public string reference { get; set; }
        public string number { get; set; }
    }

}
