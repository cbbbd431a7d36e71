/*
 * Data classes mapped to and from the Dooca REST API's JSON: order parts (payments, items,
 * fulfillments, history, shipping), products and their variations, categories and colors. Property
 * names are spelled like the snake_case JSON keys and carry no renaming attributes, so renaming a
 * property changes which key it binds to. Fields with loose JSON types are typed object. Money
 * values and timestamps are kept as strings, so whoever reads them must do the parsing.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Model
{
    /// <summary>
    /// A payment of an order as the API returns it. Amounts such as parcel_price, interest and
    /// discount are strings and must be parsed before any arithmetic.
    /// </summary>
    class Payment
    {
        public int id { get; set; }
        public int order_id { get; set; }
        /// <summary>
        /// payment_id, gateway_id and the card_* fields are object, so each holds whatever value
        /// the deserializer produces for that key, including null.
        /// </summary>
        public object payment_id { get; set; }
        public object gateway_id { get; set; }
        public string name { get; set; }
        public string method { get; set; }
        public object description { get; set; }
        public object external { get; set; }
        public string status { get; set; }
        public int parcels { get; set; }
        public string parcel_price { get; set; }
        public string interest { get; set; }
        public string discount { get; set; }
        public object token { get; set; }
        public object card_brand { get; set; }
        public object card_bin { get; set; }
        public object card_end { get; set; }
        public object card_cgc { get; set; }
        public object card_owner { get; set; }
        public object card_expiry_date { get; set; }
        public object url { get; set; }
        public object nsu { get; set; }
        public object digitable_line { get; set; }
        public object processed_by { get; set; }
        /// <summary>
        /// Timestamps stay as strings in the format the API sends, so convert them explicitly
        /// before comparing dates.
        /// </summary>
        public string processed_at { get; set; }
        public object expires_at { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
    }
    /// <summary>
    /// One ordered line. price, total, discount and weight arrive as strings, while quantity is an
    /// int.
    /// </summary>
    class Item
    {
        public int id { get; set; }
        public int order_id { get; set; }
        /// <summary>
        /// object accepts any JSON value here, and its runtime type depends on the JSON library, so
        /// convert rather than cast when an id is needed.
        /// </summary>
        public object variation_id { get; set; }
        public object external_id { get; set; }
        public object product_id { get; set; }
        public object parent_id { get; set; }
        public string name { get; set; }
        public object reference { get; set; }
        public object variation { get; set; }
        public object options { get; set; }
        public object image { get; set; }
        public string price { get; set; }
        public object gtin { get; set; }
        public object sku { get; set; }
        public object mpn { get; set; }
        public object ncm { get; set; }
        public string price_compare { get; set; }
        public int quantity { get; set; }
        public string total { get; set; }
        public object note { get; set; }
        public object checker { get; set; }
        public string weight { get; set; }
        public object width { get; set; }
        public object height { get; set; }
        public object depth { get; set; }
        /// <summary>
        /// kit and selling_out_of_stock are int flags here, unlike the bool kit in ProductResponse,
        /// so test them against 0.
        /// </summary>
        public int kit { get; set; }
        public object grid { get; set; }
        public int selling_out_of_stock { get; set; }
        public object billet_discount { get; set; }
        public string discount { get; set; }
        public string additional_price { get; set; }
        public object customize { get; set; }
        public object gift_wrapping { get; set; }
        /// <summary>
        /// is_virtual and is_gift are real bools, unlike the int flags just above.
        /// </summary>
        public bool is_virtual { get; set; }
        public bool is_gift { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
        public object url { get; set; }
        /// <summary>
        /// components is an untyped list, and its entries are left as the deserializer produces
        /// them.
        /// </summary>
        public List<object> components { get; set; }

    }
    /// <summary>
    /// Invoice and shipping data of an order. nfe_number and nfe_series are strings, so leading
    /// zeros in the JSON text are kept.
    /// </summary>
    class Fulfillment
    {
        public int id { get; set; }
        public int order_id { get; set; }
        public string status { get; set; }
        public string nfe_number { get; set; }
        public object nfe_token { get; set; }
        public string nfe_series { get; set; }
        public object shipping_code { get; set; }
        public object shipping_track_url { get; set; }
        public object shipping_track_description { get; set; }
        public object shipping_carrier_id { get; set; }
        public object shipping_carrier { get; set; }
        public object shipping_carrier_api { get; set; }
        public string nfe_created_at { get; set; }
        public object shipping_created_at { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
    }
    /// <summary>
    /// One status change in an order's history, with a user_id and a string timestamp.
    /// </summary>
    class History
    {
        public int id { get; set; }
        public int order_id { get; set; }
        public int user_id { get; set; }
        public string status { get; set; }
        public object note { get; set; }
        public string created_at { get; set; }
    }
    /// <summary>
    /// A shipping choice of an order. price and price_cost are strings, while shipment_time and
    /// delivery_time are ints.
    /// </summary>
    class Shipping
    {
        public int id { get; set; }
        public int order_id { get; set; }
        public object carrier_id { get; set; }
        public string name { get; set; }
        public object alias { get; set; }
        public object api { get; set; }
        public string price { get; set; }
        public string price_cost { get; set; }
        /// <summary>
        /// has_lower_price is an int flag, not a bool.
        /// </summary>
        public int has_lower_price { get; set; }
        public object additional_message { get; set; }
        public int shipment_time { get; set; }
        public int delivery_time { get; set; }
        public string estimated_shipment_at { get; set; }
        public string estimated_delivery_at { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
    }
    /// <summary>
    /// A page of products: data holds the entries and meta deserializes into Meta.
    /// </summary>
    class ProductList
    {
        public List<ProductRegister> data { get; set; }
        public Meta meta { get; set; }
    }

    /// <summary>
    /// A reduced product entry: only id, name and variations are read from each listed product, and
    /// any other keys in the JSON are not mapped.
    /// </summary>
    class ProductRegister
    {
        public int id { get; set; }
        public string name { get; set; }
        public List<VariationProductList> variations { get; set; }
    }
    /// <summary>
    /// CategoryDefault and Category hold the same keys. They differ only in that Category types
    /// parent_id and google_taxonomy_id as int?, while here both are object.
    /// </summary>
    class CategoryDefault
    {
        public int id { get; set; }
        public object parent_id { get; set; }
        public object hotsite_id { get; set; }
        public object external_id { get; set; }
        public string name { get; set; }
        public string slug { get; set; }
        public object description { get; set; }
        public object image { get; set; }
        public object banner { get; set; }
        public object banner_link { get; set; }
        public object position { get; set; }
        /// <summary>
        /// depth is an int here, and breadcrumb is a single string, not a list.
        /// </summary>
        public int depth { get; set; }
        public string breadcrumb { get; set; }
        public object google_taxonomy_id { get; set; }
        public object meta_title { get; set; }
        public object meta_keywords { get; set; }
        public object meta_description { get; set; }
        public string url { get; set; }
        public bool active { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
    }

    class Category
    {
        public int id { get; set; }
        /// <summary>
        /// Nullable, so a JSON null parent maps to null.
        /// </summary>
        public int? parent_id { get; set; }
        public object hotsite_id { get; set; }
        public object external_id { get; set; }
        public string name { get; set; }
        public string slug { get; set; }
        public object description { get; set; }
        public object image { get; set; }
        public object banner { get; set; }
        public object banner_link { get; set; }
        public object position { get; set; }
        public int depth { get; set; }
        public string breadcrumb { get; set; }
        public int? google_taxonomy_id { get; set; }
        public object meta_title { get; set; }
        public object meta_keywords { get; set; }
        public object meta_description { get; set; }
        public string url { get; set; }
        public bool active { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
    }
    /// <summary>
    /// A color as returned by the API, with hexadecimal kept as the raw string.
    /// </summary>
    class Color
    {
        public int id { get; set; }
        public object external_id { get; set; }
        public string name { get; set; }
        public string slug { get; set; }
        public string hexadecimal { get; set; }
        public object image { get; set; }
        public object position { get; set; }
        public bool active { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
    }

    /// <summary>
    /// A variation entry inside ProductList. attribute reuses the Attribute model that Grade sends,
    /// while sku stays object.
    /// </summary>
    class VariationProductList
    {
        public int id { get; set; }
        public Attribute attribute { get; set; }
        public object sku { get; set; }
    }
    /// <summary>
    /// A full product as the API returns it, including images and variations. Most optional fields
    /// are object, and kit is a bool here.
    /// </summary>
    class ProductResponse
    {
        public int id { get; set; }
        public object external_id { get; set; }
        public object category_default_id { get; set; }
        public object brand_id { get; set; }
        public object hotsite_id { get; set; }
        public string name { get; set; }
        public string slug { get; set; }
        public string url { get; set; }
        public object description { get; set; }
        public object short_description { get; set; }
        /// <summary>
        /// relevance, min_quantity and kit_markup are ints, while max_quantity is object.
        /// </summary>
        public int relevance { get; set; }
        public object tags { get; set; }
        public int min_quantity { get; set; }
        public object max_quantity { get; set; }
        public bool sell_in_kit_only { get; set; }
        public object meta_title { get; set; }
        public object meta_description { get; set; }
        public object meta_keywords { get; set; }
        public bool kit { get; set; }
        public int kit_markup { get; set; }
        public bool is_virtual { get; set; }
        public bool is_pre_sale { get; set; }
        /// <summary>
        /// images is a typed list of Image, unlike attachments, which stays List&lt;object&gt;.
        /// </summary>
        public List<Image> images { get; set; }
        public List<object> attachments { get; set; }
        public object video { get; set; }
        public object weight { get; set; }
        public object depth { get; set; }
        public object width { get; set; }
        public object height { get; set; }
        
        /// <summary>
        /// sell_out_of_stock is a bool here, while Item uses the int flag selling_out_of_stock.
        /// </summary>
        public bool sell_out_of_stock { get; set; }
        public object price_out_of_stock { get; set; }
        public object additional_time_out_of_stock { get; set; }
        public object price { get; set; }
        public object price_compare { get; set; }
        public object cost { get; set; }
        public object billet_discount { get; set; }
        public object warranty { get; set; }
        public object model { get; set; }
        public object gender { get; set; }
        public object age_group { get; set; }
        public object stock_location { get; set; }
        public bool st { get; set; }
        public object ncm { get; set; }
        public object ipi { get; set; }
        public bool active { get; set; }
        public bool has_gift_wrapping { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
        public object brand { get; set; }
        /// <summary>
        /// brand, category_default and the lists below them are untyped, so reading them means
        /// navigating whatever objects the deserializer builds.
        /// </summary>
        public object category_default { get; set; }
        public List<object> categories { get; set; }
        public List<object> features { get; set; }
        public List<object> exclude_carriers { get; set; }
        public List<object> components { get; set; }
        /// <summary>
        /// Each variation comes back as a VariationResponse, whose balance is an int.
        /// </summary>
        public List<VariationResponse> variations { get; set; }
    }

    /// <summary>
    /// The outgoing variation body: product_id is an int, but the color and attribute value ids,
    /// price and balance are all strings, so numeric values must be set as text.
    /// </summary>
    class Variation
    {
        public int product_id { get; set; }
        public string color_id { get; set; }
        public string color_secondary_id { get; set; }
        public string attribute_value_id { get; set; }
        public string external_id { get; set; }
        public string reference { get; set; }
        public string sku { get; set; }
        public string gtin { get; set; }
        public string mpn { get; set; }
        public string price { get; set; }
        public string price_compare { get; set; }
        public string additional_shipping_time { get; set; }
        public string position { get; set; }
        public bool active { get; set; }
        /// <summary>
        /// balance is a string here but an int in VariationResponse, so the two classes cannot be
        /// swapped for stock values.
        /// </summary>
        public string balance { get; set; }
    }
    /// <summary>
    /// A variation as the API returns it. balance and reserved_balance are ints.
    /// </summary>
    class VariationResponse
    {
        public int id { get; set; }
        public int product_id { get; set; }
        public object color_id { get; set; }
        /// <summary>
        /// grid_id is a string, while the other ids in this class are int or object.
        /// </summary>
        public string grid_id { get; set; }
        public object color_secondary_id { get; set; }
        public object attribute_value_id { get; set; }
        public object attribute_value_secondary_id { get; set; }
        public object external_id { get; set; }
        public object reference { get; set; }
        public object sku { get; set; }
        public object gtin { get; set; }
        public object mpn { get; set; }
        public object price { get; set; }
        public object price_compare { get; set; }
        public object additional_shipping_time { get; set; }
        public object images { get; set; }
        public object position { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
        public bool active { get; set; }
        public int balance { get; set; }
        public int reserved_balance { get; set; }
        public object color { get; set; }
        /// <summary>
        /// attribute and attribute_secondary are untyped here, unlike
        /// VariationProductList.attribute, which deserializes into Attribute.
        /// </summary>
        public object attribute { get; set; }
        public object attribute_secondary { get; set; }
        public string url { get; set; }
    }
}
