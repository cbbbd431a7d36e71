// One image of a product with its link to the store; Excluir marks a linked image the product no
// longer has.
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    public class MV_ProdutosImagensIntegrar
    {
        public int CodProdutosImagens { get; set; }
        public int CodProdutosEcommerce { get; set; }
        public int CodProdutosEcommerceImagens { get; set; }
        public int CodigoEcommerceIntegracao { get; set; }
        public string NomeArquivo { get; set; }
        public string URLImagem { get; set; }
        public long Posicao { get; set; }
        public bool Excluir { get; set; }
    }
}
