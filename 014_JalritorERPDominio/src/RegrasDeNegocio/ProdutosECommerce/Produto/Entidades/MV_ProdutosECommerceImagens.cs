// An image's link to the store's product as GravarImagens records it. Editar false adds the link,
// true changes the link of Cod.
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto.Entidades
{
    public class MV_ProdutosECommerceImagens
    {
        public int Cod { get; set; }
        public bool Editar { get; set; }
        public bool Excluir { get; set; }
        public int CodProdutos { get; set; }
        public int CodProdutosImagens { get; set; }
        public TAB_ProdutosECommerce TAB_ProdutosECommerce { get; set; }
        public int CodigoEcommerceIntegracao { get; set; }
        public string NomeArquivo { get; set; }
        public string URLImagem { get; set; }
    }
}
