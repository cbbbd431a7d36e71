/*
 * Reads one order's reply into plain classes: Envelope.Body.salesOrderInfoResponse.result is the
 * order, with both addresses sharing one type and the items in a list. Element names are matched
 * without namespaces, so only XML already stripped of them fits. Text fields stay null when their
 * element is absent; the decimal fields stay 0.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// One order's reply once RemoveTagsPedido has taken its namespaces and types out: the order,
    /// its billing and shipping addresses, payment and items.
    /// </summary>
    public class SalesOrderInfoResponse
    {
        [XmlRoot(ElementName = "Envelope")]
        public class Envelope
        {
            [XmlElement(ElementName = "Body")]
            public Body Body { get; set; }
        }

        public class Body
        {
            [XmlElement(ElementName = "salesOrderInfoResponse")]
            public salesOrderInfoResponse salesOrderInfoResponse { get; set; }
        }

        public class salesOrderInfoResponse
        {
            public salesOrderEntity result { get; set; }
        }

        public class salesOrderEntity
        {
            public string increment_id { get; set; }
            public string order_id { get; set; }
            /// <summary>
            /// Kept as text, so no date format is assumed while reading; converting it is left to
            /// whoever uses the order.
            /// </summary>
            public string created_at { get; set; }
            public string status { get; set; }
            public string customer_firstname { get; set; }
            public string customer_lastname { get; set; }
            public string customer_email { get; set; }
            public string customer_taxvat { get; set; }
            /// <summary>
            /// Amounts are parsed by XmlSerializer in invariant form with a dot, so 12.50 reads as
            /// 12.5; an element that is present but not numeric makes Deserialize throw.
            /// </summary>
            public decimal shipping_amount { get; set; }
            public decimal discount_amount { get; set; }
            public decimal grand_total { get; set; }
            public string shipping_description { get; set; }
            public string shipping_method { get; set; }
            public salesOrderAddressEntity billing_address { get; set; }
            public salesOrderAddressEntity shipping_address { get; set; }
            public salesOrderPaymentEntity payment { get; set; }
            /// <summary>
            /// Each item element becomes one entry; with no items element the list stays empty, not
            /// null.
            /// </summary>
            [XmlArrayItem("item")]
            public List<salesOrderItemEntity> items { get; set; } = new List<salesOrderItemEntity>();
        }

        public class salesOrderAddressEntity
        {
            public string address_id { get; set; }
            public string firstname { get; set; }
            public string lastname { get; set; }
            public string street { get; set; }
            public string city { get; set; }
            public string region { get; set; }
            public string postcode { get; set; }
            public string telephone { get; set; }
        }

        public class salesOrderPaymentEntity
        {
            public string method { get; set; }
            public string cc_type { get; set; }
            /// <summary>
            /// Held as one string, with no parsing into parts.
            /// </summary>
            public string additional_information { get; set; }
        }

        public class salesOrderItemEntity
        {
            public string product_id { get; set; }
            public string product_type { get; set; }
            public string sku { get; set; }
            public string name { get; set; }
            /// <summary>
            /// Decimal, so a fractional quantity such as 1.5 is read as it is.
            /// </summary>
            public decimal qty_ordered { get; set; }
            public decimal price { get; set; }
        }
    }
}
