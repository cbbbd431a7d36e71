/*
 * One JSON Patch operation. op and path are always set, value holds either a field value or a
 * Value link, and attributes is set only on Parent, Child and Predecessor links.
 */
using System.Web;

namespace Jalritor.Integracoes.AzureDevops.WorkItem.Model
{
    class WorkItem
    {
        public string op { get; set; }

        public string path { get; set; }

        public object value { get; set; }

        public Attributes attributes { get; set; }
    }

    public class Attributes
    {
        public bool isLocked { get; set; }
        public string name { get; set; }
        public string comment { get; set; }
    }

    public class Value
    {
        public string rel { get; set; }
        public string url { get; set; }
    }
}
