namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Model
{
    /// <summary>
    /// Classes of the platform's JSON that the other model files name: the paging block of a
    /// list (meta.total counts all pages), one attribute of the attribute list, and the customer
    /// and delivery address of an order. Property names mirror the JSON keys.
    /// </summary>
    class Meta
    {
        public int total { get; set; }
    }

    class Datum
    {
        public int id { get; set; }
        public string name { get; set; }
    }

    class Customer
    {
        public string name { get; set; }
        /// <summary>"individual" or "company".</summary>
        public string entity { get; set; }
        public string cgc { get; set; }
        public string email { get; set; }
        public string phone { get; set; }
        public string birthday { get; set; }
    }

    class Address
    {
        public int id { get; set; }
        public string receiver { get; set; }
        public string street { get; set; }
        public string number { get; set; }
        public object detail { get; set; }
        public string district { get; set; }
        public string city { get; set; }
        public string state { get; set; }
        public string zipcode { get; set; }
    }
}
