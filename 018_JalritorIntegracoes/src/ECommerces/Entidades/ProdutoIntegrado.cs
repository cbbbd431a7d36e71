/*
 * A product as read back from an integrated e-commerce: integration codes, category, listing type
 * and status, category-attributes JSON, description, price, catalog flag, SKU, product text and
 * its variants.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class ProdutoIntegrado
    {
        public ProdutoIntegrado()
        {
            // Created empty so variants can be added without a null check.
            ListaVariantes = new List<ProdutoVarianteIntegrado>();
        }

        public string CodigoProdutoIntegracao { get; set; }
        public string CodigoCategoriasIntegracao { get; set; }
        public string TipoAnuncioIntegracao { get; set; }
        public string StatusAnuncioIntegracao { get; set; }
        public string JsonAtributosCategoria { get; set; }
        public string Descricao { get; set; }
        public decimal Preco { get; set; }

        public bool Catalogo { get; set; }
        public string SKU { get; set; }

        public string Produto { get; set; }

        public List<ProdutoVarianteIntegrado> ListaVariantes { get; set; }
    }
}
