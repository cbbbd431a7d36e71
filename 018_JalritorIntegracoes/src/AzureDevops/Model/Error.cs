/*
 * Shape of an Azure DevOps error body, holding its message, type names, error code and event id.
 */
namespace Jalritor.Integracoes.AzureDevops.Model
{
    internal class Error
    {
        public string id { get; set; }
        public object innerException { get; set; }
        public string message { get; set; }
        public string typeName { get; set; }
        public string typeKey { get; set; }
        public int errorCode { get; set; }
        public int eventId { get; set; }
    }
}
