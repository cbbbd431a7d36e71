/*
 * Finds the catalog row that links a product, grade type and e-commerce to a given integration
 * catalog code, and passes its key to ExcluirCatalogos for deletion on this class's context.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Catalogos;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Catalogos
{
    public class DesassociarCatalogos
    {
        private DataBaseEntities _db;
        public DesassociarCatalogos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Desassociar(int codProdutos, int codProdutosGradeTipo, int codECommerceSelecionado, string codigoCatalogoIntegracao, bool persistirEntidade = false)
        {
            // The join through TAB_ProdutosECommerce is needed because the product and e-commerce
            // codes are on that table, not on the catalog row; when nothing matches,
            // FirstOrDefault yields 0 and that value is passed on.
            int cod = _db.TAB_ProdutosECommerceCatalogos.Join(_db.TAB_ProdutosECommerce,
                cat => cat.CodProdutosECommerce,
                prodEc => prodEc.Cod,
                (cat, prodEc) => new
                {
                    cat = cat,
                    prodEc = prodEc
                }
                ).Where(x => x.prodEc.CodProdutos == codProdutos
                        && x.prodEc.CodECommerce == codECommerceSelecionado
                        && x.cat.CodProdutosGradeTipo == codProdutosGradeTipo
                        && x.cat.CodigoCatalogoIntegracao == codigoCatalogoIntegracao).Select(x => x.cat.Cod).FirstOrDefault();

            // With the default false, the deletion is written only when the caller saves the
            // context.
            new ExcluirCatalogos(_db).Excluir(cod, persistirEntidade);



        }
    }
}
