/*
 * Reply to work item reads and writes; callers treat an id of 0 or a CRMActivityCode of 0 as
 * missing. The JSON names are written as slash paths for the attached converter.
 */
using System.Web;

namespace Jalritor.Integracoes.AzureDevops.WorkItem.Model
{
    [Newtonsoft.Json.JsonConverterAttribute(typeof(Evvavex.Serialization.Json.JsonConverterHelper))]
    class WorkItemResponse
    {
        [Newtonsoft.Json.JsonProperty(PropertyName = "id")]
        public int id { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "fields/CustomField.CRMActivityCode")]
        public int CRMActivityCode { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "fields/System.Title")]
        public string Title { get; set; }
    }
}
