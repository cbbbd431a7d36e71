/*
 * Target for an Azure DevOps pull-request-created webhook body. Each JsonProperty name is a
 * slash-separated path into the payload's resource object, resolved by the converter named on the
 * class.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades
{
    [Newtonsoft.Json.JsonConverter(typeof(Evvavex.Serialization.Json.JsonConverterHelper))]
    public class PullRequest_Created
    {
        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/pullRequestId")]
        public int PullRequestId { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/sourceRefName")]
        public string SourceRefName { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/targetRefName")]
        public string TargetRefName { get; set; }

        [Newtonsoft.Json.JsonProperty(PropertyName = "resource/mergeStatus")]
        public string MergeStatus { get; set; }
    }
}
