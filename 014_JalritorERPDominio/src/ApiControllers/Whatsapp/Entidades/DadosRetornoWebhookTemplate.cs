/*
 * Models the JSON body of a template-status webhook: entries hold changes, and each change carries
 * a value with the event, template id and reason.
 */
using System.Collections.Generic;
using Newtonsoft.Json;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Whatsapp.Entidades
{
    public class DadosRetornoWebhookTemplate
    {
        public List<Entry> entry { get; set; }
    }

    public class Entry
    {
        public string id { get; set; }
        public List<Change> changes { get; set; }
    }

    public class Change
    {
        public Value value { get; set; }
    }

    public class Value
    {
        /// <summary>
        /// "event" is a C# keyword, so the property is named evento and mapped back by name for
        /// Json.NET.
        /// </summary>
        [JsonProperty("event")]
        public string evento { get; set; }
        public string message_template_id { get; set; }
        public string reason { get; set; }
    }
}
