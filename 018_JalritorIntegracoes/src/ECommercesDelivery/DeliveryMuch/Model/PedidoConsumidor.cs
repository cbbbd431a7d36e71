namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model
{
    /// <summary>
    /// Parts of the order JSON that Doc names and the order import reads: the buyer, the delivery
    /// address, the size chosen for a product and the items of an option subgroup. Property names
    /// mirror the JSON keys.
    /// </summary>
    internal class Consumer
    {
        public string name { get; set; }
        public string phone { get; set; }
        public string email { get; set; }
    }

    internal class Address
    {
        public string street { get; set; }
        public string number { get; set; }
        public string complement { get; set; }
        public string district { get; set; }
        public string city { get; set; }
        public string state_acronym { get; set; }
        public string postal_code { get; set; }
        public string reference { get; set; }
    }

    internal class Size
    {
        public decimal price { get; set; }
    }

    internal class Item
    {
        public int id { get; set; }
        public string id_erp { get; set; }
        public string name { get; set; }
        public decimal price { get; set; }
        public int quantity { get; set; }
    }
}
