/*
 * Keeps a database context for association queries, either the caller's context or a new one, and
 * defines no query methods.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Associacoes
{
    public class ConsultarAssociacoes
    {
        private DataBaseEntities _db;

        public ConsultarAssociacoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
