/*
 * Inserts a new e-commerce test user from an MV_UsuariosTeste, copying the e-commerce code, user
 * and password, then validating for inclusion and adding the row to the context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.UsuariosTeste.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.UsuariosTeste
{
    public class GravarUsuariosTeste
    {
        private DataBaseEntities _db;

        public GravarUsuariosTeste(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// There is no update path: Cod on the model is never read, and each call adds a new row.
        /// </summary>
        public TAB_ECommerceUsuariosTeste Gravar(MV_UsuariosTeste mvUsuariosTeste, bool persisteEntidade)
        {
            try
            {
                TAB_ECommerceUsuariosTeste tabUsuariosTeste = new TAB_ECommerceUsuariosTeste();

                tabUsuariosTeste.CodECommerce = mvUsuariosTeste.CodECommerce;
                tabUsuariosTeste.Usuario = mvUsuariosTeste.Usuario;
                tabUsuariosTeste.Senha = mvUsuariosTeste.Senha;

                tabUsuariosTeste.Validar(TipoDeValidacao.Inclusao, _db);

                _db.TAB_ECommerceUsuariosTeste.Add(tabUsuariosTeste);

                // When false, the row is only staged in the context and waits for a later
                // SaveChanges on that same context.
                if (persisteEntidade)
                    _db.SaveChanges();

                return tabUsuariosTeste;
            }
            catch (RegraDeNegocioException ex)
            {
                // Wraps business-rule failures in a new RegraDeNegocioException with the same
                // message; other exception types propagate as they are.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
