/*
 * Loads one client e-mail row by its key, throwing a business-rule exception instead of returning
 * null when no row exists.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Email
{
    public class PesquisarEmail
    {
        private DataBaseEntities db;

        public PesquisarEmail(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public TAB_ClientesEmail Pesquisar(int Cod)
        {
            // Find returns an entity this context already tracks before querying the database.
            TAB_ClientesEmail email = db.TAB_ClientesEmail.Find(Cod);
            if (email == null)
                throw new RegraDeNegocioException("O E-mail pesquisado não foi encontrado.");

            return email;
        }
    }
}
