/*
 * Holds a DataBaseEntities context and creates a new one when the constructor receives null; there
 * are no other members.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes
{
    public class Sementes
    {
        private DataBaseEntities db;

        public Sementes(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }


    }
}
