/*
 * Maps a task-created webhook body. The id comes from resource/id and every field from
 * resource/fields, whereas the task-update class reads resource/workItemId and the revision
 * subtree.
 */
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades
{
    [Newtonsoft.Json.JsonConverter(typeof(Evvavex.Serialization.Json.JsonConverterHelper))]
    public class WorkItemTask_Created
    {
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/id")]
        public int WorkItemId { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/System.IterationPath")]
        public string Iteration { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/System.State")]
        public string State { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/System.AssignedTo/uniqueName")]
        public string AssignedTo { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/System.Description")]
        public string Description { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/Microsoft.VSTS.Common.Activity")]
        public string Activity { get; set; }

        /// <summary>
        /// PlanningPoker and the three scheduling fields below are non-nullable decimals, so an
        /// instance cannot show that a value is absent; each holds 0 unless set.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/CustomField.PlanningPokerD")]
        public decimal PlanningPoker { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/Microsoft.VSTS.Scheduling.OriginalEstimate")]
        public decimal OriginalEstimate { get; set; }
        
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/Microsoft.VSTS.Scheduling.RemainingWork")]
        public decimal Remaining { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/Microsoft.VSTS.Scheduling.CompletedWork")]
        public decimal Completed { get; set; }

        /// <summary>
        /// Non-nullable DateTime, which holds DateTime.MinValue when never set.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/CustomField.PrevisaoConclusao")]
        public DateTime PrevisaoConclusao { get; set; }

        /// <summary>
        /// All tags arrive together as a single string, and any splitting is left to the caller.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/System.Tags")]
        public string Tags { get; set; }

        /// <summary>
        /// The parent id is kept as a string, not as an int like WorkItemId.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/fields/System.Parent")]
        public string Parent{ get; set; }
    }
}
