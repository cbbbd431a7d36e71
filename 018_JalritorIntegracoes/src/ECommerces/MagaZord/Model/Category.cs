/*
 * JSON shape of a paged category listing: a status, then items with id, nome and an optional pai,
 * plus the paging counters page, limit, total, total_pages and has_more.
 */
namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    #region Response

    public sealed class CategoryResponse
    {
        public string status { get; set; }
        public CategoryItems data { get; set; }
    }

    public sealed class CategoryItems
    {
        public Category[] items { get; set; }
        public int page_count { get; set; }
        public int page { get; set; }
        public int limit { get; set; }
        public int total { get; set; }
        public int total_pages { get; set; }
        public bool has_more { get; set; }
    }

    public sealed class Category
    {
        public int id { get; set; }
        public string nome { get; set; }
        public int? pai { get; set; }
    }

    #endregion
}
