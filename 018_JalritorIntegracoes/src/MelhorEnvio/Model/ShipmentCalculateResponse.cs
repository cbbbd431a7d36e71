/*
 * Shape of each quote option the shipping API returns, with nested delivery ranges, packages,
 * additional services and company. Prices, discounts, weights and insurance values are strings.
 * The constructors create every nested object and list, so these are non-null on a fresh instance.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.MelhorEnvio.Model
{
    public class ShipmentCalculateResponse
    {
        public ShipmentCalculateResponse()
        {
            this.delivery_range = new ResponseDeliveryRange();
            this.custom_delivery_range = new ResponseCustomDeliveryRange();
            this.packages = new List<ResponsePackage>();
            this.additional_services = new ResponseAdditionalServices();
            this.company = new ResponseCompany();
        }

        public int id { get; set; }

        public string name { get; set; }

        /// <summary>
        /// CalcularFrete keeps only entries where this is null or empty.
        /// </summary>
        public string error { get; set; }

        public string price { get; set; }

        /// <summary>
        /// Must be non-empty for the entry to be kept, and CalcularFrete replaces its dots with
        /// commas before returning.
        /// </summary>
        public string custom_price { get; set; }

        public string discount { get; set; }

        public string currency { get; set; }

        public int delivery_time { get; set; }

        public ResponseDeliveryRange delivery_range { get; set; }

        public int custom_delivery_time { get; set; }

        public ResponseCustomDeliveryRange custom_delivery_range { get; set; }

        public List<ResponsePackage> packages { get; set; }

        public ResponseAdditionalServices additional_services { get; set; }

        public ResponseCompany company { get; set; }
    }

    /// <summary>
    /// Two separate range types with the same min and max fields, one for delivery_range and one
    /// for custom_delivery_range.
    /// </summary>
    public class ResponseDeliveryRange
    {
        public int min { get; set; }

        public int max { get; set; }
    }

    public class ResponseCustomDeliveryRange
    {
        public int min { get; set; }

        public int max { get; set; }
    }

    public class ResponseDimensions
    {
        public decimal height { get; set; }

        public decimal width { get; set; }

        public decimal length { get; set; }
    }

    public class ResponseProduct
    {
        public string id { get; set; }

        public decimal quantity { get; set; }
    }

    /// <summary>
    /// One package within a quoted option, with its dimensions and the products placed in it, by id
    /// and quantity.
    /// </summary>
    public class ResponsePackage
    {
        public ResponsePackage()
        {
            this.dimensions = new ResponseDimensions();
            this.products = new List<ResponseProduct>();
        }

        public string price { get; set; }

        public string discount { get; set; }

        public string format { get; set; }

        public ResponseDimensions dimensions { get; set; }

        public string weight { get; set; }

        public string insurance_value { get; set; }

        public List<ResponseProduct> products { get; set; }
    }

    /// <summary>
    /// Service flags for this option; receipt and own_hand mirror the flags sent in Options.
    /// </summary>
    public class ResponseAdditionalServices
    {
        public bool receipt { get; set; }

        public bool own_hand { get; set; }

        public bool collect { get; set; }
    }

    public class ResponseCompany
    {
        public int id { get; set; }

        public string name { get; set; }

        public string picture { get; set; }
    }
}
