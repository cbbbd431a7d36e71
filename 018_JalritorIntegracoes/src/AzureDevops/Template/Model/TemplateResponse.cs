/*
 * Holds selected field values of a work item template: activity, priority, area path, description,
 * two custom fields, iteration path and title. Each JsonProperty name joins fields and a field
 * reference name with a slash. Newtonsoft on its own would match each such name literally as a
 * single top-level key, so reading the nested fields object depends on the JsonConverterHelper set
 * on the class.
 */
using Evvavex.Serialization.Json;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.AzureDevops.Template.Model
{
    [JsonConverter(typeof(JsonConverterHelper))]
    public class TemplateResponse
    {
        /// <summary>
        /// Every value, priority included, is typed as a string.
        /// </summary>
        [JsonProperty(PropertyName = "fields/Microsoft.VSTS.Common.Activity")]
        public string Activity
        {
            get;
            set;
        }
        [JsonProperty(PropertyName = "fields/Microsoft.VSTS.Common.Priority")]
        public string Priority
        {
            get;
            set;
        }
        [JsonProperty(PropertyName = "fields/System.AreaPath")]
        public string AreaPath
        {
            get;
            set;
        }
        [JsonProperty(PropertyName = "fields/System.Description")]
        public string Description
        {
            get;
            set;
        }
        /// <summary>
        /// CustomField entries are project-defined fields, read under the names Equipe and Esforco.
        /// </summary>
        [JsonProperty(PropertyName = "fields/CustomField.Equipe")]
        public string Equipe
        {
            get;
            set;
        }
        [JsonProperty(PropertyName = "fields/CustomField.Esforco")]
        public string Esforco
        {
            get;
            set;
        }
        [JsonProperty(PropertyName = "fields/System.IterationPath")]
        public string IterationPath
        {
            get;
            set;
        }
        [JsonProperty(PropertyName = "fields/System.Title")]
        public string Title
        {
            get;
            set;
        }
    }
}
