// Undoes what AssociarProdutos and the integration recorded, a variant's link, an image's link, or
// the product's link with everything hanging from it.
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    public class DesassociarProdutos
    {
        private DataBaseEntities _db;

        public DesassociarProdutos(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The product's link to the store is codProdutosEcommerce, or else found by product and
        /// store. variante removes the link of the grade type (0: of the variant without grade);
        /// imagem the image link codProdutosEcommerceImagens (0: all of them); todasVariantes every
        /// variant link; produto the product's link itself with its catalogs and ads. The removals
        /// wait for the caller's SaveChanges.
        /// </summary>
        public void Desassociar(int codProdutos, int codProdutosGradeTipo, int codECommerce, int codProdutosEcommerceImagens, int? codProdutosEcommerce,
                                bool variante, bool imagem = false, bool todasVariantes = false, bool produto = false)
        {
            var vinculo = codProdutosEcommerce.HasValue
                ? _db.TAB_ProdutosECommerce.Find(codProdutosEcommerce.Value)
                : _db.TAB_ProdutosECommerce.FirstOrDefault(x => x.CodProdutos == codProdutos && x.CodECommerce == codECommerce);
            if (vinculo == null)
                return;

            if (variante || todasVariantes || produto)
            {
                var variantes = _db.TAB_ProdutosECommerceVariantes.Where(x => x.CodProdutosECommerce == vinculo.Cod);
                if (!todasVariantes && !produto)
                    variantes = variantes.Where(x => (x.CodProdutosGradeTipo ?? 0) == codProdutosGradeTipo);
                _db.TAB_ProdutosECommerceVariantes.RemoveRange(variantes.ToList());
            }

            if (imagem || produto)
            {
                var imagens = _db.TAB_ProdutosEcommerceImagens.Where(x => x.CodProdutosEcommerce == vinculo.Cod);
                if (codProdutosEcommerceImagens > 0 && !produto)
                    imagens = imagens.Where(x => x.Cod == codProdutosEcommerceImagens);
                _db.TAB_ProdutosEcommerceImagens.RemoveRange(imagens.ToList());
            }

            if (produto)
            {
                var anuncios = _db.TAB_ProdutosEcommerceAnuncios.Where(x => x.CodProdutosEcommerce == vinculo.Cod).ToList();
                var codAnuncios = anuncios.Select(x => x.Cod).ToList();
                _db.TAB_ProdutosEcommerceAnunciosVariantes.RemoveRange(_db.TAB_ProdutosEcommerceAnunciosVariantes.Where(x => codAnuncios.Contains(x.CodProdutosEcommerceAnuncios)).ToList());
                _db.TAB_ProdutosEcommerceAnuncios.RemoveRange(anuncios);
                _db.TAB_ProdutosECommerceCatalogos.RemoveRange(_db.TAB_ProdutosECommerceCatalogos.Where(x => x.CodProdutosECommerce == vinculo.Cod).ToList());
                _db.TAB_ProdutosECommerce.Remove(vinculo);
            }
        }
    }
}
