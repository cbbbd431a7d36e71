/*
 * Builds the product list call for XmlSerializer: the root is in urn:Magento and every child type
 * is unqualified. The filters object exists from the start, while its two arrays stay null until
 * set; a null array is not written, so that kind of filter is left out of the call.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// The product list call with its filters: simple ones (field equals value) and complex ones
    /// (field, operator and value).
    /// </summary>
    public class ProductListRequest
    {
        [XmlType(AnonymousType = true, Namespace = "urn:Magento")]
        [XmlRoot(Namespace = "urn:Magento", IsNullable = false)]
        public class catalogProductList
        {
            [XmlElement(Namespace = "")]
            public string sessionId { get; set; }

            [XmlElement(Namespace = "")]
            public catalogProductListFilters filters { get; set; } = new catalogProductListFilters();
        }

        [XmlType(Namespace = "")]
        public class catalogProductListFilters
        {
            /// <summary>
            /// Each entry is written as an item element inside filter.
            /// </summary>
            [XmlArrayItem("item")]
            public catalogProductListFiltersItem[] filter { get; set; }

            /// <summary>
            /// Each complex entry holds the field in key and, in value, the operator as key and the
            /// operand as value; for example key sku with value {key eq, value ABC} selects that
            /// sku.
            /// </summary>
            [XmlArrayItem("item")]
            public catalogProductListFiltersItem1[] complex_filter { get; set; }
        }

        [XmlType(Namespace = "")]
        public class catalogProductListFiltersItem
        {
            public string key { get; set; }
            public string value { get; set; }
        }

        [XmlType(Namespace = "")]
        public class catalogProductListFiltersItem1
        {
            public string key { get; set; }
            public catalogProductListFiltersItemValue value { get; set; }
        }

        [XmlType(Namespace = "")]
        public class catalogProductListFiltersItemValue
        {
            public string key { get; set; }
            public string value { get; set; }
        }
    }
}
