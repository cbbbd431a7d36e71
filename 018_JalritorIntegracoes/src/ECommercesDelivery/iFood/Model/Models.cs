/*
 * Plain data classes that mirror the JSON bodies of the iFood merchant API, covering merchant
 * status, catalogs, OAuth, orders, polling events and catalog items. The lower-case and upper-case
 * property names are the JSON field names themselves, so renaming a property changes what the
 * serializer reads or writes. Several constructors pre-create child lists or the Price object, so
 * callers can add to them or set price.value without a null check. Other nested objects are left
 * null until something assigns them.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Model
{
    /// <summary>
    /// Status of one merchant as returned by the status endpoint. The iFood class reads only the
    /// first element of the returned list.
    /// </summary>
    internal class MerchantStatus
    {
        public MerchantStatus()
        {
            // Starts as an empty list, so the foreach over validations in ConsultarStatusLoja
            // finds no items instead of null when nothing assigns it.
            validations = new List<StatusValidation>();
        }

        public string state { get; set; }
        /// <summary>
        /// ConsultarStatusLoja maps title to Descricao and subtitle to SubDescricao. When this is
        /// null, the validations are skipped as well.
        /// </summary>
        public StatusMessage message { get; set; }

        public List<StatusValidation> validations { get; set; }
    }

    /// <summary>
    /// Individual check behind a merchant status. Its message title, subtitle and description
    /// become SubDescricao, Razao and Detalhes of a LojaStatusDetalhes entry.
    /// </summary>
    internal class StatusValidation
    {
        public string state { get; set; }
        /// <summary>
        /// ConsultarStatusLoja dereferences this without a null check for each validation.
        /// </summary>
        public StatusMessage message { get; set; }
    }

    internal class StatusMessage
    {
        public string title { get; set; }
        public string subtitle { get; set; }
        public string description { get; set; }
    }

    /// <summary>
    /// Request body for changing an item. The constructor creates Price, so the body serializes
    /// price as a nested object with a value field.
    /// </summary>
    internal class ItemRequest
    {
        public ItemRequest()
        {
            price = new Price();
        }

        public string status { get; set; }
        public Price price { get; set; }
        public int index { get; set; }
    }

    /// <summary>
    /// Catalog option. The pre-built Price lets callers assign price.value directly.
    /// </summary>
    internal class Option
    {
        public Option()
        {
            price = new Price();
        }

        public string name { get; set; }
        public string description { get; set; }
        public string status { get; set; }
        
        public Price price { get; set; }
        public string externalCode { get; set; }
        public string productId { get; set; }
        public int index { get; set; }
    }

    /// <summary>
    /// Body for cancelling an order, made of a code and a free-text reason.
    /// </summary>
    internal class OrderCancellationRequest
    {
        public string cancellationCode { get; set; }
        public string reason { get; set; }
    }

    /// <summary>
    /// Catalog entry. RetornaCatagolos keeps only entries whose status equals "AVAILABLE", ignoring
    /// case, and turns each one into a Catalogo.
    /// </summary>
    internal class CatalogResponse
    {
        public CatalogResponse()
        {
            context = new List<string>();
        }

        public string catalogId { get; set; }
        public string status { get; set; }
        /// <summary>
        /// Joined with ", " to form the Catalogo description. For example, a context of "A" and "B"
        /// becomes "A, B". An empty list yields an empty string.
        /// </summary>
        public List<string> context { get; set; }
    }

    /// <summary>
    /// Token endpoint reply. When error is non-null, its message is raised as a business-rule
    /// exception. Otherwise accessToken is stored as the configuration's iFood token.
    /// </summary>
    internal class OAuthResponse
    {
        public string accessToken { get; set; }
        public Error error { get; set; }
    }

    /// <summary>
    /// Unlike the other classes, this one uses PascalCase names.
    /// </summary>
    internal class OrderStatus
    {
        public int Status { get; set; }
        public string StatusDescription { get; set; }
    }

    /// <summary>
    /// One event from the polling endpoint. createdAt stays a string and is not parsed as a date.
    /// </summary>
    internal class EventsPolling
    {
        public string fullcode { get; set; }
        public string orderId { get; set; }
        public string createdAt { get; set; }
        public string id { get; set; }
        public MetaData metaData { get; set; }
    }

    /// <summary>
    /// The upper-case, underscore names match the event metadata keys for cancellation origin and
    /// reason.
    /// </summary>
    internal class MetaData
    {
        public string CANCEL_ORIGIN { get; set; }
        public string CANCEL_REASON { get; set; }
    }

    /// <summary>
    /// Full order detail. payments, items and benefits are created up front. customer, total,
    /// delivery, schedule and indoor stay null unless they are assigned, so readers must check
    /// them.
    /// </summary>
    internal class OrdersResponse
    {
        public OrdersResponse()
        {
            payments = new Payments();
            items = new List<Item>();
            benefits = new List<Benefit>();
        }
        public string id { get; set; }
        public string displayId { get; set; }
        public string createdAt { get; set; }
        public string orderType { get; set; }
        public string orderTiming { get; set; }
        public Payments payments { get; set; }
        public Customer customer { get; set; }
        public Total total { get; set; }
        public DeliveryInformation delivery { get; set; }
        public ScheduleInformation schedule { get; set; }
        public IndoorInformation indoor { get; set; }
        public List<Item> items { get; set; }
        public List<Benefit> benefits { get; set; }

    }

    internal class ScheduleInformation
    {
        public string deliveryDateTimeStart { get; set; }
        public string deliveryDateTimeEnd { get; set; }
    }

    internal class DeliveryInformation
    {
        public DeliveryAddress deliveryAddress { get; set; }
    }

    internal class IndoorInformation
    {
        public string table { get; set; }
    }

    internal class Total
    {
        public decimal deliveryFee { get; set; }

        public decimal orderAmount { get; set; }

        public decimal subTotal { get; set; }
    }

    /// <summary>
    /// Discount on an order. targetId starts as an empty string rather than null.
    /// </summary>
    internal class Benefit
    {
        public Benefit()
        {
            sponsorshipValues = new List<SponsorshipValues>();
            targetId = String.Empty;
        }

        public string targetId { get; set; }
        public decimal value { get; set; }
        /// <summary>
        /// Breakdown of how much of value each named sponsor covers.
        /// </summary>
        public List<SponsorshipValues> sponsorshipValues { get; set; }

    }

    internal class SponsorshipValues
    {
        public string name { get; set; }
        public decimal value { get; set; }

    }

    /// <summary>
    /// Payment summary for an order, holding the pending amount and the list of methods used.
    /// </summary>
    internal class Payments
    {
        public Payments()
        {
            methods = new List<PaymentMethods>();
        }

        public decimal pending { get; set; }
        public List<PaymentMethods> methods { get; set; }
    }

    /// <summary>
    /// A single payment. The wallet, cash and card sub-objects are separate nullable properties.
    /// </summary>
    internal class PaymentMethods
    {
        public string method { get; set; }
        public bool prepaid { get; set; }
        public string type { get; set; }
        public decimal value { get; set; }
        public DigitalWalletInformation wallet { get; set; }
        public CashInformation cash { get; set; }
        public CreditCardInformation card { get; set; }
    }

    internal class DigitalWalletInformation
    {
        public string name { get; set; }
    }

    internal class CashInformation
    {
        /// <summary>
        /// The amount the customer will hand over in cash.
        /// </summary>
        public decimal changeFor { get; set; }
    }

    internal class CreditCardInformation
    {
        public string brand { get; set; }
    }

    internal class Customer
    {
        public string id { get; set; }
        public string name { get; set; }
        public string documentNumber { get; set; }
        public Phone phone { get; set; }
    }

    internal class Phone
    {
        public string number { get; set; }
        public string localizer { get; set; }
    }

    /// <summary>
    /// An order line. options is pre-created, so it can be iterated or appended without a null
    /// check.
    /// </summary>
    internal class Item
    {
        public Item()
        {
            options = new List<ItemOption>();
        }

        public decimal unitPrice { get; set; }
        public int quantity { get; set; }
        public string externalCode { get; set; }
        public decimal totalPrice { get; set; }
        public int index { get; set; }
        public string observations { get; set; }
        public string name { get; set; }
        public string id { get; set; }
        public decimal optionsPrice { get; set; }
        public List<ItemOption> options { get; set; }
    }

    internal class ItemOption
    {
        public decimal unitPrice { get; set; }
        public int quantity { get; set; }
        public string externalCode { get; set; }
        public string name { get; set; }
        public string id { get; set; }
    }

    internal class DeliveryAddress
    {
        public string neighborhood { get; set; }
        public string streetName { get; set; }
        public string streetNumber { get; set; }
        public string postalCode { get; set; }
        public string complement { get; set; }
        public string reference { get; set; }
    }

    /// <summary>
    /// Error payload. error and error_description follow the snake_case form, and message is the
    /// only field read by the iFood class.
    /// </summary>
    internal class Error
    {
        public string error { get; set; }
        public string error_description { get; set; }
        public string message { get; set; }
    }

    /// <summary>
    /// Catalog category. index and template are sent as-is.
    /// </summary>
    internal class Category
    {
        public string id { get; set; }
        public string name { get; set; }
        public string externalCode { get; set; }
        public string status { get; set; }
        public int index { get; set; }
        public string template { get; set; }
    }

    /// <summary>
    /// Option group holding its options. The list is pre-created for appending.
    /// </summary>
    internal class OptionGroup
    {
        public OptionGroup()
        {
            options = new List<Option>();
        }

        public string id { get; set; }
        public string name { get; set; }

        public List<Option> options { get; set; }
    }

    /// <summary>
    /// Wraps the amount, so every price serializes as an object with a value field rather than as a
    /// bare number.
    /// </summary>
    internal class Price
    {
        public decimal value { get; set; }
    }

    /// <summary>
    /// Bounds and position used when attaching an option group to a product.
    /// </summary>
    internal class AssociateOptionGroupProduct
    {
        public int min { get; set; }
        public int max { get; set; }
        public int index { get; set; }
    }

    /// <summary>
    /// Catalog product. image is held as a plain string, and Price is pre-created.
    /// </summary>
    internal class Product
    {
        public Product()
        {
            price = new Price();
        }

        public string id { get; set; }
        public string name { get; set; }
        public string description { get; set; }
        public string externalCode { get; set; }
        public string image { get; set; }
        public string serving { get; set; }

        public Price price { get; set; }
    }


}
