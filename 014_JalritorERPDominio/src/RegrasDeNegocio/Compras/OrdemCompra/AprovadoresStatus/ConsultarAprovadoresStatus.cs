/*
 * Holds a database context for approver-status queries, reusing the one passed in or creating its
 * own when given null.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AprovadoresStatus
{
    public class ConsultarAprovadoresStatus
    {
        private DataBaseEntities _db;


        public ConsultarAprovadoresStatus(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }


    }

}
