/*
 * Plain property-bag classes that map product and variant JSON for the Tray Commerce model, with
 * no logic or shared state. Product and the top-level Variant use typed numbers, mostly nullable,
 * while ProductsList, Response and VariantResponse mirror replies; ProductsList keeps nearly every
 * scalar as a string. Newtonsoft attributes on Variant are the only serialization hints, so
 * everything else follows whatever serializer settings the caller uses.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Model
{
    /// <summary>
    /// Most numeric fields are nullable, so an unset value stays null instead of becoming 0. The
    /// exception is available, a plain int: a new Product left untouched has available 0, which its
    /// own comment marks as disabled.
    /// </summary>
    public class Product
    {
        // string – numérico ou alfanumérico até 14 caracteres
        public string ean { get; set; }
        // string – até 255 caracteres
        public string name { get; set; }
        // string – até 8 caracteres
        public string ncm { get; set; }
        // string – até 2MB
        public string description { get; set; }
        // string – até 2MB
        public string description_small { get; set; }
        // float – máx 2 casas decimais, até 8 caracteres e sem separador de milhar
        public decimal? price { get; set; }
        // float – máx 2 casas decimais, até 8 caracteres e sem separador de milhar
        public decimal? cost_price { get; set; }
        // float – máx 2 casas decimais, até 8 caracteres e sem separador de milhar
        public decimal? promotional_price { get; set; }
        // date – “aaaa-mm-dd hh:mm:ss”
        public string start_promotion { get; set; }
        // date – “aaaa-mm-dd hh:mm:ss”
        public string end_promotion { get; set; }
        // string – até 100 caracteres
        public string brand { get; set; }
        // string – até 100 caracteres
        public string model { get; set; }
        // string – até 7.000 caracteres
        public string included_items { get; set; }
        // int – por favor, envie o número inteiro, sem afixos e no formato que será exibido
        public int? weight { get; set; }
        /// <summary>
        /// Dimensions and stock are nullable ints like weight, so they cannot hold fractions; a
        /// value such as 12.5 must be rounded before it is assigned.
        /// </summary>
        public int? length { get; set; }
        public int? width { get; set; }
        public int? height { get; set; }
        public int? stock { get; set; }
        // é o id que você recebe ao acessar a resposta de sucesso do método POST de /categories
        public int? category_id { get; set; }
        // 0 desativado, 1 ativado
        public int available { get; set; }
        // string – até 32 caracteres
        public string reference { get; set; }
        // Formatos permitidos: boleto_bancario, cartao_credito
        public string payment_option { get; set; }

        // ARRAY – array das categorias amigáveis. Para mais informações sobre o atributo “related_categories” confira a seção “listagem de categorias” em /categories→POST
        public List<string> related_categories { get; set; }

        // ‘aaaa-mm-dd’
        public string release_date { get; set; }

        // string – “public”,  “private”
        public string shortcut { get; set; }

        /// <summary>
        /// Pictures go into fifteen fixed numbered slots rather than a list, so a caller with more
        /// than fifteen images has no property to hold the rest, and slots are filled by name, not
        /// by index.
        /// </summary>
        public string picture_source_1 { get; set; }
        public string picture_source_2 { get; set; }
        public string picture_source_3 { get; set; }
        public string picture_source_4 { get; set; }
        public string picture_source_5 { get; set; }
        public string picture_source_6 { get; set; }
        public string picture_source_7 { get; set; }
        public string picture_source_8 { get; set; }
        public string picture_source_9 { get; set; }
        public string picture_source_10 { get; set; }
        public string picture_source_11 { get; set; }
        public string picture_source_12 { get; set; }
        public string picture_source_13 { get; set; }
        public string picture_source_14 { get; set; }
        public string picture_source_15 { get; set; }

        // string – https://www.youtube.com
        public string video { get; set; }

        /// <summary>
        /// Metatags are an array here but a List in ProductsList.Product2, so copying between the
        /// two shapes needs a conversion.
        /// </summary>
        public ProductMetatag[] metatag { get; set; }
        // enviar 1 para produto “sem envio físico (ebook, curso, aplicativo)”
        public string virtual_product { get; set; }
    }

    /// <summary>
    /// The outer list holds wrapper objects rather than products directly, and the nested helper
    /// classes exist only to match that nesting.
    /// </summary>
    public class ProductsList
    {
        public Paging paging { get; set; }
        public List<Sort> sort { get; set; }
        /// <summary>
        /// Both filter fields are typed object, so their JSON is kept untyped and must be inspected
        /// or cast at runtime before use.
        /// </summary>
        public object availableFilters { get; set; }
        public object appliedFilters { get; set; }
        /// <summary>
        /// Each entry wraps the real record under its Product property, so fields are reached as
        /// Products[i].Product.name, and a null wrapper or inner Product must be checked first.
        /// </summary>
        public List<Product1> Products { get; set; }

        public class Paging
        {
            public int total { get; set; }
            public int page { get; set; }
            public int offset { get; set; }
            public int limit { get; set; }
            public int maxLimit { get; set; }
        }

        public class Sort
        {
            public string id { get; set; }
        }

        public class Product1
        {
            public Product2 Product { get; set; }
        }

        /// <summary>
        /// Every scalar, including price, stock, ids and flags, is a string, so arithmetic or
        /// comparison needs parsing first, and a null or empty string has to be handled before
        /// something like decimal.Parse.
        /// </summary>
        public class Product2
        {
            public string modified { get; set; }
            public string ean { get; set; }
            public string is_kit { get; set; }
            public string slug { get; set; }
            public string ncm { get; set; }
            public string activation_date { get; set; }
            public string deactivation_date { get; set; }
            public string id { get; set; }
            public string name { get; set; }
            public string price { get; set; }
            public string cost_price { get; set; }
            public string dollar_cost_price { get; set; }
            public string promotional_price { get; set; }
            public string start_promotion { get; set; }
            public string end_promotion { get; set; }
            public string brand { get; set; }
            public string brand_id { get; set; }
            public string model { get; set; }
            public string weight { get; set; }
            public string length { get; set; }
            public string width { get; set; }
            public string height { get; set; }
            public string stock { get; set; }
            public string category_id { get; set; }
            public string available { get; set; }
            public string availability { get; set; }
            public string reference { get; set; }
            public string hot { get; set; }
            public string release { get; set; }
            public string additional_button { get; set; }
            public string has_variation { get; set; }
            public string rating { get; set; }
            public string count_rating { get; set; }
            public string quantity_sold { get; set; }
            public List<Productimage> ProductImage { get; set; }
            public Url url { get; set; }
            public string created { get; set; }
            /// <summary>
            /// Properties, related_categories and AdditionalInfos are object, so their contents are
            /// not mapped to any class here.
            /// </summary>
            public object Properties { get; set; }
            public string payment_option { get; set; }
            public List<Payment_Option_Details> payment_option_details { get; set; }
            public object related_categories { get; set; }
            public string release_date { get; set; }
            public string shortcut { get; set; }
            public string virtual_product { get; set; }
            public string minimum_stock { get; set; }
            public string minimum_stock_alert { get; set; }
            public string free_shipping { get; set; }
            public string video { get; set; }
            public List<ProductMetatag> metatag { get; set; }
            public string payment_option_html { get; set; }
            public string upon_request { get; set; }
            public string available_for_purchase { get; set; }
            public List<string> all_categories { get; set; }
            /// <summary>
            /// Inside ProductsList this Variant resolves to the nested class holding only id, not
            /// the top-level Variant, because a nested type takes precedence within its enclosing
            /// class.
            /// </summary>
            public List<Variant> Variant { get; set; }
            public object AdditionalInfos { get; set; }
        }

        public class Url
        {
            public string http { get; set; }
            public string https { get; set; }
        }

        public class Productimage
        {
            public string http { get; set; }
            public string https { get; set; }
            public Thumbs thumbs { get; set; }
        }

        /// <summary>
        /// The three members use classes of identical shape, each holding an http and https string.
        /// </summary>
        public class Thumbs
        {
            public _30 _30 { get; set; }
            public _90 _90 { get; set; }
            public _180 _180 { get; set; }
        }

        public class _30
        {
            public string http { get; set; }
            public string https { get; set; }
        }

        public class _90
        {
            public string http { get; set; }
            public string https { get; set; }
        }

        public class _180
        {
            public string http { get; set; }
            public string https { get; set; }
        }

        /// <summary>
        /// plots, value and tax are strings like the rest of Product2, so amounts need parsing
        /// before any calculation.
        /// </summary>
        public class Payment_Option_Details
        {
            public string display_name { get; set; }
            public string type { get; set; }
            public string plots { get; set; }
            public string value { get; set; }
            public string tax { get; set; }
        }

        public class Variant
        {
            public string id { get; set; }
        }
    }

    /// <summary>
    /// id is a string while code is an int, so a reply with no code deserializes with code 0.
    /// </summary>
    public class Response
    {
        public string message { get; set; }
        public string id { get; set; }
        public int code { get; set; }
    }

    /// <summary>
    /// VariantResponse, VariantData and Sku have no access modifier, which makes them internal and
    /// usable only within this assembly.
    /// </summary>
    class VariantResponse
    {
        public VariantData Variant { get; set; }
    }

    class VariantData
    {
        /// <summary>
        /// Ids here are ints, while the top-level Variant carries product_id as a string, so moving
        /// a value between them needs a conversion.
        /// </summary>
        public int id { get; set; }
        public int product_id { get; set; }
        public List<Sku> Sku { get; set; }
    }

    class Sku
    {
        public string type { get; set; }
        public string value { get; set; }
    }

    /// <summary>
    /// Only the second type/value pair is marked to be skipped when null, so a variant with a
    /// single attribute sends just type_1 and value_1, while every other null string is written
    /// according to the serializer's own settings.
    /// </summary>
    public class Variant
    {
        public string product_id { get; set; }

        public string type_1 { get; set; }
        public string value_1 { get; set; }

        [Newtonsoft.Json.JsonProperty(NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string type_2 { get; set; }
        [Newtonsoft.Json.JsonProperty(NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string value_2 { get; set; }
        /// <summary>
        /// price and promotional_price are non-nullable decimals, unlike Product's nullable prices,
        /// so an unset one is 0 and has no null state that could be omitted.
        /// </summary>
        public decimal price { get; set; }
        /// <summary>
        /// Stock and dimensions are strings here whereas Product uses int?, so the caller decides
        /// their formatting.
        /// </summary>
        public string stock { get; set; }
        public string reference { get; set; }
        public string weight { get; set; }
        public string length { get; set; }
        public string width { get; set; }
        public string height { get; set; }
        public string start_promotion { get; set; }
        public string end_promotion { get; set; }
        public decimal promotional_price { get; set; }
    }

}
