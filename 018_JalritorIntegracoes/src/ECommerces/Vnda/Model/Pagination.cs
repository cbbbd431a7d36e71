/*
 * Parsed from the x-pagination header; total_count feeds the returned totals.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class Pagination
    {
        public int total_count { get; set; }
    }
}
