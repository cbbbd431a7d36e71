// A product's images with their link to the store's product, and the linked images the product no
// longer has (to be removed from the store).
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    /// <summary>
    /// The store's product images, with what to add or keep and what to delete.
    /// </summary>
    public class ConsultaProdutosImagens
    {
        /// <summary>
        /// Context for both queries. The constructor creates one when none is passed.
        /// </summary>
        private DataBaseEntities _db;

        public ConsultaProdutosImagens(DataBaseEntities db = null)
        {
            // Own context when the caller passes null.
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The position follows the order the images were added in.
        /// </summary>
        public IQueryable<MV_ProdutosImagensIntegrar> CarregaDados(int codProdutos, int codProdutosEcommerce)
        {
            // Only images with a file name are listed. The left join gives 0 codes and a null URL
            // to images not yet linked to this store product.
            var imagens = from pi in _db.TAB_ProdutosImagens
                          from pei in _db.TAB_ProdutosEcommerceImagens.Where(x => x.CodProdutosImagens == pi.Cod && x.CodProdutosEcommerce == codProdutosEcommerce).DefaultIfEmpty()
                          where pi.CodProdutos == codProdutos && pi.NomeArquivo != null && pi.NomeArquivo != ""
                          select new MV_ProdutosImagensIntegrar
                          {
                              // Existing images are never marked for deletion.
                              CodProdutosImagens = pi.Cod,
                              CodProdutosEcommerce = codProdutosEcommerce,
                              CodProdutosEcommerceImagens = pei == null ? 0 : pei.Cod,
                              CodigoEcommerceIntegracao = pei.CodigoEcommerceIntegracao ?? 0,
                              NomeArquivo = pi.NomeArquivo,
                              URLImagem = pei.URLImagem,
                              Posicao = pi.Cod,
                              Excluir = false
                          };

            // Finds this store product's image links whose image row no longer exists in any
            // product. These are flagged Excluir.
            var removidas = from pei in _db.TAB_ProdutosEcommerceImagens
                            where pei.CodProdutosEcommerce == codProdutosEcommerce
                               && !_db.TAB_ProdutosImagens.Any(pi => pi.Cod == pei.CodProdutosImagens)
                            select new MV_ProdutosImagensIntegrar
                            {
                                // The image code falls back to 0 when the link has none, and the
                                // file name and URL come from the link itself.
                                CodProdutosImagens = pei.CodProdutosImagens ?? 0,
                                CodProdutosEcommerce = codProdutosEcommerce,
                                CodProdutosEcommerceImagens = pei.Cod,
                                CodigoEcommerceIntegracao = pei.CodigoEcommerceIntegracao ?? 0,
                                NomeArquivo = pei.NomeArquivo,
                                URLImagem = pei.URLImagem,
                                Posicao = pei.Cod,
                                Excluir = true
                            };

            // Live images are ordered by image code and removed ones by link code, so the two are
            // merged by number. Example: images 10 and 14 with removed link 12 give the order 10,
            // 12, 14.
            return imagens.Concat(removidas).OrderBy(x => x.Posicao);
        }
    }
}
