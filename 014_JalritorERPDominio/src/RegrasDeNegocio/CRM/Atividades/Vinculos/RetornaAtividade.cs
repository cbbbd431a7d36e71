/*
 * Holds the database context for returning an activity, using the caller's when given.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Vinculos
{
    public class RetornaAtividade
    {
        private DataBaseEntities _db;

        public RetornaAtividade(DataBaseEntities db = null)
        {
            // Otherwise a new context is built.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
