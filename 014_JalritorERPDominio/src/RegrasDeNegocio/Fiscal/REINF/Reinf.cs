/*
 * Gives the partial Reinf class a database context, taken from the caller or created new when none
 * is passed.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {
        protected DataBaseEntities _db;

        public Reinf(DataBaseEntities db)
        {
            // A null argument gives this instance its own new context instead of the caller's.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;

        }
    }
}
