/*
 * Keeps a database context, either the one passed in and shared or a newly created
 * DataBaseEntities.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento 
{
    public class PesquisarNotas
    {
        DataBaseEntities db;

        public PesquisarNotas(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
    }
}
