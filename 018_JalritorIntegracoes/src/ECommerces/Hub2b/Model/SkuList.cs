/*
 * Shapes a paged SKU listing. An outer wrapper holds the data and paging, the data object holds
 * the SKU list and its own paging, and each SKU carries its channel, description and a list of
 * named systems.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    internal class SkusListGrouped
    {
        public DataSkuResponse data { get; set; }
        public Paging paging { get; set; }
    }


    internal class DataSkuResponse
    {
        public List<ListItemSkuResponse> list { get; set; }
        public Paging paging { get; set; }
    }


    internal class ListItemSkuResponse
    {
        public string sku { get; set; }
        public string salesChannel { get; set; }
        public string name { get; set; }
        public string description { get; set; }
        public List<Systems> systems { get; set; }
    }

    internal class Systems
    {
        public string name { get; set; }

    }

    /// <summary>
    /// Shared by both the wrapper and the data object, so each level can carry its own counters.
    /// </summary>
    internal class Paging
    {
        public int total { get; set; }
        public int pages { get; set; }
        public int currentPage { get; set; }
        public int perPage { get; set; }
    }
}
