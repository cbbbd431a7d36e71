/*
 * Upload result; only url is used, as the link target for attachments.
 */
using System.Web;

namespace Jalritor.Integracoes.AzureDevops.WorkItem.Model
{
    class AttachmentResponse
    {
        public string id { get; set; }
        public string url { get; set; }
    }
}
