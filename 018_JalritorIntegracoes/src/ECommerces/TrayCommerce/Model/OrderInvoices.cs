namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Model.OrderInvoices
{
    /// <summary>
    /// The invoices of an order as /orders/{id}/invoices lists them; the id of the first one is
    /// what the invoice update uses.
    /// </summary>
    internal class Rootobject
    {
        public Orderinvoice[] OrderInvoices { get; set; }
    }

    internal class Orderinvoice
    {
        public OrderInvoiceDados OrderInvoice { get; set; }
    }

    internal class OrderInvoiceDados
    {
        public string id { get; set; }
        public string order_id { get; set; }
        public string number { get; set; }
        public string key { get; set; }
    }
}
