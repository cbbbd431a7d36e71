// A local product, or one of its grade variants, to be tied to a product already on the store by
// the store's codes.
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    public class MV_ProdutosAssociar
    {
        public int CodProdutos { get; set; }
        public int CodProdutosGradeTipo { get; set; }
        public int CodECommerces { get; set; }
        public TipoECommerce TipoECommerce { get; set; }
        public string DescricaoProdutoECommerce { get; set; }
        public string CodigoCategoriasIntegracao { get; set; }
        public string CodigoProdutoIntegracao { get; set; }
        public string CodigoVarianteIntegracao { get; set; }
    }
}
