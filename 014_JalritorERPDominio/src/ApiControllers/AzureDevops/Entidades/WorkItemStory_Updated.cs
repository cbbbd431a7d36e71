using Newtonsoft.Json;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades {

	/// <summary>
	/// Representa uma Story
	/// https://docs.microsoft.com/en-us/azure/devops/service-hooks/events?view=azure-devops#workitem.updated
	/// </summary>
	[JsonConverter(typeof(Evvavex.Serialization.Json.JsonConverterHelper))]
	public class WorkItemStory_Updated {
		#region Propriedades

		/// <summary>
		/// Identificador da Story.
		/// </summary>
		[JsonProperty(PropertyName = "resource/workItemId")]
		public int WorkItemId { get; set; }

		/// <summary>
		/// Identificador da Activity do CRM.
		/// </summary>
		[JsonProperty(PropertyName = "resource/revision/fields/CustomField.CRMActivityCode")]
		public int CRMActivityCode { get; set; }

		/// <summary>
		/// Identificador da Activity do CRM que esta aguardando na Lista.
		/// </summary>
		[JsonProperty(PropertyName = "resource/revision/fields/CustomField.CRMActivityCodesWaiting")]
		public string CRMActivityCodesWaiting { get; set; }

		/// <summary>
		/// Each property name is a slash-separated path into the nested webhook payload, read
		/// through JsonConverterHelper; the segment after "fields/" is the field's reference
		/// name, so a dot in it is part of the key, not a nesting level.
		/// </summary>
		[JsonProperty(PropertyName = "resource/revision/fields/System.State")]
		public string State { get; set; }

		/// <summary>
		/// Stores only the uniqueName of the identity object, not the whole object.
		/// </summary>
		[JsonProperty(PropertyName = "resource/revision/fields/System.AssignedTo/uniqueName")]
		public string AssignedTo { get; set; }

		/// <summary>
		/// Like AssignedTo, only the uniqueName of the identity who made the change.
		/// </summary>
		[JsonProperty(PropertyName = "resource/revision/fields/System.ChangedBy/uniqueName")]
		public string ChangedBy { get; set; }

		/// <summary>
		/// Description, InternalDescription, BusinessAnalysis and Solution are kept as raw strings,
		/// unparsed.
		/// </summary>
		[JsonProperty(PropertyName = "resource/revision/fields/System.Description")]
		public string Description { get; set; }

		[JsonProperty(PropertyName = "resource/revision/fields/CustomField.InternalDescription")]
		public string InternalDescription { get; set; }

		[JsonProperty(PropertyName = "resource/revision/fields/CustomField.BusinessAnalysis")]
		public string BusinessAnalysis { get; set; }

		[JsonProperty(PropertyName = "resource/revision/fields/CustomField.Solution")]
		public string Solution { get; set; }
		#endregion
	}
}
