/*
 * Carries the utm value, the user agent and the customer IP from a reply.
 */
namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Model
{
    class Extra
    {
        public object utm { get; set; }
        public string user_agent { get; set; }
        public string customer_ip { get; set; }
    }
}
