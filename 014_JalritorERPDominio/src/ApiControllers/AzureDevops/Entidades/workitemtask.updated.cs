/*
 * Maps a task-updated webhook body with the same properties as WorkItemTask_Created. Here the id
 * comes from resource/workItemId and every other field from resource/revision/fields, the snapshot
 * taken after the update. A field added to both classes needs a different path in each, because
 * the prefixes differ.
 */
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades
{
    [Newtonsoft.Json.JsonConverter(typeof(Evvavex.Serialization.Json.JsonConverterHelper))]
    public class WorkItemTask_Updated
    {
        /// <summary>
        /// Uses workItemId, unlike the created class, which reads resource/id.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/workItemId")]
        public int WorkItemId { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.IterationPath")]
        public string Iteration { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.State")]
        public string State { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.AssignedTo/uniqueName")]
        public string AssignedTo { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.Description")]
        public string Description { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/Microsoft.VSTS.Common.Activity")]
        public string Activity { get; set; }

        /// <summary>
        /// The decimal and DateTime properties below are non-nullable and hold 0 or
        /// DateTime.MinValue when never set.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/CustomField.PlanningPokerD")]
        public decimal PlanningPoker { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/Microsoft.VSTS.Scheduling.OriginalEstimate")]
        public decimal OriginalEstimate { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/Microsoft.VSTS.Scheduling.RemainingWork")]
        public decimal Remaining { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/Microsoft.VSTS.Scheduling.CompletedWork")]
        public decimal Completed { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/CustomField.PrevisaoConclusao")]
        public DateTime PrevisaoConclusao { get; set; }

        /// <summary>
        /// The whole tag list is one string.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.Tags")]
        public string Tags { get; set; }

        /// <summary>
        /// Kept as a string, unlike the int WorkItemId.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/revision/fields/System.Parent")]
        public string Parent { get; set; }
    }
}
