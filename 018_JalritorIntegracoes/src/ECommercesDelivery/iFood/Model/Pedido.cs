/*
 * Classes whose property names follow lowercase or underscore-uppercase forms rather than C#
 * casing. If the serializer maps by name, renaming a property changes the JSON key it matches.
 * They cover polling events, a cancellation occurrence split into three groups, a merchant, a
 * payment and coordinates. PedidoStatus pairs a numeric status with its description.
 */
using System.Collections.Generic;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Model
{
    class PedidoStatus
    {
        public int Status { get; set; }
        public string StatusDescricao { get; set; }
    }

    class EventosPolling
    {
        public string code { get; set; }
        public string correlationId { get; set; }
        public string createdAt { get; set; }
        public string id { get; set; }
        public MetaData metaData { get; set; }
    }

    class RESTAURANT
    {
        public string FINANCIAL_OCCURRENCE { get; set; }
        public string PAYMENT_TYPE { get; set; }
    }

    class CONSUMER
    {
        public string FINANCIAL_OCCURRENCE { get; set; }
        public string PAYMENT_TYPE { get; set; }
    }

    class LOGISTIC
    {
        public string FINANCIAL_OCCURRENCE { get; set; }
        public string PAYMENT_TYPE { get; set; }
    }


    class CANCELLATIONOCCURRENCE
    {
        /// <summary>
        /// The three groups share the same two string fields.
        /// </summary>
        public RESTAURANT RESTAURANT { get; set; }
        public CONSUMER CONSUMER { get; set; }
        public LOGISTIC LOGISTIC { get;set; }
    }

    class Merchant
    {
        public Merchant()
        {
            // phones starts empty, so a merchant without phones is not null.
            phones = new List<string>();
        }

        public string id { get; set; }
        public string name { get; set; }
        public List<string> phones { get; set; }
        public Address address { get; set; }
    }

    class Payment
    {
        public string name { get; set; }
        public string code { get; set; }
        public decimal value { get; set; }
        /// <summary>
        /// prepaid is a string, not a bool, so callers compare its text.
        /// </summary>
        public string prepaid { get; set; }
        public string issuer { get; set; }
        public string collector { get; set; }
        /// <summary>
        /// changeFor is a decimal amount, alongside value.
        /// </summary>
        public decimal changeFor { get; set; }
        public string transaction { get; set; }
        public string authorizationCode { get; set; }
    }

    class Coordinates
    {
        /// <summary>
        /// Latitude and longitude are kept as strings, not numbers.
        /// </summary>
        public string latitude { get; set; }
        public string longitude { get; set; }
    }

    /// <summary>
    /// The merchant's address as the order JSON gives it; the import reads none of its fields.
    /// </summary>
    class Address
    {
    }
}
