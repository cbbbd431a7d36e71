/*
 * Maps the area classification-node reply: the root node's name and its children array. The
 * JsonProperty attributes rename each child's name to Area.
 */
using Evvavex.Serialization.Json;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.AzureDevops.AreaPath.Model
{
    [JsonConverter(typeof(JsonConverterHelper))]
    internal class AreaPathResponse
    {
        public string name { get; set; }
        [JsonProperty(PropertyName = "children")]
        public AreaPath[] areaPaths { get; set; }
    }

    [JsonConverter(typeof(JsonConverterHelper))]
    internal class AreaPath
    {
        [JsonProperty(PropertyName = "name")]
        public string Area { get; set; }
    }
}
