/*
 * Shapes of the two WIQL replies. A flat query yields workItems with ids. The link query for
 * Features yields workItemRelations, from which only each target id, named by the path target/id,
 * is kept.
 */
using System.Web;

namespace Jalritor.Integracoes.AzureDevops.WorkItem.Model
{
    class WorkItemsEpicResponse
    {
        public WorkItemEpic[] workItems { get; set; }
    }

    class WorkItemEpic
    {
        public int Id { get; set; }
    }

    [Newtonsoft.Json.JsonConverterAttribute(typeof(Evvavex.Serialization.Json.JsonConverterHelper))]
    class WorkItemFeaturesResponse
    {
        [Newtonsoft.Json.JsonProperty(PropertyName = "workItemRelations")]
        public WorkItemFeature[] workItems { get; set; }
    }

    [Newtonsoft.Json.JsonConverterAttribute(typeof(Evvavex.Serialization.Json.JsonConverterHelper))]
    class WorkItemFeature
    {
        [Newtonsoft.Json.JsonProperty(PropertyName = "target/id")]
        public int Id { get; set; }
    }
}
