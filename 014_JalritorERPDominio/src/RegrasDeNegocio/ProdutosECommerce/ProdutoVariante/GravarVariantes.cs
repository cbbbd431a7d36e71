// Records a product variant's link to a store.
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoVariante.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoVariante
{
    public class GravarVariantes
    {
        private DataBaseEntities _db;

        public GravarVariantes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Editar false adds the link, true changes the link of Cod. The product link is the
        /// TAB_ProdutosECommerce given (it may not be saved yet) or else CodProdutosECommerce. A blank
        /// variant code keeps the stored one. With persisteEntidade false the caller's SaveChanges
        /// writes it.
        /// </summary>
        public TAB_ProdutosECommerceVariantes Gravar(MV_ProdutosECommerceVariantes mvVariante, bool persisteEntidade = true)
        {
            TAB_ProdutosECommerceVariantes variante;

            if (mvVariante.Editar)
            {
                variante = _db.TAB_ProdutosECommerceVariantes.Find(mvVariante.Cod);
                if (variante == null)
                    throw new RegraDeNegocioException("Variante do produto do e-commerce não encontrada, não foi possível realizar a atualização.");
            }
            else
                variante = new TAB_ProdutosECommerceVariantes();

            if (mvVariante.TAB_ProdutosECommerce != null)
                variante.TAB_ProdutosECommerce = mvVariante.TAB_ProdutosECommerce;
            else
                variante.CodProdutosECommerce = mvVariante.CodProdutosECommerce;

            if (!string.IsNullOrWhiteSpace(mvVariante.CodigoVarianteIntegracao))
                variante.CodigoVarianteIntegracao = mvVariante.CodigoVarianteIntegracao;
            variante.CodProdutosGradeTipo = mvVariante.CodProdutosGradeTipo;
            if (mvVariante.DataIntegracao.HasValue)
                variante.DataIntegracao = mvVariante.DataIntegracao;

            if (!mvVariante.Editar)
                _db.TAB_ProdutosECommerceVariantes.Add(variante);

            if (persisteEntidade)
                _db.SaveChanges();

            return variante;
        }
    }
}
