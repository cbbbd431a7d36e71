/*
 * One catalog entry from the marketplace SKU listing, with its categories, descriptions,
 * dimensions, prices, stocks, metadata and SKU pair in nested types. Nearly every number, date and
 * flag is Nullable, so a JSON null becomes null instead of a deserialization error.
 * RetornaProdutos groups these entries by skus.source and names each group from name, falling back
 * to description.sourceDescription.
 */
using System;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class SkusList
    {
        /// <summary>
        /// id is the only non-nullable number in the entry, so a null id in the reply makes
        /// deserialization fail.
        /// </summary>
        public int id { get; set; }
        public Nullable<int> idTenant { get; set; }
        public string sourceId { get; set; }
        public string destinationId { get; set; }
        public string name { get; set; }
        public Nullable<int> idSystemSource { get; set; }
        public Nullable<int> idSystemDestination { get; set; }
        /// <summary>
        /// Pairs a source category with a destination category, each with its own code, parent code
        /// and complete structure.
        /// </summary>
        public Categorization categorization { get; set; }
        /// <summary>
        /// sourceDescription is the name RetornaProdutos uses when name is null or empty.
        /// </summary>
        public Description description { get; set; }
        public Nullable<int> idTypeBuying { get; set; }
        public Nullable<int> idTypeListing { get; set; }
        public Nullable<int> idTypeCondition { get; set; }
        public string storeId { get; set; }
        public string ean { get; set; }
        public string brand { get; set; }
        public string ncm { get; set; }
        public Dimensions dimensions { get; set; }
        /// <summary>
        /// Attribute here resolves to the class in this namespace, not System.Attribute, because
        /// types in the enclosing namespace take precedence over the using System directive.
        /// </summary>
        public Attribute[] attributes { get; set; }
        public Nullable<int> warranty { get; set; }
        public string productURL { get; set; }
        /// <summary>
        /// Source and destination prices use two classes with identical members, so a change to one
        /// class does not carry over to the other.
        /// </summary>
        public Sourceprices sourcePrices { get; set; }
        public Destinationprices destinationPrices { get; set; }
        public Stocks stocks { get; set; }
        public Nullable<int> idProductType { get; set; }
        public Metadata metaData { get; set; }
        public string videoUrl { get; set; }
        public string idTypeShippings { get; set; }
        /// <summary>
        /// This is the top-level Groupers, whose grouper fields are object, so a string, a number
        /// or a nested JSON value all deserialize.
        /// </summary>
        public Groupers groupers { get; set; }
        /// <summary>
        /// skus.source is the grouping key and becomes both CodigoProdutoIntegracao and SKU in
        /// RetornaProdutos.
        /// </summary>
        public Skus skus { get; set; }
        /// <summary>
        /// Status1 is a different type from the Status class that Order uses in this namespace; it
        /// pairs an integer id with a message.
        /// </summary>
        public Status1 status { get; set; }
    }
    class Categorization
    {
        public Source source { get; set; }
        public Destination destination { get; set; }
    }
    class Source
    {
        public Nullable<int> id { get; set; }
        public string name { get; set; }
        public string code { get; set; }
        public string parentCode { get; set; }
        public string structure { get; set; }
        public string completeStructure { get; set; }
        public Nullable<bool> map { get; set; }
    }
    class Destination
    {
        public Nullable<int> id { get; set; }
        public string code { get; set; }
        public string parentCode { get; set; }
        public string systemCode { get; set; }
        public string name { get; set; }
        public string completeStructure { get; set; }
        public Nullable<bool> active { get; set; }
        public Nullable<int> idSystem { get; set; }
    }
    class Description
    {
        public string sourceDescription { get; set; }
        public string description { get; set; }
        public string descriptionType { get; set; }
        public Nullable<int> idTemplate { get; set; }
    }
    class Dimensions
    {
        public Nullable<decimal> height { get; set; }
        public Nullable<decimal> width { get; set; }
        public Nullable<decimal> length { get; set; }
        public Nullable<decimal> weight { get; set; }
    }
    class Sourceprices
    {
        public Nullable<decimal> priceBase { get; set; }
        public Nullable<decimal> priceSale { get; set; }
        public Nullable<bool> isOutdated { get; set; }
        public Nullable<bool> isFixed { get; set; }
    }

    class Destinationprices
    {
        public Nullable<decimal> priceBase { get; set; }
        public Nullable<decimal> priceSale { get; set; }
        public Nullable<bool> isOutdated { get; set; }
        public Nullable<bool> isFixed { get; set; }
    }
    class Stocks
    {
        public Nullable<int> sourceStock { get; set; }
        public Nullable<int> virtualStock { get; set; }
        public Nullable<bool> isOutdated { get; set; }
        public Nullable<int> handlingTime { get; set; }
    }
    class Metadata
    {
        /// <summary>
        /// Dates are Nullable DateTime, so the JSON reader parses them and an absent date stays
        /// null.
        /// </summary>
        public Nullable<System.DateTime> createDate { get; set; }
        public Nullable<System.DateTime> updateDate { get; set; }
        public string updateAction { get; set; }
        public string updateIdUser { get; set; }
        public string updateUserName { get; set; }
        public Nullable<int> idProductLoad { get; set; }
        public Nullable<int> idProductAction { get; set; }
    }
    class Attribute
    {
        public Nullable<long> idAttribute { get; set; }
        public Nullable<long> idProduct { get; set; }
        public Nullable<long> idAttributeName { get; set; }
        public Nullable<long> idAttributeValue { get; set; }
        public string name { get; set; }
        public string value { get; set; }
        public string attributeType { get; set; }
        public Nullable<int> idTenant { get; set; }
    }
    class Groupers
    {
        public string parentSKU { get; set; }
        public object grouper { get; set; }
        public object destinationGrouper { get; set; }
    }
    class Skus
    {
        public string source { get; set; }
        public string destination { get; set; }
    }
    class Status1
    {
        public int id { get; set; }
        public string message { get; set; }
    }

}
