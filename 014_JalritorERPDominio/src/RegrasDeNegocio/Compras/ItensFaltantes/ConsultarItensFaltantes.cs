/*
 * Wraps a DataBaseEntities context for the missing-items query class, using the one supplied or
 * creating a new one. It declares no operations beyond construction.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.ItensFaltantes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.SqlClient;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.ItensFaltantes
{
    public class ConsultarItensFaltantes
    {
        private DataBaseEntities db;

        /// <summary>
        /// Passing an existing context lets this class share one unit of work with other rule
        /// classes. Omitting it gives the class its own context.
        /// </summary>
        public ConsultarItensFaltantes(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
    }
}
