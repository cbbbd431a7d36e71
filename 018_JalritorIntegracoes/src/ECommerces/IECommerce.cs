// What a store client does with a product and its images, which ECommerces does for every store
// type.
using Jalritor.Integracoes.ECommerces.Entidades;

namespace Jalritor.Integracoes.ECommerces
{
    public interface IECommerce
    {
        Produto IntegrarProduto(Produto produto);
        ProdutoImagem IntegrarImagemProduto(ProdutoImagem imagem, string codigoProdutoIntegracao);
    }
}
