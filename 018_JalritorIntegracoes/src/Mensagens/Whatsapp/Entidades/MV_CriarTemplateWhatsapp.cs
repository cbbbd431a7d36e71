/*
 * A WhatsApp message template in Newtonsoft JSON form.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Entidades
{
    public class MV_CriarTemplateWhatsapp
    {
        public string name { get; set; }
        public string category { get; set; }
        /// <summary>
        /// This property is skipped when serializing, and IdSetter, mapped to the key id, fills it
        /// when deserializing, so id is read back but never sent; status pairs with statusSetter
        /// the same way.
        /// </summary>
        [JsonIgnore]
        public string id { get; set; }
        [JsonProperty("id")]
        public string IdSetter { set => this.id = value; }
        [JsonIgnore]
        public string status { get; set; }
        [JsonProperty("status")]
        public string statusSetter { set => this.status = value; }
        public string language { get; set; }
        public List<object> components { get; set; }
    }
}
