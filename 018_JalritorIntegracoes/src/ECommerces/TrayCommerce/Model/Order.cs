/*
 * Holds the classes that Tray Commerce order JSON is written from or read into: the bodies that
 * update an order or add an invoice, one page of the order listing, and a whole order. Each entry
 * of a JSON array comes wrapped in an object with a single key, so every list holds small wrapper
 * classes whose one property carries the entry. Property names mirror the JSON keys, capitals
 * included. Collections start empty, so an instance built in code without setting them yields an
 * empty list, not null.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Model
{
    /// <summary>
    /// Body of an order update: only the fields filled in are sent (nulls are left out).
    /// </summary>
    public class Order
    {
        public string sending_code { get; set; }
        public string sending_date { get; set; }
        /// <summary>
        /// Nullable so that an update carrying only the sending code and date has no status at all,
        /// rather than a status of 0.
        /// </summary>
        public int? status_id { get; set; }
    }

    /// <summary>
    /// Body of an invoice added to an order.
    /// </summary>
    public class Invoice
    {
        public string issue_date { get; set; }
        public string number { get; set; }
        public string serie { get; set; }
        /// <summary>
        /// Unlike the read classes, the invoice body holds its amount as a decimal, not as text.
        /// </summary>
        public decimal value { get; set; }
        public string key { get; set; }
        public string xml_danfe { get; set; }
    }

    /// <summary>
    /// One page of the order listing; the store writes amounts as text with a dot.
    /// </summary>
    public class OrdersList
    {
        public StatusPaging paging { get; set; }
        /// <summary>
        /// The capital O matches the listing's key; renaming the property would leave the list
        /// empty after reading.
        /// </summary>
        public List<OrdersListItem> Orders { get; set; } = new List<OrdersListItem>();
    }

    /// <summary>
    /// The wrapper around one entry of the Orders array; the order's data sits under its Order key.
    /// </summary>
    public class OrdersListItem
    {
        public OrderResumo Order { get; set; }
    }

    /// <summary>
    /// Every field, ids and amounts included, stays text, so converting them to numbers falls to
    /// whoever reads the listing.
    /// </summary>
    public class OrderResumo
    {
        public string id { get; set; }
        public string customer_id { get; set; }
        public string date { get; set; }
        public string status { get; set; }
        public string total { get; set; }
        public string interest { get; set; }
    }

    /// <summary>
    /// An order read whole (orders/{id}/complete): customer and addresses, items, payments and the
    /// marketplace it came through.
    /// </summary>
    public class OrderComplete
    {
        public OrderCompleteDados Order { get; set; }
    }

    /// <summary>
    /// The date and the hour come as two separate strings; combining them is left to the code that
    /// reads the order.
    /// </summary>
    public class OrderCompleteDados
    {
        public string id { get; set; }
        public string date { get; set; }
        public string hour { get; set; }
        public string status { get; set; }
        public OrderStatus OrderStatus { get; set; }
        public string partial_total { get; set; }
        public string discount { get; set; }
        public string interest { get; set; }
        public string total { get; set; }
        public string shipment { get; set; }
        public string shipment_value { get; set; }
        public string store_note { get; set; }
        public string customer_note { get; set; }
        public string installment { get; set; }
        public string point_sale { get; set; }
        public string payment_method { get; set; }
        public string payment_method_id { get; set; }
        public string payment_method_rate { get; set; }
        public OrderCoupon coupon { get; set; }
        public OrderCustomer Customer { get; set; }
        /// <summary>
        /// ProductsSold, Payment and MarketplaceOrder are each wrapper lists, so an item's data is
        /// reached one level down, for example ProductsSold[0].ProductsSold.price.
        /// </summary>
        public List<OrderProductsSoldItem> ProductsSold { get; set; } = new List<OrderProductsSoldItem>();
        public List<OrderPaymentItem> Payment { get; set; } = new List<OrderPaymentItem>();
        public List<OrderMarketplaceItem> MarketplaceOrder { get; set; } = new List<OrderMarketplaceItem>();
    }

    public class OrderCoupon
    {
        public string discount { get; set; }
    }

    /// <summary>
    /// Both cpf and cnpj are kept as received, with type alongside them, and this class does not
    /// pick between them.
    /// </summary>
    public class OrderCustomer
    {
        public string name { get; set; }
        public string type { get; set; }
        public string cpf { get; set; }
        public string cnpj { get; set; }
        public string email { get; set; }
        public string birth_date { get; set; }
        public string phone { get; set; }
        public string cellphone { get; set; }
        public string address { get; set; }
        public string number { get; set; }
        public string complement { get; set; }
        public string neighborhood { get; set; }
        public string city { get; set; }
        public string state { get; set; }
        public string zip_code { get; set; }
        public string discount { get; set; }
        /// <summary>
        /// Each address sits one level down, under its CustomerAddress key.
        /// </summary>
        public List<OrderCustomerAddressItem> CustomerAddresses { get; set; } = new List<OrderCustomerAddressItem>();
    }

    public class OrderCustomerAddressItem
    {
        public OrderCustomerAddress CustomerAddress { get; set; }
    }

    public class OrderCustomerAddress
    {
        public string id { get; set; }
        public string type { get; set; }
        public string address { get; set; }
        public string number { get; set; }
        public string complement { get; set; }
        public string neighborhood { get; set; }
        public string city { get; set; }
        public string zip_code { get; set; }
    }

    public class OrderProductsSoldItem
    {
        public OrderProductSold ProductsSold { get; set; }
    }

    public class OrderProductSold
    {
        public string name { get; set; }
        public string product_id { get; set; }
        public string variant_id { get; set; }
        public string quantity { get; set; }
        public string price { get; set; }
    }

    public class OrderPaymentItem
    {
        public OrderPayment Payment { get; set; }
    }

    public class OrderPayment
    {
        public string method { get; set; }
        public string payment_method_id { get; set; }
        public string note { get; set; }
        public string value { get; set; }
        public string date { get; set; }
    }

    public class OrderMarketplaceItem
    {
        /// <summary>
        /// The lowercase o must match the JSON key as written; making it MarketplaceOrder like the
        /// parent list would stop this property from being filled.
        /// </summary>
        public OrderMarketplace Marketplaceorder { get; set; }
    }

    public class OrderMarketplace
    {
        public string marketplace_name { get; set; }
        public string marketplace_document { get; set; }
    }
}
