/*
 * Product shapes for the store listing. Produtos is one row with prices, stock, image and
 * packaging units. ProdutosCategoriasPai pairs a product code with a list of category codes.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    class ProdutosCategoriasPai
    {
        public ProdutosCategoriasPai()
        {
            // Created empty so codes can be appended at once.
            CodECommerceCategorias = new List<int>();
        }

        public int CodProdutos { get; set; }
        public List<int> CodECommerceCategorias { get; set; }
    }

    class Produtos
    {
        public int Cod { get; set; }
        public int? CodECommerce { get; set; }
        /// <summary>
        /// A row holds a single nullable category code, while ProdutosCategoriasPai keeps a list of
        /// category codes per product.
        /// </summary>
        public int? CodECommerceCategorias { get; set; }
        public string Descricao { get; set; }
        public string DescricaoProdutoECommerce { get; set; }
        public decimal EstoqueDisponivel { get; set; }
        public decimal Preco { get; set; }
        public decimal PrecoPromocao { get; set; }
        public string URLImagem { get; set; }
        public decimal QuantidadeProdutosEmbalagem { get; set; }
        public string UnidadeVendaEmbalagem { get; set; }
        public string UnidadeVenda { get; set; }
        public int? CodProdutosDestaquesPortal { get; set; }
        public byte? ControlaGrade { get; set; }
    }
}
