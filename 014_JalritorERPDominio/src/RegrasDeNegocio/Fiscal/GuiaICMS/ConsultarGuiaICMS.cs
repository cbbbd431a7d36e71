/*
 * Holds a database context: the one the caller passes in, or a new one it creates when the
 * argument is null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Data.Entity;
using LinqKit;
using System.Web.UI;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS
{
    public class ConsultarGuiaICMS
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Passing a context lets this class work on the same context as other code; the default
        /// null creates a private one.
        /// </summary>
        public ConsultarGuiaICMS(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
    }
}
