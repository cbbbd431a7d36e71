using System.Linq;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// One page of a query for the grids, in the form the rules call: 029's PaginacaoHelper
    /// (zero-based page; a page size of 0 takes every row) with the total count kept beside it.
    /// </summary>
    public class Paginacao<T>
    {
        public class Dados
        {
            public IQueryable<T> Query { get; set; }

            public int QuantidadeRegistros { get; set; }
        }

        public Dados MontaQuery(IQueryable<T> query, int page, int pageSize)
        {
            int quantidadeRegistros;
            var pagina = PaginacaoHelper.MontaQuery(query, page, pageSize, out quantidadeRegistros);
            return new Dados { Query = pagina, QuantidadeRegistros = quantidadeRegistros };
        }
    }
}
