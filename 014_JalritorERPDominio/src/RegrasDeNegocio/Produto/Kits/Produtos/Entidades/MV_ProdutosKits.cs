/*
 * View model for one product inside a kit. It carries the parent product, quantity, price,
 * discount and product details, plus the list of that item's per-price-type kit prices.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Precos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos.Entidades
{
    public class MV_ProdutosKits
    {
        public MV_ProdutosKits()
        {
            // The price list starts empty rather than null, so callers can add to it or iterate
            // over it right away.
            ProdutosKitPrecos = new List<MV_ProdutosKitPrecos>();
        }
        public int Cod { get; set; }
        public int CodProdutosPai { get; set; }
        /// <summary>
        /// PrecoPai is an int, while Preco and the other monetary values here are decimals.
        /// </summary>
        public int PrecoPai { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public int CodProdutosGrupos { get; set; }

        public string DescricaoProduto { get; set; }
        public decimal Quantidade { get; set; }
        public decimal Preco { get; set; }
        public decimal Desconto { get; set; }
        public bool ControlarGrade { get; set; }
        public bool ControlarLote { get; set; }
        public string UnidadeMedida { get; set; }
        public decimal PesoSaco { get; set; }
        public decimal CustoTabela { get; set; }
        public string Marca { get; set; }
        public int CodProdutosMarcas { get; set; }

        public List<MV_ProdutosKitPrecos> ProdutosKitPrecos { get; set; }

        /// <summary>
        /// Edit marks the item as an existing entry rather than a new one.
        /// </summary>
        public bool Edit { get; set; }
    }
}
