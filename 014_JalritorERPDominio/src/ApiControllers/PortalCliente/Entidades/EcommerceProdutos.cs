/*
 * Product listing result holding a record count, the Produtos rows and the per-product category
 * lists from ProdutosCategoriasPai.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    class EcommerceProdutos
    {
        public EcommerceProdutos()
        {
            // With this constructor both lists start empty rather than null.
            Produtos = new List<Produtos>();
            ProdutosCategoriasPai = new List<ProdutosCategoriasPai>();
        }

        public int QuantidadeRegistros { get; set; }
        public List<Produtos> Produtos { get; set; }
        public List<ProdutosCategoriasPai> ProdutosCategoriasPai { get; set; }
    }
}
