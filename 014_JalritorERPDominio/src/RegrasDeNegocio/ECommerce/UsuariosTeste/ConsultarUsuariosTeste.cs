/*
 * Lists the test users of one e-commerce, ordered by Cod, as MV_UsuariosTeste projections.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.UsuariosTeste.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.UsuariosTeste
{
    public class ConsultarUsuariosTeste
    {
        private DataBaseEntities _db;

        public ConsultarUsuariosTeste(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns an unexecuted IQueryable, so the query runs only when the caller enumerates it,
        /// and the context must still be alive then. A code with no users gives an empty result,
        /// not an exception.
        /// </summary>
        public IQueryable<MV_UsuariosTeste> CarregarDados(int codECommerce)
        {
            return _db.TAB_ECommerceUsuariosTeste.Where(ecut => ecut.CodECommerce == codECommerce).OrderBy(ecut => ecut.Cod)
            .Select(ecut => new MV_UsuariosTeste
            {
                Cod = ecut.Cod,
                CodECommerce = ecut.CodECommerce,
                Usuario = ecut.Usuario,
                Senha = ecut.Senha
            });
        }
    }
}
