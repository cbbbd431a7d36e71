/*
 * Builds the order list call for XmlSerializer, like ProductListRequest but with lists instead of
 * arrays. The filters object is created with the call; a list left null is not written, so only
 * the kinds of filter that were filled reach the store.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// The order list call with its filters: simple ones (field equals value) and complex ones
    /// (field, operator and value, such as created_at from/to).
    /// </summary>
    public class SalesOrderListRequest
    {
        [XmlType(AnonymousType = true, Namespace = "urn:Magento")]
        [XmlRoot(Namespace = "urn:Magento", IsNullable = false)]
        public class salesOrderList
        {
            [XmlElement(Namespace = "")]
            public string sessionId { get; set; }

            [XmlElement(Namespace = "")]
            public salesOrderListFilters filters { get; set; } = new salesOrderListFilters();
        }

        [XmlType(Namespace = "")]
        public class salesOrderListFilters
        {
            [XmlArrayItem("item")]
            public List<salesOrderListFiltersItem> filter { get; set; }

            /// <summary>
            /// A date range takes two entries with key created_at: one whose value has key from and
            /// one whose value has key to, each with its bound as text.
            /// </summary>
            [XmlArrayItem("item")]
            public List<salesOrderListFiltersItem1> complex_filter { get; set; }
        }

        [XmlType(Namespace = "")]
        public class salesOrderListFiltersItem
        {
            public string key { get; set; }
            public string value { get; set; }
        }

        [XmlType(Namespace = "")]
        public class salesOrderListFiltersItem1
        {
            public string key { get; set; }
            /// <summary>
            /// Nests the operator as key and the operand as value, under the field named by the
            /// outer key.
            /// </summary>
            public salesOrderListFiltersItemValue value { get; set; }
        }

        [XmlType(Namespace = "")]
        public class salesOrderListFiltersItemValue
        {
            public string key { get; set; }
            public string value { get; set; }
        }
    }
}
