/*
 * Counts all rows, then returns one zero-based page of the query.
 */
using System.Linq;

namespace Jalritor.Util.UI
{
    public static class PaginacaoHelper
    {
        public static IQueryable<T> MontaQuery<T>(IQueryable<T> query, int page, int pageSize, out int totalRecords)
        {
            totalRecords = query.Count();

            if (pageSize == 0)
                pageSize = totalRecords;

            // Page 2, size 10: skips 20, takes 10.
            return query.Skip(page * pageSize).Take(pageSize);
        }
    }
}
