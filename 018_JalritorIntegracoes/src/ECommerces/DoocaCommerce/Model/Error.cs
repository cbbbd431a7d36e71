/*
 * Holds the error text field of a Dooca Commerce error reply.
 */
namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Model
{
    class Error
    {
        public string error { get; set; }
    }
}
