/*
 * One page of integrated products: TotalProdutos, page and page size, plus
 * ListaProdutosIntegrados, created empty by the constructor so results can be appended without a
 * null check.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class ProdutoIntegradoRetorno
    {
        public ProdutoIntegradoRetorno()
        {
            ListaProdutosIntegrados = new List<ProdutoIntegrado>();
        }

        public int TotalProdutos { get; set; }
        public int Pagina { get; set; }
        public int RegistrosPorPagina { get; set; }
        public List<ProdutoIntegrado> ListaProdutosIntegrados { get; set; }
    }
}
