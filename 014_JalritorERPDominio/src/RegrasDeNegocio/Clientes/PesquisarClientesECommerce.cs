using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes
{
    /// <summary>
    /// Finds a client's link to a store (TAB_ClientesECommerce).
    /// </summary>
    public class PesquisarClientesECommerce
    {
        private DataBaseEntities _db;

        public PesquisarClientesECommerce(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The client's row for the store, or null when the client has none yet.
        /// </summary>
        public TAB_ClientesECommerce Pesquisar(int codClientes, int codECommerce)
        {
            return _db.TAB_ClientesECommerce.FirstOrDefault(x => x.CodClientes == codClientes && x.CodECommerce == codECommerce);
        }
    }
}
