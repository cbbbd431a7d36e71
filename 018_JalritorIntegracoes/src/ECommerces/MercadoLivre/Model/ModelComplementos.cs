namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    /// <summary>
    /// Classes of the marketplace's JSON that the other model files name: the paging block of a
    /// search, an ordered item, a sale term of a listing, the receiver address of a shipment and
    /// the payment read from Mercado Pago. Property names mirror the JSON keys.
    /// </summary>
    internal class Paging
    {
        public int total { get; set; }
        public int offset { get; set; }
        public int limit { get; set; }
    }

    public class Item
    {
        public string id { get; set; }
        public string title { get; set; }
        public string variation_id { get; set; }
    }

    public class Sale_Terms
    {
        public string id { get; set; }
        public string name { get; set; }
        public string value_id { get; set; }
        public string value_name { get; set; }
        public Value_Struct value_struct { get; set; }
    }

    internal class ReceiverAddress
    {
        public string receiver_name { get; set; }
        public string street_name { get; set; }
        public string street_number { get; set; }
        public string comment { get; set; }
        public string zip_code { get; set; }
        public Neighborhood neighborhood { get; set; }
        public City city { get; set; }
        public State state { get; set; }
    }

    public class PaymentMethods
    {
        public long id { get; set; }
        public Payer payer { get; set; }
        public Card card { get; set; }
        public Additional_Info additional_info { get; set; }
        public Order order { get; set; }
    }

    public class Payer
    {
        public string first_name { get; set; }
        public string last_name { get; set; }
        public Identification1 identification { get; set; }
    }

    public class Card
    {
        public Cardholder cardholder { get; set; }
    }
}
