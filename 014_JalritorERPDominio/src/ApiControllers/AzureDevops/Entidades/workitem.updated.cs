/*
 * Maps a work-item-updated webhook body. The item id is read from resource/workItemId and every
 * field from the revision snapshot under resource/revision/fields, so the values describe the item
 * after the change.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades
{
    [Newtonsoft.Json.JsonConverter(typeof(Evvavex.Serialization.Json.JsonConverterHelper))]
    public class WorkItem_Updated
    {
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/workItemId")]
        public int WorkItemId { get; set; }

        /// <summary>
        /// Held as an int, while the waiting codes below are kept as one unparsed string.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/CustomField.CRMActivityCode")]
        public int CRMActivityCode { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/CustomField.CRMActivityCodesWaiting")]
        public string CRMActivityCodesWaiting { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.State")]
        public string State { get; set; }

        /// <summary>
        /// Takes the uniqueName subfield. RetornaCodUsuarios accepts a value in this form and keeps
        /// only the part after the last backslash before matching it to a user.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.AssignedTo/uniqueName")]
        public string AssignedTo { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.ChangedBy/uniqueName")]
        public string ChangedBy { get; set; }

        /// <summary>
        /// Kept as the raw string from the payload, markup included.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.Description")]
        public string Description { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/CustomField.InternalDescription")]
        public string InternalDescription { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/CustomField.BusinessAnalysis")]
        public string BusinessAnalysis { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/CustomField.Solution")]
        public string Solution { get; set; }


    }
}
