/*
 * Shape of a single order read from the marketplace: totals, creation date, coupon, comments,
 * items with quantity and unit price, payments and a shipping id.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class OrderResponse
    {
        public string comments { get; set; }
        public Coupon coupon { get; set; }
        /// <summary>
        /// date_created and the decimal amounts are non-nullable, so a missing key leaves
        /// DateTime.MinValue or 0 rather than null.
        /// </summary>
        public DateTime date_created { get; set; }
        public long id { get; set; }
        public List<OrderItem> order_items { get; set; }
        public List<Payment> payments { get; set; }
        public Shipping shipping { get; set; }
        public string status { get; set; }
        public decimal total_amount { get; set; }
        public decimal paid_amount { get; set; }
    }
    public class Phone
    {
        public string area_code { get; set; }
        public string number { get; set; }
    }

    public class Coupon
    {
        public decimal amount { get; set; }
    }

    public class OrderItem
    {
        public Item item { get; set; }
        public int quantity { get; set; }
        public decimal unit_price { get; set; }
    }

    public class Payment
    {
        public string id { get; set; }
        public string payment_method_id { get; set; }
        public string payment_type { get; set; }
    }

    public class Shipping
    {
        /// <summary>
        /// Nullable, so an order without a shipment can carry a null id.
        /// </summary>
        public Nullable<long> id { get; set; }
    }
}
