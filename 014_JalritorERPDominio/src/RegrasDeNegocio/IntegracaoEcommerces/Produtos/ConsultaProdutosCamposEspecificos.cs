/*
 * Looks up the product-ecommerce rows of one store and product and projects each into
 * MV_ProdutosCamposEspecificos, carrying only the category code, ad type and category attribute
 * JSON.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    public class ConsultaProdutosCamposEspecificos
    {
        private DataBaseEntities _db;

        public ConsultaProdutosCamposEspecificos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ProdutosCamposEspecificos> Consultar(int codECommerce, int codProdutos)
        {
            // The result stays an IQueryable, so the database runs the query only when the caller
            // enumerates it, and it may yield zero, one or several rows.
            return _db.TAB_ProdutosECommerce.Where(pe => pe.CodECommerce == codECommerce && pe.CodProdutos == codProdutos).Select(pe => new MV_ProdutosCamposEspecificos()
            {
                CodigoCategoriasIntegracao = pe.CodigoCategoriasIntegracao,
                TipoAnuncioIntegracao = pe.TipoAnuncioIntegracao,
                JsonAtributosCategoria = pe.JsonAtributosCategoria
            });
        }
    }
}
