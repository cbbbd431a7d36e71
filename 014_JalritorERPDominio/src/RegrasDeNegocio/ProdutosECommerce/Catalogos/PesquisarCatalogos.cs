/*
 * Loads one e-commerce catalog by primary key and refuses to return nothing.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Catalogos
{
    public class PesquisarCatalogos
    {
        private DataBaseEntities _db;
        public PesquisarCatalogos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// retorna os dados de um catalogo
        /// </summary>
        /// <param name="cod"></param>
        /// <returns></returns>
        public TAB_ProdutosECommerceCatalogos Pesquisar(int cod)
        {
            TAB_ProdutosECommerceCatalogos catalogo = _db.TAB_ProdutosECommerceCatalogos.Find(cod);
            // Unlike PesquisarAnuncios and PesquisarAnuncioVariantes, a missing row raises a
            // business-rule exception here instead of returning null.
            if (catalogo == null)
                throw new RegraDeNegocioException("Catálogos ECommerce pesquisado não foi encontrado.");

            return catalogo;
        }
    }
}
