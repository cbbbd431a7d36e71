// Records an image's link to a store's product with the image's code there.
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto
{
    /// <summary>
    /// Works on the context it is given or on a new one; sharing the caller's context lets an image
    /// point at a product link that GravarProdutos.Gravar added in the same context, so one
    /// SaveChanges writes both.
    /// </summary>
    public class GravarImagens
    {
        private DataBaseEntities _db;

        public GravarImagens(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The product link is the TAB_ProdutosECommerce given (it may not be saved yet). With
        /// persisteEntidade false the caller's SaveChanges writes it.
        /// </summary>
        public TAB_ProdutosEcommerceImagens Gravar(MV_ProdutosECommerceImagens mvImagem, bool persisteEntidade = true)
        {
            TAB_ProdutosEcommerceImagens imagem;

            // An edit loads the existing row by Cod so the assignments below change that row; an
            // unknown code throws before any field is touched.
            if (mvImagem.Editar)
            {
                imagem = _db.TAB_ProdutosEcommerceImagens.Find(mvImagem.Cod);
                if (imagem == null)
                    throw new RegraDeNegocioException("Imagem do produto do e-commerce não encontrada, não foi possível realizar a atualização.");
            }
            else
                imagem = new TAB_ProdutosEcommerceImagens();

            imagem.CodProdutos = mvImagem.CodProdutos;
            imagem.CodProdutosImagens = mvImagem.CodProdutosImagens;
            // A null product link leaves the row's current link in place, so an edit without one
            // keeps its store product, while the fields after it are overwritten even when null.
            if (mvImagem.TAB_ProdutosECommerce != null)
                imagem.TAB_ProdutosECommerce = mvImagem.TAB_ProdutosECommerce;
            imagem.CodigoEcommerceIntegracao = mvImagem.CodigoEcommerceIntegracao;
            imagem.NomeArquivo = mvImagem.NomeArquivo;
            imagem.URLImagem = mvImagem.URLImagem;

            // A new row is added only after its fields are set; an edited row came from Find and
            // is not added again.
            if (!mvImagem.Editar)
                _db.TAB_ProdutosEcommerceImagens.Add(imagem);

            if (persisteEntidade)
                _db.SaveChanges();

            return imagem;
        }
    }
}
