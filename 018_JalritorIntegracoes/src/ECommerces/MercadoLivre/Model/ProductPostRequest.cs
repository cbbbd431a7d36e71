/*
 * Request body for creating or updating a listing. While writing, Json.NET calls each
 * ShouldSerialize method, and each one reads a flag from ProprieadesSerializar, so a caller can
 * drop title, price, available_quantity, video_id or pictures by clearing that flag. Catalogo
 * instead nulls the fields it doesn't want and serializes with nulls ignored.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class ProductPostRequest
    {
        /// <summary>
        /// The three lists start empty, so they are sent as [] unless a caller sets them to null;
        /// ProprieadesSerializar starts with every flag on.
        /// </summary>
        public ProductPostRequest()
        {
            pictures = new List<Picture>();
            attributes = new List<CategoryAttributes.Attribute>();
            variations = new List<CategoryAttributes.Variation>();
            ProprieadesSerializar = new ProprieadesSerializar();
        }

        public string title { get; set; }
        public string category_id { get; set; }
        public string listing_type_id { get; set; }
        public string currency_id { get; set; }
        public string buying_mode { get; set; }
        public string condition { get; set; }
        public decimal? price { get; set; }
        public List<Sale_Terms> sale_terms { get; set; }
        public int? available_quantity { get; set; }
        public string seller_custom_field { get; set; }
        public string video_id { get; set; }
        public List<Picture> pictures { get; set; }
        public List<CategoryAttributes.Attribute> attributes { get; set; }
        public List<CategoryAttributes.Variation> variations { get; set; }

        /// <summary>
        /// Json.NET finds these methods by name, so each suffix must match its property name
        /// exactly, including lowercase.
        /// </summary>
        public bool ShouldSerializetitle()
        {
            return this.ProprieadesSerializar.SerializarTitle;
        }

        public bool ShouldSerializeprice()
        {
            return this.ProprieadesSerializar.SerializarPrice;
        }

        public bool ShouldSerializeavailable_quantity()
        {
            return this.ProprieadesSerializar.SerializarAvaliable_Quantity;
        }

        public bool ShouldSerializevideo_id()
        {
            return this.ProprieadesSerializar.SerializarVideo_id;
        }

        public bool ShouldSerializepictures()
        {
            return this.ProprieadesSerializar.SerializarPictures;
        }

        /// <summary>
        /// JsonIgnore keeps the flag holder out of the written JSON.
        /// </summary>
        [JsonIgnore]
        public ProprieadesSerializar ProprieadesSerializar { get; set; }
    }

    internal class ProprieadesSerializar
    {
        /// <summary>
        /// Every flag defaults to true, so each guarded field is written unless a caller clears its
        /// flag; a null value can still be dropped when nulls are ignored.
        /// </summary>
        public bool SerializarTitle = true;
        public bool SerializarPrice = true;
        public bool SerializarAvaliable_Quantity = true;
        public bool SerializarVideo_id = true;
        public bool SerializarPictures = true;
    }

    internal class Picture
    {
        public string source { get; set; }
    }

    public class Value_Struct
    {
        /// <summary>
        /// Optional integer with its unit; a null number is left out when nulls are ignored.
        /// </summary>
        public Nullable<int> number { get; set; }
        public string unit { get; set; }
    }

    public class Struct
    {
        public Nullable<int> number { get; set; }
        public string unit { get; set; }
    }
}
