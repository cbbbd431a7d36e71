// The store's settings row by its code, like the other Pesquisar* classes of the e-commerce.
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce
{
    public class PesquisarECommerce
    {
        private DataBaseEntities _db;

        public PesquisarECommerce(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Returns the tracked entity itself; it never returns null.
        /// </summary>
        public TAB_ECommerce Pesquisar(int cod)
        {
            var tabECommerce = _db.TAB_ECommerce.Find(cod);
            if (tabECommerce == null)
                throw new RegraDeNegocioException("E-commerce não encontrado!");

            return tabECommerce;
        }
    }
}
