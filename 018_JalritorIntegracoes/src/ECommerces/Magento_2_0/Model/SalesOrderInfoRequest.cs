using System.Xml.Serialization;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Model
{
    /// <summary>
    /// The call that reads one order by its increment id.
    /// </summary>
    public class SalesOrderInfoRequest
    {
        [XmlType(AnonymousType = true, Namespace = "urn:Magento")]
        [XmlRoot(Namespace = "urn:Magento", IsNullable = false)]
        public class salesOrderInfo
        {
            [XmlElement(Namespace = "")]
            public string sessionId { get; set; }

            [XmlElement(Namespace = "")]
            public string orderIncrementId { get; set; }
        }
    }
}
