/*
 * Query filters for product searches: store and client codes, a text filter, categories as one
 * string, sort order, page number and size, explicit product codes, a highlight code and a stock
 * flag.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    public class ProdutosFiltros
    {
        public ProdutosFiltros()
        {
            // Non-null after construction, so callers can check Count without a null test.
            CodigosProdutos = new List<int>();
        }

        public int CodECommerce { get; set; }
        public string Produto { get; set; }
        public string CodCategorias { get; set; }
        public int Ordenacao { get; set; }
        public int Pagina { get; set; }
        public int TamanhoPagina { get; set; }
        public List<int> CodigosProdutos { get; set; }
        public int CodClientes { get; set; }
        public int CodProdutosDestaques { get; set; }
        public bool ConsultaEstoque { get; set; }
    }
}
