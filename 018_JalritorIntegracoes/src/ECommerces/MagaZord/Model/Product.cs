/*
 * Product shapes for the MagaZord API. Product and ProdutoLoja describe a product with its fiscal
 * data, dimensions, category and derivacao ids, and per-store titles and descriptions. ProductList
 * and ProductListItem are the shape RetornaProdutos reads when it gets one product by code; from
 * it only codigo, nome and categorias are mapped into the integration result.
 */
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.MagaZord.Metodos;
using Jalritor.Util.API.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    #region Entidades
    class Product
    {
        public Product()
        {
            // Collections start empty rather than null, so an object built in code can be
            // serialized or extended without null checks.
            produtoLoja = new List<ProdutoLoja>();
            derivacoes = new List<int>();
            categorias = new List<int>();
        }

        public string codigo { get; set; }
        public string nome { get; set; }
        public int marca { get; set; }
        public string modelo { get; set; }
        public string acompanha { get; set; }
        public string palavraChave { get; set; }
        public decimal peso { get; set; }
        public decimal altura { get; set; }
        public decimal largura { get; set; }
        public decimal comprimento { get; set; }
        public int origemFiscal { get; set; }
        public string unidadeMedida { get; set; }
        public bool ativo { get; set; }
        public List<int> derivacoes { get; set; }
        public List<int> categorias { get; set; }
        public string ncm { get; set; }
        public string cest { get; set; }
        /// <summary>
        /// One entry per store, each with its own title, complement and descriptions.
        /// </summary>
        public List<ProdutoLoja> produtoLoja { get; set; }
        public string dataLancamento { get; set; }
    }
    
    class ProdutoLoja
    {
        public int loja { get; set; }
        public string titulo { get; set; }
        public string tituloComplemento { get; set; }
        public string descricao { get; set; }
        public string descricaoResumida { get; set; }
    }
    #endregion

    #region Response
    class ProductList
    {
        public ProductListItem data { get; set; }
    }
    
    class ProductListItem
    {
        /// <summary>
        /// Same empty-list start as Product; an empty categorias becomes an empty category string
        /// in RetornaProdutos.
        /// </summary>
        public ProductListItem()
        {
            categorias = new List<int>();
            produtoLoja = new List<ProdutoLoja> ();
        }

        public string nome { get; set; }
        /// <summary>
        /// Becomes CodigoProdutoIntegracao in RetornaProdutos, while the SKU there is left empty.
        /// </summary>
        public string codigo { get; set; }
        public List<int> categorias { get; set; }
        public int marca { get; set; }
        public string unidadeMedida { get; set; }
        public bool ativo { get; set; }
        public string ncm { get; set; }
        public string cest { get; set; }
        public int origemFiscal { get; set; }
        public string dataLancamento { get; set; }
        public List<ProdutoLoja> produtoLoja { get; set; }
    }
    #endregion
}
