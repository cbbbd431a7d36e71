/*
 * Looks up one listing variant by primary key. ExcluirAnuncioVariantes reuses it on the same
 * context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.ProdutoAnuncioVariante
{
    public class PesquisarAnuncioVariantes
    {
        private DataBaseEntities _db;

        public PesquisarAnuncioVariantes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// Pesquisar um anuncio variante no banco de dados
        /// </summary>
        /// <param name="cod"></param>
        /// <returns></returns>
        public TAB_ProdutosEcommerceAnunciosVariantes Pesquisar(int cod)
        {
            // Returns null when no row matches, and callers must check for that.
            return _db.TAB_ProdutosEcommerceAnunciosVariantes.Find(cod);
        }
    }
}
