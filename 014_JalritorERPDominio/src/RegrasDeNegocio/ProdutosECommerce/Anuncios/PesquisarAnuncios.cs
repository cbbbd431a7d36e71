/*
 * Looks up one listing by primary key, through either the caller's context or a new one.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Anuncios
{
    public class PesquisarAnuncios
    {
        private DataBaseEntities _db;

        public PesquisarAnuncios(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// pesquisa um anuncio pelo Cod
        /// </summary>
        /// <param name="cod"></param>
        /// <returns></returns>
        public TAB_ProdutosEcommerceAnuncios Pesquisar(int cod)
        {
            // Find returns an entity this context already tracks without querying. It returns null
            // when no row matches, whereas PesquisarCatalogos throws in that case.
            return _db.TAB_ProdutosEcommerceAnuncios.Find(cod);
        }
    }
}
