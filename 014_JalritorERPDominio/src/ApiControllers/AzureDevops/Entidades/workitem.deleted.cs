/*
 * Maps a work-item-deleted webhook body, with both values read directly under resource rather than
 * under resource/revision as in the update payload.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades
{
    [Newtonsoft.Json.JsonConverter(typeof(Evvavex.Serialization.Json.JsonConverterHelper))]
    public class WorkItem_Deleted
    {
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/id")]
        public int WorkItemId { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/CustomField.CRMActivityCode")]
        public int CRMActivityCode { get; set; }
    }
}
