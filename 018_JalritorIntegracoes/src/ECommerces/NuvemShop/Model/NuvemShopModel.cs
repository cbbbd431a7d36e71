using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.NuvemShop.Model
{
    /// <summary>
    /// A text the store keeps per language; the integration writes and reads Portuguese.
    /// </summary>
    public class Language
    {
        public string pt { get; set; }
    }

    /// <summary>
    /// Body of a product created or updated; variants go only with a new product.
    /// </summary>
    public class ProductNew
    {
        public Language name { get; set; }
        public Language description { get; set; }
        public Language handle { get; set; }
        public bool published { get; set; }
        public string brand { get; set; }
        public List<Language> attributes { get; set; }
        public List<Variant> variants { get; set; }
    }

    /// <summary>
    /// Body of a variant; amounts and sizes as text with a dot, values one per attribute.
    /// </summary>
    public class Variant
    {
        public string price { get; set; }
        public string promotional_price { get; set; }
        public string barcode { get; set; }
        public bool stock_management { get; set; }
        public int? stock { get; set; }
        public string weight { get; set; }
        public string width { get; set; }
        public string height { get; set; }
        public string depth { get; set; }
        public string sku { get; set; }
        public List<Language> values { get; set; } = new List<Language>();
    }

    /// <summary>
    /// The store's answer to a product sent: its id and the ids it gave the variants.
    /// </summary>
    public class ProductResponse
    {
        public long id { get; set; }
        public List<VariantResponse> variants { get; set; } = new List<VariantResponse>();
    }

    public class VariantResponse
    {
        public long id { get; set; }
        public string sku { get; set; }
    }

    /// <summary>
    /// A variant read back, with the values it holds.
    /// </summary>
    public class VariantProduct
    {
        public long id { get; set; }
        public string sku { get; set; }
        public List<Language> values { get; set; } = new List<Language>();
    }

    /// <summary>
    /// A product of the listing, with its variants.
    /// </summary>
    public class ProductList
    {
        public long id { get; set; }
        public Language name { get; set; }
        public List<VariantProduct> variants { get; set; } = new List<VariantProduct>();
    }

    /// <summary>
    /// Body of an image sent as base64.
    /// </summary>
    public class ImageUpload
    {
        public string filename { get; set; }
        public string attachment { get; set; }
        public int position { get; set; }
    }

    /// <summary>
    /// Body of an image moved to another position.
    /// </summary>
    public class ImageUpdate
    {
        public int id { get; set; }
        public int product_id { get; set; }
        public string src { get; set; }
        public int position { get; set; }
    }

    public class ImageResponse
    {
        public int id { get; set; }
        public string src { get; set; }
    }

    /// <summary>
    /// The store's error answer (code, message, description).
    /// </summary>
    public class Error
    {
        public int code { get; set; }
        public string message { get; set; }
        public string description { get; set; }
    }

    /// <summary>
    /// The authorisation server's refusal of a token request.
    /// </summary>
    public class ErroGetToken
    {
        public string error { get; set; }
        public string error_description { get; set; }
    }

    /// <summary>
    /// An order of the listing: only what the list shows.
    /// </summary>
    public class OrderDinamica
    {
        public long id { get; set; }
        public long number { get; set; }
        public string billing_name { get; set; }
        public string billing_phone { get; set; }
        public DateTime created_at { get; set; }
        public string status { get; set; }
        public string total { get; set; }
    }

    /// <summary>
    /// An order read whole: billing data, customer and addresses, items, shipping and payment.
    /// </summary>
    public class Order
    {
        public long id { get; set; }
        public long number { get; set; }
        public DateTime created_at { get; set; }
        public string status { get; set; }
        public string total { get; set; }
        public string discount { get; set; }
        public string shipping_cost_owner { get; set; }
        public string shipping { get; set; }
        public string shipping_option { get; set; }
        public string gateway { get; set; }
        public object owner_note { get; set; }
        public string billing_address { get; set; }
        public string billing_number { get; set; }
        public string billing_floor { get; set; }
        public string billing_locality { get; set; }
        public string billing_city { get; set; }
        public string billing_province { get; set; }
        public string billing_zipcode { get; set; }
        public string billing_phone { get; set; }
        public OrderCustomer customer { get; set; }
        public OrderAddress shipping_address { get; set; }
        public OrderPaymentDetails payment_details { get; set; }
        public List<OrderProduct> products { get; set; } = new List<OrderProduct>();
    }

    public class OrderCustomer
    {
        public string name { get; set; }
        public string email { get; set; }
        public string identification { get; set; }
        public OrderAddress default_address { get; set; }
    }

    public class OrderAddress
    {
        public int id { get; set; }
        public string name { get; set; }
        public string address { get; set; }
        public string number { get; set; }
        public string floor { get; set; }
        public string locality { get; set; }
        public string city { get; set; }
        public string province { get; set; }
        public string zipcode { get; set; }
        public string phone { get; set; }
    }

    public class OrderPaymentDetails
    {
        public string method { get; set; }
        public string credit_card_company { get; set; }
    }

    public class OrderProduct
    {
        public string name { get; set; }
        public long product_id { get; set; }
        public string variant_id { get; set; }
        public string sku { get; set; }
        public string quantity { get; set; }
        public string price { get; set; }
    }
}
