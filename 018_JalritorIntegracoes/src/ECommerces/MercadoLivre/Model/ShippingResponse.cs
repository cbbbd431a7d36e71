/*
 * Reply shapes for an order's billing info and for its shipment. Billing info holds a document
 * type and number plus typed key-value pairs, and the shipment holds a tracking method, receiver
 * address and the chosen option with its cost.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class OrderBillingInfoResponse
    {
        public BillingInfo billing_info { get; set; }
    }

    internal class BillingInfo
    {
        public BillingInfo()
        {
            // Starts empty, so iterating it needs no null check when the key is absent.
            additional_info = new List<AdditionalInfo>();
        }

        public string doc_type { get; set; }
        public string doc_number { get; set; }
        public List<AdditionalInfo> additional_info { get; set; }
    }

    internal class AdditionalInfo
    {
        public string type { get; set; }
        public string value { get; set; }
    }

    internal class ShippingResponse
    {
        public string tracking_method { get; set; }
        public ReceiverAddress receiver_address { get; set; }
        public ShippingOption shipping_option { get; set; }
    }

    internal class ShippingOption
    {
        public string name { get; set; }
        public decimal cost { get; set; }
    }

    /// <summary>
    /// Neighborhood, State and City each carry only a name.
    /// </summary>
    internal class Neighborhood
    {
        public string name { get; set; }
    }


    internal class State
    {
        public string name { get; set; }
    }

    internal class City
    {
        public string name { get; set; }
    }
}
