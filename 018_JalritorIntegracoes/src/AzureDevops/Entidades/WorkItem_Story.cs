/*
 * Holds two custom fields of a work item, read from JSON property names that carry a "fields/"
 * path prefix, with serialization routed through JsonConverterHelper.
 */
using Evvavex.Serialization.Json;
using Newtonsoft.Json;
namespace Jalritor.Integracoes.AzureDevops.Entidades
{
    [JsonConverter(typeof(JsonConverterHelper))]
    public class WorkItem_Story
    {
        [JsonProperty("fields/CustomField.CRMActivityCode")]
        public string CRMActivityCode { get; set; }

        [JsonProperty("fields/CustomField.Prevision")]
        public string Prevision { get;set; }

    }

}
